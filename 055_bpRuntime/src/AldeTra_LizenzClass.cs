/*
 * Declares the creatable COM class for the licensing component. Constructing it with new activates
 * the COM object identified by the class's GUID. Every member is extern, so the runtime forwards
 * each call to that object through the interfaces the class implements.
 */
namespace bp_Runtime
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ClassInterface None stops the runtime from exposing a class interface of its own, and
    /// TypeLibType 2 is FCanCreate, marking the class as instantiable.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), Guid("2C492316-9255-47EF-9799-72A7F4481A0A"), ComImport, TypeLibType((short) 2)]
    public class AldeTra_LizenzClass : _AldeTra_Lizenz, AldeTra_Lizenz
    {
        /// <summary>
        /// Members appear here in a different order from the interface declarations; calls are
        /// routed to the COM object through the implemented interfaces, so the vtable layout comes
        /// from those interfaces, not from this order.
        /// </summary>
        [DispId(1610809347), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int AnzahlLizenzen([In, Out] ref int lModul);
        [DispId(1610809366), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool bGetLicenseData([In, Out] ref typeLicenseData tLicenseData);
        [DispId(1610809386), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool GetProcesses_TS([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sFindProcess);
        [DispId(1610809369), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FillOldLicense([In, Out] ref int lModul);
        [DispId(1610809352), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int AktiveLizenzen([In, Out] ref int lModul);
        [DispId(1610809353), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool AktiveUserLizenz([In, Out] ref int lModul);
        [DispId(1610809354), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool IsUserRecordExisting([In, Out] ref int lModul);
        [DispId(1610809348), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool IstLizenziert([In, Out] ref int lModul);
        [DispId(1610809349), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Logout([In, Out] ref int lModul);
        /// <summary>
        /// The module number and the license structure may both come back changed, as with the
        /// interface declarations.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809350)]
        public virtual extern bool Login([In, Out] ref int lModul, [In, Out] ref typeLicenseData tLicenseData);
        /// <summary>
        /// Application is the only settable property on the class; the value crosses as IDispatch
        /// in both directions.
        /// </summary>
        [DispId(1745027074)]
        public virtual extern object Application { [DispId(1745027074), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [DispId(1745027074), MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.IDispatch), In] set; }
        [DispId(1745027073)]
        public virtual extern int ErrNumber { [DispId(1745027073), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027072)]
        public virtual extern string ErrDescription { [DispId(1745027072), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        [DispId(1745027098)]
        public virtual extern int lErrorNumber { [DispId(1745027098), MethodImpl(MethodImplOptions.InternalCall)] get; }
    }
}
