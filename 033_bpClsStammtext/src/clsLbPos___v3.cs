/*
 * Declares, for the .NET runtime, a COM interface that some other object implements. The interface
 * holds a long list of read/write values (strings, numbers, a VBA.Collection and a
 * bp_Databasewrapper.Database handle) and four methods, bDelete, bRead, bSave and bSaveAsSelNr,
 * that each return a bool. No managed code runs here: every member is an InternalCall stub that
 * the runtime forwards through a runtime-callable wrapper to the COM object. A caller gets an
 * instance from COM, casts it to this interface, then reads and writes properties or calls the
 * methods. All values set here are kept inside that COM object.
 */
namespace bpClsStammtext
{
    /// <summary>
    /// ComImport marks this interface as the description of a COM interface rather than a managed
    /// one. Casting a COM object to it makes the runtime call QueryInterface with the Guid below,
    /// and a mismatch throws InvalidCastException. TypeLibType 16 is the TypeLibTypeFlags.FHidden
    /// flag. With no InterfaceType attribute the interface is treated as dual, so each member's
    /// position in this declaration fixes its vtable slot. Inserting, removing or reordering
    /// members sends early-bound calls to the wrong slot.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(((short)(16)))]
    [System.Runtime.InteropServices.GuidAttribute("394534F5-ADC9-453D-8D4D-DEF74CD928F1")]
    public interface clsLbPos___v3
    {

        /// <summary>
        /// Each property pairs a getter and a setter under one DispID, the number IDispatch clients
        /// use, just as COM exposes a property get and put under one id. Dimension's DispID begins
        /// a run that rises by exactly one per property down to sLbDbName.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938432)]
        string Dimension
        {
            // The getter receives a BSTR, which the marshaller turns into a managed string and
            // then frees. A null BSTR comes back as null, so callers should not assume a non-null
            // string.
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938432)]
            get;

            // In makes the value flow only into the COM object. The marshaller builds a BSTR copy
            // of the string for the call, so later changes on the managed side cannot reach the
            // stored value.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938432)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Kurztext is a string property marshalled the same way as Dimension, one DispID higher.
        /// Its getter and setter must stay in this order, getter first, to keep the vtable layout.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938433)]
        string Kurztext
        {
            // Like every getter here, this accessor has no managed body; the InternalCall stub
            // hands the call to the COM object, and a failing HRESULT from it surfaces as an
            // exception, not as a null result.
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938433)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938433)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Hinweis is another BSTR-marshalled string. Reading it after setting it returns whatever
        /// the COM object stored, which the interface itself does not guarantee is the same text.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938434)]
        string Hinweis
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938434)]
            get;

            // A null string passed to this setter is marshalled as a null BSTR rather than an
            // empty one.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938434)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// DinNr is a BSTR string. It is declared separately from DinNrNeu and DinNrNeu06, and each
        /// of the three has its own DispID and vtable slot.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938435)]
        string DinNr
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938435)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938435)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// DinNrNeu is a string property with the next DispID in the run. Renaming it in C# keeps
        /// early-bound calls working because the slot, not the name, is used, but name-based late
        /// binding would then look up the new name.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938436)]
        string DinNrNeu
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938436)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938436)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// AKSNr is a BSTR-marshalled string, identical in marshalling to the properties above it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938437)]
        string AKSNr
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938437)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938437)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Zeit is a double with no MarshalAs attribute. It crosses as an 8-byte IEEE value without
        /// conversion, so fractions keep exactly the binary precision a double has, for example 0.1
        /// is stored as the nearest double.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938438)]
        double Zeit
        {
            // Value-type getters need no return marshalling: the eight bytes are copied straight
            // from the COM result.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938438)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938438)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// ZNAB is a string property; its DispID continues the run directly after Zeit.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938439)]
        string ZNAB
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938439)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938439)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// PosKZ is a BSTR string, marshalled like Dimension.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938440)]
        string PosKZ
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938440)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938440)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Langtext is a string property. The marshaller copies the whole text on every get and
        /// set, so repeated reads of a long value each allocate a new managed string.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938441)]
        string Langtext
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938441)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938441)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// LangtextKZ is a 16-bit short, so only -32768 to 32767 fit. An unchecked cast such as
        /// (short)40000 reaches the COM object as -25536, because 40000 - 65536 = -25536.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938442)]
        short LangtextKZ
        {
            // A short getter returns the two bytes unchanged; no sign or range conversion happens
            // in the marshaller.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938442)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938442)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// BildDatei is a BSTR-marshalled string, one DispID after LangtextKZ.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938443)]
        string BildDatei
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938443)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938443)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// DOSSelNr is a short, not the double used by SelNr and the dblSelNr parameters. Moving a
        /// value between them needs an explicit conversion and is limited to the short range.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938444)]
        short DOSSelNr
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938444)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938444)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// SatzLockKZ is a 16-bit short property passed by value in both directions.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938445)]
        short SatzLockKZ
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938445)]
            get;

            // The In attribute on a value-type setter only documents direction; the short is
            // copied into the call and nothing is written back.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938445)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// MassenKuerzelID is a 32-bit int, range -2147483648 to 2147483647, passed directly
        /// without conversion.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938446)]
        int MassenKuerzelID
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938446)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938446)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Platzhalter is a short property with the same 16-bit range limits as LangtextKZ.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938447)]
        short Platzhalter
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938447)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938447)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Fortsetzung is a 16-bit short property, one DispID after Platzhalter.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938448)]
        short Fortsetzung
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938448)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938448)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// CADSchluessel is a short property; it ends the group of short-typed members before Id.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938449)]
        short CADSchluessel
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938449)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938449)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Id is a 32-bit int, the same type as the lId parameters of bDelete and bRead. A value
        /// read here can therefore be passed to them without a cast.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938450)]
        int Id
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938450)]
            get;

            // Assigning Id only changes the value inside the COM object; no method call happens as
            // a side effect of the interface itself.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938450)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// SiradosId is a 32-bit int property with its own DispID, separate from Id.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938451)]
        int SiradosId
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938451)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938451)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Geaendert is a short property marshalled as a plain 16-bit value.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938452)]
        short Geaendert
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938452)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938452)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// NoUpdate is a 16-bit short property, one DispID above Geaendert.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938453)]
        short NoUpdate
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938453)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938453)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// Key is a BSTR-marshalled string. Its name clashes with nothing in this interface, but
        /// late-bound callers resolve it by name, so a rename on the managed side alone would break
        /// them.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938454)]
        string Key
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938454)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938454)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// UTNr is a string property marshalled as a BSTR.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938455)]
        string UTNr
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938455)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938455)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Untergewerk is a BSTR string property.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938456)]
        string Untergewerk
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938456)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938456)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// LangTextHoch is a 32-bit int, which differs in case only from Langtext and LangtextKZ.
        /// C# treats these as distinct names, while COM name lookup through IDispatch is usually
        /// case-insensitive, so they do not collide.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938457)]
        int LangTextHoch
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938457)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938457)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// SelNr is a double, the same type as the dblSelNr parameters below. A double holds whole
        /// numbers exactly up to 9007199254740992 (2^53), so an int assigned here never loses
        /// precision.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938458)]
        double SelNr
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938458)]
            get;

            // The double is passed by value; the setter cannot report back a changed number to the
            // caller.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938458)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// UgUt1 is a BSTR-marshalled string property.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938459)]
        string UgUt1
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938459)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938459)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// cPreis holds a VBA.Collection, marshalled as a COM interface pointer rather than as
        /// copied items. The getter returns a runtime-callable wrapper around that pointer, and
        /// changes made through the wrapper act on the COM collection itself.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938460)]
        VBA.Collection cPreis
        {
            // The returned pointer is wrapped in a runtime-callable wrapper; if the same COM
            // object was already wrapped, the runtime reuses the existing wrapper.
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938460)]
            get;

            // Setting cPreis passes a reference to the given collection, not a copy; passing null
            // sends a null interface pointer.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938460)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            set;
        }

        /// <summary>
        /// sUgBez is a BSTR string property.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938461)]
        string sUgBez
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938461)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938461)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// sUtBez is a BSTR string property, one DispID after sUgBez.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938462)]
        string sUtBez
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938462)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938462)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// sLbDbName is a string and ends the first unbroken DispID run. The next member takes its
        /// DispID from a different range.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938463)]
        string sLbDbName
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938463)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938463)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// LangtextDateiName uses a DispID from a separate range, yet sits here in the declaration.
        /// Its vtable slot comes from this position, so it must stay between sLbDbName and bDelete.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027073)]
        string LangtextDateiName
        {
            // Returned as a BSTR and converted to a managed string like the other string getters.
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027073)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027073)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// bDelete returns a bool, which on a COM interface is marshalled by default as a
        /// VARIANT_BOOL. A failing HRESULT throws instead of returning false, so the two outcomes
        /// are distinct. lId is passed by value and defaults to -1 when omitted. dblSelNr is
        /// in/out, defaulting to -1, so the object can overwrite the caller's variable.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809349)]
        bool bDelete([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(((int)(-1)))] int lId, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(((double)(-1)))] ref double dblSelNr);

        /// <summary>
        /// bRead takes both arguments by ref with In and Out, so the COM object may change both the
        /// caller's lId and dblSelNr. If a C# caller omits them, -1 is supplied for each, and any
        /// value written back is then lost.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809351)]
        bool bRead([System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(((int)(-1)))] ref int lId, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.Out, System.Runtime.InteropServices.Optional, System.Runtime.InteropServices.DefaultParameterValue(((double)(-1)))] ref double dblSelNr);

        /// <summary>
        /// bSave takes no arguments, so it can only work on whatever values were set on this object
        /// before the call. Its bool result follows the same VARIANT_BOOL and HRESULT rules as
        /// bDelete.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809353)]
        bool bSave();

        /// <summary>
        /// bSaveAsSelNr requires dblSelNr; unlike bDelete and bRead it has no default and is In
        /// only, so nothing is written back to the caller's variable.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispId(1610809354)]
        bool bSaveAsSelNr([System.Runtime.InteropServices.In] double dblSelNr);

        /// <summary>
        /// oDbLb exposes a bp_Databasewrapper.Database object as a COM interface pointer. Its
        /// DispID is one below LangtextDateiName's, while its place in the declaration after the
        /// methods fixes its vtable slot.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027072)]
        bp_Databasewrapper.Database oDbLb
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027072)]
            get;

            // Setting oDbLb hands over a reference to the given Database object; null passes a
            // null interface pointer, and the getter then returns null.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1745027072)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)]
            set;
        }

        /// <summary>
        /// dKupferzahl resumes the first DispID run at the number after sLbDbName's. DispIDs
        /// therefore do not follow declaration order, and only declaration order decides vtable
        /// slots.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938464)]
        double dKupferzahl
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938464)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938464)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// lWarengruppenID is a 32-bit int passed without conversion in both directions.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938465)]
        int lWarengruppenID
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938465)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938465)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// sWG_Bezeichnung is a BSTR-marshalled string property.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938466)]
        string sWG_Bezeichnung
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938466)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938466)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// dWG_Wert is a double. Sums of such values can carry binary rounding, for example 0.1 +
        /// 0.2 gives 0.30000000000000004 rather than 0.3.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938467)]
        double dWG_Wert
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938467)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938467)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// DinNrNeu06 is a string with its own DispID, independent of DinNr and DinNrNeu.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938468)]
        string DinNrNeu06
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938468)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938468)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// sEAN_Nr_DN is kept as a BSTR string, so any digits in it are passed as text, with no
        /// numeric range or leading-zero loss.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938469)]
        string sEAN_Nr_DN
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938469)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938469)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// sDateiname_DN is a BSTR-marshalled string property.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938470)]
        string sDateiname_DN
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938470)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938470)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// sExtension_DN is a string property, one DispID after sDateiname_DN.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938471)]
        string sExtension_DN
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938471)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938471)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// lID_DN is a 32-bit int, separate from Id and SiradosId, each with its own DispID.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938472)]
        int lID_DN
        {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938472)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938472)]
            [param: System.Runtime.InteropServices.In()]
            set;
        }

        /// <summary>
        /// sKG1 is a BSTR-marshalled string property.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938473)]
        string sKG1
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938473)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938473)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Din18 is the last member and holds the highest DispID in the run. New members must be
        /// appended after it so that every earlier vtable slot stays where the COM object expects
        /// it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1073938474)]
        string Din18
        {
            [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938474)]
            get;

            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispId(1073938474)]
            [param: System.Runtime.InteropServices.In()]
            [param: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]
            set;
        }
    }
}
