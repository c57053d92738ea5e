' Translates user-interface text into the language chosen by the Sprache setting. TransForm walks
' a form, its context menu and every nested control, menu, tool strip and status strip item,
' passing each caption to Translate; Trt does the same for single strings. Translate first asks a
' late-bound COM translation server. When that server is absent or returns nothing, it looks the
' normalized text up in two tables of the language database, picking the Uebersetzt column by
' language code. Text found in neither table is saved as a new entry, and
' ReleaseVB6TranslateServer frees the COM object kept between calls.
Imports System.Runtime.InteropServices
Imports BPKoGrpCrea
Public Class clsLanguage
    ''' <summary>
    ''' Declared without a type, so it is Object and the GetTrt call is late-bound; it stays Nothing
    ''' until Translate creates the server, and ReleaseVB6TranslateServer sets it back to Nothing.
    ''' </summary>
    Private objVB6TranslateServer = Nothing
    ''' <summary>
    ''' Language code read once from the Sprache entry, default 1; "1" makes Translate return text
    ''' unchanged unless AlwaysAddText is YES, while "2", "3" and "4" pick the Uebersetzt2,
    ''' Uebersetzt3 or Uebersetzt4 column.
    ''' </summary>
    Private sTransKZ As String = ModBpIniNET.Bechwin_Eintrag("Programm Version", "Sprache", 1)
    ''' <summary>
    ''' Stays empty unless the constructor reads AlwaysAddText; only YES, in any letter case, lets
    ''' Translate pass the code-1 shortcut, so the server is still asked and unknown text is
    ''' recorded.
    ''' </summary>
    Private sAlwaysAddTextToLanguageDB As String = ""
    ''' <summary>
    ''' Full database path: the system folder from WinPfad plus the TransFile entry, default
    ''' LANGUAGE2.BP3DB; TransForm and Translate may switch it to LANGUAGE2.BP3DB later.
    ''' </summary>
    Private sLanguageDBName As String = ModBpIniNET.WinPfad("SYSTEM", False) & ModBpIniNET.Bechwin_Eintrag("Programm Version", "TransFile", "LANGUAGE2.BP3DB")
    ''' <summary>
    ''' File name of the running executable, made by cutting the startup folder and its separator
    ''' off the full path, e.g. C:\App\Prog.exe with startup folder C:\App gives Prog.exe; it is
    ''' passed to the server and stored with new entries.
    ''' </summary>
    Private sAppName As String = Application.ExecutablePath.Substring(Application.StartupPath.Length + 1)
    ''' <summary>
    ''' Computed once during construction, so a later change of the Sprache setting is not seen by
    ''' this instance.
    ''' </summary>
    Private bTransKZis1 As Boolean = sTransKZ = "1"
    ''' <summary>
    ''' Checked together with the language code before any database lookup; while True, Translate
    ''' only records text and returns the original.
    ''' </summary>
    Private bLanguageDBNotFound As Boolean

    ''' <summary>
    ''' Field initializers have already read the other settings when this runs; AlwaysAddText is
    ''' read only when bIstEntwicklungNET returns True, otherwise it stays empty and new text is
    ''' recorded only by the lookup path of Translate.
    ''' </summary>
    Public Sub New()
        If FunktionenNET.bIstEntwicklungNET() AndAlso sAlwaysAddTextToLanguageDB = "" Then
            Me.sAlwaysAddTextToLanguageDB = ModBpIniNET.Bechwin_Eintrag("Programm Version", "AlwaysAddText", "NO")
        End If
    End Sub

#Region "Handle, die noch nicht gebraucht werden"
    Private Sub ConnectTheFormDragDropHandles(parForm As Object)

    End Sub
    Private Sub ConnectTheControlItemHandlesForDrop(parRibbonItem As Object)

    End Sub
#End Region


    ''' <summary>
    ''' Returns True on every path; every caption is translated with the form's name, so entries
    ''' missing from the database are stored under that form.
    ''' </summary>
    Public Function TransForm(parForm As Form, Optional parC1Ribbon As Object = Nothing) As Boolean
        Dim bResult As Boolean = True
        Dim bNurLanguageMitGleichgrosserGross As Boolean = False

        ' 03.10.2023 LANGUAGE2.BP3DB verwenden, bei vorhanden von LANGUAGE2.BP3DB
        If Me.sLanguageDBName.ToUpper.EndsWith("LANGUAGE.BP3DB".ToUpper()) AndAlso FunktionenNET.UexistNet(ModBpIniNET.WinPfad("SYSTEM", False) & "LANGUAGE2.BP3DB", False, False) Then
            Me.sLanguageDBName = ModBpIniNET.WinPfad("SYSTEM", False) & "LANGUAGE2.BP3DB"
            Me.bLanguageDBNotFound = False
        End If

        ' The local flag is False here, so the form is left untouched whenever the language code
        ' is 1 or the database is flagged missing, whatever AlwaysAddText says.
        If ((Me.bTransKZis1) Or (Me.bLanguageDBNotFound)) AndAlso Not bNurLanguageMitGleichgrosserGross Then
            Return bResult
        End If


        ' parFirstSearchTabBeschriftung is True, so the Beschriftung table is searched first and a
        ' missing caption is added there with this form's name.
        parForm.Text = Translate(parForm.Text, True, parForm.Name, True)

        Dim contextMenuStrip = parForm.ContextMenuStrip
        If Not contextMenuStrip Is Nothing Then
            For Each ts As ToolStripItem In contextMenuStrip.Items
                ' Exact type match: separators, other item kinds and subclasses of
                ' ToolStripMenuItem are skipped.
                If ts.GetType = GetType(ToolStripMenuItem) Then
                    TransToolStripMenuItem(CType(ts, ToolStripMenuItem), parForm.Name)
                End If
            Next
        End If

        ' Controls der Form durchsuchen und falls Kind, das auch übersetzen
        For Each ctrl As Control In parForm.Controls
            ' Each top-level control starts a recursive walk; TransControl catches its own
            ' exceptions, so one failing control does not stop its siblings.
            TransControl(ctrl, parForm.Name)
        Next

        Return bResult
    End Function

    ''' <summary>
    ''' Translates the control's Text, recurses into child controls, then handles the strip cases:
    ''' menu strip items, the control's ContextMenuStrip, and the items of plain ToolStrip and
    ''' StatusStrip controls.
    ''' </summary>
    Private Sub TransControl(parControl As Control, parFormName As String)
        ' An exception ends work on this control and on whatever remained of its subtree, but it
        ' is swallowed, so the caller's loop goes on with the next sibling.
        Try
            parControl.Text = Translate(parControl.Text, True, parFormName, True)

            For Each ctrl As Control In parControl.Controls
                TransControl(ctrl, parFormName)
            Next

            ' Exact type match, so a class derived from MenuStrip is not handled here, while the
            ' TypeOf test below also accepts subclasses of ToolStripMenuItem.
            If parControl.GetType = GetType(MenuStrip) Then
                Dim mnus = CType(parControl, MenuStrip)
                ' Only ToolStripMenuItem entries are translated; other item types are skipped.
                For Each menuIt As ToolStripItem In mnus.Items
                    If TypeOf menuIt Is ToolStripMenuItem Then
                        TransToolStripMenuItem(CType(menuIt, ToolStripMenuItem), parFormName)
                    End If
                Next
            End If

            ' MSCOMCTL.OCX:
            ' TreeView, ListView und Toolbar sind in .NET nicht mehr ordentlich vorhanden
            ' TreeView und ListView stören aber momentan nicht,
            ' Toolbar als ToolStrip behandeln
            Dim propInfoContextMenuStrip = parControl.GetType.GetProperty("ContextMenuStrip")
            ' The property is found by name through reflection and read with no index arguments; a
            ' Nothing value skips the menu.
            If Not (propInfoContextMenuStrip Is Nothing) Then
                Dim contextMenuStrip = CType(propInfoContextMenuStrip.GetValue(parControl, Nothing), ContextMenuStrip)
                If Not contextMenuStrip Is Nothing Then
                    For Each ts As ToolStripItem In contextMenuStrip.Items
                        If ts.GetType = GetType(ToolStripMenuItem) Then
                            TransToolStripMenuItem(CType(ts, ToolStripMenuItem), parFormName)
                        End If
                    Next
                End If
            End If

            ' Exact ToolStrip only, so MenuStrip and StatusStrip, which derive from it, do not
            ' match here; each item gets Text and ToolTipText translated.
            If parControl.GetType = GetType(ToolStrip) Then
                Dim mnus = CType(parControl, ToolStrip)
                For Each menuIt As ToolStripItem In mnus.Items
                    TransToolStripItem(menuIt, parFormName)
                Next
            End If

            If parControl.GetType = GetType(StatusStrip) Then
                ' StatusStrip derives from ToolStrip, so this cast succeeds and its items get the
                ' same Text and ToolTipText treatment.
                Dim mnus = CType(parControl, ToolStrip)
                For Each menuIt As ToolStripItem In mnus.Items
                    TransToolStripItem(menuIt, parFormName)
                Next
            End If
        Catch ex As Exception
            ' Diese Exception scheint nie zu passieren
        End Try
    End Sub


    ''' <summary>
    ''' Translates Text and recurses depth-first through DropDownItems, so submenus of any depth are
    ''' covered; only exact ToolStripMenuItem children are followed, and ToolTipText is left as it
    ''' is.
    ''' </summary>
    Private Sub TransToolStripMenuItem(parToolStripMenuItem As ToolStripMenuItem, parFormName As String)
        parToolStripMenuItem.Text = Translate(parToolStripMenuItem.Text, True, parFormName, True)
        For Each ts As ToolStripItem In parToolStripMenuItem.DropDownItems
            If ts.GetType = GetType(ToolStripMenuItem) Then
                Dim tsm As ToolStripMenuItem = CType(ts, ToolStripMenuItem)
                TransToolStripMenuItem(tsm, parFormName)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Translates Text and ToolTipText of one strip item without descending into any drop-down
    ''' items it may have.
    ''' </summary>
    Private Sub TransToolStripItem(parToolStripItem As ToolStripItem, parFormName As String)
        parToolStripItem.Text = Translate(parToolStripItem.Text, True, parFormName, True)
        parToolStripItem.ToolTipText = Translate(parToolStripItem.ToolTipText, True, parFormName, True)
    End Sub
#Region "Trt Funktion"
    ''' <summary>
    ''' Beschriftung is not preferred here, so the Ausgaben table is searched first and missing text
    ''' is added there without a form name.
    ''' </summary>
    Public Function Trt(parOriginal As String) As String
        Return Translate(parOriginal, False, "", True)
    End Function
#End Region

#Region "Translate Functions"
    ''' <summary>
    ''' Returns the translation or, if none is found, the input; after the code-1 shortcut, Nothing
    ''' input becomes an empty string. Order of steps: code-1 shortcut, COM server, database name
    ''' switch, then either record-only mode or a lookup in both tables.
    ''' </summary>
    Protected Function Translate(parOriginalString As String,
                                 parFirstSearchTabBeschriftung As Boolean,
                                 parFormName As String,
                                 parDotNetControl As Boolean) As String
        ' A Static local in an instance method keeps its value per instance across calls, so after
        ' one failed CreateObject this instance never tries the server again.
        Static bDeactTranXSServer As Boolean = False
        Dim bNurLanguageMitGleichgrosserGross As Boolean = False
        ' True only when AlwaysAddText is YES in any letter case; it overrides the code-1
        ' shortcut.
        bNurLanguageMitGleichgrosserGross = (Me.sAlwaysAddTextToLanguageDB.ToUpper = "YES")

        If (Me.bTransKZis1) AndAlso Not (bNurLanguageMitGleichgrosserGross) Then
            Return parOriginalString
        Else

            If Me.objVB6TranslateServer Is Nothing AndAlso Not bDeactTranXSServer Then
                Try
                    ' Late-bound creation of the COM class by its ProgID; any failure, such as an
                    ' unregistered class, is caught and blocks further attempts.
                    Me.objVB6TranslateServer = CreateObject("bp_Translate.cls_Trans")
                    bDeactTranXSServer = False
                Catch ex As Exception
                    bDeactTranXSServer = True
                End Try
            End If

            If Not objVB6TranslateServer Is Nothing Then
                Dim sOutPut As String
                ' Empty and Nothing input return an empty string without asking the server or the
                ' database.
                If parOriginalString Is Nothing OrElse parOriginalString = "" Then
                    Return ""
                End If
                If Me.bTransKZis1 AndAlso Not (bNurLanguageMitGleichgrosserGross) Then
                    Return parOriginalString
                End If

                sOutPut = ""
                ' The second argument is omitted and the application name is passed; a non-empty
                ' answer is returned as is, while Nothing or empty falls through to the database.
                sOutPut = Me.objVB6TranslateServer.GetTrt(parOriginalString, , Me.sAppName, False)

                If Not sOutPut Is Nothing AndAlso sOutPut <> "" Then
                    Return sOutPut
                End If
            End If

            ' 03.10.2023 LANGUAGE2.BP3DB verwenden, bei vorhanden von LANGUAGE2.BP3DB
            If Me.sLanguageDBName.ToUpper.EndsWith("LANGUAGE.BP3DB".ToUpper()) AndAlso FunktionenNET.UexistNet(ModBpIniNET.WinPfad("SYSTEM", False) & "LANGUAGE2.BP3DB", False, False) Then
                Me.sLanguageDBName = ModBpIniNET.WinPfad("SYSTEM", False) & "LANGUAGE2.BP3DB"
                Me.bLanguageDBNotFound = False
            End If


            ' Record-only mode, reached when the code is 1 with AlwaysAddText YES or when the
            ' database is flagged missing; the original text is returned in either case.
            If ((Me.bTransKZis1) Or (Me.bLanguageDBNotFound)) Then
                If parOriginalString Is Nothing Then
                    Return ""
                End If
                ' 01.10.2019
                ' Eintrag nur hinzufügen, wenn AlwaysAddText auf YES gestellt ist!!
                If Me.sAlwaysAddTextToLanguageDB.ToUpper() = "YES" Then
                    ' Neu in die Datenbank einfügen...
                    Dim strOriginal As String = parOriginalString
                    Dim bHatBlankLeft As Boolean, bHatBlankRight As Boolean, bEndetMitColon As Boolean, bEndetMitAusrufezeichen As Boolean
                    ' The key is normalized exactly as in the lookup path, so a saved entry is
                    ' found by later searches; the decoration flags are not used here.
                    strOriginal = GetCopyOfBearbeitetesOriginalForSearchInDB(strOriginal, bHatBlankLeft, bHatBlankRight, bEndetMitColon, bEndetMitAusrufezeichen)

                    Dim newBaseAusgaben As New cBaseAusgaben()
                    newBaseAusgaben.FullDatabaseName = Me.sLanguageDBName
                    newBaseAusgaben.Original = strOriginal
                    Dim newBaseBeschriftung As New cBaseBeschriftung()
                    newBaseBeschriftung.FullDatabaseName = Me.sLanguageDBName
                    newBaseBeschriftung.Original = strOriginal


                    ' Text is saved only if it is absent from both tables, into the table the
                    ' caller prefers; Beschriftung rows also keep the form name, and
                    ' Aktualisierung gets the current time.
                    If parFirstSearchTabBeschriftung Then
                        '' Eintrag in allen Tabellen suchen
                        If newBaseBeschriftung.Exist <= 0 Then
                            If newBaseAusgaben.Exist <= 0 Then
                                ' Einfügen
                                newBaseBeschriftung.ApplicationName = Me.sAppName
                                newBaseBeschriftung.FormName = parFormName

                                newBaseBeschriftung.Aktualisierung = Now
                                newBaseBeschriftung.Speichern()
                            End If
                        End If
                    Else
                        If newBaseAusgaben.Exist <= 0 Then
                            If newBaseBeschriftung.Exist <= 0 Then
                                ' Einfügen
                                newBaseAusgaben.ApplicationName = Me.sAppName
                                newBaseAusgaben.Aktualisierung = Now
                                newBaseAusgaben.Speichern()
                            End If
                        End If
                    End If
                End If
                Return parOriginalString
            Else
                If parOriginalString Is Nothing Then
                    Return ""
                End If

                '' Eintrag suchen
                Dim strOriginal As String = parOriginalString
                ' strUebersetzt starts as the original and is replaced only when a non-empty
                ' translation is found.
                Dim strUebersetzt As String = parOriginalString

                Dim bHatBlankLeft As Boolean, bHatBlankRight As Boolean, bEndetMitColon As Boolean, bEndetMitAusrufezeichen As Boolean
                ' Worked example: &Datei: gives the key Datei with the colon flag set, so a stored
                ' translation File comes back as File:.
                strOriginal = GetCopyOfBearbeitetesOriginalForSearchInDB(strOriginal, bHatBlankLeft, bHatBlankRight, bEndetMitColon, bEndetMitAusrufezeichen)

                Dim newBaseAusgaben As New cBaseAusgaben()
                newBaseAusgaben.FullDatabaseName = Me.sLanguageDBName
                newBaseAusgaben.Original = strOriginal

                Dim newBaseBeschriftung As New cBaseBeschriftung()
                newBaseBeschriftung.FullDatabaseName = Me.sLanguageDBName
                newBaseBeschriftung.Original = strOriginal

                ' The preferred table is tried first and the other only when the first has no
                ' entry; an Exist result above zero counts as found.
                If parFirstSearchTabBeschriftung Then
                    '' Eintrag in allen Tabellen suchen
                    If newBaseBeschriftung.Exist > 0 Then
                        newBaseBeschriftung.Laden()
                        Dim strUebersetzt0 As String = ""
                        ' Column chosen by language code; any other value selects nothing here and
                        ' depends on the fallback below.
                        Select Case Me.sTransKZ
                            Case "2"
                                strUebersetzt0 = newBaseBeschriftung.Uebersetzt2
                            Case "3"
                                strUebersetzt0 = newBaseBeschriftung.Uebersetzt3
                            Case "4"
                                strUebersetzt0 = newBaseBeschriftung.Uebersetzt4
                        End Select
                        ' This is a string comparison: "3" and "4" lie above "2", so an empty
                        ' Uebersetzt3 or Uebersetzt4 falls back to Uebersetzt2, and "5" matches no
                        ' Case and always uses Uebersetzt2; code "2" with an empty column keeps
                        ' the original.
                        If String.IsNullOrEmpty(strUebersetzt0) AndAlso Me.sTransKZ > "2" Then
                            strUebersetzt0 = newBaseBeschriftung.Uebersetzt2
                        End If
                        If strUebersetzt0 <> "" Then
                            ' Puts back what normalization removed, in this order: leading blank,
                            ' trailing blank, then colon or exclamation mark; e.g. " Name " with
                            ' the translation Nom gives " Nom ".
                            If bHatBlankLeft Then
                                strUebersetzt0 = " " & strUebersetzt0
                            End If
                            If bHatBlankRight Then
                                strUebersetzt0 = strUebersetzt0 & " "
                            End If
                            If bEndetMitColon Then
                                strUebersetzt0 = strUebersetzt0 & ":"
                            End If
                            If bEndetMitAusrufezeichen Then
                                strUebersetzt0 = strUebersetzt0 & "!"
                            End If
                            strUebersetzt = strUebersetzt0
                        End If
                    ElseIf newBaseAusgaben.Exist > 0 Then
                        newBaseAusgaben.Laden()
                        Dim strUebersetzt0 As String = ""
                        Select Case Me.sTransKZ
                            Case "2"
                                strUebersetzt0 = newBaseAusgaben.Uebersetzt2
                            Case "3"
                                strUebersetzt0 = newBaseAusgaben.Uebersetzt3
                            Case "4"
                                strUebersetzt0 = newBaseAusgaben.Uebersetzt4
                        End Select
                        If String.IsNullOrEmpty(strUebersetzt0) AndAlso Me.sTransKZ > "2" Then
                            strUebersetzt0 = newBaseAusgaben.Uebersetzt2
                        End If
                        If strUebersetzt0 <> "" Then
                            If bHatBlankLeft Then
                                strUebersetzt0 = " " & strUebersetzt0
                            End If
                            If bHatBlankRight Then
                                strUebersetzt0 = strUebersetzt0 & " "
                            End If
                            If bEndetMitColon Then
                                strUebersetzt0 = strUebersetzt0 & ":"
                            End If
                            If bEndetMitAusrufezeichen Then
                                strUebersetzt0 = strUebersetzt0 & "!"
                            End If
                            strUebersetzt = strUebersetzt0
                        End If
                    Else
                        '' Hier nichts übersetzt gefunden und Keiner wartet auf den Eintrag in BaseAusgaben
                        newBaseBeschriftung.ApplicationName = Me.sAppName
                        ' Neither table holds the text, so it is stored in Beschriftung under this
                        ' application and form, stamped with Now, and the original is returned.
                        newBaseBeschriftung.FormName = parFormName
                        newBaseBeschriftung.Aktualisierung = Now
                        newBaseBeschriftung.Speichern()
                    End If
                Else
                    ' Mirror of the branch above with Ausgaben searched first; a miss in both
                    ' tables stores the text in Ausgaben without a form name.
                    If newBaseAusgaben.Exist > 0 Then
                        newBaseAusgaben.Laden()
                        Dim strUebersetzt0 As String = ""
                        Select Case Me.sTransKZ
                            Case "2"
                                strUebersetzt0 = newBaseAusgaben.Uebersetzt2
                            Case "3"
                                strUebersetzt0 = newBaseAusgaben.Uebersetzt3
                            Case "4"
                                strUebersetzt0 = newBaseAusgaben.Uebersetzt4
                        End Select
                        If String.IsNullOrEmpty(strUebersetzt0) AndAlso Me.sTransKZ > "2" Then
                            strUebersetzt0 = newBaseAusgaben.Uebersetzt2
                        End If
                        If strUebersetzt0 <> "" Then
                            If bHatBlankLeft Then
                                strUebersetzt0 = " " & strUebersetzt0
                            End If
                            If bHatBlankRight Then
                                strUebersetzt0 = strUebersetzt0 & " "
                            End If
                            If bEndetMitColon Then
                                strUebersetzt0 = strUebersetzt0 & ":"
                            End If
                            If bEndetMitAusrufezeichen Then
                                strUebersetzt0 = strUebersetzt0 & "!"
                            End If
                            strUebersetzt = strUebersetzt0
                        End If
                    ElseIf newBaseBeschriftung.Exist > 0 Then
                        newBaseBeschriftung.Laden()
                        Dim strUebersetzt0 As String = ""
                        Select Case Me.sTransKZ
                            Case "2"
                                strUebersetzt0 = newBaseBeschriftung.Uebersetzt2
                            Case "3"
                                strUebersetzt0 = newBaseBeschriftung.Uebersetzt3
                            Case "4"
                                strUebersetzt0 = newBaseBeschriftung.Uebersetzt4
                        End Select
                        If String.IsNullOrEmpty(strUebersetzt0) AndAlso Me.sTransKZ > "2" Then
                            strUebersetzt0 = newBaseBeschriftung.Uebersetzt2
                        End If
                        If strUebersetzt0 <> "" Then
                            If bHatBlankLeft Then
                                strUebersetzt0 = " " & strUebersetzt0
                            End If
                            If bHatBlankRight Then
                                strUebersetzt0 = strUebersetzt0 & " "
                            End If
                            If bEndetMitColon Then
                                strUebersetzt0 = strUebersetzt0 & ":"
                            End If
                            If bEndetMitAusrufezeichen Then
                                strUebersetzt0 = strUebersetzt0 & "!"
                            End If
                            strUebersetzt = strUebersetzt0
                        End If
                    Else
                        '' Hier nichts übersetzt gefunden und Keiner wartet auf den Eintrag in BaseAusgaben
                        newBaseAusgaben.ApplicationName = Me.sAppName
                        newBaseAusgaben.Aktualisierung = Now
                        newBaseAusgaben.Speichern()
                    End If
                End If
                ' Either the restored translation or the original text; it cannot be Nothing here
                ' because Nothing input returned earlier.
                Return strUebersetzt
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the database key and reports through ByRef flags what must be restored on the
    ''' translation. Apostrophes become blanks before the blank checks, so 'abc' sets both blank
    ''' flags. One trailing colon or exclamation mark is cut before ampersands are removed and the
    ''' result is trimmed and passed through ReplaceUmlaute, so "&amp;OK!" gives OK, while "Name: "
    ''' keeps its colon because its last character is a blank. Callers must not pass Nothing, since
    ''' Replace would throw.
    ''' </summary>
    Private Function GetCopyOfBearbeitetesOriginalForSearchInDB(ByVal parOriginal As String, ByRef parBlankLeft As Boolean, ByRef parBlankRight As Boolean, ByRef parColonRight As Boolean, ByRef parExclamationMark As Boolean) As String
        Dim res As String = parOriginal
        res = res.Replace("'", " ")
        parBlankLeft = res.StartsWith(" ")
        parBlankRight = res.EndsWith(" ")
        parColonRight = res.EndsWith(":")
        parExclamationMark = res.EndsWith("!")
        If parColonRight OrElse parExclamationMark Then
            res = res.Substring(0, res.Length - 1)
        End If

        res = res.Replace("&", "")

        res = res.Trim()

        res = ModBpIniNET.ReplaceUmlaute(res, False)
        Return res
    End Function

#End Region

#Region "Destroy Trans Server"
    ''' <summary>
    ''' Releases the COM object and clears the field, so a later Translate call creates a new server
    ''' unless creation has already failed once in this instance.
    ''' </summary>
    Public Sub ReleaseVB6TranslateServer()
        If Not (Me.objVB6TranslateServer Is Nothing) Then
            Marshal.ReleaseComObject(Me.objVB6TranslateServer)
            Me.objVB6TranslateServer = Nothing
        End If
    End Sub
#End Region
End Class
