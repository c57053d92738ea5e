/*
 * Declares a hidden COM interface through which managed code drives an existing COM object. No
 * member has a managed body: each is marked InternalCall and carries a DispId, so the runtime
 * forwards every call to the COM object. Strings cross as BSTRs, objects as IDispatch, interface
 * pointers or VARIANTs. Most method arguments are ref In/Out, so the callee can write back into
 * the caller's variables. Properties whose COM setter takes its value by reference appear as
 * explicit get_/set_ method pairs.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace bp_Pro
{
    /// <summary>
    /// ComImport and the Guid bind this interface to the interface identifier the COM object must
    /// answer, so casting an object that lacks it throws InvalidCastException. With no
    /// InterfaceType attribute the interface is dual, and its members take vtable slots after
    /// IDispatch's seven methods in declaration order. Inserting, removing or reordering members
    /// shifts every later slot, so calls reach the wrong COM method.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [Guid("13504B0A-F758-4228-AF1B-2F8EF064CD84")]
    public interface bp_Projekt___v0
    {
        /// <summary>
        /// Only a setter is declared, so managed code can push this flag but never read it back
        /// through this interface.
        /// </summary>
        [DispId(1745027090)]
        bool bDontAsk_Delete
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027090)]
            [param: In]
            set;
        }

        [DispId(1745027089)]
        bool bIsHandwerker
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027089)]
            [param: In]
            set;
        }

        /// <summary>
        /// A failing HRESULT from this or any other member is thrown as an exception, so the int
        /// return value carries only the success result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809365)]
        int lNeu();

        [DispId(1745027088)]
        string sAdrSortField
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027088)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }

        /// <summary>
        /// sWanted travels as a BSTR in both directions, so the caller must pass a variable. After
        /// the call, that variable holds whatever the COM method left in it, which need not be the
        /// text that was sent.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809373)]
        int SchnelldruckWanted([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string sWanted);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809392)]
        void SelAuftraggeberAdr();

        /// <summary>
        /// DispId -512 is the standard OLE dispatch id for a Font property, so automation clients
        /// find it by that fixed id. The value crosses as a stdole.StdFont interface pointer both
        /// ways.
        /// </summary>
        [DispId(-512)]
        stdole.StdFont Font
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(-512)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(-512)]
            [param: In]
            [param: MarshalAs(UnmanagedType.Interface)]
            set;
        }

        /// <summary>
        /// Read-only here: there is no setter, so the value can only come from the COM object.
        /// </summary>
        [DispId(1745027087)]
        int lProjID
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027087)]
            get;
        }

        /// <summary>
        /// A C# property cannot have a setter that takes its value by reference, so this property
        /// is exposed as two SpecialName methods sharing one DispId. Callers use them as methods,
        /// for example obj.set_sProjNum(ref s).
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027086)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_sProjNum();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027086)]
        void set_sProjNum([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string p0);

        [DispId(1745027085)]
        string sProjBez
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027085)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027085)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Both arguments are In/Out, so lProjID and sProjNum in the caller's variables may hold
        /// updated values when the call returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809413)]
        bool bRead([In] [Out] ref int lProjID, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string sProjNum);

        /// <summary>
        /// Returns nothing despite its prefix. The flag is passed by reference, so a local variable
        /// rather than a literal must be supplied.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809414)]
        void bSetProNrEnabled([In] [Out] ref bool bTrueOrFalse);

        /// <summary>
        /// lAdrID is In/Out, so the caller's variable may be changed by the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809449)]
        void FillAuftraggeberLabels([In] [Out] ref int lAdrID);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809489)]
        bool Save_Flex_flPrAdr();

        /// <summary>
        /// Typed as object but marshalled as a raw IDispatch pointer, so managed code reaches the
        /// panel's members only through late binding such as dynamic.
        /// </summary>
        [DispId(1745027084)]
        object oStatusPanel
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027084)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027084)]
            [param: In]
            [param: MarshalAs(UnmanagedType.IDispatch)]
            set;
        }

        /// <summary>
        /// Reads and writes go straight to the COM object; nothing is cached on the managed side.
        /// </summary>
        [DispId(1745027083)]
        bool Enabled
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027083)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027083)]
            [param: In]
            set;
        }

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809492)]
        void Refresh();

        [DispId(1745027082)]
        bool bDirty
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027082)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027082)]
            [param: In]
            set;
        }

        /// <summary>
        /// Like bDirty above, both accessors share one DispId and call the COM object directly on
        /// every access.
        /// </summary>
        [DispId(1745027081)]
        bool bReadOnly
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027081)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027081)]
            [param: In]
            set;
        }

        [DispId(1745027080)]
        bool bHidePreise
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027080)]
            [param: In]
            set;
        }

        /// <summary>
        /// Marshalled as a VARIANT, so the boxed value's managed type picks the VARIANT type. For
        /// example, a bool becomes VT_BOOL and an int becomes VT_I4. Only a setter exists.
        /// </summary>
        [DispId(1745027079)]
        object bIsEasy
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027079)]
            [param: In]
            [param: MarshalAs(UnmanagedType.Struct)]
            set;
        }

        /// <summary>
        /// Also a VARIANT: the getter returns a boxed value whose managed type follows the VARIANT
        /// type the COM object hands back, so callers should check the type before casting.
        /// </summary>
        [DispId(1745027078)]
        object sProjWaehrung
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027078)]
            [return: MarshalAs(UnmanagedType.Struct)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027078)]
            [param: In]
            [param: MarshalAs(UnmanagedType.Struct)]
            set;
        }

        [DispId(1745027077)]
        string sProgKey
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027077)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027077)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// FNonBrowsable only hides the member from type browsers; it stays fully callable here.
        /// </summary>
        [DispId(1745027076)]
        object oToolbar
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
            [DispId(1745027076)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
            [DispId(1745027076)]
            [param: In]
            [param: MarshalAs(UnmanagedType.IDispatch)]
            set;
        }

        /// <summary>
        /// Same IDispatch marshalling as oToolbar. The attribute order on the setter has no effect
        /// on the call.
        /// </summary>
        [DispId(1745027075)]
        object oSuch
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
            [DispId(1745027075)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027075)]
            [TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
            [param: In]
            [param: MarshalAs(UnmanagedType.IDispatch)]
            set;
        }

        [DispId(1745027074)]
        int hwnd
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027074)]
            get;
        }

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809495)]
        bool bSave();

        /// <summary>
        /// sNewProjNum and lProjID2Change are both written back, so the caller sees whatever values
        /// the COM method leaves in them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809496)]
        bool bSaveAs([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string sNewProjNum, [In] [Out] ref int lProjID2Change);

        [DispId(1745027073)]
        string sFormName
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027073)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027073)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// sD carries [Optional] with no default value, unlike the bool flags further down, which
        /// default to false. It is still passed by reference and written back.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809497)]
        bool Assistent_ActionWanted([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string sWanted, [In] [Out] [Optional] [MarshalAs(UnmanagedType.BStr)] ref string sD);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809498)]
        bool bProjDelete([In] [Out] ref int lProjID, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string sProjNr);

        /// <summary>
        /// Both BSTR arguments are In/Out, so either string may be changed in the caller's
        /// variables on return.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809499)]
        bool Projekt_File_Scanning([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string sProjektNr_alt, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string sProjektNr_neu);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809511)]
        bool bProjekt_delete([In] [Out] ref int lProjektId);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809512)]
        bool bProjekt_rename([In] [Out] ref int lProjektId);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809513)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetIDList_ProjAdr();

        /// <summary>
        /// When omitted, bPapierkorb defaults to false through DefaultParameterValue. Like lProId,
        /// it is written back on return.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809521)]
        bool bLoeschAllLvs([In] [Out] ref int lProId, [In] [Out] [Optional] [DefaultParameterValue(false)] ref bool bPapierkorb);

        /// <summary>
        /// The database and recordset interface pointers are passed by reference, so the COM method
        /// can hand back different objects in the caller's variables. lLvid and bPapierkorb behave
        /// as in bLoeschAllLvs.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809522)]
        bool bLoeschLV([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref bp_Databasewrapper.Database DbProOpt, [In] [Out] [MarshalAs(UnmanagedType.Interface)] ref bp_Databasewrapper.RecordSet RsProLvOpt, [In] [Out] ref int lLvid, [In] [Out] [Optional] [DefaultParameterValue(false)] ref bool bPapierkorb);

        [DispId(1745027072)]
        bool bClicked_Yes
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027072)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027072)]
            [param: In]
            set;
        }

        /// <summary>
        /// Returns the COM method's bool; any failing HRESULT surfaces as an exception instead of a
        /// false result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809649)]
        bool Save_Flex_ProjAdr_KostenTR();

        [DispId(1745027378)]
        bool bIsRVProjekt
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027378)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027378)]
            [param: In]
            set;
        }

        /// <summary>
        /// This pair declares the setter before the getter, unlike the ActivTab pair below.
        /// Declaration order fixes vtable slots, so keep each pair in the order written.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027379)]
        void set_lLvId_Positioniert([In] [Out] ref int p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027379)]
        int get_lLvId_Positioniert();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027380)]
        short get_ActivTab();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027380)]
        void set_ActivTab([In] [Out] ref short p0);

        /// <summary>
        /// Setter first again, matching the COM layout; swapping it with get_lAppHutStrukturId
        /// would swap their slots.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027382)]
        void set_lAppHutStrukturId([In] [Out] ref int p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027382)]
        int get_lAppHutStrukturId();

        /// <summary>
        /// DispIds do not follow declaration order here: 1745027381 comes after 1745027382. DispIds
        /// only serve late-bound calls, while vtable calls depend on position.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027381)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_sInfo();

        /// <summary>
        /// Takes its value by reference as a BSTR, so the caller's string variable may be replaced
        /// by the COM method.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027381)]
        void set_sInfo([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string p0);
    }
}
