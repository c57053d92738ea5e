/*
 * Declares a .NET view of a COM interface so managed code can set and read state on an existing
 * COM object and call its operations. The interface has no bodies: the runtime forwards each call
 * to the COM object. Values cross as BSTR strings, VARIANTs, interface pointers and by-reference
 * arguments that the COM side may rewrite. No InterfaceType attribute is given, so the interface
 * defaults to dual and calls go through vtable slots in declaration order. Adding, removing or
 * reordering members therefore shifts every later slot and breaks calls.
 */
namespace bp_Pro {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    /// <summary>
    /// TypeLibType 16 is TypeLibTypeFlags.FHidden. ComImport with this Guid means casting a COM
    /// object to the interface performs a QueryInterface for this exact GUID, and the cast throws
    /// InvalidCastException if the object does not support it.
    /// </summary>
    [TypeLibType(((short)(16)))]
    [Guid("BC1BEC23-04E7-4F85-A84A-52352F30A5F7")]
    [ComImport()]
    public interface bp_Projekt___v2 {
        
        /// <summary>
        /// Only a setter is declared, so C# code can assign this property but never read it. The
        /// DispId must match the type library, because IDispatch callers bind by that number.
        /// </summary>
        [DispId(1745027090)]
        bool bDontAsk_Delete {
            // In marks the value as flowing only to the COM object, so nothing is copied back.
            [param: In()]
            [DispId(1745027090)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        [DispId(1745027089)]
        bool bIsHandwerker {
            [param: In()]
            [DispId(1745027089)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// Without PreserveSig, a failing HRESULT from the COM side surfaces as a COMException, and
        /// the int is the method's retval rather than a status code.
        /// </summary>
        [DispId(1610809365)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int lNeu();
        
        [DispId(1745027088)]
        string sAdrSortField {
            [DispId(1745027088)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// Because the string is ref with In and Out, it is marshalled as a BSTR in both
        /// directions. The caller's variable holds whatever string the COM side leaves there, so a
        /// variable must be passed, not a literal.
        /// </summary>
        [DispId(1610809373)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int SchnelldruckWanted([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string sWanted);
        
        [DispId(1610809392)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SelAuftraggeberAdr();
        
        /// <summary>
        /// DispId -512 is the standard stock Font id, and the value is an stdole StdFont interface
        /// pointer.
        /// </summary>
        [DispId(-512)]
        stdole.StdFont Font {
            [DispId(-512)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            // The setter hands the COM object an interface pointer to the given font object.
            [param: In()]
            [param: MarshalAs(UnmanagedType.Interface)]
            [DispId(-512)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// Only a getter is declared, so this id can be read but not assigned from managed code.
        /// </summary>
        [DispId(1745027087)]
        int lProjID {
            [DispId(1745027087)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        /// <summary>
        /// This property is exposed as explicit get_/set_ methods because its setter takes a ref
        /// argument, which a C# property cannot express. Callers invoke these two methods directly.
        /// </summary>
        [DispId(1745027086)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string get_sProjNum();
        
        /// <summary>
        /// p0 is passed by reference, so the COM side may rewrite the caller's string during the
        /// set.
        /// </summary>
        [DispId(1745027086)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_sProjNum([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);
        
        [DispId(1745027085)]
        string sProjBez {
            [DispId(1745027085)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispId(1745027085)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// Both arguments are In/Out, so either may come back changed. For COM interfaces, the bool
        /// return is marshalled as a VARIANT_BOOL by default.
        /// </summary>
        [DispId(1610809413)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bRead([In()] [Out()] ref int lProjID, [In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string sProjNum);
        
        /// <summary>
        /// Despite the prefix, nothing is returned. The bool goes in by reference and may be
        /// changed in place.
        /// </summary>
        [DispId(1610809414)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void bSetProNrEnabled([In()] [Out()] ref bool bTrueOrFalse);
        
        /// <summary>
        /// The int goes in by reference, so the caller needs a variable, and its value may differ
        /// after the call.
        /// </summary>
        [DispId(1610809449)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void FillAuftraggeberLabels([In()] [Out()] ref int lAdrID);
        
        [DispId(1610809489)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Save_Flex_flPrAdr();
        
        /// <summary>
        /// The object is marshalled as IDispatch and typed as object, so members on it are reached
        /// late-bound, through dynamic or reflection.
        /// </summary>
        [DispId(1745027084)]
        object oStatusPanel {
            [DispId(1745027084)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In()]
            [param: MarshalAs(UnmanagedType.IDispatch)]
            [DispId(1745027084)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// Read/write flag: both accessors share one DispId, and the getter comes first in vtable
        /// order.
        /// </summary>
        [DispId(1745027083)]
        bool Enabled {
            [DispId(1745027083)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In()]
            [DispId(1745027083)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        [DispId(1610809492)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Refresh();
        
        /// <summary>
        /// Readable and writable. Each access is a separate cross-boundary call, so a read right
        /// after a write can differ from the assigned value if the COM side adjusts it.
        /// </summary>
        [DispId(1745027082)]
        bool bDirty {
            [DispId(1745027082)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In()]
            [DispId(1745027082)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        [DispId(1745027081)]
        bool bReadOnly {
            [DispId(1745027081)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In()]
            [DispId(1745027081)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// Write-only, like the other setter-only members here: managed code cannot read the value
        /// back.
        /// </summary>
        [DispId(1745027080)]
        bool bHidePreise {
            [param: In()]
            [DispId(1745027080)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// MarshalAs Struct makes the object a VARIANT, so any value the interop layer can convert
        /// to a VARIANT may be assigned.
        /// </summary>
        [DispId(1745027079)]
        object bIsEasy {
            [param: In()]
            [param: MarshalAs(UnmanagedType.Struct)]
            [DispId(1745027079)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// Both accessors use VARIANT marshalling, so the getter returns a boxed value whose
        /// runtime type depends on what the COM side stored.
        /// </summary>
        [DispId(1745027078)]
        object sProjWaehrung {
            [DispId(1745027078)]
            [return: MarshalAs(UnmanagedType.Struct)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In()]
            [param: MarshalAs(UnmanagedType.Struct)]
            [DispId(1745027078)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        [DispId(1745027077)]
        string sProgKey {
            [DispId(1745027077)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispId(1745027077)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// TypeLibFunc 1024 is TypeLibFuncFlags.FNonBrowsable. It only hides the accessor from
        /// browsers and does not change how calls bind.
        /// </summary>
        [DispId(1745027076)]
        object oToolbar {
            [TypeLibFunc(((short)(1024)))]
            [DispId(1745027076)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [TypeLibFunc(((short)(1024)))]
            [param: In()]
            [param: MarshalAs(UnmanagedType.IDispatch)]
            [DispId(1745027076)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        [DispId(1745027075)]
        object oSuch {
            [TypeLibFunc(((short)(1024)))]
            [DispId(1745027075)]
            [return: MarshalAs(UnmanagedType.IDispatch)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [TypeLibFunc(((short)(1024)))]
            [param: In()]
            [param: MarshalAs(UnmanagedType.IDispatch)]
            [DispId(1745027075)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// Read-only and declared as a 32-bit int.
        /// </summary>
        [DispId(1745027074)]
        int hwnd {
            [DispId(1745027074)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }
        
        [DispId(1610809495)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSave();
        
        /// <summary>
        /// Both arguments are In/Out, so the new number and the id may be replaced by the COM side
        /// before the call returns.
        /// </summary>
        [DispId(1610809496)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bSaveAs([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string sNewProjNum, [In()] [Out()] ref int lProjID2Change);
        
        [DispId(1745027073)]
        string sFormName {
            [DispId(1745027073)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            [DispId(1745027073)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// sD is Optional, and C# lets callers omit ref arguments on ComImport interface methods.
        /// The order of Out and In in the attribute list has no effect.
        /// </summary>
        [DispId(1610809497)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Assistent_ActionWanted([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string sWanted, [Out()] [In()] [Optional()] [MarshalAs(UnmanagedType.BStr)] ref string sD);
        
        /// <summary>
        /// The id and number are both passed by reference and may be updated by the callee.
        /// </summary>
        [DispId(1610809498)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bProjDelete([In()] [Out()] ref int lProjID, [In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string sProjNr);
        
        [DispId(1610809499)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Projekt_File_Scanning([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string sProjektNr_alt, [In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string sProjektNr_neu);
        
        [DispId(1610809511)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bProjekt_delete([In()] [Out()] ref int lProjektId);
        
        [DispId(1610809512)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bProjekt_rename([In()] [Out()] ref int lProjektId);
        
        /// <summary>
        /// The result comes back as a BSTR and is converted to a managed string, with no arguments
        /// passed.
        /// </summary>
        [DispId(1610809513)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetIDList_ProjAdr();
        
        /// <summary>
        /// With Optional and DefaultParameterValue(false), omitting bPapierkorb sends false to the
        /// COM side.
        /// </summary>
        [DispId(1610809521)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bLoeschAllLvs([In()] [Out()] ref int lProId, [Out()] [In()] [Optional()] [DefaultParameterValue(false)] ref bool bPapierkorb);
        
        /// <summary>
        /// The database and recordset are interface pointers from bp_Databasewrapper passed by
        /// reference, so the callee may replace the caller's references. bPapierkorb defaults to
        /// false when omitted.
        /// </summary>
        [DispId(1610809522)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool bLoeschLV([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref bp_Databasewrapper.Database DbProOpt, [In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref bp_Databasewrapper.RecordSet RsProLvOpt, [In()] [Out()] ref int lLvid, [Out()] [In()] [Optional()] [DefaultParameterValue(false)] ref bool bPapierkorb);
        
        /// <summary>
        /// The getter precedes the setter in vtable order, as with every paired property here.
        /// </summary>
        [DispId(1745027072)]
        bool bClicked_Yes {
            [DispId(1745027072)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In()]
            [DispId(1745027072)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// Parameterless call returning a VARIANT_BOOL converted to bool.
        /// </summary>
        [DispId(1610809649)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool Save_Flex_ProjAdr_KostenTR();
        
        /// <summary>
        /// DispIds from here down lie in a separate higher block. Each must still match the type
        /// library exactly.
        /// </summary>
        [DispId(1745027378)]
        bool bIsRVProjekt {
            [DispId(1745027378)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [param: In()]
            [DispId(1745027378)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            set;
        }
        
        /// <summary>
        /// This setter is declared before its getter, unlike the plain properties. That order fixes
        /// their vtable slots, so the two methods must not be swapped.
        /// </summary>
        [DispId(1745027379)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_lLvId_Positioniert([In()] [Out()] ref int p0);
        
        /// <summary>
        /// Returns the value stored through set_lLvId_Positioniert, under the same DispId.
        /// </summary>
        [DispId(1745027379)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int get_lLvId_Positioniert();
        
        /// <summary>
        /// Uses a 16-bit short. Values outside -32768 to 32767 cannot pass through this pair.
        /// </summary>
        [DispId(1745027380)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short get_ActivTab();
        
        /// <summary>
        /// The short goes by reference, so the caller's variable may be changed by the set.
        /// </summary>
        [DispId(1745027380)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_ActivTab([In()] [Out()] ref short p0);
        
        /// <summary>
        /// Here too the setter comes before the getter in declaration order, which fixes their
        /// vtable positions.
        /// </summary>
        [DispId(1745027382)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_lAppHutStrukturId([In()] [Out()] ref int p0);
        
        /// <summary>
        /// Returns the int stored through set_lAppHutStrukturId.
        /// </summary>
        [DispId(1745027382)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int get_lAppHutStrukturId();
        
        /// <summary>
        /// The getter returns a BSTR converted to a managed string.
        /// </summary>
        [DispId(1745027381)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string get_sInfo();
        
        /// <summary>
        /// The setter takes the string by reference, so the caller's variable may be rewritten
        /// during the set.
        /// </summary>
        [DispId(1745027381)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_sInfo([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);
    }
}
