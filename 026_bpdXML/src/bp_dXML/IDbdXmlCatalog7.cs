/*
 * Declares a hidden COM interface through which managed code drives a catalog object that is
 * implemented outside .NET: every member is marked InternalCall, so the runtime forwards each call
 * to the COM object rather than running any C# body. Most of the interface is read/write
 * properties (strings as BSTR, doubles, bools, an int, VBA Collection objects and one VARIANT). A
 * smaller set of methods returns bool or a VARIANT. A caller casts a COM object to this interface,
 * sets properties, invokes a method and reads properties back, all through the same object.
 */
namespace bp_dXML;

using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using VBA;

/// <summary>
/// The GUID is the interface identity used when a COM object is cast to this type; changing it
/// makes the cast fail. No InterfaceType attribute is given, so the interop default of a dual
/// interface applies, and members are bound to vtable slots in declaration order, so inserting,
/// removing or reordering members shifts every later slot.
/// </summary>
[Guid("ECA6EDC7-E18D-4E08-8CAF-2A29DCDFABA4")]
[ComImport]
[TypeLibType(TypeLibTypeFlags.FHidden)]
public interface IDbdXmlCatalog7
{
	/// <summary>
	/// Each property carries the same DispId on the property and on both accessors; late-bound
	/// callers go by this number, so the three must stay equal and unique across the interface.
	/// </summary>
	[DispId(1745027275)]
	string DinOldStandard
	{
		// The getter returns a BSTR that the interop marshaler turns into a managed string.
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027275)]
		get;
		// The setter passes the managed string in only, marshaled as a BSTR for the duration of
		// the call.
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027275)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1745027274)]
	string DinNewStandard
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027274)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027274)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1745027273)]
	string LVExpressKatalog
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027273)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027273)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// Collection is the VBA type, passed as a COM interface pointer both ways, so the getter
	/// returns whatever object the COM side holds and the setter hands over a reference to the
	/// caller's object.
	/// </summary>
	[DispId(1745027272)]
	Collection colTextergaenzung
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1745027272)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027272)]
		[param: In]
		[param: MarshalAs(UnmanagedType.Interface)]
		set;
	}

	/// <summary>
	/// A double needs no MarshalAs because it crosses as a plain 8-byte floating-point value.
	/// </summary>
	[DispId(1745027271)]
	double Preis
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027271)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027271)]
		[param: In]
		set;
	}

	/// <summary>
	/// Marshaled as a 32-bit integer in both directions.
	/// </summary>
	[DispId(1745027270)]
	int HwndParent_dbd
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027270)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027270)]
		[param: In]
		set;
	}

	[DispId(1745027269)]
	string Langtext
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027269)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027269)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1745027268)]
	string ServiceDescription
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027268)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027268)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1745027267)]
	string LBNummer
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027267)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027267)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// With no MarshalAs, a bool on a COM interface crosses as VARIANT_BOOL, where true is -1 and
	/// false is 0 on the COM side; the marshaler converts both ways.
	/// </summary>
	[DispId(1745027266)]
	bool Online
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027266)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027266)]
		[param: In]
		set;
	}

	[DispId(1745027265)]
	bool AllePositionenZeigen
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027265)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027265)]
		[param: In]
		set;
	}

	/// <summary>
	/// Year and month are exposed as two strings rather than numbers, so any parsing or comparison
	/// is up to the caller.
	/// </summary>
	[DispId(1745027264)]
	string VersionYear
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027264)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027264)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1745027263)]
	string VersionMonth
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027263)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027263)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1745027262)]
	string KatalogName
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027262)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027262)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1745027261)]
	string BauDataCode
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027261)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027261)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1745027260)]
	string StLBBauIdent
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027260)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027260)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1745027259)]
	double Menge
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027259)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027259)]
		[param: In]
		set;
	}

	[DispId(1745027258)]
	string Dimension
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027258)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027258)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1745027257)]
	string ShortText
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027257)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027257)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1745027256)]
	string GroupID
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027256)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027256)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// Same interface-pointer marshaling as the other Collection properties.
	/// </summary>
	[DispId(1745027255)]
	Collection colDBDxmlDaten
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1745027255)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027255)]
		[param: In]
		[param: MarshalAs(UnmanagedType.Interface)]
		set;
	}

	/// <summary>
	/// Takes no arguments and returns a VARIANT_BOOL converted to bool; what true or false signals
	/// is decided by the COM object.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809548)]
	bool SelectDbd();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809550)]
	bool DBD_Wahl_mit_Vorauswahl();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809551)]
	bool DBD_Textergaenzung_einzeln();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809552)]
	bool Auswahl_Katalog();

	/// <summary>
	/// MarshalAs Struct means the result is a VARIANT, surfaced as object; its runtime type depends
	/// on what the COM side puts in it, so callers should check it before casting.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809556)]
	[return: MarshalAs(UnmanagedType.Struct)]
	object DBD_LogOUT();

	[DispId(1745027286)]
	string KatalogSammlung
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027286)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027286)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1745027285)]
	string DBDUI_INI_Name
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027285)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027285)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// The bool-returning methods from here on follow the same pattern: no arguments and a
	/// VARIANT_BOOL result.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809561)]
	bool Auswahl_Alle_Kataloge();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809562)]
	bool Auswahl_Alle_Kataloge_Combo();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809563)]
	bool INI_Mapping();

	/// <summary>
	/// Both strings are passed by reference as BSTRs with In and Out, so the callee reads the
	/// caller's values and may replace either one; the caller's variables hold the possibly new
	/// strings after the call returns.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809567)]
	bool myLogOUT([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sUser_ID, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string welcherKatalog);

	/// <summary>
	/// The bool properties here and below all use the same VARIANT_BOOL getter/setter pattern.
	/// </summary>
	[DispId(1745027298)]
	bool SaveAndStart
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027298)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027298)]
		[param: In]
		set;
	}

	[DispId(1745027297)]
	bool bNotSavedYet
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027297)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027297)]
		[param: In]
		set;
	}

	[DispId(1745027296)]
	bool bDoNotStartDBD
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027296)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027296)]
		[param: In]
		set;
	}

	/// <summary>
	/// SpecialName marks this as the property-let accessor for ProductGUID, sharing DispId
	/// 1745027300 with the getter and setter below; it lets callers assign a VARIANT by value
	/// through a separate entry, and it also occupies its own vtable slot ahead of the property.
	/// </summary>
	[DispId(1745027300)]
	[MethodImpl(MethodImplOptions.InternalCall)]
	[SpecialName]
	void let_ProductGUID([In][MarshalAs(UnmanagedType.Struct)] object p0);

	/// <summary>
	/// The DispId sits on the accessors rather than on the property itself; the value assigned is
	/// marshaled as a VARIANT, so any type the COM side accepts can be passed.
	/// </summary>
	object ProductGUID
	{
		// The getter returns a VARIANT surfaced as object; its runtime type is decided by the COM
		// side.
		[DispId(1745027300)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Struct)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027300)]
		[param: In]
		[param: MarshalAs(UnmanagedType.Struct)]
		set;
	}

	/// <summary>
	/// A bool toggle declared beside the V2 methods that follow.
	/// </summary>
	[DispId(1745027299)]
	bool StlbBuildingXmlV2Enabled
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027299)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027299)]
		[param: In]
		set;
	}

	/// <summary>
	/// Takes no arguments; the result is a VARIANT_BOOL.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809573)]
	bool SelectDbdV2();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809575)]
	bool Auswahl_Alle_Kataloge_Combo_V2();

	/// <summary>
	/// The parameter is an optional bool passed by reference: C# may omit it (and the ref keyword)
	/// on a COM call, in which case true is sent; when a variable is passed, the callee may change
	/// it and the caller sees the new value.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809577)]
	bool DBD_Wahl_mit_Vorauswahl_V2([In][Out][Optional][DefaultParameterValue(true)] ref bool bDoComplete);

	/// <summary>
	/// Same optional by-reference bool as the method above, defaulting to true when omitted.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809578)]
	bool DBD_Textergaenzung_einzeln_V2([In][Out][Optional][DefaultParameterValue(true)] ref bool bDoComplete);

	/// <summary>
	/// The DispIds from here onward follow declaration order less closely than earlier ones;
	/// dispatch uses the numbers while vtable binding uses the order, so both must be kept as they
	/// are.
	/// </summary>
	[DispId(1745027309)]
	string PositionsTyp
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027309)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027309)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1745027308)]
	bool bDoNotExecuteTerminate
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027308)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027308)]
		[param: In]
		set;
	}

	/// <summary>
	/// Marshaled as a BSTR in both directions like the other string properties.
	/// </summary>
	[DispId(1745027307)]
	string StLBBauIdentsLeitUnter
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027307)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027307)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	[DispId(1745027315)]
	string DinNewStandard06
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027315)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027315)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// The double properties in this group all pass as plain 8-byte values with no conversion.
	/// </summary>
	[DispId(1745027314)]
	double PreisEFBLoehne
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027314)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027314)]
		[param: In]
		set;
	}

	[DispId(1745027313)]
	double PreisEFBStoffe
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027313)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027313)]
		[param: In]
		set;
	}

	[DispId(1745027312)]
	double PreisEFBGeraete
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027312)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027312)]
		[param: In]
		set;
	}

	[DispId(1745027311)]
	double PreisEFBSonstige
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027311)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027311)]
		[param: In]
		set;
	}

	/// <summary>
	/// An hour count held as a double, so fractional values such as 1.5 pass through unchanged.
	/// </summary>
	[DispId(1745027310)]
	double ZeitEFBInStunden
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027310)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027310)]
		[param: In]
		set;
	}

	[DispId(1745027316)]
	double PreisEFBNachunternehmer
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027316)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027316)]
		[param: In]
		set;
	}

	/// <summary>
	/// These Collection properties are VBA Collection interface pointers; reading one returns the
	/// COM side's current object and writing one replaces it with the caller's reference.
	/// </summary>
	[DispId(1745027321)]
	Collection colMaterial
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1745027321)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027321)]
		[param: In]
		[param: MarshalAs(UnmanagedType.Interface)]
		set;
	}

	[DispId(1745027320)]
	Collection colZeitwert
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1745027320)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027320)]
		[param: In]
		[param: MarshalAs(UnmanagedType.Interface)]
		set;
	}

	[DispId(1745027319)]
	Collection colMaschinelleLeistung
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1745027319)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027319)]
		[param: In]
		[param: MarshalAs(UnmanagedType.Interface)]
		set;
	}

	[DispId(1745027318)]
	Collection colBauhilfsstoff
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1745027318)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027318)]
		[param: In]
		[param: MarshalAs(UnmanagedType.Interface)]
		set;
	}

	[DispId(1745027317)]
	Collection colSonstigeKosten
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1745027317)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027317)]
		[param: In]
		[param: MarshalAs(UnmanagedType.Interface)]
		set;
	}

	/// <summary>
	/// Same interface-pointer marshaling as the other Collection properties.
	/// </summary>
	[DispId(1745027322)]
	Collection colKatalog
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1745027322)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027322)]
		[param: In]
		[param: MarshalAs(UnmanagedType.Interface)]
		set;
	}

	[DispId(1745027323)]
	string Din18Standard
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027323)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027323)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// Another VARIANT_BOOL property with getter and setter.
	/// </summary>
	[DispId(1745027325)]
	bool bStlbBauOffline
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027325)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027325)]
		[param: In]
		set;
	}

	/// <summary>
	/// String property marshaled as a BSTR in both directions.
	/// </summary>
	[DispId(1745027324)]
	string DBDPreisRegion
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1745027324)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027324)]
		[param: In]
		[param: MarshalAs(UnmanagedType.BStr)]
		set;
	}

	/// <summary>
	/// The three closing bool flags (IsComplete, IsLicensed, IsValid) are settable as well as
	/// readable, so their values reflect whatever was last written by either side.
	/// </summary>
	[DispId(1745027328)]
	bool IsComplete
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027328)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027328)]
		[param: In]
		set;
	}

	[DispId(1745027327)]
	bool IsLicensed
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027327)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027327)]
		[param: In]
		set;
	}

	[DispId(1745027326)]
	bool IsValid
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027326)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027326)]
		[param: In]
		set;
	}
}
