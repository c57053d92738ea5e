/*
 * Declares the managed view of the COM interface IDbdXmlCatalog3 from the peltaLix type library,
 * through which .NET code reads and writes properties on a COM object and calls its methods. The
 * interface holds no state of its own. Every property get, property set and method call crosses
 * into the COM object, which keeps all values between calls. Strings travel as BSTRs, the
 * VBA.Collection members as COM interface pointers, and ProductGUID and the DBD_LogOUT result as
 * VARIANTs. Member order and DispId values must stay exactly as declared, or calls reach the wrong
 * code in the object.
 */
[assembly: System.Runtime.InteropServices.ImportedFromTypeLib("peltaLix")]
[assembly: System.Reflection.AssemblyVersion("9.17.0.0")]

namespace peltaLix
{
    /// <summary>
    /// ComImport means the runtime runs no managed code for these members. It wraps the COM object
    /// in a runtime callable wrapper and forwards each call to it. The Guid below must match an
    /// interface the object answers QueryInterface for; otherwise casting to this interface throws
    /// InvalidCastException. With no InterfaceType attribute the interface is treated as dual.
    /// Early-bound calls therefore use vtable slots in declaration order, after the seven IUnknown
    /// and IDispatch slots.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.Guid("E37DB804-E0E2-4043-8D88-A591DA66F232")]
    [System.Runtime.InteropServices.TypeLibType((short)(16))]
    public interface IDbdXmlCatalog3
    {
        /// <summary>
        /// The first member takes the first slots after the inherited seven. In this block the
        /// DispIds count down as the slots count up: 1745027275 here, 1745027274 for DinNeu,
        /// 1745027273 for LVExpressKatalog. Sorting members by DispId would reverse the vtable and
        /// send early-bound calls to the wrong accessor.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027275)]
        string DinAlt
        {
            // InternalCall tells the runtime this accessor has no managed body, so the call is
            // dispatched to the COM object. BStr turns the returned BSTR into a managed string,
            // and a null BSTR arrives as null.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027275)]
            get;
            // The setter shares the property's DispId, which is how COM pairs a put with its get.
            // In marks the string as input only, so the BSTR built from it is not copied back
            // after the call.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027275)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Uses the same string marshaling as DinAlt. A null managed string reaches the object as a
        /// null BSTR pointer, not as an empty string.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027274)]
        string DinNeu
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027274)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027274)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// The DispId attributes on the property and on both accessors carry the same value. They
        /// must be edited together, or the getter and setter would address different ids.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027273)]
        string LVExpressKatalog
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027273)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027273)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Typed as VBA.Collection and marshaled as a COM interface pointer. The getter yields a
        /// reference to whatever collection object the server returns; its items are not copied
        /// during marshaling.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027272)]
        VBA.Collection colTextergaenzung
        {
            // Interface marshaling wraps the returned pointer in a runtime callable wrapper.
            // Adding or removing items through that wrapper acts on the COM object it refers to.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [System.Runtime.InteropServices.DispId(1745027272)]
            get;
            // Passes the caller's Collection as an interface pointer, and null goes as a null
            // pointer. The object receives a reference to the same collection, so if it keeps that
            // reference, later changes the caller makes are visible to it.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027272)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// A double needs no MarshalAs and crosses as an eight-byte IEEE value without conversion.
        /// For example, 12.5 assigned here reaches the object as exactly 12.5.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027271)]
        double Preis
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027271)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027271)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Passed as a plain 32-bit signed integer, so its range is -2147483648 to 2147483647. A
        /// wider value must be narrowed by the caller before assignment.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027270)]
        int HwndParent_dbd
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027270)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027270)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// BSTRs carry an explicit length, so a string with embedded null characters passes through
        /// in full in either direction.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027269)]
        string Langtext
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027269)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027269)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Its getter and setter each occupy their own vtable slot. Removing either accessor would
        /// shift the slot of every member declared after it.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027268)]
        string LB
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027268)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027268)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Typed as a string, so any numeric text passes through untouched; no parsing or
        /// formatting happens in this interface.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027267)]
        string LBNummer
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027267)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027267)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// In a COM interface, a bool with no MarshalAs is marshaled as VARIANT_BOOL. True crosses
        /// as -1 and false as 0, and on the way back any nonzero value becomes true.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027266)]
        bool Online
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027266)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027266)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Uses the same VARIANT_BOOL marshaling as Online. The setter's In attribute means the
        /// flag is only sent to the object, never copied back.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027265)]
        bool AllePositionenZeigen
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027265)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027265)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Held as a string, so values are not range-checked or converted here. Any text, including
        /// an empty string, is sent as it is.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027264)]
        string VersionYear
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027264)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027264)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Also a string, so it compares as text: "10" sorts before "9". Numeric comparison needs
        /// the caller to parse it first.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027263)]
        string VersionMonth
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027263)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027263)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// DispId 1745027262 is exactly 13 below DinAlt's, matching its 13 places after DinAlt in
        /// declaration order. That correspondence holds from DinAlt down to colDBDxmlDaten and
        /// breaks at the methods that follow.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027262)]
        string KatalogName
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027262)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027262)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Each set is forwarded to the object on its own. Assigning this property changes nothing
        /// else on the managed side.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027261)]
        string BauDataCode
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027261)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027261)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// StLBBauIdentsLeitUnter further down is a separate member with its own DispId
        /// (1745027307) and its own slots. Setting one does not set the other through this
        /// interface.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027260)]
        string StLBBauIdent
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027260)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027260)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// NaN and the infinities are valid IEEE doubles and pass through unchanged. Any check for
        /// them must be made by the caller or the object.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027259)]
        double Menge
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027259)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027259)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Each get or set is a separate call into the COM object. Reading this property repeatedly
        /// in a loop therefore crosses the boundary every time.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027258)]
        string Dimension
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027258)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027258)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// With no PreserveSig, a failing HRESULT from either accessor is raised as an exception
        /// instead of returning a value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027257)]
        string Kurztext
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027257)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027257)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Typed as a string, so an identifier is passed as text with no numeric conversion.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027256)]
        string GroupID
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027256)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027256)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// This is the last member of the descending block, at DispId 1745027255. VBA.Collection
        /// returns its items as object, so each item read from this collection needs a cast or type
        /// check by the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027255)]
        VBA.Collection colDBDxmlDaten
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [System.Runtime.InteropServices.DispId(1745027255)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027255)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Methods use a separate DispId range with gaps, for example 1610809548 here and
        /// 1610809550 next. The gaps do not affect vtable binding, which follows declaration order,
        /// but these ids must equal the ones the object reports. Without PreserveSig, the bool is
        /// the method's retval converted from VARIANT_BOOL, and a failing HRESULT throws instead.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809548)]
        bool DBD_Wahl();

        /// <summary>
        /// Has no parameters, so nothing from the caller reaches it with the call itself. The bool
        /// is its only direct output; anything else it produces has to be read back from the
        /// object's properties.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809550)]
        bool DBD_Wahl_mit_Vorauswahl();

        /// <summary>
        /// DispId 1610809551 follows 1610809550 with no gap. The slot position is still decided by
        /// declaration order, not by this number.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809551)]
        bool DBD_Textergaenzung_einzeln();

        /// <summary>
        /// A false result and an exception are different outcomes. False comes back as the retval,
        /// while a failing HRESULT throws and returns nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809552)]
        bool Auswahl_Katalog();

        /// <summary>
        /// Returns a VARIANT as object: VT_EMPTY arrives as null, VT_BSTR as string and VT_BOOL as
        /// bool. Callers have to test the runtime type before using the result.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispId(1610809556)]
        object DBD_LogOUT();

        /// <summary>
        /// DispId 1745027286 is higher than every id in the first property block, yet this property
        /// is declared after the methods. Across blocks, DispIds here neither rise nor fall with
        /// declaration order.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027286)]
        string KatalogSammlung
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027286)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027286)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// DispId 1745027285 is one below KatalogSammlung's, so these two properties form a
        /// descending pair of their own.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027285)]
        string DBDUI_INI_Name
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027285)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027285)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Declared directly after the two properties above, so its slot comes after their four
        /// accessor slots. Moving it above them would change which slot early-bound clients call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809561)]
        bool Auswahl_Alle_Kataloge();

        /// <summary>
        /// DispId 1610809562 is one above the previous method's. The _V2 method further down is a
        /// separate member with its own slot, and both exist side by side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809562)]
        bool Auswahl_Alle_Kataloge_Combo();

        /// <summary>
        /// Like the other parameterless bool methods, its only direct output is the converted
        /// VARIANT_BOOL retval.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809563)]
        bool INI_Mapping();

        /// <summary>
        /// Both strings are in/out BSTRs. Each is sent to the object, and after the call the
        /// caller's variable is replaced by whatever BSTR the object left in it, so a variable
        /// holding "x" can come back changed or null. C# lets COM calls omit ref here; the compiler
        /// then passes temporaries, and the returned strings are lost.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809567)]
        bool myLogOUT(
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()] ref string sUser_ID,
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] [System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()] ref string welcherKatalog);

        /// <summary>
        /// DispId 1745027298, marshaled as VARIANT_BOOL. Both accessors forward to the object, so
        /// the value read is the object's current one, not a cached managed copy.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027298)]
        bool SaveAndStart
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027298)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027298)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Nothing in this interface links this flag to SaveAndStart. Keeping the two consistent is
        /// left to the object.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027297)]
        bool bNotSavedYet
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027297)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027297)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// The interface supplies no default value. Until it is set, the getter returns whatever
        /// the object holds.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027296)]
        bool bDoNotStartDBD
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027296)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027296)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// SpecialName and the same DispId as ProductGUID (1745027300) make this a second
        /// assignment entry for that property, separate from the setter below. It takes its own
        /// vtable slot ahead of the property's accessors. The argument is marshaled as a VARIANT,
        /// so the runtime type of a boxed value decides the VARIANT type the object receives.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        [System.Runtime.InteropServices.DispId(1745027300)]
        void let_ProductGUID(
            [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] [System.Runtime.InteropServices.In()] object p0);

        /// <summary>
        /// Typed as object and marshaled as a VARIANT in both directions; no conversion to a Guid
        /// happens here. Only the accessors carry the DispId, unlike the other properties, where
        /// the property itself has one too.
        /// </summary>
        object ProductGUID
        {
            // Returns whatever VARIANT the object holds. An empty VARIANT comes back as null, so
            // callers must check for null before converting.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
            [System.Runtime.InteropServices.DispId(1745027300)]
            get;
            // Sending null passes VT_EMPTY. This setter and let_ProductGUID reach the same DispId
            // through different slots.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027300)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// DispId 1745027299 sits one below ProductGUID's, and the value crosses as a VARIANT_BOOL.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027299)]
        bool StlbBauXmlV2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027299)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027299)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// A separate method from DBD_Wahl, with its own DispId 1610809573 and its own slot.
        /// Calling one never reaches the other through this interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809573)]
        bool DBD_Wahl_V2();

        /// <summary>
        /// DispId 1610809575 skips 1610809574. The gap has no effect on slot binding.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809575)]
        bool Auswahl_Alle_Kataloge_Combo_V2();

        /// <summary>
        /// bDoComplete is an optional in/out VARIANT_BOOL that defaults to true. C# may omit it on
        /// this COM interface; the compiler then passes a temporary set to true, and whatever the
        /// object writes back is discarded. Passing a variable instead lets the caller see the
        /// value the object leaves in it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809577)]
        bool DBD_Wahl_mit_Vorauswahl_V2(
            [System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValue(true)] ref bool bDoComplete);

        /// <summary>
        /// Uses the same optional ref bool pattern as the method above. If the object changes the
        /// flag, only a caller that passed its own variable sees the change; for example, a
        /// variable that starts true may be false afterwards.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809578)]
        bool DBD_Textergaenzung_einzeln_V2(
            [System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()] [System.Runtime.InteropServices.OptionalAttribute()] [System.Runtime.InteropServices.DefaultParameterValue(true)] ref bool bDoComplete);

        /// <summary>
        /// DispId 1745027309 starts a new descending run: 1745027309, 1745027308, 1745027307. It
        /// then jumps up to 1745027315 for DinNeu06.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027309)]
        string PositionsTyp
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027309)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027309)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// The setter is In only, so assigning does not return any value the object may adjust.
        /// Read the getter to see what is stored.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027308)]
        bool bDoNotExecuteTerminate
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027308)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027308)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Carried as one BSTR. Any structure inside the text is left for the caller and the object
        /// to interpret.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027307)]
        string StLBBauIdentsLeitUnter
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027307)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027307)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// DispId 1745027315 is higher than those of the three members before it. It is followed by
        /// a descending run from 1745027314 to 1745027310 for the next five doubles, after which
        /// PreisEFBNachunternehmer jumps to 1745027316.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027315)]
        string DinNeu06
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027315)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027315)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Each double in this group is read and written on its own, and the interface does not
        /// combine them. Any sum must be built from separate getter calls; 10.0 and 2.5 give 12.5
        /// only after two calls and a managed addition.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027314)]
        double PreisEFBLoehne
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027314)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027314)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Passed with no marshaling conversion. Floating-point rounding still applies to sums the
        /// caller builds: 0.1 + 0.2 gives 0.30000000000000004.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027313)]
        double PreisEFBStoffe
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027313)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027313)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027312)]
        double PreisEFBGeraete
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027312)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027312)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027311)]
        double PreisEFBSonstige
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027311)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027311)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// No unit conversion is done in the interface, so 1.5 assigned here is sent as exactly
        /// 1.5.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027310)]
        double ZeitEFBInStunden
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027310)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027310)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Declared after ZeitEFBInStunden but numbered 1745027316, above DinNeu06's 1745027315.
        /// Its slot still follows ZeitEFBInStunden's, because slots follow declaration order.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027316)]
        double PreisEFBNachunternehmer
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027316)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027316)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// The five collections from here to colSonstigeKosten carry DispIds 1745027321 down to
        /// 1745027317. Each is an independent interface-pointer property, so replacing one through
        /// its setter leaves the others unchanged on the managed side.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027321)]
        VBA.Collection colMaterial
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [System.Runtime.InteropServices.DispId(1745027321)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027321)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027320)]
        VBA.Collection colZeitwert
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [System.Runtime.InteropServices.DispId(1745027320)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027320)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027319)]
        VBA.Collection colMaschinelleLeistung
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [System.Runtime.InteropServices.DispId(1745027319)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027319)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027318)]
        VBA.Collection colBauhilfsstoff
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [System.Runtime.InteropServices.DispId(1745027318)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027318)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// This is the last of the descending collection run, at 1745027317, one above
        /// PreisEFBNachunternehmer's 1745027316.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027317)]
        VBA.Collection colSonstigeKosten
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [System.Runtime.InteropServices.DispId(1745027317)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027317)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// DispId 1745027322 is placed after the run that ended at 1745027317. Assigning null
        /// passes a null interface pointer, and what happens then is decided by the object.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027322)]
        VBA.Collection colKatalog
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [System.Runtime.InteropServices.DispId(1745027322)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027322)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// A string like DinAlt and DinNeu, but a separate member at DispId 1745027323 with its own
        /// slots near the end of the vtable. Setting it does not set those properties through this
        /// interface.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027323)]
        string Din18
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027323)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027323)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// The DispIds here go 1745027325, then 1745027324 for DBDPreisRegion, then jump up to
        /// 1745027328 for IsComplete.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027325)]
        bool bStlbBauOffline
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027325)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027325)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// An empty string and null differ on the wire: one is an empty BSTR, the other a null
        /// pointer.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027324)]
        string DBDPreisRegion
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.InteropServices.DispId(1745027324)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027324)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// The last three flags are numbered 1745027328, 1745027327 and 1745027326, and their slots
        /// are the last in the interface. A new member must go after IsValid to keep every existing
        /// slot in place.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027328)]
        bool IsComplete
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027328)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027328)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027327)]
        bool IsLicensed
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027327)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027327)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// As the last member, its two accessors occupy the final vtable slots. A true result means
        /// only that the object returned a nonzero VARIANT_BOOL.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027326)]
        bool IsValid
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027326)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027326)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
    }
}
