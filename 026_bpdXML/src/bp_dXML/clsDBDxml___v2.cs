/*
 * Declares a COM-imported interface through which managed code reads and writes the state of an
 * external COM object and calls its operations that return bool. No logic runs here: each accessor
 * and method is an InternalCall stub that the runtime routes through the object's runtime-callable
 * wrapper. Strings cross the boundary as BSTRs, collections as interface pointers, bool as
 * VARIANT_BOOL and object as VARIANT. Early-bound calls reach the COM object through vtable slots
 * fixed by declaration order, and late-bound calls use the DispIds, so both must match the COM
 * type exactly.
 */
namespace bp_dXML
{


	/// <summary>
	/// The GUID is the interface ID the runtime passes to QueryInterface when an existing COM
	/// object is cast to this type. If the object does not answer to that ID, the cast throws
	/// InvalidCastException. The interface has no coclass, so it cannot be created with new. With
	/// no InterfaceType attribute, the runtime treats it as dual, so slots begin after the three
	/// IUnknown and four IDispatch methods. The hidden flag is only recorded as type-library
	/// metadata and does not change how calls are made.
	/// </summary>
	[System.Runtime.InteropServices.ComImport()]
	[System.Runtime.InteropServices.GuidAttribute("366CB39F-AEC9-4054-ABD2-F1D2B359712E")]
	[System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public interface clsDBDxml___v2
	{

		/// <summary>
		/// First declared member, so its getter and setter take the first two slots after
		/// IDispatch. Moving it, or inserting anything above it, shifts every later slot, and
		/// early-bound calls then land on the wrong COM method without any error at bind time. The
		/// DispId on the property is repeated on each accessor, and that number is what
		/// IDispatch-based callers look up.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027275)]
		string DinAlt
		{
			// The COM getter returns a BSTR, which the marshaler copies into a new managed string
			// and then frees. A null BSTR comes back as null, not as an empty string, so callers
			// that compare against "" should also test for null.
			[System.Runtime.InteropServices.DispIdAttribute(1745027275)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			// In-marshaling builds a temporary BSTR from the assigned string for the length of the
			// call and frees it afterwards, so the component has to copy the text if it keeps it.
			// Assigning null sends a null BSTR, while an empty string sends a zero-length BSTR,
			// and the two are not the same value on the COM side.
			[System.Runtime.InteropServices.DispIdAttribute(1745027275)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// Its accessors occupy the two slots right after DinAlt's pair, getter first. Its DispId
		/// is one lower than DinAlt's even though its slots are higher, so neither numbering can be
		/// derived from the other, and neither may be renumbered to tidy it up.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027274)]
		string DinNeu
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027274)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027274)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// Follows the same string pattern as the two properties above; its getter and setter are
		/// the fifth and sixth member slots.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027273)]
		string LVExpressKatalog
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027273)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027273)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// Collection-valued properties exchange an interface pointer to a VBA.Collection, not a
		/// copy of its items. The getter returns a wrapper around whatever object the component
		/// hands back, and Add or Remove through that wrapper acts on that COM object itself.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027272)]
		VBA.Collection colTextergaenzung
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027272)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			get;
			// Passes the interface pointer of the assigned collection, and null is passed as a
			// null pointer. If the component keeps the pointer, the caller's wrapper and the
			// component refer to one object, so later edits on either side are seen by both.
			[System.Runtime.InteropServices.DispIdAttribute(1745027272)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			set;
		}

		/// <summary>
		/// double crosses the boundary unchanged as an 8-byte IEEE value, so no MarshalAs is
		/// needed. NaN and the infinities are passed through exactly as given.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027271)]
		double Preis
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027271)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027271)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		/// <summary>
		/// A 32-bit signed integer on both sides. Assigning a long needs an explicit cast, and in
		/// an unchecked context that cast keeps only the low 32 bits: for example, 0x100000001
		/// arrives as 1.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027270)]
		int HwndParent_dbd
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027270)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027270)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		/// <summary>
		/// Another BSTR round-trip property. Text of any length fits, because a BSTR carries its
		/// own length rather than relying on a terminator.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027269)]
		string Langtext
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027269)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027269)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// String property whose slots follow Langtext's. Declaration order, not the DispId,
		/// decides which COM slot each accessor calls.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027268)]
		string LB
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027268)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027268)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		[System.Runtime.InteropServices.DispIdAttribute(1745027267)]
		string LBNummer
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027267)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027267)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// bool has no MarshalAs here, so COM interop uses the default VARIANT_BOOL. true travels
		/// as -1 and false as 0, and on return any nonzero value reads as true.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027266)]
		bool Online
		{
			// Getter converts the returned VARIANT_BOOL to bool, so a value of 1 from the
			// component also reads as true.
			[System.Runtime.InteropServices.DispIdAttribute(1745027266)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027266)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		[System.Runtime.InteropServices.DispIdAttribute(1745027265)]
		bool AllePositionenZeigen
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027265)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027265)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		/// <summary>
		/// Held as a string rather than a number. Whatever text the component stores comes back
		/// unparsed, so the caller must parse it before any numeric comparison.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027264)]
		string VersionYear
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027264)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027264)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		[System.Runtime.InteropServices.DispIdAttribute(1745027263)]
		string VersionMonth
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027263)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027263)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		[System.Runtime.InteropServices.DispIdAttribute(1745027262)]
		string KatalogName
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027262)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027262)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// String property in the same consecutive DispId run; its number is one below
		/// KatalogName's.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027261)]
		string BauDataCode
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027261)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027261)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		[System.Runtime.InteropServices.DispIdAttribute(1745027260)]
		string StLBBauIdent
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027260)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027260)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// Second double property. As with Preis, the value is neither rounded nor validated on the
		/// way across.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027259)]
		double Menge
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027259)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027259)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		[System.Runtime.InteropServices.DispIdAttribute(1745027258)]
		string Dimension
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027258)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027258)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		[System.Runtime.InteropServices.DispIdAttribute(1745027257)]
		string Kurztext
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027257)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027257)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		[System.Runtime.InteropServices.DispIdAttribute(1745027256)]
		string GroupID
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027256)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027256)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// From DinAlt down to here, the DispIds fall by exactly one per property while the slots
		/// rise, which shows that the two schemes run independently. For example, DinAlt has the
		/// highest number and the first slot, and this property has the lowest number and the last
		/// slot of the run.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027255)]
		VBA.Collection colDBDxmlDaten
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027255)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027255)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			set;
		}

		/// <summary>
		/// First method, taking a single slot after the preceding property accessors. PreserveSig
		/// is not set, so the COM method's HRESULT is checked and its VARIANT_BOOL out-value
		/// becomes the return. A failure HRESULT is raised as a managed exception such as
		/// COMException rather than reported as false.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809548)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool DBD_Wahl();


		/// <summary>
		/// This DispId is two above DBD_Wahl's, and the gap must stay as it is, because late-bound
		/// callers look members up by exact number and a renumbered member would not be found.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809550)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool DBD_Wahl_mit_Vorauswahl();


		/// <summary>
		/// Parameterless method with a bool result; its slot follows DBD_Wahl_mit_Vorauswahl's.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809551)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool DBD_Textergaenzung_einzeln();


		/// <summary>
		/// Parameterless bool method that ends the first run of methods; the next member goes back
		/// to being a property.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809552)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool Auswahl_Katalog();


		/// <summary>
		/// Returns a VARIANT, which the runtime converts by its type tag: VT_EMPTY becomes null,
		/// VT_BSTR a string, VT_BOOL a bool, VT_I4 an int, and so on. Callers must therefore test
		/// the runtime type before casting, and should expect null when nothing was set.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809556)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
		object DBD_LogOUT();

		/// <summary>
		/// Its DispId is higher than every property declared before it, even though it sits after
		/// the methods. Slot position comes from declaration order alone.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027286)]
		string KatalogSammlung
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027286)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027286)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// String property paired with KatalogSammlung; its DispId is one lower, which follows the
		/// same descending pattern as the first property run.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027285)]
		string DBDUI_INI_Name
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027285)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027285)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// Parameterless method whose DispId starts a new group after a larger gap; the slot still
		/// comes straight after DBDUI_INI_Name's setter.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809561)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool Auswahl_Alle_Kataloge();


		[System.Runtime.InteropServices.DispIdAttribute(1610809562)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool Auswahl_Alle_Kataloge_Combo();


		/// <summary>
		/// Bool method with no arguments; a failing HRESULT raises an exception rather than
		/// returning false.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809563)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool INI_Mapping();


		/// <summary>
		/// Both strings are passed by reference as BSTRs with In and Out: the current values are
		/// sent, and what the component writes back replaces the caller's variables after the call.
		/// That happens whenever the call completes without a failure HRESULT, whether the method
		/// returns true or false. If an exception is thrown, the variables keep their earlier
		/// values. Passing null sends a null BSTR.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809567)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool myLogOUT(
					[System.Runtime.InteropServices.InAttribute()]
					[System.Runtime.InteropServices.OutAttribute()]
					[System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
					ref string sUser_ID, 
					[System.Runtime.InteropServices.InAttribute()]
					[System.Runtime.InteropServices.OutAttribute()]
					[System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
					ref string welcherKatalog);

		/// <summary>
		/// Bool property that starts another descending DispId run (298, 297, 296) across the three
		/// flags declared here.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027298)]
		bool SaveAndStart
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027298)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027298)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		/// <summary>
		/// VARIANT_BOOL flag like SaveAndStart. Setting it only stores the value on the COM object,
		/// and nothing in this interface reads it back except its getter.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027297)]
		bool bNotSavedYet
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027297)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027297)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		/// <summary>
		/// Last of the three consecutive flags; its slots come right before let_ProductGUID.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027296)]
		bool bDoNotStartDBD
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027296)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027296)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		/// <summary>
		/// A SpecialName let_ method that shares ProductGUID's DispId. It has its own vtable slot
		/// immediately before the property's getter and setter, so all three must stay adjacent and
		/// in this order. The argument is converted to a VARIANT by its runtime type: a string
		/// becomes VT_BSTR, an int VT_I4, and null VT_EMPTY.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027300)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		[System.Runtime.CompilerServices.SpecialName()]
		void let_ProductGUID([System.Runtime.InteropServices.InAttribute()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object p0);
		/// <summary>
		/// The property carries no attributes of its own. The DispId on each accessor is what
		/// identifies it to late-bound callers.
		/// </summary>
		object ProductGUID
		{
			// Returns the stored value as a VARIANT converted to object, so a caller expecting a
			// string must check the type first.
			[System.Runtime.InteropServices.DispIdAttribute(1745027300)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
			get;
			// Assigning through the property calls this setter's slot, not let_ProductGUID's. The
			// two routes therefore reach different COM accessors even though they share a DispId.
			[System.Runtime.InteropServices.DispIdAttribute(1745027300)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
			set;
		}

		/// <summary>
		/// Bool flag whose DispId is one lower than ProductGUID's; its slots follow the ProductGUID
		/// setter.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027299)]
		bool bSTLBBauXMLV2
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027299)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027299)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		/// <summary>
		/// Parameterless variant of DBD_Wahl with its own slot and DispId, so callers choose
		/// between the two explicitly.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809573)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool DBD_Wahl_V2();


		/// <summary>
		/// Parameterless bool method; it is not tied to Auswahl_Alle_Kataloge_Combo by slot or
		/// DispId.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809575)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool Auswahl_Alle_Kataloge_Combo_V2();


		/// <summary>
		/// bDoComplete is an optional in-out flag with a default of true. Because the interface is
		/// ComImport, C# lets callers omit this ref argument. The compiler then passes a temporary
		/// holding true and discards whatever the component writes back. When a variable is passed,
		/// it receives the component's value after the call.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809577)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool DBD_Wahl_mit_Vorauswahl_V2(
					[System.Runtime.InteropServices.DefaultParameterValue(true)]
					[System.Runtime.InteropServices.InAttribute()]
					[System.Runtime.InteropServices.OutAttribute()]
					[System.Runtime.InteropServices.OptionalAttribute()]
					ref bool bDoComplete);

		/// <summary>
		/// Takes the same optional in-out flag as DBD_Wahl_mit_Vorauswahl_V2. The attributes are
		/// listed in a different order, which has no effect on marshaling.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1610809578)]
		[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
		bool DBD_Textergaenzung_einzeln_V2(
					[System.Runtime.InteropServices.InAttribute()]
					[System.Runtime.InteropServices.OutAttribute()]
					[System.Runtime.InteropServices.DefaultParameterValue(true)]
					[System.Runtime.InteropServices.OptionalAttribute()]
					ref bool bDoComplete);

		/// <summary>
		/// String property that starts another descending DispId run (309 down to 307).
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027309)]
		string PositionsTyp
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027309)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027309)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// VARIANT_BOOL flag stored on the COM object; its slots follow PositionsTyp's.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027308)]
		bool bDoNotExecuteTerminate
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027308)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027308)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		/// <summary>
		/// String property that ends the 309–307 run.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027307)]
		string StLBBauIdentsLeitUnter
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027307)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027307)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// Its DispId (315) is higher than those of the five double properties after it, which
		/// count down from 314 to 310. PreisEFBNachunternehmer then takes 316, so sorting by DispId
		/// would not reproduce the slot order.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027315)]
		string DinNeu06
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027315)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027315)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// First of five double properties with consecutive descending DispIds; each one passes its
		/// 8-byte value unchanged.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027314)]
		double PreisEFBLoehne
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027314)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027314)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		[System.Runtime.InteropServices.DispIdAttribute(1745027313)]
		double PreisEFBStoffe
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027313)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027313)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		[System.Runtime.InteropServices.DispIdAttribute(1745027312)]
		double PreisEFBGeraete
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027312)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027312)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		[System.Runtime.InteropServices.DispIdAttribute(1745027311)]
		double PreisEFBSonstige
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027311)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027311)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		/// <summary>
		/// Plain double like the properties above; no unit conversion or rounding happens at the
		/// boundary.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027310)]
		double ZeitEFBInStunden
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027310)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027310)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		/// <summary>
		/// Declared after ZeitEFBInStunden but carrying the highest DispId of this block (316), so
		/// its slot is last among the doubles.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027316)]
		double PreisEFBNachunternehmer
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027316)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027316)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		/// <summary>
		/// First of five collection properties whose DispIds descend from 321 to 317. Each getter
		/// and setter exchanges a VBA.Collection interface pointer rather than a copy of its items.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027321)]
		VBA.Collection colMaterial
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027321)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027321)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			set;
		}

		/// <summary>
		/// Collection exchanged by reference; the setter passes the pointer of the assigned object,
		/// and null is passed as a null pointer.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027320)]
		VBA.Collection colZeitwert
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027320)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027320)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			set;
		}

		[System.Runtime.InteropServices.DispIdAttribute(1745027319)]
		VBA.Collection colMaschinelleLeistung
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027319)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027319)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			set;
		}

		[System.Runtime.InteropServices.DispIdAttribute(1745027318)]
		VBA.Collection colBauhilfsstoff
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027318)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027318)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			set;
		}

		[System.Runtime.InteropServices.DispIdAttribute(1745027317)]
		VBA.Collection colSonstigeKosten
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027317)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027317)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			set;
		}

		/// <summary>
		/// Declared after colSonstigeKosten but numbered 322, one above colMaterial, so it breaks
		/// the descending run that precedes it.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027322)]
		VBA.Collection colKatalog
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027322)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027322)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
			set;
		}

		/// <summary>
		/// String property marshaled as a BSTR, with DispId 323.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027323)]
		string Din18
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027323)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027323)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// Bool flag with DispId 325; DBDPreisRegion, declared after it, takes 324.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027325)]
		bool bStlbBauOffline
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027325)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027325)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		/// <summary>
		/// String property whose setter sends a temporary BSTR that is freed after the call.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027324)]
		string DBDPreisRegion
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027324)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027324)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			[param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// First of the three final flags, with DispIds descending from 328 to 326. Each is a plain
		/// VARIANT_BOOL property.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027328)]
		bool IsComplete
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027328)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027328)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		[System.Runtime.InteropServices.DispIdAttribute(1745027327)]
		bool IsLicensed
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027327)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027327)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}

		/// <summary>
		/// Last member, so its setter holds the final slot. Any member the COM type adds later must
		/// be appended after it in the same order, because inserting earlier would shift the slots
		/// of everything below the insertion point.
		/// </summary>
		[System.Runtime.InteropServices.DispIdAttribute(1745027326)]
		bool IsValid
		{
			[System.Runtime.InteropServices.DispIdAttribute(1745027326)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			get;
			[System.Runtime.InteropServices.DispIdAttribute(1745027326)]
			[System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
			[param: System.Runtime.InteropServices.In()]
			set;
		}
	}
}
