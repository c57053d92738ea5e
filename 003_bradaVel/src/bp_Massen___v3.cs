/*
 * Gives .NET callers access to a COM interface implemented entirely in native code, with no
 * managed bodies. Every getter, setter and method is marked InternalCall, so a call through a COM
 * object cast to this interface goes to the native object. All state read or written here lives in
 * that object, and the interface itself stores nothing. NewFill and Save are the only methods;
 * every other member is a property, and two of those can be written but not read.
 */
namespace bradaVel
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport with this Guid ties the interface to a fixed COM IID. With no InterfaceType
    /// attribute it is treated as dual, so vtable slots follow declaration order and each get or
    /// set accessor takes its own slot. Moving, adding or removing a member shifts every later
    /// slot, and early-bound calls then reach the wrong native entry.
    /// </summary>
    [ComImport, Guid("C1D5830A-998D-4C5B-B212-88342ADDEE7E"), TypeLibType((short) 0x10)]
    public interface bp_Massen___v3
    {
        /// <summary>
        /// Each DispId must equal the id the COM server publishes for that member, because
        /// late-bound IDispatch calls look members up by this number. The property and both its
        /// accessors must therefore carry the same value.
        /// </summary>
        [DispId(0x68030016)]
        bool bZurBearbeitungAktiv { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030016)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030016)] [param: In] set; }

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030017)]
        bool bHide();
        /// <summary>
        /// All six arguments are [In, Out] by reference, so the caller must pass variables rather
        /// than literals, and the native side can overwrite any of them before returning. Strings
        /// cross as BSTRs. Here sKennVon is a BSTR, while the sKennVon property below is a VARIANT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030018)]
        bool NewFill([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPfad, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sDatei, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sKennVon, [In, Out] ref int lIdVon2Set, [In, Out] ref int lLVIdInPro2Set, [In, Out] ref int lProId);
        /// <summary>
        /// bMitMessage is passed by reference as well, so even this single flag needs a variable.
        /// The bool result comes from the native object.
        /// </summary>
        [DispId(0x60030019), MethodImpl(MethodImplOptions.InternalCall)]
        bool Save([In, Out] ref bool bMitMessage);

        [DispId(0x68030015)]
        bool bOhneKons { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030015)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030015)] [param: In] set; }

        [DispId(0x68030014)]
        bool bOhneSplit { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030014)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030014)] [param: In] set; }

        [DispId(0x68030013)]
        int lProId { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030013)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030013)] [param: In] set; }

        [DispId(0x68030012)]
        string sWaehrung { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030012)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030012)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x68030011)]
        int lLVIdInPro { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030011)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030011)] [param: In] set; }

        /// <summary>
        /// Currency marshaling sends the decimal as a COM CURRENCY, a 64-bit integer scaled by
        /// 10,000. For example, 12.3456 travels as 123456, and digits past the fourth decimal place
        /// cannot be carried.
        /// </summary>
        [DispId(0x68030010)]
        decimal cyEP { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030010)] [return: MarshalAs(UnmanagedType.Currency)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030010)] [param: In, MarshalAs(UnmanagedType.Currency)] set; }

        [DispId(0x6803000f)]
        string sCaption { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000f)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000f)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x6803000e)]
        bool bStartDigiKZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000e)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000e)] [param: In] set; }

        [DispId(0x6803000d)]
        string sKT { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000d)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000d)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x6803000c)]
        string sPosNr { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000c)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000c)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x6803000b)]
        string sRundung { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000b)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000b)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x6803000a)]
        bool bKonstChanged { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000a)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000a)] [param: In] set; }

        [DispId(0x68030009)]
        double dMasSum { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030009)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030009)] [param: In] set; }

        [DispId(0x68030008)]
        bool bMitMas { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030008)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030008)] [param: In] set; }

        [DispId(0x68030007)]
        string sMasDim { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030007)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030007)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x68030006)]
        string sDBPfad { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030006)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030006)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x68030005)]
        string sDBDatei { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030005)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030005)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x68030004)]
        bool bMasChanged { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030004)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030004)] [param: In] set; }

        /// <summary>
        /// MarshalAs Struct on an object marshals it as a VARIANT, so this property takes any value
        /// a VARIANT can hold. That differs from the BSTR-only sKennVon argument of NewFill.
        /// </summary>
        [DispId(0x68030003)]
        object sKennVon { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030003)] [return: MarshalAs(UnmanagedType.Struct)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030003)] [param: In, MarshalAs(UnmanagedType.Struct)] set; }

        [DispId(0x68030002)]
        int lIdVon { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030002)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030002)] [param: In] set; }

        /// <summary>
        /// The handle travels as a plain 32-bit int rather than an IntPtr.
        /// </summary>
        [DispId(0x68030001)]
        int HWND_ParentForm { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030001)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030001)] [param: In] set; }

        /// <summary>
        /// Getter only: no setter slot exists, so callers can read this value but cannot assign it.
        /// </summary>
        [DispId(0x68030000)]
        bool bFrmOpen { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030000)] get; }

        /// <summary>
        /// This property and bIsEasy are setter only, so values written to them cannot be read back
        /// through this interface.
        /// </summary>
        [DispId(0x6803001a)]
        int lBieterId { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803001a)] [param: In] set; }

        [DispId(0x6803001b)]
        bool bIsEasy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803001b)] [param: In] set; }

        /// <summary>
        /// sOZ is the last member, so new members appended after it leave all earlier vtable slots
        /// where they are.
        /// </summary>
        [DispId(0x6803001c)]
        string sOZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803001c)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803001c)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
    }
}
