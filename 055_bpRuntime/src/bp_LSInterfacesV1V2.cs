/*
 * Declares two COM interfaces through which managed code calls a licensing component that lives
 * outside .NET. Through them a caller opens, checks and closes a license database, reads and
 * writes corporate and license records, queries or sets dongle state, and reads the error fields
 * the component keeps. Every member is marked InternalCall with the runtime code type, so there is
 * no managed body and the CLR forwards each call to the COM object. Both interfaces declare the
 * same members with the same dispatch IDs and signatures; only their GUIDs differ. Casting a COM
 * object to either one works only if the object answers QueryInterface for that GUID.
 */
namespace bp_Runtime
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// No InterfaceType attribute is given, so the default dual layout applies and vtable slots
    /// follow declaration order. Moving, inserting or removing a member shifts every later slot,
    /// and early-bound calls would then reach the wrong native method even though the DispIds still
    /// match.
    /// </summary>
    [ComImport, Guid("6E8AA647-AA76-4AD0-B50D-F76C9A906A78"), TypeLibType((short) 0x10)]
    public interface bp_LS___v1
    {
        /// <summary>
        /// Only a getter is declared, so this property cannot replace the record from managed code;
        /// bSetCorporateData is the writing path, and it also takes a password.
        /// </summary>
        [DispId(0x68030008)]
        bp_Runtime.typeCorporateData CorporateData_Producer { [DispId(0x68030008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(0x68030007)]
        bp_Runtime.typeCorporateData CorporateData_Customer { [DispId(0x68030007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(0x68030006)]
        short iServerInstances { [DispId(0x68030006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        /// <summary>
        /// The return value is marshaled as a 16-bit VARIANT_BOOL, where true is -1 and false is 0,
        /// instead of relying on default bool marshaling.
        /// </summary>
        [DispId(0x68030005)]
        bool bIsOpenLicenseDB { [return: MarshalAs(UnmanagedType.VariantBool)] [DispId(0x68030005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        /// <summary>
        /// This property is written as an explicit set_/get_ pair rather than a C# property because
        /// the setter takes its value by ref, which a property accessor cannot do. The shared
        /// DispId and SpecialName make the two methods one COM property, and the setter stays ahead
        /// of the getter to keep slot order.
        /// </summary>
        [DispId(0x68030004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        void set_sLicenseDir([In, Out, MarshalAs(UnmanagedType.BStr)] ref string value);
        [DispId(0x68030004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_sLicenseDir();
        /// <summary>
        /// The methods below return only a bool, an int or nothing. These four read-only getters
        /// are the interface's only members that expose an error number and descriptive texts.
        /// </summary>
        [DispId(0x68030003)]
        int lErrorNumber { [DispId(0x68030003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(0x68030002)]
        string sErrorDesc { [return: MarshalAs(UnmanagedType.BStr)] [DispId(0x68030002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(0x68030001)]
        string sErrorModul { [return: MarshalAs(UnmanagedType.BStr)] [DispId(0x68030001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(0x68030000)]
        string sErrorProc { [return: MarshalAs(UnmanagedType.BStr)] [DispId(0x68030000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        /// <summary>
        /// All dongle methods share this shape: the protection type travels by ref both ways, and
        /// sDongleExt is a BSTR marked Optional in the metadata, so late-bound callers may leave it
        /// out.
        /// </summary>
        [DispId(0x6003000b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bGetDongle([In, Out] ref bp_Runtime.enumSoftwareschutzType eDongleType, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)] ref string sDongleExt);
        [DispId(0x6003000c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSetDongle([In, Out] ref bp_Runtime.enumSoftwareschutzType eDongleType, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)] ref string sDongleExt);
        [DispId(0x6003000d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bCheckDongle([In, Out] ref bp_Runtime.enumSoftwareschutzType eDongleType, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)] ref string sDongleExt);
        /// <summary>
        /// As with every In/Out BSTR here, the access key variable may hold a different string
        /// after the call returns.
        /// </summary>
        [DispId(0x6003000e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bDongleCheckOFF([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sAccessKey);
        [DispId(0x6003000f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bCheckLicenseDB();
        /// <summary>
        /// Both arguments travel by ref in both directions. The writing counterpart below takes the
        /// same two arguments plus a BSTR password as the third.
        /// </summary>
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bGetCorporateData([In, Out] ref bp_Runtime.enumCorporate eCorporate, [In, Out] ref bp_Runtime.typeCorporateData tCorporateData);
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSetCorporateData([In, Out] ref bp_Runtime.enumCorporate eCorporate, [In, Out] ref bp_Runtime.typeCorporateData tCorporateData, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPassword);
        /// <summary>
        /// The by-ref System.Array is marshaled as a SAFEARRAY. The component may hand back a
        /// different array, and this declaration does not fix its element type.
        /// </summary>
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bGetAppIDList([In, Out] ref Array iList);
        [DispId(0x60030013), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bGetLicenseData([In, Out] ref bp_Runtime.typeLicenseData tLicenseData);
        /// <summary>
        /// This is the password-taking writer for the record that bGetLicenseData fills; the
        /// password is passed as a BSTR by ref like the data.
        /// </summary>
        [DispId(0x60030014), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSetLicenseData([In, Out] ref bp_Runtime.typeLicenseData tLicenseData, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPassword);
        /// <summary>
        /// This method takes the same by-ref typeLicenseData as bGetLicenseData and, unlike
        /// bSetLicenseData, no password.
        /// </summary>
        [DispId(0x60030015), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bTakeUserLicense([In, Out] ref bp_Runtime.typeLicenseData tLicenseData);
        /// <summary>
        /// This pair follows the same get/put pattern as sLicenseDir: the setter takes the bool by
        /// ref, so it cannot be a C# property setter, and both accessors share DispId 0x68030016.
        /// </summary>
        [DispId(0x68030016), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        void set_bErrorShowMsg([In, Out] ref bool value);
        [DispId(0x68030016), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        bool get_bErrorShowMsg();
        /// <summary>
        /// Unlike set_sLicenseDir, this method pairs the directory with a password and returns a
        /// bool, while the property setter returns nothing.
        /// </summary>
        [DispId(0x60030019), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSetLicenseDir([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sLicenseDir, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPassword);
        /// <summary>
        /// bCloseLicenseDB and bOpenLicenseDB return bool results, while bIsOpenLicenseDB above is
        /// a read-only flag on the same database.
        /// </summary>
        [DispId(0x6003001d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bCloseLicenseDB();
        [DispId(0x6003001e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bOpenLicenseDB();
        /// <summary>
        /// This is the only method in the list that returns an int rather than a bool or void.
        /// </summary>
        [DispId(0x60030021), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lSumUserLicense();
        /// <summary>
        /// This method returns void, so its result carries nothing. Both the application ID and the
        /// BSTR checksum are passed by ref and may be changed on return.
        /// </summary>
        [DispId(0x60030024), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ReduceLicense([In, Out] ref short nLicenseAppID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sCheckSumm);
    }

    /// <summary>
    /// This interface has the same member list, DispIds and signatures as bp_LS___v1 under its own
    /// GUID. Its declaration order fixes its own vtable layout, independently of the first
    /// interface, so the same ordering rule applies here.
    /// </summary>
    [Guid("C25DE199-2C75-48BB-B6A3-8A8145CA22DA"), ComImport, TypeLibType((short) 0x10)]
    public interface bp_LS___v2
    {
        /// <summary>
        /// This getter is read-only, as in the first interface; the record is written only through
        /// bSetCorporateData with a password.
        /// </summary>
        [DispId(0x68030008)]
        bp_Runtime.typeCorporateData CorporateData_Producer { [DispId(0x68030008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(0x68030007)]
        bp_Runtime.typeCorporateData CorporateData_Customer { [DispId(0x68030007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(0x68030006)]
        short iServerInstances { [DispId(0x68030006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        /// <summary>
        /// The return value is marshaled explicitly as VARIANT_BOOL, as in the first interface.
        /// </summary>
        [DispId(0x68030005)]
        bool bIsOpenLicenseDB { [return: MarshalAs(UnmanagedType.VariantBool)] [DispId(0x68030005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        /// <summary>
        /// This is an explicit accessor pair for the same reason as before: the setter's by-ref
        /// value rules out a C# property. The shared DispId joins the pair, and the setter must
        /// stay first.
        /// </summary>
        [DispId(0x68030004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        void set_sLicenseDir([In, Out, MarshalAs(UnmanagedType.BStr)] ref string value);
        [DispId(0x68030004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_sLicenseDir();
        [DispId(0x68030003)]
        int lErrorNumber { [DispId(0x68030003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(0x68030002)]
        string sErrorDesc { [return: MarshalAs(UnmanagedType.BStr)] [DispId(0x68030002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(0x68030001)]
        string sErrorModul { [return: MarshalAs(UnmanagedType.BStr)] [DispId(0x68030001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(0x68030000)]
        string sErrorProc { [return: MarshalAs(UnmanagedType.BStr)] [DispId(0x68030000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
        [DispId(0x6003000b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bGetDongle([In, Out] ref bp_Runtime.enumSoftwareschutzType eDongleType, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)] ref string sDongleExt);
        /// <summary>
        /// The attribute order differs from the first interface here but has no effect, since
        /// DispId and MethodImpl apply the same way in any order.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000c)]
        bool bSetDongle([In, Out] ref bp_Runtime.enumSoftwareschutzType eDongleType, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)] ref string sDongleExt);
        [DispId(0x6003000d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bCheckDongle([In, Out] ref bp_Runtime.enumSoftwareschutzType eDongleType, [Optional, In, Out, MarshalAs(UnmanagedType.BStr)] ref string sDongleExt);
        [DispId(0x6003000e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bDongleCheckOFF([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sAccessKey);
        [DispId(0x6003000f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bCheckLicenseDB();
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bGetCorporateData([In, Out] ref bp_Runtime.enumCorporate eCorporate, [In, Out] ref bp_Runtime.typeCorporateData tCorporateData);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030011)]
        bool bSetCorporateData([In, Out] ref bp_Runtime.enumCorporate eCorporate, [In, Out] ref bp_Runtime.typeCorporateData tCorporateData, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPassword);
        /// <summary>
        /// The SAFEARRAY comes back by ref, and the component may replace the array the caller
        /// passed in.
        /// </summary>
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bGetAppIDList([In, Out] ref Array iList);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030013)]
        bool bGetLicenseData([In, Out] ref bp_Runtime.typeLicenseData tLicenseData);
        [DispId(0x60030014), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSetLicenseData([In, Out] ref bp_Runtime.typeLicenseData tLicenseData, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPassword);
        [DispId(0x60030015), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bTakeUserLicense([In, Out] ref bp_Runtime.typeLicenseData tLicenseData);
        /// <summary>
        /// The setter takes its bool by ref, so this again stays a set_/get_ pair sharing one
        /// DispId, with the setter first.
        /// </summary>
        [DispId(0x68030016), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        void set_bErrorShowMsg([In, Out] ref bool value);
        [DispId(0x68030016), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        bool get_bErrorShowMsg();
        [DispId(0x60030019), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSetLicenseDir([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sLicenseDir, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPassword);
        [DispId(0x6003001d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bCloseLicenseDB();
        /// <summary>
        /// The close, open and sum methods keep the same DispIds and relative order as in the first
        /// interface, so both layouts line up slot for slot.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003001e)]
        bool bOpenLicenseDB();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030021)]
        int lSumUserLicense();
        /// <summary>
        /// This declaration must stay last, matching its slot in the first interface; adding a
        /// member after it extends the vtable without moving the existing slots.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030024)]
        void ReduceLicense([In, Out] ref short nLicenseAppID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sCheckSumm);
    }
}
