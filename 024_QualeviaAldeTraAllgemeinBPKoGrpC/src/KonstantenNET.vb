' Gathers values shared across the program: Win32 window, drive and profile-file constants with
' matching kernel32 and user32 declarations, database file names and extensions, application and
' start-command codes, and a few project-wide settings. Most members are constants. nTransKZ is
' filled by a call to ModBpIniNET.Bechwin_Eintrag when the module is first used. SetWindowPosAPI
' lets Long-typed callers reach the IntPtr-based SetWindowPos declaration.
' GetAppKuerzelUndLangtextByAppId turns a numeric application ID, whose values match enumAppID,
' into a short code and a translated caption.
Option Explicit On

Public Module KonstantenNET

    ' SetWindowPosition API-Values
    ' position constants
    Public ReadOnly HWND_BOTTOM As New IntPtr(1)
    ''' <summary>
    ''' These are the special hWndInsertAfter handles of SetWindowPos: 1 puts the window at the
    ''' bottom of the Z order, 0 at the top, -1 above all non-topmost windows, and -2 back among
    ''' them. They are ReadOnly fields rather than Const because an IntPtr cannot be a constant.
    ''' </summary>
    Public ReadOnly HWND_NOTOPMOST As New IntPtr(-2)
    Public ReadOnly HWND_TOP As New IntPtr(0)
    Public ReadOnly HWND_TOPMOST As New IntPtr(-1)

    ' SWP_xxx = uFlags
    Public Enum SetWindowPosFlags As UInteger
        ''' <summary>
        ''' Flag bits for the uFlags argument of SetWindowPos, combined with Or. The enum is typed
        ''' UInteger to match the unmanaged UINT parameter.
        ''' </summary>
        SynchronousWindowPosition = &H4000
        DeferErase = &H2000
        DrawFrame = &H20
        ''' <summary>
        ''' FrameChanged and DrawFrame share &amp;H20, as the Win32 headers define them, so either
        ''' name sets the same bit.
        ''' </summary>
        FrameChanged = &H20
        HideWindow = &H80
        DoNotActivate = &H10
        DoNotCopyBits = &H100
        IgnoreMove = &H2
        DoNotChangeOwnerZOrder = &H200
        DoNotRedraw = &H8
        ''' <summary>
        ''' DoNotReposition is the same &amp;H200 bit as DoNotChangeOwnerZOrder, as in Win32.
        ''' </summary>
        DoNotReposition = &H200
        DoNotSendChangingEvent = &H400
        IgnoreResize = &H1
        IgnoreZOrder = &H4
        ShowWindow = &H40
    End Enum
    ''' <summary>
    ''' Long copies of some of the flags, for callers of SetWindowPosAPI. For example, SWP_NOMOVE Or
    ''' SWP_NOSIZE gives &amp;H3, which keeps position and size and changes only the Z order.
    ''' </summary>
    Public Const SWP_NOACTIVATE As Long = &H10
    Public Const SWP_NOOWNERZORDER As Long = &H200
    Public Const SWP_NOMOVE As Long = &H2
    Public Const SWP_NOSIZE As Long = &H1
    Public Const SWP_SHOWWINDOW As Long = &H40

    ''' <summary>
    ''' Makes ShowWindow take the show state from the process startup information. It has the same
    ''' value, 10, as SW_MAX further down.
    ''' </summary>
    Public Const SW_SHOWDEFAULT As Long = 10

    '---- moved from W32API.bas:

    ' API declarations, Constants, etc.
    Public Const HWND_BROADCAST As Long = &HFFFF
    ''' <summary>
    ''' HWND_BROADCAST addresses all top-level windows in message calls. GW_OWNER and GW_CHILD are
    ''' relationship codes for GetWindow, and GWL_HWNDPARENT is the GetWindowLong index of the owner
    ''' handle. None of these functions is declared in this module.
    ''' </summary>
    Public Const HWND_DESKTOP As Long = &H0
    Public Const GW_OWNER As Long = &H4
    Public Const GW_CHILD As Long = &H5
    Public Const GWL_HWNDPARENT As Long = (-8)

    ''' <summary>
    ''' ANSI GetTempFileName writes into lpTempFileName, so the string must already be padded to at
    ''' least MAX_PATH characters. With wUnique 0 the API creates the file itself and returns the
    ''' unique number it used, or 0 on failure.
    ''' </summary>
    Public Declare Function GetWinApiTempFileName Lib "kernel32" Alias "GetTempFileNameA" (ByVal lpszPath As String, ByVal lpPrefixString As String, ByVal wUnique As Integer, ByVal lpTempFileName As String) As Integer
    ''' <summary>
    ''' lpReturnedString must be pre-sized to nSize characters. The result is the count of
    ''' characters copied, without the terminating null, so a Space(255) buffer holding the value
    ''' "1" returns 1 and Left(buffer, 1) yields it. When the key is absent, lpDefault is copied
    ''' instead.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Passing Nothing as lpKeyName deletes the whole section, and Nothing as lpString deletes the
    ''' key. The return value is nonzero on success.
    ''' </summary>
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer


    ' other
    Public Const DRIVE_CDROM As Short = 5
    ''' <summary>
    ''' Return codes of GetDriveType, which is declared below: 2 removable, 3 fixed, 4 remote, 5
    ''' CD-ROM, 6 RAM disk. The codes 0 (unknown type) and 1 (invalid root path) have no constant
    ''' here.
    ''' </summary>
    Public Const DRIVE_FIXED As Short = 3
    Public Const DRIVE_RAMDISK As Short = 6
    Public Const DRIVE_REMOTE As Short = 4
    Public Const DRIVE_REMOVABLE As Short = 2

    ' bp - immer wiederkehrende Projektwerte eintragen

    Public bImNetz As Boolean = False
    Public Const PRITATOR_IMMO As Long = 3595 ' Nummer eines Referenzkunden
    Public Const KUNR_ZENVIVO As Long = 3811
    ''' <summary>
    ''' Fixed names for the built-in user, group and reader group. As constants, their values are
    ''' compiled into every caller.
    ''' </summary>
    Public Const BP_SUPERUSERNAME As String = "SUPERUSER"
    Public Const BP_SUPERGROUPNAME As String = "SUPERUSERS"
    Public Const BP_SUPERGROUPREADERS As String = "SUPERREADERS"
    Public Const BP_RPAIBNI As String = "<DB_PASSWORD>"
    Public Const BP_PRODUCT_NAME_2013_LONG As String = "QUALEVIA AVA"
    ''' <summary>
    ''' Parsed with Integer.Parse when the module is first used. A non-numeric result from
    ''' Bechwin_Eintrag makes that first access fail with a TypeInitializationException that wraps
    ''' the FormatException.
    ''' </summary>
    Public nTransKZ As Integer = Integer.Parse(Qualevia.AldeTra.Allgemein.BPCoreLibNET.ModBpIniNET.Bechwin_Eintrag("Programm Version", "Sprache", "1"))

    Public Const BP_SEP_ITEM As Short = 158
    Public Const BP_SEP_LV As String = "__"
    ''' <summary>
    ''' Holds a bare file name with no folder part.
    ''' </summary>
    Public Const BECHWIN_INI_FILE_NAME As String = "AldeTra.INI"

    ''' <summary>
    ''' Bare database file names. Most use .BP3DB, the same extension EXT_SY holds. MDB_ELKAT_STRUK,
    ''' MDB_LV_STRUK and MDB_OBJ_STRUK instead end in the extensions held by EXT_EL, EXT_LV and
    ''' EXT_OB.
    ''' </summary>
    Public Const MDB_LICENSE As String = "LICENSE.BP3DB"
    Public Const MDB_PROJEKT As String = "PROJEKT.BP3DB"
    Public Const MDB_LBINHALT As String = "LBINHALT.BP3DB"
    Public Const MDB_ADRESSEN As String = "ADRESSEN.BP3DB"
    ''' <summary>
    ''' The 16-suffixed names form their own pair: this .mdb address database and the .bad extension
    ''' in EXT_ADR16.
    ''' </summary>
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
    Public Const MDB_USERBAK As String = "CIVCO.CIV"
    Public Const MDB_LV_STRUK As String = "LV.BP3LV"
    Public Const MDB_OBJ_STRUK As String = "OBJEKT.BP3OB"

    ''' <summary>
    ''' Extensions include the leading dot, so they append straight to a base name; "Test" &amp;
    ''' EXT_LV gives "Test.BP3LV".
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


    ' Menubefehle für Bobbelunterstützung
    Public Const KEY_BOBBEL As Integer = 157
    Public Const KEY_NEW_BOBBLE As Integer = 143

    ' Variable für Anwendungssteuerung
    Public Const SW_HIDE As Long = 0
    ''' <summary>
    ''' nCmdShow values for ShowWindow. SW_SHOWNORMAL and SW_NORMAL are aliases with the same
    ''' number, as are SW_SHOWMAXIMIZED and SW_MAXIMIZE.
    ''' </summary>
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

    ''' <summary>
    ''' SW_SCROLLCHILDREN, SW_INVALIDATE and SW_ERASE are ScrollWindowEx flag bits that are
    ''' Or-combined. The SW_PARENT and SW_OTHER values are WM_SHOWWINDOW status codes, compared as
    ''' whole values.
    ''' </summary>
    Public Const SW_SCROLLCHILDREN As Long = &H1
    Public Const SW_PARENTOPENING As Long = 3
    Public Const SW_PARENTCLOSING As Long = 1
    Public Const SW_OTHERZOOM As Long = 2
    Public Const SW_OTHERUNZOOM As Long = 4
    Public Const SW_INVALIDATE As Long = &H2
    Public Const SW_ERASE As Long = &H4

    '--- Aufzählung (enum) ButtonCheck
    Public Enum bpButton
        ''' <summary>
        ''' The members have no explicit values, so they number from 0: bpCLOSE is 0, bpOK is 1, and
        ''' so on up to bpNEU at 8.
        ''' </summary>
        bpCLOSE
        bpOK
        bpCANCEL
        bpABORT
        bpRETRY
        bpIGNORE
        bpYES
        bpNO
        bpNEU
    End Enum

    '--- Anwendungskonstanten
    Public Enum enumAppID
        ''' <summary>
        ''' The IDs are not contiguous: they skip 13, 18, 19, 22, 23 and 25 to 31.
        ''' </summary>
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
    ''' nDrive is a root path such as "C:\". The result is one of the DRIVE_ constants above, or 0
    ''' or 1.
    ''' </summary>
    Public Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal nDrive As String) As Integer
    Public Declare Function SetWindowPos Lib "user32" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As SetWindowPosFlags) As Boolean
    ''' <summary>
    ''' Converts Long arguments for the SetWindowPos declaration. CInt throws OverflowException for
    ''' coordinates outside the Integer range, and the Boolean result is discarded. For example,
    ''' SetWindowPosAPI(h, -1, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE) makes the window topmost
    ''' without moving or resizing it.
    ''' </summary>
    Public Sub SetWindowPosAPI(ByVal hwnd As Long, ByVal hWndInsertAfter As Long, ByVal x As Long, ByVal y As Long, ByVal cx As Long, ByVal cy As Long, ByVal wFlags As Long)
        SetWindowPos(New IntPtr(hwnd), New IntPtr(hWndInsertAfter), CInt(x), CInt(y), CInt(cx), CInt(cy), CType(wFlags, SetWindowPosFlags))
    End Sub
    Public Declare Function BringWindowToTop Lib "user32" (ByVal hwnd As IntPtr) As Integer
    Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Integer
    ''' <summary>
    ''' GetForegroundWindow and GetTopWindow return the handle as Integer. The result must be
    ''' wrapped in New IntPtr before it can be passed to the IntPtr-typed declarations here.
    ''' </summary>
    Public Declare Function GetForegroundWindow Lib "user32" () As Integer

    ''' <summary>
    ''' Binds the Win32 SetFocus under the name SetFocusApi. It returns the previously focused
    ''' handle, or 0.
    ''' </summary>
    Public Declare Function SetFocusApi Lib "user32" Alias "SetFocus" (ByVal hwnd As IntPtr) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer
    Public Declare Function GetTopWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer

    '--- Qualevia Anwendung Starten
    Public Const START_KPL_CREA_KPL_LB As Integer = 1100
    ''' <summary>
    ''' Start commands are grouped by thousands: 1xxx KPL, 2xxx RB, 3xxx AVA, 4xxx KM, and 5xxx and
    ''' 6xxx for other tasks. In the first four groups the x900 value is the plain start of the
    ''' area, so START_AVA is 3900 beside the task codes 3100 to 3600.
    ''' </summary>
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
    ' Desktopgenerator
    Public Const START_DESGEN_CREA_EDIT_DRUCKKOPF As Integer = 5700
    ' Kostenermittlung
    Public Const START_AVA_PRINT_PROJEKTKOSTEN As Integer = 6100
    Public Const START_PROJEKTKOSTENFORTSCHREIBUNG As Integer = 6200

    ''' <summary>
    ''' Values 2 to 7 coincide with enumAppID, so BP_KOS and bp_Zip_KOS are both 2. Values 1 and 8
    ''' pair with other names, and the numbering jumps to 11 and then to 99 for a whole project.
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
        bp_Zip_LB = 11 ' Leistungsbeschreibung
        bp_Zip_ADRESSEN = 12
        bp_Zip_ELKAT = 13
        bp_Zip_SYS = 14 ' Ordner der Systemdaten
        bp_Zip_DRUCK = 15 ' Datdruck
        bp_Zip_USERVERW = 16
        bp_Zip_HWM = 17
        bp_Zip_REK = 18
        bp_Zip_Teil_BKBNET = 19
        bp_Zip_ELKAT_NET = 20
        bp_Zip_Projekt = 99

    End Enum

    ''' <summary>
    ''' Every branch assigns both ByRef outputs, so an unknown ID yields two empty strings rather
    ''' than the caller's previous values. Captions pass through ModAllgTranNet.Trt. The ID 1 and ID
    ''' 32 captions join three translated words with vbNewLine into a three-line text.
    ''' </summary>
    Public Sub GetAppKuerzelUndLangtextByAppId(ByVal parAppID As Integer, ByRef parAppKuerzel As String, ByRef parAppLangtext As String)
        Select Case parAppID
            ' -1 is not an enumAppID member; it gives the start-menu caption and no short code.
            Case -1
                parAppKuerzel = ""
                parAppLangtext = ModAllgTranNet.Trt("Startmenü")
            Case 1
                parAppKuerzel = "AVA"
                parAppLangtext = ModAllgTranNet.Trt("Ausschreibung") & vbNewLine & ModAllgTranNet.Trt("Vergabe") & vbNewLine & ModAllgTranNet.Trt("Abrechnung")
            ' ID 32 is BP_EASYKALK in enumAppID.
            Case 32 'GU-AVA
                parAppKuerzel = "GU"
                parAppLangtext = ModAllgTranNet.Trt("Angebot") & vbNewLine & ModAllgTranNet.Trt("Rechnung") & vbNewLine & ModAllgTranNet.Trt("GU-Controlling")
            ' ID 7 is BP_OBJ. For example, parAppID 7 gives parAppKuerzel "KM" and the translated
            ' "Kostenmanagement".
            Case 7
                parAppKuerzel = "KM"
                parAppLangtext = ModAllgTranNet.Trt("Kostenmanagement")
            Case 33
                parAppKuerzel = "KP"
                parAppLangtext = ModAllgTranNet.Trt("Kostenplanung")
            Case 4
                parAppKuerzel = "RB"
                parAppLangtext = ModAllgTranNet.Trt("Raumbuch")
            Case 21
                parAppKuerzel = ""
                parAppLangtext = ModAllgTranNet.Trt("Adressen")
            Case 6
                parAppKuerzel = "OF"
                parAppLangtext = ModAllgTranNet.Trt("Dokumanager")
            Case 16
                parAppKuerzel = "UV"
                parAppLangtext = ModAllgTranNet.Trt("Userverwaltung")
            Case 35
                parAppKuerzel = ""
                parAppLangtext = ModAllgTranNet.Trt("Elementkatalog")
            Case 20
                parAppKuerzel = ""
                parAppLangtext = ModAllgTranNet.Trt("Stammtexte")
            ' ID 3 (BP_PRJKW) reuses the short code "AVA" of ID 1 with a different caption, so the
            ' short code alone does not identify the application.
            Case 3
                parAppKuerzel = "AVA"
                parAppLangtext = ModAllgTranNet.Trt("Projektauswertung")
            Case 17
                parAppKuerzel = ""
                parAppLangtext = ModAllgTranNet.Trt("Projektorganisation")
            ' This branch also catches enumAppID members not listed above, such as 2 (BP_KOS) or 5
            ' (BP_ELE), which therefore get two empty strings.
            Case Else
                parAppKuerzel = ""
                parAppLangtext = ""
        End Select
    End Sub

    ''' <summary>
    ''' Returns the same fixed string on every call.
    ''' </summary>
    Public Function BP_RPAIBNISERVER() As String
        BP_RPAIBNISERVER = "<SERVER_DB_PASSWORD>"
    End Function
End Module
