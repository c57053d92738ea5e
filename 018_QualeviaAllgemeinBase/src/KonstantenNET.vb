Option Explicit On
Imports System.Runtime.InteropServices


Public Module KonstantenNET


	''' <summary>
	''' Values 2 to 7 have the same numbers as the matching enumAppID members. Value 1 (LV
	''' versus AVA) and value 8 (BKBNET versus WOH) differ, and 9 and 10 are unused. Do not cast
	''' between the two enums.
	''' </summary>
	Public Enum bp_Zip_KZ
		bp_Zip_LV = 1
		bp_Zip_KOS = 2
		bp_Zip_PRJKW = 3
		bp_Zip_RAUM = 4
		bp_Zip_ELE = 5
		bp_Zip_BRF = 6
		bp_Zip_OBJ = 7
		bp_Zip_BKBNET = 8	' wird in BECHPROJEKT als 8 verwendet.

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
	''' The numbers are explicit and have gaps. GetAppKuerzelUndLangtextByAppId selects on them,
	''' so changing a value changes which title an ID gets.
	''' </summary>
	Public Enum enumAppID
		' MenuIDs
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
	''' Some members share a value: DrawFrame and FrameChanged are both &amp;H20, and
	''' DoNotChangeOwnerZOrder and DoNotReposition are both &amp;H200. Enum.ToString may return
	''' either name for such a value. Combine flags with Or.
	''' </summary>
	Public Enum SetWindowPosFlags As UInteger
		''' <summary>
		''' If the calling thread and the thread that owns the window are attached to different input queues,
		''' the system posts the request to the thread that owns the window. This prevents the calling thread from
		''' blocking its execution while other threads process the request.
		''' </summary>
		''' <remarks>SWP_ASYNCWINDOWPOS</remarks>
		SynchronousWindowPosition = &H4000
		''' <summary>
		''' Prevents generation of the WM_SYNCPAINT message.
		''' </summary>
		''' <remarks>SWP_DEFERERASE</remarks>
		DeferErase = &H2000
		''' <summary>
		''' Draws a frame (defined in the window's class description) around the window.
		''' </summary>
		''' <remarks>SWP_DRAWFRAME</remarks>
		DrawFrame = &H20
		''' <summary>
		''' Applies new frame styles set using the SetWindowLong function. Sends a WM_NCCALCSIZE message to
		''' the window, even if the window's size is not being changed. If this flag is not specified, WM_NCCALCSIZE
		''' is sent only when the window's size is being changed.
		''' </summary>
		''' <remarks>SWP_FRAMECHANGED</remarks>
		FrameChanged = &H20
		''' <summary>
		''' Hides the window.
		''' </summary>
		''' <remarks>SWP_HIDEWINDOW</remarks>
		HideWindow = &H80
		''' <summary>
		''' Does not activate the window. If this flag is not set, the window is activated and moved to the
		''' top of either the topmost or non-topmost group (depending on the setting of the hWndInsertAfter
		''' parameter).
		''' </summary>
		''' <remarks>SWP_NOACTIVATE</remarks>
		DoNotActivate = &H10
		''' <summary>
		''' Discards the entire contents of the client area. If this flag is not specified, the valid contents
		''' of the client area are saved and copied back into the client area after the window is sized or
		''' positioned.
		''' </summary>
		''' <remarks>SWP_NOCOPYBITS</remarks>
		DoNotCopyBits = &H100
		''' <summary>
		''' Retains the current position (ignores X and Y parameters).
		''' </summary>
		''' <remarks>SWP_NOMOVE</remarks>
		IgnoreMove = &H2
		''' <summary>
		''' Does not change the owner window's position in the Z order.
		''' </summary>
		''' <remarks>SWP_NOOWNERZORDER</remarks>
		DoNotChangeOwnerZOrder = &H200
		''' <summary>
		''' Does not redraw changes. If this flag is set, no repainting of any kind occurs. This applies to
		''' the client area, the nonclient area (including the title bar and scroll bars), and any part of the
		''' parent window uncovered as a result of the window being moved. When this flag is set, the application
		''' must explicitly invalidate or redraw any parts of the window and parent window that need redrawing.
		''' </summary>
		''' <remarks>SWP_NOREDRAW</remarks>
		DoNotRedraw = &H8
		''' <summary>
		''' Same as the SWP_NOOWNERZORDER flag.
		''' </summary>
		''' <remarks>SWP_NOREPOSITION</remarks>
		DoNotReposition = &H200
		''' <summary>
		''' Prevents the window from receiving the WM_WINDOWPOSCHANGING message.
		''' </summary>
		''' <remarks>SWP_NOSENDCHANGING</remarks>
		DoNotSendChangingEvent = &H400
		''' <summary>
		''' Retains the current size (ignores the cx and cy parameters).
		''' </summary>
		''' <remarks>SWP_NOSIZE</remarks>
		IgnoreResize = &H1
		''' <summary>
		''' Retains the current Z order (ignores the hWndInsertAfter parameter).
		''' </summary>
		''' <remarks>SWP_NOZORDER</remarks>
		IgnoreZOrder = &H4
		''' <summary>
		''' Displays the window.
		''' </summary>
		''' <remarks>SWP_SHOWWINDOW</remarks>
		ShowWindow = &H40
	End Enum

	''' <summary>
	''' uFlags takes the enum above, combined with Or. The Win32 function returns False when it
	''' fails.
	''' </summary>
	Public Declare Function SetWindowPos Lib "user32" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As SetWindowPosFlags) As Boolean
	Public Declare Sub SetWindowPosAPI Lib "user32" Alias "SetWindowPos" (ByVal hwnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer)
	Public Declare Function BringWindowToTop Lib "user32" (ByVal hwnd As IntPtr) As Integer
	Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Integer
	Public Declare Function GetForegroundWindow Lib "user32" () As Integer
	Public Declare Function SetFocusApi Lib "user32" Alias "SetFocus" (ByVal hwnd As IntPtr) As Integer
	Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer
	Public Declare Function GetTopWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer

	''' <summary>
	''' These have the same numbers as the matching SetWindowPosFlags members. If either one
	''' changes, keep the other in step.
	''' </summary>
	Public Const SWP_NOACTIVATE As Long = &H10
	Public Const SWP_NOOWNERZORDER As Long = &H200
	Public Const SWP_NOMOVE As Long = &H2
	Public Const SWP_NOSIZE As Long = &H1
	Public Const SWP_SHOWWINDOW As Long = &H40


	Public Enum bpButton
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

	''' <summary>
	''' IntPtr cannot be Const, so these are ReadOnly fields. 0, 1, -1 and -2 are the fixed
	''' Win32 hWndInsertAfter values for SetWindowPos.
	''' </summary>
	Public ReadOnly HWND_BOTTOM As New IntPtr(1)
	Public ReadOnly HWND_NOTOPMOST As New IntPtr(-2)
	Public ReadOnly HWND_TOP As New IntPtr(0)
	Public ReadOnly HWND_TOPMOST As New IntPtr(-1)

	''' <summary>
	''' Used as the target handle of SendMessage or PostMessage to reach all top-level windows.
	''' </summary>
	Public Const HWND_BROADCAST As Long = &HFFFF
	Public Const HWND_DESKTOP As Long = 0

	''' <summary>
	''' GW_OWNER and GW_CHILD are GetWindow commands. GWL_HWNDPARENT is a negative index for
	''' GetWindowLong and SetWindowLong.
	''' </summary>
	Public Const GW_OWNER As Long = 4
	Public Const GW_CHILD As Long = 5
	Public Const GWL_HWNDPARENT As Long = (-8)

	Public Const SW_SHOWDEFAULT As Long = 10

	Public InNetwork As Boolean = False

	' TransKZ
	Public nTransKZ As Integer = System.Int32.Parse(Bechwin_Eintrag("Programm Version", "Sprache", "1"))

	Public Const PRITATOR_IMMO As Long = 3595
	Public Const KUNR_ZENVIVO As Long = 3811

	' Parameter für GetWinApiTempFileName
	' c passing!! : "lpTempFileName As String" will not work !!!!
	Public Declare Function GetWinApiTempFileName Lib "kernel32" Alias "GetTempFileNameA" (ByVal lpszPath As String, ByVal lpPrefixString As String, ByVal wUnique As Integer, ByVal lpTempFileName As String) As Integer

	' INI Datei Eintrag schreiben/lesen
	' The strings that only go in are passed as plain ANSI strings (LPStr): copied back as VB does
	' with other string arguments, a text with umlauts or a Nothing failed under Mono.
	Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer
	''' <summary>
	''' Passing Nothing as the key deletes the whole section, and passing Nothing as the string
	''' deletes the key. A return of zero means the write failed.
	''' </summary>
	Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer


	' Parameter für GetDriveTypeA
	' c passing!! : "nDrive As String" will not work !!!!
	Public Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" (ByVal nDrive As String) As Integer

	''' <summary>
	''' These are GetDriveType results. 0 means the type could not be determined, and 1 means
	''' the root path is invalid. The path must be a root such as "C:\" with the trailing
	''' backslash.
	''' </summary>
	Public Const DRIVE_CDROM As Short = 5
	Public Const DRIVE_FIXED As Short = 3
	Public Const DRIVE_RAMDISK As Short = 6
	Public Const DRIVE_REMOTE As Short = 4
	Public Const DRIVE_REMOVABLE As Short = 2

	Public Const BP_SUPERUSERNAME = "SUPERUSER"
	Public Const BP_SUPERGROUPNAME = "SUPERUSERS"
	Public Const BP_SUPERGROUPREADERS = "SUPERREADERS"

	Public Const BP_RPAIBNI = "BP3DB_ALDETRA8"


	Public Const BP_PRODUCT_NAME_2013_LONG = "QUALEVIA AVA"

	Public Const BP_SEP_ITEM As Short = 158 '13 => 158
	Public Const BP_SEP_LV = "__"

	Public Const BECHWIN_INI_FILE_NAME = "AldeTra.INI"

	Public Const MDB_LICENSE = "LICENSE.BP3DB"
	Public Const MDB_PROJEKT = "PROJEKT.BP3DB"
	Public Const MDB_LBINHALT = "LBINHALT.BP3DB"
	Public Const MDB_ADRESSEN = "ADRESSEN.BP3DB"

	Public Const MDB_ADRESSEN16 = "adrdatei.mdb"

	Public Const MDB_ELKAT = "ELKAT.BP3DB"
	Public Const MDB_ELKAT_STRUK = "ELKAT_STRUK.BP3EL"
	Public Const MDB_DPOOL = "DPOOL.BP3DB"
	Public Const MDB_DATDRUCK = "DATDRUCK.BP3DB"
	Public Const MDB_DATSHOW = "DATSHOW.BP3DB"
	Public Const MDB_EXPORT = "EXPORT.BP3DB"
	Public Const MDB_IMPORT = "IMPORT.BP3DB"
	Public Const MDB_FORMEL = "FORMEL.BP3DB"
	Public Const MDB_ADR_STRUK = "ADRSTRUK.BP3DB"
	Public Const MDB_DRUCK_STRUK = "DRUCKSTRUK.BP3DB"
	Public Const MDB_PRO_STRUK = "PRJSTRUK.BP3DB"
	Public Const MDB_CAD = "CADCODE.BP3DB"
	Public Const MDB_GAEB = "GAEB_DB.BP3DB"
	Public Const MDB_BKB_IDX = "BKB_IDX.BP3DB"
	Public Const MDB_LBTEXTE = "LBTEXTE.BP3DB"
	Public Const MDB_LBKosAva = "LBKosAva.BP3DB"
	Public Const MDB_DATANORM = "DNINHALT.BP3DB"
	Public Const MDB_USER = "USER.BP3DB"
	Public Const MDB_USERSTRUKTUR = "USERSTRUK.BP3DB"
	Public Const MDB_USERBAK = "CIVCO.CIV"

	Public Const MDB_LV_STRUK = "LV.BP3LV"
	Public Const MDB_OBJ_STRUK = "OBJEKT.BP3OB"



	Public Const EXT_ADR = ".BP3AD"
	Public Const EXT_ADR16 = ".bad"

	Public Const EXT_LB = ".BP3LB"
	Public Const EXT_EK = ".BP3EK"
	Public Const EXT_EL = ".BP3EL"
	Public Const EXT_LV = ".BP3LV"
	Public Const EXT_RB = ".BP3RB"
	Public Const EXT_OB = ".BP3OB"
	Public Const EXT_KO = ".BP3KO"
	Public Const EXT_KS = ".BP3KS"
	Public Const EXT_SY = ".BP3DB"
	Public Const EXT_CH = ".BP3BR"
	Public Const EXT_VL = ".BP3VL"
	Public Const EXT_ATX = ".BP3AT"
	Public Const EXT_ETX = ".BP3ET"
	Public Const EXT_BAB = ".BP3AB"
	Public Const EXT_DTN = ".BP3DN"
	Public Const EXT_APE = ".BP3PE"
	Public Const EXT_EX = ".vor;"


	''' <summary>
	''' These are nCmdShow values for ShowWindow, from 0 to 10. Several names share a number,
	''' and SW_MAX equals SW_SHOWDEFAULT at 10.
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

	''' <summary>
	''' These belong to other families that also use the SW_ prefix. The bit flags are for
	''' ScrollWindowEx, and PARENTOPENING, PARENTCLOSING, OTHERZOOM and OTHERUNZOOM are
	''' WM_SHOWWINDOW status codes. Their numbers overlap with the show commands, so do not pass
	''' them to ShowWindow.
	''' </summary>
	Public Const SW_SCROLLCHILDREN As Long = &H1
	Public Const SW_PARENTOPENING As Long = 3
	Public Const SW_PARENTCLOSING As Long = 1
	Public Const SW_OTHERZOOM As Long = 2
	Public Const SW_OTHERUNZOOM As Long = 4
	Public Const SW_INVALIDATE As Long = &H2
	Public Const SW_ERASE As Long = &H4

	Public Const KEY_BOBBEL As Integer = 157

	''' <summary>
	''' Keine Modules / Projektmodule öffnen. 
	''' Nur Eingabemaske mit neuer Kalkulation öffnen.
	''' </summary>
	Public Const START_KPL_CREA_KPL_LB As Integer = 1100
	''' <summary>
	''' Start codes follow a pattern. The thousands digit picks the area (1 = KPL, 2 = RB, 3 =
	''' AVA, 4 = KM, 5 and 6 = project and other tasks), and the hundreds digit picks the
	''' action. For example, 1200 creates a KPL by DIN 276, and 3200 opens an existing LV in
	''' AVA.
	''' </summary>
	Public Const START_KPL_CREA_KPL_DIN276 As Integer = 1200
	Public Const START_KPL_CREA_KPL_ELE As Integer = 1300

	''' <summary>
	''' Keine Modules / Projektmodule öffnen. 
	''' Keine Eingabemaske.
	''' </summary>
	Public Const START_KPL_OPEN_EDIT_EXISTING_KPL As Integer = 1400


	''' <summary>
	''' Keine Modules / Projektmodule öffnen. 
	''' Keine Eingabemaske.
	''' </summary>
	Public Const START_KPL_PRINT_EXISTING_KPL As Integer = 1500

	''' <summary>
	''' Modules / Projektmodules Procedure Module öffnen.
	''' Keine Eingabemaske.
	''' </summary>
	Public Const START_KPL_CREA_LV_BY_KPL As Integer = 1600
	''' <summary>
	''' Keine Modules / Projektmodule öffnen. 
	''' Keine Eingabemaske.
	''' </summary>
	Public Const START_KPL As Integer = 1900

	Public Const START_RB_CREA_RB As Integer = 2100
	Public Const START_RB_OPEN_EDIT_EXISTING_RB As Integer = 2200
	Public Const START_RB_PRINT_EXISTING_RB As Integer = 2300
	Public Const START_RB_CREA_LV_BY_RB As Integer = 2400
	''' <summary>
	''' The x900 value starts the module with no specific action. New actions for an area fit
	''' into the free hundreds below it.
	''' </summary>
	Public Const START_RB As Integer = 2900

	'======= AVA 3000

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

	''' <summary>
	''' Modules / Projektmodules sind leer.
	''' Eingabemaske mit leerem neuen Projekt öffnen.
	''' </summary>
	Public Const START_PM_CREA_PROJEKT As Integer = 5100
	''' <summary>
	''' Modules / Projektmodules sind gefüllt.
	''' Hintergrund Projektstrukturen für Objekt, Zusatzobjekt öffnen.
	''' </summary>
	Public Const START_PM_OPEN_PROJEKT_EDIT_STRUCTURES As Integer = 5200


	Public Const START_STAMMTEXTE_OPEN_EDIT_LB As Integer = 5300

	''' <summary>
	''' Adressen After Start
	''' Neue Adresse erstellen
	''' Editieren bestehende Adresse
	''' </summary>
	Public Const START_ADR_OPEN_EDIT_ADR As Integer = 5400

	Public Const START_DOCU_OPEN_EDIT_TEXTE As Integer = 5500

	Public Const START_NOTIZ_REVIEW_TERMIN As Integer = 5600

	Public Const START_DESGEN_CREA_EDIT_DRUCKKOPF As Integer = 5700


	''' <summary>
	''' Notwendig Projekt im BECHPROJEKT geöffnet.
	''' </summary>
	Public Const START_AVA_PRINT_PROJEKTKOSTEN As Integer = 6100

	''' <summary>
	''' Summe Projektkosten aus einem Projektstart ins nächste Projektstart fortschreiben.
	''' </summary>
	Public Const START_PROJEKTKOSTENFORTSCHREIBUNG As Integer = 6200

	''' <summary>
	''' MenuIDs 
	''' In Abhängkeit der MenuID wird eine Übersetzung / Anzeige
	''' eingestellt.
	''' </summary>
	''' <param name="parAppID"></param>
	''' <param name="parAppKuerzel"></param>
	''' <param name="parAppLangtext"></param>
	Public Sub GetAppKuerzelUndLangtextByAppId(ByVal parAppID As Integer, ByRef parAppKuerzel As String, ByRef parAppLangtext As String)
		' Each branch sets both ByRef outputs, so callers never get back the values they
		' passed in. An unknown ID raises no error and returns two empty strings. -1 is
		' accepted as the start menu.
		Select Case parAppID
			Case enumAppID.BP_ADR
				' BP_ADR, BP_LB, BP_ELEKAT and BP_PRJHUT also return an empty short code. Code
				' that shows or keys on the short code must handle "".
				parAppKuerzel = ""
				parAppLangtext = Trt("Adressen")

			Case enumAppID.BP_AVA
				parAppKuerzel = "AVA"
				' The three texts are joined with vbNewLine, so the title is three lines, for
				' example "Ausschreibung", "Vergabe" and "Abrechnung" when untranslated. The
				' place that shows it must allow several lines. The same applies to
				' BP_EASYKALK.
				parAppLangtext = Trt("Ausschreibung") & vbNewLine & Trt("Vergabe") & vbNewLine & Trt("Abrechnung")

			Case enumAppID.BP_BRF
				parAppKuerzel = "OF"
				parAppLangtext = Trt("Dokumanager")

			Case enumAppID.BP_RAUM
				parAppKuerzel = "RB"
				parAppLangtext = Trt("Raumbuch")

			Case enumAppID.BP_LB
				parAppKuerzel = ""
				parAppLangtext = Trt("Stammtexte")

			Case enumAppID.BP_ELEKAT
				parAppKuerzel = ""
				parAppLangtext = Trt("Elementkatalog")


			Case enumAppID.BP_OBJ
				parAppKuerzel = "KM"
				parAppLangtext = Trt("Kostenmanagement")


			Case enumAppID.BP_PRJKW
				' BP_PRJKW returns the same short code "AVA" as BP_AVA, so the short code is
				' not unique. Distinguish modules by their ID, not by the code.
				parAppKuerzel = "AVA"
				parAppLangtext = Trt("Projektauswertung")


			Case enumAppID.BP_PRJHUT
				parAppKuerzel = ""
				parAppLangtext = Trt("Projektorganisation")


			Case enumAppID.BP_USERLIZ
				parAppKuerzel = "UV"
				parAppLangtext = Trt("Userverwaltung")

			Case enumAppID.BP_EASYKALK
				parAppKuerzel = "GU"
				parAppLangtext = Trt("Angebot") & vbNewLine &
								 Trt("Rechnung") & vbNewLine &
								 Trt("GU-Controlling")

			Case enumAppID.BP_KPL
				parAppKuerzel = "KP"
				parAppLangtext = Trt("Kostenplanung")

			' -1 is not a member of enumAppID. It stands for the start menu itself, so do not
			' add an enum member with the value -1.
			Case -1
				parAppKuerzel = ""
				parAppLangtext = Trt("Startmenü")


			' Defined IDs with no branch, such as BP_KOS, BP_ELE, BP_WOH and BP_GAE, also end
			' up here. Callers should treat an empty long text as "no title" rather than
			' expect a lookup failure.
			Case Else
				' FEHLER - fehlende oder fehlerhafte ID !!!
				parAppKuerzel = ""
				parAppLangtext = ""
		End Select
	End Sub

End Module
