/*
 * Declares three COM interfaces through which managed code calls a licensing component. The first
 * two have the same members, order and dispatch IDs and differ only in their interface ID. The
 * third leaves out the Application property and the error properties. None of them carries an
 * InterfaceType attribute, so the runtime treats each as dual and binds calls to vtable slots in
 * declaration order. Members must therefore not be reordered, added or removed unless the COM
 * object's layout matches. Most methods take the module number by reference, so the component can
 * write a value back into the caller's variable.
 */
namespace bp_Runtime
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Flag value 16 is TypeLibTypeFlags.FHidden. The GUID is the interface ID the runtime asks the
    /// COM object for when code casts to this type.
    /// </summary>
    [Guid("7C619E8C-95B5-4052-9DAD-5C2FEFEB58EC"), TypeLibType((short) 16), ComImport]
    public interface AldeTra_Lizenz___v0
    {
        /// <summary>
        /// Marshalled as IDispatch in both directions, so getting or setting it passes a late-bound
        /// automation object.
        /// </summary>
        [DispId(1745027074)]
        object Application { 
            [DispId(1745027074), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027074)] [param: MarshalAs(UnmanagedType.IDispatch), In]
            set;
        }
        /// <summary>
        /// ErrNumber, ErroNumber and lErrorNumber are read-only and carry three different dispatch
        /// IDs, so they are separate properties on the component, not aliases of one another.
        /// </summary>
        [DispId(1745027073)]
        int ErrNumber { [DispId(1745027073), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027072)]
        string ErrDescription { [DispId(1745027072), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        /// <summary>
        /// The module number is passed [In, Out] by reference, so the component may overwrite the
        /// caller's variable; a caller that must keep its value should pass a copy.
        /// </summary>
        [DispId(1610809347), MethodImpl(MethodImplOptions.InternalCall)]
        int AnzahlLizenzen([In, Out] ref int lModul);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809348)]
        bool IstLizenziert([In, Out] ref int lModul);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809349)]
        void Logout([In, Out] ref int lModul);
        /// <summary>
        /// Both arguments are by reference: the component may change the module number and fill or
        /// change the typeLicenseData structure, and the caller sees those changes after the call
        /// returns.
        /// </summary>
        [DispId(1610809350), MethodImpl(MethodImplOptions.InternalCall)]
        bool Login([In, Out] ref int lModul, [In, Out] ref typeLicenseData tLicenseData);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809352)]
        int AktiveLizenzen([In, Out] ref int lModul);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809353)]
        bool AktiveUserLizenz([In, Out] ref int lModul);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809354)]
        bool IsUserRecordExisting([In, Out] ref int lModul);
        [DispId(1610809366), MethodImpl(MethodImplOptions.InternalCall)]
        bool bGetLicenseData([In, Out] ref typeLicenseData tLicenseData);
        [DispId(1610809369), MethodImpl(MethodImplOptions.InternalCall)]
        void FillOldLicense([In, Out] ref int lModul);
        [DispId(1745027099)]
        int ErroNumber { [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027099)] get; }
        [DispId(1745027098)]
        int lErrorNumber { [DispId(1745027098), MethodImpl(MethodImplOptions.InternalCall)] get; }
        /// <summary>
        /// The search string is marshalled as a BSTR in both directions, so the caller's string
        /// variable can be replaced by the component's value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809386)]
        bool GetProcesses_TS([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sFindProcess);
    }

    /// <summary>
    /// Same members, order and dispatch IDs as the interface above; only the interface ID differs,
    /// so the cast a caller makes decides which of the two the COM object is asked for.
    /// </summary>
    [Guid("765D1EA5-A00E-4807-A01B-C61A1F5BB2B9"), TypeLibType((short) 16), ComImport]
    public interface AldeTra_Lizenz___v1
    {
        [DispId(1745027074)]
        object Application { 
            [return: MarshalAs(UnmanagedType.IDispatch)] [DispId(1745027074), MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027074)] [param: MarshalAs(UnmanagedType.IDispatch), In]
            set;
        }
        [DispId(1745027073)]
        int ErrNumber { [DispId(1745027073), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027072)]
        string ErrDescription { [DispId(1745027072), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809347)]
        int AnzahlLizenzen([In, Out] ref int lModul);
        [DispId(1610809348), MethodImpl(MethodImplOptions.InternalCall)]
        bool IstLizenziert([In, Out] ref int lModul);
        [DispId(1610809349), MethodImpl(MethodImplOptions.InternalCall)]
        void Logout([In, Out] ref int lModul);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809350)]
        bool Login([In, Out] ref int lModul, [In, Out] ref typeLicenseData tLicenseData);
        [DispId(1610809352), MethodImpl(MethodImplOptions.InternalCall)]
        int AktiveLizenzen([In, Out] ref int lModul);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809353)]
        bool AktiveUserLizenz([In, Out] ref int lModul);
        [DispId(1610809354), MethodImpl(MethodImplOptions.InternalCall)]
        bool IsUserRecordExisting([In, Out] ref int lModul);
        [DispId(1610809366), MethodImpl(MethodImplOptions.InternalCall)]
        bool bGetLicenseData([In, Out] ref typeLicenseData tLicenseData);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809369)]
        void FillOldLicense([In, Out] ref int lModul);
        [DispId(1745027099)]
        int ErroNumber { [MethodImpl(MethodImplOptions.InternalCall), DispId(1745027099)] get; }
        [DispId(1745027098)]
        int lErrorNumber { [DispId(1745027098), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1610809386), MethodImpl(MethodImplOptions.InternalCall)]
        bool GetProcesses_TS([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sFindProcess);
    }

    /// <summary>
    /// Flags 4304 combine FHidden, FDual, FNonExtensible and FDispatchable. Without the Application
    /// and error properties this vtable holds only the ten methods, so its slots differ from those
    /// of the two interfaces above even where names and dispatch IDs match.
    /// </summary>
    [TypeLibType((short) 4304), Guid("DE89BB8B-74D4-46F1-A3CC-D3DB5408A626"), ComImport]
    public interface _AldeTra_Lizenz
    {
        [DispId(1610809347), MethodImpl(MethodImplOptions.InternalCall)]
        int AnzahlLizenzen([In, Out] ref int lModul);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809348)]
        bool IstLizenziert([In, Out] ref int lModul);
        [DispId(1610809349), MethodImpl(MethodImplOptions.InternalCall)]
        void Logout([In, Out] ref int lModul);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809350)]
        bool Login([In, Out] ref int lModul, [In, Out] ref typeLicenseData tLicenseData);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809352)]
        int AktiveLizenzen([In, Out] ref int lModul);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809353)]
        bool AktiveUserLizenz([In, Out] ref int lModul);
        [DispId(1610809354), MethodImpl(MethodImplOptions.InternalCall)]
        bool IsUserRecordExisting([In, Out] ref int lModul);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809366)]
        bool bGetLicenseData([In, Out] ref typeLicenseData tLicenseData);
        [DispId(1610809369), MethodImpl(MethodImplOptions.InternalCall)]
        void FillOldLicense([In, Out] ref int lModul);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809386)]
        bool GetProcesses_TS([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sFindProcess);
    }
}
