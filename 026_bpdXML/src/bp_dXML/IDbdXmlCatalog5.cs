/*
 * Declares the managed view of a COM interface with a fixed GUID, so .NET code can drive an
 * external COM component through a runtime-callable wrapper. It has read/write properties of
 * strings, doubles, ints, bools, VBA Collection objects and one VARIANT, plus methods that return
 * bool. None of these members has a managed body: the runtime's interop layer forwards each call
 * to the COM object. It marshals strings as BSTR, Collection values as interface pointers and
 * object values as VARIANT. A failing HRESULT from the component surfaces as a .NET exception
 * rather than as a false result.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using VBA;

namespace bp_dXML
{
	/// <summary>
	/// ComImport tells the runtime that the implementation lives in COM, and the Guid is the
	/// interface ID requested when a COM object is cast to this type. With no InterfaceType
	/// attribute the interface defaults to dual, so each member's vtable slot comes from its
	/// position in this declaration. Members must therefore not be reordered, removed or inserted
	/// in the middle, or calls will land on the wrong slot. FHidden only affects how the type
	/// library presents the interface.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[Guid("D9CFDD01-9641-45F3-B05C-EED2C3027986")]
	[ComImport]
	public interface IDbdXmlCatalog5
	{
		/// <summary>
		/// The property and both of its accessors carry the same DispId, which late-bound
		/// (IDispatch) callers use in place of the name. These numbers must match the component's
		/// type library.
		/// </summary>
		[DispId(1745027275)]
		string DinAlt
		{
			// InternalCall with no body means the runtime's COM stub supplies the call. The
			// returned BSTR is turned into a managed string, and a null BSTR arrives as null.
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027275)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			// The In-only value is passed as a BSTR for the duration of the call, and nothing is
			// marshaled back to the caller.
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027275)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

		[DispId(1745027274)]
		string DinNeu
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027274)]
			[return: MarshalAs(UnmanagedType.BStr)]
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
			[DispId(1745027273)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027273)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// Collection comes from the referenced VBA type library and crosses as an interface
		/// pointer, not as a copy. After a get, adding or removing items through the returned
		/// wrapper changes the collection the component holds.
		/// </summary>
		[DispId(1745027272)]
		Collection colTextergaenzung
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027272)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027272)]
			[param: In]
			[param: MarshalAs(UnmanagedType.Interface)]
			set;
		}

		/// <summary>
		/// A double is passed as an 8-byte floating-point value that needs no conversion, so no
		/// MarshalAs is given.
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
		/// The value is a 32-bit signed integer on both sides of the call.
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
			[DispId(1745027269)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027269)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

		[DispId(1745027268)]
		string LB
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027268)]
			[return: MarshalAs(UnmanagedType.BStr)]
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
			[DispId(1745027267)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027267)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// Without MarshalAs, a bool on a COM interface is marshaled as VARIANT_BOOL: true crosses
		/// as -1 and false as 0.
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

		[DispId(1745027264)]
		string VersionYear
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027264)]
			[return: MarshalAs(UnmanagedType.BStr)]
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
			[DispId(1745027263)]
			[return: MarshalAs(UnmanagedType.BStr)]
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
			[DispId(1745027262)]
			[return: MarshalAs(UnmanagedType.BStr)]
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
			[DispId(1745027261)]
			[return: MarshalAs(UnmanagedType.BStr)]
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
			[DispId(1745027260)]
			[return: MarshalAs(UnmanagedType.BStr)]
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
			[DispId(1745027258)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027258)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

		[DispId(1745027257)]
		string Kurztext
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027257)]
			[return: MarshalAs(UnmanagedType.BStr)]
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
			[DispId(1745027256)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027256)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

		[DispId(1745027255)]
		Collection colDBDxmlDaten
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027255)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027255)]
			[param: In]
			[param: MarshalAs(UnmanagedType.Interface)]
			set;
		}

		/// <summary>
		/// Because PreserveSig is not set, the COM method's HRESULT is checked by the runtime: a
		/// failure code throws, and the bool is the method's retval. A false return therefore means
		/// the call itself succeeded but reported false.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809548)]
		bool DBD_Wahl();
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
		/// The result arrives as a VARIANT and is unwrapped to whatever managed type its tag holds,
		/// for example a string for VT_BSTR or null for VT_EMPTY. Callers must test the runtime
		/// type before casting.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809556)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object DBD_LogOUT();

		/// <summary>
		/// The DispIds from here on are higher than those above, but vtable order follows this
		/// declaration, not the DispId values.
		/// </summary>
		[DispId(1745027286)]
		string KatalogSammlung
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027286)]
			[return: MarshalAs(UnmanagedType.BStr)]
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
			[DispId(1745027285)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027285)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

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
		/// Both strings are in/out BSTRs: the current values go to the component, and any
		/// replacement it writes is copied back into the caller's variables when the call returns.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809567)]
		bool myLogOUT([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string sUser_ID, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string welcherKatalog);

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
		/// This SpecialName method shares DispId 1745027300 with the ProductGUID property. It takes
		/// its own vtable slot just before that property's accessors, so it must stay at this
		/// position even if callers only use the property.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1745027300)]
		void let_ProductGUID([In] [MarshalAs(UnmanagedType.Struct)] object p0);

		/// <summary>
		/// The DispId sits on the accessors rather than on the property itself. The VARIANT is
		/// unwrapped to its managed type on get and built from the runtime type of the assigned
		/// value on set.
		/// </summary>
		object ProductGUID
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027300)]
			[return: MarshalAs(UnmanagedType.Struct)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027300)]
			[param: In]
			[param: MarshalAs(UnmanagedType.Struct)]
			set;
		}

		[DispId(1745027299)]
		bool bSTLBBauXMLV2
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
		/// The V2 methods have their own DispIds and slots beside the earlier methods of similar
		/// names, so both sets can be called on the same object.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809573)]
		bool DBD_Wahl_V2();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809575)]
		bool Auswahl_Alle_Kataloge_Combo_V2();
		/// <summary>
		/// The flag is an optional in/out VARIANT_BOOL whose default, true, is recorded in metadata
		/// for callers that omit it. Whatever value the component leaves in it is written back to
		/// the caller's variable.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809577)]
		bool DBD_Wahl_mit_Vorauswahl_V2([In] [Out] [Optional] [DefaultParameterValue(true)] ref bool bDoComplete);
		/// <summary>
		/// This uses the same optional by-reference flag, with default true, as the method above.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809578)]
		bool DBD_Textergaenzung_einzeln_V2([In] [Out] [Optional] [DefaultParameterValue(true)] ref bool bDoComplete);

		[DispId(1745027309)]
		string PositionsTyp
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027309)]
			[return: MarshalAs(UnmanagedType.BStr)]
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

		[DispId(1745027307)]
		string StLBBauIdentsLeitUnter
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027307)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027307)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

		[DispId(1745027315)]
		string DinNeu06
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027315)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027315)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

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
		/// These Collection properties follow the same rule as the earlier ones: each getter
		/// returns a live wrapper around the component's object, and each setter hands over an
		/// interface pointer to the caller's collection, not a copy.
		/// </summary>
		[DispId(1745027321)]
		Collection colMaterial
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027321)]
			[return: MarshalAs(UnmanagedType.Interface)]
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
			[DispId(1745027320)]
			[return: MarshalAs(UnmanagedType.Interface)]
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
			[DispId(1745027319)]
			[return: MarshalAs(UnmanagedType.Interface)]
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
			[DispId(1745027318)]
			[return: MarshalAs(UnmanagedType.Interface)]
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
			[DispId(1745027317)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027317)]
			[param: In]
			[param: MarshalAs(UnmanagedType.Interface)]
			set;
		}

		[DispId(1745027322)]
		Collection colKatalog
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027322)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027322)]
			[param: In]
			[param: MarshalAs(UnmanagedType.Interface)]
			set;
		}

		[DispId(1745027323)]
		string Din18
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027323)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027323)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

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

		[DispId(1745027324)]
		string DBDPreisRegion
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027324)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1745027324)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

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

		/// <summary>
		/// IsValid is the last member, so it takes the final vtable slot. New members can only be
		/// appended after it without shifting existing slots.
		/// </summary>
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
}
