/*
 * Declares a COM interface through which managed code reaches a component that holds catalog and
 * position data. It exposes string, double, bool and integer properties, a set of VBA.Collection
 * properties, and methods that take no arguments or by-reference arguments and return a bool or a
 * Variant. No member has a managed body: every accessor and method is an InternalCall stub that
 * the runtime routes to the COM object behind a runtime-callable wrapper. Because most methods
 * take no arguments, the properties are the main channel for passing data between caller and
 * component on one instance. No member uses PreserveSig, so a failing HRESULT from the component
 * is thrown as a .NET exception. Nothing here enforces an order of calls.
 */
namespace peltaLix
{
    /// <summary>
    /// ComImport with this Guid turns a cast of a COM object to this interface into a
    /// QueryInterface for that IID, so changing the Guid makes such a cast fail with
    /// InvalidCastException. There is no InterfaceType attribute, so the runtime treats the
    /// interface as dual. Early-bound calls go through vtable slots in declaration order, so
    /// inserting, removing or reordering members, or the accessors inside them, shifts every later
    /// slot. The DispId values matter only to callers that bind late through IDispatch.
    /// </summary>
    [System.Runtime.InteropServices.TypeLibType((short)0x10)]
    [System.Runtime.InteropServices.ComImport]
    [System.Runtime.InteropServices.Guid("C9F6A76D-567B-4C0E-94AF-1EFB2FBDACD4")]
    public interface IDbdXmlCatalog4
    {
        /// <summary>
        /// The property and both of its accessors carry the same DispId; IDispatch tells get from
        /// put by the invoke flags, not by the id. A new member needs a DispId that no other member
        /// here uses, except for the accessors of one property. DispIds need not follow declaration
        /// order, but vtable slots do.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300cb)]
        string OldDinStandard
        {
            // InternalCall marks a runtime-provided stub with no IL body. The getter receives a
            // BSTR from the component, copies it into a managed string and frees the BSTR. A null
            // BSTR comes back as a null string, so callers should not assume a non-null result.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300cb)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            // The managed string is passed as a temporary BSTR that is freed after the call, and a
            // null string becomes a null BSTR. [In] means nothing the component does to the buffer
            // is copied back into the caller's string.
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300cb)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// Uses the same BSTR rules as OldDinStandard. The setter checks neither length nor format,
        /// so any validation has to happen in the component or in the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300ca)]
        string NewDinStandard
        {
            // The getter returns a fresh managed string on each call, so comparing two reads with
            // reference equality is meaningless; compare by value.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300ca)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300ca)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// Follows the same DispId and BSTR pattern as the two properties above. Only this
        /// declaration's slot position ties it to the component, so moving it breaks early-bound
        /// calls.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300c9)]
        string LVExpressKatalog
        {
            // Yields null when the component returns a null BSTR, as with every string getter in
            // this interface.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c9)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c9)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// Because VBA.Collection is marshaled as an interface pointer, caller and component refer
        /// to the same collection object. Items added or removed through the returned wrapper are
        /// therefore visible to the component without setting the property again.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300c8)]
        VBA.Collection colTextergaenzung
        {
            // Each read hands back an interface pointer wrapped in a runtime-callable wrapper. A
            // null pointer arrives as null, so check for null before calling Count or Add.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c8)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            // Assigning passes the caller's collection pointer, not a copy, and the component may
            // keep it. Later changes the caller makes to that collection can then reach the
            // component's state; assigning null passes a null pointer.
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c8)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A double is blittable, so it travels as an 8-byte value without MarshalAs. No range or
        /// sign check is made on this side, so negative, NaN or infinite values reach the component
        /// unchanged.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300c7)]
        double Preis
        {
            // Returns the component's current value; this interface holds no cached copy.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c7)]
            get;
            // [In] on a by-value double only restates the default; the component cannot write the
            // value back.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c7)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// Travels as a 32-bit signed integer, so only values in the range of int can be carried.
        /// Any wider value has to be narrowed by the caller before it is set.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300c6)]
        int HwndParent_dbd
        {
            // Reads the 32-bit value straight from the component, with no conversion.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c6)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c6)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// Follows the string pattern used throughout; since the value goes as a BSTR, embedded
        /// null characters survive the trip because a BSTR carries its own length.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300c5)]
        string Langtext
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c5)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c5)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// Same BSTR rules; the setter's [In] keeps a component-side change to the buffer from
        /// reaching the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300c4)]
        string ServiceDescription
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c4)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c4)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A string-typed property, so leading zeros or other formatting in the value are kept
        /// exactly as passed, with no numeric parsing here.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300c3)]
        string LBNummer
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c3)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c3)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A bool with no MarshalAs inside a COM interface is marshaled as VARIANT_BOOL, two bytes,
        /// with true sent as -1. On the way back any nonzero VARIANT_BOOL becomes true.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300c2)]
        bool Online
        {
            // Returns the component's flag converted from VARIANT_BOOL; there is no default value
            // on this side.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c2)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c2)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// Uses the same VARIANT_BOOL marshaling as Online. Setting false sends 0 and setting true
        /// sends -1.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300c1)]
        bool AllePositionenZeigen
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c1)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c1)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// Declared as a string rather than a number, so the value is neither parsed nor
        /// range-checked here; for example "24" and "2024" both pass through unchanged.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300c0)]
        string VersionYear
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c0)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300c0)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A string like VersionYear, so a month such as "3" and "03" arrive at the component as
        /// different strings.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300bf)]
        string VersionMonth
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300bf)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300bf)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A plain BSTR property; any lookup by this name happens inside the component, not in this
        /// interface.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300be)]
        string KatalogName
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300be)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300be)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// Same string marshaling; null and the empty string reach the component as different BSTR
        /// values, a null pointer versus a zero-length BSTR.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300bd)]
        string BauDataCode
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300bd)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300bd)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// Shares the BSTR pattern; StLBBauIdentsLeitUnter further down is a separate string with
        /// its own DispId, and the two are not linked here.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300bc)]
        string StLBBauIdent
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300bc)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300bc)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A double like Preis, passed by value as 8 bytes, with no rounding or unit conversion on
        /// this side.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300bb)]
        double Menge
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300bb)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300bb)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// A string that stands beside Menge, but nothing in this interface ties the two together
        /// or checks that they agree.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300ba)]
        string Dimension
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300ba)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300ba)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// Same BSTR rules as the other string properties; the length is not limited here.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300b9)]
        string ShortText
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300b9)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300b9)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A string id with no format check here; it goes through as passed.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300b8)]
        string GroupID
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300b8)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300b8)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A second VBA.Collection property marshaled as an interface pointer, with the same
        /// shared-object semantics as colTextergaenzung. It is independent of the other collection
        /// properties.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300b7)]
        VBA.Collection colDBDxmlDaten
        {
            // Returns null when the component holds no collection; otherwise the result wraps the
            // component's own object.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300b7)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            // Hands the component the caller's collection pointer, and the component may keep it.
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300b7)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// Takes no arguments, so whatever it works on must already be on the object, for example
        /// values set through the properties above. Its VARIANT_BOOL result arrives as a bool; a
        /// failing HRESULT is thrown instead of returning false.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x600300cc)]
        bool SelectDbd();
        /// <summary>
        /// Another parameterless bool method, whose input can likewise come only from the object's
        /// state. DBD_Wahl_mit_Vorauswahl_V2 further down is a separate member with its own DispId
        /// and slot.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x600300ce)]
        bool DBD_Wahl_mit_Vorauswahl();
        /// <summary>
        /// Parameterless like the others. DBD_Textergaenzung_einzeln_V2 is a different slot, so
        /// calling one does not invoke the other through this interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x600300cf)]
        bool DBD_Textergaenzung_einzeln();
        /// <summary>
        /// Returns a bool converted from VARIANT_BOOL and takes no input beyond the object's state.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x600300d0)]
        bool Auswahl_Katalog();
        /// <summary>
        /// The return is a VARIANT, because UnmanagedType.Struct on object means VARIANT, converted
        /// to a managed object. VT_EMPTY arrives as null and other variant types arrive boxed, so
        /// callers must check the runtime type before casting.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x600300d4)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object DBD_LogOUT();
        /// <summary>
        /// A BSTR property; the DispIds jump here relative to the members above, which matters only
        /// to late binding.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300d6)]
        string KatalogSammlung
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300d6)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300d6)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// Same BSTR pattern; the value is passed as given, with no path or file check on this
        /// side.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300d5)]
        string DBDUI_INI_Name
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300d5)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300d5)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A parameterless method returning VARIANT_BOOL as bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x600300d9)]
        bool Auswahl_Alle_Kataloge();
        /// <summary>
        /// A separate slot from Auswahl_Alle_Kataloge_Combo_V2 further down; they are distinct
        /// members with distinct DispIds.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x600300da)]
        bool Auswahl_Alle_Kataloge_Combo();
        /// <summary>
        /// Takes no arguments and returns bool; any settings it uses must already be on the object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x600300db)]
        bool INI_Mapping();


        /// <summary>
        /// Both arguments are by-reference BSTRs marked In and Out. The caller's strings go in, the
        /// component may replace them, and the new values are copied back into the caller's
        /// variables after the call. A null string is passed as a null BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x600300df)]
        bool myLogOUT(
                        [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out,
                         System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sUser_ID,
                        [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out,
                         System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string welcherKatalog);
        /// <summary>
        /// A VARIANT_BOOL flag, with true sent as -1 and false as 0.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300e2)]
        bool SaveAndStart
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300e2)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300e2)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// Another VARIANT_BOOL flag; setting it through this interface changes only what the
        /// component stores.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300e1)]
        bool bNotSavedYet
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300e1)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300e1)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// A flag with the same marshaling; no member here reads it, so its effect lies wholly with
        /// the component.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300e0)]
        bool bDoNotStartDBD
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300e0)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300e0)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// SpecialName and the DispId shared with ProductGUID make this a second put entry for the
        /// same property. It holds its own vtable slot right before the property's accessors, so it
        /// must stay at this position. The object is marshaled as a VARIANT.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        [System.Runtime.InteropServices.DispId(0x680300e4)]
        void let_ProductGUID([System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object p0);
        /// <summary>
        /// The property itself carries no DispId attribute, and its accessors carry the id. Its
        /// value travels as a VARIANT, so any boxed type that converts to a VARIANT can be set.
        /// </summary>
        object ProductGUID
        {
            // Reading converts the component's VARIANT to an object; an empty variant comes back
            // as null.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300e4)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
            get;
            // Writes through the property's own set slot, which is distinct from the
            // let_ProductGUID slot above even though both share one DispId.
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300e4)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A VARIANT_BOOL flag like the others; nothing in this interface ties it to the V2 methods
        /// that follow.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300e3)]
        bool StlbBuildingXmlV2Enabled
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300e3)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300e3)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// A parameterless method returning bool; SelectDbd above is a separate slot.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x600300e5)]
        bool SelectDbdV2();
        /// <summary>
        /// Parameterless and bool-returning; it has its own DispId, distinct from the non-V2
        /// variant.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x600300e7)]
        bool Auswahl_Alle_Kataloge_Combo_V2();
        /// <summary>
        /// bDoComplete is passed by reference and may be changed by the component. Optional with
        /// DefaultParameterValue(true) lets callers that honor these attributes omit it; the call
        /// then passes true, and whatever the component writes back is discarded.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x600300e9)]
        bool DBD_Wahl_mit_Vorauswahl_V2([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out,
                                         System.Runtime.InteropServices.Optional,
                                         System.Runtime.InteropServices.DefaultParameterValue(true)] ref bool bDoComplete);
        /// <summary>
        /// Uses the same optional by-reference flag as DBD_Wahl_mit_Vorauswahl_V2. If the argument
        /// is omitted, true is passed and the written-back value is lost; pass a variable to read
        /// it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(0x600300ea)]
        bool DBD_Textergaenzung_einzeln_V2(
                        [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out,
                         System.Runtime.InteropServices.Optional,
                         System.Runtime.InteropServices.DefaultParameterValue(true)] ref bool bDoComplete);
        /// <summary>
        /// A BSTR property with no set of allowed values enforced here.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300ed)]
        string PositionsTyp
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300ed)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300ed)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A VARIANT_BOOL flag; no member here reads it, so whatever it controls happens inside the
        /// component.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300ec)]
        bool bDoNotExecuteTerminate
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300ec)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300ec)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// A string, so several idents in it would be one BSTR, with any splitting done by the
        /// component or the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300eb)]
        string StLBBauIdentsLeitUnter
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300eb)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300eb)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// Another standard string beside OldDinStandard and NewDinStandard, with its own DispId;
        /// setting one does not change the others here.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300f3)]
        string NewDin06Standard
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f3)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f3)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// The first of five EFB doubles, each passed as an 8-byte value with no range check.
        /// Nothing here sums them or relates them to Preis.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300f2)]
        double PreisEFBLoehne
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f2)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f2)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// An independent double; its value is not derived from the other EFB properties in this
        /// interface.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300f1)]
        double PreisEFBStoffe
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f1)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f1)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// Same by-value double marshaling as the neighboring EFB properties.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300f0)]
        double PreisEFBGeraete
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f0)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f0)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// A double with no link here to PreisEFBNachunternehmer or the others.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300ef)]
        double PreisEFBSonstige
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300ef)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300ef)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// A double whose name gives hours as the unit, but nothing here converts or checks units;
        /// the value passes unchanged.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300ee)]
        double ZeitEFBInStunden
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300ee)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300ee)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// Its DispId sits above those of the EFB properties declared before it, which is allowed.
        /// Only the declaration order fixes its vtable slot.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300f4)]
        double PreisEFBNachunternehmer
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f4)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f4)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// The first of five VBA.Collection properties, each an interface pointer with
        /// shared-object semantics. Adding to a returned collection changes the component's object
        /// directly.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300f9)]
        VBA.Collection colMaterial
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f9)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f9)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// Same interface-pointer marshaling; this collection is separate from colMaterial, and
        /// null comes back when none is held.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300f8)]
        VBA.Collection colZeitwert
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f8)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f8)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A collection property like those around it; assigning hands over the caller's object,
        /// not a copy.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300f7)]
        VBA.Collection colMaschinelleLeistung
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f7)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f7)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A shared collection; items removed through the wrapper are removed from the component's
        /// object too.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300f6)]
        VBA.Collection colBauhilfsstoff
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f6)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f6)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// The last of this group; the same null and shared-reference rules hold.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300f5)]
        VBA.Collection colSonstigeKosten
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f5)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300f5)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A collection property with a DispId outside the preceding group. It follows the same
        /// interface-pointer rules.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300fa)]
        VBA.Collection colKatalog
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300fa)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300fa)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A BSTR property; the value is not checked for format here.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300fb)]
        string Din18Code
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300fb)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300fb)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// A VARIANT_BOOL flag. Nothing in this interface links it to Online, so the two can be set
        /// independently.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300fd)]
        bool bStlbBauOffline
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300fd)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300fd)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// A string passed as given; no list of allowed regions is enforced here.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300fc)]
        string DBDPreisRegion
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300fc)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(
                System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300fc)]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.In]
            set;

        }
        /// <summary>
        /// One of three state flags at the end, each a VARIANT_BOOL with a setter. This side
        /// neither validates nor derives them.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x68030100)]
        bool IsComplete
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x68030100)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x68030100)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// Has a setter like every flag here, so this interface does not prevent callers from
        /// writing the value.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300ff)]
        bool IsLicensed
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300ff)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300ff)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
        /// <summary>
        /// The last member declared, so it takes the final vtable slot; new members must be
        /// appended after it to keep every existing slot in place.
        /// </summary>
        [System.Runtime.InteropServices.DispId(0x680300fe)]
        bool IsValid
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300fe)]
            get;
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(0x680300fe)]
            [param: System.Runtime.InteropServices.In]
            set;
        }
    }
}
