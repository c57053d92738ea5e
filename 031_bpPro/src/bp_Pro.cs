/*
 * Declares how .NET code calls into COM components: one dual interface, bp_Projekt___v4, and two
 * COM classes, clsAllgBrowserClass and cls_ProjektClass. No member has a managed body. Each one is
 * marked InternalCall with Runtime code type, so the CLR forwards every call through COM, using
 * the GUID on the type and the DispId on the member. Strings cross as BSTRs, and object values
 * cross as VARIANTs or IDispatch pointers. Most arguments are passed by reference in both
 * directions, so the component can overwrite the caller's variables. No state is kept on the
 * managed side; whatever state exists lives in the COM object.
 */
namespace bp_Pro {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    

    /// <summary>
    /// The Guid must match the interface identifier the component registers. ComImport tells the
    /// runtime the interface is defined outside .NET, and FDual lets it be called both through its
    /// vtable and through IDispatch by DispId. For vtable calls the slots follow declaration order,
    /// so members must not be reordered, inserted or removed.
    /// </summary>
    [Guid("C530D808-FB65-42E2-A2B0-625B6ABDD285")]
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FDual)]
    public interface bp_Projekt___v4 {
        
        /// <summary>
        /// Write-only: there is only a setter, so managed code can assign this flag but cannot read
        /// it back through this interface. bIsHandwerker, bHidePreise and bIsEasy work the same
        /// way.
        /// </summary>
        bool bDontAsk_Delete {
            
            [DispId(1745027090)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        bool bIsHandwerker {
            
            [DispId(1745027089)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// Takes no arguments and returns a 32-bit int straight from the component.
        /// </summary>
        [DispId(1610809365)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lNeu();
        
        /// <summary>
        /// Read-only: there is no setter, so this value cannot be changed through this interface.
        /// </summary>
        string sAdrSortField {
            
            [DispId(1745027088)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }
        
        /// <summary>
        /// sWanted is in/out, so the component may replace the string. Because C# lets ref
        /// arguments to COM methods be passed without ref, a caller that omits ref gets a
        /// temporary, and any string written back is lost.
        /// </summary>
        [DispId(1610809373)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int SchnelldruckWanted([In(), Out(), MarshalAs(UnmanagedType.BStr)] ref string sWanted);
        
        [DispId(1610809392)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SelAuftraggeberAdr();
        
        /// <summary>
        /// Font uses the standard stock font DispId, -512. It crosses as an interface pointer, so
        /// the getter returns a live StdFont COM object rather than a snapshot of the font
        /// settings.
        /// </summary>
        stdole.StdFont Font {
            
            [DispId(-512)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
            
            [DispId(-512)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.Interface)]
            set;
        }
        
        /// <summary>
        /// Read-only 32-bit ID with no setter on this interface.
        /// </summary>
        int lProjID {
            
            [DispId(1745027087)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// sProjNum is declared as a get_/set_ method pair instead of a property because its setter
        /// takes the value by ref, which a C# property cannot express. Both methods share DispId
        /// 1745027086, so COM treats them as one property.
        /// </summary>
        [DispId(1745027086)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_sProjNum();
        
        /// <summary>
        /// p0 is in/out, so after the call the caller's variable may hold whatever the component
        /// wrote back.
        /// </summary>
        [DispId(1745027086)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_sProjNum([In(), Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);
        
        /// <summary>
        /// Ordinary read-write BSTR property; as in every read-write property here, the getter and
        /// setter share one DispId.
        /// </summary>
        string sProjBez {
            
            [DispId(1745027085)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            
            [DispId(1745027085)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// lProjID and sProjNum are both in/out, so the component can write back into either; the
        /// outcome comes back as a bool.
        /// </summary>
        [DispId(1610809413)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bRead([In(), Out()] ref int lProjID, [In(), Out(), MarshalAs(UnmanagedType.BStr)] ref string sProjNum);
        
        /// <summary>
        /// Returns void; the bool argument is in/out, so its value after the call may differ from
        /// the one passed in.
        /// </summary>
        [DispId(1610809414)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void bSetProNrEnabled([In(), Out()] ref bool bTrueOrFalse);
        
        /// <summary>
        /// lAdrID is in/out like the other int IDs here, so a caller that reuses the variable
        /// afterwards should expect it may have changed.
        /// </summary>
        [DispId(1610809449)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void FillAuftraggeberLabels([In(), Out()] ref int lAdrID);
        
        /// <summary>
        /// The bool is the component's own result. Because PreserveSig is not set, a failing
        /// HRESULT is raised by the runtime as an exception instead of being returned.
        /// </summary>
        [DispId(1610809489)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Save_Flex_flPrAdr();
        
        /// <summary>
        /// Marshaled as IDispatch, so any value assigned must be exposable to COM through
        /// IDispatch; calls on the returned object are late-bound.
        /// </summary>
        object oStatusPanel {
            
            [DispId(1745027084)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            get;
            
            [DispId(1745027084)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.IDispatch)]
            set;
        }
        
        /// <summary>
        /// Read-write bool; with default COM marshaling, bool values here cross as VARIANT_BOOL.
        /// </summary>
        bool Enabled {
            
            [DispId(1745027083)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            
            [DispId(1745027083)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// No arguments and no result, so a failure can only show up as an exception from a failing
        /// HRESULT.
        /// </summary>
        [DispId(1610809492)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Refresh();
        
        /// <summary>
        /// Unlike the write-only flags above, this one can be both read back and set from managed
        /// code.
        /// </summary>
        bool bDirty {
            
            [DispId(1745027082)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            
            [DispId(1745027082)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        bool bReadOnly {
            
            [DispId(1745027081)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            
            [DispId(1745027081)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// Write-only, like bDontAsk_Delete.
        /// </summary>
        bool bHidePreise {
            
            [DispId(1745027080)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// Although named with a b prefix, the setter takes object marshaled as a VARIANT
        /// (UnmanagedType.Struct), so any value that converts to a VARIANT is accepted, for example
        /// true or an int.
        /// </summary>
        object bIsEasy {
            
            [DispId(1745027079)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.Struct)]
            set;
        }
        
        /// <summary>
        /// Marshaled as a VARIANT in both directions. The getter returns whatever VARIANT type the
        /// component holds, so callers must check or convert the runtime type before using it.
        /// </summary>
        object sProjWaehrung {
            
            [DispId(1745027078)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.Struct)]
            get;
            
            [DispId(1745027078)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.Struct)]
            set;
        }
        
        /// <summary>
        /// Read-write BSTR; a null managed string crosses as a null BSTR.
        /// </summary>
        string sProgKey {
            
            [DispId(1745027077)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            
            [DispId(1745027077)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// TypeLibFunc only carries type-library flags for this accessor and does not change how C#
        /// calls it. The value crosses as an IDispatch pointer, as with oStatusPanel.
        /// </summary>
        object oToolbar {
            
            [DispId(1745027076)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [TypeLibFunc(((short)(1024)))]
            get;
            
            [DispId(1745027076)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.IDispatch)]
            [TypeLibFunc(((short)(1024)))]
            set;
        }
        
        /// <summary>
        /// Same marshaling and TypeLibFunc flags as oToolbar.
        /// </summary>
        object oSuch {
            
            [DispId(1745027075)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [TypeLibFunc(((short)(1024)))]
            get;
            
            [DispId(1745027075)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.IDispatch)]
            [TypeLibFunc(((short)(1024)))]
            set;
        }
        
        /// <summary>
        /// Read-only. The handle arrives as a 32-bit int, so it must be widened, for example with
        /// new IntPtr(hwnd), before being passed to APIs that take IntPtr.
        /// </summary>
        int hwnd {
            
            [DispId(1745027074)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// Callers may need two checks: a false result from the component, and an exception the
        /// runtime raises from a failing HRESULT.
        /// </summary>
        [DispId(1610809495)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSave();
        
        /// <summary>
        /// sNewProjNum and lProjID2Change are both in/out; after the call either variable may hold
        /// values written by the component.
        /// </summary>
        [DispId(1610809496)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveAs([In(), Out(), MarshalAs(UnmanagedType.BStr)] ref string sNewProjNum, [In(), Out()] ref int lProjID2Change);
        
        /// <summary>
        /// Plain read-write BSTR property.
        /// </summary>
        string sFormName {
            
            [DispId(1745027073)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            
            [DispId(1745027073)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        /// <summary>
        /// sD is marked Optional, so C# accepts a call that supplies only sWanted. Both strings are
        /// in/out and may be overwritten.
        /// </summary>
        [DispId(1610809497)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Assistent_ActionWanted([In(), Out(), MarshalAs(UnmanagedType.BStr)] ref string sWanted, [Optional()] [In(), Out(), MarshalAs(UnmanagedType.BStr)] ref string sD);
        
        /// <summary>
        /// Takes a project by both ID and number, both in/out; bProjekt_delete below takes the ID
        /// alone.
        /// </summary>
        [DispId(1610809498)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bProjDelete([In(), Out()] ref int lProjID, [In(), Out(), MarshalAs(UnmanagedType.BStr)] ref string sProjNr);
        
        /// <summary>
        /// Two in/out BSTRs; either may be changed by the call, and the bool is the component's own
        /// answer.
        /// </summary>
        [DispId(1610809499)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Projekt_File_Scanning([In(), Out(), MarshalAs(UnmanagedType.BStr)] ref string sProjektNr_alt, [In(), Out(), MarshalAs(UnmanagedType.BStr)] ref string sProjektNr_neu);
        
        /// <summary>
        /// Takes only the ID, passed in/out like the other ID arguments.
        /// </summary>
        [DispId(1610809511)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bProjekt_delete([In(), Out()] ref int lProjektId);
        
        /// <summary>
        /// Same single in/out ID as bProjekt_delete.
        /// </summary>
        [DispId(1610809512)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bProjekt_rename([In(), Out()] ref int lProjektId);
        
        /// <summary>
        /// Takes no arguments and returns a BSTR, which the runtime converts to a managed string.
        /// </summary>
        [DispId(1610809513)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetIDList_ProjAdr();
        
        /// <summary>
        /// bPapierkorb defaults to false through DefaultParameterValue, so a call that supplies
        /// only lProId passes false.
        /// </summary>
        [DispId(1610809521)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bLoeschAllLvs([In(), Out()] ref int lProId, [Optional(), DefaultParameterValue(false)] [In(), Out()] ref bool bPapierkorb);
        
        /// <summary>
        /// The database and recordset cross by ref as interface pointers, so the component may hand
        /// back different objects in the caller's variables. lLvid is in/out, and bPapierkorb
        /// defaults to false when omitted.
        /// </summary>
        [DispId(1610809522)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bLoeschLV([In(), Out(), MarshalAs(UnmanagedType.Interface)] ref bp_Databasewrapper.Database DbProOpt, [In(), Out(), MarshalAs(UnmanagedType.Interface)] ref bp_Databasewrapper.RecordSet RsProLvOpt, [In(), Out()] ref int lLvid, [Optional(), DefaultParameterValue(false)] [In(), Out()] ref bool bPapierkorb);
        
        /// <summary>
        /// Read-write bool, readable as well as settable from managed code.
        /// </summary>
        bool bClicked_Yes {
            
            [DispId(1745027072)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            
            [DispId(1745027072)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// No arguments; the outcome is reported through the bool result or, on a failing HRESULT,
        /// an exception.
        /// </summary>
        [DispId(1610809649)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Save_Flex_ProjAdr_KostenTR();
        
        /// <summary>
        /// Its DispId sits in a different range from the properties above; dispatch calls only need
        /// it to match what the component registers.
        /// </summary>
        bool bIsRVProjekt {
            
            [DispId(1745027378)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            
            [DispId(1745027378)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// lLvId_Positioniert, ActivTab, lAppHutStrukturId and sInfo are all get_/set_ pairs
        /// because each setter takes its value by ref. Here the setter is declared before the
        /// getter, and that order fixes their vtable slots.
        /// </summary>
        [DispId(1745027379)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_lLvId_Positioniert([In(), Out()] ref int p0);
        
        [DispId(1745027379)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int get_lLvId_Positioniert();
        
        /// <summary>
        /// ActivTab is a 16-bit short, so only values from -32768 to 32767 can pass through it.
        /// </summary>
        [DispId(1745027380)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short get_ActivTab();
        
        [DispId(1745027380)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_ActivTab([In(), Out()] ref short p0);
        
        /// <summary>
        /// The setter comes first again; keep this order, because it defines the vtable layout.
        /// </summary>
        [DispId(1745027382)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_lAppHutStrukturId([In(), Out()] ref int p0);
        
        [DispId(1745027382)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int get_lAppHutStrukturId();
        
        /// <summary>
        /// The DispIds of these last pairs are not in declaration order (1745027382 comes before
        /// 1745027381). That is harmless, because dispatch goes by number and vtable calls go by
        /// position.
        /// </summary>
        [DispId(1745027381)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_sInfo();
        
        [DispId(1745027381)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_sInfo([In(), Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);
    }
    
    /// <summary>
    /// Creating this class with new asks COM to instantiate the class registered under this Guid.
    /// ClassInterfaceType.None means no extra class interface is generated; its members are reached
    /// through the interfaces it implements and the method declared here.
    /// </summary>
    [ComImport()]
    [Guid("E2B95602-4D67-4D4A-B7A4-99476ADCF40E")]
    [ClassInterface(ClassInterfaceType.None)]
    public class clsAllgBrowserClass : _clsAllgBrowser, clsAllgBrowser {
        
        /// <summary>
        /// All three arguments are in/out, so the ID, the number and the caption may all be
        /// rewritten by the component.
        /// </summary>
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void CadPathFind([In(), Out()] ref int lProjektId, [In(), Out()] [MarshalAs(UnmanagedType.BStr)] ref string sProNr, [In(), Out()] [MarshalAs(UnmanagedType.BStr)] ref string sFormCaption);
    }
    
    /// <summary>
    /// FCanCreate marks the class as creatable through COM activation. ComConversionLoss records
    /// that some type-library information could not be expressed in this metadata.
    /// </summary>
    [ComImport()]
    [Guid("854ECCDD-EDFF-4C1F-9107-94471F89CD38")]
    [ComConversionLoss()]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class cls_ProjektClass : _cls_Projekt, cls_Projekt {
        
        /// <summary>
        /// Only lProjID is required: sProNr is optional and bIsRVProj defaults to false, so a call
        /// supplying just the ID is valid. All three are in/out.
        /// </summary>
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool bProjektNeu([In(), Out()] ref int lProjID, [Optional()] [In(), Out()] [MarshalAs(UnmanagedType.BStr)] ref string sProNr, [Optional()] [DefaultParameterValue(false)] [In(), Out()] ref bool bIsRVProj);
        
        /// <summary>
        /// Same ID-plus-number pattern as bProjektRead and bProjektLock, with both arguments
        /// in/out.
        /// </summary>
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool bProjWrite([In(), Out()] ref int lProjID, [In(), Out()] [MarshalAs(UnmanagedType.BStr)] ref string sProjNum);
        
        /// <summary>
        /// Void with no arguments; a failing HRESULT surfaces as an exception.
        /// </summary>
        [DispId(1610809354)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ProjektInit();
        
        /// <summary>
        /// Takes no arguments, unlike bProjektUnLock, which names one project by ID and number.
        /// </summary>
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool bProjektUnLockAll();
        
        /// <summary>
        /// Counterpart of bProjektLock, with the same in/out ID and number.
        /// </summary>
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool bProjektUnLock([In(), Out()] ref int lProjID, [In(), Out()] [MarshalAs(UnmanagedType.BStr)] ref string sProjNum);
        
        /// <summary>
        /// Both the data and its key cross as VARIANTs, so vIndexOrName can hold either an int or a
        /// string. Both are in/out.
        /// </summary>
        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool bProjektDatenWrite([In(), Out(), MarshalAs(UnmanagedType.Struct)] ref object vData, [In(), Out(), MarshalAs(UnmanagedType.Struct)] ref object vIndexOrName);
        
        /// <summary>
        /// Returns a VARIANT unwrapped to object, so the caller must test or cast its runtime type.
        /// vIndexOrName is in/out, as in bProjektDatenWrite.
        /// </summary>
        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object vProjektDatenRead([In(), Out(), MarshalAs(UnmanagedType.Struct)] ref object vIndexOrName);
        
        /// <summary>
        /// lProjID and sProjNum are in/out, so either may be filled in or changed by the component.
        /// </summary>
        [DispId(1610809362)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool bProjektRead([In(), Out()] ref int lProjID, [In(), Out()] [MarshalAs(UnmanagedType.BStr)] ref string sProjNum);
        
        /// <summary>
        /// Takes the same in/out ID and number as bProjektUnLock.
        /// </summary>
        [DispId(1610809363)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool bProjektLock([In(), Out()] ref int lProjID, [In(), Out()] [MarshalAs(UnmanagedType.BStr)] ref string sProjNum);
    }
}
