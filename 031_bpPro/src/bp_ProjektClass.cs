/*
 * Exposes a registered COM component's methods, properties and events to managed code. Each member
 * is an extern declaration, so the runtime forwards every call to the component instance. The
 * class has no fields, so every value read or written lives in that instance. Method DispIds use
 * the 0x6003xxxx range and property accessors the 0x6803xxxx range, apart from Font at -512, and a
 * new member should follow the same split.
 */
namespace bp_Pro
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// COM coclass wrapper: every member is extern and dispatched by DispId to the registered
    /// component, so DispIds and signatures must match its type library exactly. ClassInterface 0
    /// means no class interface is generated; events come from __bp_Projekt.
    /// </summary>
    [ComImport, ClassInterface((short) 0), TypeLibType((short) 0x0024), Guid("4ED60A76-BA8F-4E28-9ECB-0650BC94F52C"), ComSourceInterfaces("bp_Pro.__bp_Projekt\0\0")]
    public class bp_ProjektClass : bp_Projekt, _bp_Projekt, __bp_Projekt_Event
    {
        /// <summary>
        /// Takes no arguments and returns the component's int result unchanged, since no managed
        /// code sits between the caller and the component.
        /// </summary>
        [DispId(0x60030015)]
        public extern virtual int lNeu();
        /// <summary>
        /// sWanted is a BStr passed in and out, so besides the int result the component may leave a
        /// different string in the caller's variable.
        /// </summary>
        [DispId(0x6003001d)]
        public extern virtual int SchnelldruckWanted([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sWanted);
        /// <summary>
        /// Has no arguments and no result, so its effect can only be seen through later reads of
        /// the component's state.
        /// </summary>
        [DispId(0x60030030)]
        public extern virtual void SelAuftraggeberAdr();
        /// <summary>
        /// A get/set pair shares one DispId; the runtime tells them apart by property get versus
        /// put, so both halves must keep the same id.
        /// </summary>
        [DispId(0x68030133)]
        public extern virtual void set_lLvId_Positioniert([In, Out] ref int p0);
        /// <summary>
        /// The get half returns the value as a plain result, so unlike the setter above it needs no
        /// variable.
        /// </summary>
        [DispId(0x68030133)]
        public extern virtual int get_lLvId_Positioniert();
        /// <summary>
        /// Returns a 16-bit short, so values outside -32768 to 32767 cannot pass through this
        /// accessor or its setter.
        /// </summary>
        [DispId(0x68030134)]
        public extern virtual short get_ActivTab();
        /// <summary>
        /// Setters take the value by ref because the type library declares the parameter ByRef;
        /// callers need a variable, not a literal.
        /// </summary>
        [DispId(0x68030134)]
        public extern virtual void set_ActivTab([In, Out] ref short p0);
        [DispId(0x68030136)]
        public extern virtual void set_lAppHutStrukturId([In, Out] ref int p0);
        [DispId(0x68030136)]
        public extern virtual int get_lAppHutStrukturId();
        /// <summary>
        /// The BStr result is converted to a managed string on return. The ids need not follow file
        /// order: 0x68030135 sits between ActivTab's 0x68030134 and lAppHutStrukturId's 0x68030136.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x68030135)]
        public extern virtual string get_sInfo();
        [DispId(0x68030135)]
        public extern virtual void set_sInfo([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        /// <summary>
        /// sProjNum's pair uses 0x6803000e, far below the 0x680301xx ids around it. The value must
        /// match the type library; the member's place in the file does not matter.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x6803000e)]
        public extern virtual string get_sProjNum();
        [DispId(0x6803000e)]
        public extern virtual void set_sProjNum([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        /// <summary>
        /// Both arguments travel in and out, so either the id or the string may come back changed.
        /// The bool result is the only success signal this declaration shows.
        /// </summary>
        [DispId(0x60030045)]
        public extern virtual bool bRead([In, Out] ref int lProjID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sProjNum);
        [DispId(0x60030046)]
        public extern virtual void bSetProNrEnabled([In, Out] ref bool bTrueOrFalse);
        /// <summary>
        /// lAdrID goes by reference like every method argument in this class, so a caller that
        /// reuses the variable afterwards should read it again.
        /// </summary>
        [DispId(0x60030069)]
        public extern virtual void FillAuftraggeberLabels([In, Out] ref int lAdrID);
        [DispId(0x60030091)]
        public extern virtual bool Save_Flex_flPrAdr();
        [DispId(0x60030094)]
        public extern virtual void Refresh();
        [DispId(0x60030097)]
        public extern virtual bool bSave();
        /// <summary>
        /// sNewProjNum and lProjID2Change both go by reference. After the call, the caller's
        /// variables hold whatever the component left in them.
        /// </summary>
        [DispId(0x60030098)]
        public extern virtual bool bSaveAs([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sNewProjNum, [In, Out] ref int lProjID2Change);
        /// <summary>
        /// sD is Optional; omitting it passes a missing argument to the component rather than an
        /// empty string.
        /// </summary>
        [DispId(0x60030099)]
        public extern virtual bool Assistent_ActionWanted([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sWanted, [In, Out, MarshalAs(UnmanagedType.BStr), Optional] ref string sD);
        /// <summary>
        /// Has the same argument shape as bRead, an int and a BStr both in and out. Dispatch
        /// matches arguments by position, so the order of the two must stay as declared.
        /// </summary>
        [DispId(0x6003009a)]
        public extern virtual bool bProjDelete([In, Out] ref int lProjID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sProjNr);
        /// <summary>
        /// Two BStr arguments go by reference in this order. Because both are strings, passing them
        /// swapped compiles without error.
        /// </summary>
        [DispId(0x6003009b)]
        public extern virtual bool Projekt_File_Scanning([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sProjektNr_alt, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sProjektNr_neu);
        /// <summary>
        /// bProjekt_delete and bProjekt_rename share one signature, an int by reference and a bool
        /// result, and differ only by DispId: 0x600300a7 and 0x600300a8.
        /// </summary>
        [DispId(0x600300a7)]
        public extern virtual bool bProjekt_delete([In, Out] ref int lProjektId);
        [DispId(0x600300a8)]
        public extern virtual bool bProjekt_rename([In, Out] ref int lProjektId);
        /// <summary>
        /// Here the return attribute follows DispId instead of preceding it. Attribute order has no
        /// effect, so the result is still marshalled as a BStr.
        /// </summary>
        [DispId(0x600300a9)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public extern virtual string GetIDList_ProjAdr();
        /// <summary>
        /// bPapierkorb defaults to false when omitted.
        /// </summary>
        [DispId(0x600300b1)]
        public extern virtual bool bLoeschAllLvs([In, Out] ref int lProId, [In, Out, Optional, DefaultParameterValue(false)] ref bool bPapierkorb);
        /// <summary>
        /// Database and RecordSet are marshalled as interface pointers and passed ByRef, so the
        /// component may replace the caller's references.
        /// </summary>
        [DispId(0x600300b2)]
        public extern virtual bool bLoeschLV([In, Out, MarshalAs(UnmanagedType.Interface)] ref bp_Databasewrapper.Database DbProOpt, [In, Out, MarshalAs(UnmanagedType.Interface)] ref bp_Databasewrapper.RecordSet RsProLvOpt, [In, Out] ref int lLvid, [In, Out, Optional, DefaultParameterValue(false)] ref bool bPapierkorb);
        /// <summary>
        /// This is the highest method id in the class, 0x60030131, and like every method id here it
        /// stays in the 0x6003 range.
        /// </summary>
        [DispId(0x60030131)]
        public extern virtual bool Save_Flex_ProjAdr_KostenTR();

        /// <summary>
        /// Each event is extern, so adding or removing a handler goes through the component's
        /// connection point instead of a managed delegate field.
        /// </summary>
        public extern virtual event __bp_Projekt_oErrEventHandler oErr;
        public extern virtual event __bp_Projekt_KeyPressEventHandler KeyPress;
        public extern virtual event __bp_Projekt_MouseDownEventHandler MouseDown;
        public extern virtual event __bp_Projekt_MouseMoveEventHandler MouseMove;
        public extern virtual event __bp_Projekt_MouseUpEventHandler MouseUp;
        public extern virtual event __bp_Projekt_ChangeEventHandler Change;
        public extern virtual event __bp_Projekt_ErrorLoadEventHandler ErrorLoad;
        public extern virtual event __bp_Projekt_ErrorSaveEventHandler ErrorSave;
        public extern virtual event __bp_Projekt_ProjektNrUpdateEventHandler ProjektNrUpdate;
        public extern virtual event __bp_Projekt_ElementRenamedEventHandler ElementRenamed;
        public extern virtual event __bp_Projekt_ProjektSavedEventHandler ProjektSaved;
        public extern virtual event __bp_Projekt_SumGliederungEventHandler SumGliederung;
        /// <summary>
        /// 1745027090 is 0x68030012, in the same family as the get_/set_ pairs above. This property
        /// has only a set accessor, so managed code can write it but never read it back.
        /// </summary>
        [DispId(1745027090)]
        public extern virtual bool bDontAsk_Delete { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }

        [DispId(1745027089)]
        public extern virtual bool bIsHandwerker { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }

        /// <summary>
        /// Read-only, and nothing is cached in this class, so each read asks the component again.
        /// </summary>
        [DispId(1745027088)]
        public extern virtual string sAdrSortField { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; }

        /// <summary>
        /// -512 is the standard OLE stock-font DispId rather than a component-specific one. The
        /// StdFont travels as an interface pointer in both directions.
        /// </summary>
        [DispId(-512)]
        public extern virtual stdole.StdFont Font { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Interface)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.Interface)] set; }

        [DispId(1745027087)]
        public extern virtual int lProjID { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        [DispId(1745027085)]
        public extern virtual string sProjBez { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// Marshalled as IDispatch both ways, so any COM-visible object can be assigned, and a
        /// value read back is late-bound. oToolbar and oSuch below follow the same pattern.
        /// </summary>
        [DispId(1745027084)]
        public extern virtual object oStatusPanel { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }

        [DispId(1745027083)]
        public extern virtual bool Enabled { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }

        [DispId(1745027082)]
        public extern virtual bool bDirty { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }

        [DispId(1745027081)]
        public extern virtual bool bReadOnly { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }

        [DispId(1745027080)]
        public extern virtual bool bHidePreise { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }

        /// <summary>
        /// Write-only VARIANT: UnmanagedType.Struct makes the object travel as a VARIANT, so a
        /// bool, an int or null all marshal, and the component decides what it accepts.
        /// </summary>
        [DispId(1745027079)]
        public extern virtual object bIsEasy { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.Struct)] set; }

        /// <summary>
        /// Also a VARIANT, both readable and writable. What comes back is a boxed object, so
        /// callers check its type before casting.
        /// </summary>
        [DispId(1745027078)]
        public extern virtual object sProjWaehrung { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.Struct)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.Struct)] set; }

        [DispId(1745027077)]
        public extern virtual string sProgKey { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.BStr)] set; }

        [DispId(1745027076)]
        public extern virtual object oToolbar { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }

        [DispId(1745027075)]
        public extern virtual object oSuch { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.IDispatch)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.IDispatch)] set; }

        [DispId(1745027074)]
        public extern virtual int hwnd { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        [DispId(1745027073)]
        public extern virtual string sFormName { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] [param: MarshalAs(UnmanagedType.BStr)] set; }

        /// <summary>
        /// A plain bool with get and set at 1745027072, the lowest id among these properties.
        /// </summary>
        [DispId(1745027072)]
        public extern virtual bool bClicked_Yes { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }

        /// <summary>
        /// 1745027378 is 0x68030132, directly below lLvId_Positioniert's 0x68030133, so it belongs
        /// with the higher ids of the get_/set_ pairs rather than the 0x680300xx run above.
        /// </summary>
        [DispId(1745027378)]
        public extern virtual bool bIsRVProjekt { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] set; }
    }
}
