''' <summary>
''' Gathers Win32 window and drive constants, flag enums, application and archive IDs, file names
''' and extensions, and the API declarations that consume them. Being a module, its members can be
''' used unqualified anywhere in the project. The Const values are pure literals. The two fields are
''' shared state, and nTransKZ runs code when the module is initialised. The constants pair with
''' specific declarations here: SWP_ and HWND_ values with SetWindowPos, SW_ show commands with
''' ShowWindow, and DRIVE_ values with GetDriveType.
''' </summary>
Public Module KonstantenNET

#Region "WIN API Konstanten"
  ''' <summary>
  ''' Combine these with Or, e.g. SWP_NOMOVE Or SWP_NOSIZE = &amp;H3 changes only the Z-order. They
  ''' are Long, so passing them to the Integer wFlags of SetWindowPosAPI narrows them, which is
  ''' harmless because every value fits.
  ''' </summary>
  Public Const SWP_NOACTIVATE As Long = &H10
  Public Const SWP_NOOWNERZORDER As Long = &H200
  Public Const SWP_NOMOVE As Long = &H2
  Public Const SWP_NOSIZE As Long = &H1
  Public Const SWP_SHOWWINDOW As Long = &H40

  Public Const SW_SHOWDEFAULT As Long = 10

  ''' <summary>
  ''' These are ReadOnly rather than Const because VB only allows Const for primitive types, not
  ''' IntPtr. They go into the hWndInsertAfter argument of SetWindowPos.
  ''' </summary>
  Public ReadOnly HWND_BOTTOM As IntPtr = New IntPtr(1)
  Public ReadOnly HWND_NOTOPMOST As IntPtr = New IntPtr(-2)
  Public ReadOnly HWND_TOP As IntPtr = New IntPtr(0)
  Public ReadOnly HWND_TOPMOST As IntPtr = New IntPtr(-1)


  Public Const HWND_BROADCAST As Long = &HFFFF
  Public Const HWND_DESKTOP As Long = 0

  Public Const GW_OWNER As Long = 4
  Public Const GW_CHILD As Long = 5

  Public Const GWL_HWNDPARENT As Long = (-8)

  ''' <summary>
  ''' These are compared against the Integer result of GetDriveType; the Short widens implicitly for
  ''' the comparison.
  ''' </summary>
  Public Const DRIVE_CDROM As Short = 5
  Public Const DRIVE_FIXED As Short = 3 '//Laufwerk ist eine Festplatte.
  Public Const DRIVE_RAMDISK As Short = 6
  Public Const DRIVE_REMOTE As Short = 4 '//Laufwerk ist ein Netzlaufwerk.
  Public Const DRIVE_REMOVABLE As Short = 2 '//Laufwerk ist ein Diskettenlaufwerk.

#End Region

  ''' <summary>
  ''' This is shared mutable state with no synchronisation, starting as False until some caller sets
  ''' it.
  ''' </summary>
  Public bImNetz As Boolean = False

  ''' <summary>
  ''' The module's type initializer evaluates this. If the returned text is not an integer,
  ''' Integer.Parse throws, and the first use of any non-constant member of this module then fails
  ''' with a TypeInitializationException.
  ''' </summary>
  Public nTransKZ As Integer = Integer.Parse(Calletra_Eintrag("Programm Version", "Sprache", "1"))

  Public Function BP_RPAIBNISERVER() As String
    Dim nID As String

    nID = "<server-password>"
    Return nID
  End Function

  ''' <summary>
  ''' This typed flag set is the parameter of SetWindowPos at 251. DrawFrame/FrameChanged (&amp;H20)
  ''' and DoNotChangeOwnerZOrder/DoNotReposition (&amp;H200) share values, so ToString of either may
  ''' print the other name.
  ''' </summary>
  Public Enum SetWindowPosFlags As UInteger
    SynchronousWindowPosition = &H4000
    DeferErase = &H2000
    DrawFrame = &H20
    FrameChanged = &H20
    HideWindow = &H80
    DoNotActivate = &H10
    DoNotCopyBits = &H100
    IgnoreMove = &H2
    DoNotChangeOwnerZOrder = &H200
    DoNotRedraw = &H8
    DoNotReposition = &H200
    DoNotSendChangingEvent = &H400
    IgnoreResize = &H1
    IgnoreZOrder = &H4
    ShowWindow = &H40
  End Enum

  ''' <summary>
  ''' The values have gaps (13, 18, 19, 22, 23, 25 to 31 are unused), so enumerate with
  ''' Enum.GetValues rather than counting from 1 to 35.
  ''' </summary>
  Public Enum enumAppID
    BP_AVA = 1
    BP_KOS = 2
    BP_PRJKW = 3
    BP_RAUM = 4
    BP_ELE = 5
    BP_BRF = 6
    BP_OBJ = 7
    BP_WOH = 8
    BP_APE = 9
    BP_ASTRA = 10
    BP_DATN = 11
    BP_GAE = 12
    BP_BKB = 14
    BP_POWER = 15
    BP_USERLIZ = 16
    BP_PRJHUT = 17
    BP_LB = 20
    BP_ADR = 21
    BP_LISTGEN = 24
    BP_EASYKALK = 32
    BP_KPL = 33
    BP_ELN = 34
    BP_ELEKAT = 35
  End Enum

  ''' <summary>
  ''' The numbering jumps from 20 to 99, so a range check such as value &lt;= 20 excludes
  ''' bp_Zip_Projekt.
  ''' </summary>
  Public Enum bp_Zip_KZ
    bp_Zip_LV = 1
    bp_Zip_KOS = 2
    bp_Zip_PRJKW = 3
    bp_Zip_RAUM = 4
    bp_Zip_ELE = 5
    bp_Zip_BRF = 6
    bp_Zip_OBJ = 7

    bp_Zip_BKBNET = 8


    bp_Zip_LB = 11
    bp_Zip_ADRESSEN = 12
    bp_Zip_ELKAT = 13
    bp_Zip_SYS = 14
    bp_Zip_DRUCK = 15
    bp_Zip_USERVERW = 16
    bp_Zip_HWM = 17


    bp_Zip_REK = 18


    bp_Zip_Teil_BKBNET = 19
    bp_Zip_ELKAT_NET = 20
    bp_Zip_Projekt = 99
  End Enum

  ''' <summary>
  ''' Values 1 to 7 equal the MsgBoxResult values of the same names, so a cast between them keeps
  ''' the meaning. bpCLOSE (0) and bpNEU (8) have no MsgBoxResult counterpart.
  ''' </summary>
  Public Enum bpButton
    bpCLOSE = 0
    bpOK = 1
    bpCANCEL = 2
    bpABORT = 3
    bpRETRY = 4
    bpIGNORE = 5
    bpYES = 6
    bpNO = 7
    bpNEU = 8
  End Enum


  '18.02.2009******4063
  Public Const PRITATOR_IMMO As Long = 3595
  Public Const KUNR_ZENVIVO As Long = 3811

  Public Const BP_SUPERUSERNAME As String = "SUPERUSER"
  Public Const BP_SUPERGROUPNAME As String = "SUPERUSERS"
  Public Const BP_SUPERGROUPREADERS As String = "SUPERREADERS"
  Public Const BP_RPAIBNI As String = "<db-password>"
  Public Const BP_PRODUCT_NAME_2013_LONG As String = "QUALEVIA AVA"


  '24.01.2015
  Public Const BP_SEP_ITEM As Short = 158

  Public Const BP_SEP_LV As String = "__"

#Region "Allgemeine Konstanten"



  ''' <summary>
  ''' This is the file name handed to GetPrivateProfileString/WritePrivateProfileString. Those APIs
  ''' look a bare name up in the Windows directory, so pass a full path when the file lives
  ''' elsewhere.
  ''' </summary>
  Public Const CALLETRA_INI_FILE_NAME As String = "AldeTra.INI"
  ''' <summary>
  ''' Most database names end in EXT_SY (.BP3DB). MDB_ELKAT_STRUK, MDB_LV_STRUK and MDB_OBJ_STRUK
  ''' instead use EXT_EL, EXT_LV and EXT_OB, so code filtering by extension must include those.
  ''' </summary>
  Public Const MDB_LICENSE As String = "LICENSE.BP3DB"
  Public Const MDB_PROJEKT As String = "PROJEKT.BP3DB"
  Public Const MDB_LBINHALT As String = "LBINHALT.BP3DB"
  Public Const MDB_ADRESSEN As String = "ADRESSEN.BP3DB"
  Public Const MDB_ADRESSEN16 As String = "adrdatei.mdb"
  Public Const MDB_ELKAT As String = "ELKAT.BP3DB"
  Public Const MDB_ELKAT_STRUK As String = "ELKAT_STRUK.BP3EL"
  Public Const MDB_DPOOL As String = "DPOOL.BP3DB"
  Public Const MDB_DATDRUCK As String = "DATDRUCK.BP3DB"
  Public Const MDB_DATSHOW As String = "DATSHOW.BP3DB"
  Public Const MDB_EXPORT As String = "EXPORT.BP3DB"
  Public Const MDB_IMPORT As String = "IMPORT.BP3DB"
  Public Const MDB_FORMEL As String = "FORMEL.BP3DB"

  Public Const MDB_ADR_STRUK As String = "ADRSTRUK.BP3DB"
  Public Const MDB_DRUCK_STRUK As String = "DRUCKSTRUK.BP3DB"
  Public Const MDB_PRO_STRUK As String = "PRJSTRUK.BP3DB"

  Public Const MDB_CAD As String = "CADCODE.BP3DB"
  Public Const MDB_GAEB As String = "GAEB_DB.BP3DB"
  Public Const MDB_BKB_IDX As String = "BKB_IDX.BP3DB"

  Public Const MDB_LBTEXTE As String = "LBTEXTE.BP3DB"
  Public Const MDB_LBKosAva As String = "LBKosAva.BP3DB"
  Public Const MDB_DATANORM As String = "DNINHALT.BP3DB"

  Public Const MDB_USER As String = "USER.BP3DB"
  Public Const MDB_USERSTRUKTUR As String = "USERSTRUK.BP3DB"

  '++++++ ACHTUNG: +++++ Nicht schön
  Public Const MDB_USERBAK As String = "CIVCO.CIV"

  Public Const MDB_LV_STRUK As String = "LV.BP3LV"

  Public Const MDB_OBJ_STRUK As String = "OBJEKT.BP3OB"

#End Region

#Region "########## EXTENSIONS #########"
  ''' <summary>
  ''' Each extension includes the leading dot, matching what Path.GetExtension returns. Compare
  ''' case-insensitively, since EXT_ADR16 is lowercase while the others are upper.
  ''' </summary>
  Public Const EXT_ADR As String = ".BP3AD"
  Public Const EXT_ADR16 As String = ".bad"
  Public Const EXT_LB As String = ".BP3LB"
  Public Const EXT_EK As String = ".BP3EK"
  Public Const EXT_EL As String = ".BP3EL"
  Public Const EXT_LV As String = ".BP3LV"
  Public Const EXT_RB As String = ".BP3RB"
  Public Const EXT_OB As String = ".BP3OB"
  Public Const EXT_KO As String = ".BP3KO"
  Public Const EXT_KS As String = ".BP3KS"
  Public Const EXT_SY As String = ".BP3DB"
  Public Const EXT_CH As String = ".BP3BR"
  Public Const EXT_VL As String = ".BP3VL"
  Public Const EXT_ATX As String = ".BP3AT"
  Public Const EXT_ETX As String = ".BP3ET"
  Public Const EXT_BAB As String = ".BP3AB"
  Public Const EXT_DTN As String = ".BP3DN"
  Public Const EXT_APE As String = ".BP3PE"
  Public Const EXT_EX As String = ".vor;"
#End Region

#Region "Datenhaltung Konstanten"
#End Region

#Region "SHOW COMMANDS"
  ''' <summary>
  ''' These are nCmdShow values for ShowWindow. SW_NORMAL equals SW_SHOWNORMAL, SW_MAXIMIZE equals
  ''' SW_SHOWMAXIMIZED, and SW_MAX equals SW_SHOWDEFAULT (10).
  ''' </summary>
  Public Const SW_HIDE As Long = 0
  Public Const SW_SHOWNORMAL As Long = 1
  Public Const SW_NORMAL As Long = 1
  Public Const SW_SHOWMINIMIZED As Long = 2
  Public Const SW_SHOWMAXIMIZED As Long = 3
  Public Const SW_MAXIMIZE As Long = 3
  Public Const SW_SHOWNOACTIVATE As Long = 4
  Public Const SW_SHOW As Long = 5
  Public Const SW_MINIMIZE As Long = 6
  Public Const SW_SHOWMINNOACTIVE As Long = 7
  Public Const SW_SHOWNA As Long = 8
  Public Const SW_RESTORE As Long = 9
  Public Const SW_MAX As Long = 10
#End Region

#Region "STATUS_BAR_PARENTS"
  ''' <summary>
  ''' Two unrelated sets share this region: ScrollWindowEx flags (SCROLLCHILDREN, INVALIDATE, ERASE)
  ''' and WM_SHOWWINDOW status codes (PARENT/OTHER). Values collide across them and with the show
  ''' commands, e.g. SW_PARENTOPENING = SW_SHOWMAXIMIZED = 3.
  ''' </summary>
  Public Const SW_SCROLLCHILDREN As Long = &H1
  Public Const SW_PARENTOPENING As Long = &H3
  Public Const SW_PARENTCLOSING As Long = &H1
  Public Const SW_OTHERZOOM As Long = &H2
  Public Const SW_OTHERUNZOOM As Long = &H4
  Public Const SW_INVALIDATE As Long = &H2
  Public Const SW_ERASE As Long = &H4
#End Region

#Region "OLD_MENUES"
  Public Const KEY_BOBBEL As Integer = 157
  Public Const KEY_NEW_BOBBLE As Integer = &H8F 'hex 8F= dez = 143
#End Region

#Region "WIN API METHODEN"
  ''' <summary>
  ''' Because the String is passed ByVal through Declare, the API writes into it. Pre-fill it with
  ''' at least 260 characters and cut the result at the first Chr(0). With wUnique = 0 the API picks
  ''' the number and creates the file.
  ''' </summary>
  Public Declare Function GetWinApiTempFileName Lib "kernel32" Alias "GetTempFileNameA" (ByVal lpszPath As String, ByVal lpPrefixString As String, ByVal wUnique As Integer, ByVal lpTempFileName As String) As Integer
  ''' <summary>
  ''' The return value is the count of characters copied without the terminator. Take
  ''' Left(lpReturnedString, result) from a buffer whose length is at least nSize.
  ''' </summary>
  Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
  ''' <summary>
  ''' Passing Nothing as lpString removes the key. A return of 0 means the write failed.
  ''' </summary>
  Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
  ''' <summary>
  ''' SetWindowPosAPI below calls the same entry point but discards the result and takes Integer
  ''' flags. That lets the Long SWP_ constants be used there, while this form needs
  ''' SetWindowPosFlags.
  ''' </summary>
  Public Declare Function SetWindowPos Lib "user32" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As SetWindowPosFlags) As Boolean

  ' Windows 32 API
  Public Declare Sub SetWindowPosAPI Lib "user32" Alias "SetWindowPos" _
      (ByVal hwnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, _
      ByVal wFlags As Integer)

  Public Declare Function BringWindowToTop Lib "user32" (ByVal hwnd As IntPtr) As Integer
  Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Integer
  ''' <summary>
  ''' GetForegroundWindow and GetTopWindow return handles as Integer. Wrap them with New
  ''' IntPtr(value) before passing them to the IntPtr parameters of the other declarations here.
  ''' </summary>
  Public Declare Function GetForegroundWindow Lib "user32" () As Integer
  Public Declare Function SetFocusApi Lib "user32" Alias "SetFocus" (ByVal hwnd As IntPtr) As Integer
  Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer
  Public Declare Function GetTopWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer

  ''' <summary>
  ''' Expects a root path such as "C:\". Besides the DRIVE_ values it can return 0 for an unknown
  ''' type and 1 for an invalid root.
  ''' </summary>
  Public Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal nDrive As String) As Integer
#End Region


  ''' <summary>
  ''' Start codes are grouped by their thousands digit: 1 KPL, 2 RB, 3 AVA, 4 KM, 5 and 6 other
  ''' areas. Within a group the x900 value is the plain start, e.g. START_AVA = 3900 beside 3100 to
  ''' 3600.
  ''' </summary>
  Public Const START_KPL_CREA_KPL_LB As Integer = 1100
  Public Const START_KPL_CREA_KPL_DIN276 As Integer = 1200
  Public Const START_KPL_CREA_KPL_ELE As Integer = 1300
  Public Const START_KPL_OPEN_EDIT_EXISTING_KPL As Integer = 1400
  Public Const START_KPL_PRINT_EXISTING_KPL As Integer = 1500
  Public Const START_KPL_CREA_LV_BY_KPL As Integer = 1600
  Public Const START_KPL As Integer = 1900
  Public Const START_RB_CREA_RB As Integer = 2100

  Public Const START_RB_OPEN_EDIT_EXISTING_RB As Integer = 2200
  Public Const START_RB_PRINT_EXISTING_RB As Integer = 2300
  Public Const START_RB_CREA_LV_BY_RB As Integer = 2400
  Public Const START_RB As Integer = 2900
  Public Const START_AVA_CREA_LV As Integer = 3100
  Public Const START_AVA_OPEN_EDIT_EXISTING_LV As Integer = 3200
  Public Const START_AVA_INPUT_GAEB As Integer = 3300

  Public Const START_AVA_PRINT_PREISSPIEGEL As Integer = 3400
  Public Const START_AVA_AUFTRAGSVERGABE As Integer = 3500
  Public Const START_AVA_RECHNUNGSPRUEFUNG As Integer = 3600
  Public Const START_AVA As Integer = 3900
  Public Const START_KM_CREA_AUFTRAG As Integer = 4100
  Public Const START_KM_CREA_ZAHLUNG As Integer = 4200
  Public Const START_KM_OPEN_EDIT_AUFTRAG As Integer = 4300
  Public Const START_KM_OPEN_EDIT_ZAHLUNG As Integer = 4400
  Public Const START_KM_PRINT_KOSTENUEBERSICHT As Integer = 4500
  Public Const START_KM As Integer = 4900
  Public Const START_PM_CREA_PROJEKT As Integer = 5100
  Public Const START_PM_OPEN_PROJEKT_EDIT_STRUCTURES As Integer = 5200
  Public Const START_STAMMTEXTE_OPEN_EDIT_LB As Integer = 5300
  Public Const START_ADR_OPEN_EDIT_ADR As Integer = 5400
  Public Const START_DOCU_OPEN_EDIT_TEXTE As Integer = 5500
  Public Const START_NOTIZ_REVIEW_TERMIN As Integer = 5600
  Public Const START_DESGEN_CREA_EDIT_DRUCKKOPF As Integer = 5700
  Public Const START_AVA_PRINT_PROJEKTKOSTEN As Integer = 6100
  Public Const START_PROJEKTKOSTENFORTSCHREIBUNG As Integer = 6200
End Module
