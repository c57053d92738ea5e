/*
 * Declares the managed view of an existing COM interface, so .NET code can drive a project object
 * whose implementation lives outside the runtime. Every member is an InternalCall stub, so each
 * call on a reference of this type is forwarded through the interop layer to the COM object. Many
 * arguments travel by reference, which lets the COM side rewrite the caller's variables. The
 * declaration order fixes the slot layout the runtime uses, so members must keep their sequence.
 */
namespace bp_Pro
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport with this Guid binds the interface to the registered COM type, and TypeLibType
    /// 0x10 is the hidden flag, so type-library browsers don't list it. Adding, removing or
    /// reordering members, including individual accessors, shifts the slots and makes calls reach
    /// the wrong COM method.
    /// </summary>
    [Guid("18FE5AC4-485E-4168-928B-2CFDE9B23DF8"), ComImport, TypeLibType((short) 0x10)]
    public interface bp_Projekt___v3
    {
        /// <summary>
        /// This property has no getter, so it can only be written through this interface; the same
        /// holds for the other setter-only flags below.
        /// </summary>
        [DispId(0x68020012)]
        bool bDontAsk_Delete { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68020012)] [param: In] set; }
        [DispId(0x68020011)]
        bool bIsHandwerker { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68020011)] [param: In]
        set; }
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030015)]
        int lNeu();
        /// <summary>
        /// This property is read-only, and the BSTR the COM side returns is marshaled into a
        /// managed string.
        /// </summary>
        [DispId(0x68020010)]
        string sAdrSortField { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68020010)] [return: MarshalAs(UnmanagedType.BStr)] get; }
        /// <summary>
        /// sWanted is an in/out BSTR, so the COM method may replace the caller's string; pass a
        /// variable, not a literal.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001D)]
        int SchnelldruckWanted([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sWanted);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030030)]
        void SelAuftraggeberAdr();
        /// <summary>
        /// DispId -512 is the standard stock Font dispatch id, and the font is exchanged in both
        /// directions as a stdole.StdFont COM interface.
        /// </summary>
        [DispId(-512)]
        stdole.StdFont Font { [MethodImpl(MethodImplOptions.InternalCall), DispId(-512)] [param: In, MarshalAs(UnmanagedType.Interface)] set; [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(-512)]
        get; }
        [DispId(0x6802000F)]
        int lProjID { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6802000F)] get; }
        /// <summary>
        /// The project number is exposed as a get_/set_ method pair sharing one DispId instead of a
        /// property, because the setter takes its value by reference, which a C# property setter
        /// cannot express.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x6802000E)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_sProjNum();
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x6802000E)]
        void set_sProjNum([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [DispId(0x6802000D)]
        string sProjBez { [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6802000D)]
        get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6802000D)] [param: In, MarshalAs(UnmanagedType.BStr)]
        set; }
        /// <summary>
        /// Both identifiers go in by reference, so after the call they can hold values written back
        /// by the COM side, in addition to the bool result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030045)]
        bool bRead([In, Out] ref int lProjID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sProjNum);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030046)]
        void bSetProNrEnabled([In, Out] ref bool bTrueOrFalse);
        /// <summary>
        /// lAdrID is passed by reference even though it is an input id, so the caller must supply
        /// an int variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030069)]
        void FillAuftraggeberLabels([In, Out] ref int lAdrID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030091)]
        bool Save_Flex_flPrAdr();
        /// <summary>
        /// Values are marshaled as IDispatch, so anything assigned must be reachable from COM
        /// through late binding.
        /// </summary>
        [DispId(0x6802000C)]
        object oStatusPanel { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6802000C)] [param: In, MarshalAs(UnmanagedType.IDispatch)]
        set; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6802000C)] [return: MarshalAs(UnmanagedType.IDispatch)]
        get; }
        [DispId(0x6802000B)]
        bool Enabled { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6802000B)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6802000B)] [param: In]
        set; }
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030094)]
        void Refresh();
        [DispId(0x6802000A)]
        bool bDirty { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6802000A)] [param: In]
        set; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6802000A)]
        get; }
        [DispId(0x68020009)]
        bool bReadOnly { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68020009)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68020009)] [param: In]
        set; }
        [DispId(0x68020008)]
        bool bHidePreise { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68020008)] [param: In]
        set; }
        /// <summary>
        /// Declared as object and marshaled as Struct, this write-only value crosses the boundary
        /// as a VARIANT, so the COM side decides how to read its actual type.
        /// </summary>
        [DispId(0x68020007)]
        object bIsEasy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68020007)] [param: In, MarshalAs(UnmanagedType.Struct)]
        set; }
        /// <summary>
        /// This is also a VARIANT, readable and writable, so callers get back an object whose
        /// runtime type depends on what the COM side stored.
        /// </summary>
        [DispId(0x68020006)]
        object sProjWaehrung { [DispId(0x68020006), MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.Struct)]
        set; [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(0x68020006), MethodImpl(MethodImplOptions.InternalCall)]
        get; }
        [DispId(0x68020005)]
        string sProgKey { [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68020005)]
        get; [DispId(0x68020005), MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)]
        set; }
        /// <summary>
        /// TypeLibFunc 0x400 marks the accessors non-browsable; they stay callable, only hidden
        /// from browsing tools.
        /// </summary>
        [DispId(0x68020004)]
        object oToolbar { [return: MarshalAs(UnmanagedType.IDispatch)]
        [MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc((short) 0x400), DispId(0x68020004)]
        get; [TypeLibFunc((short) 0x400), DispId(0x68020004), MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.IDispatch)]
        set; }
        [DispId(0x68020003)]
        object oSuch { [TypeLibFunc((short) 0x400), MethodImpl(MethodImplOptions.InternalCall), DispId(0x68020003)] [param: MarshalAs(UnmanagedType.IDispatch), In]
        set; [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(0x68020003), TypeLibFunc((short) 0x400), MethodImpl(MethodImplOptions.InternalCall)]
        get; }
        /// <summary>
        /// The window handle is read-only and typed as a 32-bit int.
        /// </summary>
        [DispId(0x68020002)]
        int hwnd { [DispId(0x68020002), MethodImpl(MethodImplOptions.InternalCall)] get; }
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030097)]
        bool bSave();
        /// <summary>
        /// Both arguments are by reference, so the new number and the target id may be changed by
        /// the COM side before returning.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030098)]
        bool bSaveAs([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sNewProjNum, [In, Out] ref int lProjID2Change);
        [DispId(0x68020001)]
        string sFormName { [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x68020001), MethodImpl(MethodImplOptions.InternalCall)]
        get; [param: In, MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68020001)]
        set; }
        /// <summary>
        /// sD is marked optional without a default value, unlike bPapierkorb further down, which
        /// declares false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030099)]
        bool Assistent_ActionWanted([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sWanted, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)] ref string sD);
        /// <summary>
        /// The id and the number are both in/out, matching the pair that bRead takes.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003009A)]
        bool bProjDelete([In, Out] ref int lProjID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sProjNr);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003009B)]
        bool Projekt_File_Scanning([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sProjektNr_alt, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sProjektNr_neu);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600300A7)]
        bool bProjekt_delete([In, Out] ref int lProjektId);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600300A8)]
        bool bProjekt_rename([In, Out] ref int lProjektId);
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600300A9)]
        string GetIDList_ProjAdr();
        /// <summary>
        /// When bPapierkorb is omitted, the declared default false is passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600300B1)]
        bool bLoeschAllLvs([In, Out] ref int lProId, [Optional, In, Out, DefaultParameterValue(false)] ref bool bPapierkorb);
        /// <summary>
        /// The database and record set wrapper objects are passed as COM interfaces by reference,
        /// so the callee can replace the caller's references. Pass variables, not expressions.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600300B2)]
        bool bLoeschLV([In, Out, MarshalAs(UnmanagedType.Interface)] ref bp_Databasewrapper.Database DbProOpt, [In, Out, MarshalAs(UnmanagedType.Interface)] ref bp_Databasewrapper.RecordSet RsProLvOpt, [In, Out] ref int lLvid, [In, Out, Optional] [DefaultParameterValue(false)] ref bool bPapierkorb);
        /// <summary>
        /// This is a read/write flag that is visible to both the managed and COM sides.
        /// </summary>
        [DispId(0x68020000)]
        bool bClicked_Yes { [DispId(0x68020000), MethodImpl(MethodImplOptions.InternalCall)] [param: In]
        set; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68020000)]
        get; }
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030131)]
        bool Save_Flex_ProjAdr_KostenTR();
        [DispId(0x68020132)]
        bool bIsRVProjekt { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68020132)]
        get; [DispId(0x68020132), MethodImpl(MethodImplOptions.InternalCall)] [param: In]
        set; }
        /// <summary>
        /// This is a by-ref setter pair like the project number. Here the setter is declared before
        /// the getter, while ActivTab below lists the getter first; that order reflects the slot
        /// layout and must not be normalized.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68020133)]
        void set_lLvId_Positioniert([In, Out] ref int p0);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68020133), SpecialName]
        int get_lLvId_Positioniert();
        [DispId(0x68020134), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        short get_ActivTab();
        [DispId(0x68020134), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        void set_ActivTab([In, Out] ref short p0);
        /// <summary>
        /// lAppHutStrukturId also uses a by-ref setter pair with the setter declared first. Keep
        /// that order.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68020136)]
        void set_lAppHutStrukturId([In, Out] ref int p0);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68020136), SpecialName]
        int get_lAppHutStrukturId();
        /// <summary>
        /// sInfo follows the same get_/set_ pattern as sProjNum, with its string setter taken by
        /// reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68020135)] [return: MarshalAs(UnmanagedType.BStr)]
        string get_sInfo();
        [DispId(0x68020135), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        void set_sInfo([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
    }
}
