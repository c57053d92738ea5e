' Translates the texts of Windows Forms through a language database, asking an optional COM
' translation server first. TransForm walks a form's caption, its context menu and its control
' tree. TransControl, TransToolStripMenuItem and TransToolStripItem recurse into child controls
' and strip items and send every text through Translate. Translate turns each text into a lookup
' key with GetCopyOfBearbeitetesOriginalForSearchInDB, tries the COM server and then two database
' tables, and can record unknown keys as new rows. The language code decides whether texts pass
' through unchanged ("1") or which translation column ("2" to "4") is used.
Imports Qualevia.Allgemein.DB
Imports Qualevia.AldeTra.AdressManager

Public Class clsLanguage

    ''' <summary>
    ''' Late-bound COM server. It is created by the first Translate call that needs it and cleared
    ''' by ReleaseVB6TranslateServer.
    ''' </summary>
    Private objVB6TranslateServer As Object = Nothing

    'Transaktionskennzeichen
    Private sTransKZ As String = Bechwin_Eintrag("Programm Version", "Sprache", 1)

    ''' <summary>
    ''' Compared case-insensitively with "YES" and filled only by the constructor in a development
    ''' environment. When it is "YES", Translate does not return early for language code "1" and
    ''' records unknown texts in pass-through mode.
    ''' </summary>
    Private sAlwaysAddTextToLanguageDB As String = ""
    ''' <summary>
    ''' Path of the language database: the system folder plus the configured file name, which
    ''' defaults to LANGUAGE2.BP3DB.
    ''' </summary>
    Private sLanguageDBName As String = WinPfad("SYSTEM", False) & Bechwin_Eintrag("Programm Version", "TransFile", "LANGUAGE2.BP3DB")
    ''' <summary>
    ''' Executable file name relative to the startup folder. For example, ExecutablePath
    ''' X:\Dir\App.exe with StartupPath X:\Dir gives App.exe, because the +1 skips the separator. It
    ''' tags stored rows and COM lookups.
    ''' </summary>
    Private sAppName As String = System.Windows.Forms.Application.ExecutablePath.Substring(System.Windows.Forms.Application.StartupPath.Length + 1)
    ''' <summary>
    ''' Field initializers run in declaration order, so this must stay below sTransKZ. Placed above
    ''' it, the comparison would see Nothing and always be False.
    ''' </summary>
    Private bTransKZis1 As Boolean = (sTransKZ = "1")
    Private bLanguageDBNotFound As Boolean

    ''' <summary>
    ''' Outside a development environment sAlwaysAddTextToLanguageDB stays empty and never equals
    ''' "YES".
    ''' </summary>
    Public Sub New()
        If bIstEntwicklungNET() AndAlso sAlwaysAddTextToLanguageDB = "" Then
            sAlwaysAddTextToLanguageDB = Bechwin_Eintrag("Programm Version", "AlwaysAddText", "NO")
        End If
    End Sub

    Private Sub ConnectTheFormDragDropHandles(ByVal parForm As Object)
    End Sub

    Private Sub ConnectTheControlItemHandlesForDrop(ByVal parRibbonItem As Object)
    End Sub

    ''' <summary>
    ''' Translates the form caption, its context menu items and every control below it, passing the
    ''' form name so new captions are stored per form. Every path shown returns True.
    ''' </summary>
    Public Function TransForm(parForm As Form, Optional parC1Ribbon As Object = Nothing) As Boolean
        Dim locTransFormRes As Boolean = True
        Dim locInsertDragDropHandles As Boolean = False

        Dim locContextMenuStrip As ContextMenuStrip
        ' A configured name ending in LANGUAGE.BP3DB is swapped for LANGUAGE2.BP3DB when that file
        ' exists. Because "LANGUAGE2.BP3DB" does not end with "LANGUAGE.BP3DB", an already
        ' switched name is left alone.
        If sLanguageDBName.ToUpper.EndsWith("LANGUAGE.BP3DB".ToUpper) Then
            If UexistNet(WinPfad("SYSTEM", False) & "LANGUAGE2.BP3DB", False, False) Then
                sLanguageDBName = WinPfad("SYSTEM", False) & "LANGUAGE2.BP3DB"
                bLanguageDBNotFound = False
            End If
        End If

        ' locInsertDragDropHandles is False here, so language code "1" always leaves the form
        ' untranslated. Translate, by contrast, can still record texts in that mode.
        If bTransKZis1 Or bLanguageDBNotFound Then
            If locInsertDragDropHandles = False Then
                Return locTransFormRes
            End If
        End If

        parForm.Text = Translate(parForm.Text, True, parForm.Name, True)


        locContextMenuStrip = parForm.ContextMenuStrip()
        If locContextMenuStrip IsNot Nothing Then
            For Each locItem As ToolStripItem In locContextMenuStrip.Items
                ' Exact type match, so separators and subclasses of ToolStripMenuItem are skipped.
                If locItem.GetType() Is GetType(ToolStripMenuItem) Then
                    TransToolStripMenuItem(CType(locItem, ToolStripMenuItem), parForm.Name)
                End If
            Next
        End If

        ' Only direct children are visited here, because TransControl recurses into nested
        ' containers itself.
        For Each locControl As Control In parForm.Controls
            TransControl(locControl, parForm.Name)
        Next

        Return locTransFormRes

    End Function

    ''' <summary>
    ''' Translates one control, then its children, then any items of a MenuStrip, context menu,
    ''' ToolStrip or StatusStrip it owns. Each call has its own Try. An exception therefore ends
    ''' only this control's remaining work, and the caller goes on with the next sibling.
    ''' </summary>
    Private Sub TransControl(ByVal parControl As Control, ByVal parFormName As String)
        Dim locProperty As System.Reflection.PropertyInfo
        Dim locContextMenuStrip As ContextMenuStrip
        Try
            parControl.Text = Translate(parControl.Text, True, parFormName, True)

            For Each locChildControl As Control In parControl.Controls
                TransControl(locChildControl, parFormName)
            Next

            ' "GetType() Is" compares exact types, so classes derived from these strips fall
            ' through. MenuStrip and StatusStrip derive from ToolStrip, which is why each needs
            ' its own branch.
            If parControl.GetType() Is GetType(MenuStrip) Then
                For Each locToolStripMenuItem As ToolStripItem In CType(parControl, MenuStrip).Items
                    ' TypeOf also accepts subclasses of ToolStripMenuItem, unlike the exact checks
                    ' used for context menus.
                    If TypeOf locToolStripMenuItem Is ToolStripMenuItem Then
                        TransToolStripMenuItem(CType(locToolStripMenuItem, ToolStripMenuItem), parFormName)
                    End If
                Next
            End If

            ' GetProperty returns Nothing when the runtime type has no such property, and the next
            ' check handles that case.
            locProperty = parControl.GetType().GetProperty("ContextMenuStrip")
            If locProperty IsNot Nothing Then
                locContextMenuStrip = CType(locProperty.GetValue(parControl, Nothing), ContextMenuStrip)
                If locContextMenuStrip IsNot Nothing Then
                    For Each locItem As ToolStripItem In locContextMenuStrip.Items
                        If locItem.GetType() Is GetType(ToolStripMenuItem) Then
                            TransToolStripMenuItem(CType(locItem, ToolStripMenuItem), parFormName)
                        End If
                    Next
                End If
            End If

            ' ToolStrip and StatusStrip items are translated flat, covering text and tooltip,
            ' without descending into drop-downs.
            If parControl.GetType() Is GetType(ToolStrip) Then
                For Each locItem As ToolStripItem In CType(parControl, ToolStrip).Items
                    TransToolStripItem(locItem, parFormName)
                Next
            End If

            If parControl.GetType() Is GetType(StatusStrip) Then
                For Each locItem As ToolStripItem In CType(parControl, ToolStrip).Items
                    TransToolStripItem(locItem, parFormName)
                Next
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recurses through the whole drop-down tree but translates only the text, not the tooltip.
    ''' </summary>
    Private Sub TransToolStripMenuItem(ByVal parToolStripMenuItem As ToolStripMenuItem, ByVal parFormName As String)
        parToolStripMenuItem.Text = Translate(parToolStripMenuItem.Text, True, parFormName, True)

        For Each locItem As ToolStripItem In parToolStripMenuItem.DropDownItems
            If locItem.GetType() Is GetType(ToolStripMenuItem) Then
                TransToolStripMenuItem(CType(locItem, ToolStripMenuItem), parFormName)
            End If
        Next

    End Sub

    Private Sub TransToolStripItem(ByVal parToolStripItem As ToolStripItem, ByVal parFormName As String)
        ' When this is reached from TransForm the language code is not "1", so Translate turns a
        ' Nothing tooltip into an empty string.
        parToolStripItem.Text = Translate(parToolStripItem.Text, True, parFormName, True)
        parToolStripItem.ToolTipText = Translate(parToolStripItem.ToolTipText, True, parFormName, True)
    End Sub

    'Wrapper-Funktion, um Änderungen in der Programmierung zu kaschieren
    Public Function Trt(parOriginal As String) As String
        ' Code texts search the output table first. When unknown, they are stored there without a
        ' form name.
        Trt = Translate(parOriginal, False, "", True)
    End Function

    ''' <summary>
    ''' Ersatz für das VB6-Translate
    ''' </summary>
    ''' <remarks>Reihenfolge der Suche: TabBeschriftung => Tab.Original
    ''' Bei Nichtfindung wird die zuerst durchsuchte Tabelle mit dem neuen Original aufgefüllt
    ''' </remarks>
    Protected Function Translate(ByVal parOriginalString As String, ByVal parFirstSearchTabBeschriftung As Boolean, ByVal parFormName As String, ByVal parDotNetControl As Boolean) As String
        ' VB keeps Static locals of an instance method per instance. Once CreateObject fails, this
        ' object never tries to create the server again.
        Static locVB6TranslateServerAccessWasUnsuccessful As Boolean = False
        Dim bNurUebersetzeneinschalten As Boolean = False

        bNurUebersetzeneinschalten = (sAlwaysAddTextToLanguageDB.ToUpper = "YES")
        ' Language code "1" without AlwaysAddText returns the input untouched, including Nothing.
        If bTransKZis1 AndAlso Not bNurUebersetzeneinschalten Then
            Return parOriginalString 'für die Umstellungsphase
        End If

        ' The server is created lazily on the first call. ReleaseVB6TranslateServer sets the
        ' object back to Nothing, which lets the next call create it again.
        If objVB6TranslateServer Is Nothing AndAlso locVB6TranslateServerAccessWasUnsuccessful = False Then
            Try
                objVB6TranslateServer = CreateObject("bp_Translate.cls_Trans")
                locVB6TranslateServerAccessWasUnsuccessful = False
            Catch ex As Exception
                locVB6TranslateServerAccessWasUnsuccessful = True
            End Try
        End If

        Dim heapStr As String
        If objVB6TranslateServer IsNot Nothing Then
            ' Empty or Nothing input returns "" before the server is asked.
            If parOriginalString Is Nothing OrElse parOriginalString = "" Then
                Return ""
            End If

            If bTransKZis1 AndAlso Not bNurUebersetzeneinschalten Then
                Return parOriginalString 'für die Umstellungsphase
            End If

            heapStr = ""

            ' The optional second argument is omitted. An empty or Nothing answer falls through to
            ' the database lookup, so the server takes priority but is not required.
            heapStr = objVB6TranslateServer.GetTrt(parOriginalString, , sAppName, False)
            If heapStr IsNot Nothing AndAlso heapStr <> "" Then
                Return heapStr
            End If
        End If

        ' Repeats the swap from TransForm so that callers of Trt, who never go through TransForm,
        ' get it as well.
        If sLanguageDBName.ToUpper.EndsWith("LANGUAGE.BP3DB".ToUpper) Then
            If UexistNet(WinPfad("SYSTEM", False) & "LANGUAGE2.BP3DB", False, False) Then
                sLanguageDBName = WinPfad("SYSTEM", False) & "LANGUAGE2.BP3DB"
                bLanguageDBNotFound = False
            End If
        End If


        ' Pass-through mode returns the input as is. With AlwaysAddText "YES", an unknown key is
        ' written only to the table that is searched first, and only when neither table holds it.
        If bTransKZis1 Or bLanguageDBNotFound Then
            If parOriginalString Is Nothing Then
                Return ""
            End If
            If sAlwaysAddTextToLanguageDB.ToUpper = "YES" Then
                Dim tmpOriginal As String
                Dim blanksLeft As Boolean
                Dim blanksRight As Boolean
                Dim bColonRight As Boolean
                Dim bExclamationMark As Boolean
                tmpOriginal = GetCopyOfBearbeitetesOriginalForSearchInDB(parOriginalString, blanksLeft, blanksRight, bColonRight, bExclamationMark)
                Dim tmpTabOriginalUebersetzung As New cBaseAusgaben() With {
                    .FullDatabaseName = sLanguageDBName,
                    .Original = tmpOriginal
                }
                Dim tmpTabBeschriftung As New cBaseBeschriftung() With {
                    .FullDatabaseName = sLanguageDBName,
                    .Original = tmpOriginal
                }
                If parFirstSearchTabBeschriftung Then
                    If tmpTabBeschriftung.Exist <= 0 Then
                        If tmpTabOriginalUebersetzung.Exist <= 0 Then
                            With tmpTabBeschriftung
                                .ApplicationName = sAppName
                                .FormName = parFormName
                                .Aktualisierung = Now
                                .Speichern()
                            End With
                        End If
                    End If
                Else
                    If tmpTabOriginalUebersetzung.Exist <= 0 Then
                        If tmpTabBeschriftung.Exist <= 0 Then
                            With tmpTabOriginalUebersetzung
                                .ApplicationName = sAppName
                                .Aktualisierung = Now
                                .Speichern()
                            End With
                        End If
                    End If
                End If

            End If

            Return parOriginalString
        Else
            If parOriginalString Is Nothing Then
                Return ""
            End If
            ' isOriginal starts as the input, so a miss or an empty translation returns the text
            ' unchanged.
            Dim Original As String = parOriginalString
            Dim isOriginal As String = Original
            Dim blankLeft As Boolean = False
            Dim blankRight As Boolean = False
            Dim colonRight As Boolean = False
            Dim exclamationMark As Boolean = False
            ' Example: " Name:" yields the key "Name" with blankLeft and colonRight set, so a
            ' stored translation "Nom" is rebuilt as " Nom:".
            Dim copyOfBearbeitetesOriginalForSearchInDB As String = GetCopyOfBearbeitetesOriginalForSearchInDB(Original, blankLeft, blankRight, colonRight, exclamationMark)
            Dim tabOriginalUebersetzung As cBaseAusgaben = New cBaseAusgaben With {
                .FullDatabaseName = sLanguageDBName,
                .Original = copyOfBearbeitetesOriginalForSearchInDB
            }
            Dim tabBeschriftung As cBaseBeschriftung = New cBaseBeschriftung With {
                .FullDatabaseName = sLanguageDBName,
                .Original = copyOfBearbeitetesOriginalForSearchInDB
            }
            ' Form texts try the caption table first, then the output table. If both miss, the key
            ' is stored in the caption table with application, form name and timestamp.
            If parFirstSearchTabBeschriftung Then
                If tabBeschriftung.Exist > 0 Then
                    tabBeschriftung.Laden()
                    Dim uebersetzt As String = ""

                    ' Codes "2" to "4" pick the matching column, and any other code leaves the
                    ' result empty.
                    Select Case sTransKZ
                        Case "2"
                            uebersetzt = tabBeschriftung.Uebersetzt2
                        Case "3"
                            uebersetzt = tabBeschriftung.Uebersetzt3
                        Case "4"
                            uebersetzt = tabBeschriftung.Uebersetzt4
                    End Select

                    'Bei leerem Wert die Default-Übersetzung nehmen
                    If String.IsNullOrEmpty(uebersetzt) AndAlso sTransKZ > "2" Then
                        ' The test above compares strings, so codes "3" and "4" fall back to
                        ' column 2. A code such as "10" would not, because "10" sorts before "2".
                        uebersetzt = tabBeschriftung.Uebersetzt2
                    End If

                    ' Decorations are re-added in a fixed order: leading blank, trailing blank,
                    ' colon, exclamation mark.
                    If uebersetzt <> "" Then
                        If blankLeft Then uebersetzt = " " + uebersetzt
                        If blankRight Then uebersetzt = uebersetzt + " "
                        If colonRight Then uebersetzt = uebersetzt + ":"
                        If exclamationMark Then uebersetzt = uebersetzt + "!"
                        isOriginal = uebersetzt
                    End If
                Else
                    ' On a caption-table miss the output table is tried before anything is stored.
                    If tabOriginalUebersetzung.Exist > 0 Then
                        tabOriginalUebersetzung.Laden()
                        Dim uebersetzt As String = ""
                        Select Case sTransKZ
                            Case "2"
                                uebersetzt = tabOriginalUebersetzung.Uebersetzt2
                            Case "3"
                                uebersetzt = tabOriginalUebersetzung.Uebersetzt3
                            Case "4"
                                uebersetzt = tabOriginalUebersetzung.Uebersetzt4
                        End Select

                        'Bei leerem Wert die Default-Übersetzung nehmen
                        If String.IsNullOrEmpty(uebersetzt) AndAlso sTransKZ > "2" Then
                            uebersetzt = tabOriginalUebersetzung.Uebersetzt2
                        End If

                        If uebersetzt <> "" Then
                            If blankLeft Then uebersetzt = " " + uebersetzt
                            If blankRight Then uebersetzt = uebersetzt + " "
                            If colonRight Then uebersetzt = uebersetzt + ":"
                            If exclamationMark Then uebersetzt = uebersetzt + "!"
                            isOriginal = uebersetzt
                        End If

                    Else
                        'Neuen Wert übertragen
                        With tabBeschriftung
                            .ApplicationName = sAppName
                            .FormName = parFormName
                            .Aktualisierung = Now
                            .Speichern()
                        End With
                    End If
                End If
            Else
                ' Code texts try the output table first, then the caption table. If both miss, the
                ' key is stored in the output table without a form name.
                If tabOriginalUebersetzung.Exist > 0 Then
                    tabOriginalUebersetzung.Laden()
                    Dim uebersetzt As String = ""
                    Select Case sTransKZ
                        Case "2"
                            uebersetzt = tabOriginalUebersetzung.Uebersetzt2
                        Case "3"
                            uebersetzt = tabOriginalUebersetzung.Uebersetzt3
                        Case "4"
                            uebersetzt = tabOriginalUebersetzung.Uebersetzt4
                    End Select

                    'Bei leerem Wert die Default-Übersetzung nehmen
                    If String.IsNullOrEmpty(uebersetzt) AndAlso sTransKZ > "2" Then
                        uebersetzt = tabOriginalUebersetzung.Uebersetzt2
                    End If

                    If uebersetzt <> "" Then
                        If blankLeft Then uebersetzt = " " + uebersetzt
                        If blankRight Then uebersetzt = uebersetzt + " "
                        If colonRight Then uebersetzt = uebersetzt + ":"
                        If exclamationMark Then uebersetzt = uebersetzt + "!"
                        isOriginal = uebersetzt
                    End If
                ElseIf tabBeschriftung.Exist > 0 Then
                    tabBeschriftung.Laden()
                    Dim uebersetzt As String = ""
                    Select Case sTransKZ
                        Case "2"
                            uebersetzt = tabBeschriftung.Uebersetzt2
                        Case "3"
                            uebersetzt = tabBeschriftung.Uebersetzt3
                        Case "4"
                            uebersetzt = tabBeschriftung.Uebersetzt4
                    End Select

                    'Bei leerem Wert die Default-Übersetzung nehmen
                    If String.IsNullOrEmpty(uebersetzt) AndAlso sTransKZ > "2" Then
                        uebersetzt = tabBeschriftung.Uebersetzt2
                    End If

                    If uebersetzt <> "" Then
                        If blankLeft Then uebersetzt = " " + uebersetzt
                        If blankRight Then uebersetzt = uebersetzt + " "
                        If colonRight Then uebersetzt = uebersetzt + ":"
                        If exclamationMark Then uebersetzt = uebersetzt + "!"
                        isOriginal = uebersetzt
                    End If
                Else
                    With tabOriginalUebersetzung
                        .ApplicationName = sAppName
                        .Aktualisierung = Now
                        .Speichern()
                    End With
                End If
            End If

            Return isOriginal
        End If
    End Function

    ''' <summary>
    ''' Builds the normalized search key and reports, through the ByRef flags, which decorations
    ''' Translate must add back. Apostrophes become spaces before the blank checks, so a leading
    ''' apostrophe counts as a leading blank.
    ''' </summary>
    Private Function GetCopyOfBearbeitetesOriginalForSearchInDB(parOriginal As String, ByRef parBlankLeft As Boolean, ByRef parBlankRight As Boolean, ByRef parColonRight As Boolean, ByRef parExclamationMark As Boolean) As String
        GetCopyOfBearbeitetesOriginalForSearchInDB = parOriginal

        GetCopyOfBearbeitetesOriginalForSearchInDB = GetCopyOfBearbeitetesOriginalForSearchInDB.Replace("'", " ")

        parBlankLeft = GetCopyOfBearbeitetesOriginalForSearchInDB.StartsWith(" ")
        parBlankRight = GetCopyOfBearbeitetesOriginalForSearchInDB.EndsWith(" ")
        parColonRight = GetCopyOfBearbeitetesOriginalForSearchInDB.EndsWith(":")
        parExclamationMark = GetCopyOfBearbeitetesOriginalForSearchInDB.EndsWith("!")

        ' The colon or exclamation mark is cut before trimming. So "Name :" is found under "Name",
        ' and its blank before the colon is not restored.
        If parColonRight OrElse parExclamationMark Then
            GetCopyOfBearbeitetesOriginalForSearchInDB = GetCopyOfBearbeitetesOriginalForSearchInDB.Substring(0, GetCopyOfBearbeitetesOriginalForSearchInDB.Length - 1)
        End If

        ' Ampersand mnemonics are removed from the key and never restored. "&Datei" is looked up
        ' as "Datei", and a translated result carries no access key.
        GetCopyOfBearbeitetesOriginalForSearchInDB = GetCopyOfBearbeitetesOriginalForSearchInDB.Replace("&", "")
        GetCopyOfBearbeitetesOriginalForSearchInDB = GetCopyOfBearbeitetesOriginalForSearchInDB.Trim
        ' Every key that Translate stores or searches passes through this same conversion, so
        ' stored and searched keys match.
        GetCopyOfBearbeitetesOriginalForSearchInDB = ReplaceUmlaute(GetCopyOfBearbeitetesOriginalForSearchInDB, False)
    End Function

    ''' <summary>
    ''' After a successful creation the per-instance failure flag is still False, so a later
    ''' Translate call creates a new server.
    ''' </summary>
    Public Sub ReleaseVB6TranslateServer()
        If objVB6TranslateServer IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objVB6TranslateServer)
            objVB6TranslateServer = Nothing
        End If
    End Sub

End Class
