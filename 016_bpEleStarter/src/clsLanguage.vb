' Translates the visible texts of a Windows Forms user interface into the language chosen in the
' program settings. TransForm handles the form caption and the form's context menu, then hands
' each top-level control to TransControl. TransControl recurses through child controls, menu
' strips, tool strips, status strips and context menus. Every string ends in Translate, which
' first asks a late-bound COM translation server and then looks the normalized text up in two
' tables of a language database, using the column that matches the language code. Texts found in
' neither table are saved as new rows, and both TransForm and Translate may redirect the shared
' database path to LANGUAGE2.BP3DB.
Option Explicit On


Imports bpCoreLib
Public Class clsLanguage

    ''' <summary>
    ''' Created on the first Translate call that needs it and reused afterwards;
    ''' ReleaseVB6TranslateServer frees it and sets it back to Nothing.
    ''' </summary>
    Dim objVB6TranslateServer As Object = Nothing  ''Object = Übersetzungsserver
    ''' <summary>
    ''' Language code from the settings: "1" leaves texts unchanged, and "2", "3" and "4" select the
    ''' columns Uebersetzt2, Uebersetzt3 and Uebersetzt4.
    ''' </summary>
    Dim sTransKZ As String  '' aktuelle Flag übersetzungs-Kz
    ''' <summary>
    ''' Compared with "YES" ignoring case; the constructor fills it from the settings only when
    ''' bIstEntwicklungNET returns True, otherwise it stays "".
    ''' </summary>
    Dim sAlwaysAddTextToLanguageDB As String  '' Flag wird nur gebraucht, falls die Abfrage in Entwicklungs-Umgebng NET abläuft
    ''' <summary>
    ''' Full path of the language database, shared by every lookup; TransForm and Translate may
    ''' switch it to LANGUAGE2.BP3DB.
    ''' </summary>
    Dim sLanguageDBName As String
    ''' <summary>
    ''' File name of the running executable; it is passed to the COM server and stored with each
    ''' newly saved row.
    ''' </summary>
    Dim sAppName As String
    ''' <summary>
    ''' Cached result of sTransKZ = "1", so the check is not repeated on every call.
    ''' </summary>
    Dim bTransKZis1 As Boolean
    ''' <summary>
    ''' When True, Translate does no lookup and works as if the code were "1"; it is reset to False
    ''' when LANGUAGE2.BP3DB is found.
    ''' </summary>
    Dim bLanguageDBNotFound As Boolean

    Private Sub ConnectTheFormDragDropHandles(ByVal parForm As Object)
    End Sub

    Private Sub ConnectTheControlItemHandlesForDrop(ByVal parRibbonItem As Object)
    End Sub

    '' calls Translate for Text and Tooltip of a Form and all Controls on the Form including ToolBars, contextMenus
    Public Function TransForm(ByVal parForm As Windows.Forms.Form, Optional ByVal parC1Ribbon As Object = Nothing) As Boolean
        Dim bReturn As Boolean = True
        Dim bHLangkennung As Boolean = False
        Dim mContextMenuStrip As ContextMenuStrip = Nothing
        Dim iToolStripItem As ToolStripItem = Nothing
        Dim objEnum As IEnumerator
        Dim sProgrammVersion As String
        Dim bsytem As Boolean

        ''  LANGUAGE.BP3DB to LANGUAGE2.BP3DB
        If sLanguageDBName.ToUpper.EndsWith("LANGUAGE.BP3DB".ToUpper) Then
            sProgrammVersion = "SYSTEM"
            bsytem = False
            If FunktionenNET.UexistNet(ModBpIniNET.WinPfad(sProgrammVersion, bsytem) & "LANGUAGE2.BP3DB", False, False) Then
                sProgrammVersion = "SYSTEM"
                bsytem = False
                sLanguageDBName = ModBpIniNET.WinPfad(sProgrammVersion, bsytem) & "LANGUAGE2.BP3DB"
                bLanguageDBNotFound = False
            End If
        End If

        ' bHLangkennung stays False here, so the form is left unchanged whenever the code is "1"
        ' or the database was marked as not found; the function returns True on every path.
        If (bTransKZis1 = True Or bLanguageDBNotFound = True) And Not bHLangkennung Then
            Return bReturn
        End If

        ' The form name is passed as context, and True makes Translate search the Beschriftung
        ' table before the Ausgaben table.
        parForm.Text = Me.Translate(parForm.Text, True, parForm.Name, True)

        ' The form's own context menu is handled here because the loop below only reaches
        ' controls.
        mContextMenuStrip = parForm.ContextMenuStrip
        If mContextMenuStrip IsNot Nothing Then
            objEnum = mContextMenuStrip.Items.GetEnumerator
            Do While objEnum.MoveNext
                iToolStripItem = CType(objEnum.Current, ToolStripItem)
                ' This is an exact type comparison, so separators and classes derived from
                ' ToolStripMenuItem are skipped.
                If iToolStripItem.GetType Is GetType(ToolStripMenuItem) Then
                    Me.TransToolStripMenuItem(CType(iToolStripItem, ToolStripMenuItem), parForm.Name)
                End If
            Loop
        End If

        Dim iControl As System.Windows.Forms.Control
        ' Only top-level controls are visited here; TransControl reaches the nested ones by
        ' recursion.
        For Each iControl In parForm.Controls
            Me.TransControl(iControl, parForm.Name)
        Next
            Return bReturn
    End Function

    Private Sub TransControl(ByVal parControl As System.Windows.Forms.Control, ByVal parFormName As String)
        ' Any exception is swallowed. A failure stops the rest of this control's work, including
        ' its children, menus and strips, but sibling controls are still handled.
        Try
            parControl.Text = Me.Translate(parControl.Text, True, parFormName, True)
            Dim mContextMenuItem As System.Reflection.PropertyInfo


            Dim iControl As Windows.Forms.Control
            ' Depth-first recursion: children are translated before this control's own menu and
            ' strip items.
            For Each iControl In parControl.Controls
                TransControl(iControl, parFormName)
            Next

            ' The exact type check means controls derived from MenuStrip do not enter this branch.
            If parControl.GetType Is GetType(Windows.Forms.MenuStrip) Then
                Dim iToolStripMenuItem As Windows.Forms.ToolStripItem
                ' Only ToolStripMenuItem entries are translated; other item types are skipped.
                For Each iToolStripMenuItem In CType(parControl, Windows.Forms.MenuStrip).Items
                    If TypeOf iToolStripMenuItem Is ToolStripMenuItem Then
                        TransToolStripMenuItem(CType(iToolStripMenuItem, ToolStripMenuItem), parFormName)
                    End If
                Next
            End If

            ' The property is found by reflection, and GetValue yields the attached strip or
            ' Nothing.
            mContextMenuItem = parControl.GetType.GetProperty("ContextMenuStrip")
            If mContextMenuItem IsNot Nothing Then
                Dim mContextMenuStrip As ContextMenuStrip
                mContextMenuStrip = CType(mContextMenuItem.GetValue(parControl, Nothing), ContextMenuStrip)
                If mContextMenuStrip IsNot Nothing Then
                    Dim iToolStripItm As ToolStripItem
                    For Each iToolStripItm In mContextMenuStrip.Items
                        If iToolStripItm.GetType Is GetType(ToolStripMenuItem) Then
                            Me.TransToolStripMenuItem(CType(iToolStripItm, ToolStripMenuItem), parFormName)
                        End If
                    Next
                End If
            End If

            ' The exact type check keeps MenuStrip and StatusStrip, both derived from ToolStrip,
            ' out of this branch, so their items are not translated twice. Items here get both
            ' Text and ToolTipText translated.
            If parControl.GetType Is GetType(Windows.Forms.ToolStrip) Then
                Dim iToolStripItem As Windows.Forms.ToolStripItem
                For Each iToolStripItem In CType(parControl, Windows.Forms.ToolStrip).Items
                    TransToolStripItem(iToolStripItem, parFormName)
                Next
            End If

            If parControl.GetType Is GetType(Windows.Forms.StatusStrip) Then

                Dim iToolStripItem As Windows.Forms.ToolStripItem
                ' The cast to ToolStrip is valid because StatusStrip derives from ToolStrip; the
                ' items get the same Text and ToolTipText treatment as above.
                For Each iToolStripItem In CType(parControl, Windows.Forms.ToolStrip).Items
                    TransToolStripItem(iToolStripItem, parFormName)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Translates only Text, not ToolTipText, then recurses into DropDownItems so submenus of any
    ''' depth are covered. Only exact ToolStripMenuItem children are visited.
    ''' </summary>
    Private Sub TransToolStripMenuItem(ByVal parToolStripMenuItem As Windows.Forms.ToolStripMenuItem, ByVal parFormName As String)
        Dim ToolStripMenuItem As Windows.Forms.ToolStripMenuItem
        Dim iToolStripItem As Windows.Forms.ToolStripItem
        parToolStripMenuItem.Text = Me.Translate(parToolStripMenuItem.Text, True, parFormName, True)
        For Each iToolStripItem In parToolStripMenuItem.DropDownItems
            If iToolStripItem.GetType Is GetType(Windows.Forms.ToolStripMenuItem) Then
                ToolStripMenuItem = CType(iToolStripItem, Windows.Forms.ToolStripMenuItem)
                Me.TransToolStripMenuItem(ToolStripMenuItem, parFormName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Used for tool strip and status strip items; drop-down children of these items are not
    ''' visited.
    ''' </summary>
    Private Sub TransToolStripItem(ByVal parToolStripItem As Windows.Forms.ToolStripItem, ByVal parFormName As String)
        parToolStripItem.Text = Me.Translate(parToolStripItem.Text, True, parFormName, True)
        parToolStripItem.ToolTipText = Me.Translate(parToolStripItem.ToolTipText, True, parFormName, True)
    End Sub

    ''translate with no SearchTabBeschriftung
    Const mParFirstSearchTabBeschriftung As Boolean = False
    Const mParFormName As String = ""
    Const mParDotNetControl As Boolean = True

    ''' <summary>
    ''' Shortcut for texts produced in code rather than control captions; a text missing from both
    ''' tables is stored as an Ausgaben row without a form name.
    ''' </summary>
    Public Function Trt(ByVal parOriginal As String) As String
        Return Translate(parOriginal, mParFirstSearchTabBeschriftung, mParFormName, mParDotNetControl)
    End Function

    ''' <summary>
    '''  übersetzung eines Original-Namens
    ''' </summary>
    ''' <param name="parOriginalString"></param>
    ''' <param name="parFirstSearchTabBeschriftung">Info für Suchoption: true = erst in TabBeschriftung dann in TabAusgabe suchen; false = umgekehrt</param>
    ''' <param name="parFormName">FormName und falls verfügbar ControlName; Name kann der Neuanlage der TabBeschriftung/TabAusgabe dienen</param>
    ''' <param name="parDotNetControl">Info für Übersetzung des Names in Benutzersprache: true = übersetzter Text Pfad; false = übersetzung soll ohne Pfad gebildet werden</param>
    ''' <returns>übersetzter Name. falls keine Übersetzung ausgeführt wird, soll der parOriginalString als Function-Ergebnis zurückgegeben werden</returns>
    ''' <remarks>not threadsafe</remarks>
    Protected Function Translate(ByVal parOriginalString As String, ByVal parFirstSearchTabBeschriftung As Boolean, ByVal parFormName As String, ByVal parDotNetControl As Boolean) As String

        ' A Static local keeps its value across calls on this instance. After one failed creation
        ' of the COM server, creation is never tried again for this instance, and lookups go
        ' straight to the database.
        Static bVB6ServerProblem As Boolean = False

        Dim bAlwaysAddTextToLanguageDB As Boolean = False
        Dim iErr As Exception
        ''Begin Sub-Function mit Original als Obergabe parameter
        Dim sOriginal As String
        Dim sUeberstetzt As String
        Dim bBlankLeft As Boolean
        Dim bBlankRight As Boolean
        Dim bColonRight As Boolean
        Dim bExklamationMark As Boolean
        Dim sSearchText As String
        Dim iLanguageTab As cBaseAusgaben
        Dim iLanguageBeschriftungTab As cBaseBeschriftung
        ''end Sub-Function mit Original als Übernahme parameter

        Dim sSearch As String = ""


        ' Needs sAlwaysAddTextToLanguageDB to be non-Nothing; the constructor sets it to "" before
        ' it may be read from the settings.
        bAlwaysAddTextToLanguageDB = IIf(sAlwaysAddTextToLanguageDB.ToUpper = "YES", True, False)

        ' With code "1" and no recording wanted, the input comes back untouched, even when it is
        ' Nothing.
        If bTransKZis1 = True And bAlwaysAddTextToLanguageDB = False Then
            Return (parOriginalString)
        End If


        '' Rueckgabe use VB6Server, falls gefunden
        If objVB6TranslateServer Is Nothing Then
            If bVB6ServerProblem = False Then
                Try
                    ' Late-bound creation by ProgID throws when the class is not registered; the
                    ' Catch records that in the Static flag.
                    objVB6TranslateServer = CreateObject("bp_Translate.cls_Trans")
                    bVB6ServerProblem = False
                Catch iErr
                    bVB6ServerProblem = True
                End Try
            End If
        End If

        If objVB6TranslateServer IsNot Nothing Then
            ' Nothing and empty input return "" before the server is called.
            If parOriginalString Is Nothing Then Return ""
            If parOriginalString = "" Then Return ("")
            If bTransKZis1 = True And bAlwaysAddTextToLanguageDB = False Then Return (parOriginalString)
            '----------------------NET Variable

            Dim sDeuts As String = ""
            ' A late-bound call with the second argument omitted. A non-empty answer is returned
            ' at once; Nothing or "" falls through to the database lookup.
            sDeuts = objVB6TranslateServer.GetTrt(parOriginalString, , sAppName, False)
            If sDeuts IsNot Nothing Then
                If sDeuts <> "" Then
                    Return (sDeuts)
                End If
            End If
        End If

        ''  LANGUAGE.BP3DB to LANGUAGE2.BP3DB
        If sLanguageDBName.ToUpper.EndsWith("LANGUAGE.BP3DB".ToUpper) Then
            Dim sProgrammVersion As String = "SYSTEM"
            Dim bsytem As Boolean = False
            If FunktionenNET.UexistNet(ModBpIniNET.WinPfad(sProgrammVersion, bsytem) & "LANGUAGE2.BP3DB", False, False) Then
                sProgrammVersion = "SYSTEM"
                bsytem = False
                sLanguageDBName = ModBpIniNET.WinPfad(sProgrammVersion, bsytem) & "LANGUAGE2.BP3DB"
                bLanguageDBNotFound = False
            End If
        End If

        ' This branch is reached with code "1" only when recording is on, or when the database was
        ' marked as not found. It never translates; at most it records the text, then returns the
        ' original.
        If (bTransKZis1 = True Or bLanguageDBNotFound) Then
            If parOriginalString Is Nothing Then
                Return ("")
            Else
                ''arbeit jetzt mit dem Sub-Function mit Original als Übernahme parameter
                If sAlwaysAddTextToLanguageDB.ToUpper = "YES" Then
                    ' The ByRef flags are filled here but not used in this branch; only the
                    ' normalized search text is needed to record the row.
                    sSearchText = GetCopyOfBearbeitetesOriginalForSearchInDB(parOriginalString, bBlankLeft, bBlankRight, bColonRight, bExklamationMark)
                    iLanguageTab = New cBaseAusgaben
                    iLanguageTab.FullDatabaseName = sLanguageDBName
                    iLanguageTab.Original = sSearchText
                    iLanguageBeschriftungTab = New cBaseBeschriftung
                    iLanguageBeschriftungTab.FullDatabaseName = sLanguageDBName
                    iLanguageBeschriftungTab.Original = sSearchText

                    If parFirstSearchTabBeschriftung Then ''first Search Beschriftung, then Ausgaben
                        ' A row is written only when the text is in neither table; the
                        ' Beschriftung row carries the form name and the Ausgaben row below does
                        ' not.
                        If iLanguageBeschriftungTab.Exist <= 0 And iLanguageTab.Exist <= 0 Then
                            iLanguageBeschriftungTab.ApplicationName = sAppName
                            iLanguageBeschriftungTab.FormName = parFormName
                            iLanguageBeschriftungTab.Aktualisierung = Now()
                            iLanguageBeschriftungTab.Speichern()
                        End If
                    Else
                        If iLanguageTab.Exist <= 0 And iLanguageBeschriftungTab.Exist <= 0 Then
                            iLanguageTab.ApplicationName = sAppName
                            iLanguageTab.Aktualisierung = Now()
                            iLanguageTab.Speichern()
                        End If
                    End If
                End If
                ''raus aus dem Sub-Function mit Original als Übernahme parameter
                Return (parOriginalString)
            End If
        End If

        ''Sub-Function mit Original als obergabe parameter
        If parOriginalString Is Nothing Then
            Return ("")
        End If
        ' sUeberstetzt starts as the input, so any failed lookup returns the original text
        ' unchanged.
        sOriginal = parOriginalString
        sUeberstetzt = sOriginal
        REM übersetzte Parameter

        sSearchText = GetCopyOfBearbeitetesOriginalForSearchInDB(sOriginal, bBlankLeft, bBlankRight, bColonRight, bExklamationMark)

        ''übersetzung klappt nur über string, variante nicht
        iLanguageTab = New cBaseAusgaben
        iLanguageTab.FullDatabaseName = sLanguageDBName
        iLanguageTab.Original = sSearchText

        iLanguageBeschriftungTab = New cBaseBeschriftung
        iLanguageBeschriftungTab.FullDatabaseName = sLanguageDBName
        iLanguageBeschriftungTab.Original = sSearchText


        ' The search order follows parFirstSearchTabBeschriftung; in both orders the first table
        ' with a match wins and the other table is not read.
        If parFirstSearchTabBeschriftung Then ''first Search Beschriftung, then Ausgaben
            If iLanguageBeschriftungTab.Exist > 0 Then
                iLanguageBeschriftungTab.Laden()
                sSearch = ""
                ' Any code other than "2", "3" or "4" leaves sSearch empty, and the input is
                ' returned.
                Select Case sTransKZ
                    Case "2"
                        sSearch = iLanguageBeschriftungTab.Uebersetzt2
                    Case "3"
                        sSearch = iLanguageBeschriftungTab.Uebersetzt3
                    Case "4"
                        sSearch = iLanguageBeschriftungTab.Uebersetzt4
                    Case Else
                End Select
                If String.IsNullOrEmpty(sSearch) Then
                    ' This is a string comparison, so "3" and "4" fall back to Uebersetzt2 while
                    ' "10" does not. Example: code "3", empty Uebersetzt3 and Uebersetzt2 "Datei"
                    ' give "Datei".
                    If sTransKZ > "2" Then sSearch = iLanguageBeschriftungTab.Uebersetzt2
                End If
                If sSearch = "" Then
                    '' error; Database doesn't have an entry for the translated language
                Else
                    ' Restores what normalization removed. Example: " Name:" is searched as
                    ' "Name"; with translation "Nom" the result is " Nom:". A removed "&" is not
                    ' restored.
                    If bBlankLeft = True Then sSearch = " " & sSearch
                    If bBlankRight = True Then sSearch = sSearch & " "
                    If bColonRight = True Then sSearch = sSearch & ":"
                    If bExklamationMark = True Then sSearch = sSearch & "!"
                    sUeberstetzt = sSearch
                End If
            ElseIf iLanguageTab.Exist > 0 Then
                iLanguageTab.Laden()
                sSearch = ""
                Select Case sTransKZ
                    Case "2"
                        sSearch = iLanguageTab.Uebersetzt2
                    Case "3"
                        sSearch = iLanguageTab.Uebersetzt3
                    Case "4"
                        sSearch = iLanguageTab.Uebersetzt4
                    Case Else
                End Select
                If String.IsNullOrEmpty(sSearch) Then
                    If sTransKZ > "2" Then sSearch = iLanguageTab.Uebersetzt2
                End If
                If sSearch = "" Then
                    '' error; Database doesn't have an entry for the translated language
                Else
                    If bBlankLeft = True Then sSearch = " " & sSearch
                    If bBlankRight = True Then sSearch = sSearch & " "
                    If bColonRight = True Then sSearch = sSearch & ":"
                    If bExklamationMark = True Then sSearch = sSearch & "!"
                    sUeberstetzt = sSearch
                End If
            Else
                ' The text is in neither table, so it is saved as a new Beschriftung row with no
                ' translation; the caller gets the original text.
                iLanguageBeschriftungTab.ApplicationName = sAppName
                iLanguageBeschriftungTab.FormName = parFormName ''must be same as! in ControlItemName
                iLanguageBeschriftungTab.Aktualisierung = Now()
                iLanguageBeschriftungTab.Speichern()
            End If

        ElseIf iLanguageTab.Exist > 0 Then
            ' Ausgaben-first order: this lookup runs when parFirstSearchTabBeschriftung is False;
            ' column choice, fallback and restoring work as in the branches above.
            iLanguageTab.Laden()
            sSearch = ""
            Select Case sTransKZ
                Case "2"
                    sSearch = iLanguageTab.Uebersetzt2
                Case "3"
                    sSearch = iLanguageTab.Uebersetzt3
                Case "4"
                    sSearch = iLanguageTab.Uebersetzt4
                Case Else
            End Select
            If String.IsNullOrEmpty(sSearch) Then
                If sTransKZ > "2" Then sSearch = iLanguageTab.Uebersetzt2
            End If
            If sSearch = "" Then
                ' Database doesn't have an entry for the translated language
            Else
                If bBlankLeft = True Then sSearch = " " & sSearch
                If bBlankRight = True Then sSearch = sSearch & " "
                If bColonRight = True Then sSearch = sSearch & ":"
                If bExklamationMark = True Then sSearch = sSearch & "!"
                sUeberstetzt = sSearch
            End If
        ElseIf iLanguageBeschriftungTab.Exist > 0 Then

            iLanguageBeschriftungTab.Laden()
            sSearch = ""
            Select Case sTransKZ
                Case "2"
                    sSearch = iLanguageBeschriftungTab.Uebersetzt2
                Case "3"
                    sSearch = iLanguageBeschriftungTab.Uebersetzt3
                Case "4"
                    sSearch = iLanguageBeschriftungTab.Uebersetzt4
                Case Else
            End Select
            If String.IsNullOrEmpty(sSearch) Then
                If sTransKZ > "2" Then sSearch = iLanguageBeschriftungTab.Uebersetzt2
            End If
            If sSearch = "" Then
                ' Database doesn't have an entry for the translated language
            Else
                If bBlankLeft = True Then sSearch = " " & sSearch
                If bBlankRight = True Then sSearch = sSearch & " "
                If bColonRight = True Then sSearch = sSearch & ":"
                If bExklamationMark = True Then sSearch = sSearch & "!"
                sUeberstetzt = sSearch
            End If
        Else
            ''raus aus dem Sub-Function mit Original als obergabe parameter
            '' kein Suchergebnis über DB
            '' falls parOriginal Kein Eintrag für Ausgabensatz, diesen ohne Übersetzung mit App-Namen speichern
            iLanguageTab.ApplicationName = sAppName
            ' The text is in neither table, so it is stored as an Ausgaben row with the
            ' application name and time stamp but no form name.
            iLanguageTab.Aktualisierung = Now()
            iLanguageTab.Speichern()
        End If
        ' Returns either the translated text with its decorations restored or the unchanged input.
        Return (sUeberstetzt)
    End Function

    ''' <summary>
    ''' Builds the database key and reports through the ByRef flags what to restore. Example:
    ''' "&amp;Datei:" sets parColonRight, drops the colon, removes "&amp;" and gives "Datei".
    ''' Apostrophes become spaces before the checks, so a leading apostrophe sets parBlankLeft. At
    ''' most one trailing ":" or "!" is removed, and "" passes through without error.
    ''' </summary>
    Private Function GetCopyOfBearbeitetesOriginalForSearchInDB(ByVal parOriginal As String, ByRef parBlankLeft As Boolean, ByRef parBlankRight As Boolean, ByRef parColonRight As Boolean, ByRef parExclamationMark As Boolean) As String
        Dim sSearchText As String = parOriginal
        sSearchText = sSearchText.Replace("'", " ")
        parBlankLeft = sSearchText.StartsWith(" ")
        parBlankRight = sSearchText.EndsWith(" ")
        parColonRight = sSearchText.EndsWith(":")
        parExclamationMark = sSearchText.EndsWith("!")
        If parColonRight Or parExclamationMark Then
            sSearchText = sSearchText.Substring(0, sSearchText.Length - 1)
        End If
        sSearchText = sSearchText.Replace("&", "")
        sSearchText = sSearchText.Trim()
        sSearchText = ReplaceUmlaute(sSearchText, False)
        Return sSearchText
    End Function

    ''' <summary>
    ''' After release, the next Translate call creates a new server unless an earlier creation
    ''' failed on this instance.
    ''' </summary>
    Public Sub ReleaseVB6TranslateServer()
        If objVB6TranslateServer IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objVB6TranslateServer)
            objVB6TranslateServer = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Settings are read once here through Bechwin_Eintrag, with the section "Programm Version" and
    ''' the keys "Sprache" and "TransFile"; later changes to the settings are not seen by this
    ''' instance.
    ''' </summary>
    Public Sub New()
        sTransKZ = Bechwin_Eintrag("Programm Version", "Sprache", 1)
       ' Set to "" first, so the ToUpper calls in Translate never act on Nothing when the
       ' development check below is False.
       sAlwaysAddTextToLanguageDB = ""
        sLanguageDBName = WinPfad("SYSTEM", False) & Bechwin_Eintrag("Programm Version", "TransFile", "LANGUAGE2.BP3DB")
        ' Strips the startup folder and its separator from the full path. Example:
        ' "C:\App\prog.exe" with StartupPath "C:\App" gives "prog.exe".
        sAppName = System.Windows.Forms.Application.ExecutablePath.Substring(System.Windows.Forms.Application.StartupPath.Length + 1)
        bTransKZis1 = IIf(sTransKZ = "1", True, False)
        ' AlwaysAddText is read only when bIstEntwicklungNET returns True; otherwise texts are
        ' never recorded while the code is "1".
        If bIstEntwicklungNET() Then
            If sAlwaysAddTextToLanguageDB = "" Then
                sAlwaysAddTextToLanguageDB = Bechwin_Eintrag("Programm Version", "AlwaysAddText", "NO")
            End If
        End If
    End Sub
End Class
