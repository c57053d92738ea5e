/*
 * Declares a COM-imported interface, so no managed code runs here; each call goes through the
 * runtime to an external COM object. The members are properties with get and set pairs plus three
 * methods: bHide, NewFill and Save. Values cross the boundary in COM types: strings as BSTR, the
 * decimal as CURRENCY, one object as VARIANT, and bools in the COM form the runtime picks by
 * default. The runtime turns a failing HRESULT from any member into a .NET exception. A value
 * declared by a method as its return value comes back as the C# return.
 */
namespace bradaVel {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// With ComImport and no InterfaceType attribute, the runtime treats this as a dual interface
    /// and binds early calls by vtable slot in declaration order. Reordering, inserting or removing
    /// members would therefore send calls to the wrong slot, even though each DispId stays correct.
    /// FHidden only marks the type as hidden in type-library browsers. The GUID must match the
    /// interface id the COM object answers to in QueryInterface, or the cast to this interface
    /// fails.
    /// </summary>
    [Guid("D58F98B3-6CB2-4B4C-AF58-C164D25F0C6B")]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComImport()]
    public interface bp_Massen___v0 {
        
        /// <summary>
        /// Each accessor repeats the property's DispId, so late-bound callers using IDispatch reach
        /// the same member. InternalCall leaves the bodies empty because the runtime supplies the
        /// call stub.
        /// </summary>
        [DispId(1745027094)]
        bool bZurBearbeitungAktiv {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027094)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027094)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// Takes no arguments and returns the object's bool result; any failure arrives as an
        /// exception, not as false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809367)]
        bool bHide();
        
        /// <summary>
        /// All six parameters are in/out, so the object may overwrite the caller's variables, and
        /// the new values are visible after the call returns. The three strings are marshalled as
        /// BSTR both ways, and a null string goes across as a null BSTR. Here sKennVon is typed as
        /// a string, while the property of the same name is a VARIANT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809368)]
        bool NewFill([In] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string sPfad, [In] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string sDatei, [In] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string sKennVon, [In] [Out()] ref int lIdVon2Set, [In] [Out()] ref int lLVIdInPro2Set, [In] [Out()] ref int lProId);
        
        /// <summary>
        /// bMitMessage is passed by reference, so the caller's variable can hold a different value
        /// after Save returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809369)]
        bool Save([In] [Out()] ref bool bMitMessage);
        
        /// <summary>
        /// Like every bool member of this interface, the value uses the runtime's default COM bool
        /// form.
        /// </summary>
        [DispId(1745027093)]
        bool bOhneKons {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027093)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027093)]
            [param: In()]
            set;
        }
        
        [DispId(1745027092)]
        bool bOhneSplit {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027092)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027092)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// The name matches NewFill's lProId parameter, but nothing in this interface says whether
        /// NewFill's value ends up here.
        /// </summary>
        [DispId(1745027091)]
        int lProId {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027091)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027091)]
            [param: In()]
            set;
        }
        
        [DispId(1745027090)]
        string sWaehrung {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027090)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027090)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027089)]
        int lLVIdInPro {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027089)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027089)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// Marshalled as OLE CURRENCY, a 64-bit integer scaled by 10,000, so only four decimal
        /// places survive. For example, 12.34567m reaches the object as 123457, which is 12.3457. A
        /// decimal outside about ±922,337,203,685,477 cannot be converted and throws at the
        /// boundary.
        /// </summary>
        [DispId(1745027088)]
        decimal cyEP {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027088)]
            [return: MarshalAs(UnmanagedType.Currency)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027088)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.Currency)]
            set;
        }
        
        [DispId(1745027087)]
        string sCaption {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027087)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027087)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027086)]
        bool bStartDigiKZ {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027086)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027086)]
            [param: In()]
            set;
        }
        
        [DispId(1745027085)]
        string sKT {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027085)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027085)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027084)]
        string sPosNr {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027084)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027084)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027083)]
        string sRundung {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027083)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027083)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027082)]
        bool bKonstChanged {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027082)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027082)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// Crosses as an 8-byte double, unlike cyEP, so it is not limited to four decimal places.
        /// </summary>
        [DispId(1745027081)]
        double dMasSum {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027081)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027081)]
            [param: In()]
            set;
        }
        
        [DispId(1745027080)]
        bool bMitMas {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027080)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027080)]
            [param: In()]
            set;
        }
        
        [DispId(1745027079)]
        string sMasDim {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027079)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027079)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027078)]
        string sDBPfad {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027078)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027078)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027077)]
        string sDBDatei {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027077)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027077)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        
        [DispId(1745027076)]
        bool bMasChanged {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027076)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027076)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// Typed as object with UnmanagedType.Struct, so it is marshalled as a VARIANT. The getter
        /// can return a string, a number, null or another boxed type, and callers must check the
        /// type before casting.
        /// </summary>
        [DispId(1745027075)]
        object sKennVon {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027075)]
            [return: MarshalAs(UnmanagedType.Struct)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027075)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.Struct)]
            set;
        }
        
        [DispId(1745027074)]
        int lIdVon {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027074)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027074)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// An int is passed through unchanged as a 32-bit value, so anything wider must be narrowed
        /// by the caller.
        /// </summary>
        [DispId(1745027073)]
        int HWND_ParentForm {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027073)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027073)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// Has a getter only, so callers can read it but cannot assign it.
        /// </summary>
        [DispId(1745027072)]
        bool bFrmOpen {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027072)]
            get;
        }
        
        /// <summary>
        /// Has a setter only, so C# cannot read it back through this interface; reading it is a
        /// compile error.
        /// </summary>
        [DispId(1745027098)]
        int lBieterId {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027098)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// Also set-only, like lBieterId.
        /// </summary>
        [DispId(1745027099)]
        bool bIsEasy {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027099)]
            [param: In()]
            set;
        }
        
        /// <summary>
        /// A read-write BSTR string; it was given DispId 1745027100, after the two set-only
        /// members.
        /// </summary>
        [DispId(1745027100)]
        string sOZ {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027100)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027100)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
    }
}
