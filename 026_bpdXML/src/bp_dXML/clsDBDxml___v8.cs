/*
 * Declares a COM interface through which .NET code reaches an external COM object. Each accessor
 * and method is an InternalCall stub, so the runtime supplies the body by forwarding the call, and
 * no C# logic runs here. Callers work with string, double, int, bool, VARIANT and VBA.Collection
 * properties and call bool-returning methods that mostly take no arguments. All these members act
 * on the same COM object, so any state they share lives there and cannot be seen in this
 * declaration. Member order fixes the vtable layout and the DispIds fix late-bound dispatch, so
 * both must stay exactly as declared.
 */
namespace bp_dXML
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid is the interface ID the runtime passes to QueryInterface when a COM object is cast
    /// to this type, so changing it makes that cast fail with InvalidCastException. There is no
    /// InterfaceType attribute, so the interface is treated as dual. Early-bound calls therefore go
    /// through vtable slots laid out in declaration order after the IDispatch methods. Adding,
    /// removing or reordering members, including let_ProductGUID, shifts every later slot and sends
    /// calls to the wrong COM method. FHidden only marks the interface as hidden in type-library
    /// browsers.
    /// </summary>
    [ComImport, Guid("4E80CA7D-5EC2-44D8-BD61-07CEF6A12840"), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface clsDBDxml___v8
    {
        /// <summary>
        /// Each property carries its DispId on itself and again on each accessor. Late-bound
        /// callers reach both getter and setter through this one id, and IDispatch::Invoke tells
        /// them apart by its get or put flag. Strings on this interface cross as BSTR and are
        /// converted to and from .NET strings on every call.
        /// </summary>
        [DispId(0x680200cb)]
        string DinAlt
        {
            // InternalCall with MethodCodeType.Runtime leaves the accessor without a C# body: the
            // runtime provides it and forwards to the COM object. Every accessor and method in
            // this interface is declared this way, so any validation, default value or side effect
            // belongs to the COM object.
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200cb)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            // [In] marks the argument as flowing only into the COM call, so nothing the callee
            // does to it is passed back to the caller's string.
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200cb)]
            [param: In, MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(0x680200ca)]
        string DinNeu
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200ca)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200ca)]
            [param: In, MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// The attributes on these accessors are listed in a different order from the neighbouring
        /// properties, but attribute order changes neither the marshaling nor the DispId dispatch.
        /// </summary>
        [DispId(0x680200c9)]
        string LVExpressKatalog
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680200c9)][return: MarshalAs(UnmanagedType.BStr)]
            get;
            [param: MarshalAs(UnmanagedType.BStr), In]
            [DispId(0x680200c9)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }

        /// <summary>
        /// VBA.Collection crosses as a COM interface pointer. The getter therefore returns a
        /// runtime-callable wrapper around the COM collection, not a .NET list, and its items keep
        /// whatever COM types the collection holds. The setter hands the wrapped interface pointer
        /// to the COM object.
        /// </summary>
        [DispId(0x680200c8)]
        VBA.Collection colTextergaenzung
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200c8)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200c8)]
            [param: In, MarshalAs(UnmanagedType.Interface)]
            set;
        }

        /// <summary>
        /// double maps directly to a COM double, so it needs no MarshalAs attribute, and the same
        /// holds for the other double properties and the int property below.
        /// </summary>
        [DispId(0x680200c7)]
        double Preis
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200c7)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200c7)]
            [param: In]
            set;
        }

        /// <summary>
        /// The int crosses as a 32-bit COM long with no conversion.
        /// </summary>
        [DispId(0x680200c6)]
        int HwndParent_dbd
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680200c6)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680200c6)]
            [param: In]
            set;
        }

        [DispId(0x680200c5)]
        string Langtext
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680200c5)][return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680200c5)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(0x680200c4)]
        string LB
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680200c4)][return: MarshalAs(UnmanagedType.BStr)]
            get;
            [param: In, MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200c4)]
            set;
        }

        [DispId(0x680200c3)]
        string LBNummer
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680200c3)][return: MarshalAs(UnmanagedType.BStr)]
            get;
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispId(0x680200c3)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }

        /// <summary>
        /// A bool with no MarshalAs on a COM interface marshals as VARIANT_BOOL, where true is -1
        /// and false is 0. The runtime converts in both directions, so callers see ordinary .NET
        /// booleans here and in every bool property and return value below.
        /// </summary>
        [DispId(0x680200c2)]
        bool Online
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200c2)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200c2)]
            [param: In]
            set;
        }

        [DispId(0x680200c1)]
        bool AllePositionenZeigen
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680200c1)]
            get;
            [DispId(0x680200c1)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In]
            set;
        }

        /// <summary>
        /// VersionYear and VersionMonth are typed as strings, not numbers, so the interface passes
        /// any text through unchanged and does no parsing or range check.
        /// </summary>
        [DispId(0x680200c0)]
        string VersionYear
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200c0)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200c0)]
            [param: In, MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(0x680200bf)]
        string VersionMonth
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200bf)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200bf)]
            [param: In, MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(0x680200be)]
        string KatalogName
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200be)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200be)]
            [param: In, MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(0x680200bd)]
        string BauDataCode
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200bd)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200bd)]
            [param: In, MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(0x680200bc)]
        string StLBBauIdent
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200bc)]
            get;
            [param: In, MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200bc)]
            set;
        }

        [DispId(0x680200bb)]
        double Menge
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200bb)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200bb)]
            [param: In]
            set;
        }

        [DispId(0x680200ba)]
        string Dimension
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200ba)]
            get;
            [param: In, MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200ba)]
            set;
        }

        [DispId(0x680200b9)]
        string Kurztext
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200b9)]
            get;
            [param: In, MarshalAs(UnmanagedType.BStr)]
            [DispId(0x680200b9)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }

        [DispId(0x680200b8)]
        string GroupID
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200b8)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200b8)]
            [param: In, MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(0x680200b7)]
        VBA.Collection colDBDxmlDaten
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200b7)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200b7)]
            [param: In, MarshalAs(UnmanagedType.Interface)]
            set;
        }

        /// <summary>
        /// DBD_Wahl takes no arguments and returns only a bool. Any input it needs must therefore
        /// already be held by the COM object, for example through properties set beforehand.
        /// Through this interface, any other output can reach the caller only by reading properties
        /// or collections after the call returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x600300cc)]
        bool DBD_Wahl();

        /// <summary>
        /// Method DispIds need not be consecutive, as the gaps here show. Each must match the id in
        /// the COM type library, because late-bound calls are dispatched by that number alone.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x600300ce)]
        bool DBD_Wahl_mit_Vorauswahl();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x600300cf)]
        bool DBD_Textergaenzung_einzeln();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x600300d0)]
        bool Auswahl_Katalog();

        /// <summary>
        /// The result is marshaled as a VARIANT (UnmanagedType.Struct) and arrives as object. Its
        /// .NET type depends on the variant type the COM object places in it, and an empty variant
        /// arrives as null, so callers check before casting.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x600300d4)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object DBD_LogOUT();

        [DispId(0x680200d6)]
        string KatalogSammlung
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200d6)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200d6)]
            [param: In, MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(0x680200d5)]
        string DBDUI_INI_Name
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(0x680200d5)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200d5)]
            [param: In, MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x600300d9)]
        bool Auswahl_Alle_Kataloge();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x600300da)]
        bool Auswahl_Alle_Kataloge_Combo();

        /// <summary>
        /// INI_Mapping takes no arguments, like the selection methods. DBDUI_INI_Name is a separate
        /// settable property, but this declaration does not tie the two together.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x600300db)]
        bool INI_Mapping();

        /// <summary>
        /// Both strings are passed by reference in both directions. Their current values go in as
        /// BSTRs, and after any call that does not fail, whatever the COM object left in them is
        /// converted back and assigned to the caller's variables, whichever bool is returned. As
        /// ref arguments in C#, both must be definitely assigned variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x600300df)]
        bool myLogOUT([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUser_ID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string welcherKatalog);

        [DispId(0x680200e2)]
        bool SaveAndStart
        {
            [DispId(0x680200e2)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(0x680200e2)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In]
            set;
        }

        /// <summary>
        /// These flags are plain read-write VARIANT_BOOL properties, and the interface itself
        /// neither resets them around method calls nor checks them. Any effect they have is decided
        /// inside the COM object.
        /// </summary>
        [DispId(0x680200e1)]
        bool bNotSavedYet
        {
            [DispId(0x680200e1)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(0x680200e1)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In]
            set;
        }

        [DispId(0x680200e0)]
        bool bDoNotStartDBD
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200e0)]
            get;
            [DispId(0x680200e0)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In]
            set;
        }

        /// <summary>
        /// let_ProductGUID shares ProductGUID's DispId but occupies its own vtable slot, declared
        /// before the property's accessors. A COM property can have both a value-assigning and a
        /// reference-assigning put accessor, and only one of them can become the C# setter, so the
        /// other is exposed as this SpecialName method. Its argument crosses as a VARIANT, and
        /// removing or moving it shifts every slot after it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName]
        [DispId(0x680200e4)]
        void let_ProductGUID([In, MarshalAs(UnmanagedType.Struct)] object p0);

        /// <summary>
        /// ProductGUID has no DispId of its own: its accessors carry the same id as
        /// let_ProductGUID. All three cross as VARIANT, so the getter can return null for an empty
        /// variant, and the setter accepts any object the marshaler can turn into a VARIANT.
        /// </summary>
        object ProductGUID
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200e4)]
            [return: MarshalAs(UnmanagedType.Struct)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200e4)]
            [param: In, MarshalAs(UnmanagedType.Struct)]
            set;
        }

        [DispId(0x680200e3)]
        bool bSTLBBauXMLV2
        {
            [DispId(0x680200e3)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In]
            [DispId(0x680200e3)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }

        /// <summary>
        /// DBD_Wahl_V2 and Auswahl_Alle_Kataloge_Combo_V2 are separate entries with their own
        /// DispIds and slots, not overloads of the methods without the suffix, so callers choose
        /// between them by name.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x600300e5)]
        bool DBD_Wahl_V2();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x600300e7)]
        bool Auswahl_Alle_Kataloge_Combo_V2();

        /// <summary>
        /// bDoComplete is an optional by-reference VARIANT_BOOL with a default of true. Because
        /// this is an imported COM interface, C# lets callers omit the argument, and the compiler
        /// then passes a temporary holding true. A caller that passes a variable instead sees any
        /// value the COM object writes back into it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x600300e9)]
        bool DBD_Wahl_mit_Vorauswahl_V2([In, Out, Optional, DefaultParameterValue(true)] ref bool bDoComplete);

        /// <summary>
        /// The optional ref pattern is the same as above: omitting bDoComplete sends true and
        /// discards whatever comes back, while passing a variable keeps the written-back value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(0x600300ea)]
        bool DBD_Textergaenzung_einzeln_V2([In, Out, Optional, DefaultParameterValue(true)] ref bool bDoComplete);

        [DispId(0x680200ed)]
        string PositionsTyp
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(0x680200ed)]
            get;
            [param: MarshalAs(UnmanagedType.BStr), In]
            [DispId(0x680200ed)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }

        [DispId(0x680200ec)]
        bool bDoNotExecuteTerminate
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680200ec)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In]
            [DispId(0x680200ec)]
            set;
        }

        [DispId(0x680200eb)]
        string StLBBauIdentsLeitUnter
        {
            [DispId(0x680200eb)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispId(0x680200eb)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }

        [DispId(0x680200f3)]
        string DinNeu06
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [DispId(0x680200f3)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In, MarshalAs(UnmanagedType.BStr)]
            [DispId(0x680200f3)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }

        /// <summary>
        /// The EFB amounts and ZeitEFBInStunden are independent double properties. The interface
        /// neither sums them nor relates them to Preis, so no relation between them can be assumed
        /// from this declaration.
        /// </summary>
        [DispId(0x680200f2)]
        double PreisEFBLoehne
        {
            [DispId(0x680200f2)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In]
            [DispId(0x680200f2)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }

        [DispId(0x680200f1)]
        double PreisEFBStoffe
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200f1)]
            get;
            [param: In]
            [DispId(0x680200f1)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }

        [DispId(0x680200f0)]
        double PreisEFBGeraete
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680200f0)]
            get;
            [DispId(0x680200f0)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In]
            set;
        }

        [DispId(0x680200ef)]
        double PreisEFBSonstige
        {
            [DispId(0x680200ef)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In]
            [DispId(0x680200ef)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }

        [DispId(0x680200ee)]
        double ZeitEFBInStunden
        {
            [DispId(0x680200ee)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In]
            [DispId(0x680200ee)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }

        /// <summary>
        /// PreisEFBNachunternehmer comes after ZeitEFBInStunden even though its DispId is higher
        /// than every id in that group. The vtable follows declaration order, not DispId order, so
        /// sorting these members would break early-bound calls.
        /// </summary>
        [DispId(0x680200f4)]
        double PreisEFBNachunternehmer
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680200f4)]
            get;
            [param: In]
            [DispId(0x680200f4)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }

        /// <summary>
        /// These collections cross as interface pointers, the same as colTextergaenzung. The
        /// interface gives no element type, so each item's type has to be checked at runtime before
        /// it is used.
        /// </summary>
        [DispId(0x680200f9)]
        VBA.Collection colMaterial
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200f9)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200f9)]
            [param: In, MarshalAs(UnmanagedType.Interface)]
            set;
        }

        [DispId(0x680200f8)]
        VBA.Collection colZeitwert
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200f8)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200f8)]
            [param: In, MarshalAs(UnmanagedType.Interface)]
            set;
        }

        [DispId(0x680200f7)]
        VBA.Collection colMaschinelleLeistung
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200f7)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200f7)]
            [param: In, MarshalAs(UnmanagedType.Interface)]
            set;
        }

        [DispId(0x680200f6)]
        VBA.Collection colBauhilfsstoff
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200f6)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200f6)]
            [param: In, MarshalAs(UnmanagedType.Interface)]
            set;
        }

        [DispId(0x680200f5)]
        VBA.Collection colSonstigeKosten
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200f5)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200f5)]
            [param: In, MarshalAs(UnmanagedType.Interface)]
            set;
        }

        [DispId(0x680200fa)]
        VBA.Collection colKatalog
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200fa)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200fa)]
            [param: In, MarshalAs(UnmanagedType.Interface)]
            set;
        }

        [DispId(0x680200fb)]
        string Din18
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200fb)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: MarshalAs(UnmanagedType.BStr)]
            [param: In]
            [DispId(0x680200fb)]
            set;
        }

        [DispId(0x680200fd)]
        bool bStlbBauOffline
        {
            [DispId(0x680200fd)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In]
            [DispId(0x680200fd)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }

        [DispId(0x680200fc)]
        string DBDPreisRegion
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200fc)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x680200fc)]
            [param: MarshalAs(UnmanagedType.BStr)]
            [param: In]
            set;
        }

        /// <summary>
        /// IsComplete, IsLicensed and IsValid all have setters, so through this interface they are
        /// writable like any other property. Their DispIds run downward in declaration order, and
        /// since the slots follow the written order, these three must not be resorted by id.
        /// </summary>
        [DispId(0x68020100)]
        bool IsComplete
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68020100)]
            get;
            [param: In]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [DispId(0x68020100)]
            set;
        }

        [DispId(0x680200ff)]
        bool IsLicensed
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680200ff)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680200ff)]
            [param: In]
            set;
        }

        [DispId(0x680200fe)]
        bool IsValid
        {
            [DispId(0x680200fe)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(0x680200fe)]
            [param: In]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
    }
}
