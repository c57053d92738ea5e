/*
 * Gives .NET code a typed handle on an existing COM object whose work runs outside the runtime;
 * nothing here is implemented in managed code. Callers get the object through COM, write inputs
 * through the properties, call one of the bool-returning selection, mapping or logout methods, and
 * read strings, numbers and VBA collections back from the same object. Every member is
 * InternalCall, so each call crosses into COM and is marshaled by the attributes shown: strings as
 * BSTR, collections as interface pointers, object values as VARIANT. State lives in the COM
 * object, so what a method sees depends on what was written to the properties before it ran.
 */
namespace bp_dXML
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport means the runtime never builds an implementation, and the GUID must match the
    /// interface the COM server exposes, or casting the COM object to this type throws
    /// InvalidCastException. With no InterfaceType attribute the interface is treated as dual, and
    /// its vtable slots follow declaration order: inserting, removing or reordering members shifts
    /// every later slot, so early-bound calls would land on the wrong method. FHidden only hides
    /// the interface in type-library browsers.
    /// </summary>
    [ComImport, Guid("72D0E30D-4190-48C3-AB8A-2D78199C002D"), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface IDbdXmlCatalog8
    {
        /// <summary>
        /// Each accessor repeats the property's DispId, so late-bound and early-bound calls reach
        /// the same member; changing one number without the other would split get and set. Strings
        /// go out and come back as BSTR, which the marshaler converts and frees, so callers only
        /// handle ordinary managed strings.
        /// </summary>
        [DispId(0x680300CB)]
        string DinAlternative { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300CB)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300CB)] set; }

        [DispId(0x680300CA)]
        string DinCurrent { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300CA)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300CA)] set; }

        [DispId(0x680300C9)]
        string LVExpressKatalog { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C9)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C9)] set; }

        /// <summary>
        /// The collection crosses as a raw interface pointer: the getter yields a runtime-callable
        /// wrapper over whatever collection the object returns, and the setter hands over the
        /// caller's collection pointer, not its items.
        /// </summary>
        [DispId(0x680300C8)]
        VBA.Collection colTextergaenzung { [return: MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C8)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C8)] set; }

        /// <summary>
        /// Doubles and ints are blittable and cross without conversion, so the value written here
        /// is the exact bit pattern the COM side stores.
        /// </summary>
        [DispId(0x680300C7)]
        double Preis { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C7)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C7)] set; }

        [DispId(0x680300C6)]
        int HwndParent_dbd { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C6)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C6)] set; }

        [DispId(0x680300C5)]
        string Langtext { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C5)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C5)] set; }

        [DispId(0x680300C4)]
        string ServiceSpecification { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C4)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C4)] set; }

        [DispId(0x680300C3)]
        string LBNummer { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C3)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C3)] set; }

        /// <summary>
        /// A bool in a COM interface method travels as VARIANT_BOOL by default, so the COM side
        /// receives -1 for true and 0 for false, and any non-zero value it returns reads back as
        /// true.
        /// </summary>
        [DispId(0x680300C2)]
        bool Online { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C2)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C2)] set; }

        [DispId(0x680300C1)]
        bool AllePositionenZeigen { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C1)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C1)] set; }

        [DispId(0x680300C0)]
        string VersionYear { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C0)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300C0)] set; }

        [DispId(0x680300BF)]
        string VersionMonth { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300BF)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300BF)] set; }

        [DispId(0x680300BE)]
        string KatalogName { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300BE)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300BE)] set; }

        [DispId(0x680300BD)]
        string BauDataCode { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300BD)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300BD)] set; }

        [DispId(0x680300BC)]
        string StLBBauIdent { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300BC)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300BC)] set; }

        [DispId(0x680300BB)]
        double Menge { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300BB)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300BB)] set; }

        [DispId(0x680300BA)]
        string Dimension { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300BA)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300BA)] set; }

        [DispId(0x680300B9)]
        string ShortText { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300B9)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300B9)] set; }

        [DispId(0x680300B8)]
        string GroupID { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300B8)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300B8)] set; }

        /// <summary>
        /// A null interface pointer from the COM side arrives as null here, so enumerating this or
        /// any other collection property without a null check can throw.
        /// </summary>
        [DispId(0x680300B7)]
        VBA.Collection colDBDxmlDaten { [return: MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300B7)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300B7)] set; }

        /// <summary>
        /// Takes no arguments, so it can only act on the object's current property values; its
        /// outcome comes back as the bool result plus whatever state the object holds afterwards,
        /// which is read through the properties.
        /// </summary>
        [DispId(0x600300CC), MethodImpl(MethodImplOptions.InternalCall)]
        bool SelectDbd();
        [DispId(0x600300CE), MethodImpl(MethodImplOptions.InternalCall)]
        bool DBD_Wahl_mit_Vorauswahl();
        [DispId(0x600300CF), MethodImpl(MethodImplOptions.InternalCall)]
        bool DBD_Textergaenzung_einzeln();
        [DispId(0x600300D0), MethodImpl(MethodImplOptions.InternalCall)]
        bool Auswahl_Katalog();
        /// <summary>
        /// UnmanagedType.Struct on an object return means a VARIANT; the marshaler turns it into
        /// the managed type matching its variant type, for example null for VT_EMPTY or DBNull for
        /// VT_NULL, so callers must test the type before casting.
        /// </summary>
        [DispId(0x600300D4), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object DBD_LogOUT();

        /// <summary>
        /// Properties declared from here on sit after the methods above in vtable order, so their
        /// slots depend on every member before them staying put.
        /// </summary>
        [DispId(0x680300D6)]
        string KatalogSammlung { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300D6)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300D6)] set; }

        [DispId(0x680300D5)]
        string DBDUI_INI_Name { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300D5)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300D5)] set; }

        [DispId(0x600300D9), MethodImpl(MethodImplOptions.InternalCall)]
        bool Auswahl_Alle_Kataloge();
        [DispId(0x600300DA), MethodImpl(MethodImplOptions.InternalCall)]
        bool Auswahl_Alle_Kataloge_Combo();
        [DispId(0x600300DB), MethodImpl(MethodImplOptions.InternalCall)]
        bool INI_Mapping();
        /// <summary>
        /// Both parameters are in/out BSTRs: the caller's strings are sent, and whatever the COM
        /// side leaves in them is copied back into the caller's variables on return, so they may
        /// hold different text afterwards.
        /// </summary>
        [DispId(0x600300DF), MethodImpl(MethodImplOptions.InternalCall)]
        bool myLogOUT([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUser_ID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string welcherKatalog);

        [DispId(0x680300E2)]
        bool SaveAndStart { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300E2)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300E2)] set; }

        [DispId(0x680300E1)]
        bool bNotSavedYet { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300E1)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300E1)] set; }

        [DispId(0x680300E0)]
        bool bDoNotStartDBD { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300E0)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300E0)] set; }

        /// <summary>
        /// Shares DispId 0x680300E4 with ProductGUID, so it addresses the same dispatch member, but
        /// it occupies its own vtable slot ahead of the property's accessors; its argument crosses
        /// as a VARIANT.
        /// </summary>
        [DispId(0x680300E4), MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        void let_ProductGUID([In, MarshalAs(UnmanagedType.Struct)] object p0);

        /// <summary>
        /// This property carries its DispId only on the accessors; values cross as VARIANT, so a
        /// VT_EMPTY value reads back as null rather than as an empty string or a Guid.
        /// </summary>
        object ProductGUID { [return: MarshalAs(UnmanagedType.Struct)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300E4)] get; [param: In, MarshalAs(UnmanagedType.Struct)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300E4)] set; }

        [DispId(0x680300E3)]
        bool StlbBuildingXmlV2Enabled { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300E3)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300E3)] set; }

        /// <summary>
        /// A separate member with its own DispId, so it and SelectDbd can both be called on the
        /// same object; like SelectDbd it reads nothing but the object's state.
        /// </summary>
        [DispId(0x600300E5), MethodImpl(MethodImplOptions.InternalCall)]
        bool SelectDbdV2();
        [DispId(0x600300E7), MethodImpl(MethodImplOptions.InternalCall)]
        bool Auswahl_Alle_Kataloge_Combo_V2();
        /// <summary>
        /// The ref bool is optional with default true: C# callers of a ComImport interface may omit
        /// it and true is sent, and when a variable is passed the COM side may change it, with the
        /// new value written back to that variable.
        /// </summary>
        [DispId(0x600300E9), MethodImpl(MethodImplOptions.InternalCall)]
        bool DBD_Wahl_mit_Vorauswahl_V2([In, Out, Optional, DefaultParameterValue(true)] ref bool bDoComplete);
        /// <summary>
        /// Same in/out contract for bDoComplete as DBD_Wahl_mit_Vorauswahl_V2: omitted means true
        /// is sent, and a passed variable can come back changed.
        /// </summary>
        [DispId(0x600300EA), MethodImpl(MethodImplOptions.InternalCall)]
        bool DBD_Textergaenzung_einzeln_V2([In, Out, Optional, DefaultParameterValue(true)] ref bool bDoComplete);

        [DispId(0x680300ED)]
        string PositionsTyp { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300ED)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300ED)] set; }

        [DispId(0x680300EC)]
        bool bDoNotExecuteTerminate { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300EC)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300EC)] set; }

        [DispId(0x680300EB)]
        string StLBBauIdentsLeitUnter { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300EB)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300EB)] set; }

        [DispId(0x680300F3)]
        string DinCurrent2006 { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F3)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F3)] set; }

        /// <summary>
        /// The DispIds in this group fall from 0x680300F3 to 0x680300EE while their vtable
        /// positions rise; late-bound calls use the numbers and early-bound calls use position, so
        /// neither may be renumbered or reordered.
        /// </summary>
        [DispId(0x680300F2)]
        double PreisEFBLoehne { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F2)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F2)] set; }

        [DispId(0x680300F1)]
        double PreisEFBStoffe { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F1)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F1)] set; }

        [DispId(0x680300F0)]
        double PreisEFBGeraete { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F0)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F0)] set; }

        [DispId(0x680300EF)]
        double PreisEFBSonstige { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300EF)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300EF)] set; }

        [DispId(0x680300EE)]
        double ZeitEFBInStunden { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300EE)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300EE)] set; }

        [DispId(0x680300F4)]
        double PreisEFBNachunternehmer { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F4)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F4)] set; }

        /// <summary>
        /// These collection properties share the marshaling of colTextergaenzung: each getter hands
        /// back a wrapper over the COM collection or null, and each setter passes the caller's
        /// collection by pointer.
        /// </summary>
        [DispId(0x680300F9)]
        VBA.Collection colMaterial { [return: MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F9)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F9)] set; }

        [DispId(0x680300F8)]
        VBA.Collection colZeitwert { [return: MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F8)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F8)] set; }

        [DispId(0x680300F7)]
        VBA.Collection colMaschinelleLeistung { [return: MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F7)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F7)] set; }

        [DispId(0x680300F6)]
        VBA.Collection colBauhilfsstoff { [return: MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F6)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F6)] set; }

        [DispId(0x680300F5)]
        VBA.Collection colSonstigeKosten { [return: MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F5)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300F5)] set; }

        /// <summary>
        /// Declared after the five collections above, so its vtable slot follows theirs even though
        /// its DispId is the highest of the group.
        /// </summary>
        [DispId(0x680300FA)]
        VBA.Collection colKatalog { [return: MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300FA)] get; [param: In, MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300FA)] set; }

        [DispId(0x680300FB)]
        string Din18 { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300FB)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300FB)] set; }

        /// <summary>
        /// Marshaled as VARIANT_BOOL like the other flags, so setting true sends -1 to the COM
        /// side.
        /// </summary>
        [DispId(0x680300FD)]
        bool bStlbBauOffline { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300FD)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300FD)] set; }

        /// <summary>
        /// The region text crosses as BSTR; a null managed string is sent as a null BSTR, which the
        /// COM side may treat the same as an empty one.
        /// </summary>
        [DispId(0x680300FC)]
        string DBDPreisRegion { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300FC)] get; [param: In, MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300FC)] set; }

        /// <summary>
        /// Declared last in the interface, so any new member has to go after this one to keep every
        /// existing vtable slot where the COM server expects it.
        /// </summary>
        [DispId(0x68030100)]
        bool IsComplete { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030100)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030100)] set; }

        [DispId(0x680300FF)]
        bool IsLicensed { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300FF)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300FF)] set; }

        /// <summary>
        /// Like IsComplete and IsLicensed this has a setter as well as a getter, so managed code
        /// can overwrite the value; the interface itself does not restrict who writes it.
        /// </summary>
        [DispId(0x680300FE)]
        bool IsValid { [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300FE)] get; [param: In] [MethodImpl(MethodImplOptions.InternalCall), DispId(0x680300FE)] set; }
    }
}
