/*
 * Declares a COM interface that managed code uses to call an object implemented outside this code,
 * found through the GUID below and reached through a runtime callable wrapper. The object holds
 * all of the state. Strings cross as BSTRs, numbers as doubles or 32-bit integers, flags as
 * VARIANT_BOOLs and VBA.Collection values as interface pointers. The bool-returning methods take
 * no arguments or only a few by-reference ones, so whatever they act on has to come from state the
 * object already holds or gathers itself. Callers therefore assign properties, invoke a method,
 * then read properties back.
 */
namespace peltaLix {
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ComImport with no InterfaceType attribute makes the runtime treat this as a dual interface.
    /// Early-bound calls go through vtable slots in declaration order, and late-bound calls go
    /// through the DispIds. Slots 0 to 6 belong to IUnknown and IDispatch, so the DinAlt getter is
    /// slot 7 and its setter slot 8. Inserting, removing or reordering any member shifts every
    /// later slot and misroutes early-bound calls. FHidden only hides the interface from
    /// type-library browsers.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("B9227DEA-6AE1-44E7-85C5-E635D8038EA2")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public interface IDbdXmlCatalog6 {
        
        /// <summary>
        /// The property, its getter and its setter all carry the same DispId. A late-bound caller
        /// reaches both accessors through that one id and tells them apart by the invoke kind,
        /// property-get versus property-put.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027275)]
        string DinAlt {
            // MarshalAs BStr on the return makes the marshaler copy the callee's BSTR into a
            // managed string and release the native buffer afterwards. The caller never frees it
            // by hand.
            [System.Runtime.InteropServices.DispIdAttribute(1745027275)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            // In marks the value as flowing only from caller to callee. A managed null is passed
            // as a null BSTR pointer rather than an empty string.
            [System.Runtime.InteropServices.DispIdAttribute(1745027275)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Follows the same BSTR get and put pattern as DinAlt. It holds the next lower DispId and
        /// the next pair of vtable slots, 9 and 10.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027274)]
        string DinNeu {
            [System.Runtime.InteropServices.DispIdAttribute(1745027274)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027274)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Another BSTR property, held in slots 11 and 12. It is independent of the other string
        /// properties as far as this declaration shows.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027273)]
        string LVExpressKatalog {
            [System.Runtime.InteropServices.DispIdAttribute(1745027273)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027273)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// The collection crosses as a COM interface pointer, not as a copy. Items added or removed
        /// through the returned VBA.Collection change the object the implementing side holds.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027272)]
        VBA.Collection colTextergaenzung {
            // UnmanagedType.Interface on the return hands back an interface pointer that the
            // runtime wraps in an RCW. Repeated reads may yield wrappers for the same underlying
            // collection.
            [System.Runtime.InteropServices.DispIdAttribute(1745027272)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            // The setter stores a reference to the caller's collection in the object. Changes the
            // caller makes to that collection after assigning it remain visible to the
            // implementing side.
            [System.Runtime.InteropServices.DispIdAttribute(1745027272)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A double needs no MarshalAs because it crosses as an 8-byte IEEE value unchanged. For
        /// example, 12.5 set here reads back as 12.5, with no rounding applied by the marshaler.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027271)]
        double Preis {
            // The getter returns the value through the standard out-pointer of the dual vtable
            // call. The marshaler copies the 8 bytes straight into the managed double.
            [System.Runtime.InteropServices.DispIdAttribute(1745027271)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027271)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// An int crosses as a 4-byte signed integer, so only values from -2147483648 to 2147483647
        /// can be stored or returned through this property.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027270)]
        int HwndParent_dbd {
            [System.Runtime.InteropServices.DispIdAttribute(1745027270)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027270)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A BSTR carries its own length prefix, so text with embedded null characters survives the
        /// crossing in both directions.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027269)]
        string Langtext {
            [System.Runtime.InteropServices.DispIdAttribute(1745027269)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027269)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Follows the same string pattern as the properties above. Its DispId continues the
        /// descending sequence and its two accessors follow the previous pair in vtable order.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027268)]
        string LeistungsbeschreibungText {
            [System.Runtime.InteropServices.DispIdAttribute(1745027268)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027268)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A string property whose accessors share one DispId. Both are declared with BStr
        /// marshaling, so reading and writing use the same native representation.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027267)]
        string LBNummer {
            [System.Runtime.InteropServices.DispIdAttribute(1745027267)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027267)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// For a COM interface, a bool crosses as a 2-byte VARIANT_BOOL. True is sent as -1 and
        /// false as 0, and any nonzero value coming back is read as true.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027266)]
        bool Online {
            [System.Runtime.InteropServices.DispIdAttribute(1745027266)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027266)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Another VARIANT_BOOL flag. Its value lives only in the implementing object, so it
        /// persists between calls on the same instance and is lost when that instance is released.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027265)]
        bool AllePositionenZeigen {
            [System.Runtime.InteropServices.DispIdAttribute(1745027265)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027265)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Declared as a string, not a number. Any numeric interpretation of the stored text is
        /// left to whoever reads it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027264)]
        string VersionYear {
            [System.Runtime.InteropServices.DispIdAttribute(1745027264)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027264)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A string property like VersionYear. It has its own DispId, so assigning one of the two
        /// leaves the other unchanged in the declaration.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027263)]
        string VersionMonth {
            [System.Runtime.InteropServices.DispIdAttribute(1745027263)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027263)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A BSTR property. Its getter and setter occupy the next two vtable slots after
        /// VersionMonth's.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027262)]
        string KatalogName {
            [System.Runtime.InteropServices.DispIdAttribute(1745027262)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027262)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A string property with get and put both marshaled as BSTR. Null and non-null values are
        /// passed through without conversion.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027261)]
        string BauDataCode {
            [System.Runtime.InteropServices.DispIdAttribute(1745027261)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027261)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A string property. A separate string property, StLBBauIdentsLeitUnter, is declared
        /// further down with its own DispId and vtable slots.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027260)]
        string StLBBauIdent {
            [System.Runtime.InteropServices.DispIdAttribute(1745027260)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027260)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A double quantity. Fractional values pass unchanged, and negative numbers, NaN or
        /// infinity are not rejected by the marshaler.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027259)]
        double Menge {
            [System.Runtime.InteropServices.DispIdAttribute(1745027259)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027259)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A string property. The declaration places no limit on its content or length beyond what
        /// a BSTR can hold.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027258)]
        string Dimension {
            [System.Runtime.InteropServices.DispIdAttribute(1745027258)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027258)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A string property. Its place between Dimension and GroupID fixes its vtable slots, so it
        /// must stay in this position.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027257)]
        string Kurztext {
            [System.Runtime.InteropServices.DispIdAttribute(1745027257)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027257)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Although named like an identifier, it is declared as a string, so no GUID parsing or
        /// format check happens at the interop boundary.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027256)]
        string GroupID {
            [System.Runtime.InteropServices.DispIdAttribute(1745027256)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027256)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Another collection passed by interface pointer. Reading and writing through it follow
        /// the shared-reference rules described for colTextergaenzung.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027255)]
        VBA.Collection colDBDxmlDaten {
            [System.Runtime.InteropServices.DispIdAttribute(1745027255)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027255)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// The first method slot, following all of the earlier property accessors. It takes no
        /// arguments, and the bool result crosses as a VARIANT_BOOL.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809548)]
        bool SelectDbd();
        
        /// <summary>
        /// This parameterless version sits in its own vtable slot, separate from
        /// DBD_Wahl_mit_Vorauswahl_V2, which is declared later and takes a ref flag.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809550)]
        bool DBD_Wahl_mit_Vorauswahl();
        
        /// <summary>
        /// Parameterless. DBD_Textergaenzung_einzeln_V2 further down adds an optional ref bool and
        /// occupies its own slot and DispId.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809551)]
        bool DBD_Textergaenzung_einzeln();
        
        /// <summary>
        /// Returns a VARIANT_BOOL with no inputs, so any choice it relies on must already be held
        /// in the object's state.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809552)]
        bool Auswahl_Katalog();
        
        /// <summary>
        /// UnmanagedType.Struct on an object return means a VARIANT. The managed result can be any
        /// boxed type or null, so callers must check its run-time type before casting.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809556)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object DBD_LogOUT();
        
        /// <summary>
        /// Declared after the methods, and its DispId lies above those of the earlier properties.
        /// This shows that vtable position follows declaration order, not DispId order.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027286)]
        string KatalogSammlung {
            [System.Runtime.InteropServices.DispIdAttribute(1745027286)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027286)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A string property. Its get and put use the same BStr marshaling as the other text
        /// properties.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027285)]
        string DBDUI_INI_Name {
            [System.Runtime.InteropServices.DispIdAttribute(1745027285)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027285)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Parameterless and bool-returning. Its DispId is distinct from that of Auswahl_Katalog,
        /// so late-bound callers can address the two separately.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809561)]
        bool Auswahl_Alle_Kataloge();
        
        /// <summary>
        /// A parameterless method. A V2 variant with its own slot and DispId is declared later in
        /// the interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809562)]
        bool Auswahl_Alle_Kataloge_Combo();
        
        /// <summary>
        /// Takes no arguments. Any file or mapping name it uses can only come from state the object
        /// already holds, such as DBDUI_INI_Name, or from sources the object reaches itself.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809563)]
        bool INI_Mapping();
        
        /// <summary>
        /// Both arguments are in/out BSTRs passed by pointer. The callee may replace either string,
        /// and the marshaler copies the new values back into the caller's variables after the call
        /// returns.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809567)]
        bool myLogOUT(
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
                    [System.Runtime.InteropServices.InAttribute()]
                    [System.Runtime.InteropServices.OutAttribute()]
                    ref string sUser_ID, 
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
                    [System.Runtime.InteropServices.InAttribute()]
                    [System.Runtime.InteropServices.OutAttribute()]
                    ref string welcherKatalog);
        
        /// <summary>
        /// A VARIANT_BOOL property. It is read and written independently of the bNotSavedYet and
        /// bDoNotStartDBD flags declared after it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027298)]
        bool SaveAndStart {
            [System.Runtime.InteropServices.DispIdAttribute(1745027298)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027298)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Its DispId is one below SaveAndStart's. Its accessors still come after SaveAndStart's in
        /// vtable order because slots follow declaration order.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027297)]
        bool bNotSavedYet {
            [System.Runtime.InteropServices.DispIdAttribute(1745027297)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027297)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A flag stored in the implementing object. Changing it affects only calls that the object
        /// makes after the assignment.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027296)]
        bool bDoNotStartDBD {
            [System.Runtime.InteropServices.DispIdAttribute(1745027296)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027296)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Shares DispId 1745027300 with the ProductGUID accessors. A late-bound write reaches the
        /// same member either way, and the invoke kind decides which entry handles it. This method
        /// provides the by-value assignment path with its own vtable slot.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027300)]
        void let_ProductGUID(
                    [System.Runtime.InteropServices.InAttribute()]
                    [System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
                    object value);
        
        /// <summary>
        /// The value crosses as a VARIANT, so strings, numbers or objects can all be stored.
        /// Reading it back returns a boxed value whose type the caller must test.
        /// </summary>
        object ProductGUID {
            [System.Runtime.InteropServices.DispIdAttribute(1745027300)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027300)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A flag whose slots follow those of ProductGUID. Moving it before ProductGUID would swap
        /// vtable positions with that property's three entries.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027299)]
        bool UseStlbBauXmlV2 {
            [System.Runtime.InteropServices.DispIdAttribute(1745027299)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027299)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A parameterless bool method with a separate DispId from SelectDbd. Both remain callable
        /// on the same instance.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809573)]
        bool SelectDbdV2();
        
        /// <summary>
        /// Takes no arguments, like Auswahl_Alle_Kataloge_Combo, but it occupies its own DispId and
        /// vtable slot.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809575)]
        bool Auswahl_Alle_Kataloge_Combo_V2();
        
        /// <summary>
        /// The flag is passed by reference in both directions, so the callee may overwrite it.
        /// Optional and DefaultParameterValue(true) let a caller omit it, in which case true is
        /// sent.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809577)]
        bool DBD_Wahl_mit_Vorauswahl_V2(
                    [System.Runtime.InteropServices.InAttribute()]
                    [System.Runtime.InteropServices.OutAttribute()]
                    [System.Runtime.InteropServices.OptionalAttribute()]
                    [System.Runtime.InteropServices.DefaultParameterValueAttribute(true)]
                    ref bool bDoComplete);
        
        /// <summary>
        /// Has the same optional in/out flag as DBD_Wahl_mit_Vorauswahl_V2. If the callee changes
        /// the flag, a caller that passed its own variable sees the new value after the call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1610809578)]
        bool DBD_Textergaenzung_einzeln_V2(
                    [System.Runtime.InteropServices.InAttribute()]
                    [System.Runtime.InteropServices.OutAttribute()]
                    [System.Runtime.InteropServices.OptionalAttribute()]
                    [System.Runtime.InteropServices.DefaultParameterValueAttribute(true)]
                    ref bool bDoComplete);
        
        /// <summary>
        /// A BSTR property. Its type is plain text, so no set of allowed values is enforced at the
        /// boundary.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027309)]
        string PositionsTyp {
            [System.Runtime.InteropServices.DispIdAttribute(1745027309)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027309)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A VARIANT_BOOL held by the object. Whatever it influences depends on the implementing
        /// code, since this declaration shows only storage access.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027308)]
        bool bDoNotExecuteTerminate {
            [System.Runtime.InteropServices.DispIdAttribute(1745027308)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027308)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A string property distinct from StLBBauIdent, with a separate DispId and separate vtable
        /// slots.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027307)]
        string StLBBauIdentsLeitUnter {
            [System.Runtime.InteropServices.DispIdAttribute(1745027307)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027307)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A string, not a number, so leading zeros or mixed characters in the value survive the
        /// crossing.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027315)]
        string DinNeu06Code {
            [System.Runtime.InteropServices.DispIdAttribute(1745027315)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027315)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// One of a group of double properties whose DispIds run from 1745027310 to 1745027316.
        /// Each is stored separately, and no sum of the group is computed by this interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027314)]
        double PreisEFBLoehne {
            [System.Runtime.InteropServices.DispIdAttribute(1745027314)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027314)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// An independent double. Setting it does not change PreisEFBLoehne or any other price as
        /// far as this declaration shows.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027313)]
        double PreisEFBStoffe {
            [System.Runtime.InteropServices.DispIdAttribute(1745027313)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027313)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Crosses as an 8-byte double. Values such as 0.1 keep their binary floating-point
        /// representation and are not rounded to decimal.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027312)]
        double PreisEFBGeraete {
            [System.Runtime.InteropServices.DispIdAttribute(1745027312)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027312)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Another double in the same group. Its vtable position after PreisEFBGeraete must be kept
        /// for early-bound callers.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027311)]
        double PreisEFBSonstige {
            [System.Runtime.InteropServices.DispIdAttribute(1745027311)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027311)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A double, so fractional values cross unchanged. For example, 1.75 is transmitted exactly
        /// as that double.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027310)]
        double ZeitEFBInStunden {
            [System.Runtime.InteropServices.DispIdAttribute(1745027310)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027310)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Declared last in its group yet carries the highest DispId, 1745027316. This again shows
        /// that slots follow declaration order, not DispId order.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027316)]
        double PreisEFBNachunternehmer {
            [System.Runtime.InteropServices.DispIdAttribute(1745027316)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027316)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Like the other collection properties, it returns a live VBA.Collection reference.
        /// Concurrent changes by the implementing object are visible through it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027321)]
        VBA.Collection colMaterial {
            [System.Runtime.InteropServices.DispIdAttribute(1745027321)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027321)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A collection property with its own DispId. It does not share items with colMaterial
        /// unless the implementing object makes them share.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027320)]
        VBA.Collection colZeitwert {
            [System.Runtime.InteropServices.DispIdAttribute(1745027320)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027320)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Passes a VBA.Collection by interface pointer. Assigning a new collection replaces the
        /// reference the object holds.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027319)]
        VBA.Collection colMaschinelleLeistung {
            [System.Runtime.InteropServices.DispIdAttribute(1745027319)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027319)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Collection items are whatever the implementing object stores. Callers must check each
        /// item's run-time type when iterating.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027318)]
        VBA.Collection colBauhilfsstoff {
            [System.Runtime.InteropServices.DispIdAttribute(1745027318)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027318)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A collection property. Its accessors occupy the two slots after colBauhilfsstoff's.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027317)]
        VBA.Collection colSonstigeKosten {
            [System.Runtime.InteropServices.DispIdAttribute(1745027317)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027317)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A collection whose DispId is higher than those of the preceding collection properties,
        /// though it is declared after them. Vtable order follows declaration order, not DispId.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027322)]
        VBA.Collection colKatalog {
            [System.Runtime.InteropServices.DispIdAttribute(1745027322)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027322)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A string property. Like DinNeu06Code, it keeps leading zeros and non-digit characters
        /// because it is text.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027323)]
        string Din18Code {
            [System.Runtime.InteropServices.DispIdAttribute(1745027323)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027323)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A VARIANT_BOOL flag. Any nonzero value returned by the object reads as true here.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027325)]
        bool bStlbBauOffline {
            [System.Runtime.InteropServices.DispIdAttribute(1745027325)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027325)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A string property. It carries no format rule at the interop boundary.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027324)]
        string DBDPreisRegion {
            [System.Runtime.InteropServices.DispIdAttribute(1745027324)]
            [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027324)]
            [param: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// Three flags follow with descending DispIds 1745027328 to 1745027326 and consecutive
        /// vtable slots. Reordering them would misroute early-bound reads and writes.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027328)]
        bool IsComplete {
            [System.Runtime.InteropServices.DispIdAttribute(1745027328)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027328)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// A settable flag. Managed code can write it as freely as read it, since the declaration
        /// gives it a full put accessor.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027327)]
        bool IsLicensed {
            [System.Runtime.InteropServices.DispIdAttribute(1745027327)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027327)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
        
        /// <summary>
        /// The last declared member. Any member added to the interface has to go after it so that
        /// existing vtable slots keep their positions.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027326)]
        bool IsValid {
            [System.Runtime.InteropServices.DispIdAttribute(1745027326)]
            get;
            [System.Runtime.InteropServices.DispIdAttribute(1745027326)]
            [param: System.Runtime.InteropServices.InAttribute()]
            set;
        }
    }
}
