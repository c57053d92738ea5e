/*
 * Declares managed bindings to COM components: two license-service interfaces and a creatable
 * meter class. All three carry ComImport, so the runtime forwards every call to the registered COM
 * object and no managed code runs. bp_LS___v3 and bp_LS___v4 declare the same members in the same
 * order with the same DispIds and differ only in their interface Guid. Callers get results through
 * return values and through ref parameters that the COM side may overwrite, and read-only error
 * properties expose further state held in the COM object. No state is kept on the managed side;
 * everything these members read or change lives in the COM objects.
 */
namespace bp_Runtime
{
    /// <summary>
    /// ComImport binds this interface to an existing COM interface with the Guid below, so casting
    /// a COM object to it succeeds only if that object answers QueryInterface for this Guid.
    /// FHidden only marks the interface as hidden in type-library browsers and does not change how
    /// calls are made. In a ComImport interface the order of declarations is mapped onto the COM
    /// vtable slots, so reordering, inserting or removing members would send calls to the wrong COM
    /// function.
    /// </summary>
    [global::System.Runtime.InteropServices.ComImport()]
    [global::System.Runtime.InteropServices.Guid("19B16BD8-7774-4709-A06B-3D6A150FA659")]
    [global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public interface bp_LS___v3
    {
        /// <summary>
        /// Only a getter is declared, so producer data can be read through this interface but not
        /// assigned. The property and its getter carry the same DispId, so late-bound IDispatch
        /// callers and vtable calls reach the same COM member.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027080)]
        bp_Runtime.typeCorporateData CorporateData_Producer
        {
            // InternalCall means there is no managed body and the runtime routes the getter to the
            // COM object. A failing HRESULT from the COM side surfaces as a managed exception
            // rather than a return value.
            [global::System.Runtime.InteropServices.DispId(1745027080)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// Same read-only pattern as CorporateData_Producer, with its own DispId and the same
        /// record type. A caller therefore has to pick the right property, because the type system
        /// cannot tell the two apart.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027079)]
        bp_Runtime.typeCorporateData CorporateData_Customer
        {
            [global::System.Runtime.InteropServices.DispId(1745027079)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// The value is a 16-bit short, so it ranges from -32768 to 32767. Widening it to int is
        /// lossless, but storing an int back into it would need a narrowing cast.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027078)]
        short iServerInstances
        {
            [global::System.Runtime.InteropServices.DispId(1745027078)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// Read-only bool. On a COM interface a bool is marshalled as a VARIANT_BOOL by default, so
        /// any nonzero native value arrives as true.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027077)]
        bool bIsOpenLicenseDB
        {
            [global::System.Runtime.InteropServices.DispId(1745027077)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// sLicenseDir is declared as a SpecialName get_/set_ method pair instead of a C# property,
        /// because its setter takes the value by ref and a C# property setter cannot. Callers
        /// invoke set_sLicenseDir(ref dir) directly, and the COM side may write a different string
        /// back into dir.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027076)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.CompilerServices.SpecialName]
        void set_sLicenseDir([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sValue);

        /// <summary>
        /// Shares DispId 1745027076 with set_sLicenseDir, which is how COM joins the two into one
        /// property. The returned BSTR is converted to a managed string and the marshaller frees
        /// the native copy.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027076)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.CompilerServices.SpecialName]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string get_sLicenseDir();

        /// <summary>
        /// Read-only; no setter exists, so this number can only come from the COM object. It
        /// reflects whatever state that object holds at the moment of the call.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027075)]
        int lErrorNumber
        {
            [global::System.Runtime.InteropServices.DispId(1745027075)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// Returned as a BSTR and converted to a managed string. Like the other error properties it
        /// has no setter.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027074)]
        string sErrorDesc
        {
            [global::System.Runtime.InteropServices.DispId(1745027074)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
        }

        /// <summary>
        /// Another read-only BSTR property next to sErrorDesc. Its DispId is one lower, so swapping
        /// the two declarations would also swap their vtable slots.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027073)]
        string sErrorModul
        {
            [global::System.Runtime.InteropServices.DispId(1745027073)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
        }

        /// <summary>
        /// Last of the four read-only error properties. Together with lErrorNumber, sErrorDesc and
        /// sErrorModul it occupies a run of consecutive DispIds.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027072)]
        string sErrorProc
        {
            [global::System.Runtime.InteropServices.DispId(1745027072)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
        }

        /// <summary>
        /// Both parameters are In/Out by ref, so the COM side may write a new value into either the
        /// enum variable or the string. sDongleExt is marked Optional for COM, and its string
        /// crosses as a BSTR.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809355)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bGetDongle([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.enumSoftwareschutzType eDongleType, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sDongleExt);

        /// <summary>
        /// Same signature as bGetDongle and bCheckDongle; the three differ only by name and DispId.
        /// The compiler therefore cannot catch a call made to the wrong one of them.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809356)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bSetDongle([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.enumSoftwareschutzType eDongleType, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sDongleExt);

        /// <summary>
        /// Third member of the identical-signature group. eDongleType is passed by ref, so its
        /// value after the call may differ from the one passed in.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809357)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bCheckDongle([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.enumSoftwareschutzType eDongleType, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sDongleExt);

        /// <summary>
        /// The single string argument is In/Out, so the COM side may replace the caller's
        /// sAccessKey variable with another value.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809358)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bDongleCheckOFF([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sAccessKey);

        /// <summary>
        /// Takes no arguments and returns only a bool, so any detail beyond success or failure has
        /// to be read from other members, such as the error properties.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809359)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bCheckLicenseDB();

        /// <summary>
        /// eCorporate and tCorporateData are both passed by ref, so after the call either may hold
        /// values written by the COM side. Callers should read the record after the call returns,
        /// not before.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809360)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bGetCorporateData([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.enumCorporate eCorporate, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.typeCorporateData tCorporateData);

        /// <summary>
        /// Adds a sPassword argument to the bGetCorporateData signature. It is a ref BSTR, so the
        /// caller's string variable may be overwritten by the COM object.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809361)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bSetCorporateData([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.enumCorporate eCorporate, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.typeCorporateData tCorporateData, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sPassword);

        /// <summary>
        /// The signature does not fix the array's element type or rank. Check ElementType-related
        /// information and Rank before casting, and iterate from GetLowerBound(0) to
        /// GetUpperBound(0) rather than assuming a zero-based array, since COM arrays may carry
        /// other bounds. Because the parameter is ref, the COM side may replace the array object
        /// entirely.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809362)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bGetAppIDList([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref global::System.Array iList);

        /// <summary>
        /// Fills tLicenseData by reference. The bool result and the record are separate outputs, so
        /// check the result before trusting the record's contents.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809363)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bGetLicenseData([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.typeLicenseData tLicenseData);

        /// <summary>
        /// Same record as bGetLicenseData plus a ref password BSTR, and both may be written back by
        /// the COM side.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809364)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bSetLicenseData([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.typeLicenseData tLicenseData, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sPassword);

        /// <summary>
        /// Takes only the license record by ref, with no password. The COM side may update the
        /// record during the call.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809365)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bTakeUserLicense([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.typeLicenseData tLicenseData);

        /// <summary>
        /// Setter half of the bErrorShowMsg pair. Like set_sLicenseDir it is a SpecialName method
        /// because the value is passed by ref, so callers pass a bool variable and call it
        /// directly.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027094)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.CompilerServices.SpecialName]
        void set_bErrorShowMsg([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bool bValue);

        /// <summary>
        /// Shares DispId 1745027094 with set_bErrorShowMsg, joining them into one COM property. The
        /// returned bool marshals as a VARIANT_BOOL by default.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027094)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.CompilerServices.SpecialName]
        bool get_bErrorShowMsg();

        /// <summary>
        /// A second way to change the license directory, alongside set_sLicenseDir. Unlike that
        /// setter, it also takes a password and returns a bool. When choosing between them, note
        /// that only this one returns a result to check.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809369)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bSetLicenseDir([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sLicenseDir, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sPassword);

        /// <summary>
        /// Parameterless bool method. Its effect on bIsOpenLicenseDB is decided by the COM object
        /// and is not visible from these declarations.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809373)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bCloseLicenseDB();

        /// <summary>
        /// Counterpart of bCloseLicenseDB with the same parameterless bool shape.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809374)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bOpenLicenseDB();

        /// <summary>
        /// Returns an int count-style value instead of a bool, so success and failure are not
        /// signalled through the return value the way they are for the b-prefixed methods.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809377)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        int lSumUserLicense();

        /// <summary>
        /// Returns nothing, so the signature offers no success flag. nLicenseAppID is a 16-bit
        /// short, so an id held in an int must be narrowed before passing. For example, 40000 wraps
        /// to -25536 with an unchecked cast and throws OverflowException with a checked cast.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809380)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ReduceLicense([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short nLicenseAppID, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sCheckSumm);
    }

    /// <summary>
    /// Declares the same member list, order and DispIds as bp_LS___v3, under a different interface
    /// Guid. Because declaration order defines the vtable in both, any change to one list has to be
    /// mirrored exactly in the other to keep them in step.
    /// </summary>
    [global::System.Runtime.InteropServices.ComImport()]
    [global::System.Runtime.InteropServices.Guid("29B0F018-440A-4496-8D9B-D2802116ED91")]
    [global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public interface bp_LS___v4
    {
        /// <summary>
        /// Matches the producer property in bp_LS___v3, with the same DispId and the same read-only
        /// getter.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027080)]
        bp_Runtime.typeCorporateData CorporateData_Producer
        {
            [global::System.Runtime.InteropServices.DispId(1745027080)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// Mirrors the customer property in bp_LS___v3; no setter is declared here either.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027079)]
        bp_Runtime.typeCorporateData CorporateData_Customer
        {
            [global::System.Runtime.InteropServices.DispId(1745027079)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// Same 16-bit short as in bp_LS___v3, with the same range limits.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027078)]
        short iServerInstances
        {
            [global::System.Runtime.InteropServices.DispId(1745027078)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }

        [global::System.Runtime.InteropServices.DispId(1745027077)]
        bool bIsOpenLicenseDB
        {
            [global::System.Runtime.InteropServices.DispId(1745027077)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// Same SpecialName setter as in bp_LS___v3; the value is passed by ref and may be
        /// overwritten by the COM side.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027076)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.CompilerServices.SpecialName]
        void set_sLicenseDir([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sValue);

        /// <summary>
        /// Paired with set_sLicenseDir through the shared DispId, as in the other interface.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027076)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.CompilerServices.SpecialName]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        string get_sLicenseDir();

        /// <summary>
        /// Read-only error number, kept in the same slot order as in bp_LS___v3.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027075)]
        int lErrorNumber
        {
            [global::System.Runtime.InteropServices.DispId(1745027075)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
        }

        [global::System.Runtime.InteropServices.DispId(1745027074)]
        string sErrorDesc
        {
            [global::System.Runtime.InteropServices.DispId(1745027074)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
        }

        [global::System.Runtime.InteropServices.DispId(1745027073)]
        string sErrorModul
        {
            [global::System.Runtime.InteropServices.DispId(1745027073)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
        }

        [global::System.Runtime.InteropServices.DispId(1745027072)]
        string sErrorProc
        {
            [global::System.Runtime.InteropServices.DispId(1745027072)]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
        }

        /// <summary>
        /// The dongle group here keeps the same identical signatures and DispIds as in bp_LS___v3,
        /// so code written against one interface's dongle calls compiles unchanged against the
        /// other.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809355)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bGetDongle([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.enumSoftwareschutzType eDongleType, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sDongleExt);

        [global::System.Runtime.InteropServices.DispId(1610809356)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bSetDongle([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.enumSoftwareschutzType eDongleType, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sDongleExt);

        [global::System.Runtime.InteropServices.DispId(1610809357)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bCheckDongle([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.enumSoftwareschutzType eDongleType, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sDongleExt);

        [global::System.Runtime.InteropServices.DispId(1610809358)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bDongleCheckOFF([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sAccessKey);

        [global::System.Runtime.InteropServices.DispId(1610809359)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bCheckLicenseDB();

        /// <summary>
        /// Ref enum plus ref record, as in bp_LS___v3; either may change after the call.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809360)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bGetCorporateData([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.enumCorporate eCorporate, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.typeCorporateData tCorporateData);

        [global::System.Runtime.InteropServices.DispId(1610809361)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bSetCorporateData([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.enumCorporate eCorporate, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.typeCorporateData tCorporateData, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sPassword);

        /// <summary>
        /// Same untyped ref System.Array as in bp_LS___v3, so the same checks on element type and
        /// bounds apply.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809362)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bGetAppIDList([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref global::System.Array iList);

        [global::System.Runtime.InteropServices.DispId(1610809363)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bGetLicenseData([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.typeLicenseData tLicenseData);

        [global::System.Runtime.InteropServices.DispId(1610809364)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bSetLicenseData([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.typeLicenseData tLicenseData, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sPassword);

        [global::System.Runtime.InteropServices.DispId(1610809365)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bTakeUserLicense([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bp_Runtime.typeLicenseData tLicenseData);

        /// <summary>
        /// SpecialName setter with a ref bool, paired with get_bErrorShowMsg through the shared
        /// DispId.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027094)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.CompilerServices.SpecialName]
        void set_bErrorShowMsg([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref bool bValue);

        [global::System.Runtime.InteropServices.DispId(1745027094)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.CompilerServices.SpecialName]
        bool get_bErrorShowMsg();

        /// <summary>
        /// Password-taking, bool-returning alternative to set_sLicenseDir, as in bp_LS___v3.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809369)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bSetLicenseDir([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sLicenseDir, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sPassword);

        [global::System.Runtime.InteropServices.DispId(1610809373)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bCloseLicenseDB();

        [global::System.Runtime.InteropServices.DispId(1610809374)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        bool bOpenLicenseDB();

        /// <summary>
        /// Returns an int rather than a bool, like its counterpart in bp_LS___v3.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809377)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        int lSumUserLicense();

        /// <summary>
        /// Void result with a 16-bit app id and a ref checksum BSTR; the same narrowing rule for
        /// nLicenseAppID applies here.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809380)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void ReduceLicense([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short nLicenseAppID, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sCheckSumm);
    }

    /// <summary>
    /// The Guid here is a class id, and FCanCreate marks the class as creatable. Writing new
    /// bp_MeterClass() therefore asks COM to create the object under that id, which fails with a
    /// COMException if the class is not registered. ClassInterfaceType.None stops an extra class
    /// interface from being generated. The ComSourceInterfaces string is a null-separated list,
    /// here holding the single name __bp_Meter, that identifies the event source interface.
    /// </summary>
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.ComImport()]
    [global::System.Runtime.InteropServices.ComSourceInterfaces("bp_Runtime.__bp_Meter\0\0")]
    [global::System.Runtime.InteropServices.Guid("8F61692B-9130-4DE9-895F-0C9F851B080E")]
    [global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    public class bp_MeterClass : bp_Runtime._bp_Meter, bp_Runtime.bp_Meter, bp_Runtime.__bp_Meter_Event
    {
        /// <summary>
        /// The object result is marshalled with UnmanagedType.Struct, which for object means a
        /// VARIANT. The caller therefore receives whatever type the COM side puts in that VARIANT.
        /// This differs from Hide, which returns nothing.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809357)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual object bHide();

        /// <summary>
        /// Parameterless void call. Like every extern member of this class, it has no managed body
        /// and is dispatched to the COM object.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809358)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void AllgmeterLoop();

        /// <summary>
        /// Parameterless void member with its own DispId. Any effect on the meter's state happens
        /// inside the COM object.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809359)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void AllgmeterEnd();

        /// <summary>
        /// lAktVal is In/Out by ref, so the COM side may write a different value back into the
        /// caller's variable. The bool result is separate from that value.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809360)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual bool AllgmeterUpdate([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref int lAktVal);

        /// <summary>
        /// Note the capital M in the name, which differs from the other Allgmeter members. C# names
        /// are case-sensitive, so AllgmeterUpdateMitLabel would not compile. It returns a short
        /// rather than the bool that AllgmeterUpdate returns, and all three arguments are ref and
        /// may be changed by the COM side.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809361)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual short AllgMeterUpdateMitLabel([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref int lAktVal, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sBeschriftung, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sCaption);

        /// <summary>
        /// Parameterless void member. Nothing in these declarations enforces an order between it
        /// and the other Allgmeter calls.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809362)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void AllgmeterInit();

        /// <summary>
        /// Void variant of the hide operation. The caller gets no result back, unlike bHide.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809363)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void Hide();

        /// <summary>
        /// lHwnd is a SpecialName get_/set_ pair because the setter takes its int by ref. Callers
        /// pass a variable to set_lHwnd, and the COM side may change it.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027074)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.CompilerServices.SpecialName]
        public extern virtual void set_lHwnd([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref int lValue);

        /// <summary>
        /// Shares DispId 1745027074 with set_lHwnd, which joins the two into one COM property.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1745027074)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.CompilerServices.SpecialName]
        public extern virtual int get_lHwnd();

        /// <summary>
        /// lParentHwnd is an object marshalled as a VARIANT, so it can carry a value of any type
        /// the COM side accepts. The two captions cross as BSTRs, the range bounds as ints, and
        /// bShowCancel as a 16-bit short rather than a bool. All six arguments are In/Out, so any
        /// caller variable may hold a changed value after the call.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809364)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual bool AllgmeterStart([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] ref object lParentHwnd, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sFormCaption, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sBeschriftung, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref int lMinVal, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref int lMaxVal, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out] ref short bShowCancel);

        /// <summary>
        /// The only argument in this class passed in by value and marked In only. The COM side
        /// cannot write a value back into the caller's variable.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809365)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void Animation([global::System.Runtime.InteropServices.In] bp_Runtime.enumAnimation eAnimation);

        /// <summary>
        /// Parameterless void member that complements Hide and bHide.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809366)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public extern virtual void Show();

        /// <summary>
        /// Read-only property whose getter alone is InternalCall. Unlike the other members, it
        /// carries no DispId attribute.
        /// </summary>
        public extern virtual int lAktWert { [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// Extern event typed by __bp_Meter_AbbruchEventHandler, which belongs to the
        /// __bp_Meter_Event interface the class implements. Its add and remove accessors have no
        /// managed body and are resolved by the runtime, like the other extern members.
        /// </summary>
        public extern virtual event bp_Runtime.__bp_Meter_AbbruchEventHandler Abbruch;
    }
}
