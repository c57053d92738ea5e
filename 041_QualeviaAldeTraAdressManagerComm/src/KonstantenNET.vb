Imports System.Diagnostics.CodeAnalysis
Imports System.Runtime.InteropServices

Module KonstantenNET

	Public bImNetz As Boolean = False
	''' <summary>
	''' This is read once, on first access to any member of this module. A non-numeric entry makes
	''' Integer.Parse throw, which fails the module's initialization, and every later member access
	''' fails too.
	''' </summary>
	Public nTransKZ As Integer = Integer.Parse(ModBpIniNET.Calletra_Eintrag("Programm Version", "Sprache", "1"))

#Region "Konstanten win32api"
	''' <summary>
	''' These are declared Long to match the Long parameters of SetWindowPosAPI and the other
	''' Long-typed imports below. The IntPtr overload of SetWindowPos takes SetWindowPosFlags
	''' instead.
	''' </summary>
	Public Const SWP_NOACTIVATE As Long = &H10
	Public Const SWP_NOOWNERZORDER As Long = &H200
	Public Const SWP_NOMOVE As Long = &H2
	Public Const SWP_NOSIZE As Long = &H1
	Public Const SWP_SHOWWINDOW As Long = &H40

	Public Const SW_SHOWDEFAULT As Long = 10

	''' <summary>
	''' These are ReadOnly rather than Const because an IntPtr cannot be a constant. They are meant
	''' for the IntPtr overload of SetWindowPos.
	''' </summary>
	Public ReadOnly HWND_BOTTOM As New IntPtr(1)
	Public ReadOnly HWND_NOTOPMOST As New IntPtr(-2)
	Public ReadOnly HWND_TOP As New IntPtr(0)
	Public ReadOnly HWND_TOPMOST As New IntPtr(-1)

	''' <summary>
	''' The trailing &amp; makes this a Long literal, so the value is 65535 rather than a negative
	''' Integer.
	''' </summary>
	Public Const HWND_BROADCAST As Long = &HFFFF&
	Public Const HWND_DESKTOP As Long = &H0

	'RelationShip GetTopWindow, GetWindow
	Public Const GW_OWNER As Long = 4

	Public Const GW_CHILD As Long = 5

	Public Const GWL_HWNDPARENT As Long = (-8)

#End Region

#Region "API-Declarations(kernel32 & Co.)"
	'---------------------------------------Windows-Bibliotheksfunktionen
	'Deklarationen API-Funktionen
	'--------------------------------------------------------  user32.dll
	<DllImport("kernel32", EntryPoint:="GetTempFileNameA", ExactSpelling:=True, SetLastError:=True, CharSet:=CharSet.Ansi)>
	Public Function GetWinApiTempFileName(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszPath As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpPrefixString As String, wUnique As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpTempFileName As String) As Integer
	End Function

	''' <summary>
	''' nSize must not exceed the length of lpReturnedString, because the API writes up to that many
	''' characters into it. The return value is the number of characters copied, so callers cut the
	''' buffer to that length.
	''' </summary>
	<DllImport("kernel32", EntryPoint:="GetPrivateProfileStringA", ExactSpelling:=True, SetLastError:=True, CharSet:=CharSet.Ansi)>
	Public Function GetPrivateProfileString(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpApplicationName As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpKeyName As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpDefault As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpReturnedString As String, nSize As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpFileName As String) As Integer
	End Function

	''' <summary>
	''' These are the Ansi entry points, so any character not in the system code page is lost on the
	''' way in and out.
	''' </summary>
	<DllImport("kernel32", EntryPoint:="WritePrivateProfileStringA", ExactSpelling:=True, SetLastError:=True, CharSet:=CharSet.Ansi)>
	Public Function WritePrivateProfileString(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpApplicationName As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpKeyName As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpString As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpFileName As String) As Integer
	End Function

	<DllImport("user32", EntryPoint:="SetWindowPos", ExactSpelling:=True, SetLastError:=True, CharSet:=CharSet.Ansi)>
	Public Function SetWindowPos(hWnd As IntPtr, hWndInsertAfter As IntPtr,
							 X As Integer, Y As Integer, cx As Integer,
							 cy As Integer, uFlags As SetWindowPosFlags) As Boolean
	End Function

	''' <summary>
	''' This forwards to the same SetWindowPos entry point under a different name with Long
	''' parameters. Both declarations can exist because their names differ.
	''' </summary>
	Public Sub SetWindowPosAPI(hwnd As Long,
							ByVal hWndInsertAfter As Long,
							ByVal x As Long, ByVal y As Long,
							ByVal cx As Long, ByVal cy As Long,
							ByVal wFlags As Long)
		SetWindowPos(New IntPtr(hwnd), New IntPtr(hWndInsertAfter), CInt(x), CInt(y), CInt(cx), CInt(cy), CType(CUInt(wFlags), SetWindowPosFlags))
	End Sub

	<DllImport("user32", EntryPoint:="BringWindowToTop", ExactSpelling:=True, SetLastError:=True, CharSet:=CharSet.Ansi)>
	Private Function BringWindowToTopNative(hwnd As IntPtr) As Integer
	End Function

	Public Function BringWindowToTop(hwnd As Long) As Long
		Return BringWindowToTopNative(New IntPtr(hwnd))
	End Function

	<DllImport("user32", EntryPoint:="ShowWindow", ExactSpelling:=True, SetLastError:=True, CharSet:=CharSet.Ansi)>
	Private Function ShowWindowNative(hwnd As IntPtr, nCmdShow As Integer) As Integer
	End Function

	Public Function ShowWindow(hwnd As Long, nCmdShow As Long) As Long
		Return ShowWindowNative(New IntPtr(hwnd), CInt(nCmdShow))
	End Function

	<DllImport("user32", EntryPoint:="GetForegroundWindow", ExactSpelling:=True, SetLastError:=True, CharSet:=CharSet.Ansi)>
	Private Function GetForegroundWindowNative() As IntPtr
	End Function

	Public Function GetForegroundWindow() As Long
		Return GetForegroundWindowNative().ToInt64()
	End Function

	<DllImport("user32", EntryPoint:="SetFocus", ExactSpelling:=True, SetLastError:=True, CharSet:=CharSet.Ansi)>
	Private Function SetFocusNative(hwnd As IntPtr) As IntPtr
	End Function

	Public Function SetFocusApi(hwnd As Long) As Long
		Return SetFocusNative(New IntPtr(hwnd)).ToInt64()
	End Function

	<DllImport("user32", EntryPoint:="SetForegroundWindow", ExactSpelling:=True, SetLastError:=True, CharSet:=CharSet.Ansi)>
	Private Function SetForegroundWindowNative(hwnd As IntPtr) As Integer
	End Function

	Public Function SetForegroundWindow(hwnd As Long) As Long
		Return SetForegroundWindowNative(New IntPtr(hwnd))
	End Function

	<DllImport("user32", EntryPoint:="GetTopWindow", ExactSpelling:=True, SetLastError:=True, CharSet:=CharSet.Ansi)>
	Private Function GetTopWindowNative(hwnd As IntPtr) As IntPtr
	End Function

	Public Function GetTopWindow(hwnd As Long) As Long
		Return GetTopWindowNative(New IntPtr(hwnd)).ToInt64()
	End Function

	<DllImport("kernel32", EntryPoint:="GetDriveTypeA", ExactSpelling:=True, SetLastError:=True, CharSet:=CharSet.Ansi)>
	Public Function GetDriveType(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef [nDrive] As String) As Integer
	End Function

	<Flags()>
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
	''' These are the GetDriveType return codes. The attribute only silences an analyzer and does
	''' not change the values.
	''' </summary>
	<SuppressMessage("Microsoft.Self-Documenting", "S1135:switch-case")>
	Public Const DRIVE_CDROM As Short = 5
	<SuppressMessage("Microsoft.Self-Documenting", "S1135:switch-case")>
	Public Const DRIVE_FIXED As Short = 3
	<SuppressMessage("Microsoft.Self-Documenting", "S1135:switch-case")>
	Public Const DRIVE_RAMDISK As Short = 6
	<SuppressMessage("Microsoft.Self-Documenting", "S1135:switch-case")>
	Public Const DRIVE_REMOTE As Short = 4
	<SuppressMessage("Microsoft.Self-Documenting", "S1135:switch-case")>
	Public Const DRIVE_REMOVABLE As Short = 2

	Public Const PRITATOR_IMMO As Long = 3595
	Public Const KUNR_ZENVIVO As Long = 3811

	''' <summary>
	''' These values are implicit, counting up from 0. Inserting or reordering a member changes the
	''' number of every member after it.
	''' </summary>
	Public Enum bpButton As Integer
		bpCLOSE '0
		bpOK
		bpCANCEL
		bpABORT
		bpRETRY
		bpIGNORE
		bpYES
		bpNO
		bpNEU
	End Enum

	' BOUML_Package "Common Classes" 
	' BOUML_TAG_expanded "Common Classes" 
	' BOUML_TAG_class_kind "0" 
	''' <summary>
	''' klasse für die Standard-Namen der MDBs
	''' </summary>
	''' <remarks></remarks>
	Public Const BP_SUPERUSERNAME As String = "SUPERUSER" '***und ebenso im LB-Manager
	Public Const BP_SUPERGROUPNAME As String = "SUPERUSERS" '***


	''' <summary>
	''' Super-Leser-Gruppe für BP, kann leer sein.
	''' </summary>
	''' <remarks></remarks>
	Public Const BP_SUPERGROUPREADERS As String = "SUPERREADERS" '***

	''' <summary>
	''' die Application-ID für AVA, was sonst?
	''' </summary>
	Public Const BP_RPAIBNI As String = "BP3DB_ALDETRA8"

	''' <summary>
	''' der Produktname - kurz
	''' </summary>
	Public Const BP_PRODUCT_NAME_SHORT As String = "AldeTra"

	''' <summary>
	''' der Produktname - lang
	''' </summary>
	Public Const BP_PRODUCT_NAME_LONG As String = "QUALEVIA AldeTra"

	''' <summary>
	''' Separatorzeichen für Listenviews
	''' </summary>
	''' <remarks></remarks>
	Public Const BP_SEP_ITEM As Int16 = 158
	''' <summary>
	''' BP_SEP_ITEM is an Int16 code, not a Char, so callers must convert it before joining strings.
	''' BP_SEP_LV is a two-character string separator.
	''' </summary>
	Public Const BP_SEP_LV As String = "__"

#End Region

#Region "Konstanten WIN.INI"
	Public Const CALLETRA_INI_FILE_NAME As String = "AldeTra.INI"
#End Region

#Region "Konstanten Liste Datenbanken"
	Public Const MDB_LICENSE As String = "LICENSE.BP3DB"
	Public Const MDB_PROJEKT As String = "PROJEKT.BP3DB"
	Public Const MDB_LBINHALT As String = "LBINHALT.BP3DB"
	Public Const MDB_ADRESSEN As String = "ADRESSEN.BP3DB"
	Public Const MDB_ADRESSEN16 As String = "adrdatei.mdb" 'Nur zur Konvertierung.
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
	''' These flags belong to other window APIs than ShowWindow. Several of them share numbers with
	''' the SW_SHOW values above, so do not mix the two groups.
	''' </summary>
	Public Const SW_SCROLLCHILDREN As Long = &H1
	Public Const SW_PARENTOPENING As Long = &H3
	Public Const SW_PARENTCLOSING As Long = &H1
	Public Const SW_OTHERZOOM As Long = 2
	Public Const SW_OTHERUNZOOM As Long = 4
	Public Const SW_INVALIDATE As Long = &H2
	Public Const SW_ERASE As Long = &H4
	Public Const KEY_BOBBEL As Integer = 157

	''' <summary>
	''' The values are explicit, so members can be reordered safely. The numbers 9, 10 and 21 to 98
	''' are unassigned.
	''' </summary>
	Public Enum bp_Zip_KZ As Integer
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
	''' The values are explicit and have gaps, so do not read the numbering as a count of
	''' applications.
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
	End Enum

End Module
