/*
 * Declares the managed view of a COM dual interface, so .NET code can drive an existing COM
 * project component. Each member has no managed body: the runtime forwards the call to the COM
 * object, and the DispId names the dispatch member. At the boundary, strings cross as BStr,
 * objects cross as IDispatch or VARIANT, and StdFont crosses as an interface pointer. Many
 * arguments are passed by reference in and out, so the component can write back into the caller's
 * variables.
 */
namespace bp_Pro
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using global::bp_Databasewrapper;
    using global::stdole;

    /// <summary>
    /// ComImport with no InterfaceType attribute makes the runtime bind this as a dual interface,
    /// through vtable slots in declaration order. Members must keep exactly this order, count and
    /// signature, or calls reach the wrong COM method. FHidden only hides the type from
    /// type-library browsers.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden), Guid("C8F32BAC-4529-4A4B-88E7-617021A28464")]
    public interface bp_Projekt___v1
    {
        /// <summary>
        /// Set-only, because the COM type exposes no getter, so managed code cannot read the value
        /// back.
        /// </summary>
        [DispId(0x68030012)]
        bool bDontAsk_Delete { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030012)]
[param: In]
set; }
        [DispId(0x68030011)]
        bool bIsHandwerker { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030011)]
[param: In]
set; }
        /// <summary>
        /// InternalCall marks a method with no managed body; the runtime routes it through the COM
        /// interface.
        /// </summary>
        [DispId(0x60030015), MethodImpl(MethodImplOptions.InternalCall)]
        int lNeu();
        [DispId(0x68030010)]
        string sAdrSortField { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030010)]
[return: MarshalAs(UnmanagedType.BStr)]
get; }
        /// <summary>
        /// sWanted crosses as a BStr by reference, so after the call the caller's variable may hold
        /// a string written by the component.
        /// </summary>
        [DispId(0x6003001D), MethodImpl(MethodImplOptions.InternalCall)]
        int SchnelldruckWanted([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sWanted);
        [DispId(0x60030030), MethodImpl(MethodImplOptions.InternalCall)]
        void SelAuftraggeberAdr();
        /// <summary>
        /// -512 is the standard dispatch id for a control's font property; the StdFont object
        /// crosses as a COM interface pointer in both directions.
        /// </summary>
        [DispId(-512)]
        StdFont Font { [MethodImpl(MethodImplOptions.InternalCall), DispId(-512)]
[return: MarshalAs(UnmanagedType.Interface)]
get; [MethodImpl(MethodImplOptions.InternalCall), DispId(-512)]
[param: In, MarshalAs(UnmanagedType.Interface)]
set; }
        [DispId(0x6803000F)]
        int lProjID { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000F)]
get; }
        /// <summary>
        /// The get and put for sProjNum share one DispId but are declared as methods because the
        /// put receives its value by reference, which a C# property cannot express. SpecialName
        /// marks them as accessors, and callers invoke get_sProjNum and set_sProjNum directly.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x6803000E)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_sProjNum();
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x6803000E)]
        void set_sProjNum([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [DispId(0x6803000D)]
        string sProjBez { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000D)]
[return: MarshalAs(UnmanagedType.BStr)]
get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000D)]
[param: In, MarshalAs(UnmanagedType.BStr)]
set; }
        /// <summary>
        /// Both arguments are in/out references, so the caller's lProjID and sProjNum variables can
        /// change during the call; pass copies if the originals are still needed.
        /// </summary>
        [DispId(0x60030045), MethodImpl(MethodImplOptions.InternalCall)]
        bool bRead([In, Out] ref int lProjID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sProjNum);
        [DispId(0x60030046), MethodImpl(MethodImplOptions.InternalCall)]
        void bSetProNrEnabled([In, Out] ref bool bTrueOrFalse);
        [DispId(0x60030069), MethodImpl(MethodImplOptions.InternalCall)]
        void FillAuftraggeberLabels([In, Out] ref int lAdrID);
        [DispId(0x60030091), MethodImpl(MethodImplOptions.InternalCall)]
        bool Save_Flex_flPrAdr();
        /// <summary>
        /// Any object assigned here is marshaled as an IDispatch pointer, so reading it back gives
        /// a late-bound COM object rather than a typed one.
        /// </summary>
        [DispId(0x6803000C)]
        object oStatusPanel { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000C)]
[return: MarshalAs(UnmanagedType.IDispatch)]
get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000C)]
[param: In, MarshalAs(UnmanagedType.IDispatch)]
set; }
        [DispId(0x6803000B)]
        bool Enabled { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000B)]
get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000B)]
[param: In]
set; }
        [DispId(0x60030094), MethodImpl(MethodImplOptions.InternalCall)]
        void Refresh();
        [DispId(0x6803000A)]
        bool bDirty { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000A)]
get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000A)]
[param: In]
set; }
        [DispId(0x68030009)]
        bool bReadOnly { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030009)]
get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030009)]
[param: In]
set; }
        [DispId(0x68030008)]
        bool bHidePreise { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030008)]
[param: In]
set; }
        /// <summary>
        /// Typed as a VARIANT despite its name, and set-only. The marshaler wraps whatever object
        /// is assigned, such as a bool or an int, in a VARIANT without checking its type.
        /// </summary>
        [DispId(0x68030007)]
        object bIsEasy { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030007)]
[param: In, MarshalAs(UnmanagedType.Struct)]
set; }
        /// <summary>
        /// The getter returns a boxed VARIANT whose runtime type is whatever the component stored,
        /// so check the type before casting.
        /// </summary>
        [DispId(0x68030006)]
        object sProjWaehrung { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030006)]
[return: MarshalAs(UnmanagedType.Struct)]
get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030006)]
[param: In, MarshalAs(UnmanagedType.Struct)]
set; }
        [DispId(0x68030005)]
        string sProgKey { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030005)]
[return: MarshalAs(UnmanagedType.BStr)]
get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030005)]
[param: In, MarshalAs(UnmanagedType.BStr)]
set; }
        /// <summary>
        /// FNonBrowsable hides these accessors from type-library browsers, but they remain callable
        /// through the vtable.
        /// </summary>
        [DispId(0x68030004)]
        object oToolbar { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030004), TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
[return: MarshalAs(UnmanagedType.IDispatch)]
get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030004), TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
[param: In, MarshalAs(UnmanagedType.IDispatch)]
set; }
        [DispId(0x68030003)]
        object oSuch { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030003), TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
[return: MarshalAs(UnmanagedType.IDispatch)]
get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030003), TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
[param: In, MarshalAs(UnmanagedType.IDispatch)]
set; }
        /// <summary>
        /// Get-only: the window handle comes back as a 32-bit int, and there is no setter.
        /// </summary>
        [DispId(0x68030002)]
        int hwnd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030002)]
get; }
        [DispId(0x60030097), MethodImpl(MethodImplOptions.InternalCall)]
        bool bSave();
        /// <summary>
        /// Both arguments are in/out references, so the new number and the id can come back
        /// changed.
        /// </summary>
        [DispId(0x60030098), MethodImpl(MethodImplOptions.InternalCall)]
        bool bSaveAs([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sNewProjNum, [In, Out] ref int lProjID2Change);
        [DispId(0x68030001)]
        string sFormName { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030001)]
[return: MarshalAs(UnmanagedType.BStr)]
get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030001)]
[param: In, MarshalAs(UnmanagedType.BStr)]
set; }
        /// <summary>
        /// sD is Optional with no default, so COM-aware callers may omit it; when supplied, it is
        /// still passed by reference and may be overwritten.
        /// </summary>
        [DispId(0x60030099), MethodImpl(MethodImplOptions.InternalCall)]
        bool Assistent_ActionWanted([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sWanted, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string sD);
        [DispId(0x6003009A), MethodImpl(MethodImplOptions.InternalCall)]
        bool bProjDelete([In, Out] ref int lProjID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sProjNr);
        [DispId(0x6003009B), MethodImpl(MethodImplOptions.InternalCall)]
        bool Projekt_File_Scanning([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sProjektNr_alt, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sProjektNr_neu);
        [DispId(0x600300A7), MethodImpl(MethodImplOptions.InternalCall)]
        bool bProjekt_delete([In, Out] ref int lProjektId);
        [DispId(0x600300A8), MethodImpl(MethodImplOptions.InternalCall)]
        bool bProjekt_rename([In, Out] ref int lProjektId);
        [DispId(0x600300A9), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetIDList_ProjAdr();
        /// <summary>
        /// DefaultParameterValue(false) supplies false for bPapierkorb when the caller omits it, so
        /// omitting it and passing false explicitly are the same call.
        /// </summary>
        [DispId(0x600300B1), MethodImpl(MethodImplOptions.InternalCall)]
        bool bLoeschAllLvs([In, Out] ref int lProId, [In, Out, Optional, DefaultParameterValue(false)] ref bool bPapierkorb);
        /// <summary>
        /// The Database and RecordSet wrappers cross as interface pointers by reference. The
        /// component can therefore hand back a different object in either argument, replacing the
        /// caller's reference.
        /// </summary>
        [DispId(0x600300B2), MethodImpl(MethodImplOptions.InternalCall)]
        bool bLoeschLV([In, Out, MarshalAs(UnmanagedType.Interface)] ref Database DbProOpt, [In, Out, MarshalAs(UnmanagedType.Interface)] ref RecordSet RsProLvOpt, [In, Out] ref int lLvid, [In, Out, Optional, DefaultParameterValue(false)] ref bool bPapierkorb);
        [DispId(0x68030000)]
        bool bClicked_Yes { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030000)]
get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030000)]
[param: In]
set; }
        [DispId(0x60030131), MethodImpl(MethodImplOptions.InternalCall)]
        bool Save_Flex_ProjAdr_KostenTR();
        [DispId(0x68030132)]
        bool bIsRVProjekt { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030132)]
get; [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030132)]
[param: In]
set; }
        /// <summary>
        /// These accessor pairs follow the vtable order, not their DispIds: set before get here,
        /// get before set for ActivTab, and 0x68030136 before 0x68030135. Sorting them would shift
        /// the slots.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030133)]
        void set_lLvId_Positioniert([In, Out] ref int p0);
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030133)]
        int get_lLvId_Positioniert();
        /// <summary>
        /// short maps to a 16-bit COM integer; a tab index outside -32768 to 32767 cannot be
        /// passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030134)]
        short get_ActivTab();
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030134)]
        void set_ActivTab([In, Out] ref short p0);
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030136)]
        void set_lAppHutStrukturId([In, Out] ref int p0);
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030136)]
        int get_lAppHutStrukturId();
        /// <summary>
        /// sInfo follows the same pattern as sProjNum: a BStr getter, plus a setter that takes its
        /// string by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030135)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_sInfo();
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030135)]
        void set_sInfo([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
    }
}
