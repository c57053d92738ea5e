/*
 * Declares how .NET code sees a COM record object: a hidden, imported interface with string,
 * number and object properties plus four methods that each return a bool. Every member is marked
 * InternalCall and the interface is ComImport, so the COM object runs each call and .NET supplies
 * no bodies. Strings cross the boundary as BSTRs. The VBA Collection and the database wrapper
 * cross as interface pointers. Doubles, shorts and ints pass as plain values. The COM object, not
 * this declaration, decides how the methods use the property values.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using bpClsStammtext;
using bp_Databasewrapper;
using VBA;

namespace bpClsStammtext
{
	/// <summary>
	/// The Guid is the interface ID that the runtime asks the COM object for, so it must match the
	/// object's type library exactly. FHidden only hides the interface from type browsers. The
	/// interface has no InterfaceType attribute, so it defaults to dual. Its vtable slots then
	/// follow the order of the declarations below, after the IDispatch methods. Reordering,
	/// inserting or removing a member shifts every later slot and breaks early-bound calls.
	/// </summary>
	[ComImport]
	[Guid("203DE32C-60A2-4BA7-BC7C-E38D04335183")]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface clsLbPos___v0
	{
		/// <summary>
		/// In the 0x4003 group, each property uses the same DispId on its getter and its setter,
		/// and the low part counts up from 0x0000 to 0x002a across the file. Late-bound callers
		/// find members by these numbers, so an edited value stops those callers from reaching the
		/// member.
		/// </summary>
		[DispId(0x40030000)]
		string Dimension { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030000)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030000)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x40030001)]
		string Kurztext { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030001)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030001)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x40030002)]
		string Hinweis { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030002)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030002)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x40030003)]
		string DinNr { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030003)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030003)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x40030004)]
		string DinNrNeu { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030004)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030004)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x40030005)]
		string AKSNr { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030005)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030005)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		/// <summary>
		/// A double needs no MarshalAs attribute because it passes to COM unchanged, as do the
		/// short and int properties below.
		/// </summary>
		[DispId(0x40030006)]
		double Zeit { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030006)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030006)] [param: In] set; }

		[DispId(0x40030007)]
		string ZNAB { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030007)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030007)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x40030008)]
		string PosKZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030008)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030008)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x40030009)]
		string Langtext { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030009)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030009)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		/// <summary>
		/// This value is 16-bit. Assigning an int from C# needs a cast, and a value outside -32768
		/// to 32767 then wraps, or throws in a checked context.
		/// </summary>
		[DispId(0x4003000a)]
		short LangtextKZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003000a)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003000a)] [param: In] set; }

		[DispId(0x4003000b)]
		string BildDatei { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003000b)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003000b)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x4003000c)]
		short DOSSelNr { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003000c)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003000c)] [param: In] set; }

		[DispId(0x4003000d)]
		short SatzLockKZ { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003000d)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003000d)] [param: In] set; }

		/// <summary>
		/// Unlike the short properties around it, this ID is a 32-bit int.
		/// </summary>
		[DispId(0x4003000e)]
		int MassenKuerzelID { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003000e)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003000e)] [param: In] set; }

		[DispId(0x4003000f)]
		short Platzhalter { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003000f)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003000f)] [param: In] set; }

		[DispId(0x40030010)]
		short Fortsetzung { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030010)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030010)] [param: In] set; }

		[DispId(0x40030011)]
		short CADSchluessel { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030011)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030011)] [param: In] set; }

		/// <summary>
		/// Id is an int, which matches the int lId that bDelete and bRead take.
		/// </summary>
		[DispId(0x40030012)]
		int Id { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030012)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030012)] [param: In] set; }

		[DispId(0x40030013)]
		int SiradosId { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030013)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030013)] [param: In] set; }

		[DispId(0x40030014)]
		short Geaendert { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030014)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030014)] [param: In] set; }

		[DispId(0x40030015)]
		short NoUpdate { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030015)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030015)] [param: In] set; }

		[DispId(0x40030016)]
		string Key { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030016)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030016)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x40030017)]
		string UTNr { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030017)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030017)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x40030018)]
		string Untergewerk { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030018)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030018)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x40030019)]
		int LangTextHoch { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030019)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030019)] [param: In] set; }

		/// <summary>
		/// SelNr is a double, the same type as the dblSelNr parameters of bDelete, bRead and
		/// bSaveAsSelNr.
		/// </summary>
		[DispId(0x4003001a)]
		double SelNr { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003001a)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003001a)] [param: In] set; }

		[DispId(0x4003001b)]
		string UgUt1 { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003001b)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003001b)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		/// <summary>
		/// The Collection crosses as a COM interface pointer, and .NET wraps it in a runtime
		/// callable wrapper. The setter hands the COM object a reference to whatever Collection the
		/// caller assigns.
		/// </summary>
		[DispId(0x4003001c)]
		Collection cPreis { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003001c)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003001c)] [param: In] [param: MarshalAs(UnmanagedType.Interface)] set; }

		[DispId(0x4003001d)]
		string sUgBez { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003001d)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003001d)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x4003001e)]
		string sUtBez { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003001e)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003001e)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x4003001f)]
		string sLbDbName { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003001f)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003001f)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		/// <summary>
		/// This DispId lies in the 0x6803 range, outside the consecutive 0x4003 run. Renumbering
		/// the run must not reuse it.
		/// </summary>
		[DispId(0x68030001)]
		string LangtextDateiName { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x68030001)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x68030001)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		/// <summary>
		/// lId is passed by value and dblSelNr by reference. C# lets COM callers leave out both,
		/// because the interface is ComImport and both carry Optional. A left-out argument is sent
		/// as -1, or -1d for the double. Because dblSelNr is in/out, the COM side can write a value
		/// back into the caller's variable.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030005)]
		bool bDelete([In][Optional][DefaultParameterValue(-1)] int lId, [In][Out][Optional][DefaultParameterValue(-1d)] ref double dblSelNr);

		/// <summary>
		/// Both parameters are in/out references. A caller that passes variables may therefore find
		/// new values in both lId and dblSelNr after the call. Left-out arguments go in as -1 and
		/// -1d.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030007)]
		bool bRead([In][Out][Optional][DefaultParameterValue(-1)] ref int lId, [In][Out][Optional][DefaultParameterValue(-1d)] ref double dblSelNr);

		/// <summary>
		/// bSave takes no arguments and reports back only through its bool result.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030009)]
		bool bSave();

		/// <summary>
		/// dblSelNr has no Optional or default here, so every caller must supply it, and the COM
		/// side cannot write it back.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x6003000a)]
		bool bSaveAsSelNr([In] double dblSelNr);

		/// <summary>
		/// The database wrapper crosses as a COM interface pointer. Its DispId, 0x68030000, sits
		/// just below LangtextDateiName's 0x68030001, outside the 0x4003 run.
		/// </summary>
		[DispId(0x68030000)]
		Database oDbLb { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x68030000)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x68030000)] [param: In] [param: MarshalAs(UnmanagedType.Interface)] set; }

		/// <summary>
		/// Numbering resumes at 0x40030020 after the methods. The DispId decides late binding, but
		/// the position in this file decides the vtable slot, so both must stay as declared.
		/// </summary>
		[DispId(0x40030020)]
		double dKupferzahl { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030020)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030020)] [param: In] set; }

		[DispId(0x40030021)]
		int lWarengruppenID { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030021)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030021)] [param: In] set; }

		[DispId(0x40030022)]
		string sWG_Bezeichnung { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030022)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030022)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		/// <summary>
		/// dWG_Wert is a double beside the int lWarengruppenID and the BSTR sWG_Bezeichnung. Each
		/// of the three marshals on its own, with no link between them at this level.
		/// </summary>
		[DispId(0x40030023)]
		double dWG_Wert { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030023)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030023)] [param: In] set; }

		[DispId(0x40030024)]
		string DinNrNeu06 { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030024)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030024)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x40030025)]
		string sEAN_Nr_DN { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030025)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030025)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x40030026)]
		string sDateiname_DN { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030026)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030026)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x40030027)]
		string sExtension_DN { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030027)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030027)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		/// <summary>
		/// lID_DN is a 32-bit int, while the other _DN members are BSTR strings.
		/// </summary>
		[DispId(0x40030028)]
		int lID_DN { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030028)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030028)] [param: In] set; }

		[DispId(0x40030029)]
		string sKG1 { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030029)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x40030029)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

		/// <summary>
		/// Din18 is the last member. A new member added after it keeps every earlier vtable slot,
		/// but it still needs a DispId that no other member uses.
		/// </summary>
		[DispId(0x4003002a)]
		string Din18 { [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003002a)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)][DispId(0x4003002a)] [param: In] [param: MarshalAs(UnmanagedType.BStr)] set; }

	}
}
