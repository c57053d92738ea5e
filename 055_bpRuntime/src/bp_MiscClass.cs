/*
 * Declares a managed wrapper for a COM class: creating it and calling its members passes each call
 * to the registered COM component. No method has a C# body. Each one is marked as a runtime
 * internal call, so the CLR marshals the arguments and forwards the call to the COM object.
 * Strings are sent as BSTRs, and objects are sent as IDispatch pointers or VARIANTs. Many
 * parameters are passed by reference, so the component can write values back into the caller's
 * variables. The class has no fields of its own.
 */
namespace bp_Runtime
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using VBA;

    /// <summary>
    /// ComImport together with this Guid makes constructing the class create the COM object
    /// registered under that CLSID. If that class is not registered, construction throws a
    /// COMException.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("C4E16C02-F312-4763-965E-FD2B7CC68BBD"), ComImport]
    public class bp_MiscClass : _bp_Misc, bp_Misc
    {
        /// <summary>
        /// objApp is marshalled as an IDispatch pointer, so it must be a COM-visible object. lAppID
        /// and sAppname are optional and may be left out.
        /// </summary>
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void AppInfo_Show([MarshalAs(UnmanagedType.IDispatch)] ref object objApp, [Optional] ref int lAppID, [Optional, MarshalAs(UnmanagedType.BStr)] ref string sAppname);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030003)]
        public virtual extern void AppInfo_Unload([MarshalAs(UnmanagedType.IDispatch)] ref object objApp);
        /// <summary>
        /// Takes the same three parameters as AppInfo_Show, but its matching BootInfo_Unload takes
        /// no object at all.
        /// </summary>
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void BootInfo_Show([MarshalAs(UnmanagedType.IDispatch)] ref object objApp, [Optional] ref int lAppID, [Optional, MarshalAs(UnmanagedType.BStr)] ref string sAppname);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030005)]
        public virtual extern void BootInfo_Unload();
        /// <summary>
        /// eWebAdress is an enum passed by reference. OtherWebAdress is optional and is sent as a
        /// BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030006)]
        public virtual extern void GoToWeb(ref enumWWW_Contact eWebAdress, [Optional, MarshalAs(UnmanagedType.BStr)] ref string OtherWebAdress);
        /// <summary>
        /// If txtChkHinweis and bChecked are left out, they default to an empty string and false.
        /// bChecked is passed by reference, so the component can write a value back into it.
        /// </summary>
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern short Message([MarshalAs(UnmanagedType.BStr)] ref string sText, [MarshalAs(UnmanagedType.BStr)] ref string sTitel, ref VbMsgBoxStyle vbMsgIcon, [Optional, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")] ref string txtChkHinweis, [Optional, DefaultParameterValue(false)] ref bool bChecked);
        /// <summary>
        /// Unlike Message, every parameter here is passed by value. The caller gets nothing back
        /// except the VbMsgBoxResult.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030008)]
        public virtual extern VbMsgBoxResult MsgBoxExt([MarshalAs(UnmanagedType.BStr)] string sPrompt, [Optional] VbMsgBoxStyle eButtons, [Optional, MarshalAs(UnmanagedType.BStr)] string sTitle, [Optional, MarshalAs(UnmanagedType.BStr)] string sHelpFile, [Optional, MarshalAs(UnmanagedType.BStr)] string sContext, [Optional] bool bModless);
        /// <summary>
        /// sKeys and lAnzKeys are passed by reference, so the component can hand back an array and
        /// an int through them alongside the bool result.
        /// </summary>
        [DispId(0x6003000b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool Registry_GetKeys(ref enumRegistry_HKEY eHKey, [MarshalAs(UnmanagedType.BStr)] string sPfad, ref Array sKeys, ref int lAnzKeys);
        [DispId(0x6003000c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool Registry_DeleteKey(ref enumRegistry_HKEY eHKey, [MarshalAs(UnmanagedType.BStr)] ref string sKeyName);
        /// <summary>
        /// The return value is marshalled from a BSTR. sDefault is optional and passed by
        /// reference.
        /// </summary>
        [DispId(0x6003000d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string Registry_GetEntry(ref enumRegistry_HKEY eHKey, [MarshalAs(UnmanagedType.BStr)] string sPfad, [MarshalAs(UnmanagedType.BStr)] string EntryName, [MarshalAs(UnmanagedType.BStr), Optional] ref string sDefault);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000e)]
        public virtual extern bool Registry_SetEntry(ref enumRegistry_HKEY eHKey, [MarshalAs(UnmanagedType.BStr)] ref string sPfad, [MarshalAs(UnmanagedType.BStr)] ref string EntryName, [MarshalAs(UnmanagedType.BStr)] ref string vValue);
        [DispId(0x6003000f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool Registry_CreateKey(ref enumRegistry_HKEY eHKey, [MarshalAs(UnmanagedType.BStr)] string sNewKeyName);
        /// <summary>
        /// Entries, Values and AnzEntries are all passed by reference, so the component can return
        /// two arrays and a count in a single call.
        /// </summary>
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool Registry_GetEntries(ref enumRegistry_HKEY eHKey, [MarshalAs(UnmanagedType.BStr)] string sPfad, ref Array Entries, ref Array Values, ref int AnzEntries);
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool Registry_DeleteEntry(ref enumRegistry_HKEY eHKey, [MarshalAs(UnmanagedType.BStr)] string sKeyName, [MarshalAs(UnmanagedType.BStr)] string EntryName);
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string WinPfad([MarshalAs(UnmanagedType.BStr)] ref string sKennung);
        /// <summary>
        /// vToSet is marshalled as a VARIANT, so any value that fits in a VARIANT can be passed.
        /// </summary>
        [DispId(0x60030013), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern short Calletra_Schreiben([MarshalAs(UnmanagedType.BStr)] ref string sAppGruppenname, [MarshalAs(UnmanagedType.BStr)] ref string sAppKey, [MarshalAs(UnmanagedType.Struct)] ref object vToSet);
        /// <summary>
        /// Both vSetDefault and the return value are marshalled as VARIANTs, so the caller receives
        /// a plain object and must cast it.
        /// </summary>
        [DispId(0x60030014), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object Calletra_Eintrag([MarshalAs(UnmanagedType.BStr)] ref string sAppGruppenname, [MarshalAs(UnmanagedType.BStr)] ref string sAppKey, [MarshalAs(UnmanagedType.Struct)] ref object vSetDefault);
    }
}
