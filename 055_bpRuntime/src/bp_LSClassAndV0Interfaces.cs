/*
 * Declares the managed side of a COM licensing component: a hidden error-message interface, a
 * creatable COM class, and a hidden interface that lists the component's license, dongle,
 * corporate-data and error members. No member has a body. Each is extern or InternalCall, so every
 * call crosses into the COM object. Strings go across as BSTRs, and ref parameters go both in and
 * out. The class and bp_LS___v0 give the same DispId to members of the same name, so a late-bound
 * call by DispId reaches the same entry through either one. Getter and setter pairs share one
 * DispId, which joins them into a single COM property.
 */
namespace bp_Runtime {
	using System;
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;
	
	/// <summary>
	/// The GUID is the interface ID that QueryInterface asks for. FHidden hides the interface in
	/// type-library browsers. No InterfaceType is given, so the interface defaults to dual, and the
	/// order of members below must match the COM vtable: reordering, adding or removing a member
	/// shifts every later slot.
	/// </summary>
	[System.Runtime.InteropServices.ComImportAttribute()]
	[System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	[System.Runtime.InteropServices.GuidAttribute("B78E7D59-FF5B-408B-8881-DE9A80B40870")]
	public interface bp_Fehler___v0 {
		
		/// <summary>
		/// oErr is marshaled as an IDispatch pointer and passed by ref, so the COM side can replace
		/// the object the caller holds. Both strings are marked optional in the COM signature. The
		/// result is a VBA message-box result value that the caller can branch on.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809344)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		VBA.VbMsgBoxResult EMI([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref object oErr, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] string sMsgText, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] string sMsgTitel);
		
		/// <summary>
		/// Has the same parameter shape and return type as EMI and differs only in name and DispId.
		/// Nothing shown here separates their behavior, so callers must not assume one can be
		/// swapped for the other.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809345)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		VBA.VbMsgBoxResult EMW([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref object oErr, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] string sMsgText, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] string sMsgTitel);
		
		/// <summary>
		/// Takes the same inputs as EMI and EMW but returns nothing, so a caller gets no
		/// message-box result back from this call.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809347)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		void ErrorMsg([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.IDispatch)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref object oErr, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] string sMsgText, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] string sMsgTitel);

		/// <summary>
		/// Together with set_NoVisibleNextMsg this forms one COM property, because both use the
		/// same DispId. SpecialName marks the method as a property accessor, not a plain method.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027076)]
		[System.Runtime.CompilerServices.SpecialNameAttribute()]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool get_NoVisibleNextMsg();
	
		/// <summary>
		/// The new value is passed as ref bool, so the caller must supply a variable and not a
		/// literal. By default COM marshals bool here as a VARIANT_BOOL.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027076)]
		[System.Runtime.CompilerServices.SpecialNameAttribute()]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		void set_NoVisibleNextMsg([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool p0);

    }
	
	/// <summary>
	/// ComImport with a GUID makes that GUID the CLSID, so `new bp_LSClass()` creates the COM
	/// object through it. ClassInterfaceType.None means no class interface is generated
	/// automatically, so calls go through the implemented interfaces. ComSourceInterfaces names
	/// __bp_LS as the event source, as a null-separated list that ends in a double null.
	/// </summary>
	[System.Runtime.InteropServices.ComImportAttribute()]
	[System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
	[System.Runtime.InteropServices.ComSourceInterfacesAttribute("bp_Runtime.__bp_LS\0\0")]
	[System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
	[System.Runtime.InteropServices.GuidAttribute("42BEAD70-BDBF-4B97-AADA-EBC8B6040FA1")]
	public class bp_LSClass : _bp_LS, bp_LS, __bp_LS_Event {
	
		/// <summary>
		/// Shares its DispId with get_sLicenseDir, forming the sLicenseDir property. It takes no
		/// password and returns no success flag, unlike bSetLicenseDir, which takes the directory
		/// together with a password and reports a bool.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027076)]
		[System.Runtime.CompilerServices.SpecialNameAttribute()]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void set_sLicenseDir([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string p0);

		/// <summary>
		/// The return value is marshaled from a BSTR into a managed string. The value is whatever
		/// the COM side holds, for example after set_sLicenseDir or bSetLicenseDir has run.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027076)]
		[System.Runtime.CompilerServices.SpecialNameAttribute()]
		[return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern string get_sLicenseDir();

		/// <summary>
		/// eDongleType and sDongleExt are both In/Out by ref, so the COM side can write new values
		/// back into the caller's variables. sDongleExt is marked optional in the COM signature.
		/// The bool result comes back as a VARIANT_BOOL.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809355)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool bGetDongle([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref enumSoftwareschutzType eDongleType, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref string sDongleExt);

		/// <summary>
		/// Its parameter list matches bGetDongle exactly, so only the name and DispId tell the two
		/// calls apart. Both parameters can still be rewritten by the COM side.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809356)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool bSetDongle([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref enumSoftwareschutzType eDongleType, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref string sDongleExt);

		/// <summary>
		/// Uses the same two ref parameters as bGetDongle and bSetDongle. The bool result is the
		/// only status returned directly; any detail would have to come from the error getters.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809357)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool bCheckDongle([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref enumSoftwareschutzType eDongleType, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref string sDongleExt);

		/// <summary>
		/// The single key is passed as a ref BSTR. The COM side can therefore change the caller's
		/// string, and the caller should not reuse that string as unchanged after the call.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809358)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool bDongleCheckOFF([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string sAccessKey);

		/// <summary>
		/// Takes no arguments and returns only a bool. Any state it checks lives inside the COM
		/// object.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809359)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool bCheckLicenseDB();

		/// <summary>
		/// eCorporate and tCorporateData are both ref. The struct is marshaled by reference, so the
		/// COM side can fill or change its fields in place. The caller should read tCorporateData
		/// after the call returns.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809360)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool bGetCorporateData([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref enumCorporate eCorporate, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref typeCorporateData tCorporateData);

		/// <summary>
		/// Has the same two ref inputs as bGetCorporateData plus a password passed as a ref BSTR.
		/// The bool reports the outcome.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809361)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool bSetCorporateData([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref enumCorporate eCorporate, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref typeCorporateData tCorporateData, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string sPassword);

		/// <summary>
		/// A managed System.Array marshals as a SAFEARRAY by default. Because the array is passed
		/// by ref, the COM side can hand back a different array, so the caller must read iList
		/// after the call and not keep the original reference.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809362)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool bGetAppIDList([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref System.Array iList);

		/// <summary>
		/// The license struct is passed by ref, and the COM side can write its fields back to the
		/// caller.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809363)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool bGetLicenseData([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref typeLicenseData tLicenseData);

		/// <summary>
		/// The license struct and password are both In/Out by ref. The caller's copies can come
		/// back changed even when the call returns false.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809364)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool bSetLicenseData([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref typeLicenseData tLicenseData, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string sPassword);

		/// <summary>
		/// The caller's license struct is passed by ref, so its fields may be rewritten by the COM
		/// side.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809365)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool bTakeUserLicense([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref typeLicenseData tLicenseData);

		/// <summary>
		/// Shares its DispId with get_bErrorShowMsg, making one COM property. The value is passed
		/// as ref bool, so a variable is required.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027094)]
		[System.Runtime.CompilerServices.SpecialNameAttribute()]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void set_bErrorShowMsg([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool p0);

		/// <summary>
		/// Reads the value that set_bErrorShowMsg writes, through the same DispId.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027094)]
		[System.Runtime.CompilerServices.SpecialNameAttribute()]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool get_bErrorShowMsg();

		/// <summary>
		/// Both the directory and the password are In/Out BSTRs. This is a separate COM method from
		/// the sLicenseDir property setter and has its own DispId.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809369)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool bSetLicenseDir([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string sLicenseDir, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string sPassword);

		/// <summary>
		/// Takes no arguments and reports success only as a bool.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809373)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool bCloseLicenseDB();

		/// <summary>
		/// Takes no arguments and reports success only as a bool. bp_LS___v0 exposes a read-only
		/// bIsOpenLicenseDB alongside it.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809374)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern bool bOpenLicenseDB();

		/// <summary>
		/// The count comes back as a 32-bit int.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809377)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern int lSumUserLicense();

		/// <summary>
		/// nLicenseAppID is a 16-bit short and sCheckSumm is a BSTR, and both are passed by ref.
		/// The method returns void, so it gives no success flag.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809380)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		public virtual extern void ReduceLicense([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short nLicenseAppID, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string sCheckSumm);

		/// <summary>
		/// Declared with a getter only, so the property is read-only from managed code. Its DispId
		/// matches CorporateData_Customer in bp_LS___v0.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027079)]
		public virtual extern typeCorporateData CorporateData_Customer {
			// The struct is returned by value, so changing the copy the caller receives does not
			// change the COM object.
			[System.Runtime.InteropServices.DispIdAttribute(1745027079)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
		}

		/// <summary>
		/// An extern event. Adding or removing a handler is routed through the __bp_LS_Event
		/// interface that the class implements, which connects to the __bp_LS source named in
		/// ComSourceInterfaces.
		/// </summary>
		public virtual extern event __bp_LS_ErrorEventEventHandler ErrorEvent;
    }
	
	/// <summary>
	/// A hidden dual interface with its own IID. Its member order fixes the vtable layout, and its
	/// DispIds match the class's members of the same name.
	/// </summary>
	[System.Runtime.InteropServices.ComImportAttribute()]
	[System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	[System.Runtime.InteropServices.GuidAttribute("ED9B81A6-C75D-4C4C-98BB-92298B8C802B")]
	public interface bp_LS___v0 {
		
		/// <summary>
		/// Read-only. It has its own DispId, next to CorporateData_Customer, and returns the
		/// corporate-data struct by value.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027080)]
		typeCorporateData CorporateData_Producer {
			[System.Runtime.InteropServices.DispIdAttribute(1745027080)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
		}
		
		/// <summary>
		/// Has the same DispId as bp_LSClass.CorporateData_Customer, so both resolve to one COM
		/// property.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027079)]
		typeCorporateData CorporateData_Customer {
			[System.Runtime.InteropServices.DispIdAttribute(1745027079)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
		}
		
		/// <summary>
		/// Read-only 16-bit value, so any count above 32767 cannot be represented.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027078)]
		short iServerInstances {
			[System.Runtime.InteropServices.DispIdAttribute(1745027078)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
		}
		
		/// <summary>
		/// Read-only flag, marshaled as a VARIANT_BOOL.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027077)]
		bool bIsOpenLicenseDB {
			[System.Runtime.InteropServices.DispIdAttribute(1745027077)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
		}
		
		/// <summary>
		/// Sits in the vtable between the read-only properties and get_sLicenseDir. Its DispId
		/// pairs it with the getter below as one property.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027076)]
		[System.Runtime.CompilerServices.SpecialNameAttribute()]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		void set_sLicenseDir([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string p0);

		/// <summary>
		/// The getter half of sLicenseDir. The string comes back from a BSTR.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027076)]
		[System.Runtime.CompilerServices.SpecialNameAttribute()]
		[return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		string get_sLicenseDir();
		
		/// <summary>
		/// The first of four read-only error values (number, description, module, procedure)
		/// declared together here. They are exposed only as getters.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027075)]
		int lErrorNumber {
			[System.Runtime.InteropServices.DispIdAttribute(1745027075)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
		}
		
		/// <summary>
		/// Returned as a BSTR and converted to a managed string.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027074)]
		string sErrorDesc {
			[System.Runtime.InteropServices.DispIdAttribute(1745027074)]
			[return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
		}
		
		/// <summary>
		/// Returned as a BSTR. It reads alongside lErrorNumber and sErrorDesc.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027073)]
		string sErrorModul {
			[System.Runtime.InteropServices.DispIdAttribute(1745027073)]
			[return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
		}
		
		/// <summary>
		/// The last of the error getters. Its DispId continues the same descending run as the three
		/// getters above.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027072)]
		string sErrorProc {
			[System.Runtime.InteropServices.DispIdAttribute(1745027072)]
			[return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
		}
		
		/// <summary>
		/// Same DispId and ref parameters as the class's bGetDongle, so late-bound calls through
		/// either reach one implementation.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809355)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool bGetDongle([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref enumSoftwareschutzType eDongleType, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref string sDongleExt);
		
		/// <summary>
		/// Matches the class declaration. Both enum and string are In/Out.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809356)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool bSetDongle([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref enumSoftwareschutzType eDongleType, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref string sDongleExt);
		
		/// <summary>
		/// Matches the class declaration and its DispId.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809357)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool bCheckDongle([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref enumSoftwareschutzType eDongleType, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] [System.Runtime.InteropServices.OptionalAttribute()] ref string sDongleExt);
		
		/// <summary>
		/// The access key is an In/Out BSTR, so the caller's string can change.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809358)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool bDongleCheckOFF([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string sAccessKey);
		
		/// <summary>
		/// Takes no arguments. The bool is the only result.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809359)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool bCheckLicenseDB();
		
		/// <summary>
		/// The struct is passed by ref and can be filled by the COM side.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809360)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool bGetCorporateData([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref enumCorporate eCorporate, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref typeCorporateData tCorporateData);
		
		/// <summary>
		/// Adds the password to the corporate-data pair. All three parameters are In/Out.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809361)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool bSetCorporateData([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref enumCorporate eCorporate, [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref typeCorporateData tCorporateData, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string sPassword);
		
		/// <summary>
		/// Returns the list through a ref SAFEARRAY, so the caller must read the array after the
		/// call.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809362)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool bGetAppIDList([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref System.Array iList);
		
		/// <summary>
		/// The struct fields can be written back to the caller.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809363)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool bGetLicenseData([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref typeLicenseData tLicenseData);
		
		/// <summary>
		/// Both the struct and the password are by ref and may change.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809364)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool bSetLicenseData([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref typeLicenseData tLicenseData, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string sPassword);
		
		/// <summary>
		/// The caller's struct may come back with changed fields.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809365)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool bTakeUserLicense([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref typeLicenseData tLicenseData);
		
		/// <summary>
		/// Pairs with get_bErrorShowMsg through the shared DispId. The value must be a variable
		/// because it is passed by ref.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027094)]
		[System.Runtime.CompilerServices.SpecialNameAttribute()]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		void set_bErrorShowMsg([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref bool p0);

		/// <summary>
		/// Reads the flag set through set_bErrorShowMsg.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027094)]
		[System.Runtime.CompilerServices.SpecialNameAttribute()]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool get_bErrorShowMsg();
		
		/// <summary>
		/// Takes the directory and password as In/Out BSTRs. Its DispId differs from the
		/// sLicenseDir property.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809369)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool bSetLicenseDir([System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string sLicenseDir, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string sPassword);
		
		/// <summary>
		/// Its vtable slot comes right before bOpenLicenseDB, matching the class's DispId order.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809373)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool bCloseLicenseDB();
		
		/// <summary>
		/// Its result can be compared with the bIsOpenLicenseDB getter declared above.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809374)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool bOpenLicenseDB();
		
		/// <summary>
		/// Returns a 32-bit count.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809377)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		int lSumUserLicense();
		
		/// <summary>
		/// Takes a 16-bit ID and a BSTR, both by ref, and returns no status. It is the last vtable
		/// slot, so any new member must go after it to keep earlier slots stable.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809380)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		void ReduceLicense([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref short nLicenseAppID, [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.OutAttribute()] ref string sCheckSumm);
	}
}
