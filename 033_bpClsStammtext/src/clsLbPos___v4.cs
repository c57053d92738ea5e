/*
 * Declares a COM interface that .NET code uses to reach a record object implemented in an external
 * COM component. It exposes about forty read-write properties of strings, numbers and references,
 * plus four methods that return a bool: bDelete, bRead, bSave and bSaveAsSelNr. No logic runs in
 * .NET, because ComImport and MethodImplOptions.InternalCall make the runtime send every member
 * call through the COM object's vtable. A caller typically sets or reads the properties and then
 * calls one of the four methods. Two of the properties hand over interface pointers rather than
 * plain values: a VBA Collection and a database wrapper.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using VBA;
#pragma warning disable 108, 114

namespace bpClsStammtext
{
    /// <summary>
    /// This GUID is the interface identifier used when a COM object is cast to this interface, so
    /// it must match the identifier the component registers, or the cast fails.
    /// </summary>
    [Guid("895348CA-85B8-47BF-A233-91F7A26A7382")]
    [ComImport]
    [TypeLibType((short) 16)]
    public interface clsLbPos___v4
    {
        /// <summary>
        /// Each property's getter and setter share one DispId, which late-bound IDispatch callers
        /// use to find the member. In the main sequence the DispIds rise by one per property in
        /// declaration order, from 1073938432 for Dimension to 1073938463 for sLbDbName. String
        /// properties cross the boundary as BSTR, and [In] on the setter means the value is only
        /// passed into the component.
        /// </summary>
        [DispId(1073938432)]
        string Dimension { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938432)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938432)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938433)]
        string Kurztext { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938433)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938433)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938434)]
        string Hinweis { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938434)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938434)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938435)]
        string DinNr { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938435)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938435)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938436)]
        string DinNrNeu { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938436)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938436)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938437)]
        string AKSNr { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938437)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938437)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        /// <summary>
        /// Zeit is a plain double, so no MarshalAs attribute is needed; it travels as an 8-byte
        /// floating-point value in both directions.
        /// </summary>
        [DispId(1073938438)]
        double Zeit { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938438)] get; [DispId(1073938438)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938439)]
        string ZNAB { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938439)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938439)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938440)]
        string PosKZ { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938440)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938440)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938441)]
        string Langtext { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938441)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938441)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        /// <summary>
        /// short properties such as LangtextKZ map to 16-bit COM integers, and int properties such
        /// as MassenKuerzelID map to 32-bit ones. Values outside those ranges cannot be stored
        /// without a cast on the .NET side.
        /// </summary>
        [DispId(1073938442)]
        short LangtextKZ { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938442)] get; [DispId(1073938442)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938443)]
        string BildDatei { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938443)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938443)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938444)]
        short DOSSelNr { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938444)] get; [DispId(1073938444)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938445)]
        short SatzLockKZ { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938445)] get; [DispId(1073938445)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        /// <summary>
        /// MassenKuerzelID, Id, SiradosId and LangTextHoch are 32-bit, unlike the neighbouring
        /// 16-bit short properties, so the two kinds cannot be swapped without changing the COM
        /// signature.
        /// </summary>
        [DispId(1073938446)]
        int MassenKuerzelID { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938446)] get; [DispId(1073938446)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938447)]
        short Platzhalter { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938447)] get; [DispId(1073938447)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938448)]
        short Fortsetzung { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938448)] get; [DispId(1073938448)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938449)]
        short CADSchluessel { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938449)] get; [DispId(1073938449)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938450)]
        int Id { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938450)] get; [DispId(1073938450)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938451)]
        int SiradosId { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938451)] get; [DispId(1073938451)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938452)]
        short Geaendert { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938452)] get; [DispId(1073938452)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938453)]
        short NoUpdate { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938453)] get; [DispId(1073938453)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938454)]
        string Key { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938454)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938454)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938455)]
        string UTNr { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938455)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938455)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938456)]
        string Untergewerk { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938456)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938456)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938457)]
        int LangTextHoch { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938457)] get; [DispId(1073938457)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938458)]
        double SelNr { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938458)] get; [DispId(1073938458)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938459)]
        string UgUt1 { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938459)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938459)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        /// <summary>
        /// cPreis is marshaled as an interface pointer to a VBA Collection rather than as a
        /// variant. Getter and setter therefore pass an object reference across the boundary, not a
        /// string or number.
        /// </summary>
        [DispId(1073938460)]
        Collection cPreis { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938460)] [return: MarshalAs(UnmanagedType.Interface)] get; [DispId(1073938460)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.Interface), In] set; }
        [DispId(1073938461)]
        string sUgBez { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938461)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938461)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938462)]
        string sUtBez { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938462)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938462)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938463)]
        string sLbDbName { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938463)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938463)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        /// <summary>
        /// LangtextDateiName and oDbLb use DispIds 1745027073 and 1745027072, which lie outside the
        /// 10737384xx sequence of the other properties. Late-bound clients bind by these exact
        /// numbers, so they must stay as they are.
        /// </summary>
        [DispId(1745027073)]
        string LangtextDateiName { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1745027073)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1745027073)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }

        /// <summary>
        /// bDelete takes lId by value and dblSelNr by reference, so only dblSelNr can be written
        /// back to the caller. Both are optional, with defaults of -1 and -1.0 recorded in the
        /// metadata for callers that leave them out.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610809349)] bool bDelete([In, Optional, DefaultParameterValue(-1)] int lId, [Optional, In, Out, DefaultParameterValue(-1.0)] ref double dblSelNr);

        /// <summary>
        /// Unlike bDelete, bRead passes both lId and dblSelNr by reference. The component can
        /// therefore write back into either variable, so a caller should not assume its arguments
        /// are unchanged after the call. Omitted arguments default to -1 and -1.0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1610809351)] bool bRead([Optional, In, Out, DefaultParameterValue(-1)] ref int lId, [Optional, In, Out, DefaultParameterValue(-1.0)] ref double dblSelNr);

        /// <summary>
        /// bSave has no parameters, so through this interface the only inputs a caller can supply
        /// are the property values set before the call. The bool result is the only status it
        /// returns.
        /// </summary>
        [DispId(1610809353)] [MethodImpl(MethodImplOptions.InternalCall)] bool bSave();

        /// <summary>
        /// bSaveAsSelNr takes dblSelNr by value and marked [In], unlike the ref parameters of bRead
        /// and bDelete. The caller's variable cannot be updated by this call.
        /// </summary>
        [DispId(1610809354)] [MethodImpl(MethodImplOptions.InternalCall)] bool bSaveAsSelNr([In] double dblSelNr);

        /// <summary>
        /// oDbLb exchanges a bp_Databasewrapper.Database interface pointer with the component. Its
        /// position here, between bSaveAsSelNr and dKupferzahl, is part of the vtable layout.
        /// </summary>
        [DispId(1745027072)]
        bp_Databasewrapper.Database oDbLb { [DispId(1745027072)] [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.Interface)] get; [DispId(1745027072)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.Interface), In] set; }
        /// <summary>
        /// The property DispIds resume at 1073938464, directly after sLbDbName's 1073938463. The
        /// methods and oDbLb declared in between have their own DispIds and do not break the
        /// numbering.
        /// </summary>
        [DispId(1073938464)]
        double dKupferzahl { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938464)] get; [DispId(1073938464)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938465)]
        int lWarengruppenID { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938465)] get; [DispId(1073938465)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938466)]
        string sWG_Bezeichnung { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938466)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938466)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938467)]
        double dWG_Wert { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938467)] get; [DispId(1073938467)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        /// <summary>
        /// DinNrNeu06 is a separate property from DinNrNeu, with its own DispId and vtable slot.
        /// Setting one has no effect on the other through this interface.
        /// </summary>
        [DispId(1073938468)]
        string DinNrNeu06 { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938468)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938468)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938469)]
        string sEAN_Nr_DN { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938469)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938469)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938470)]
        string sDateiname_DN { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938470)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938470)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        [DispId(1073938471)]
        string sExtension_DN { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938471)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938471)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        /// <summary>
        /// lID_DN is a 32-bit integer, while the other _DN members (sEAN_Nr_DN, sDateiname_DN,
        /// sExtension_DN) are BSTR strings.
        /// </summary>
        [DispId(1073938472)]
        int lID_DN { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938472)] get; [DispId(1073938472)] [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }
        [DispId(1073938473)]
        string sKG1 { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938473)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938473)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
        /// <summary>
        /// Din18 holds the last DispId, 1073938474, and the last vtable slot. A new member that
        /// mirrors a COM addition belongs after it, with the next DispId, so existing slots keep
        /// their positions.
        /// </summary>
        [DispId(1073938474)]
        string Din18 { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(1073938474)] [return: MarshalAs(UnmanagedType.BStr)] get; [DispId(1073938474)] [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr), In] set; }
    }
}
