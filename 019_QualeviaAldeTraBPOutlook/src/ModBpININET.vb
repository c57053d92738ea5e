' Reads and writes settings in the AldeTra.INI profile file through Win32 profile calls, and adds
' helpers for temp file names, form bounds, umlaut replacement and length-safe substrings.
' WinPfad, LizPfad4USER and bIsNewVers all read the same file, either directly or through
' Calletra_Eintrag, which writes missing defaults back through Calletra_Schreiben.
' BuildSettingsStringOfForm and LoadSettingStringToForm share one semicolon-separated format. The
' module's own Left and Right clip the length instead of throwing.
Imports System.IO
Imports Qualevia.Allgemein.DB

Public Module ModBpIniNET

	''' <summary>
	''' Reads a key from AldeTra.INI. A missing key gets the default written back and returned.
	''' With an empty default nothing is written and "" comes back. "" is also returned after an
	''' exception, which only shows a message box.
	''' </summary>
	Public Function Calletra_Eintrag(ByRef sAppGruppenname As String, ByRef sAppKey As String, vSetDefault As Object) As String

		Dim sRueck As String = ""  'Kein Eintrag vorhanden

		Try

			' A bare file name is looked up by the profile API in the Windows directory, not the
			' working directory.
			Dim sPath As String = "AldeTra.INI"
			Dim sMem As String = New String(vbNullChar, 2000)
			' The marker is passed as the API's default, so it comes back only when the section or
			' key is missing.
			Dim sKeyNotFound As String = "Entry Not Found"
			Dim nLen As Integer
			'Nachtrag 25.8.97 Unter Win95 schnellerer Aufruf
			'  GetPrivatePorfileString.
			Dim iRet As Integer = KonstantenNET.GetPrivateProfileString(sAppGruppenname, sAppKey, sKeyNotFound, sMem, Len(sMem), sPath)

			'Den Eintrag fertig jetzt erledigen
			'jetzt auswerten
			If (iRet = 0) Or (Left(sMem, iRet) = "Entry Not Found") Then
				'Bedeutet, dass in Param2 NICHT geliefert wurde was er soll 
				'muss Default Wert festgelegt werden

				If vSetDefault.ToString <> "" Then
					' An entry that exists but is empty also returns 0, so it is treated as
					' missing and overwritten with the default.
					sRueck = vSetDefault.ToString
					nLen = Calletra_Schreiben(sAppGruppenname, sAppKey, vSetDefault)
				Else
					'Nichts eintragen ! Mit Leerstring r = "" zurückkehren
					sRueck = ""
				End If

			Else
				' iRet is the number of characters the API copied, so this drops the null padding;
				' values longer than the 2000-character buffer arrive cut short.
				sMem = Left(sMem, iRet)
				sRueck = sMem
			End If

		Catch ex As Exception
			MsgBox("ModBpININET.Calletra_Eintrag -> Exception: " & ex.Message)
		End Try

		Return sRueck

	End Function

	Public Function Calletra_Schreiben(ByRef sAppGruppenname As String, ByRef sAppKey As String, vToSet As Object) As Integer

		Dim iRetWr As Integer = 0
		Dim sText As String
		Dim sPath As String

		Try

			sPath = "AldeTra.INI"
			' Nothing returns 0 without touching the file; otherwise the API's result is returned,
			' which is nonzero on success.
			If vToSet Is Nothing Then Return iRetWr
			sText = vToSet.ToString
			iRetWr = KonstantenNET.WritePrivateProfileString(sAppGruppenname, sAppKey, sText, sPath)

		Catch ex As Exception
			MsgBox("ModBpININET.Calletra_Schreiben -> Exception: " & ex.Message)
		End Try

		Return iRetWr

	End Function

	Public Function TextStringToByteArray(ByRef str As String) As Byte()

		' Uses the platform default encoding, so characters outside it do not round-trip.
		Return System.Text.Encoding.Default.GetBytes(str)

	End Function

	''' <summary>
	''' Returns the directory stored under the key in [Datei Verzeichnisse] with a trailing "\"
	''' ensured, e.g. "C:\Daten" gives "C:\Daten\" while "D:" stays "D:"; a missing or empty entry
	''' returns "".
	''' </summary>
	Public Function WinPfad(ByRef sKennung As String, Optional ByRef bNoMsgIfNotFound As Boolean = False) As String

		Dim sPath As String
		Dim sGrupp As String
		Dim sKey As String
		Dim snTot As String
		Dim sNotF As String
		Dim lret As Integer
		Dim sRet As String = ""

		On Error Resume Next
		'STRING ERSTELLEN
		sPath = "AldeTra.INI"
		sGrupp = "Datei Verzeichnisse"
		sKey = Trim(sKennung)
		snTot = New String(vbNullChar, 255)
		sNotF = "Entry Not Found"

		lret = KonstantenNET.GetPrivateProfileString(sGrupp, sKey, sNotF, snTot, Len(snTot), sPath)
		' Only the not-found marker counts as missing here. An empty entry comes back as "".
		If Left(snTot, lret) = "Entry Not Found" Then
			If Not bNoMsgIfNotFound Then
				MsgBox("Eintrag '" & sKey & "'=.. oder Gruppe [" & sGrupp & "] oder Datei '" & sPath & "' Nicht gefunden !", MsgBoxStyle.Critical, "INSTALLATIONS-FEHLER")
			End If
		ElseIf lret > 0 Then
			snTot = Left(snTot, lret)
			'Jetzt noch den evtl. FEHLENDEN "\"  ":" anhaengen
			If Right(snTot, 1) <> ":" And Right(snTot, 1) <> "\" Then
				snTot = snTot & "\"
			End If

			' The network flag is only ever set here, never cleared; a drive type of 4, a "\\"
			' prefix or any nonempty [SYS] Netz entry sets it.
			If (Not KonstantenNET.bImNetz) Then
				If (KonstantenNET.GetDriveType(Left(snTot, 2)) = 4) Or (Left(snTot, 2) = "\\") Then
					KonstantenNET.bImNetz = True
				Else

					If Calletra_Eintrag("SYS", "Netz", "") <> "" Then
						KonstantenNET.bImNetz = True
					End If
				End If
			End If
			sRet = snTot
		End If

		Return sRet

	End Function

	Public Function GetTempFileName(Optional ByVal sTeilName4Sql As String = "") As String

		Return sGetTempFileName(False, sTeilName4Sql)

	End Function

	Public Function sGetTempFileName(Optional ByVal parDontUseWrapper As Boolean = False, Optional ByVal parTeilName4Sql As String = "") As String

		Dim myTempPath As String = New String(vbNullChar, 255)
		Dim tmp_ As String = Environ("tmp") 'API macht durch Leer String Fehler

		KonstantenNET.GetWinApiTempFileName(tmp_, "~Bec", 0, myTempPath)
		' The name comes back null-terminated in the 255-character buffer, so it is cut at the
		' first null.
		If InStr(myTempPath, vbNullChar) > 0 Then
			myTempPath = Left(myTempPath, InStr(myTempPath, vbNullChar) - 1)
		End If

		' In DB modes above 1, the file the API gave is deleted and a name under %tmp% is built
		' instead: "~Bec", a 12-digit yyMMddHHmmss stamp, then the part name or a random number of
		' up to five digits, then ".tmp".
		If (BPDBEngine.GETDBMode() > 1) And (Not parDontUseWrapper) Then
			If IO.File.Exists(myTempPath) Then IO.File.Delete(myTempPath)

			Randomize()
			myTempPath = Environ("tmp") 'API macht durch Leer String Fehler
			If Right(myTempPath, 1) <> "\" Then myTempPath = myTempPath & "\"
			myTempPath = myTempPath & "~Bec" & Format(Now, "yyMMddHHmmss")
			If parTeilName4Sql <> "" Then
				myTempPath = myTempPath & parTeilName4Sql & ".tmp"
			Else
				myTempPath = myTempPath & Format(Rnd() * 10000, "#####") & ".tmp"
			End If

		End If

		Return myTempPath

	End Function

	Public Function IsVisibleOnAnyScreen(ByVal Rect As Rectangle) As Boolean

		' WorkingArea leaves out taskbars; an overlap of one pixel with any screen is enough.
		For Each Screen As Screen In System.Windows.Forms.Screen.AllScreens

			If Screen.WorkingArea.IntersectsWith(Rect) Then

				Return True

			End If

		Next

		Return False

	End Function

	Public Function BuildSettingsStringOfForm(ByVal parForm As Form) As String

		Dim myRetVal As String

		If parForm.WindowState = FormWindowState.Maximized Then

			' RestoreBounds gives the normal-state size, e.g. "100;50;800;600;maximized", so
			' reloading restores that size before maximizing.
			myRetVal = parForm.RestoreBounds.Left & ";" & parForm.RestoreBounds.Top & ";" & parForm.RestoreBounds.Width & ";" & parForm.RestoreBounds.Height & ";" & "maximized"

		Else

			myRetVal = parForm.Left & ";" & parForm.Top & ";" & parForm.Width & ";" & parForm.Height

		End If

		Return myRetVal

	End Function

	Public Sub LoadSettingStringToForm(ByVal parForm As Form, ByVal parStr As String)

		' With a debugger attached, errors are raised; otherwise a value that fails to parse
		' leaves that variable at 0 and the remaining lines still run.
		If Not (IsDesignNET()) Then On Error Resume Next

		Dim myStr As String = parStr

		If (myStr.Contains(";")) Then

			Dim mySplit = myStr.Split(";"c)

			' Fewer than four parts change nothing; only exactly five parts can maximize, so six
			' or more set the bounds only.
			If (mySplit.Length >= 4) Then

				Dim myLeft As Integer = Integer.Parse(mySplit(0))
				Dim myTop As Integer = Integer.Parse(mySplit(1))
				Dim myWidth As Integer = Integer.Parse(mySplit(2))
				Dim myHeight As Integer = Integer.Parse(mySplit(3))

				Dim myRect As New Rectangle(myLeft, myTop, myWidth, myHeight)

				If (IsVisibleOnAnyScreen(myRect)) Then
					' Restore the window to the position in the ini file only if the position is visible on at least one screen
					parForm.Left = myLeft
					parForm.Top = myTop
					parForm.Width = myWidth
					parForm.Height = myHeight
				End If


				' The form is maximized after the bounds are set, so the stored bounds become its
				' restore size. An empty fifth value does not maximize.
				If (mySplit.Length = 5) AndAlso mySplit(4).Trim() <> "" Then
					parForm.WindowState = FormWindowState.Maximized
				End If


			End If

		End If

	End Sub

	''' <summary>
	''' Each umlaut becomes two letters and ß becomes "ss", e.g. "Größe Übung" gives "Groesse
	''' Uebung"; the flag shows the text before and after in message boxes.
	''' </summary>
	Public Function ReplaceUmlaute(ByVal parStrOriginal As String, ByVal parDoMsgBoxForDebug As Boolean) As String

		Dim myStr As String = parStrOriginal

		If (parDoMsgBoxForDebug) Then MsgBox(myStr)

		If (myStr.Contains("Ü")) Then myStr = myStr.Replace("Ü", "Ue")
		If (myStr.Contains("ü")) Then myStr = myStr.Replace("ü", "ue")
		If (myStr.Contains("Ä")) Then myStr = myStr.Replace("Ä", "Ae")
		If (myStr.Contains("ä")) Then myStr = myStr.Replace("ä", "ae")
		If (myStr.Contains("Ö")) Then myStr = myStr.Replace("Ö", "Oe")
		If (myStr.Contains("ö")) Then myStr = myStr.Replace("ö", "oe")
		If (myStr.Contains("ß")) Then myStr = myStr.Replace("ß", "ss")

		If (parDoMsgBoxForDebug) Then MsgBox(myStr)

		Return myStr

	End Function

	Public Function LizPfad4USER(Optional ByVal bInitStatic As Boolean = False) As String

		' Static keeps the resolved path across calls, so the INI is read once until bInitStatic
		' clears it.
		Static sLizPath4User As String = ""
		Dim sDir As String = ""

		If bInitStatic Then sLizPath4User = ""
		If sLizPath4User = "" Then
			sLizPath4User = WinPfad("LIZENZ")
			' An existing LIZENZ_A directory overrides the LIZENZ path, e.g. "D:\Liz" becomes
			' "D:\Liz\" if that folder exists.
			sDir = Calletra_Eintrag("Datei Verzeichnisse", "LIZENZ_A", "")
			'Liz in eigenem Verzeichnis ?
			If sDir <> "" Then
				If Right(sDir, 1) <> "\" And Right(sDir, 1) <> ":" Then
					sDir = sDir & "\"
				End If
				'Gibt es das Verzeichnis ?
				If Directory.Exists(sDir) Then
					sLizPath4User = sDir
				End If

			End If
		End If


		Return sLizPath4User

	End Function

	Public Function Left(ByVal sText As String, ByVal nLen As Integer) As String
		' usage: Left("ABC", 2)
		Try
			If sText IsNot Nothing Then
				' Left("ABC", 5) gives "ABC"; a negative length throws inside Substring and yields
				' "".
				If nLen > sText.Length Then nLen = sText.Length
				Return sText.Substring(0, nLen)
			Else
				Return ""
			End If
		Catch
			Return ""
		End Try
	End Function

	Public Function Right(ByVal sText As String, ByVal nLen As Integer) As String
		' usage: Right("ABC", 2)
		Try
			If sText IsNot Nothing Then
				If nLen > sText.Length Then
					nLen = sText.Length
				End If
				' Right("ABC", 5) gives "ABC"; a negative length puts the start past the end and
				' yields "".
				Return sText.Substring(sText.Length - nLen)
			Else
				Return ""
			End If
		Catch
			Return ""
		End Try
	End Function

	''' <summary>
	''' Caches INTERN/TestVers: "" means not read yet, "NO_TESTVERS" means read and empty, so an
	''' empty INI value is not read again.
	''' </summary>
	Private s_sInternTestVers As String

	''' <summary>
	''' An empty argument returns True; otherwise True only on an exact match, e.g. INI "B2" with
	''' "B2" gives True and with "B3" gives False.
	''' </summary>
	Public Function bIsNewVers(Optional ByVal sInternTestVers_Wanted As String = "", Optional bSetGlobaleVari As Boolean = False) As Boolean

		Dim sGlobVersExtrakt As String
		Dim myRetVal As Boolean

		If sInternTestVers_Wanted = "" Then
			myRetVal = True
		Else
			If (s_sInternTestVers <> "") Then
				If (s_sInternTestVers = "NO_TESTVERS") Then
					sGlobVersExtrakt = ""
				Else
					sGlobVersExtrakt = s_sInternTestVers
				End If
			Else
				'Get The TestVers aus der INI
				sGlobVersExtrakt = Calletra_Eintrag("INTERN", "TestVers", "")
			End If
			If sGlobVersExtrakt = sInternTestVers_Wanted Then
				myRetVal = True
			End If
			s_sInternTestVers = sGlobVersExtrakt
			If (s_sInternTestVers = "") Then
				s_sInternTestVers = "NO_TESTVERS"
			End If
		End If

		Return myRetVal

	End Function

End Module
