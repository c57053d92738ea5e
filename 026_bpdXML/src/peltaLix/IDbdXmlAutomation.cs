/*
 * Declares an imported COM interface through which managed code drives an external component:
 * string, number, flag and collection properties, plus parameterless or ref-parameter methods that
 * return a bool or a VARIANT. The runtime supplies every call, and no managed code runs behind any
 * member. Most methods take no arguments, so any input they use and any output they leave must
 * pass through the properties of the same object instance. A caller sets properties, invokes a
 * method, and then reads properties back on one wrapper object. Between those calls, all state
 * lives on the COM side.
 */
namespace peltaLix
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// The Guid is the interface ID that a cast from a COM wrapper asks for through QueryInterface,
    /// and FHidden only hides the interface from type-library browsers. No InterfaceType attribute
    /// is given, so the runtime treats the interface as dual: early-bound calls go to vtable slots
    /// in declaration order, and DispIds matter only for late-bound IDispatch calls. Reordering,
    /// inserting or removing any member shifts the later slots, so calls would land on the wrong
    /// native method without any compile-time error.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [Guid("07C91609-4DB3-4B50-8CFF-94B0A4BD9E24")]
    [ComImport()]
    public interface IDbdXmlAutomation
    {
        
        /// <summary>
        /// Every string property follows this pattern. The getter turns the returned BSTR into a
        /// new managed string, and the setter passes the value in one direction only as a BSTR.
        /// Assigning null sends a null BSTR pointer rather than an empty string.
        /// </summary>
        [DispId(1745027275)]
        string OldDinStandard
        {
            // Both accessors carry the same DispId. IDispatch tells a get from a put by its invoke
            // flags, not by the ID, so the two accessors must keep one shared number.
            [DispId(1745027275)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027275)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// The DispIds count down through this first block of declarations: 1745027275 for
        /// OldDinStandard, then 1745027274 here, then 1745027273. Later blocks break this pattern,
        /// so declaration order, not ID order, is what fixes vtable positions.
        /// </summary>
        [DispId(1745027274)]
        string NewDinStandard
        {
            [DispId(1745027274)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027274)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027273)]
        string LVExpressKatalog
        {
            [DispId(1745027273)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027273)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// A collection-typed property marshals as a COM interface pointer. The getter hands back a
        /// runtime-callable wrapper around the component's collection object, and the setter passes
        /// a reference to a collection the caller holds. Items are reached through the collection's
        /// own late-bound members, and its indexing follows the VBA Collection type library rather
        /// than .NET collection rules.
        /// </summary>
        [DispId(1745027272)]
        VBA.Collection colTextergaenzung
        {
            [DispId(1745027272)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [DispId(1745027272)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.Interface)]
            set;
        }
        
        /// <summary>
        /// A double needs no MarshalAs because it is an 8-byte floating-point value with the same
        /// layout on both sides. It crosses unchanged, with binary floating-point rounding: a price
        /// of 0.1 is stored as the nearest double, not as exactly one tenth.
        /// </summary>
        [DispId(1745027271)]
        double Preis
        {
            [DispId(1745027271)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027271)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// A plain 32-bit signed integer with no marshaling attribute. It crosses unchanged, and
        /// any value outside the Int32 range cannot be represented here.
        /// </summary>
        [DispId(1745027270)]
        int HwndParent_dbd
        {
            [DispId(1745027270)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027270)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// Same BSTR marshaling as the other string properties. A long text crosses in one piece,
        /// because a BSTR carries its own length prefix and is not cut off at the first embedded
        /// null character.
        /// </summary>
        [DispId(1745027269)]
        string Langtext
        {
            [DispId(1745027269)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027269)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027268)]
        string ServiceDescription
        {
            [DispId(1745027268)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027268)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027267)]
        string LBNummer
        {
            [DispId(1745027267)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027267)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// A bool in a COM interface marshals as VARIANT_BOOL by default, so true is sent as -1 and
        /// false as 0. When reading, any nonzero value the component returns becomes true in
        /// managed code.
        /// </summary>
        [DispId(1745027266)]
        bool Online
        {
            [DispId(1745027266)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027266)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// A flag property with the same VARIANT_BOOL conversion as Online. Setting it only stores
        /// the value on the COM object, and it takes effect only when a later method call on the
        /// same instance reads it.
        /// </summary>
        [DispId(1745027265)]
        bool AllePositionenZeigen
        {
            [DispId(1745027265)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027265)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// Both version parts are typed as strings, not numbers, so no numeric parsing or range
        /// check happens at the boundary. A value such as "07" keeps its leading zero both ways.
        /// </summary>
        [DispId(1745027264)]
        string VersionYear
        {
            [DispId(1745027264)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027264)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027263)]
        string VersionMonth
        {
            [DispId(1745027263)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027263)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027262)]
        string KatalogName
        {
            [DispId(1745027262)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027262)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027261)]
        string BauDataCode
        {
            [DispId(1745027261)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027261)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027260)]
        string StLBBauIdent
        {
            [DispId(1745027260)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027260)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// Same direct double marshaling as Preis. Quantities with fractions, such as 2.5, cross
        /// without conversion.
        /// </summary>
        [DispId(1745027259)]
        double Menge
        {
            [DispId(1745027259)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027259)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// A string property with the common BSTR pattern. The paired double Menge carries the
        /// number, and this property carries text, so the two values travel independently.
        /// </summary>
        [DispId(1745027258)]
        string Dimension
        {
            [DispId(1745027258)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027258)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027257)]
        string ShortText
        {
            [DispId(1745027257)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027257)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027256)]
        string GroupID
        {
            [DispId(1745027256)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027256)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// Another interface-marshaled collection with the same wrapper behavior as
        /// colTextergaenzung. Replacing it through the setter swaps the reference the COM object
        /// holds and does not merge items into the old collection.
        /// </summary>
        [DispId(1745027255)]
        VBA.Collection colDBDxmlDaten
        {
            [DispId(1745027255)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [DispId(1745027255)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.Interface)]
            set;
        }
        
        /// <summary>
        /// No PreserveSig attribute is present, so the runtime hides the native HRESULT. A failing
        /// HRESULT is thrown as an exception, typically a COMException, and the declared bool is
        /// the method's out-retval. A false result therefore means the call succeeded but reported
        /// false, while a COM-level failure never reaches the return value.
        /// </summary>
        [DispId(1610809548)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SelectDbd();
        
        /// <summary>
        /// Parameterless like SelectDbd, with the same HRESULT-to-exception handling. Any
        /// preselection it uses has to be placed in the properties beforehand.
        /// </summary>
        [DispId(1610809550)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool DBD_Wahl_mit_Vorauswahl();
        
        [DispId(1610809551)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool DBD_Textergaenzung_einzeln();
        
        [DispId(1610809552)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Auswahl_Katalog();
        
        /// <summary>
        /// The return value is a VARIANT that the runtime converts by its type tag. VT_BSTR becomes
        /// a string, VT_BOOL becomes a bool, VT_I4 becomes an int, and VT_EMPTY becomes null.
        /// Callers must test the runtime type of the result before casting it.
        /// </summary>
        [DispId(1610809556)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object DBD_LogOUT();
        
        /// <summary>
        /// This property sits after the methods, and its DispId 1745027286 is higher than any
        /// property declared above it. This is a concrete case of IDs not following slot order, so
        /// neither can be derived from the other.
        /// </summary>
        [DispId(1745027286)]
        string KatalogSammlung
        {
            [DispId(1745027286)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027286)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027285)]
        string DBDUI_INI_Name
        {
            [DispId(1745027285)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027285)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// Follows the same bool-retval and exception pattern as the other parameterless selection
        /// methods in this interface.
        /// </summary>
        [DispId(1610809561)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Auswahl_Alle_Kataloge();
        
        [DispId(1610809562)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Auswahl_Alle_Kataloge_Combo();
        
        /// <summary>
        /// A parameterless call like the others. Any input it needs must already be set, presumably
        /// through DBDUI_INI_Name, which precedes it in the interface.
        /// </summary>
        [DispId(1610809563)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool INI_Mapping();
        
        /// <summary>
        /// Both arguments are in/out BSTRs. The callee receives the current strings and may free
        /// and replace them, and after the call returns, the caller's variables hold whatever
        /// strings the callee left. Passing null sends a null BSTR, and a null can also come back.
        /// </summary>
        [DispId(1610809567)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool myLogOUT([MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string sUser_ID, [MarshalAs(UnmanagedType.BStr)] [In] [Out] ref string welcherKatalog);
        
        /// <summary>
        /// Three flag properties follow in a row with descending DispIds (1745027298, 1745027297,
        /// 1745027296). Each crosses as VARIANT_BOOL, like Online.
        /// </summary>
        [DispId(1745027298)]
        bool SaveAndStart
        {
            [DispId(1745027298)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027298)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        [DispId(1745027297)]
        bool bNotSavedYet
        {
            [DispId(1745027297)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027297)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        [DispId(1745027296)]
        bool bDoNotStartDBD
        {
            [DispId(1745027296)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027296)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// This method shares DispId 1745027300 with ProductGUID but is a separate vtable slot
        /// declared before the property. It lets code reach a distinct put entry point for the same
        /// property, and C# code calls it as an ordinary method taking a VARIANT. Moving it after
        /// ProductGUID would shift every slot that follows.
        /// </summary>
        [DispId(1745027300)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName]
        void let_ProductGUID([In()] [MarshalAs(UnmanagedType.Struct)] object p0);
        
        /// <summary>
        /// The value crosses as a VARIANT chosen from the managed type. A string becomes VT_BSTR,
        /// an int becomes VT_I4, and null becomes VT_EMPTY, so the component sees whatever variant
        /// type the caller happened to pass. Only the accessors carry the DispId, not the property
        /// itself.
        /// </summary>
        object ProductGUID
        {
            [DispId(1745027300)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Struct)]
            get;
            [DispId(1745027300)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.Struct)]
            set;
        }
        
        /// <summary>
        /// A flag with VARIANT_BOOL marshaling. It has to be set on the instance before any V2
        /// method below that reads it.
        /// </summary>
        [DispId(1745027299)]
        bool StlbConstructionXmlV2Enabled
        {
            [DispId(1745027299)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027299)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// Same calling pattern as SelectDbd: no arguments, the bool comes from the retval, and a
        /// failing HRESULT becomes an exception.
        /// </summary>
        [DispId(1610809573)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SelectDbdV2();
        
        [DispId(1610809575)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Auswahl_Alle_Kataloge_Combo_V2();
        
        /// <summary>
        /// C# lets a caller omit ref arguments on methods of a ComImport interface. If bDoComplete
        /// is left out, the compiler passes a hidden temporary holding true, so any value the
        /// callee writes back is lost. Passing a variable instead lets the caller read the callee's
        /// update after the call returns.
        /// </summary>
        [DispId(1610809577)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool DBD_Wahl_mit_Vorauswahl_V2([In] [Out] [Optional] [DefaultParameterValue(true)] ref bool bDoComplete);
        
        /// <summary>
        /// Same optional in/out flag as DBD_Wahl_mit_Vorauswahl_V2. The caller sees the callee's
        /// change only when it passes its own variable.
        /// </summary>
        [DispId(1610809578)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool DBD_Textergaenzung_einzeln_V2([In] [Out] [Optional] [DefaultParameterValue(true)] ref bool bDoComplete);
        
        [DispId(1745027309)]
        string PositionsTyp
        {
            [DispId(1745027309)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027309)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// A VARIANT_BOOL flag like the others. Setting it only stores the value on the COM object
        /// and triggers nothing by itself.
        /// </summary>
        [DispId(1745027308)]
        bool bDoNotExecuteTerminate
        {
            [DispId(1745027308)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027308)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// A string property with the common BSTR pattern. The value crosses as a single BSTR
        /// without being split into parts.
        /// </summary>
        [DispId(1745027307)]
        string StLBBauIdentsLeitUnter
        {
            [DispId(1745027307)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027307)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027315)]
        string NewDin06Standard
        {
            [DispId(1745027315)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027315)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// This starts a block of five doubles with DispIds 1745027314 down to 1745027310, and
        /// PreisEFBNachunternehmer follows with 1745027316. Slot order here is therefore 14, 13,
        /// 12, 11, 10, 16, which again shows that the IDs cannot be sorted to rebuild the layout.
        /// </summary>
        [DispId(1745027314)]
        double PreisEFBLoehne
        {
            [DispId(1745027314)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027314)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        [DispId(1745027313)]
        double PreisEFBStoffe
        {
            [DispId(1745027313)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027313)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        [DispId(1745027312)]
        double PreisEFBGeraete
        {
            [DispId(1745027312)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027312)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        [DispId(1745027311)]
        double PreisEFBSonstige
        {
            [DispId(1745027311)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027311)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// Same direct double marshaling as the price properties. A value such as 1.75 crosses
        /// as-is, with no unit conversion at the boundary.
        /// </summary>
        [DispId(1745027310)]
        double ZeitEFBInStunden
        {
            [DispId(1745027310)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027310)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        [DispId(1745027316)]
        double PreisEFBNachunternehmer
        {
            [DispId(1745027316)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027316)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// The first of five collection properties, with DispIds 1745027321 down to 1745027317,
        /// each marshaled as an interface pointer. Replacing one through its setter does not touch
        /// the others.
        /// </summary>
        [DispId(1745027321)]
        VBA.Collection colMaterial
        {
            [DispId(1745027321)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [DispId(1745027321)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.Interface)]
            set;
        }
        
        [DispId(1745027320)]
        VBA.Collection colZeitwert
        {
            [DispId(1745027320)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [DispId(1745027320)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.Interface)]
            set;
        }
        
        [DispId(1745027319)]
        VBA.Collection colMaschinelleLeistung
        {
            [DispId(1745027319)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [DispId(1745027319)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.Interface)]
            set;
        }
        
        [DispId(1745027318)]
        VBA.Collection colBauhilfsstoff
        {
            [DispId(1745027318)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [DispId(1745027318)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.Interface)]
            set;
        }
        
        [DispId(1745027317)]
        VBA.Collection colSonstigeKosten
        {
            [DispId(1745027317)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [DispId(1745027317)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.Interface)]
            set;
        }
        
        /// <summary>
        /// Declared after the five collection properties but given the higher DispId 1745027322. It
        /// marshals like the other collections.
        /// </summary>
        [DispId(1745027322)]
        VBA.Collection colKatalog
        {
            [DispId(1745027322)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            [DispId(1745027322)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.Interface)]
            set;
        }
        
        /// <summary>
        /// A string property with the common BSTR pattern. Din18Standard has DispId 1745027323,
        /// declared after colKatalog's 1745027322.
        /// </summary>
        [DispId(1745027323)]
        string Din18Standard
        {
            [DispId(1745027323)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027323)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// The DispIds here run 1745027325 for this flag and then 1745027324 for DBDPreisRegion, so
        /// they descend again within this pair.
        /// </summary>
        [DispId(1745027325)]
        bool bStlbBauOffline
        {
            [DispId(1745027325)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027325)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// A string property with the common BSTR pattern. Its value reaches the component only
        /// when a later call on the same instance reads it.
        /// </summary>
        [DispId(1745027324)]
        string DBDPreisRegion
        {
            [DispId(1745027324)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1745027324)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// The three status flags have both a getter and a setter, so nothing in the interface
        /// stops a caller from overwriting a status. The flags cross as VARIANT_BOOL with DispIds
        /// 1745027328 down to 1745027326.
        /// </summary>
        [DispId(1745027328)]
        bool IsComplete
        {
            [DispId(1745027328)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027328)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }

        /// <summary>
        /// The second of the three status flags, with the same VARIANT_BOOL marshaling and a
        /// settable accessor.
        /// </summary>
        [DispId(1745027327)]
        bool IsLicensed
        {
            [DispId(1745027327)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027327)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }

        /// <summary>
        /// The last member, and so the final vtable slot. Adding a new member after it is the only
        /// change that leaves every existing slot in place.
        /// </summary>
        [DispId(1745027326)]
        bool IsValid
        {
            [DispId(1745027326)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1745027326)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
    }
}
