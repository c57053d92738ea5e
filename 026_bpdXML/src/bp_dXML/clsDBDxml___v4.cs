/*
 * Declares a COM interface through which managed code drives an external COM object: it reads and
 * writes the object's string, number, flag and collection properties, and calls its selection,
 * logout and mapping methods. No member has a managed body, so the runtime forwards every call to
 * the object through the interface's vtable. A caller first obtains the COM object and casts it to
 * this interface. It then works with properties and methods on that same instance, which keeps the
 * state between calls. Strings travel as BSTRs, flags as VARIANT_BOOLs, ProductGUID and the
 * DBD_LogOUT result as VARIANTs, and collections as VBA.Collection interface pointers.
 */
namespace bp_dXML {
    /// <summary>
    /// ComImport together with the Guid below means that casting a COM object to this interface
    /// makes the runtime call QueryInterface for that IID; an object that does not support it makes
    /// the cast throw InvalidCastException. There is no InterfaceType attribute, so the interface
    /// counts as dual and calls bind by vtable slot in declaration order. Adding, removing or
    /// reordering members shifts the slots and makes calls land on the wrong entry. FHidden only
    /// hides the type from type-library browsers and changes no call.
    /// </summary>
    [System.Runtime.InteropServices.ComImport()]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.Guid("3A07DB5D-559E-4488-9A5E-61666C5BC661")]
    public interface clsDBDxml___v4 {

        /// <summary>
        /// Each property repeats its DispId on the property and on both accessors. The getter and
        /// setter of one property must carry the same number, which is what late-bound IDispatch
        /// callers use to find it. The numbers have to match the ones the COM class publishes. They
        /// need not be contiguous, and in this first block they fall from 1745027275 to 1745027255
        /// as the declarations go down.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027275)]
        string DinAlt {
            // For a BStr return the COM object allocates the string. The marshaler copies it into
            // a managed string and frees the BSTR, so the caller holds only the managed copy and
            // frees nothing itself.
            [System.Runtime.InteropServices.DispId(1745027275)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            // In marks the value as flowing only into the object. The marshaler builds a temporary
            // BSTR from the managed string and frees it after the call, so the COM side must copy
            // the text if it keeps it, and nothing it does to that buffer comes back to the
            // caller.
            [System.Runtime.InteropServices.DispId(1745027275)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// As with every string property here, assigning null sends a null BSTR pointer rather than
        /// an allocated empty string; whether the object treats the two alike is decided on the COM
        /// side.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027274)]
        string DinNeu {
            [System.Runtime.InteropServices.DispId(1745027274)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027274)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Each accessor takes its own vtable slot, in the order it is declared, getter then
        /// setter. That is why even a plain string property like this one has to keep its place in
        /// the list.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027273)]
        string LVExpressKatalog {
            [System.Runtime.InteropServices.DispId(1745027273)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027273)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// The collection crosses the boundary as an interface pointer (UnmanagedType.Interface),
        /// not as marshaled items. The getter returns a runtime callable wrapper, so Count, Item
        /// and Add on it are further COM calls into whatever object the property hands out.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027272)]
        VBA.Collection colTextergaenzung {
            // VBA.Collection indexes from 1, so in a three-item collection Item(1) is the first
            // entry and Item(3) the last. Item(0) or Item(4) makes the COM side return an error,
            // which surfaces as an exception.
            [System.Runtime.InteropServices.DispId(1745027272)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            // Assigning passes the given collection's interface pointer to the object. Whether the
            // object keeps that reference or copies the items is decided inside it, so later edits
            // through the managed reference cannot be assumed to show up in the property.
            [System.Runtime.InteropServices.DispId(1745027272)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            set;
        }

        /// <summary>
        /// double needs no MarshalAs because it maps directly to the COM 8-byte floating type. The
        /// value passes unchanged, so 12.5 written here reads back as 12.5 unless the object itself
        /// alters it.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027271)]
        double Preis {
            [System.Runtime.InteropServices.DispId(1745027271)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027271)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Carried as a plain 32-bit signed integer rather than IntPtr or a handle type, so the
        /// runtime does no handle tracking and the bits pass as they are. Whatever is stored must
        /// fit Int32, from -2147483648 to 2147483647.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027270)]
        int HwndParent_dbd {
            [System.Runtime.InteropServices.DispId(1745027270)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027270)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027269)]
        string Langtext {
            [System.Runtime.InteropServices.DispId(1745027269)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027269)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027268)]
        string LB {
            [System.Runtime.InteropServices.DispId(1745027268)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027268)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Declared as a string, so a value with leading zeros such as "007" passes through
        /// unchanged; converting it to a number on either side would turn it into 7.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027267)]
        string LBNummer {
            [System.Runtime.InteropServices.DispId(1745027267)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027267)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// In a COM interface bool marshals as VARIANT_BOOL. true goes out as -1 and false as 0; on
        /// the way back 0 reads as false and any other value reads as true.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027266)]
        bool Online {
            [System.Runtime.InteropServices.DispId(1745027266)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027266)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Flags like this one are only stored values at this layer. The interface says nothing
        /// about when the object reads them, so whether a change matters to a given method call is
        /// decided by the COM class.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027265)]
        bool AllePositionenZeigen {
            [System.Runtime.InteropServices.DispId(1745027265)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027265)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// The version parts are strings, not numbers, so ordering them as text gives wrong results
        /// across a digit-count change: "10" sorts before "9". Parse them before comparing.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027264)]
        string VersionYear {
            [System.Runtime.InteropServices.DispId(1745027264)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027264)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027263)]
        string VersionMonth {
            [System.Runtime.InteropServices.DispId(1745027263)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027263)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027262)]
        string KatalogName {
            [System.Runtime.InteropServices.DispId(1745027262)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027262)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027261)]
        string BauDataCode {
            [System.Runtime.InteropServices.DispId(1745027261)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027261)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027260)]
        string StLBBauIdent {
            [System.Runtime.InteropServices.DispId(1745027260)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027260)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027259)]
        double Menge {
            [System.Runtime.InteropServices.DispId(1745027259)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027259)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027258)]
        string Dimension {
            [System.Runtime.InteropServices.DispId(1745027258)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027258)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027257)]
        string Kurztext {
            [System.Runtime.InteropServices.DispId(1745027257)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027257)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Even an identifier such as GroupID is carried as text, so two ids compare as strings,
        /// and case and whitespace count unless the caller normalises them.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027256)]
        string GroupID {
            [System.Runtime.InteropServices.DispId(1745027256)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027256)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Like colTextergaenzung, this property holds a collection reference. Each read is a
        /// separate COM call, so code that loops over it can read it once into a local instead of
        /// crossing the boundary on every pass.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027255)]
        VBA.Collection colDBDxmlDaten {
            [System.Runtime.InteropServices.DispId(1745027255)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.InteropServices.DispId(1745027255)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            set;
        }

        /// <summary>
        /// Methods carry ids from a different range than the properties, and each still needs a
        /// matching vtable slot. The bool result is the object's own answer. A failing HRESULT
        /// never becomes false; the runtime throws a COMException instead, so callers have to
        /// handle both outcomes.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809548)]
        bool DBD_Wahl();

        /// <summary>
        /// It takes no arguments, so whatever it works on can only come from state the COM object
        /// already holds, such as values set through the properties above. Anything it produces can
        /// likewise only reach the caller through the object's properties.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809550)]
        bool DBD_Wahl_mit_Vorauswahl();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809551)]
        bool DBD_Textergaenzung_einzeln();

        /// <summary>
        /// Like the other selection methods it returns only a bool. The caller reads any chosen
        /// data from the properties afterwards, so those reads belong after the call, not before
        /// it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809552)]
        bool Auswahl_Katalog();

        /// <summary>
        /// Struct marshaling here means the result is a VARIANT converted to object, so its runtime
        /// type depends on what the object returns. VT_EMPTY arrives as null, VT_NULL as
        /// DBNull.Value, a VT_BOOL as a boxed bool and a VT_BSTR as a string. Callers must test the
        /// type before casting.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809556)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
        object DBD_LogOUT();

        /// <summary>
        /// This id, 1745027286, is out of sequence with the first property block. That matters only
        /// to late-bound callers, who bind by number; early-bound calls still depend on the
        /// member's position in this list.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027286)]
        string KatalogSammlung {
            [System.Runtime.InteropServices.DispId(1745027286)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027286)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Holds text only. This layer does not check that the name refers to anything that exists,
        /// so any such check is left to the object or the caller.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027285)]
        string DBDUI_INI_Name {
            [System.Runtime.InteropServices.DispId(1745027285)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027285)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Auswahl_Alle_Kataloge and Auswahl_Alle_Kataloge_Combo have separate ids and separate
        /// slots. Calling one never reaches the other through this interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809561)]
        bool Auswahl_Alle_Kataloge();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809562)]
        bool Auswahl_Alle_Kataloge_Combo();

        /// <summary>
        /// It takes no input and returns only a bool, so any effect it has is visible only through
        /// the object's state or outside it, and it has to be read after the call returns.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809563)]
        bool INI_Mapping();

        /// <summary>
        /// Both strings are In and Out by reference. The marshaler sends the current text as BSTRs,
        /// and the object may free and replace them. Each replacement is copied back into the
        /// caller's variable: pass a variable holding "a", and if the object writes "b", the
        /// variable reads "b" after the call. A null variable goes in as a null BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809567)]
        bool myLogOUT([System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string sUser_ID, [System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] ref string welcherKatalog);

        /// <summary>
        /// SaveAndStart, bNotSavedYet and bDoNotStartDBD are independent VARIANT_BOOL properties.
        /// Nothing in the interface ties them together, so setting one never changes another unless
        /// the COM class does so itself.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027298)]
        bool SaveAndStart {
            [System.Runtime.InteropServices.DispId(1745027298)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027298)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027297)]
        bool bNotSavedYet {
            [System.Runtime.InteropServices.DispId(1745027297)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027297)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027296)]
        bool bDoNotStartDBD {
            [System.Runtime.InteropServices.DispId(1745027296)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027296)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// SpecialName marks this as an accessor-style method, and it shares DispId 1745027300 with
        /// the ProductGUID property. It is a second way to write the same property through its own
        /// vtable slot, declared before the property's getter and setter and so placed before them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.CompilerServices.SpecialName]
        [System.Runtime.InteropServices.DispId(1745027300)]
        void let_ProductGUID([System.Runtime.InteropServices.In(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)] object p0);

        /// <summary>
        /// The property itself carries no DispId attribute. Its accessors carry 1745027300, the
        /// same id as let_ProductGUID, and the value travels as a VARIANT, so any type the object
        /// accepts can be stored.
        /// </summary>
        object ProductGUID {
            [System.Runtime.InteropServices.DispId(1745027300)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
            get;
            // On assignment the managed value is converted to a VARIANT: a string becomes VT_BSTR,
            // an int VT_I4, a bool VT_BOOL and null VT_EMPTY. The object sees those COM types, not
            // the managed ones.
            [System.Runtime.InteropServices.DispId(1745027300)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027299)]
        bool bSTLBBauXMLV2 {
            [System.Runtime.InteropServices.DispId(1745027299)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027299)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// This is a separate method from DBD_Wahl, with its own id and slot. Calling one never
        /// routes to the other through this interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809573)]
        bool DBD_Wahl_V2();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809575)]
        bool Auswahl_Alle_Kataloge_Combo_V2();

        /// <summary>
        /// Optional with DefaultParameterValue(true) lets C# callers leave the argument out. The
        /// compiler then passes a temporary set to true, so anything the object writes back to it
        /// is lost. To see the value the object returns through bDoComplete, pass a variable
        /// instead.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809577)]
        bool DBD_Wahl_mit_Vorauswahl_V2([System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out(), System.Runtime.InteropServices.Optional(), System.Runtime.InteropServices.DefaultParameterValue(true)] ref bool bDoComplete);

        /// <summary>
        /// Same parameter shape as the method above. With an explicit variable that holds true, if
        /// the object sets bDoComplete to false, the variable reads false after the call; the bool
        /// return value is separate from this written-back flag.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809578)]
        bool DBD_Textergaenzung_einzeln_V2([System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out(), System.Runtime.InteropServices.Optional(), System.Runtime.InteropServices.DefaultParameterValue(true)] ref bool bDoComplete);

        /// <summary>
        /// Carried as free text, so this layer does not restrict it to a fixed set of values; any
        /// rule about allowed values lives in the COM class.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027309)]
        string PositionsTyp {
            [System.Runtime.InteropServices.DispId(1745027309)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027309)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Another flag that the caller can write and the object can read; the interface declares
        /// no effect for it, so its meaning rests entirely with the COM class.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027308)]
        bool bDoNotExecuteTerminate {
            [System.Runtime.InteropServices.DispId(1745027308)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027308)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027307)]
        string StLBBauIdentsLeitUnter {
            [System.Runtime.InteropServices.DispId(1745027307)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027307)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// DinNeu06 and Din18 are separate properties from DinAlt and DinNeu, with their own ids;
        /// writing one leaves the others untouched as far as this interface goes.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027315)]
        string DinNeu06 {
            [System.Runtime.InteropServices.DispId(1745027315)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027315)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// The PreisEFB values are independent doubles. The interface does not relate them to Preis
        /// or to each other, so any total the caller needs has to be computed from the individual
        /// reads.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027314)]
        double PreisEFBLoehne {
            [System.Runtime.InteropServices.DispId(1745027314)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027314)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027313)]
        double PreisEFBStoffe {
            [System.Runtime.InteropServices.DispId(1745027313)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027313)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027312)]
        double PreisEFBGeraete {
            [System.Runtime.InteropServices.DispId(1745027312)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027312)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027311)]
        double PreisEFBSonstige {
            [System.Runtime.InteropServices.DispId(1745027311)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027311)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Stored as a double, so fractional values pass through unchanged: 1.5 stays 1.5 and is
        /// not rounded to whole units.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027310)]
        double ZeitEFBInStunden {
            [System.Runtime.InteropServices.DispId(1745027310)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027310)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// It is declared after ZeitEFBInStunden, so it takes the slots after that property's
        /// setter, even though its DispId of 1745027316 is higher than those of its five
        /// neighbours. Moving it up next to the other PreisEFB properties would shift every later
        /// slot.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027316)]
        double PreisEFBNachunternehmer {
            [System.Runtime.InteropServices.DispId(1745027316)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027316)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// colMaterial and the four collections after it are each their own interface-pointer
        /// property. Reading one never fills or refreshes another through this interface; each read
        /// is a separate COM call.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027321)]
        VBA.Collection colMaterial {
            [System.Runtime.InteropServices.DispId(1745027321)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.InteropServices.DispId(1745027321)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027320)]
        VBA.Collection colZeitwert {
            [System.Runtime.InteropServices.DispId(1745027320)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.InteropServices.DispId(1745027320)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027319)]
        VBA.Collection colMaschinelleLeistung {
            [System.Runtime.InteropServices.DispId(1745027319)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.InteropServices.DispId(1745027319)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027318)]
        VBA.Collection colBauhilfsstoff {
            [System.Runtime.InteropServices.DispId(1745027318)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.InteropServices.DispId(1745027318)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027317)]
        VBA.Collection colSonstigeKosten {
            [System.Runtime.InteropServices.DispId(1745027317)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.InteropServices.DispId(1745027317)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            set;
        }

        /// <summary>
        /// colKatalog is declared after colSonstigeKosten even though its id, 1745027322, is higher
        /// than theirs. Declaration order, not id, fixes its vtable place.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027322)]
        VBA.Collection colKatalog {
            [System.Runtime.InteropServices.DispId(1745027322)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            get;
            [System.Runtime.InteropServices.DispId(1745027322)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027323)]
        string Din18 {
            [System.Runtime.InteropServices.DispId(1745027323)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027323)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// bStlbBauOffline and Online are two separate stored flags. Nothing here keeps them
        /// opposite, so a caller that needs both must read both rather than deduce one from the
        /// other.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027325)]
        bool bStlbBauOffline {
            [System.Runtime.InteropServices.DispId(1745027325)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027325)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// A string, so its content is passed through unchecked and unparsed at this layer.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027324)]
        string DBDPreisRegion {
            [System.Runtime.InteropServices.DispId(1745027324)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            get;
            [System.Runtime.InteropServices.DispId(1745027324)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// IsComplete, IsLicensed and IsValid are read-write like the other flags. Their values can
        /// change between reads, either from the object or from any caller that holds the
        /// interface, so read them right before relying on them.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027328)]
        bool IsComplete {
            [System.Runtime.InteropServices.DispId(1745027328)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027328)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        [System.Runtime.InteropServices.DispId(1745027327)]
        bool IsLicensed {
            [System.Runtime.InteropServices.DispId(1745027327)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027327)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// This is the last member, so a member added after it takes the next slots and leaves
        /// every existing slot where it is. Inserting one anywhere earlier would move all the slots
        /// after the insertion point.
        /// </summary>
        [System.Runtime.InteropServices.DispId(1745027326)]
        bool IsValid {
            [System.Runtime.InteropServices.DispId(1745027326)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            get;
            [System.Runtime.InteropServices.DispId(1745027326)]
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }
    }
}
