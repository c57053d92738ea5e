/*
 * Gives each component a type that callers declare and construct in one step. Using new on one of
 * these interfaces builds the class named in its CoClass attribute and returns the interface, so
 * callers never name the class. Several interfaces also extend an event interface, which lets
 * handlers be attached on the same reference. _bp_Misc is the one default interface spelled out
 * here, with each method and DispId its callers bind to.
 */
namespace bp_Runtime
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using VBA;

    /// <summary>
    /// The coclass interfaces that callers type with and create with New. Each carries the IID of
    /// its class's default interface; CoClass names the class that New creates, which here is the
    /// stand-in server in stubs/bp_Runtime, since the registered component is not to be had.
    /// Members declared here are those callers use that the default interface does not carry.
    /// </summary>
    [ComImport, Guid("DE89BB8B-74D4-46F1-A3CC-D3DB5408A626"), CoClass(typeof(AldeTra_LizenzStandIn))]
    public interface AldeTra_Lizenz : _AldeTra_Lizenz
    {
        /// <summary>
        /// Application, ErrNumber and ErrDescription use 1745027074 down to 1745027072 (0x68030002
        /// to 0x68030000) in declaration order. The setter's IDispatch is marked In, so no
        /// replacement object comes back.
        /// </summary>
        [DispId(1745027074)]
        object Application { [return: MarshalAs(UnmanagedType.IDispatch)] get; [param: MarshalAs(UnmanagedType.IDispatch), In] set; }
        [DispId(1745027073)]
        int ErrNumber { get; }
        [DispId(1745027072)]
        string ErrDescription { [return: MarshalAs(UnmanagedType.BStr)] get; }
        /// <summary>
        /// A second read-only int, at 1745027098 (0x6803001A), with its own id separate from
        /// ErrNumber's.
        /// </summary>
        [DispId(1745027098)]
        int lErrorNumber { get; }
    }

    [ComImport, Guid("341E5BBC-01F4-4B75-A870-6CAB61FFB3F8"), CoClass(typeof(bp_LSStandIn))]
    public interface bp_LS : _bp_LS, __bp_LS_Event
    {
        /// <summary>
        /// Returns typeCorporateData by value, so each read builds a new struct from its six BStr
        /// fields, and changing that copy does not change the component.
        /// </summary>
        [DispId(1745027079)]
        typeCorporateData CorporateData_Customer { get; }
    }

    /// <summary>
    /// Adds nothing to _bp_Post. Extending __bp_Post_Event lets PostReceive handlers be attached on
    /// a bp_Post reference.
    /// </summary>
    [ComImport, Guid("4647D949-9414-4763-A292-8A2096318E64"), CoClass(typeof(bp_PostStandIn))]
    public interface bp_Post : _bp_Post, __bp_Post_Event
    {
    }

    /// <summary>
    /// The clip's current entry: SetData stores it in a storage area, GetData loads it back.
    /// </summary>
    [ComImport, Guid("F06E609E-B317-4FF3-86A4-65EDAD6AB28A"), CoClass(typeof(bp_ClipStandIn))]
    public interface bp_Clip : _bp_Clip
    {
        /// <summary>
        /// These members carry no DispId attributes, unlike those of AldeTra_Lizenz and bp_LS. Each
        /// string is marshalled as a BStr in both directions.
        /// </summary>
        string sModul { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
        string sTag { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
        string sFile { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
        string sIDList { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
        /// <summary>
        /// CLIP_ACT_Copy and BP_CLIP_COPY are the same value, 1, so either spelling compares equal
        /// when eAction is read back.
        /// </summary>
        enumCLIP_Action eAction { get; set; }
    }

    [ComImport, Guid("F0E11756-4C97-4653-A8D2-7084EA2D899D"), CoClass(typeof(bp_MeterStandIn))]
    public interface bp_Meter : _bp_Meter, __bp_Meter_Event
    {
        /// <summary>
        /// The value the meter stands at, as last set by AllgmeterStart or an update.
        /// </summary>
        int lAktWert { get; }
    }

    /// <summary>
    /// bp_Fehler, bp_Misc, bp_User and bp_bffDialog declare nothing of their own, so every member
    /// reached through them comes from the default interface they extend.
    /// </summary>
    [ComImport, Guid("EE9D18C6-95CD-4600-B70D-DEF0AAE61E88"), CoClass(typeof(bp_FehlerStandIn))]
    public interface bp_Fehler : _bp_Fehler
    {
    }

    /// <summary>
    /// Its Guid equals _bp_Misc's below, so casting to either interface asks the object for the
    /// same IID.
    /// </summary>
    [ComImport, Guid("283FAC79-4135-4AFD-A339-AAA7FD97E381"), CoClass(typeof(bp_MiscStandIn))]
    public interface bp_Misc : _bp_Misc
    {
    }

    [ComImport, Guid("7D1D791F-4E79-4FBF-A05E-4D6B1617C8B0"), CoClass(typeof(bp_UserStandIn))]
    public interface bp_User : _bp_User
    {
    }

    [ComImport, Guid("43719C7E-C7EE-4A58-AEB1-EA15A23CE771"), CoClass(typeof(bp_RegisterStandIn))]
    public interface bp_Register : _bp_Register
    {
        /// <summary>
        /// True once the usage register has decided that the application must quit.
        /// </summary>
        bool EndApplication { get; }
    }

    [ComImport, Guid("7ECCECDE-80C6-4307-8A35-415155F137EC"), CoClass(typeof(bp_bffDialogStandIn))]
    public interface bp_bffDialog : _bp_bffDialog
    {
    }

    /// <summary>
    /// Default interface of bp_MiscClass, with the members and DispIds the class declares.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("283FAC79-4135-4AFD-A339-AAA7FD97E381")]
    [ComImport]
    public interface _bp_Misc
    {
        /// <summary>
        /// Because _bp_Misc is a dual ComImport interface, early-bound calls use vtable slots in
        /// declaration order, so members must not be reordered or removed even when their DispIds
        /// stay right. lAppID and sAppname are Optional, and C# callers may omit them.
        /// </summary>
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        void AppInfo_Show([MarshalAs(UnmanagedType.IDispatch)] ref object objApp, [Optional] ref int lAppID, [Optional, MarshalAs(UnmanagedType.BStr)] ref string sAppname);
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        void AppInfo_Unload([MarshalAs(UnmanagedType.IDispatch)] ref object objApp);
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        void BootInfo_Show([MarshalAs(UnmanagedType.IDispatch)] ref object objApp, [Optional] ref int lAppID, [Optional, MarshalAs(UnmanagedType.BStr)] ref string sAppname);
        /// <summary>
        /// Takes no arguments, unlike AppInfo_Unload, which needs the objApp reference.
        /// </summary>
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall)]
        void BootInfo_Unload();
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        void GoToWeb(ref enumWWW_Contact eWebAdress, [Optional, MarshalAs(UnmanagedType.BStr)] ref string OtherWebAdress);
        /// <summary>
        /// When omitted, txtChkHinweis defaults to an empty string and bChecked to false. bChecked
        /// goes by reference, so the component can hand a changed value back in it.
        /// </summary>
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall)]
        short Message([MarshalAs(UnmanagedType.BStr)] ref string sText, [MarshalAs(UnmanagedType.BStr)] ref string sTitel, ref VbMsgBoxStyle vbMsgIcon, [Optional, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")] ref string txtChkHinweis, [Optional, DefaultParameterValue(false)] ref bool bChecked);
        /// <summary>
        /// Unlike Message, every argument goes by value, so only the VbMsgBoxResult comes back. The
        /// Optional parameters have no default values.
        /// </summary>
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        VbMsgBoxResult MsgBoxExt([MarshalAs(UnmanagedType.BStr)] string sPrompt, [Optional] VbMsgBoxStyle eButtons, [Optional, MarshalAs(UnmanagedType.BStr)] string sTitle, [Optional, MarshalAs(UnmanagedType.BStr)] string sHelpFile, [Optional, MarshalAs(UnmanagedType.BStr)] string sContext, [Optional] bool bModless);
        /// <summary>
        /// sKeys is a SAFEARRAY by reference, so the component can allocate or replace the array.
        /// lAnzKeys also goes by reference so a count can come back with it.
        /// </summary>
        [DispId(0x6003000b), MethodImpl(MethodImplOptions.InternalCall)]
        bool Registry_GetKeys(ref enumRegistry_HKEY eHKey, [MarshalAs(UnmanagedType.BStr)] string sPfad, ref Array sKeys, ref int lAnzKeys);
        [DispId(0x6003000c), MethodImpl(MethodImplOptions.InternalCall)]
        bool Registry_DeleteKey(ref enumRegistry_HKEY eHKey, [MarshalAs(UnmanagedType.BStr)] ref string sKeyName);
        /// <summary>
        /// sPfad and EntryName go by value while sDefault goes by reference, and the result is a
        /// BStr turned into a managed string.
        /// </summary>
        [DispId(0x6003000d), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string Registry_GetEntry(ref enumRegistry_HKEY eHKey, [MarshalAs(UnmanagedType.BStr)] string sPfad, [MarshalAs(UnmanagedType.BStr)] string EntryName, [MarshalAs(UnmanagedType.BStr), Optional] ref string sDefault);
        /// <summary>
        /// Every string here goes by reference, unlike in Registry_GetEntry, so callers need
        /// variables even for constant paths and names.
        /// </summary>
        [DispId(0x6003000e), MethodImpl(MethodImplOptions.InternalCall)]
        bool Registry_SetEntry(ref enumRegistry_HKEY eHKey, [MarshalAs(UnmanagedType.BStr)] ref string sPfad, [MarshalAs(UnmanagedType.BStr)] ref string EntryName, [MarshalAs(UnmanagedType.BStr)] ref string vValue);
        [DispId(0x6003000f), MethodImpl(MethodImplOptions.InternalCall)]
        bool Registry_CreateKey(ref enumRegistry_HKEY eHKey, [MarshalAs(UnmanagedType.BStr)] string sNewKeyName);
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall)]
        bool Registry_GetEntries(ref enumRegistry_HKEY eHKey, [MarshalAs(UnmanagedType.BStr)] string sPfad, ref Array Entries, ref Array Values, ref int AnzEntries);
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall)]
        bool Registry_DeleteEntry(ref enumRegistry_HKEY eHKey, [MarshalAs(UnmanagedType.BStr)] string sKeyName, [MarshalAs(UnmanagedType.BStr)] string EntryName);
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string WinPfad([MarshalAs(UnmanagedType.BStr)] ref string sKennung);
        [DispId(0x60030013), MethodImpl(MethodImplOptions.InternalCall)]
        short Calletra_Schreiben([MarshalAs(UnmanagedType.BStr)] ref string sAppGruppenname, [MarshalAs(UnmanagedType.BStr)] ref string sAppKey, [MarshalAs(UnmanagedType.Struct)] ref object vToSet);
        /// <summary>
        /// Returns a VARIANT as a boxed object. vSetDefault is a VARIANT by reference too, so
        /// callers pass an object variable and check the result's type before casting.
        /// </summary>
        [DispId(0x60030014), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Calletra_Eintrag([MarshalAs(UnmanagedType.BStr)] ref string sAppGruppenname, [MarshalAs(UnmanagedType.BStr)] ref string sAppKey, [MarshalAs(UnmanagedType.Struct)] ref object vSetDefault);
    }
}
