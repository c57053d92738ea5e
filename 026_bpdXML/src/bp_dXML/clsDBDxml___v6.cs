/*
 * Declares a COM interface through which .NET code drives an existing automation object. Every
 * property and method carries a dispatch id, and each accessor is an InternalCall with runtime
 * code type, so none has a managed body and every call is forwarded by the runtime callable
 * wrapper to the COM object. Strings cross as BSTRs, collections as VBA.Collection interface
 * pointers, numbers as doubles or 32-bit ints, and flags as bools, while ProductGUID and the
 * DBD_LogOUT result cross as VARIANTs. The interface keeps no state of its own, so whatever state
 * the members share, and any order in which they must be called, lives in the object behind it.
 */
namespace bp_dXML
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport with this Guid binds the interface to the IID the COM class answers to in
    /// QueryInterface, and a cast to an interface the object does not support throws
    /// InvalidCastException. Without an InterfaceType attribute the interface is treated as dual,
    /// so early-bound calls use vtable slots in declaration order, and moving or inserting members
    /// shifts every later slot. TypeLibType 0x10 is the FHidden flag, which affects browsing only.
    /// </summary>
    [ComImport, Guid("A71D4931-215A-41DD-8FB2-45563A182BDA"), TypeLibType((short) 0x10)]
    public interface clsDBDxml___v6
    {
        /// <summary>
        /// The DispId is repeated on the property and on both accessors, and late-bound callers
        /// select members by id rather than by name, so all three must stay equal. Both the
        /// getter's result and the setter's In argument are marshaled as BSTR, and a null string
        /// crosses as a null BSTR.
        /// </summary>
        [DispId(0x680300cb)]
        string DinAlt { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300cb)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300cb)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Same BSTR get/set pattern as DinAlt under its own id. Ids are unique per member apart
        /// from the let_ProductGUID pair, and reusing one would route two names to the same member.
        /// </summary>
        [DispId(0x680300ca)]
        string DinNeu { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300ca)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300ca)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Plain BSTR property, with its value passed through unchanged by the interop layer in
        /// both directions.
        /// </summary>
        [DispId(0x680300c9)]
        string LVExpressKatalog { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c9)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c9)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// MarshalAs Interface passes the collection as a COM interface pointer rather than
        /// converting it to a managed list. The setter hands over a reference to the caller's
        /// collection object, and the getter returns a wrapper around whatever collection the
        /// object holds, which may be null.
        /// </summary>
        [DispId(0x680300c8)]
        VBA.Collection colTextergaenzung { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c8)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c8)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }

        /// <summary>
        /// Doubles need no MarshalAs attribute; they cross as 8-byte floating-point values in both
        /// directions, and the interop layer does no rounding.
        /// </summary>
        [DispId(0x680300c7)]
        double Preis { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c7)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c7)] [param: In] set; }

        /// <summary>
        /// Marshaled as a 4-byte signed integer both ways, so only values in Int32 range can be
        /// stored or read.
        /// </summary>
        [DispId(0x680300c6)]
        int HwndParent_dbd { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c6)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c6)] [param: In] set; }

        /// <summary>
        /// BSTR property of the same shape as the other string members; the interop layer does no
        /// length check.
        /// </summary>
        [DispId(0x680300c5)]
        string Langtext { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c5)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c5)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// BSTR get/set pair with its own dispatch id.
        /// </summary>
        [DispId(0x680300c4)]
        string LB { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c4)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c4)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Kept as a string, not a number, so no parsing or validation happens on the managed side.
        /// </summary>
        [DispId(0x680300c3)]
        string LBNummer { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c3)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c3)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// In a COM interface a bool marshals by default as VARIANT_BOOL, so true crosses as -1 and
        /// false as 0. On the way back, any nonzero value becomes true.
        /// </summary>
        [DispId(0x680300c2)]
        bool Online { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c2)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c2)] [param: In] set; }

        /// <summary>
        /// VARIANT_BOOL flag with getter and setter, like Online.
        /// </summary>
        [DispId(0x680300c1)]
        bool AllePositionenZeigen { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c1)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c1)] [param: In] set; }

        /// <summary>
        /// Held as a BSTR rather than an integer, so the interop layer does no range checking, and
        /// an empty or non-numeric string passes through as is.
        /// </summary>
        [DispId(0x680300c0)]
        string VersionYear { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c0)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300c0)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Same string handling as VersionYear.
        /// </summary>
        [DispId(0x680300bf)]
        string VersionMonth { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300bf)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300bf)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// BSTR property of the same shape as the other string members.
        /// </summary>
        [DispId(0x680300be)]
        string KatalogName { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300be)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300be)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// BSTR property; a null assigned here reaches the object as a null BSTR.
        /// </summary>
        [DispId(0x680300bd)]
        string BauDataCode { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300bd)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300bd)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// BSTR get/set pair, distinct from StLBBauIdentsLeitUnter, which has its own dispatch id.
        /// </summary>
        [DispId(0x680300bc)]
        string StLBBauIdent { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300bc)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300bc)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// 8-byte double both ways, marshaled like Preis.
        /// </summary>
        [DispId(0x680300bb)]
        double Menge { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300bb)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300bb)] [param: In] set; }

        /// <summary>
        /// String property, passed through without conversion.
        /// </summary>
        [DispId(0x680300ba)]
        string Dimension { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300ba)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300ba)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// String property marshaled as BSTR, like Langtext.
        /// </summary>
        [DispId(0x680300b9)]
        string Kurztext { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300b9)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300b9)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Typed as a string, so any identifier format the object uses passes through unparsed.
        /// </summary>
        [DispId(0x680300b8)]
        string GroupID { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300b8)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300b8)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Collection passed by interface pointer, like colTextergaenzung.
        /// </summary>
        [DispId(0x680300b7)]
        VBA.Collection colDBDxmlDaten { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300b7)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300b7)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }

        /// <summary>
        /// A parameterless call returning VARIANT_BOOL, mapped to true or false; what each result
        /// means is decided by the COM object. PreserveSig is not set, so a failing HRESULT raises
        /// a COMException or a mapped .NET exception instead of returning false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x600300cc)]
        bool DBD_Wahl();
        /// <summary>
        /// Same calling and error convention as DBD_Wahl, without parameters.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x600300ce)]
        bool DBD_Wahl_mit_Vorauswahl();
        /// <summary>
        /// Parameterless bool call; failures surface as exceptions rather than through the return
        /// value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x600300cf)]
        bool DBD_Textergaenzung_einzeln();
        /// <summary>
        /// Parameterless bool call under its own method dispatch id.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x600300d0)]
        bool Auswahl_Katalog();
        /// <summary>
        /// UnmanagedType.Struct on an object return means VARIANT, and the wrapper converts it to a
        /// matching managed value: VT_BSTR to string, VT_BOOL to bool, and VT_EMPTY to null.
        /// Callers must therefore test the runtime type before using the result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x600300d4)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object DBD_LogOUT();

        /// <summary>
        /// BSTR property; its getter returns whatever string the object currently holds.
        /// </summary>
        [DispId(0x680300d6)]
        string KatalogSammlung { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300d6)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300d6)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// String property marshaled as BSTR, passed through as is.
        /// </summary>
        [DispId(0x680300d5)]
        string DBDUI_INI_Name { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300d5)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300d5)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Parameterless bool call, like Auswahl_Katalog.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x600300d9)]
        bool Auswahl_Alle_Kataloge();
        /// <summary>
        /// Separate dispatch id from Auswahl_Alle_Kataloge, so the two are distinct calls on the
        /// object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x600300da)]
        bool Auswahl_Alle_Kataloge_Combo();
        /// <summary>
        /// Parameterless bool call; an error HRESULT becomes an exception.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x600300db)]
        bool INI_Mapping();
        /// <summary>
        /// Both arguments are ref BSTRs marked In and Out. The current strings go in, and whatever
        /// the object leaves in them is copied back into the caller's variables after the call, so
        /// the caller must pass variables, and their contents may change.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x600300df)]
        bool myLogOUT([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUser_ID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string welcherKatalog);

        /// <summary>
        /// VARIANT_BOOL flag with getter and setter.
        /// </summary>
        [DispId(0x680300e2)]
        bool SaveAndStart { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300e2)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300e2)] [param: In] set; }

        /// <summary>
        /// VARIANT_BOOL flag; the interface applies no rule linking it to SaveAndStart.
        /// </summary>
        [DispId(0x680300e1)]
        bool bNotSavedYet { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300e1)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300e1)] [param: In] set; }

        /// <summary>
        /// VARIANT_BOOL flag with getter and setter.
        /// </summary>
        [DispId(0x680300e0)]
        bool bDoNotStartDBD { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300e0)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300e0)] [param: In] set; }

        /// <summary>
        /// This SpecialName method shares ProductGUID's dispatch id. COM separates put-by-value
        /// from put-by-reference for a VARIANT property, and one C# setter can map to only one of
        /// them, so the other is exposed as this method; its argument is marshaled as a VARIANT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x680300e4)]
        void let_ProductGUID([In, MarshalAs(UnmanagedType.Struct)] object value);

        /// <summary>
        /// There is no property-level DispId here; the ids on the accessors carry the binding.
        /// Typed object and marshaled as VARIANT, it accepts a string, a boxed value or null, and
        /// the getter returns whatever variant type the object holds.
        /// </summary>
        object ProductGUID { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300e4)] [return: MarshalAs(UnmanagedType.Struct)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300e4)] [param: In, MarshalAs(UnmanagedType.Struct)] set; }

        /// <summary>
        /// VARIANT_BOOL flag under its own dispatch id.
        /// </summary>
        [DispId(0x680300e3)]
        bool bSTLBBauXMLV2 { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300e3)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300e3)] [param: In] set; }

        /// <summary>
        /// Separate dispatch id from DBD_Wahl, so calling one never reaches the other.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x600300e5)]
        bool DBD_Wahl_V2();
        /// <summary>
        /// Parameterless bool call, distinct from Auswahl_Alle_Kataloge_Combo.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x600300e7)]
        bool Auswahl_Alle_Kataloge_Combo_V2();
        /// <summary>
        /// bDoComplete is a ref with Optional and DefaultParameterValue(true), so a caller may omit
        /// it and true is sent. Because it is In/Out, the object may write a different value back,
        /// which a caller that passed its own variable will see after the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x600300e9)]
        bool DBD_Wahl_mit_Vorauswahl_V2([In, Out, Optional, DefaultParameterValue(true)] ref bool bDoComplete);
        /// <summary>
        /// Same optional In/Out flag as DBD_Wahl_mit_Vorauswahl_V2: it defaults to true when
        /// omitted and may be rewritten by the callee.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x600300ea)]
        bool DBD_Textergaenzung_einzeln_V2([In, Out, Optional, DefaultParameterValue(true)] ref bool bDoComplete);

        /// <summary>
        /// String property passed through without conversion.
        /// </summary>
        [DispId(0x680300ed)]
        string PositionsTyp { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300ed)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300ed)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// VARIANT_BOOL flag with getter and setter, under its own dispatch id.
        /// </summary>
        [DispId(0x680300ec)]
        bool bDoNotExecuteTerminate { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300ec)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300ec)] [param: In] set; }

        /// <summary>
        /// BSTR property; any structure inside the string is left to the object, since no splitting
        /// happens here.
        /// </summary>
        [DispId(0x680300eb)]
        string StLBBauIdentsLeitUnter { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300eb)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300eb)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Separate dispatch id from DinNeu, so the two strings are stored and read independently.
        /// </summary>
        [DispId(0x680300f3)]
        string DinNeu06 { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f3)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f3)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Each of these price values is an independent 8-byte double; the interface keeps no sum
        /// or link to Preis.
        /// </summary>
        [DispId(0x680300f2)]
        double PreisEFBLoehne { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f2)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f2)] [param: In] set; }

        /// <summary>
        /// Double get/set pair, like PreisEFBLoehne.
        /// </summary>
        [DispId(0x680300f1)]
        double PreisEFBStoffe { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f1)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f1)] [param: In] set; }

        /// <summary>
        /// Double get/set pair with its own dispatch id.
        /// </summary>
        [DispId(0x680300f0)]
        double PreisEFBGeraete { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f0)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f0)] [param: In] set; }

        /// <summary>
        /// Double get/set pair, independent of the other price values.
        /// </summary>
        [DispId(0x680300ef)]
        double PreisEFBSonstige { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300ef)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300ef)] [param: In] set; }

        /// <summary>
        /// Double with no unit conversion in the interop layer.
        /// </summary>
        [DispId(0x680300ee)]
        double ZeitEFBInStunden { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300ee)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300ee)] [param: In] set; }

        /// <summary>
        /// Its id is numerically out of sequence with the other price values, but late binding uses
        /// only the id, and early binding uses declaration order.
        /// </summary>
        [DispId(0x680300f4)]
        double PreisEFBNachunternehmer { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f4)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f4)] [param: In] set; }

        /// <summary>
        /// Collection passed by interface pointer. Setting it replaces the object's reference, and
        /// getting it may return null if none was assigned.
        /// </summary>
        [DispId(0x680300f9)]
        VBA.Collection colMaterial { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f9)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f9)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }

        /// <summary>
        /// VBA.Collection interface pointer, like colMaterial.
        /// </summary>
        [DispId(0x680300f8)]
        VBA.Collection colZeitwert { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f8)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f8)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }

        /// <summary>
        /// Collection property with getter and setter under its own dispatch id.
        /// </summary>
        [DispId(0x680300f7)]
        VBA.Collection colMaschinelleLeistung { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f7)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f7)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }

        /// <summary>
        /// VBA.Collection interface pointer in both directions.
        /// </summary>
        [DispId(0x680300f6)]
        VBA.Collection colBauhilfsstoff { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f6)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f6)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }

        /// <summary>
        /// Collection property marshaled as an interface pointer.
        /// </summary>
        [DispId(0x680300f5)]
        VBA.Collection colSonstigeKosten { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f5)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300f5)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }

        /// <summary>
        /// Collection passed by interface pointer, independent of the KatalogName and
        /// KatalogSammlung strings.
        /// </summary>
        [DispId(0x680300fa)]
        VBA.Collection colKatalog { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300fa)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300fa)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }

        /// <summary>
        /// String property marshaled as BSTR, separate from DinAlt, DinNeu and DinNeu06.
        /// </summary>
        [DispId(0x680300fb)]
        string Din18 { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300fb)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300fb)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// VARIANT_BOOL flag, held separately from Online with its own id.
        /// </summary>
        [DispId(0x680300fd)]
        bool bStlbBauOffline { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300fd)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300fd)] [param: In] set; }

        /// <summary>
        /// String property; its value crosses as is, with no lookup or validation.
        /// </summary>
        [DispId(0x680300fc)]
        string DBDPreisRegion { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300fc)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300fc)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// These status flags have setters as well as getters, so managed code can overwrite them;
        /// the interface itself enforces no relation between them.
        /// </summary>
        [DispId(0x68030100)]
        bool IsComplete { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030100)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030100)] [param: In] set; }

        /// <summary>
        /// VARIANT_BOOL flag with getter and setter under its own dispatch id.
        /// </summary>
        [DispId(0x680300ff)]
        bool IsLicensed { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300ff)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300ff)] [param: In] set; }

        /// <summary>
        /// VARIANT_BOOL flag, and the last member, so it occupies the final vtable slot of this
        /// dual interface.
        /// </summary>
        [DispId(0x680300fe)]
        bool IsValid { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300fe)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x680300fe)] [param: In] set; }
    }
}
