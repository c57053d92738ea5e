/*
 * Declares a COM dispatch interface through which managed code drives an external component by
 * late binding. Each member call goes through IDispatch, using the DispId on that member rather
 * than a vtable slot. The properties are plain get/put pairs on the component's state. A few
 * members break that pattern: some are read-only or write-only, and three methods take their
 * arguments by reference.
 */
namespace bradaVel
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport means the runtime never builds an implementation for this interface. Casting a COM
    /// object to it issues a QueryInterface for this Guid, so the Guid must match the interface the
    /// component registers.
    /// </summary>
    [Guid("D99FD1CE-D61C-4924-8B6F-7660930079F6")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface bp_Massen___v1
    {
        /// <summary>
        /// The getter and setter share one DispId. COM tells property-get from property-put by
        /// invoke kind, not by ID, so both accessors of one property must keep the same number.
        /// </summary>
        [DispId(0x68030016)]
        bool bZurBearbeitungAktiv { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030016)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030016)] set; }

        /// <summary>
        /// Method DispIds use a different high word from the property DispIds. Each value must
        /// match the component's type information exactly, or the dispatch call reaches the wrong
        /// member or fails.
        /// </summary>
        [DispId(0x60030017), MethodImpl(MethodImplOptions.InternalCall)]
        bool bHide();

        /// <summary>
        /// Every parameter is marshalled In and Out by reference, so the component can overwrite
        /// the caller's variables and the new values are copied back after the call. The three
        /// strings travel as BSTRs. sKennVon is a string here but a VARIANT on the property of the
        /// same name.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030018)]
        bool NewFill([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPfad, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sDatei, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sKennVon, [In, Out] ref int lIdVon2Set, [In, Out] ref int lLVIdInPro2Set, [In, Out] ref int lProId);

        /// <summary>
        /// The flag is passed by reference, so callers must supply a variable, and the component
        /// may change its value before returning.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030019)]
        bool Save([In, Out] ref bool bMitMessage);

        [DispId(0x68030015)]
        bool bOhneKons { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030015)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030015)] [param: In] set; }

        [DispId(0x68030014)]
        bool bOhneSplit { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030014)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030014)] [param: In] set; }

        [DispId(0x68030013)]
        int lProId { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030013)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030013)] [param: In] set; }

        /// <summary>
        /// String properties cross as BSTR in both directions, so the marshaller allocates and
        /// frees a COM string on each get and set.
        /// </summary>
        [DispId(0x68030012)]
        string sWaehrung { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030012)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030012)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x68030011)]
        int lLVIdInPro { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030011)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030011)] [param: In] set; }

        /// <summary>
        /// Currency marshalling converts decimal to COM CURRENCY, a 64-bit integer scaled by 10000.
        /// Only four decimal places survive the trip, and values outside that 64-bit range cannot
        /// be represented.
        /// </summary>
        [DispId(0x68030010)]
        decimal cyEP { [return: MarshalAs(UnmanagedType.Currency)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030010)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030010)] [param: In, MarshalAs(UnmanagedType.Currency)] set; }

        [DispId(0x6803000F)]
        string sCaption { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000F)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000F)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x6803000E)]
        bool bStartDigiKZ { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000E)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000E)] [param: In] set; }

        [DispId(0x6803000D)]
        string sKT { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000D)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000D)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x6803000C)]
        string sPosNr { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000C)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000C)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x6803000B)]
        string sRundung { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000B)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000B)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x6803000A)]
        bool bKonstChanged { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000A)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000A)] [param: In] set; }

        [DispId(0x68030009)]
        double dMasSum { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030009)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030009)] [param: In] set; }

        [DispId(0x68030008)]
        bool bMitMas { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030008)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030008)] [param: In] set; }

        [DispId(0x68030007)]
        string sMasDim { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030007)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030007)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x68030006)]
        string sDBPfad { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030006)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030006)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x68030005)]
        string sDBDatei { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030005)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030005)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x68030004)]
        bool bMasChanged { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030004)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030004)] [param: In] set; }

        /// <summary>
        /// Unlike the other string-like members, this one is a VARIANT, so it can carry any
        /// variant-compatible value. Callers must check the runtime type of what the getter
        /// returns.
        /// </summary>
        [DispId(0x68030003)]
        object sKennVon { [return: MarshalAs(UnmanagedType.Struct)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030003)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030003)] [param: In, MarshalAs(UnmanagedType.Struct)] set; }

        [DispId(0x68030002)]
        int lIdVon { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030002)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030002)] [param: In] set; }

        /// <summary>
        /// The value crosses as a 32-bit int, so any window handle assigned here must fit in that
        /// width.
        /// </summary>
        [DispId(0x68030001)]
        int HWND_ParentForm { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030001)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030001)] [param: In] set; }

        /// <summary>
        /// Get-only, so managed code can read this flag but has no way to set it through this
        /// interface.
        /// </summary>
        [DispId(0x68030000)]
        bool bFrmOpen { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030000)] get; }

        /// <summary>
        /// Set-only, so the value can be written but never read back through this interface. The
        /// same holds for bIsEasy below.
        /// </summary>
        [DispId(0x6803001A)]
        int lBieterId { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803001A)] [param: In] set; }

        [DispId(0x6803001B)]
        bool bIsEasy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803001B)] [param: In] set; }

        /// <summary>
        /// Unlike the two members just above, this one has both accessors, and its DispId follows
        /// on from theirs in the same numbering.
        /// </summary>
        [DispId(0x6803001C)]
        string sOZ { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803001C)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803001C)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
    }
}
