/*
 * Declares managed views of COM interfaces so .NET code can call into a COM library and receive
 * two parameterless notifications. Each interface holds only signatures, and the runtime routes
 * every call through COM using the declared Guid and DispId. Those values must match the COM type
 * library, or calls fail or reach the wrong member. The two pure IDispatch interfaces each carry
 * one void method, and each is paired with a delegate of the same empty signature. The dual
 * interfaces pass almost every argument by ref with [In, Out], so the COM side may overwrite the
 * caller's variables.
 */
namespace bp_Runtime
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using VBA;
    
    
    /// <summary>
    /// Dispatch-only interface: calls bind by DispId through IDispatch::Invoke rather than by
    /// vtable slot, so the DispId is what must stay fixed.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("CF22D220-534E-407D-BD6F-45A63892176F")]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __bp_LS
    {
        
        /// <summary>
        /// A COM call with DispId 1 reaches this member; it takes no arguments, so no data travels
        /// with it.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void ErrorEvent();
    }
    
    /// <summary>
    /// Has the same empty signature as ErrorEvent, so a handler of this type fits that member;
    /// ComVisible(false) keeps the delegate out of COM exports.
    /// </summary>
    [ComVisible(false)]
    public delegate void __bp_LS_ErrorEventEventHandler();
    
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("A8EEB6F1-0DD3-4BF5-814B-7B5D1839DB06")]
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __bp_Meter
    {
        
        /// <summary>
        /// Like ErrorEvent, this takes no arguments and is reached through DispId 1 on its own
        /// dispatch interface.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void Abbruch();
    }
    
    /// <summary>
    /// Matches the empty signature of Abbruch in the same way the other delegate matches
    /// ErrorEvent.
    /// </summary>
    [ComVisible(false)]
    public delegate void __bp_Meter_AbbruchEventHandler();
    
    /// <summary>
    /// No InterfaceType is given, so the default InterfaceIsDual applies and calls go through the
    /// vtable; member order here must follow the COM vtable, not just the DispIds.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("F06E609E-B317-4FF3-86A4-65EDAD6AB28A")]
    [ComImport()]
    public interface _bp_Clip
    {
        
        /// <summary>
        /// The enum is passed by ref with [In, Out], so the COM side can change the caller's
        /// variable as well as read it.
        /// </summary>
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Clear([In, Out] ref enumCLIP_DeleteArea eStorageArea);
        
        /// <summary>
        /// The string is marshaled as a BSTR and copied back after the call, so sText may hold a
        /// different value on return.
        /// </summary>
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void PlainText([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sText);
        
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetData([In, Out] ref enumCLIP_StorageArea eStorageArea);
        
        /// <summary>
        /// The returned BSTR is converted to a managed string by the marshaller; a null BSTR comes
        /// back as null.
        /// </summary>
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetData([In, Out] ref enumCLIP_StorageArea eStorageArea);
        
        /// <summary>
        /// Returns a 32-bit count computed from the BSTR list passed in, and the list may also be
        /// rewritten through the ref.
        /// </summary>
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetIDCount([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sIDList);
        
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsPlainTextLikeClipboard();
    }
    
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("EE9D18C6-95CD-4600-B70D-DEF0AAE61E88")]
    [ComImport()]
    public interface _bp_Fehler
    {
        
        /// <summary>
        /// The error object travels as an IDispatch reference and both texts are optional BSTRs;
        /// the VbMsgBoxResult return can be compared against the VBA button constants.
        /// </summary>
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        VbMsgBoxResult EMI([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object oErr, [In, Optional, MarshalAs(UnmanagedType.BStr)] string sMsgText, [In, Optional, MarshalAs(UnmanagedType.BStr)] string sMsgTitel);
        
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        VbMsgBoxResult EMW([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object oErr, [In, Optional, MarshalAs(UnmanagedType.BStr)] string sMsgText, [In, Optional, MarshalAs(UnmanagedType.BStr)] string sMsgTitel);
        
        /// <summary>
        /// Takes the same arguments as EMI and EMW but returns nothing, so the caller gets no
        /// button result.
        /// </summary>
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ErrorMsg([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object oErr, [In, Optional, MarshalAs(UnmanagedType.BStr)] string sMsgText, [In, Optional, MarshalAs(UnmanagedType.BStr)] string sMsgTitel);
        
        /// <summary>
        /// The getter and setter share one DispId, which is how COM ties both accessors to a single
        /// property; SpecialName marks them as accessors.
        /// </summary>
        [DispId(1745027076)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        bool get_NoVisibleNextMsg();
        
        [DispId(1745027076)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        void set_NoVisibleNextMsg([In, Out] ref bool p0);
    }
    
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("341E5BBC-01F4-4B75-A870-6CAB61FFB3F8")]
    [ComImport()]
    public interface _bp_LS
    {
        
        /// <summary>
        /// The setter is declared before the getter, and on a dual interface that order is the
        /// vtable order, so it must stay as is.
        /// </summary>
        [DispId(1745027076)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        void set_sLicenseDir([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        
        [DispId(1745027076)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_sLicenseDir();
        
        /// <summary>
        /// Both arguments are in/out, so eDongleType and sDongleExt may hold new values on return;
        /// check the bool result before relying on them.
        /// </summary>
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool bGetDongle([In, Out] ref enumSoftwareschutzType eDongleType, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string sDongleExt);
        
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool bSetDongle([In, Out] ref enumSoftwareschutzType eDongleType, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string sDongleExt);
        
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool bCheckDongle([In, Out] ref enumSoftwareschutzType eDongleType, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string sDongleExt);
        
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool bDongleCheckOFF([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sAccessKey);
        
        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool bCheckLicenseDB();
        
        /// <summary>
        /// typeCorporateData is a struct passed by ref with [In, Out], so the callee's version is
        /// copied back into the caller's variable when the call returns.
        /// </summary>
        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool bGetCorporateData([In, Out] ref enumCorporate eCorporate, [In, Out] ref typeCorporateData tCorporateData);
        
        [DispId(1610809361)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool bSetCorporateData([In, Out] ref enumCorporate eCorporate, [In, Out] ref typeCorporateData tCorporateData, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPassword);
        
        /// <summary>
        /// iList is a System.Array by ref, so the COM side can replace the caller's array with one
        /// of any length; read its bounds after the call.
        /// </summary>
        [DispId(1610809362)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool bGetAppIDList([In, Out] ref Array iList);
        
        [DispId(1610809363)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool bGetLicenseData([In, Out] ref typeLicenseData tLicenseData);
        
        /// <summary>
        /// The password goes as a BSTR by ref next to the struct, so both may come back changed.
        /// </summary>
        [DispId(1610809364)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool bSetLicenseData([In, Out] ref typeLicenseData tLicenseData, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPassword);
        
        [DispId(1610809365)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool bTakeUserLicense([In, Out] ref typeLicenseData tLicenseData);
        
        /// <summary>
        /// This is another setter-before-getter pair sharing one DispId; the flag is passed by ref
        /// to the setter.
        /// </summary>
        [DispId(1745027094)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        void set_bErrorShowMsg([In, Out] ref bool p0);
        
        [DispId(1745027094)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        bool get_bErrorShowMsg();
        
        [DispId(1610809369)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool bSetLicenseDir([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sLicenseDir, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPassword);
        
        [DispId(1610809373)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool bCloseLicenseDB();
        
        [DispId(1610809374)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool bOpenLicenseDB();
        
        /// <summary>
        /// The result is a 32-bit int.
        /// </summary>
        [DispId(1610809377)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int lSumUserLicense();
        
        /// <summary>
        /// nLicenseAppID is a 16-bit short, so only values from -32768 to 32767 can be passed.
        /// </summary>
        [DispId(1610809380)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ReduceLicense([In, Out] ref short nLicenseAppID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sCheckSumm);
    }
    
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("F0E11756-4C97-4653-A8D2-7084EA2D899D")]
    [ComImport()]
    public interface _bp_Meter
    {
        
        /// <summary>
        /// UnmanagedType.Struct on an object return means a VARIANT, so the result may be any
        /// COM-compatible type or null; test its runtime type before casting.
        /// </summary>
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object bHide();
        
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void AllgmeterLoop();
        
        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void AllgmeterEnd();
        
        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool AllgmeterUpdate([In, Out] ref int lAktVal);
        
        /// <summary>
        /// Returns a 16-bit short, unlike AllgmeterUpdate, which returns a bool for the same kind
        /// of update; both may rewrite lAktVal.
        /// </summary>
        [DispId(1610809361)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        short AllgMeterUpdateMitLabel([In, Out] ref int lAktVal, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sBeschriftung, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sCaption);
        
        [DispId(1610809362)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void AllgmeterInit();
        
        [DispId(1610809363)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Hide();
        
        /// <summary>
        /// The window handle is carried as a 32-bit int in both accessors.
        /// </summary>
        [DispId(1745027074)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        void set_lHwnd([In, Out] ref int p0);
        
        [DispId(1745027074)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        int get_lHwnd();
        
        /// <summary>
        /// lParentHwnd is a VARIANT while lHwnd is an int. bShowCancel is a 16-bit short, not a
        /// bool, and may be left out (no cancel button). lMinVal and lMaxVal are 32-bit ints.
        /// </summary>
        [DispId(1610809364)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool AllgmeterStart([In, Out, MarshalAs(UnmanagedType.Struct)] ref object lParentHwnd, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sFormCaption, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sBeschriftung, [In, Out] ref int lMinVal, [In, Out] ref int lMaxVal, [In, Out, Optional] ref short bShowCancel);
        
        /// <summary>
        /// This is the only argument on this interface passed [In] by value, so it is never copied
        /// back.
        /// </summary>
        [DispId(1610809365)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Animation([In] enumAnimation eAnimation);
        
        [DispId(1610809366)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Show();
    }
}
