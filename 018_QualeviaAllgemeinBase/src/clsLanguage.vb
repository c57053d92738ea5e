' Translates the visible texts of a Windows Forms form, its controls, its menu and tool strips and
' an optional C1 ribbon, and assigns keyboard key tips to ribbon elements. TransForm walks the
' form tree through TransControl, the ToolStrip helpers and TransC1Ribbon/TransC1RibbonItem, and
' every text ends up in Translate. Translate first asks a late-bound COM object created from
' "bp_Translate.cls_Trans", then falls back to lookups in two tables of the language database
' through cBaseBeschriftung and cBaseAusgaben, storing unknown texts there. Key tips are built by
' SetKeyTipsForC1Ribbon, SetKeyTipsC1RibbonItem and getKeyTippedStr from the already translated
' texts. The language mode, database path and application name are read once per instance when its
' fields are initialised.
Option Explicit On
Imports System.Reflection
Imports C1.Win.C1Ribbon

''' <summary>
''' One instance holds the COM translator and the language settings, so it should be reused across
''' forms rather than recreated per text.
''' </summary>
Public Class clsLanguage

    ''' <summary>
    ''' Entry stored under a key tip in the key tip collections; it keeps the owner's text and
    ''' object so that the owner can be moved to a longer key tip when a later item claims the same
    ''' one.
    ''' </summary>
    Private Class clsTextAndObject
        Friend Property Text As String = ""
        Friend Property MyObject As Object = Nothing
    End Class

    ''' <summary>
    ''' Late-bound COM translator, created on the first Translate call that needs it and released by
    ''' ReleaseVB6TranslateServer.
    ''' </summary>
    Private objVB6TranslateServer As Object = Nothing

    ''' <summary>
    ''' Language code from Bechwin_Eintrag; "1" disables translation, and "2", "3" and "4" select
    ''' the Uebersetzt2, Uebersetzt3 and Uebersetzt4 columns in Translate.
    ''' </summary>
    Private sTransKZ As String = Bechwin_Eintrag("Programm Version", "Sprache", 1)
    ''' <summary>
    ''' Stays empty unless the constructor fills it; Translate treats it as on only when it equals
    ''' "YES" in any letter case.
    ''' </summary>
    Private sAlwaysAddTextToLanguageDB As String = ""
    ''' <summary>
    ''' Configured database file inside the WinPfad("SYSTEM", False) folder; TransForm and Translate
    ''' may replace it with LANGUAGE2.BP3DB in that folder.
    ''' </summary>
    Private sLanguageDBName As String = WinPfad("SYSTEM", False) & Bechwin_Eintrag("Programm Version", "TransFile", "LANGUAGE2.BP3DB")
    ''' <summary>
    ''' Executable path minus the startup folder and its separator, e.g. "C:\App\prog.exe" with
    ''' startup path "C:\App" gives "prog.exe"; stored with each new database entry and passed to
    ''' the COM translator.
    ''' </summary>
    Private sAppName As String =
            Application.ExecutablePath.Substring(Application.StartupPath.Length + 1)

    ''' <summary>
    ''' Field initialisers run in declaration order, so this must stay below sTransKZ or it would
    ''' compare an empty value.
    ''' </summary>
    Private bTransKZis1 As Boolean = (sTransKZ = "1")
    Private bLanguageDBNotFound As Boolean

    ''' <summary>
    ''' The AlwaysAdd setting is read only when bIstEntwicklungNET() returns True; otherwise new
    ''' texts are never recorded while translation is off.
    ''' </summary>
    Public Sub New()
        If bIstEntwicklungNET() AndAlso sAlwaysAddTextToLanguageDB = "" Then
            sAlwaysAddTextToLanguageDB = Bechwin_Eintrag("Programm Version", "AlwaysAddText", "NO")
        End If
    End Sub

    ''' <summary>
    ''' Always returns True. Translates the form title, its context menu, the ribbon and then all
    ''' controls recursively, each text looked up under the form's Name.
    ''' </summary>
    Public Function TransForm(parForm As System.Windows.Forms.Form, Optional parC1Ribbon As Object = Nothing) As Boolean
        TransForm = True
        Dim b1UseLanguage1 As Boolean = False

        ' Only a name ending in LANGUAGE.BP3DB is redirected, and only when LANGUAGE2.BP3DB
        ' exists; otherwise the configured name stays in use.
        If sLanguageDBName.ToUpper.EndsWith("LANGUAGE.BP3DB".ToUpper) Then
            If UexistNet(WinPfad("SYSTEM", False) & "LANGUAGE2.BP3DB", False, False) Then
                sLanguageDBName = WinPfad("SYSTEM", False) & "LANGUAGE2.BP3DB"
                bLanguageDBNotFound = False
            Else
            End If
        End If


        ' With translation off the ribbon still gets key tips from its untranslated texts and
        ' upper-cased tab and menu titles.
        If bTransKZis1 Or bLanguageDBNotFound Then
            If parC1Ribbon IsNot Nothing Then
                If parC1Ribbon.GetType = GetType(C1.Win.C1Ribbon.C1Ribbon) Then
                    Dim myC1Ribbon As C1.Win.C1Ribbon.C1Ribbon = parC1Ribbon
                    SetKeyTipsForC1Ribbon(myC1Ribbon)
                    For Each ribTab As RibbonTab In parC1Ribbon.Tabs
                        ribTab.Text = UCase(ribTab.Text)
                    Next

                    parC1Ribbon.ApplicationMenu.Text =
                            UCase(parC1Ribbon.ApplicationMenu.Text)
                End If
            End If

            ' b1UseLanguage1 is False at this point, so this branch always leaves the function and
            ' no texts are translated.
            If b1UseLanguage1 Then
            Else
                Exit Function
            End If
        End If

        ' True for parFirstSearchTabBeschriftung makes Translate look in the Beschriftung table
        ' first and store unknown texts there with this form name.
        parForm.Text = Translate(parForm.Text, True, parForm.Name, True)

        If parForm.ContextMenuStrip IsNot Nothing Then
            For Each toolstripItem As ToolStripItem In parForm.ContextMenuStrip.Items
                If toolstripItem.GetType = GetType(ToolStripMenuItem) Then
                    TransToolStripMenuItem(toolstripItem, parForm.Name)
                End If
            Next
        End If

        ' Translation must precede SetKeyTipsForC1Ribbon so key tips are taken from the translated
        ' texts, and upper-casing comes last so it is not undone by Translate.
        If parC1Ribbon IsNot Nothing Then
            ConnectTheFormDragDropHandles(parForm)
            If parC1Ribbon.GetType = GetType(C1.Win.C1Ribbon.C1Ribbon) Then
                Dim myC1Ribbon As C1.Win.C1Ribbon.C1Ribbon = parC1Ribbon
                TransC1Ribbon(myC1Ribbon, parForm.Name)
                SetKeyTipsForC1Ribbon(myC1Ribbon)
                For Each ribTab As RibbonTab In parC1Ribbon.Tabs
                    ribTab.Text = UCase(ribTab.Text)
                Next

                parC1Ribbon.ApplicationMenu.Text =
                        UCase(parC1Ribbon.ApplicationMenu.Text)
            End If
        End If

        ' Only direct children are iterated here; TransControl descends into their children
        ' itself.
        For Each theControl As Control In parForm.Controls
            TransControl(theControl, parForm.Name)
        Next
    End Function

    ''' <summary>
    ''' Passes every control's Text through Translate, including input controls, then recurses into
    ''' children before handling strips and context menus. Any exception ends the handling of this
    ''' control and its remaining subtree silently, but the caller's loop continues with the next
    ''' sibling.
    ''' </summary>
    Private Sub TransControl(parControl As Control, parFormName As String)
        Try
            parControl.Text = Translate(parControl.Text, True, parFormName, True)

            For Each subctl As Control In parControl.Controls
                TransControl(subctl, parFormName)
            Next

            ' Exact type checks, so classes derived from MenuStrip, ToolStrip or StatusStrip are
            ' not handled. Only menu items of the strip are translated; other item types are
            ' skipped.
            If parControl.GetType = GetType(MenuStrip) Then
                For Each menuControl As ToolStripItem In CType(parControl, System.Windows.Forms.MenuStrip).Items
                    If TypeOf menuControl Is ToolStripMenuItem Then
                        TransToolStripMenuItem(CType(menuControl, ToolStripMenuItem), parFormName)
                    End If
                Next
            End If

            ' The property is looked up by name through reflection; if GetProperty fails the Catch
            ' below ends handling of this control.
            Dim myPI As System.Reflection.PropertyInfo =
                    parControl.GetType.GetProperty("ContextMenuStrip")
            If myPI IsNot Nothing Then
                Dim myCMS As System.Windows.Forms.ContextMenuStrip
                myCMS = myPI.GetValue(parControl, Nothing)
                If myCMS IsNot Nothing Then
                    For Each toolstripItem As ToolStripItem In myCMS.Items
                        If toolstripItem.GetType = GetType(ToolStripMenuItem) Then
                            TransToolStripMenuItem(toolstripItem, parFormName)
                        End If
                    Next

                End If
            End If

            ' ToolStrip and StatusStrip items translate Text and ToolTipText but not any drop-down
            ' children, unlike MenuStrip items.
            If parControl.GetType = GetType(System.Windows.Forms.ToolStrip) Then
                For Each toolstripItem As ToolStripItem In CType(parControl, System.Windows.Forms.ToolStrip).Items
                    TransToolStripItem(toolstripItem, parFormName)
                Next
            End If

            ' The cast to ToolStrip works because StatusStrip derives from ToolStrip.
            If parControl.GetType = GetType(System.Windows.Forms.StatusStrip) Then
                For Each toolstripItem As ToolStripItem In CType(parControl, System.Windows.Forms.ToolStrip).Items
                    TransToolStripItem(toolstripItem, parFormName)
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Translates the item's text and recurses into drop-down items whose exact type is
    ''' ToolStripMenuItem, so separators and other item kinds are left unchanged.
    ''' </summary>
    Private Sub TransToolStripMenuItem(parToolStripMenuItem As Windows.Forms.ToolStripMenuItem, parFormName As String)
        parToolStripMenuItem.Text = Translate(parToolStripMenuItem.Text, True, parFormName, True)
        For Each toolstripItem As ToolStripItem In parToolStripMenuItem.DropDownItems
            If toolstripItem.GetType = GetType(ToolStripMenuItem) Then
                Dim myToolStripMenuItem As ToolStripMenuItem = toolstripItem
                TransToolStripMenuItem(myToolStripMenuItem, parFormName)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Not recursive: only this item's own text and tooltip change.
    ''' </summary>
    Private Sub TransToolStripItem(parToolStripItem As Windows.Forms.ToolStripItem, parFormName As String)
        parToolStripItem.Text = Translate(parToolStripItem.Text, True, parFormName, True)
        parToolStripItem.ToolTipText = Translate(parToolStripItem.ToolTipText, True, parFormName, True)
    End Sub

    ''' <summary>
    ''' Entry for texts produced in code: searches the Ausgaben table first and stores unknown texts
    ''' there without a form name.
    ''' </summary>
    Public Function Trt(parOriginal As String) As String
        Trt = Translate(parOriginal, _
                        parFirstSearchTabBeschriftung:=False, parFormName:="", parDotNetControl:=True)
    End Function

    ''' <summary>
    ''' Overridable so a derived class can replace the whole lookup. Order: bypass when translation
    ''' is off, COM translator, database lookup; a text that is found nowhere is returned unchanged
    ''' and, when absent from both tables, stored for later translation.
    ''' </summary>
    Protected Overridable Function Translate(parOriginalString As String, _
                                 parFirstSearchTabBeschriftung As Boolean, _
                                 parFormName As String, parDotNetControl As Boolean) As String
        ' A Static local in an instance method is kept per instance, so after one failed
        ' CreateObject this instance never tries again, even after ReleaseVB6TranslateServer.
        Static bNoVB6TranslateServer As Boolean = False
        Dim sTrtRet As String
        Dim sOriginal As String
        Dim bAlwaysAddTextToLanguageDB As Boolean = False
        Dim bBlankLeft As Boolean
        Dim bBlankRight As Boolean
        Dim bColonRight As Boolean
        Dim bExclamationMark As Boolean

        Dim myCopyOfOriginalForCBaseXXX As String
        Dim myBaseAusgaben As cBaseAusgaben
        Dim myBaseBeschriftung As cBaseBeschriftung

        bAlwaysAddTextToLanguageDB = (sAlwaysAddTextToLanguageDB.ToUpper = "YES")

        ' Language "1" without AlwaysAdd returns the input unchanged, even Nothing, before any COM
        ' or database access.
        If bTransKZis1 AndAlso Not bAlwaysAddTextToLanguageDB Then
            Return parOriginalString
        End If

        ' CreateObject throws when the ProgID cannot be created, which sets the flag and leads to
        ' database-only translation.
        If objVB6TranslateServer Is Nothing AndAlso Not bNoVB6TranslateServer Then
            Try
                objVB6TranslateServer = CreateObject("bp_Translate.cls_Trans")
                bNoVB6TranslateServer = False
            Catch ex As Exception
                bNoVB6TranslateServer = True
            End Try
        End If

        If objVB6TranslateServer IsNot Nothing Then
            Dim sTrtVB6 As String
            ' Nothing and "" give "" on this path, while the database path below maps only Nothing
            ' to "".
            If parOriginalString Is Nothing OrElse parOriginalString = "" Then
                Return ""
            Else
                If bTransKZis1 AndAlso Not bAlwaysAddTextToLanguageDB Then
                    Return parOriginalString
                Else
                    sTrtVB6 = ""
                    ' The second argument is omitted. An empty or Nothing result is not final; the
                    ' text then goes on to the database lookup.
                    sTrtVB6 = objVB6TranslateServer.GetTrt(parOriginalString, , sAppName, False)
                    If sTrtVB6 IsNot Nothing AndAlso sTrtVB6 <> "" Then
                        Return sTrtVB6
                    End If
                End If
            End If
        End If

        ' Same redirection as in TransForm, repeated so that Trt calls made without TransForm also
        ' use LANGUAGE2.BP3DB when it exists.
        If sLanguageDBName.ToUpper.EndsWith("LANGUAGE.BP3DB".ToUpper) Then
            If UexistNet(WinPfad("SYSTEM", False) & "LANGUAGE2.BP3DB", False, False) Then
                sLanguageDBName = WinPfad("SYSTEM", False) & "LANGUAGE2.BP3DB"
                bLanguageDBNotFound = False
            Else
            End If
        End If

        ' Here no translation is returned; with AlwaysAdd set the text is only recorded, in the
        ' preferred table and only when neither table already holds it.
        If bTransKZis1 Or bLanguageDBNotFound Then
            If parOriginalString Is Nothing Then
                Return ""
            End If
            If UCase(sAlwaysAddTextToLanguageDB) = "YES" Then
                'no Translation; Read String to DatabaseTable to find changed Source String
                myCopyOfOriginalForCBaseXXX =
                    GetCopyOfBearbeitetesOriginalForSearchInDB(parOriginalString, _
                    bBlankLeft, bBlankRight, bColonRight, bExclamationMark)

                myBaseAusgaben = New cBaseAusgaben
                myBaseAusgaben.FullDatabaseName = sLanguageDBName
                myBaseAusgaben.Original = myCopyOfOriginalForCBaseXXX

                myBaseBeschriftung = New cBaseBeschriftung
                myBaseBeschriftung.FullDatabaseName = sLanguageDBName
                myBaseBeschriftung.Original = myCopyOfOriginalForCBaseXXX

                ' The record goes into the table chosen by parFirstSearchTabBeschriftung; only the
                ' Beschriftung table gets the form name.
                If parFirstSearchTabBeschriftung Then
                    If myBaseBeschriftung.Exist <= 0 AndAlso myBaseAusgaben.Exist <= 0 Then
                        myBaseBeschriftung.ApplicationName = sAppName
                        myBaseBeschriftung.FormName = parFormName
                        myBaseBeschriftung.Aktualisierung = Now
                        myBaseBeschriftung.Speichern()
                    End If
                Else
                    If myBaseAusgaben.Exist <= 0 AndAlso myBaseBeschriftung.Exist <= 0 Then
                        myBaseAusgaben.ApplicationName = sAppName
                        myBaseAusgaben.Aktualisierung = Now
                        myBaseAusgaben.Speichern()
                    End If
                End If
            End If
            Return parOriginalString
        End If

        If parOriginalString Is Nothing Then
            Return ""
        End If

        sOriginal = parOriginalString
        sTrtRet = sOriginal

        ' Lookup uses the normalised copy; the ByRef flags remember the stripped blanks and
        ' punctuation so they can be put back on the translation.
        myCopyOfOriginalForCBaseXXX =
            GetCopyOfBearbeitetesOriginalForSearchInDB(sOriginal, _
            bBlankLeft, bBlankRight, bColonRight, bExclamationMark)

        myBaseAusgaben = New cBaseAusgaben
        myBaseAusgaben.FullDatabaseName = sLanguageDBName
        myBaseAusgaben.Original = myCopyOfOriginalForCBaseXXX

        myBaseBeschriftung = New cBaseBeschriftung
        myBaseBeschriftung.FullDatabaseName = sLanguageDBName
        myBaseBeschriftung.Original = myCopyOfOriginalForCBaseXXX

        ' Both orders share one scheme: check the preferred table, then the other, and if neither
        ' has the text store it in the preferred one. A found record whose chosen column is empty
        ' leaves sTrtRet as the original.
        If parFirstSearchTabBeschriftung Then
            If myBaseBeschriftung.Exist > 0 Then
                myBaseBeschriftung.Laden()
                Dim sTrtFromTab As String = ""
                ' A code other than "2", "3" or "4" selects no column and leaves sTrtFromTab
                ' empty.
                Select Case sTransKZ
                    Case "2"
                        sTrtFromTab = myBaseBeschriftung.Uebersetzt2
                    Case "3"
                        sTrtFromTab = myBaseBeschriftung.Uebersetzt3
                    Case "4"
                        sTrtFromTab = myBaseBeschriftung.Uebersetzt4
                End Select
                If String.IsNullOrEmpty(sTrtFromTab) Then
                    ' String comparison: "3" and "4" fall back to Uebersetzt2, and "5" does too,
                    ' but "10" does not, because "10" sorts before "2". With code "3" and an empty
                    ' Uebersetzt3, Uebersetzt2 is used.
                    If sTransKZ > "2" Then
                        sTrtFromTab = myBaseBeschriftung.Uebersetzt2
                    End If
                End If
                If sTrtFromTab Is Nothing OrElse
                            sTrtFromTab = "" Then
                Else
                    ' Restores decorations in a fixed order: leading blank, trailing blank, colon,
                    ' exclamation mark. For " Name:" with stored translation "Nom" the result is "
                    ' Nom:"; several leading blanks come back as one.
                    If bBlankLeft Then
                        sTrtFromTab = " " & sTrtFromTab
                    End If
                    If bBlankRight Then
                        sTrtFromTab = sTrtFromTab & " "
                    End If
                    If bColonRight Then
                        sTrtFromTab = sTrtFromTab & ":"
                    End If
                    If bExclamationMark Then
                        sTrtFromTab = sTrtFromTab & "!"
                    End If
                    sTrtRet = sTrtFromTab
                End If
            Else
                ' Reached when the Beschriftung table has no entry; only when the Ausgaben table
                ' also lacks it is a new Beschriftung record saved.
                If myBaseAusgaben.Exist > 0 Then
                    myBaseAusgaben.Laden()
                    Dim sTrtFromTab As String = ""
                    Select Case sTransKZ
                        Case "2"
                            sTrtFromTab = myBaseAusgaben.Uebersetzt2
                        Case "3"
                            sTrtFromTab = myBaseAusgaben.Uebersetzt3
                        Case "4"
                            sTrtFromTab = myBaseAusgaben.Uebersetzt4
                    End Select
                    If String.IsNullOrEmpty(sTrtFromTab) Then
                        If sTransKZ > "2" Then
                            sTrtFromTab = myBaseAusgaben.Uebersetzt2
                        End If
                    End If
                    If sTrtFromTab Is Nothing OrElse
                                sTrtFromTab = "" Then
                    Else
                        If bBlankLeft Then
                            sTrtFromTab = " " & sTrtFromTab
                        End If
                        If bBlankRight Then
                            sTrtFromTab = sTrtFromTab & " "
                        End If
                        If bColonRight Then
                            sTrtFromTab = sTrtFromTab & ":"
                        End If
                        If bExclamationMark Then
                            sTrtFromTab = sTrtFromTab & "!"
                        End If
                        sTrtRet = sTrtFromTab
                    End If
                Else
                    ' Stores the new text with application, form name and current time so it can
                    ' be translated later; the caller gets the original back.
                    myBaseBeschriftung.ApplicationName = sAppName
                    myBaseBeschriftung.FormName = parFormName
                    myBaseBeschriftung.Aktualisierung = Now
                    myBaseBeschriftung.Speichern()
                End If
            End If
        Else
            ' Mirror of the branch above with the tables swapped, used by Trt.
            If myBaseAusgaben.Exist > 0 Then
                myBaseAusgaben.Laden()
                Dim sTrtFromTab As String = ""
                Select Case sTransKZ
                    Case "2"
                        sTrtFromTab = myBaseAusgaben.Uebersetzt2
                    Case "3"
                        sTrtFromTab = myBaseAusgaben.Uebersetzt3
                    Case "4"
                        sTrtFromTab = myBaseAusgaben.Uebersetzt4
                End Select
                If String.IsNullOrEmpty(sTrtFromTab) Then
                    If sTransKZ > "2" Then
                        sTrtFromTab = myBaseAusgaben.Uebersetzt2
                    End If
                End If
                If sTrtFromTab Is Nothing OrElse
                            sTrtFromTab = "" Then
                Else
                    If bBlankLeft Then
                        sTrtFromTab = " " & sTrtFromTab
                    End If
                    If bBlankRight Then
                        sTrtFromTab = sTrtFromTab & " "
                    End If
                    If bColonRight Then
                        sTrtFromTab = sTrtFromTab & ":"
                    End If
                    If bExclamationMark Then
                        sTrtFromTab = sTrtFromTab & "!"
                    End If
                    sTrtRet = sTrtFromTab
                End If
            Else
                If myBaseBeschriftung.Exist > 0 Then
                    myBaseBeschriftung.Laden()
                    Dim sTrtFromTab As String = ""
                    Select Case sTransKZ
                        Case "2"
                            sTrtFromTab = myBaseBeschriftung.Uebersetzt2
                        Case "3"
                            sTrtFromTab = myBaseBeschriftung.Uebersetzt3
                        Case "4"
                            sTrtFromTab = myBaseBeschriftung.Uebersetzt4
                    End Select
                    If String.IsNullOrEmpty(sTrtFromTab) Then
                        If sTransKZ > "2" Then
                            sTrtFromTab = myBaseBeschriftung.Uebersetzt2
                        End If
                    End If
                    If sTrtFromTab Is Nothing OrElse
                                sTrtFromTab = "" Then
                    Else
                        If bBlankLeft Then
                            sTrtFromTab = " " & sTrtFromTab
                        End If
                        If bBlankRight Then
                            sTrtFromTab = sTrtFromTab & " "
                        End If
                        If bColonRight Then
                            sTrtFromTab = sTrtFromTab & ":"
                        End If
                        If bExclamationMark Then
                            sTrtFromTab = sTrtFromTab & "!"
                        End If
                        sTrtRet = sTrtFromTab
                    End If
                Else
                    ' New Ausgaben records get no form name, matching the form-independent use of
                    ' Trt.
                    myBaseAusgaben.ApplicationName = sAppName
                    myBaseAusgaben.Aktualisierung = Now
                    myBaseAusgaben.Speichern()
                End If
            End If
        End If
        ' sTrtRet still holds the unmodified original unless a non-empty translation was found.
        Return sTrtRet
    End Function

    ''' <summary>
    ''' Builds the search key and reports through the ByRef flags what was removed. E.g.
    ''' "&amp;Save:" gives key "Save" with colon flag True, and " 'Open' " gives key "Open" with
    ''' both blank flags True.
    ''' </summary>
    Private Function GetCopyOfBearbeitetesOriginalForSearchInDB(parOriginal As String, _
            ByRef parBlankLeft As Boolean, ByRef parBlankRight As Boolean, ByRef parColonRight As Boolean, ByRef parExclamationMark As Boolean) As String
        GetCopyOfBearbeitetesOriginalForSearchInDB = parOriginal
        ' Apostrophes become blanks before the blank flags are taken, so a leading or trailing
        ' apostrophe counts as a blank.
        GetCopyOfBearbeitetesOriginalForSearchInDB = _
            GetCopyOfBearbeitetesOriginalForSearchInDB.Replace("'", " ")
        parBlankLeft = GetCopyOfBearbeitetesOriginalForSearchInDB.StartsWith(" ")
        parBlankRight = GetCopyOfBearbeitetesOriginalForSearchInDB.EndsWith(" ")
        parColonRight = GetCopyOfBearbeitetesOriginalForSearchInDB.EndsWith(":")
        parExclamationMark = GetCopyOfBearbeitetesOriginalForSearchInDB.EndsWith("!")
        ' Only one trailing character is cut, so "Go!!" keeps one "!" in the key; a text cannot
        ' set both flags because only its last character is tested.
        If parColonRight OrElse parExclamationMark Then
            GetCopyOfBearbeitetesOriginalForSearchInDB =
                GetCopyOfBearbeitetesOriginalForSearchInDB.Substring(0, GetCopyOfBearbeitetesOriginalForSearchInDB.Length - 1)
        End If
        ' Removing "&" drops mnemonic markers, so translations are returned and shown without
        ' them.
        GetCopyOfBearbeitetesOriginalForSearchInDB =
            GetCopyOfBearbeitetesOriginalForSearchInDB.Replace("&", "")
        ' Trim comes after the flags were taken, so outer blanks are removed from the key but
        ' remembered.
        GetCopyOfBearbeitetesOriginalForSearchInDB = GetCopyOfBearbeitetesOriginalForSearchInDB.Trim
        GetCopyOfBearbeitetesOriginalForSearchInDB = _
            ModBpIniNET.ReplaceUmlaute(GetCopyOfBearbeitetesOriginalForSearchInDB, False)
    End Function

    ''' <summary>
    ''' Translates ribbon and application menu titles, then walks the menu panes, tabs, quick access
    ''' toolbar items and menu items and the configuration toolbar through TransC1RibbonItem.
    ''' </summary>
    Private Sub TransC1Ribbon(parC1Ribbon As C1.Win.C1Ribbon.C1Ribbon, parFormName As String)
        parC1Ribbon.Text = Translate(parC1Ribbon.Text, True, parFormName, True)
        parC1Ribbon.ApplicationMenu.Text =
                Translate(parC1Ribbon.ApplicationMenu.Text, True, parFormName, True)
        ' A tooltip that was set is replaced by the translated text; an empty tooltip stays empty,
        ' and with translation off tooltips are untouched.
        If Not bTransKZis1 Then
            If parC1Ribbon.ApplicationMenu.ToolTip <> "" Then
                parC1Ribbon.ApplicationMenu.ToolTip = parC1Ribbon.ApplicationMenu.Text
            End If
        End If
        For Each reiterate In parC1Ribbon.ApplicationMenu.BottomPaneItems
            TransC1RibbonItem(parC1RibbonItem:=reiterate, parFormName:=parFormName)
        Next

        For Each reiterate In parC1Ribbon.ApplicationMenu.LeftPaneItems
            TransC1RibbonItem(parC1RibbonItem:=reiterate, parFormName:=parFormName)
        Next

        For Each reiterate In parC1Ribbon.ApplicationMenu.RightPaneItems
            TransC1RibbonItem(parC1RibbonItem:=reiterate, parFormName:=parFormName)
        Next

        For Each reiterate In parC1Ribbon.Tabs
            TransC1RibbonItem(parC1RibbonItem:=reiterate, parFormName:=parFormName)
        Next

        For Each reiterate In parC1Ribbon.Qat.Items
            TransC1RibbonItem(parC1RibbonItem:=reiterate, parFormName:=parFormName)
        Next

        For Each reiterate In parC1Ribbon.Qat.MenuItems
            TransC1RibbonItem(parC1RibbonItem:=reiterate, parFormName:=parFormName)
        Next

        For Each reiterate In parC1Ribbon.ConfigToolBar.Items
            TransC1RibbonItem(parC1RibbonItem:=reiterate, parFormName:=parFormName)
        Next
    End Sub

    ''' <summary>
    ''' Dispatches on the exact runtime type: combo boxes translate Label, other items Text, and
    ''' menus, split buttons, tabs, groups and toolbars recurse into their children. Toolbars have
    ''' no text of their own, and types matching none of the checks are left unchanged.
    ''' </summary>
    Private Sub TransC1RibbonItem(ByVal parC1RibbonItem As Object, parFormName As String)
        Dim cboRibCbo As RibbonComboBox
        Dim cboRibChk As RibbonCheckBox
        Dim cboRibBtn As RibbonButton
        Dim cboRibMnu As RibbonMenu
        Dim cboRibTab As RibbonTab
        Dim cboRibGrp As RibbonGroup
        Dim cboRibTlb As RibbonToolBar
        ConnectTheControlItemHandlesForDrop(parC1RibbonItem)
        ' Checks compare exact types, so a subclass of a listed ribbon type falls through to the
        ' final TypeOf test.
        If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonComboBox) Then
            cboRibCbo = parC1RibbonItem
            cboRibCbo.Label = Translate(cboRibCbo.Label, True, parFormName, True)
            If Not bTransKZis1 Then
                If cboRibCbo.ToolTip <> "" Then
                    cboRibCbo.ToolTip = cboRibCbo.Label
                End If
            End If
        Else
            If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonCheckBox) Then
                cboRibChk = parC1RibbonItem
                cboRibChk.Text = Translate(cboRibChk.Text, True, parFormName, True)
                If Not bTransKZis1 Then
                    If cboRibChk.ToolTip <> "" Then
                        cboRibChk.ToolTip = cboRibChk.Text
                    End If
                End If
            Else
                If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonButton) Then
                    cboRibBtn = parC1RibbonItem
                    cboRibBtn.Text = Translate(cboRibBtn.Text, True, parFormName, True)
                    If Not bTransKZis1 Then
                        If cboRibBtn.ToolTip <> "" Then
                            cboRibBtn.ToolTip = cboRibBtn.Text
                        End If
                    End If
                Else
                    If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonMenu) Then
                        cboRibMnu = parC1RibbonItem
                        cboRibMnu.Text = Translate(cboRibMnu.Text, True, parFormName, True)
                        If Not bTransKZis1 Then
                            If cboRibMnu.ToolTip <> "" Then
                                cboRibMnu.ToolTip = cboRibMnu.Text
                            End If
                        End If
                        ' Menu children are translated with the same form name, so nested menus of
                        ' any depth are covered.
                        For Each reiterate In cboRibMnu.Items
                            TransC1RibbonItem(parC1RibbonItem:=reiterate, parFormName:=parFormName)
                        Next

                    Else
                        If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonSplitButton) Then
                            Dim cboRibSbn As C1.Win.C1Ribbon.RibbonSplitButton
                            cboRibSbn = parC1RibbonItem
                            cboRibSbn.Text = Translate(cboRibSbn.Text, True, parFormName, True)
                            If Not bTransKZis1 Then
                                If cboRibSbn.ToolTip <> "" Then
                                    cboRibSbn.ToolTip = cboRibSbn.Text
                                End If
                            End If
                            For Each reiterate In cboRibSbn.Items
                                TransC1RibbonItem(parC1RibbonItem:=reiterate, parFormName:=parFormName)
                            Next
                        Else

                            If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonTab) Then
                                cboRibTab = parC1RibbonItem
                                cboRibTab.Text = Translate(cboRibTab.Text, True, parFormName, True)
                                If Not bTransKZis1 Then
                                    If cboRibTab.ToolTip <> "" Then
                                        cboRibTab.ToolTip = cboRibTab.Text
                                    End If
                                End If
                                For Each reiterate In cboRibTab.Groups
                                    TransC1RibbonItem(parC1RibbonItem:=reiterate, parFormName:=parFormName)
                                Next
                            Else
                                If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonGroup) Then
                                    cboRibGrp = parC1RibbonItem
                                    cboRibGrp.Text = Translate(cboRibGrp.Text, True, parFormName, True)
                                    If Not bTransKZis1 Then
                                        If cboRibGrp.ToolTip <> "" Then
                                            cboRibGrp.ToolTip = cboRibGrp.Text
                                        End If
                                    End If
                                    For Each reiterate In cboRibGrp.Items
                                        TransC1RibbonItem(parC1RibbonItem:=reiterate, parFormName:=parFormName)
                                    Next
                                Else
                                    If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonToolBar) Then
                                        cboRibTlb = parC1RibbonItem
                                        For Each reiterate In cboRibTlb.Items
                                            TransC1RibbonItem(parC1RibbonItem:=reiterate, parFormName:=parFormName)
                                        Next
                                    Else
                                        ' Catches classes derived from RibbonButton that the
                                        ' exact-type checks above missed.
                                        If TypeOf parC1RibbonItem Is C1.Win.C1Ribbon.RibbonButton Then
                                            With CType(parC1RibbonItem, C1.Win.C1Ribbon.RibbonButton)
                                                .Text = Translate(.Text, True, parFormName, True)
                                                If Not bTransKZis1 Then
                                                    If .ToolTip <> "" Then
                                                        .ToolTip = .Text
                                                    End If
                                                End If
                                            End With
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds key tip scopes: the application menu, tabs and configuration toolbar share one
    ''' collection, the application menu panes share a separate one, and each tab or menu opens a
    ''' new one for its children in SetKeyTipsC1RibbonItem.
    ''' </summary>
    Private Sub SetKeyTipsForC1Ribbon(parC1Ribbon As C1.Win.C1Ribbon.C1Ribbon)
        If parC1Ribbon IsNot Nothing Then
            Dim sText As String = ""
            Dim oSearch As Object = Nothing
            Dim sFoundKeyTip As String = ""
            Dim myAlreadyUsedKeyTips As New Collection
            Dim myAppMenuKeyTips As Collection
            ' The application menu key tip is taken from the fixed text "MainMenu", so it claims
            ' "M" in the top scope before any tab is processed.
            sText = "MainMenu"
            oSearch = parC1Ribbon.ApplicationMenu
            sFoundKeyTip = getKeyTippedStr(oSearch, sText, myAlreadyUsedKeyTips, "")
            parC1Ribbon.ApplicationMenu.KeyTip = sFoundKeyTip
            ' Pane items get their own scope, so their key tips may repeat letters used by the
            ' tabs.
            myAppMenuKeyTips = New Collection
            For Each ItemBP As RibbonItem In parC1Ribbon.ApplicationMenu.BottomPaneItems
                SetKeyTipsC1RibbonItem(ItemBP, myAppMenuKeyTips)
            Next
            For Each ItemLP As RibbonItem In parC1Ribbon.ApplicationMenu.LeftPaneItems
                SetKeyTipsC1RibbonItem(ItemLP, myAppMenuKeyTips)
            Next
            For Each ItemRP As RibbonItem In parC1Ribbon.ApplicationMenu.RightPaneItems
                SetKeyTipsC1RibbonItem(ItemRP, myAppMenuKeyTips)
            Next

            For Each oItem As RibbonTab In parC1Ribbon.Tabs
                SetKeyTipsC1RibbonItem(oItem, myAlreadyUsedKeyTips)
            Next
            For Each oItem As RibbonItem In parC1Ribbon.ConfigToolBar.Items
                SetKeyTipsC1RibbonItem(oItem, myAlreadyUsedKeyTips)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Groups and toolbars get no key tip themselves and pass the caller's collection on, so all
    ''' items in one tab's groups compete for the same letters. Exact types other than those tested
    ''' receive no key tip and are not descended into.
    ''' </summary>
    Private Sub SetKeyTipsC1RibbonItem(parC1RibbonItem As Object, _
                                       parKeyTipsCollection As Collection)
        Dim oObjectWithKeyTipProp As Object = Nothing
        Dim sTextToMakeKeyTip As String = ""
        Dim sFoundKeyTip As String = ""
        ' oObjectWithKeyTipProp stays Nothing for groups and toolbars; a Nothing owner is never
        ' reassigned later in getKeyTippedStr.
        If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonToolBar) OrElse
            parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonGroup) Then
        Else
            oObjectWithKeyTipProp = parC1RibbonItem
        End If
        If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonComboBox) Then
            Dim comboBoxToKeyTip As RibbonComboBox =
                    parC1RibbonItem
            sTextToMakeKeyTip = comboBoxToKeyTip.Label
            sFoundKeyTip = getKeyTippedStr(oObjectWithKeyTipProp, sTextToMakeKeyTip, parKeyTipsCollection)
            comboBoxToKeyTip.KeyTip = sFoundKeyTip
        Else
            If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonCheckBox) Then
                ' The RibbonCheckBox is handled through a RibbonButton variable and gets its key
                ' tip from its Text.
                Dim buttonToKeyTip As C1.Win.C1Ribbon.RibbonButton =
                        CType(parC1RibbonItem, C1.Win.C1Ribbon.RibbonCheckBox)
                sTextToMakeKeyTip = buttonToKeyTip.Text
                sFoundKeyTip = getKeyTippedStr(oObjectWithKeyTipProp, sTextToMakeKeyTip, parKeyTipsCollection)
                buttonToKeyTip.KeyTip = sFoundKeyTip
            Else
                If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonButton) Then
                    Dim buttonToKeyTip As C1.Win.C1Ribbon.RibbonButton =
                            parC1RibbonItem
                    sTextToMakeKeyTip = buttonToKeyTip.Text
                    sFoundKeyTip = getKeyTippedStr(oObjectWithKeyTipProp, sTextToMakeKeyTip, parKeyTipsCollection)
                    buttonToKeyTip.KeyTip = sFoundKeyTip
                Else
                    If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonMenu) Then
                        Dim menuToKeyTip As RibbonMenu = parC1RibbonItem
                        Dim myAlreadyUsedKeyTips As Collection
                        sTextToMakeKeyTip = menuToKeyTip.Text
                        sFoundKeyTip = getKeyTippedStr(oObjectWithKeyTipProp, sTextToMakeKeyTip, parKeyTipsCollection)
                        menuToKeyTip.KeyTip = sFoundKeyTip
                        ' A new collection per menu keeps the letters of menu entries apart from
                        ' those of the level above.
                        myAlreadyUsedKeyTips = New Collection
                        For Each oItem As RibbonItem In menuToKeyTip.Items
                            SetKeyTipsC1RibbonItem(oItem, myAlreadyUsedKeyTips)
                        Next
                    Else
                        If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonTab) Then
                            Dim tabToKeyTip As RibbonTab = parC1RibbonItem
                            Dim myAlreadyUsedKeyTips As Collection
                            sTextToMakeKeyTip = tabToKeyTip.Text
                            sFoundKeyTip = getKeyTippedStr(oObjectWithKeyTipProp, sTextToMakeKeyTip, parKeyTipsCollection)
                            tabToKeyTip.KeyTip = sFoundKeyTip
                            myAlreadyUsedKeyTips = New Collection
                            For Each oItem As RibbonGroup In tabToKeyTip.Groups
                                SetKeyTipsC1RibbonItem(oItem, myAlreadyUsedKeyTips)
                            Next
                        Else
                            ' Items inside a group use the tab's collection received as
                            ' parKeyTipsCollection.
                            If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonGroup) Then
                                Dim groupOnTabToKeyTip As RibbonGroup = parC1RibbonItem
                                For Each oItem As RibbonItem In groupOnTabToKeyTip.Items
                                    SetKeyTipsC1RibbonItem(oItem, parKeyTipsCollection)
                                Next
                            Else
                                If parC1RibbonItem.GetType = GetType(C1.Win.C1Ribbon.RibbonToolBar) Then
                                    Dim toolBarOnTabToKeyTip As RibbonToolBar =
                                    parC1RibbonItem
                                    For Each oItem As RibbonItem In toolBarOnTabToKeyTip.Items
                                        SetKeyTipsC1RibbonItem(oItem, parKeyTipsCollection)
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the shortest free key tip from parText, prefixed by parKeyTip. E.g. "Start" then
    ''' "Send" in one scope: Start gets "S"; for Send "S" is taken, so Start is moved to "SA"
    ''' through its KeyTip property, "S" is blocked, and Send continues with "end" after prefix "S"
    ''' to get "SE".
    ''' </summary>
    Private Function getKeyTippedStr(parObjectWithKeyTipProp As Object, _
                                     parText As String, _
                                     parAlreadyUsedKeyTips As Collection, _
                                     Optional parKeyTip As String = "") As String
        getKeyTippedStr = parText
        Dim sKeyTip As String = ""
        For idx As Integer = 0 To getKeyTippedStr.Length - 1
            ' Candidates are trimmed and upper-cased, so blanks are skipped and "s" and "S" count
            ' as the same key tip.
            sKeyTip = (parKeyTip & getKeyTippedStr.Substring(idx, 1)).Trim.ToUpper
            If sKeyTip.Trim <> "" Then
                ' A free candidate is recorded with its owner so that a later collision can move
                ' that owner.
                If Not parAlreadyUsedKeyTips.Contains(sKeyTip) Then
                    Dim myTextAndObject As New clsTextAndObject
                    myTextAndObject.Text = parText
                    myTextAndObject.MyObject = parObjectWithKeyTipProp
                    parAlreadyUsedKeyTips.Add(myTextAndObject, sKeyTip)
                    Exit For
                Else
                    Dim myFormerTextAndObject As clsTextAndObject
                    Dim myTextAndObject As clsTextAndObject
                    ' The earlier owner loses its single key tip and the entry becomes a "DUMMY"
                    ' with no object, so later items that hit this key tip extend it instead of
                    ' taking it.
                    myFormerTextAndObject = parAlreadyUsedKeyTips(sKeyTip)
                    parAlreadyUsedKeyTips.Remove(sKeyTip)

                    myTextAndObject = New clsTextAndObject
                    myTextAndObject.Text = "DUMMY"
                    myTextAndObject.MyObject = Nothing
                    parAlreadyUsedKeyTips.Add(myTextAndObject, sKeyTip)

                    Dim sTextOfFormerOccupierOfKeyTip As String
                    Dim oObjectWithKeyTipProp As Object
                    Dim sNewKeyTip As String
                    Dim sAufruf As String

                    sTextOfFormerOccupierOfKeyTip = myFormerTextAndObject.Text
                    oObjectWithKeyTipProp = myFormerTextAndObject.MyObject
                    ' The earlier owner gets the first free key tip of the prefix plus a letter
                    ' from A to Z, set through reflection on its KeyTip property.
                    If oObjectWithKeyTipProp IsNot Nothing Then
                        sNewKeyTip = getKeyTippedStr(oObjectWithKeyTipProp, _
                                                     "ABCDEFGHIJKLMNOPQRSTUVWXYZ", parAlreadyUsedKeyTips, sKeyTip)
                        myTextAndObject = New clsTextAndObject
                        myTextAndObject.Text = sTextOfFormerOccupierOfKeyTip
                        myTextAndObject.MyObject = oObjectWithKeyTipProp
                        oObjectWithKeyTipProp.GetType.GetProperty("KeyTip").SetValue(oObjectWithKeyTipProp, sNewKeyTip, Nothing)
                    End If
                    ' When the colliding character is the last of the text, the remaining text is
                    ' empty, the recursive call runs no loop and returns "", so this item ends
                    ' with no key tip.
                    If idx + 1 > getKeyTippedStr.Length - 1 Then
                        sKeyTip = ""
                    End If
                    sAufruf = getKeyTippedStr.Substring(idx + 1)
                    ' The current item continues with the characters after the collision, using
                    ' the blocked key tip as prefix, e.g. "SE" for "Send".
                    sKeyTip = getKeyTippedStr(parObjectWithKeyTipProp, sAufruf, parAlreadyUsedKeyTips, sKeyTip)
                    Exit For
                End If
            End If
        Next
        ' An all-blank text returns "", leaving the caller's KeyTip empty.
        getKeyTippedStr = sKeyTip.ToUpper
    End Function

    ''' <summary>
    ''' Releases the COM object; a later Translate call on this instance creates it again unless an
    ''' earlier creation failed.
    ''' </summary>
    Public Sub ReleaseVB6TranslateServer()
        If objVB6TranslateServer IsNot Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objVB6TranslateServer)
            objVB6TranslateServer = Nothing
        End If
    End Sub

    Private Sub ConnectTheFormDragDropHandles(ByVal parForm As Object)
    End Sub

    Private Sub ConnectTheControlItemHandlesForDrop(ByVal parRibbonItem As Object)
    End Sub

End Class
