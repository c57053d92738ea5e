/*
 * Declares a COM interface that managed code uses to drive an external catalog component. Every
 * member is marked InternalCall with a Runtime code type, so none has a managed body: the runtime
 * forwards each call to the COM object behind the reference, and all state lives on that object.
 * Properties carry strings as BSTRs, doubles and ints as plain numbers, bools as VARIANT_BOOL,
 * collections as COM interface pointers and object values as VARIANTs. The bool-returning methods
 * take no arguments, or only by-reference ones, so they work on what has been set on the object
 * and report back through their return value, their ref parameters and the properties.
 */
namespace bp_dXML {
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    /// <summary>
    /// The GUID is the interface identifier the runtime asks the COM object for when a reference is
    /// cast to this type, so it must match the native interface exactly. ComImport makes the CLR
    /// treat this as a description of an existing COM interface. With no InterfaceType attribute it
    /// is treated as dual, so members are bound to vtable slots in declaration order. Inserting,
    /// removing or reordering any member, including accessors, shifts every later slot. FHidden
    /// only hides the interface in type-library browsers.
    /// </summary>
    [GuidAttribute("BC8E60B2-CE5C-4428-85F4-7DB808D40E79")]
    [ComImportAttribute()]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FHidden)]
    public interface IDbdXmlCatalog {
        
        /// <summary>
        /// The getter and setter share one dispatch id, as a COM property get and put do. BStr
        /// marshaling converts between a managed string and a BSTR in each direction, and In on the
        /// setter means the value only flows to the COM object. A null string crosses as a null
        /// BSTR.
        /// </summary>
        [DispIdAttribute(1745027275)]
        string AlternateDin { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027275)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027275)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// The property dispatch ids from AlternateDin down to colDBDxmlDaten fall by one per
        /// declaration. A new member needs an id not already taken, because late-bound callers
        /// reach members by dispatch id alone.
        /// </summary>
        [DispIdAttribute(1745027274)]
        string NewDin { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027274)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027274)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Same BSTR get/put shape as AlternateDin, under its own dispatch id.
        /// </summary>
        [DispIdAttribute(1745027273)]
        string LVExpressKatalog { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027273)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027273)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// Interface marshaling passes the VBA.Collection as a COM interface pointer in both
        /// directions, so the getter hands back a reference to a COM collection object rather than
        /// a managed list. Items are read through that object's own members.
        /// </summary>
        [DispIdAttribute(1745027272)]
        VBA.Collection colTextergaenzung { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027272)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027272)] [param: In()] [param: MarshalAs(UnmanagedType.Interface)] set; }
        
        /// <summary>
        /// A double needs no MarshalAs: it crosses as an 8-byte floating-point value in both
        /// directions without conversion.
        /// </summary>
        [DispIdAttribute(1745027271)]
        double Preis { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027271)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027271)] [param: In()] set; }
        
        /// <summary>
        /// Declared as a 32-bit signed int, so whatever value the COM side stores here arrives as
        /// exactly that width.
        /// </summary>
        [DispIdAttribute(1745027270)]
        int HwndParent_dbd { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027270)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027270)] [param: In()] set; }
        
        /// <summary>
        /// BSTR string property; the pattern matches AlternateDin.
        /// </summary>
        [DispIdAttribute(1745027269)]
        string Langtext { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027269)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027269)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        [DispIdAttribute(1745027268)]
        string ItemDescription { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027268)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027268)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// BSTR string property; the shape matches the other string members, with its own dispatch
        /// id.
        /// </summary>
        [DispIdAttribute(1745027267)]
        string LBNummer { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027267)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027267)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// A bool without MarshalAs on a COM interface crosses as VARIANT_BOOL. The runtime maps
        /// true to -1 and false to 0 on the way out, and treats any nonzero value as true on the
        /// way back.
        /// </summary>
        [DispIdAttribute(1745027266)]
        bool Online { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027266)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027266)] [param: In()] set; }
        
        /// <summary>
        /// VARIANT_BOOL flag, converted the same way as Online.
        /// </summary>
        [DispIdAttribute(1745027265)]
        bool AllePositionenZeigen { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027265)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027265)] [param: In()] set; }
        
        /// <summary>
        /// The year is held as a string, not a number, so this interface does no parsing or range
        /// check on it. Any text the COM side accepts passes through unchanged.
        /// </summary>
        [DispIdAttribute(1745027264)]
        string VersionYear { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027264)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027264)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// A string like VersionYear; nothing here ties the two values together or checks their
        /// format.
        /// </summary>
        [DispIdAttribute(1745027263)]
        string VersionMonth { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027263)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027263)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        [DispIdAttribute(1745027262)]
        string KatalogName { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027262)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027262)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// BSTR string property with the same get/put shape as the other strings.
        /// </summary>
        [DispIdAttribute(1745027261)]
        string BauDataCode { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027261)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027261)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        [DispIdAttribute(1745027260)]
        string StLBBauIdent { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027260)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027260)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// Double property, passed as a raw 8-byte value like Preis.
        /// </summary>
        [DispIdAttribute(1745027259)]
        double Menge { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027259)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027259)] [param: In()] set; }
        
        [DispIdAttribute(1745027258)]
        string Dimension { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027258)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027258)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// BSTR string property; the getter and setter share one dispatch id.
        /// </summary>
        [DispIdAttribute(1745027257)]
        string ShortText { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027257)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027257)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        [DispIdAttribute(1745027256)]
        string GroupID { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027256)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027256)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// This is the last property in the descending id run. Like colTextergaenzung, it is
        /// exchanged as a COM interface pointer to a VBA.Collection.
        /// </summary>
        [DispIdAttribute(1745027255)]
        VBA.Collection colDBDxmlDaten { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027255)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027255)] [param: In()] [param: MarshalAs(UnmanagedType.Interface)] set; }

        /// <summary>
        /// Without PreserveSig, the runtime turns a failing HRESULT from this call into a managed
        /// exception instead of returning false. A false result therefore means the COM side
        /// completed the call and answered false. The VARIANT_BOOL return value is converted to a
        /// managed bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispIdAttribute(1610809548)]
        bool SelectDbd();
        
        /// <summary>
        /// Method dispatch ids sit in a different numeric range from the property ids and are not
        /// contiguous, so each one must be kept exactly as declared.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispIdAttribute(1610809550)]
        bool DBD_Wahl_mit_Vorauswahl();
        
        /// <summary>
        /// Parameterless bool method, forwarded to the COM object like SelectDbd. A failing HRESULT
        /// surfaces as an exception.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispIdAttribute(1610809551)]
        bool DBD_Textergaenzung_einzeln();
        
        /// <summary>
        /// Parameterless bool method; any input comes only from properties already set on the
        /// object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispIdAttribute(1610809552)]
        bool Auswahl_Katalog();
        
        /// <summary>
        /// Struct marshaling returns a VARIANT that the runtime converts to whatever managed type
        /// it holds. For example, a VT_BSTR arrives as a string and VT_EMPTY as null, so callers
        /// must test the runtime type before using the result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispIdAttribute(1610809556)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object DBD_LogOUT();
        
        /// <summary>
        /// From here the property dispatch ids restart at higher values and no longer follow
        /// declaration order. Only the vtable relies on position; late binding relies on the id.
        /// </summary>
        [DispIdAttribute(1745027286)]
        string KatalogSammlung { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027286)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027286)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// BSTR string property with the same marshaling as the other strings.
        /// </summary>
        [DispIdAttribute(1745027285)]
        string DBDUI_INI_Name { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027285)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027285)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// Parameterless bool method; like the other methods, it relies on state the COM object
        /// already holds.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispIdAttribute(1610809561)]
        bool Auswahl_Alle_Kataloge();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispIdAttribute(1610809562)]
        bool Auswahl_Alle_Kataloge_Combo();
        
        /// <summary>
        /// Parameterless bool method. A failure HRESULT throws instead of yielding false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispIdAttribute(1610809563)]
        bool INI_Mapping();
        
        /// <summary>
        /// Both parameters are In and Out by reference. The caller's current strings are sent as
        /// BSTRs, and whatever strings the COM side leaves in them are converted back and assigned
        /// to the caller's variables. A field or local passed here may therefore hold a different
        /// value after the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispIdAttribute(1610809567)]
        bool myLogOUT(
                        [In()]
                        [MarshalAs(UnmanagedType.BStr)]
                        [Out()]
                        ref string sUser_ID, 
                        [In()]
                        [MarshalAs(UnmanagedType.BStr)]
                        [Out()]
                        ref string welcherKatalog);
        
        /// <summary>
        /// VARIANT_BOOL flag, readable and writable on the object.
        /// </summary>
        [DispIdAttribute(1745027298)]
        bool SaveAndStart { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027298)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027298)] [param: In()] set; }
        
        /// <summary>
        /// VARIANT_BOOL flag; the interface places no rule on when it may be written.
        /// </summary>
        [DispIdAttribute(1745027297)]
        bool bNotSavedYet { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027297)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027297)] [param: In()] set; }
        
        /// <summary>
        /// VARIANT_BOOL flag, converted like Online.
        /// </summary>
        [DispIdAttribute(1745027296)]
        bool bDoNotStartDBD { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027296)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027296)] [param: In()] set; }

        /// <summary>
        /// SpecialName with a let_ prefix declares a separate put method under the same dispatch id
        /// as ProductGUID. In COM a VARIANT property can be put by value or by reference, and this
        /// member and the property setter expose those two put forms. Because slots follow
        /// declaration order, its place before the property is part of the vtable layout.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [SpecialName]
        [DispIdAttribute(1745027300)]
        void let_ProductGUID([MarshalAs(UnmanagedType.Struct)] [In()] object p0);
        
        /// <summary>
        /// The property has no DispId of its own, but both accessors carry the id shared with
        /// let_ProductGUID. Values cross as VARIANTs, so the getter returns whatever managed type
        /// the stored VARIANT converts to.
        /// </summary>
        object ProductGUID { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027300)] [return: MarshalAs(UnmanagedType.Struct)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027300)] [param: In] [param: MarshalAs(UnmanagedType.Struct)] set; }
        
        /// <summary>
        /// VARIANT_BOOL flag, read and written like the other bool properties.
        /// </summary>
        [DispIdAttribute(1745027299)]
        bool UseStlbBuildingXmlV2 { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027299)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027299)] [param: In()] set; }
        
        /// <summary>
        /// Parameterless bool method, forwarded to the COM object; its result comes back as
        /// VARIANT_BOOL.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispIdAttribute(1610809573)]
        bool SelectDbdV2();
        
        /// <summary>
        /// Parameterless bool method; a failing HRESULT is raised as an exception.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispIdAttribute(1610809575)]
        bool Auswahl_Alle_Kataloge_Combo_V2();
        
        /// <summary>
        /// bDoComplete is passed by reference in both directions and marked optional with a default
        /// of true. C# lets callers of a ComImport interface omit ref or leave out the argument. In
        /// that case a temporary holding true is passed, and any value the COM side writes back is
        /// discarded. To see the returned value, pass a variable with ref.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispIdAttribute(1610809577)]
        bool DBD_Wahl_mit_Vorauswahl_V2(
                [Optional()]
                [DefaultParameterValue(true)]
                [In()]
                [Out()]
                ref bool bDoComplete);
        
        /// <summary>
        /// Same parameter shape as DBD_Wahl_mit_Vorauswahl_V2. Omitting the argument sends true and
        /// drops the written-back value, while passing a variable receives it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispIdAttribute(1610809578)]
        bool DBD_Textergaenzung_einzeln_V2(
                [Optional()]
                [DefaultParameterValue(true)]
                [In()]
                [Out()]
                ref bool bDoComplete);
        
        /// <summary>
        /// BSTR string property, converted in both directions like AlternateDin.
        /// </summary>
        [DispIdAttribute(1745027309)]
        string PositionsTyp { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027309)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027309)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// VARIANT_BOOL flag. Like every property here, it is stored only on the COM object.
        /// </summary>
        [DispIdAttribute(1745027308)]
        bool bDoNotExecuteTerminate { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027308)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027308)] [param: In()] set; }
        
        /// <summary>
        /// BSTR string property with its own dispatch id.
        /// </summary>
        [DispIdAttribute(1745027307)]
        string StLBBauIdentsLeitUnter { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027307)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027307)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// The ids 1745027310 to 1745027316 in this block are declared out of numeric order. Their
        /// order of declaration fixes vtable slots, and their ids fix late-bound lookup.
        /// </summary>
        [DispIdAttribute(1745027315)]
        string NewDin06 { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027315)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027315)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// Double property, passed without conversion like Preis.
        /// </summary>
        [DispIdAttribute(1745027314)]
        double PreisEFBLoehne { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027314)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027314)] [param: In()] set; }
        
        [DispIdAttribute(1745027313)]
        double PreisEFBStoffe { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027313)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027313)] [param: In()] set; }

        /// <summary>
        /// Double property under its own dispatch id.
        /// </summary>
        [DispIdAttribute(1745027312)]
        double PreisEFBGeraete { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027312)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027312)] [param: In()] set; }
        
        [DispIdAttribute(1745027311)]
        double PreisEFBSonstige { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027311)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027311)] [param: In()] set; }
        
        /// <summary>
        /// Stored as a double, so fractional values pass through as they are; the interface applies
        /// no unit conversion.
        /// </summary>
        [DispIdAttribute(1745027310)]
        double ZeitEFBInStunden { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027310)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027310)] [param: In()] set; }
        
        /// <summary>
        /// Double property; its id is the highest in this block although it is declared last.
        /// </summary>
        [DispIdAttribute(1745027316)]
        double PreisEFBNachunternehmer { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027316)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027316)] [param: In()] set; }
        
        /// <summary>
        /// These collection properties, like colTextergaenzung, exchange VBA.Collection objects as
        /// COM interface pointers. Their dispatch ids again run downward in declaration order.
        /// </summary>
        [DispIdAttribute(1745027321)]
        VBA.Collection colMaterial { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027321)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027321)] [param: In()] [param: MarshalAs(UnmanagedType.Interface)] set; }
        
        [DispIdAttribute(1745027320)]
        VBA.Collection colZeitwert { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027320)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027320)] [param: In()] [param: MarshalAs(UnmanagedType.Interface)] set; }
        
        /// <summary>
        /// Interface-marshaled VBA.Collection property, read and written as a COM object reference.
        /// </summary>
        [DispIdAttribute(1745027319)]
        VBA.Collection colMaschinelleLeistung { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027319)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027319)] [param: In()] [param: MarshalAs(UnmanagedType.Interface)] set; }
        
        [DispIdAttribute(1745027318)]
        VBA.Collection colBauhilfsstoff { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027318)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027318)] [param: In()] [param: MarshalAs(UnmanagedType.Interface)] set; }
        
        /// <summary>
        /// Interface-marshaled VBA.Collection property under its own dispatch id.
        /// </summary>
        [DispIdAttribute(1745027317)]
        VBA.Collection colSonstigeKosten { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027317)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027317)] [param: In()] [param: MarshalAs(UnmanagedType.Interface)] set; }
        
        /// <summary>
        /// VBA.Collection property. Its id sits above the preceding collections, although it is
        /// declared after them.
        /// </summary>
        [DispIdAttribute(1745027322)]
        VBA.Collection colKatalog { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027322)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027322)] [param: In()] [param: MarshalAs(UnmanagedType.Interface)] set; }
        
        /// <summary>
        /// BSTR string property, converted like the other strings.
        /// </summary>
        [DispIdAttribute(1745027323)]
        string Din18Standard { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027323)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027323)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// VARIANT_BOOL flag; its id is the highest of this trio, although it is declared first.
        /// </summary>
        [DispIdAttribute(1745027325)]
        bool bStlbBauOffline { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027325)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027325)] [param: In()] set; }
        
        /// <summary>
        /// BSTR string property, converted in both directions.
        /// </summary>
        [DispIdAttribute(1745027324)]
        string DBDPreisRegion { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027324)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027324)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }
        
        /// <summary>
        /// These three flags are declared with setters as well as getters, so managed code can
        /// write them as well as read them. Whether the COM object keeps a written value is decided
        /// on its side.
        /// </summary>
        [DispIdAttribute(1745027328)]
        bool IsComplete { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027328)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027328)] [param: In()] set; }
        
        [DispIdAttribute(1745027327)]
        bool IsLicensed { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027327)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027327)] [param: In()] set; }
        
        /// <summary>
        /// VARIANT_BOOL flag, read and written like IsComplete.
        /// </summary>
        [DispIdAttribute(1745027326)]
        bool IsValid { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027326)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [DispIdAttribute(1745027326)] [param: In()] set; }
    }
}
