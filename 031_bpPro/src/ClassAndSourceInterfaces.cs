/*
 * Declares COM contracts for a project component. __bp_Projekt is an IDispatch-only interface
 * whose members match the event handler delegates that follow it, and _bp_Projekt and _cls_Projekt
 * are dual interfaces whose members .NET code calls. No member has a body: each is [ComImport]
 * with InternalCall runtime methods, so the runtime routes every call to the COM object behind the
 * interface. Binding depends on each DispId and, for the dual interfaces, on declaration order, so
 * these must match the component's type library. Most parameters are [In][Out] ref, so either side
 * can change a value the other sees after the call.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using bp_Databasewrapper;

namespace bp_Pro
{
	/// <summary>
	/// Because this interface is InterfaceIsIDispatch, members are reached only through
	/// IDispatch.Invoke by DispId. Declaration order therefore does not matter here: SumGliederung
	/// (id 11) follows ProjektSaved (id 12) without harm. Changing an id, however, breaks the match
	/// with the sender.
	/// </summary>
	[Guid("3B55166F-2204-49AC-88D7-86ADA6148B4B")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface __bp_Projekt
	{
		/// <summary>
		/// The error object crosses as an IDispatch pointer typed object, so a receiver must use
		/// late binding to read it. ErrorLoad and ErrorSave have the same shape.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1)]
		void oErr([In][Out][MarshalAs(UnmanagedType.IDispatch)] ref object oErr);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(2)]
		void KeyPress([In][Out] ref short KeyAscii);

		/// <summary>
		/// Button and Shift are 16-bit shorts and X and Y are single-precision floats, all passed
		/// by reference. MouseMove and MouseUp have the same shape and match the three mouse
		/// delegates below.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(3)]
		void MouseDown([In][Out] ref short Button, [In][Out] ref short Shift, [In][Out] ref float X, [In][Out] ref float Y);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(4)]
		void MouseMove([In][Out] ref short Button, [In][Out] ref short Shift, [In][Out] ref float X, [In][Out] ref float Y);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(5)]
		void MouseUp([In][Out] ref short Button, [In][Out] ref short Shift, [In][Out] ref float X, [In][Out] ref float Y);

		/// <summary>
		/// The project id is passed by reference, matching __bp_Projekt_ChangeEventHandler.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(6)]
		void Change([In][Out] ref int lProjID);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(7)]
		void ErrorLoad([In][Out][MarshalAs(UnmanagedType.IDispatch)] ref object oErr);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(8)]
		void ErrorSave([In][Out][MarshalAs(UnmanagedType.IDispatch)] ref object oErr);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(9)]
		void ProjektNrUpdate();

		/// <summary>
		/// All three values are BSTR strings passed by reference.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(10)]
		void ElementRenamed([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sTyp, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sKuerzelAlt, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sKuerzelNeu);

		/// <summary>
		/// Carries eight by-ref values: an int id, two strings, four bools and a trailing string.
		/// Each bool crosses as a COM VARIANT_BOOL under default marshaling.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(12)]
		void ProjektSaved([In][Out] ref int lId, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sProNr, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sProBez, [In][Out] ref bool bNeu, [In][Out] ref bool bNrChanged, [In][Out] ref bool bBezChanged, [In][Out] ref bool bGroesseChanged, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sD);

		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(11)]
		void SumGliederung([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sSumArt);
	}
	/// <summary>
	/// The delegates have the same parameter lists as the matching __bp_Projekt members.
	/// ComVisible(false) keeps them out of anything exported to COM. Only Change, KeyPress, the
	/// three mouse members and ProjektNrUpdate have a delegate here.
	/// </summary>
	[ComVisible(false)]
	public delegate void __bp_Projekt_ChangeEventHandler([In][Out] ref int lProjID);

	/// <summary>
	/// KeyAscii is by reference, so an assignment inside a handler changes the variable the invoker
	/// passed in.
	/// </summary>
	[ComVisible(false)]
	public delegate void __bp_Projekt_KeyPressEventHandler([In][Out] ref short KeyAscii);

	[ComVisible(false)]
	public delegate void __bp_Projekt_MouseDownEventHandler([In][Out] ref short Button, [In][Out] ref short Shift, [In][Out] ref float X, [In][Out] ref float Y);

	[ComVisible(false)]
	public delegate void __bp_Projekt_MouseMoveEventHandler([In][Out] ref short Button, [In][Out] ref short Shift, [In][Out] ref float X, [In][Out] ref float Y);

	[ComVisible(false)]
	public delegate void __bp_Projekt_MouseUpEventHandler([In][Out] ref short Button, [In][Out] ref short Shift, [In][Out] ref float X, [In][Out] ref float Y);

	[ComVisible(false)]
	public delegate void __bp_Projekt_ProjektNrUpdateEventHandler();

	/// <summary>
	/// FDual makes each member reachable both through its vtable slot and through IDispatch by
	/// DispId. The vtable slots follow declaration order, counting each accessor method and each
	/// property accessor below. Reordering, inserting or removing members therefore shifts the
	/// slots the component expects.
	/// </summary>
	[Guid("987D5E1A-F5FE-473C-879B-B07B1A155904")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[ComImport]
	public interface _bp_Projekt
	{
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809365)]
		int lNeu();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809373)]
		int SchnelldruckWanted([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sWanted);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809392)]
		void SelAuftraggeberAdr();

		/// <summary>
		/// get_sProjNum and set_sProjNum share DispId 1745027086 as the get and put of one dispatch
		/// property. Because they are declared as plain methods, C# calls them as methods, not with
		/// property syntax, for example string n = p.get_sProjNum(); p.set_sProjNum(ref n);.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		[DispId(1745027086)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string get_sProjNum();

		/// <summary>
		/// The setter takes its value by reference, so callers must pass a variable, not a literal.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		[DispId(1745027086)]
		void set_sProjNum([In][Out][MarshalAs(UnmanagedType.BStr)] ref string p0);

		/// <summary>
		/// The id and the project number are both passed by reference. The bool result reports the
		/// outcome.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809413)]
		bool bRead([In][Out] ref int lProjID, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sProjNum);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809414)]
		void bSetProNrEnabled([In][Out] ref bool bTrueOrFalse);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809449)]
		void FillAuftraggeberLabels([In][Out] ref int lAdrID);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809489)]
		bool Save_Flex_flPrAdr();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809492)]
		void Refresh();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809495)]
		bool bSave();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809496)]
		bool bSaveAs([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sNewProjNum, [In][Out] ref int lProjID2Change);

		/// <summary>
		/// sD is optional. C# may omit ref arguments on methods of a ComImport interface, so this
		/// can be called with sWanted alone.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809497)]
		bool Assistent_ActionWanted([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sWanted, [In][Out][Optional][MarshalAs(UnmanagedType.BStr)] ref string sD);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809498)]
		bool bProjDelete([In][Out] ref int lProjID, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sProjNr);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809499)]
		bool Projekt_File_Scanning([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sProjektNr_alt, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sProjektNr_neu);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809511)]
		bool bProjekt_delete([In][Out] ref int lProjektId);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809512)]
		bool bProjekt_rename([In][Out] ref int lProjektId);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809513)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetIDList_ProjAdr();

		/// <summary>
		/// When bPapierkorb is omitted, the declared default false is passed.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809521)]
		bool bLoeschAllLvs([In][Out] ref int lProId, [In][Out][Optional][DefaultParameterValue(false)] ref bool bPapierkorb);

		/// <summary>
		/// The Database and RecordSet types from bp_Databasewrapper cross as interface pointers by
		/// reference, so the callee receives the caller's objects and can assign different ones
		/// back. lLvid and the optional bPapierkorb work as in bLoeschAllLvs.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809522)]
		bool bLoeschLV([In][Out][MarshalAs(UnmanagedType.Interface)] ref Database DbProOpt, [In][Out][MarshalAs(UnmanagedType.Interface)] ref RecordSet RsProLvOpt, [In][Out] ref int lLvid, [In][Out][Optional][DefaultParameterValue(false)] ref bool bPapierkorb);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809649)]
		bool Save_Flex_ProjAdr_KostenTR();

		/// <summary>
		/// Here the setter is declared before the getter, unlike sProjNum. Both share DispId
		/// 1745027379, but each takes its own vtable slot in this order.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		[DispId(1745027379)]
		void set_lLvId_Positioniert([In][Out] ref int p0);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		[DispId(1745027379)]
		int get_lLvId_Positioniert();

		/// <summary>
		/// ActivTab is a 16-bit short in both accessors, and its setter takes the value by
		/// reference.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		[DispId(1745027380)]
		short get_ActivTab();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		[DispId(1745027380)]
		void set_ActivTab([In][Out] ref short p0);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		[DispId(1745027382)]
		void set_lAppHutStrukturId([In][Out] ref int p0);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		[DispId(1745027382)]
		int get_lAppHutStrukturId();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		[DispId(1745027381)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string get_sInfo();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[SpecialName]
		[DispId(1745027381)]
		void set_sInfo([In][Out][MarshalAs(UnmanagedType.BStr)] ref string p0);

		// The plain properties, as the interface generations (bp_Projekt___v4) list them.
		[DispId(1745027090)]
		bool bDontAsk_Delete { set; }

		/// <summary>
		/// bIsHandwerker, bDontAsk_Delete and bHidePreise declare only set, so .NET code can assign
		/// them but not read them through this interface. The same holds for bIsEasy.
		/// </summary>
		[DispId(1745027089)]
		bool bIsHandwerker { set; }

		/// <summary>
		/// sAdrSortField is read-only and returns a BSTR.
		/// </summary>
		[DispId(1745027088)]
		string sAdrSortField { [return: MarshalAs(UnmanagedType.BStr)] get; }

		/// <summary>
		/// -512 is the reserved stock dispatch id for Font, so containers recognise this property.
		/// The font crosses as a stdole.StdFont interface pointer in both directions.
		/// </summary>
		[DispId(-512)]
		stdole.StdFont Font { [return: MarshalAs(UnmanagedType.Interface)] get; [param: MarshalAs(UnmanagedType.Interface)] set; }

		/// <summary>
		/// lProjID is read-only here. A project id reaches the component through the ref parameters
		/// of the methods above.
		/// </summary>
		[DispId(1745027087)]
		int lProjID { get; }

		[DispId(1745027085)]
		string sProjBez { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(1745027084)]
		object oStatusPanel { [return: MarshalAs(UnmanagedType.IDispatch)] get; [param: MarshalAs(UnmanagedType.IDispatch)] set; }

		[DispId(1745027083)]
		bool Enabled { get; set; }

		[DispId(1745027082)]
		bool bDirty { get; set; }

		[DispId(1745027081)]
		bool bReadOnly { get; set; }

		[DispId(1745027080)]
		bool bHidePreise { set; }

		/// <summary>
		/// bIsEasy is an object marshaled as a VARIANT (UnmanagedType.Struct), so any value
		/// convertible to a VARIANT can be assigned; for example, true becomes VT_BOOL.
		/// sProjWaehrung below uses VARIANT on get and set, so reading it returns whatever boxed
		/// type the VARIANT holds.
		/// </summary>
		[DispId(1745027079)]
		object bIsEasy { [param: MarshalAs(UnmanagedType.Struct)] set; }

		[DispId(1745027078)]
		object sProjWaehrung { [return: MarshalAs(UnmanagedType.Struct)] get; [param: MarshalAs(UnmanagedType.Struct)] set; }

		[DispId(1745027077)]
		string sProgKey { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(1745027076)]
		object oToolbar { [return: MarshalAs(UnmanagedType.IDispatch)] get; [param: MarshalAs(UnmanagedType.IDispatch)] set; }

		[DispId(1745027075)]
		object oSuch { [return: MarshalAs(UnmanagedType.IDispatch)] get; [param: MarshalAs(UnmanagedType.IDispatch)] set; }

		/// <summary>
		/// hwnd is a 32-bit int. Win32 calls that take a handle need it wrapped, for example new
		/// IntPtr(hwnd).
		/// </summary>
		[DispId(1745027074)]
		int hwnd { get; }

		[DispId(1745027073)]
		string sFormName { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(1745027072)]
		bool bClicked_Yes { get; set; }

		/// <summary>
		/// Its DispId lies outside the 1745027072–1745027090 run of the other plain properties, but
		/// IDispatch matches by number only. Its vtable slot still comes from its place at the end
		/// of the interface.
		/// </summary>
		[DispId(1745027378)]
		bool bIsRVProjekt { get; set; }
	}
	/// <summary>
	/// A dual interface like _bp_Projekt, so the same rule applies: vtable slots follow declaration
	/// order and dispatch calls follow DispId. Its members create, read, write, lock and unlock
	/// project records by id and number, and read or write project data by index or name.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[ComConversionLoss]
	[Guid("5E61BA95-7BB6-4FEB-A4F1-1D7F14C5A961")]
	[ComImport]
	public interface _cls_Projekt
	{
		/// <summary>
		/// lProjID is passed by reference. sProNr and bIsRVProj are optional, and an omitted
		/// bIsRVProj passes the declared default false.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809352)]
		bool bProjektNeu([In][Out] ref int lProjID, [Optional][In][Out][MarshalAs(UnmanagedType.BStr)] ref string sProNr, [Optional][In][Out][DefaultParameterValue(false)] ref bool bIsRVProj);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809353)]
		bool bProjWrite([In][Out] ref int lProjID, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sProjNum);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809354)]
		void ProjektInit();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809356)]
		bool bProjektUnLockAll();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809357)]
		bool bProjektUnLock([In][Out] ref int lProjID, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sProjNum);

		/// <summary>
		/// vData and vIndexOrName both cross as VARIANTs, so a caller boxes either a number or a
		/// string into object. An int becomes VT_I4 and a string becomes VT_BSTR.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809358)]
		bool bProjektDatenWrite([In][Out][MarshalAs(UnmanagedType.Struct)] ref object vData, [In][Out][MarshalAs(UnmanagedType.Struct)] ref object vIndexOrName);

		/// <summary>
		/// The result is a VARIANT returned as object, so the caller must check or cast its runtime
		/// type before using it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809359)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object vProjektDatenRead([In][Out][MarshalAs(UnmanagedType.Struct)] ref object vIndexOrName);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809362)]
		bool bProjektRead([In][Out] ref int lProjID, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sProjNum);

		/// <summary>
		/// bProjektLock has the same id-and-number pair of by-ref parameters as bProjektUnLock,
		/// while bProjektUnLockAll takes none.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809363)]
		bool bProjektLock([In][Out] ref int lProjID, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string sProjNum);
	}
}
