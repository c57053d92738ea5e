/*
 * Declares the managed view of a COM type library: four creatable COM classes, a dispatch-only
 * interface, a set of enums and two structs laid out for marshalling. Creating one of the classes
 * with new asks COM for the object registered under that class's Guid. Every member of those
 * classes is extern with no managed body, so the runtime carries each call to the COM object. Enum
 * values and struct layouts cross that boundary as plain numbers and memory, so their values,
 * field order and field types must stay as the COM side expects.
 */
namespace bp_Runtime
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Creatable (FCanCreate) COM class: new bp_RegisterClass() obtains the COM object registered
    /// under the Guid below, and the extern members forward to it.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("C73A0DCB-22C2-4CA3-8198-D8E5A5F3773F")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class bp_RegisterClass : _bp_Register, bp_Register
    {
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void TimeRegisterInput();
        
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void TimeRegister();
        
        /// <summary>
        /// sValue is marshalled as a BSTR in both directions, so the caller's string may be
        /// replaced by the one the COM object writes back; the bool result is returned apart from
        /// that string.
        /// </summary>
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool TimeRegisterSave(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sValue);

        /// <summary>
        /// Read-only: only a getter is declared, so assigning EndApplication does not compile.
        /// </summary>
        public virtual extern bool EndApplication { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
    }
    
    /// <summary>
    /// Besides its call interfaces, the class names __bp_Post in ComSourceInterfaces as the
    /// interface its COM object raises events on; the double null ends that list of interface
    /// names, as the attribute's string form requires.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("83A45347-832F-42EF-8731-AD5E9A7D38A4")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("bp_Runtime.__bp_Post\0\0")]
    [ComImport()]
    public class bp_PostClass : _bp_Post, bp_Post, __bp_Post_Event
    {
        /// <summary>
        /// Together with set_PostReceiveOff under the same DispId, this getter forms the
        /// PostReceiveOff property; COM tells the two apart by whether a get or a put is requested,
        /// not by the id.
        /// </summary>
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool get_PostReceiveOff();

        /// <summary>
        /// The new value is passed by reference under the name pRetVal; because it is In, Out, the
        /// caller's variable receives whatever the COM side leaves in it.
        /// </summary>
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void set_PostReceiveOff(
            [In, Out] ref bool pRetVal);

        /// <summary>
        /// Every parameter is optional and passed by reference; C# lets calls to COM members leave
        /// off the ref keyword, and an omitted sender, receiver or message type takes its
        /// DefaultParameterValue, which is the zero member in each case (POST_SENDER,
        /// POST_RECEIVER, POST_MESSAGE). The other optional parameters declare no default. All are
        /// In, Out, so variables such as lMessageID or bSendback can come back changed.
        /// </summary>
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void PostSend(
            [In, Out, Optional, DefaultParameterValue(enumPOST_SenderType.POST_SENDER)] 
ref enumPOST_SenderType eSenderType, 
            [In, Out, MarshalAs(UnmanagedType.BStr), Optional] ref string sSenderSubType, 
            [In, Out, Optional] ref int lSenderID, 
            [In, Out, Optional, 
            DefaultParameterValue(enumPOST_ReceiverType.POST_RECEIVER)] 
ref enumPOST_ReceiverType ReceiverType, 
            [In, Out, MarshalAs(UnmanagedType.BStr), Optional] ref string sReceiverSubType, 
            [In, Out, Optional] ref int lReceiverID, 
            [In, Out, Optional, DefaultParameterValue(enumPOST_MessageType.POST_MESSAGE)] 
ref enumPOST_MessageType eMessageType, 
            [In, Out, Optional] ref int lMessageID, 
            [In, Out, Optional] ref bool bMessageToNetwork, 
            [In, Out, MarshalAs(UnmanagedType.BStr), Optional] 
ref string sDB_Source, 
            [In, Out, MarshalAs(UnmanagedType.BStr), Optional] 
ref string sDB_IDList, 
            [In, Out, MarshalAs(UnmanagedType.Struct), Optional] 
ref object vTag, 
            [In, Out, Optional] 
ref enumCLIP_StorageArea eCLIP_StorageArea, 
            [In, Out, Optional] ref bool bSendback, 
            [In, Out, Optional] ref bool bPostReceiveOff);

        /// <summary>
        /// Subscribing attaches a handler through the __bp_Post source interface named in
        /// ComSourceInterfaces; events the COM object raises arrive on handlers of type
        /// __bp_Post_PostReceiveEventHandler.
        /// </summary>
        public virtual extern event __bp_Post_PostReceiveEventHandler PostReceive;
    }
    
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("B47EC183-3ED0-4A91-90FC-2361ECA2A063")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class bp_bffDialogClass : _bp_bffDialog, bp_bffDialog
    {
        /// <summary>
        /// DispId 1610809347 is also used by TimeRegisterSave; dispatch ids only have to be unique
        /// within one interface, so reuse across classes does not clash.
        /// </summary>
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void StartDDDialog();
    }
    
    /// <summary>
    /// Each property of the COM object appears as a get_/set_ method pair sharing one DispId:
    /// sUserName on 1745027073, lUserId on 1745027072 and sUserPasswort on 1745027075.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("DC661C3F-886A-4FDB-964B-259046031A6A")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComImport()]
    public class bp_UserClass : _bp_User, bp_User
    {
        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_sUserName();

        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int get_lUserId();

        /// <summary>
        /// All three arguments are In, Out by reference, so the caller's name, id and password
        /// variables may be rewritten by the COM side; the bool is the call's own result.
        /// </summary>
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool SetUser(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUserName, 
            [In, Out] ref int lUserId, 
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPassw);

        [DispId(1745027075)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_sUserPasswort();

        [DispId(1745027075)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void set_sUserPasswort(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string pRetVal);

        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void set_sUserName(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string pRetVal);

        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void set_lUserId([In, Out] ref int pRetVal);
    }
    
    /// <summary>
    /// Dispatch-only interface (FDispatchable) repeating bp_UserClass's members with the same
    /// DispIds; calls through it are routed by those ids, so an id changed here but not on the COM
    /// object would reach a different member or none.
    /// </summary>
    [ComImport()]
    [Guid("61921AAB-13DC-4E05-A722-6B3970B5E002")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface bp_User___v0 {
        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_sUserName();
        
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int get_lUserId();
        
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool SetUser(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUserName, 
            [In, Out] ref int lUserId, 
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string sPassw);
        
        [DispId(1745027075)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_sUserPasswort();
        
        [DispId(1745027075)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_sUserPasswort(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string pRetVal);
        
        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_sUserName(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string pRetVal);
        
        [DispId(1745027072)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_lUserId([In, Out] ref int pRetVal);
    }
    
    /// <summary>
    /// Values run 0 to 8 without gaps; 0 is ANIMATION_NOTHING, so an enumAnimation field left unset
    /// reads as no animation.
    /// </summary>
    [Guid("57F155FF-4109-4242-8B1B-B3C1E998B87F")]
    public enum enumAnimation {
        ANIMATION_NOTHING = 0,
        ANIMATION_MOVE = 1,
        ANIMATION_DELETE = 2,
        ANIMATION_EDIT = 3,
        ANIMATION_INSERT = 4,
        ANIMATION_COPY = 5,
        ANIMATION_PRINT = 6,
        ANIMATION_SEARCH = 7,
        ANIMATION_OVERWRITE = 8,
    }
    
    /// <summary>
    /// Each value is a separate bit (1, 2, 4, 8, 16), so an OR of them stays decodable:
    /// BP_CLIP_COPY | BP_CLIP_DELETE is 9, which no single member equals. No member is 0, so
    /// default(enumCLIP_Action) matches no name.
    /// </summary>
    [Guid("E6D8F6D8-5E40-4A94-A076-4E73C0019F71")]
    public enum enumCLIP_Action {
        BP_CLIP_COPY = 1,
        BP_CLIP_CUT = 2,
        BP_CLIP_PASTE = 4,
        BP_CLIP_DELETE = 8,
        BP_CLIP_MOVE = 16,
        // The names the calling parts use for the same values.
        CLIP_ACT_Copy = BP_CLIP_COPY,
    }
    
    /// <summary>
    /// Numbers line up one to one with enumCLIP_StorageArea, so a plain cast converts between them:
    /// (enumCLIP_StorageArea)BP_CLIP_DELETE_OLE gives BP_CLIP_STORAGE_OLE, both 2.
    /// </summary>
    [Guid("CF2A7331-DAC1-42E9-89D8-58F734FDE4B0")]
    public enum enumCLIP_DeleteArea {
        BP_CLIP_DELETE_ALL = 0,
        BP_CLIP_DELETE_CLIP = 1,
        BP_CLIP_DELETE_OLE = 2,
        BP_CLIP_DELETE_POST = 3,
        BP_CLIP_DELETE_EXT = 4,
        // The names the calling parts use for the same areas as enumCLIP_StorageArea's.
        Area_All = BP_CLIP_DELETE_ALL,
        bp_Clip_AllProjects = BP_CLIP_DELETE_ALL,
        BothDBs = BP_CLIP_DELETE_CLIP,
        CLIP_ClipTable = BP_CLIP_DELETE_CLIP,
    }
    
    [Guid("B4E9A416-CFA4-4919-BF57-0CBC7039E21E")]
    public enum enumCLIP_StorageArea {
        /// <summary>
        /// Several names share each number, so a switch may carry only one case label per number (a
        /// second label for the same value does not compile), and ToString on a shared number may
        /// return any of its names.
        /// </summary>
        BP_CLIP_STORAGE_ALL = 0,
        BP_CLIP_STORAGE_CLIP = 1,
        BP_CLIP_STORAGE_OLE = 2,
        BP_CLIP_STORAGE_POST = 3,
        BP_CLIP_STORAGE_EXT = 4,
        // The names the calling parts use for the same areas: the area shared by all projects,
        // which also stands for data carried in the message itself; the clip table; the drag and
        // drop area; the post's own area.
        bp_Clip_AllProjects = BP_CLIP_STORAGE_ALL,
        CLIP_LOCAL = BP_CLIP_STORAGE_ALL,
        CLIP_StorageArea_RAM = BP_CLIP_STORAGE_ALL,
        CLIP_ClipTable = BP_CLIP_STORAGE_CLIP,
        BothDBs = BP_CLIP_STORAGE_CLIP,
        CLIPBOARD = BP_CLIP_STORAGE_CLIP,
        bp_StorageAreaClipboard = BP_CLIP_STORAGE_CLIP,
        Area_EDV = BP_CLIP_STORAGE_OLE,
        CLIP_SYS = BP_CLIP_STORAGE_OLE,
        IPC_STG = BP_CLIP_STORAGE_OLE,
        Status = BP_CLIP_STORAGE_POST,
    }
    
    [Guid("92C62A7C-DCDB-440E-AAEF-78DDEDE6E609")]
    public enum enumCorporate {
        CORPORATE_PRODUCER = 0,
        CORPORATE_CUSTOMER = 1,
    }
    
    /// <summary>
    /// Numbers are not contiguous (1 to 7, then 10, 30 and 31) and include -1, so the value cannot
    /// serve as an index or a range bound; they cross to COM as plain ints and must stay as
    /// declared.
    /// </summary>
    [Guid("51BA3765-B626-4E19-B03B-3E4D35C6236D")]
    public enum enumDongleType {
        DONGLE_ACTIVE = -1,
        DONGLE_AUTODETECT = 0,
        DONGLE_COPYCONTROL_A = 1,
        DONGLE_COPYCONTROL_HD = 2,
        DONGLE_CRYPTOBOX560 = 3,
        DONGLE_HARDLOCK_COM = 4,
        DONGLE_HARDLOCK_LPT = 5,
        DONGLE_HARDLOCK_USB = 6,
        DONGLE_HARDLOCK_PCMCIA = 7,
        DONGLE_NETWORK = 10,
        DONGLE_COPYCONTROL_A_SILENT = 30,
        DONGLE_COPYCONTROL_HD_SILENT = 31,
    }
    
    [Guid("D9C5E054-35B3-49BF-A0BA-766C29CBAAA2")]
    public enum enumPOST_MessageType {
        POST_MESSAGE = 0,
        POST_MESSAGE_REFRESH = 1,
        POST_MESSAGE_UPDATE = 2,
        POST_MESSAGE_GO_FIRST = 3,
        POST_MESSAGE_GO_LAST = 4,
        POST_MESSAGE_GO_PREV = 5,
        POST_MESSAGE_GO_NEXT = 6,
        POST_MESSAGE_CANCEL = 7,
        POST_MESSAGE_EXIT = 8,
        POST_MESSAGE_KILL = 9,
        POST_MESSAGE_SETFOCUS = 10,
        POST_MESSAGE_GOTFOCUS = 11,
        POST_MESSAGE_COPY = 12,
        POST_MESSAGE_MOVE = 13,
        POST_MESSAGE_EDIT = 14,
        POST_MESSAGE_SHOW = 15,
        POST_MESSAGE_UNLOAD = 16,
        POST_MESSAGE_CLIP = 17,
        // The names the calling parts use for the same values.
        Request = POST_MESSAGE,
        /// <summary>
        /// Seven names share 0 here, counting POST_MESSAGE, so ToString or logging of that value
        /// may show any of them rather than POST_MESSAGE.
        /// </summary>
        MSG_EVENT = POST_MESSAGE,
        POST_MESSAGE_COMMAND = POST_MESSAGE,
        POST_MessageType_Ole_Command = POST_MESSAGE,
        enumPOST_Message_info = POST_MESSAGE,
        bp_Message_PRG_START_But_Already_Running_Stop_Do_Nothing = POST_MESSAGE,
        DATEN_AKTUALISIEREN = POST_MESSAGE_REFRESH,
        POST_ReloadHut = POST_MESSAGE_REFRESH,
        Config_Changing = POST_MESSAGE_UPDATE,
    }
    
    [Guid("608D368D-8B3E-4A17-8099-3D2AE778933E")]
    public enum enumPOST_ReceiverType {
        /// <summary>
        /// Receiver and sender types use the same numbers 0 to 5 with matching suffixes, so casting
        /// POST_RECEIVER_KOS to enumPOST_SenderType gives POST_SENDER_KOS, both 3.
        /// </summary>
        POST_RECEIVER = 0,
        POST_RECEIVER_ADR = 1,
        POST_RECEIVER_AVA = 2,
        POST_RECEIVER_KOS = 3,
        POST_RECEIVER_OBJ = 4,
        POST_RECEIVER_ELE = 5,
        // The names the calling parts use: any program or module, and the named programs.
        Modul = POST_RECEIVER,
        POST_RECEIVER_ALL = POST_RECEIVER,
        POST_RECEIVER_PROGRAM = POST_RECEIVER,
        POST_ReceiverType_Programm = POST_RECEIVER,
        enumPOST_Receiver_ApplicationExe = POST_RECEIVER,
        POST_SBOSERVICE_REQUEST = POST_RECEIVER,
        Client = POST_RECEIVER_ADR,
        bp_Post_ReceiverType_PROJEKT_LvInDB = POST_RECEIVER_AVA,
        KOPLANUNG_START = POST_RECEIVER_KOS,
    }
    
    [Guid("C7BC605C-7B2C-4613-8865-1582DD3743C2")]
    public enum enumPOST_SenderType {
        /// <summary>
        /// POST_SENDER (0) is what PostSend uses when the sender type is omitted, and
        /// default(enumPOST_SenderType) equals it too.
        /// </summary>
        POST_SENDER = 0,
        POST_SENDER_ADR = 1,
        POST_SENDER_AVA = 2,
        POST_SENDER_KOS = 3,
        POST_SENDER_OBJ = 4,
        POST_SENDER_ELE = 5,
        // The names the calling parts use: any program or module, and the named programs.
        POST_NONE = POST_SENDER,
        Modul = POST_SENDER,
        POST_SENDER_PROGRAM = POST_SENDER,
        POST_SenderType_Programm = POST_SENDER,
        enumPOST_Sender_ApplicationExe = POST_SENDER,
        ClassPost = POST_SENDER_ADR,
        AllgTextNetStarter = POST_SENDER_AVA,
        Dokument = POST_SENDER_AVA,
        KOSTENPLANUNG = POST_SENDER_KOS,
        bp_Post_SenderType_nicht_MODUL = POST_SENDER_KOS,
    }
    
    [Guid("7F273997-BBA9-48FD-9F3A-8AA5F978AB24")]
    public enum enumRegistry_HKEY {
        HKEY_BP_USER_OPT = 0,
        HKEY_BP_COMPANY_OPT = 1,
        HKEY_BP_SYSTEM_OPT = 2,
        /// <summary>
        /// From here on, the values are the Windows predefined registry key handles, 0x80000000
        /// upward, written as signed 32-bit ints; the three small values above lie outside that
        /// range and cannot collide with them.
        /// </summary>
        HKEY_CLASSES_ROOT = -2147483648,
        HKEY_CURRENT_USER = -2147483647,
        HKEY_LOCAL_MACHINE = -2147483646,
        HKEY_USERS = -2147483645,
        HKEY_PERFORMANCE_DATA = -2147483644,
        HKEY_CURRENT_CONFIG = -2147483643,
        HKEY_DYN_DATA = -2147483642,
    }
    
    /// <summary>
    /// Shares -1, 0, 10, 30 and 31 with enumDongleType, but 1 to 4 differ: SWS_COPYCONTROL_A is 3
    /// while DONGLE_COPYCONTROL_A is 1, so a cast between the two enums turns DONGLE_COPYCONTROL_A
    /// into SWS_XML_LOCAL.
    /// </summary>
    [Guid("833CD4D3-72BF-486A-B4DC-383F27991144")]
    public enum enumSoftwareschutzType {
        SWS_ACTIVE = -1,
        SWS_AUTODETECT = 0,
        SWS_XML_LOCAL = 1,
        SWS_XML_NET = 2,
        SWS_COPYCONTROL_A = 3,
        SWS_COPYCONTROL_HD = 4,
        SWS_NETWORK = 10,
        SWS_COPYCONTROL_A_SILENT = 30,
        SWS_COPYCONTROL_HD_SILENT = 31,
    }
    
    /// <summary>
    /// Each page number 1 to 6 has two further names below; 0 and 7 have none.
    /// </summary>
    [Guid("3E8A924A-7FC2-41A9-A6EE-C54021BA3691")]
    public enum enumWWW_Contact {
        BP_WWW_OTHER = 0,
        BP_WWW_INFO = 1,
        BP_WWW_SERVICE = 2,
        BP_WWW_LEARNING = 3,
        BP_WWW_CONTACTS = 4,
        BP_WWW_ORDER = 5,
        BP_WWW_HOMPAGE = 6,
        BP_WWW_16BIT = 7,
        // The names the calling parts use for the same pages.
        Produktinformation = BP_WWW_INFO,
        WWW_CONTACT_PRODUKTINFO = BP_WWW_INFO,
        Software_Service = BP_WWW_SERVICE,
        WWW_CONTACT_SOFTWARESERVICE = BP_WWW_SERVICE,
        Schulung = BP_WWW_LEARNING,
        WWW_CONTACT_SCHULUNGSZENTRUM = BP_WWW_LEARNING,
        Kontakt = BP_WWW_CONTACTS,
        WWW_CONTACT_KONTAKTE = BP_WWW_CONTACTS,
        Onlinebestellung = BP_WWW_ORDER,
        WWW_CONTACT_ONLINEBESTELLUNG = BP_WWW_ORDER,
        BP_Internet = BP_WWW_HOMPAGE,
        WWW_CONTACT_HOMEPAGE = BP_WWW_HOMPAGE,
    }
    
    /// <summary>
    /// Sequential layout with Pack=4: the six BSTR fields are pointers kept in declared order, 4
    /// bytes each in a 32-bit process (24 in total) and 8 each in a 64-bit one (48), so moving a
    /// field shifts every field after it as the COM side sees them.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack=4)]
    [Guid("5D5D1D7A-4415-4D07-94FF-021F83C48081")]
    public struct typeCorporateData {

        [MarshalAs(UnmanagedType.BStr)]
        public string sName;

        [MarshalAs(UnmanagedType.BStr)]
        public string sFirm;

        [MarshalAs(UnmanagedType.BStr)]
        public string sAdress;

        [MarshalAs(UnmanagedType.BStr)]
        public string sContact;

        [MarshalAs(UnmanagedType.BStr)]
        public string sCode;

        [MarshalAs(UnmanagedType.BStr)]
        public string sTag;
    }
    
    /// <summary>
    /// With Pack=4, iAppID takes bytes 0 to 1 and two padding bytes follow before the first BSTR at
    /// offset 4; in a 32-bit process the fields sit at 0, 4, 8, 12 and 14 for 16 bytes, in a 64-bit
    /// one at 0, 4, 12, 20 and 22 for 24 bytes.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack=4)]
    [Guid("283FE859-9266-4D0B-9872-067BD9871003")]
    public struct typeLicenseData {

        public short iAppID;

        [MarshalAs(UnmanagedType.BStr)]
        public string sAppLabel;

        [MarshalAs(UnmanagedType.BStr)]
        public string sTag;

        /// <summary>
        /// iLicenses and iInUse are 16-bit signed, so counts above 32767 cannot be held.
        /// </summary>
        public short iLicenses;

        public short iInUse;
    }
}
