/*
 * Declares the managed view of a COM dual interface, identified by a fixed GUID, that exposes one
 * record through text, number and flag properties plus four operations that return bool. Callers
 * get an object implementing it from the COM server, then read and set properties or call bDelete,
 * bRead, bSave and bSaveAsSelNr. All work happens in the unmanaged implementation; this
 * declaration only fixes how values cross the boundary. Strings travel as BSTR, whole numbers as
 * 16- or 32-bit integers, decimals as 8-byte doubles, and the two object-valued properties as COM
 * interface pointers. DispIds and declaration order must both match the server's type library,
 * since late-bound callers find members by DispId and early-bound callers by vtable position.
 */
namespace bpClsStammtext {
	using System;
	using System.Runtime.InteropServices;
	
	
	/// <summary>
	/// ComImport means there is no managed implementation: the runtime builds a wrapper that
	/// forwards each call to the COM object supporting the GUID below. FHidden hides the interface
	/// from type library browsers, but it stays callable.
	/// </summary>
	[ComImport()]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[Guid("14484598-6278-49AC-AF00-121ACB3EA89C")]
	public interface clsLbPos___v2 {
		
		/// <summary>
		/// Each property carries one DispId on the property and on both accessors. IDispatch
		/// callers name the member by this number, so it must not be changed or reused. Apart from
		/// LangtextDateiName and oDbLb, the properties through Din18 take consecutive DispIds in
		/// declaration order.
		/// </summary>
		[DispId(1073938432)]
		string Dimension {
			// The getter receives a BSTR, which the marshaler turns into a managed string and
			// frees; a null BSTR arrives as null, not as an empty string.
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938432)]
			get;
			// In marks the value as flowing only to the server; assigning null sends a null BSTR.
			[DispId(1073938432)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938433)]
		string Kurztext {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938433)]
			get;
			[DispId(1073938433)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938434)]
		string Hinweis {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938434)]
			get;
			[DispId(1073938434)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938435)]
		string DinNr {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938435)]
			get;
			[DispId(1073938435)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938436)]
		string DinNrNeu {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938436)]
			get;
			[DispId(1073938436)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938437)]
		string AKSNr {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938437)]
			get;
			[DispId(1073938437)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		/// <summary>
		/// The setter needs no MarshalAs, because a double maps directly to R8; only the getter's
		/// return states it explicitly.
		/// </summary>
		[DispId(1073938438)]
		double Zeit {
			[return: MarshalAs(UnmanagedType.R8)]
			[DispId(1073938438)]
			get;
			[DispId(1073938438)]
			[param: In()]
			set;
		}
		
		[DispId(1073938439)]
		string ZNAB {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938439)]
			get;
			[DispId(1073938439)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938440)]
		string PosKZ {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938440)]
			get;
			[DispId(1073938440)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938441)]
		string Langtext {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938441)]
			get;
			[DispId(1073938441)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		/// <summary>
		/// As a short, this holds only -32768 through 32767. Assigning an int needs an explicit
		/// cast in C#, which wraps: (short)40000 becomes -25536.
		/// </summary>
		[DispId(1073938442)]
		short LangtextKZ {
			[return: MarshalAs(UnmanagedType.I2)]
			[DispId(1073938442)]
			get;
			[DispId(1073938442)]
			[param: In()]
			set;
		}
		
		[DispId(1073938443)]
		string BildDatei {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938443)]
			get;
			[DispId(1073938443)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938444)]
		short DOSSelNr {
			[return: MarshalAs(UnmanagedType.I2)]
			[DispId(1073938444)]
			get;
			[DispId(1073938444)]
			[param: In()]
			set;
		}
		
		[DispId(1073938445)]
		short SatzLockKZ {
			[return: MarshalAs(UnmanagedType.I2)]
			[DispId(1073938445)]
			get;
			[DispId(1073938445)]
			[param: In()]
			set;
		}
		
		/// <summary>
		/// A 32-bit I4 value, so IDs above 2147483647 cannot be represented.
		/// </summary>
		[DispId(1073938446)]
		int MassenKuerzelID {
			[return: MarshalAs(UnmanagedType.I4)]
			[DispId(1073938446)]
			get;
			[DispId(1073938446)]
			[param: In()]
			set;
		}
		
		[DispId(1073938447)]
		short Platzhalter {
			[return: MarshalAs(UnmanagedType.I2)]
			[DispId(1073938447)]
			get;
			[DispId(1073938447)]
			[param: In()]
			set;
		}
		
		[DispId(1073938448)]
		short Fortsetzung {
			[return: MarshalAs(UnmanagedType.I2)]
			[DispId(1073938448)]
			get;
			[DispId(1073938448)]
			[param: In()]
			set;
		}
		
		[DispId(1073938449)]
		short CADSchluessel {
			[return: MarshalAs(UnmanagedType.I2)]
			[DispId(1073938449)]
			get;
			[DispId(1073938449)]
			[param: In()]
			set;
		}
		
		[DispId(1073938450)]
		int Id {
			[return: MarshalAs(UnmanagedType.I4)]
			[DispId(1073938450)]
			get;
			[DispId(1073938450)]
			[param: In()]
			set;
		}
		
		[DispId(1073938451)]
		int SiradosId {
			[return: MarshalAs(UnmanagedType.I4)]
			[DispId(1073938451)]
			get;
			[DispId(1073938451)]
			[param: In()]
			set;
		}
		
		[DispId(1073938452)]
		short Geaendert {
			[return: MarshalAs(UnmanagedType.I2)]
			[DispId(1073938452)]
			get;
			[DispId(1073938452)]
			[param: In()]
			set;
		}
		
		[DispId(1073938453)]
		short NoUpdate {
			[return: MarshalAs(UnmanagedType.I2)]
			[DispId(1073938453)]
			get;
			[DispId(1073938453)]
			[param: In()]
			set;
		}
		
		[DispId(1073938454)]
		string Key {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938454)]
			get;
			[DispId(1073938454)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938455)]
		string UTNr {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938455)]
			get;
			[DispId(1073938455)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938456)]
		string Untergewerk {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938456)]
			get;
			[DispId(1073938456)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938457)]
		int LangTextHoch {
			[return: MarshalAs(UnmanagedType.I4)]
			[DispId(1073938457)]
			get;
			[DispId(1073938457)]
			[param: In()]
			set;
		}
		
		/// <summary>
		/// SelNr is a double, like the dblSelNr arguments of bDelete, bRead and bSaveAsSelNr, while
		/// DOSSelNr above is a short.
		/// </summary>
		[DispId(1073938458)]
		double SelNr {
			[return: MarshalAs(UnmanagedType.R8)]
			[DispId(1073938458)]
			get;
			[DispId(1073938458)]
			[param: In()]
			set;
		}
		
		[DispId(1073938459)]
		string UgUt1 {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938459)]
			get;
			[DispId(1073938459)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		/// <summary>
		/// Passes a VBA Collection as an interface pointer in both directions. The getter returns a
		/// wrapper around whichever collection object the server hands out, so changes made through
		/// it act on that object.
		/// </summary>
		[DispId(1073938460)]
		VBA.Collection cPreis {
			[return: MarshalAs(UnmanagedType.Interface)]
			[DispId(1073938460)]
			get;
			[DispId(1073938460)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.Interface)]
			set;
		}
		
		[DispId(1073938461)]
		string sUgBez {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938461)]
			get;
			[DispId(1073938461)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938462)]
		string sUtBez {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938462)]
			get;
			[DispId(1073938462)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938463)]
		string sLbDbName {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938463)]
			get;
			[DispId(1073938463)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		/// <summary>
		/// LangtextDateiName and oDbLb use DispIds outside the consecutive run of the other
		/// properties; keep them exactly as declared.
		/// </summary>
		[DispId(1745027073)]
		string LangtextDateiName {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1745027073)]
			get;
			[DispId(1745027073)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		/// <summary>
		/// lId is passed by value and dblSelNr by reference. Either may be omitted, and then -1 or
		/// -1.0 is sent. The bool result is marshaled as a VARIANT_BOOL, the default for COM
		/// interfaces.
		/// </summary>
		[DispId(1610809349)]
		bool bDelete([In()] 
					[Optional()]
					[DefaultParameterValue(-1)]
					[MarshalAs(UnmanagedType.I4)]
					int lId,
					[In()] 
					[Out()]
					[Optional()]
					[DefaultParameterValue(-1d)]
					[MarshalAs(UnmanagedType.R8)]
					ref double dblSelNr);
		
		/// <summary>
		/// Both arguments are by reference and marked In and Out, so after the call the caller's
		/// lId and dblSelNr hold whatever the server wrote back, which may differ from what was
		/// passed. If both are omitted, -1 and -1.0 are sent.
		/// </summary>
		[DispId(1610809351)]
		bool bRead([In()] 
					[Out()]
					[Optional()]
					[DefaultParameterValue(-1)]
					[MarshalAs(UnmanagedType.I4)]
					ref int lId,
					[In()] 
					[Out()]
					[Optional()]
					[DefaultParameterValue(-1d)]
					[MarshalAs(UnmanagedType.R8)]
					ref double dblSelNr);
		
		/// <summary>
		/// Takes no arguments, so anything it works on comes from the object's current properties
		/// or internal state; the bool is its only return value.
		/// </summary>
		[DispId(1610809353)]
		bool bSave();
		
		/// <summary>
		/// dblSelNr is required and passed by value, so the caller's variable is never changed.
		/// </summary>
		[DispId(1610809354)]
		bool bSaveAsSelNr([In()] 
						[MarshalAs(UnmanagedType.R8)]
						double dblSelNr);
		
		/// <summary>
		/// Assigning passes the server an interface pointer, not a copy, so afterwards caller and
		/// server refer to the same Database object.
		/// </summary>
		[DispId(1745027072)]
		bp_Databasewrapper.Database oDbLb {
			[return: MarshalAs(UnmanagedType.Interface)]
			[DispId(1745027072)]
			get;
			[DispId(1745027072)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.Interface)]
			set;
		}
		
		/// <summary>
		/// Members declared after the methods continue the DispId run where sLbDbName stopped.
		/// Inserting a member anywhere shifts the vtable slots of every later member, even if all
		/// DispIds stay the same.
		/// </summary>
		[DispId(1073938464)]
		double dKupferzahl {
			[return: MarshalAs(UnmanagedType.R8)]
			[DispId(1073938464)]
			get;
			[DispId(1073938464)]
			[param: In()]
			set;
		}
		
		[DispId(1073938465)]
		int lWarengruppenID {
			[return: MarshalAs(UnmanagedType.I4)]
			[DispId(1073938465)]
			get;
			[DispId(1073938465)]
			[param: In()]
			set;
		}
		
		[DispId(1073938466)]
		string sWG_Bezeichnung {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938466)]
			get;
			[DispId(1073938466)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938467)]
		double dWG_Wert {
			[return: MarshalAs(UnmanagedType.R8)]
			[DispId(1073938467)]
			get;
			[DispId(1073938467)]
			[param: In()]
			set;
		}
		
		[DispId(1073938468)]
		string DinNrNeu06 {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938468)]
			get;
			[DispId(1073938468)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938469)]
		string sEAN_Nr_DN {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938469)]
			get;
			[DispId(1073938469)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938470)]
		string sDateiname_DN {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938470)]
			get;
			[DispId(1073938470)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938471)]
		string sExtension_DN {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938471)]
			get;
			[DispId(1073938471)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		[DispId(1073938472)]
		int lID_DN {
			[return: MarshalAs(UnmanagedType.I4)]
			[DispId(1073938472)]
			get;
			[DispId(1073938472)]
			[param: In()]
			set;
		}
		
		[DispId(1073938473)]
		string sKG1 {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938473)]
			get;
			[DispId(1073938473)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
		
		/// <summary>
		/// Din18 is the last member and takes the final vtable slot. Appending after it is the way
		/// to add members without moving any existing slot.
		/// </summary>
		[DispId(1073938474)]
		string Din18 {
			[return: MarshalAs(UnmanagedType.BStr)]
			[DispId(1073938474)]
			get;
			[DispId(1073938474)]
			[param: In()]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}
	}
}
