/*
 * Declares the managed view of a COM interface on an unmanaged server object. Through it, .NET
 * code reads and writes that object's string, number, flag and VBA Collection properties and calls
 * its operations, which mostly return bool. No member has a managed body: each is marked
 * InternalCall, so the runtime forwards every call through the COM wrapper to the matching slot on
 * the unmanaged object, converting strings to BSTR, object values to VARIANT and collections to
 * interface pointers. Nothing is stored on the managed side; every value lives in the COM object.
 * No InterfaceType attribute is given, so the interface counts as dual, and the order in which
 * members are declared sets the vtable layout the server must match.
 */
namespace bp_dXML
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using VBA;

    /// <summary>
    /// Casting a COM object to this interface makes the runtime call QueryInterface with this Guid,
    /// so the value must equal the server's interface ID exactly or the cast fails with
    /// InvalidCastException. The FHidden flag only keeps the interface out of type-library
    /// browsers; it does not change how calls are made.
    /// </summary>
    [ComImport]
    [Guid("EE33D6F9-C5A8-43DA-953E-7A4D66C8A362")]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface clsDBDxml___v7
    {
        /// <summary>
        /// Each property repeats its DispId on both accessors. The getter receives a BSTR that the
        /// runtime turns into a managed string, and the setter sends the string as an In-only BSTR,
        /// so the server cannot write a new value back into the caller's variable. A null string
        /// crosses as a null BSTR.
        /// </summary>
        [DispId(0x680300CB)] string DinAlt { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300CB)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300CB)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300CA)] string DinNeu { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300CA)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300CA)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300C9)] string LVExpressKatalog { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300C9)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300C9)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// The VBA Collection is passed as a COM interface pointer, so what crosses is a reference
        /// to a COM collection object, not managed data. Items read from it come back as
        /// VARIANT-based values.
        /// </summary>
        [DispId(0x680300C8)] Collection colTextergaenzung { [return: MarshalAs(UnmanagedType.Interface)][DispId(0x680300C8)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300C8)][param: In, MarshalAs(UnmanagedType.Interface)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// A double needs no MarshalAs: it crosses as an 8-byte IEEE floating-point value in both
        /// directions, with no conversion or rounding.
        /// </summary>
        [DispId(0x680300C7)] double Preis { [DispId(0x680300C7)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300C7)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// This value is a plain 32-bit int, so any value wider than 32 bits would be cut off
        /// before it reached this property.
        /// </summary>
        [DispId(0x680300C6)] int HwndParent_dbd { [DispId(0x680300C6)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300C6)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300C5)] string Langtext { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300C5)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300C5)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300C4)] string LB { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300C4)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300C4)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300C3)] string LBNummer { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300C3)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300C3)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// A bool on a COM interface with no MarshalAs is sent as VARIANT_BOOL. For example, true
        /// goes to the server as -1 and false as 0. On the way back, any nonzero value reads as
        /// true.
        /// </summary>
        [DispId(0x680300C2)] bool Online { [DispId(0x680300C2)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300C2)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300C1)] bool AllePositionenZeigen { [DispId(0x680300C1)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300C1)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300C0)] string VersionYear { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300C0)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300C0)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300BF)] string VersionMonth { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300BF)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300BF)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300BE)] string KatalogName { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300BE)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300BE)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300BD)] string BauDataCode { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300BD)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300BD)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300BC)] string StLBBauIdent { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300BC)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300BC)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// Like the other double properties, this value is held by the server object, and reading
        /// it right after setting it returns whatever the server stored.
        /// </summary>
        [DispId(0x680300BB)] double Menge { [DispId(0x680300BB)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300BB)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300BA)] string Dimension { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300BA)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300BA)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300B9)] string Kurztext { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300B9)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300B9)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300B8)] string GroupID { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300B8)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300B8)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// This collection property uses the same interface-pointer marshalling as the other VBA
        /// Collection members. The setter replaces the server's reference and does not merge items.
        /// </summary>
        [DispId(0x680300B7)] Collection colDBDxmlDaten { [return: MarshalAs(UnmanagedType.Interface)][DispId(0x680300B7)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300B7)][param: In, MarshalAs(UnmanagedType.Interface)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// This call has no parameters and returns VARIANT_BOOL as bool. Because PreserveSig is not
        /// set, a failing HRESULT from the server is raised as a COMException and no bool is
        /// returned.
        /// </summary>
        [DispId(0x600300CC), MethodImpl(MethodImplOptions.InternalCall)]
        bool DBD_Wahl();
        [DispId(0x600300CE), MethodImpl(MethodImplOptions.InternalCall)]
        bool DBD_Wahl_mit_Vorauswahl();
        [DispId(0x600300CF), MethodImpl(MethodImplOptions.InternalCall)]
        bool DBD_Textergaenzung_einzeln();
        [DispId(0x600300D0), MethodImpl(MethodImplOptions.InternalCall)]
        bool Auswahl_Katalog();
        /// <summary>
        /// UnmanagedType.Struct on the return value means the result arrives as a VARIANT and is
        /// exposed as object. An empty VARIANT becomes null, so callers must check the runtime type
        /// before casting.
        /// </summary>
        [DispId(0x600300D4), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object DBD_LogOUT();
        /// <summary>
        /// The DispIds in this interface are not in numeric order. Late-bound IDispatch calls use
        /// only the DispId, while early-bound calls use the declaration position, so adding or
        /// moving a member here moves the vtable slots of every member below it.
        /// </summary>
        [DispId(0x680300D6)] string KatalogSammlung { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300D6)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300D6)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300D5)] string DBDUI_INI_Name { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300D5)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300D5)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x600300D9), MethodImpl(MethodImplOptions.InternalCall)]
        bool Auswahl_Alle_Kataloge();
        [DispId(0x600300DA), MethodImpl(MethodImplOptions.InternalCall)]
        bool Auswahl_Alle_Kataloge_Combo();
        [DispId(0x600300DB), MethodImpl(MethodImplOptions.InternalCall)]
        bool INI_Mapping();
        /// <summary>
        /// Both strings are In/Out BSTRs passed by reference. The runtime sends the caller's values
        /// and, after the call returns, copies any replacement strings the server produced back
        /// into the caller's two variables.
        /// </summary>
        [DispId(0x600300DF), MethodImpl(MethodImplOptions.InternalCall)]
        bool myLogOUT([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUser_ID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string welcherKatalog);
        [DispId(0x680300E2)] bool SaveAndStart { [DispId(0x680300E2)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300E2)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300E1)] bool bNotSavedYet { [DispId(0x680300E1)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300E1)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300E0)] bool bDoNotStartDBD { [DispId(0x680300E0)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300E0)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// This SpecialName method has the same DispId, 0x680300E4, as ProductGUID below but holds
        /// its own vtable slot ahead of that property's accessors. It must stay in this place even
        /// though the property also has a setter.
        /// </summary>
        [DispId(0x680300E4), MethodImpl(MethodImplOptions.InternalCall), SpecialName]
        void let_ProductGUID([In, MarshalAs(UnmanagedType.Struct)] object p0);
        /// <summary>
        /// The property line itself has no DispId; its accessors carry 0x680300E4. Values cross as
        /// VARIANT, so a string, a number or null can be passed, and the getter returns whatever
        /// VARIANT subtype the server holds.
        /// </summary>
        object ProductGUID { [return: MarshalAs(UnmanagedType.Struct)][DispId(0x680300E4)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300E4)][param: In, MarshalAs(UnmanagedType.Struct)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300E3)] bool bSTLBBauXMLV2 { [DispId(0x680300E3)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300E3)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// The _V2 operations are separate slots with their own DispIds, declared after the earlier
        /// operations. Early-bound calls to the original methods still reach the same slots.
        /// </summary>
        [DispId(0x600300E5), MethodImpl(MethodImplOptions.InternalCall)]
        bool DBD_Wahl_V2();
        [DispId(0x600300E7), MethodImpl(MethodImplOptions.InternalCall)]
        bool Auswahl_Alle_Kataloge_Combo_V2();
        /// <summary>
        /// The flag is optional, with a default of true, and passed In/Out by reference. If a
        /// caller omits it, true is sent. If a variable is passed, the server may change it and the
        /// new value is copied back after the call returns.
        /// </summary>
        [DispId(0x600300E9), MethodImpl(MethodImplOptions.InternalCall)]
        bool DBD_Wahl_mit_Vorauswahl_V2([In, Out, Optional, DefaultParameterValue(true)] ref bool bDoComplete);
        /// <summary>
        /// This parameter follows the same rules as the one above: an omitted argument becomes
        /// true, and a passed variable can come back with a value changed by the server.
        /// </summary>
        [DispId(0x600300EA), MethodImpl(MethodImplOptions.InternalCall)]
        bool DBD_Textergaenzung_einzeln_V2([In, Out, Optional, DefaultParameterValue(true)] ref bool bDoComplete);
        /// <summary>
        /// Like the other string properties, this string crosses as a BSTR both ways. Assigning
        /// null sends a null BSTR, not an empty one.
        /// </summary>
        [DispId(0x680300ED)] string PositionsTyp { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300ED)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300ED)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300EC)] bool bDoNotExecuteTerminate { [DispId(0x680300EC)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300EC)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300EB)] string StLBBauIdentsLeitUnter { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300EB)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300EB)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// These double properties are declared in descending DispId order, 0x680300F3 down to
        /// 0x680300EE, then 0x680300F4 follows. The vtable follows that declaration order, not the
        /// numbers.
        /// </summary>
        [DispId(0x680300F3)] string DinNeu06 { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300F3)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300F3)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300F2)] double PreisEFBLoehne { [DispId(0x680300F2)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300F2)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300F1)] double PreisEFBStoffe { [DispId(0x680300F1)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300F1)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300F0)] double PreisEFBGeraete { [DispId(0x680300F0)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300F0)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300EF)] double PreisEFBSonstige { [DispId(0x680300EF)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300EF)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300EE)] double ZeitEFBInStunden { [DispId(0x680300EE)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300EE)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// This property has the highest DispId of the double group but is declared last, so its
        /// vtable slot comes after all the others in the group.
        /// </summary>
        [DispId(0x680300F4)] double PreisEFBNachunternehmer { [DispId(0x680300F4)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300F4)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// These five collection properties, from 0x680300F9 down to 0x680300F5, each pass their
        /// Collection as an interface pointer in both directions.
        /// </summary>
        [DispId(0x680300F9)] Collection colMaterial { [return: MarshalAs(UnmanagedType.Interface)][DispId(0x680300F9)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300F9)][param: In, MarshalAs(UnmanagedType.Interface)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300F8)] Collection colZeitwert { [return: MarshalAs(UnmanagedType.Interface)][DispId(0x680300F8)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300F8)][param: In, MarshalAs(UnmanagedType.Interface)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300F7)] Collection colMaschinelleLeistung { [return: MarshalAs(UnmanagedType.Interface)][DispId(0x680300F7)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300F7)][param: In, MarshalAs(UnmanagedType.Interface)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300F6)] Collection colBauhilfsstoff { [return: MarshalAs(UnmanagedType.Interface)][DispId(0x680300F6)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300F6)][param: In, MarshalAs(UnmanagedType.Interface)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300F5)] Collection colSonstigeKosten { [return: MarshalAs(UnmanagedType.Interface)][DispId(0x680300F5)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300F5)][param: In, MarshalAs(UnmanagedType.Interface)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// This collection is declared on its own after the group of five, with the next DispId,
        /// 0x680300FA.
        /// </summary>
        [DispId(0x680300FA)] Collection colKatalog { [return: MarshalAs(UnmanagedType.Interface)][DispId(0x680300FA)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300FA)][param: In, MarshalAs(UnmanagedType.Interface)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300FB)] string Din18 { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300FB)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300FB)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// This flag is sent as VARIANT_BOOL like the other bool properties, so true is sent as -1.
        /// </summary>
        [DispId(0x680300FD)] bool bStlbBauOffline { [DispId(0x680300FD)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300FD)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300FC)] string DBDPreisRegion { [return: MarshalAs(UnmanagedType.BStr)][DispId(0x680300FC)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300FC)][param: In, MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// The last three flags use DispIds 0x68030100 down to 0x680300FE. Each accessor is
        /// InternalCall, so reading or writing any of them is a round trip to the COM object, and
        /// the value returned depends on the server.
        /// </summary>
        [DispId(0x68030100)] bool IsComplete { [DispId(0x68030100)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x68030100)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300FF)] bool IsLicensed { [DispId(0x680300FF)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300FF)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x680300FE)] bool IsValid { [DispId(0x680300FE)][MethodImpl(MethodImplOptions.InternalCall)] get; [DispId(0x680300FE)][param: In][MethodImpl(MethodImplOptions.InternalCall)] set; }
    }
}
