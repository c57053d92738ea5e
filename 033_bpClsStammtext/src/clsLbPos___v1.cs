/*
 * Declares a managed view of a COM interface so .NET code can reach a record object that lives
 * outside the assembly. Each property becomes a get/set pair that the runtime forwards through
 * COM, with strings passed as BSTRs and a VBA Collection passed as an interface pointer. Most
 * members are plain data fields. Four methods (bDelete, bRead, bSave, bSaveAsSelNr) report success
 * as a bool. The interface carries no state of its own: every value read or written lives in the
 * COM object behind it.
 */
namespace bpClsStammtext
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using VBA;

    /// <summary>
    /// ComImport tells the runtime that the COM object implements the interface, and the Guid is
    /// the IID used when a COM object is cast to this type. If it does not match the registered
    /// interface, the cast fails with an InvalidCastException. No InterfaceType attribute is given,
    /// so the default dual layout applies. Calls through early binding then go by vtable slot, and
    /// the order of members here must match the type library; inserting, removing or reordering
    /// members shifts every later slot. TypeLibTypeFlags defines 0x10 as FHidden.
    /// </summary>
    [Guid("98EDD69A-B866-4474-AA4D-3955F55D1CED"), ComImport, TypeLibType((short) 0x10)]
    public interface clsLbPos___v1
    {
        /// <summary>
        /// Each property repeats its DispId on the property and on both accessors, and the three
        /// numbers must be equal. Late-bound callers look members up by these numbers, so changing
        /// one breaks IDispatch calls even while vtable calls keep working. InternalCall with
        /// MethodCodeType.Runtime means there is no managed body; the runtime supplies the COM
        /// call.
        /// </summary>
        [DispId(0x40030000)]
        string Dimension { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030000)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030000)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x40030001)]
        string Kurztext { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030001)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030001)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x40030002)]
        string Hinweis { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030002)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030002)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x40030003)]
        string DinNr { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030003)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030003)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x40030004)]
        string DinNrNeu { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030004)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030004)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x40030005)]
        string AKSNr { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030005)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030005)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// A double, unlike the string fields around it, so it is passed by value with no
        /// MarshalAs. The same holds for every double, short and int property here, and the getter
        /// returns whatever number the COM object holds without conversion.
        /// </summary>
        [DispId(0x40030006)]
        double Zeit { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030006)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030006)] [param: In] set; }

        [DispId(0x40030007)]
        string ZNAB { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030007)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030007)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x40030008)]
        string PosKZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030008)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030008)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x40030009)]
        string Langtext { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030009)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030009)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// A 16-bit short, not a bool. The COM side sees a 2-byte integer, so callers must compare
        /// against the numbers it actually stores rather than true/false. The same applies to
        /// DOSSelNr, SatzLockKZ, Platzhalter, Fortsetzung, CADSchluessel, Geaendert and NoUpdate.
        /// </summary>
        [DispId(0x4003000a)]
        short LangtextKZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003000a)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003000a)] [param: In] set; }

        [DispId(0x4003000b)]
        string BildDatei { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003000b)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003000b)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x4003000c)]
        short DOSSelNr { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003000c)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003000c)] [param: In] set; }

        [DispId(0x4003000d)]
        short SatzLockKZ { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003000d)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003000d)] [param: In] set; }

        /// <summary>
        /// A 32-bit int, as are Id, SiradosId, LangTextHoch, lWarengruppenID and lID_DN. Values
        /// outside the int range cannot be stored through this property.
        /// </summary>
        [DispId(0x4003000e)]
        int MassenKuerzelID { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003000e)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003000e)] [param: In] set; }

        [DispId(0x4003000f)]
        short Platzhalter { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003000f)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003000f)] [param: In] set; }

        [DispId(0x40030010)]
        short Fortsetzung { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030010)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030010)] [param: In] set; }

        [DispId(0x40030011)]
        short CADSchluessel { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030011)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030011)] [param: In] set; }

        /// <summary>
        /// Id is one of the two keys that bRead and bDelete accept as parameters; SelNr is the
        /// other.
        /// </summary>
        [DispId(0x40030012)]
        int Id { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030012)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030012)] [param: In] set; }

        [DispId(0x40030013)]
        int SiradosId { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030013)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030013)] [param: In] set; }

        [DispId(0x40030014)]
        short Geaendert { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030014)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030014)] [param: In] set; }

        [DispId(0x40030015)]
        short NoUpdate { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030015)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030015)] [param: In] set; }

        [DispId(0x40030016)]
        string Key { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030016)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030016)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x40030017)]
        string UTNr { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030017)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030017)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x40030018)]
        string Untergewerk { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030018)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030018)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x40030019)]
        int LangTextHoch { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030019)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030019)] [param: In] set; }

        /// <summary>
        /// A double, not an integer. bRead, bDelete and bSaveAsSelNr take the same kind of value as
        /// their dblSelNr argument, so code that passes it around should keep the double type and
        /// not truncate it.
        /// </summary>
        [DispId(0x4003001a)]
        double SelNr { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003001a)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003001a)] [param: In] set; }

        [DispId(0x4003001b)]
        string UgUt1 { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003001b)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003001b)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Marshaled as an interface, so the getter hands back a reference to the COM Collection,
        /// not a copy. Items added through that reference live in the object's collection, and
        /// assigning a new Collection replaces the reference the object holds.
        /// </summary>
        [DispId(0x4003001c)]
        Collection cPreis { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003001c)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003001c)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }

        [DispId(0x4003001d)]
        string sUgBez { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003001d)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003001d)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x4003001e)]
        string sUtBez { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003001e)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003001e)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x4003001f)]
        string sLbDbName { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003001f)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003001f)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Its DispId falls in the 0x6803 range, the same as oDbLb, while the plain data fields use
        /// 0x4003. From the caller's side it is still an ordinary BSTR get/set pair.
        /// </summary>
        [DispId(0x68030001)]
        string LangtextDateiName { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030001)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030001)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Both parameters are optional with defaults of -1 and -1.0, so a caller may pass either
        /// key or neither. lId goes in by value, while dblSelNr is In/Out by ref. The callee can
        /// therefore write a value back into the caller's dblSelNr variable, and code that passes a
        /// field here should expect it may change. The bool return crosses COM as VARIANT_BOOL, the
        /// default for bool in COM interface methods.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030005)]
        bool bDelete([In, Optional, DefaultParameterValue(-1)] int lId, [In, Out, Optional, DefaultParameterValue(-1.0)] ref double dblSelNr);
        /// <summary>
        /// Unlike bDelete, both lId and dblSelNr are In/Out refs, so after the call either caller
        /// variable may hold a value the object wrote back. When a parameter is omitted, the
        /// default -1 or -1.0 is passed as the initial value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030007)]
        bool bRead([In, Out, Optional, DefaultParameterValue(-1)] ref int lId, [In, Out, Optional, DefaultParameterValue(-1.0)] ref double dblSelNr);
        /// <summary>
        /// Takes no arguments, so whatever it stores comes from the property values already set on
        /// the same object. Those fields must be assigned before the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030009)]
        bool bSave();
        /// <summary>
        /// dblSelNr is In only and passed by value, so the caller's variable is never written back,
        /// unlike the dblSelNr parameters of bRead and bDelete. It is the same double type as the
        /// SelNr property.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000a)]
        bool bSaveAsSelNr([In] double dblSelNr);
        /// <summary>
        /// The property type comes from bp_Databasewrapper and is marshaled as an interface
        /// pointer, so the getter returns the object's own database reference. Setting it swaps
        /// that reference for every later call on the same record object.
        /// </summary>
        [DispId(0x68030000)]
        bp_Databasewrapper.Database oDbLb { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030000)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030000)] [param: In, MarshalAs(UnmanagedType.Interface)] set; }

        /// <summary>
        /// A double. Along with lWarengruppenID, sWG_Bezeichnung and dWG_Wert it is one more
        /// independent get/set pair; nothing in this interface links their values to each other.
        /// </summary>
        [DispId(0x40030020)]
        double dKupferzahl { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030020)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030020)] [param: In] set; }

        [DispId(0x40030021)]
        int lWarengruppenID { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030021)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030021)] [param: In] set; }

        [DispId(0x40030022)]
        string sWG_Bezeichnung { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030022)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030022)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x40030023)]
        double dWG_Wert { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030023)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030023)] [param: In] set; }

        [DispId(0x40030024)]
        string DinNrNeu06 { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030024)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030024)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x40030025)]
        string sEAN_Nr_DN { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030025)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030025)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x40030026)]
        string sDateiname_DN { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030026)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030026)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(0x40030027)]
        string sExtension_DN { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030027)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030027)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// One of four fields ending in _DN, with sEAN_Nr_DN, sDateiname_DN and sExtension_DN; this
        /// one is the int, the other three are strings. Each is read and written on its own, and
        /// the interface enforces no link between them.
        /// </summary>
        [DispId(0x40030028)]
        int lID_DN { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030028)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030028)] [param: In] set; }

        [DispId(0x40030029)]
        string sKG1 { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030029)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x40030029)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// The last member, so it holds the final vtable slot. New members added to the COM
        /// interface must be appended after it to keep earlier slots where callers expect them.
        /// </summary>
        [DispId(0x4003002a)]
        string Din18 { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003002a)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4003002a)] [param: In, MarshalAs(UnmanagedType.BStr)] set; }
    }
}
