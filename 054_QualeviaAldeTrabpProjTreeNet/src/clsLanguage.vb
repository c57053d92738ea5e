Imports _bp.ModBpIniNet
Imports _bp.FunktionenNet

''' <summary>
''' Translates texts through the COM server bp_Translate.cls_Trans when it can be created, and
''' otherwise through the Beschriftung and Ausgaben tables of the language database, recording
''' originals found in neither.
''' </summary>
Public Class clsLanguage

    ' Variables for DotNet Version
    Dim objVB6TranslateServer As Object = Nothing  'object is necessary to hold interface to vb6 server. Late binding doesn't work in loop when server throws an error
    ''' <summary>
    ''' "1" means no translation; "2" to "4" select the columns Uebersetzt2 to Uebersetzt4. Read
    ''' once per instance.
    ''' </summary>
    Private sTransKZ As String = Bechwin_Eintrag("Programm Version", "Sprache", 1)
    Private sAlwaysAddTextToLanguageDB As String = ""
    Private sLanguageDBName As String = WinPfad("SYSTEM") & Bechwin_Eintrag("Programm Version", "TransFile", "LANGUAGE2.BP3DB")
    ''' <summary>
    ''' Executable file name without its folder; the +1 skips the separator. Example:
    ''' "C:\App\Tool.exe" with startup path "C:\App" gives "Tool.exe".
    ''' </summary>
    Private sAppName As String = Application.ExecutablePath.Substring(Application.StartupPath.Length + 1)
    ''' <summary>
    ''' Fixed at construction; a changed setting needs a new instance.
    ''' </summary>
    Private bTransKZis1 As Boolean = sTransKZ = "1"
    Private bLanguageDBNotFound As Boolean

    Public Sub New()
        ' In development mode, read whether missing originals are always added to the language db
        If bIstEntwicklungNET() AndAlso sAlwaysAddTextToLanguageDB = "" Then
            sAlwaysAddTextToLanguageDB = Bechwin_Eintrag("Programm Version", "AlwaysAddText", "NO")
        End If
    End Sub

    Private Sub ConnectTheFormDragDropHandles(ByVal parForm As Object)

    End Sub


    Private Sub ConnectTheControlItemHandlesForDrop(ByVal parRibbonItem As Object)

    End Sub

    ''' <summary>
    ''' Translates text for a form and/or its controls
    ''' 
    ''' </summary>
    ''' <param name="parForm"></param>
    ''' <param name="parC1Ribbon"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TransForm(ByVal parForm As Form, Optional parC1Ribbon As Object = Nothing) As Boolean

        Dim b As Boolean = True
        Dim bWithoutTranslate As Boolean = False

        ' If the language db name is LANGUAGE.BP3DB and a LANGUAGE2.BP3DB exists, we use this one!
        If (sLanguageDBName.ToUpper().EndsWith("LANGUAGE.BP3DB".ToUpper())) Then
            ' Checked on every call, so a LANGUAGE2.BP3DB created after startup is picked up.
            If uexistNet(WinPfad("SYSTEM") & "LANGUAGE2.BP3DB") Then
                sLanguageDBName = WinPfad("SYSTEM") & "LANGUAGE2.BP3DB"
                bLanguageDBNotFound = False
            End If
        End If

        ' With language "1" the form is left untouched even when AlwaysAddText is YES, so no form
        ' texts are recorded from here. The result is always True.
        If (bTransKZis1 = True Or bLanguageDBNotFound = True) AndAlso bWithoutTranslate = False Then
            Return b
        End If

        ' Form-level texts search Beschriftung first and record the form name with any inserted
        ' original.
        parForm.Text = Translate(parForm.Text, True, parForm.Name, True)

        ' Handle ContextMenu
        If Not parForm.ContextMenuStrip Is Nothing Then
            ' The exact type check skips separators and any class derived from ToolStripMenuItem.
            For Each tsmi As ToolStripItem In parForm.ContextMenuStrip.Items
                If tsmi.GetType() Is GetType(ToolStripMenuItem) Then
                    TransToolStripMenuItem(tsmi, parForm.Name)
                End If
            Next
        End If

        ' All Controls
        For Each ctrl As Control In parForm.Controls
            TransControl(ctrl, parForm.Name)
        Next

        Return b
    End Function

    Private Sub TransControl(ByVal parControl As Control, ByVal parFormName As String)

        ' Any exception silently ends the remaining steps for this control; the caller's loop
        ' still continues with the next sibling.
        Try
            parControl.Text = Translate(parControl.Text, True, parFormName, True)

            For Each ctrl As Control In parControl.Controls
                TransControl(ctrl, parFormName)
            Next

            If parControl.GetType() Is GetType(MenuStrip) Then
                ' Menu items get their text and dropdowns translated, but not their tooltips.
                For Each tsmi As ToolStripItem In CType(parControl, MenuStrip).Items
                    If TypeOf tsmi Is ToolStripMenuItem Then
                        TransToolStripMenuItem(CType(tsmi, ToolStripMenuItem), parFormName)
                    End If
                Next
            End If

            Dim myContextMenuStripProperty As System.Reflection.PropertyInfo = parControl.GetType().GetProperty("ContextMenuStrip")
            If Not myContextMenuStripProperty Is Nothing Then
                ' Handle ContextMenu
                Dim oControlContextMenuStrip As ContextMenuStrip = myContextMenuStripProperty.GetValue(parControl, Nothing)
                If Not oControlContextMenuStrip Is Nothing Then
                    For Each tsmi As ToolStripItem In oControlContextMenuStrip.Items
                        If tsmi.GetType() Is GetType(ToolStripMenuItem) Then
                            TransToolStripMenuItem(tsmi, parFormName)
                        End If
                    Next
                End If
            End If

            ' GetType Is compares exact types, so MenuStrip and StatusStrip do not enter this
            ' branch even though both derive from ToolStrip.
            If parControl.GetType() Is GetType(ToolStrip) Then
                For Each tsmi As ToolStripItem In CType(parControl, ToolStrip).Items
                    ' Top-level items only; dropdowns of ToolStrip buttons are not walked.
                    TransToolStripItem(tsmi, parFormName)
                Next
            End If

            If parControl.GetType() Is GetType(StatusStrip) Then
                For Each tsmi As ToolStripItem In CType(parControl, ToolStrip).Items
                    TransToolStripItem(tsmi, parFormName)
                Next
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Recurses through all dropdown levels; only ToolStripMenuItem children are translated.
    ''' </summary>
    Private Sub TransToolStripMenuItem(ByVal parToolStripMenuItem As ToolStripMenuItem, ByVal parFormName As String)

        ' Translate ToolStripMenuItem and add Submenus
        parToolStripMenuItem.Text = Translate(parToolStripMenuItem.Text, True, parFormName, True)
        For Each tsmi As ToolStripItem In parToolStripMenuItem.DropDownItems
            If tsmi.GetType() Is GetType(ToolStripMenuItem) Then
                Dim tsmiValue As ToolStripMenuItem = CType(tsmi, ToolStripMenuItem)
                TransToolStripMenuItem(tsmiValue, parFormName)
            End If
        Next

    End Sub

    Private Sub TransToolStripItem(ByVal parToolStripItem As ToolStripItem, ByVal parFormName As String)

        ' Translate ToolStripMenuItem and add Submenus
        parToolStripItem.Text = Translate(parToolStripItem.Text, True, parFormName, True)
        ' Tooltips are translated only for ToolStrip and StatusStrip items.
        parToolStripItem.ToolTipText = Translate(parToolStripItem.ToolTipText, True, parFormName, True)

    End Sub


    Public Function Trt(ByVal parOriginal As String) As String
        ' Free texts search Ausgaben first and are recorded without a form name.
        Return Translate(parOriginal, False, "", True)
    End Function

    ''' <summary>
    ''' Translates one string.
    ''' Will look for the translated string in the DB using the parOriginalString.
    ''' If does not find it, saves the parOriginal in the db.
    ''' When no translation is used, originals are only saved if the automatic mode
    ''' was enabled in development mode ([Programm Version] AlwaysAddText = Yes).
    ''' </summary>
    ''' <param name="parOriginalString"></param>
    ''' <param name="parFirstSearchTabBeschriftung"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overloads Function Translate(ByVal parOriginalString As String, ByVal parFirstSearchTabBeschriftung As Boolean, ByVal parFormName As String, ByVal parDotNetControl As Boolean) As String

        ' Boolean used to check if we encountered a problem with vb6 translate dll
        Static bTranslateErrorWithOriginal As Boolean = False

        Dim bAutomInsFehlendeOrgThroughIni As Boolean = False
        ' Only "YES", in any letter case, enables recording of missing originals.
        bAutomInsFehlendeOrgThroughIni = (sAlwaysAddTextToLanguageDB.ToUpper() = "YES")


        ' Language "1" without recording returns the text as it is, before any COM or database
        ' access.
        If bTransKZis1 AndAlso Not bAutomInsFehlendeOrgThroughIni Then
            Return parOriginalString
        End If


        ' Calls the dll that translates
        '   When using premium client dll, first attempt tu use premium client dll bp_Translate.cls_Trans
        '   If premium client was not installed, then use this app's dotnet translate class.
        If objVB6TranslateServer Is Nothing AndAlso bTranslateErrorWithOriginal = False Then
            ' The Static flag belongs to this instance; after one failed CreateObject the server
            ' is not tried again and every call goes to the database.
            Try
                ' Create premium Client instance of translate dll
                objVB6TranslateServer = CreateObject("bp_Translate.cls_Trans")
                bTranslateErrorWithOriginal = False

            Catch ex As Exception
                bTranslateErrorWithOriginal = True
            End Try
        End If


        If Not objVB6TranslateServer Is Nothing Then
            ' Nothing or "" returns "" without asking the server.
            If parOriginalString Is Nothing OrElse parOriginalString = "" Then
                Translate = ""
                GoTo lExit
            End If

            If bTransKZis1 AndAlso Not bAutomInsFehlendeOrgThroughIni Then
                Return parOriginalString
            End If

            Dim sTranslation As String = ""

            ' Late-bound call with the second argument omitted; a Nothing or empty result falls
            ' through to the database lookup.
            sTranslation = objVB6TranslateServer.GetTrt(parOriginalString, , sAppName, False)

            If Not sTranslation Is Nothing AndAlso Not sTranslation = "" Then
                Translate = sTranslation
                GoTo lExit
            End If
        End If


        ' Repeated here so Trt callers that never pass through TransForm also switch databases.
        If (sLanguageDBName.ToUpper().EndsWith("LANGUAGE.BP3DB".ToUpper())) Then
            If uexistNet(WinPfad("SYSTEM") & "LANGUAGE2.BP3DB") Then
                sLanguageDBName = WinPfad("SYSTEM") & "LANGUAGE2.BP3DB"
                bLanguageDBNotFound = False
            End If
        End If

        ' Recording path: the original is stored if missing but always returned unchanged.
        If bTransKZis1 = True Or bLanguageDBNotFound = True Then

            If parOriginalString Is Nothing Then
                Return ""
            End If

            If sAlwaysAddTextToLanguageDB.ToUpper() = "YES" Then
                Dim sOriginal As String = parOriginalString

                Dim bBlankLeft As Boolean = False
                Dim bBlankRight As Boolean = False
                Dim bColonRight As Boolean = False
                Dim bExclamationMark2 As Boolean = False

                ' Lookup uses the normalized key; the returned flags are not needed on this path.
                sOriginal = GetCopyOfBearbeitetesOriginalForSearchInDB(sOriginal, bBlankLeft, bBlankRight, bColonRight, bExclamationMark2)

                ' Check existence of translation in both Tables Beschriftung and Ausgaben.
                Dim os2 As New cBaseAusgaben
                os2.FullDatabaseName = sLanguageDBName
                os2.Original = sOriginal
                Dim Beschriftung2 As New cBaseBeschriftung
                Beschriftung2.FullDatabaseName = sLanguageDBName
                Beschriftung2.Original = sOriginal

                ' Check if Tab Beschriftung is multifunctional (like in ArtFetch) or if the translation table for each tab is in the corresponding table.
                ' If the second case, parFirstsearchTabBeschriftung is True and we check first in table Beschriftung, then in Ausgaben table.
                ' If first case, parFirstsearchTabBeschriftung is False and we check first in Ausgaben, then in Beschriftung table.
                If parFirstSearchTabBeschriftung = True Then
                    ' The original is inserted only when neither table has it; Beschriftung rows
                    ' get the form name, Ausgaben rows do not.
                    If Beschriftung2.Exist() <= 0 AndAlso os2.Exist() <= 0 Then
                        ' Insert Original in Beschriftung table
                        Beschriftung2.ApplicationName = sAppName
                        Beschriftung2.FormName = parFormName
                        Beschriftung2.Aktualisierung = Now
                        Beschriftung2.Speichern()
                    End If
                Else
                    If os2.Exist() <= 0 AndAlso Beschriftung2.Exist() <= 0 Then
                        ' Insert original in Ausgaben table
                        os2.ApplicationName = sAppName
                        os2.Aktualisierung = Now
                        os2.Speichern()
                    End If
                End If
            End If

            ' Returned exactly as passed, including mnemonics and surrounding blanks.
            Return parOriginalString
        End If

        If parOriginalString Is Nothing Then
            Translate = ""
            GoTo lExit
        End If

        Dim sOrg As String
        sOrg = parOriginalString

        ' Store copy in separate string which we will modify
        Dim Translation As String
        Translation = sOrg

        Dim bBlank_left As Boolean = False
        Dim bBlank_right As Boolean = False
        Dim bColon_right As Boolean = False
        Dim bExclamationMark As Boolean = False

        ' Variable used to search for translation in database
        Dim sOrgForSearchInDB As String
        ' Worked example: "&Open:" gives the key "Open" with the colon flag set; a stored
        ' translation "Abrir" comes back as "Abrir:". The mnemonic is not restored.
        sOrgForSearchInDB = GetCopyOfBearbeitetesOriginalForSearchInDB(sOrg, bBlank_left, bBlank_right, bColon_right, bExclamationMark)

        ' Check existence of translation in both Tables Beschriftung and Ausgaben.
        Dim os As New cBaseAusgaben
        os.FullDatabaseName = sLanguageDBName
        os.Original = sOrgForSearchInDB
        Dim Beschriftung As New cBaseBeschriftung
        Beschriftung.FullDatabaseName = sLanguageDBName
        Beschriftung.Original = sOrgForSearchInDB


        ' Check if Tab Beschriftung is multifunctional (like in ArtFetch) or if the translation table for each tab is in the corresponding table.
        ' If the second case, parFirstsearchTabBeschriftung is True and we check first in table Beschriftung, then in Ausgaben table.
        ' If first case, parFirstsearchTabBeschriftung is False and we check first in Ausgaben, then in Beschriftung table.
        If (parFirstSearchTabBeschriftung = True) Then
            If Beschriftung.Exist() > 0 Then
                Beschriftung.Laden()
                Dim sTranslation As String = ""
                Select Case sTransKZ
                    Case "2"
                        sTranslation = Beschriftung.Uebersetzt2

                    Case "3"
                        sTranslation = Beschriftung.Uebersetzt3

                    Case "4"
                        sTranslation = Beschriftung.Uebersetzt4

                End Select

                ' String comparison: "3" and "4" fall back to Uebersetzt2 when their own column is
                ' empty, and so does any code sorting after "2", such as "5". Other codes leave
                ' the result empty.
                If String.IsNullOrEmpty(sTranslation) AndAlso sTransKZ > "2" Then
                    sTranslation = Beschriftung.Uebersetzt2
                End If

                ' An empty result keeps the original unchanged, mnemonic included.
                If sTranslation <> "" Then
                    ' At most one trailing flag is set, since each tests only the last character.
                    If bBlank_left Then sTranslation = " " & sTranslation
                    If bBlank_right Then sTranslation = sTranslation & " "
                    If bColon_right Then sTranslation = sTranslation & ":"
                    If bExclamationMark Then sTranslation = sTranslation & "!"

                    Translation = sTranslation
                End If
            Else
                ' Not in Beschriftung: Ausgaben is tried next; if neither has the key, it is
                ' inserted into Beschriftung.
                If os.Exist() > 0 Then
                    os.Laden()
                    Dim sTranslation As String = ""
                    Select Case sTransKZ
                        Case "2"
                            sTranslation = os.Uebersetzt2

                        Case "3"
                            sTranslation = os.Uebersetzt3

                        Case "4"
                            sTranslation = os.Uebersetzt4

                    End Select

                    If String.IsNullOrEmpty(sTranslation) AndAlso sTransKZ > "2" Then
                        sTranslation = os.Uebersetzt2
                    End If

                    If sTranslation <> "" Then
                        If bBlank_left Then sTranslation = " " & sTranslation
                        If bBlank_right Then sTranslation = sTranslation & " "
                        If bColon_right Then sTranslation = sTranslation & ":"
                        If bExclamationMark Then sTranslation = sTranslation & "!"

                        Translation = sTranslation
                    End If
                Else
                    ' Insert original in Beschriftung table
                    Beschriftung.ApplicationName = sAppName
                    ' The stored original is the normalized key, so it carries no ampersand and no
                    ' trailing colon or exclamation mark.
                    Beschriftung.FormName = parFormName
                    Beschriftung.Aktualisierung = Now
                    Beschriftung.Speichern()
                End If
            End If

        Else
            ' Ausgaben-first order, used by Trt; the same fallback and decoration rules apply.
            If os.Exist() > 0 Then

                os.Laden()
                Dim sTranslation As String = ""
                Select Case sTransKZ
                    Case "2"
                        sTranslation = os.Uebersetzt2

                    Case "3"
                        sTranslation = os.Uebersetzt3

                    Case "4"
                        sTranslation = os.Uebersetzt4

                End Select

                If String.IsNullOrEmpty(sTranslation) AndAlso sTransKZ > "2" Then
                    sTranslation = os.Uebersetzt2
                End If

                If sTranslation <> "" Then
                    If bBlank_left Then sTranslation = " " & sTranslation
                    If bBlank_right Then sTranslation = sTranslation & " "
                    If bColon_right Then sTranslation = sTranslation & ":"
                    If bExclamationMark Then sTranslation = sTranslation & "!"

                    Translation = sTranslation
                End If
            Else
                If Beschriftung.Exist() > 0 Then
                    Beschriftung.Laden()
                    Dim sTranslation As String = ""
                    Select Case sTransKZ
                        Case "2"
                            sTranslation = Beschriftung.Uebersetzt2

                        Case "3"
                            sTranslation = Beschriftung.Uebersetzt3

                        Case "4"
                            sTranslation = Beschriftung.Uebersetzt4

                    End Select

                    If String.IsNullOrEmpty(sTranslation) AndAlso sTransKZ > "2" Then
                        sTranslation = Beschriftung.Uebersetzt2
                    End If

                    If sTranslation <> "" Then
                        If bBlank_left Then sTranslation = " " & sTranslation
                        If bBlank_right Then sTranslation = sTranslation & " "
                        If bColon_right Then sTranslation = sTranslation & ":"
                        If bExclamationMark Then sTranslation = sTranslation & "!"

                        Translation = sTranslation
                    End If
                Else
                    ' Inserted without a form name, unlike the Beschriftung insert.
                    os.ApplicationName = sAppName
                    ' notwendig um gleich eingefügte Memos mit Klartext anzuzeigen
                    os.Aktualisierung = Now
                    os.Speichern()
                End If
            End If
        End If

        Translate = Translation

' Exits through the function's return variable, so each jump here must assign Translate first.
lExit:

    End Function

    Private Function GetCopyOfBearbeitetesOriginalForSearchInDB(ByVal parOriginal As String, ByRef parBlankLeft As Boolean, ByRef parBlankRight As Boolean, ByRef parColonRight As Boolean, ByRef parExclamationMark As Boolean) As String
        ' Builds the lookup key and reports which decorations were removed so they can be put back
        ' on the translation. Ampersands are dropped and never restored.
        GetCopyOfBearbeitetesOriginalForSearchInDB = parOriginal

        ' Replace quote
        GetCopyOfBearbeitetesOriginalForSearchInDB = GetCopyOfBearbeitetesOriginalForSearchInDB.Replace("'", " ")

        ' Store if blank left or right found
        parBlankLeft = GetCopyOfBearbeitetesOriginalForSearchInDB.StartsWith(" ")
        ' Apostrophes were turned into blanks first, so "'Name'" sets both blank flags. Only the
        ' last character counts: "Name: " ends with a blank, so the colon stays in the key.
        parBlankRight = GetCopyOfBearbeitetesOriginalForSearchInDB.EndsWith(" ")


        ' Store if colon found at the end
        parColonRight = GetCopyOfBearbeitetesOriginalForSearchInDB.EndsWith(":")

        ' Store if exclamation mark found at the end
        parExclamationMark = GetCopyOfBearbeitetesOriginalForSearchInDB.EndsWith("!")

        ' Remove all titlebar sonderzeichen
        If parColonRight OrElse parExclamationMark Then
            ' Exactly one character is removed; colon and exclamation mark cannot both be last.
            GetCopyOfBearbeitetesOriginalForSearchInDB = GetCopyOfBearbeitetesOriginalForSearchInDB.Substring(0, GetCopyOfBearbeitetesOriginalForSearchInDB.Length - 1)
        End If

        ' Remove all "Unterstriche"
        GetCopyOfBearbeitetesOriginalForSearchInDB = GetCopyOfBearbeitetesOriginalForSearchInDB.Replace("&", "")

        ' Trim string
        GetCopyOfBearbeitetesOriginalForSearchInDB = GetCopyOfBearbeitetesOriginalForSearchInDB.Trim

        ' Remove umlauts 
        GetCopyOfBearbeitetesOriginalForSearchInDB = ReplaceUmlaute(GetCopyOfBearbeitetesOriginalForSearchInDB, False)
    End Function

    ''' <summary>
    ''' Releases interface to vb6 server. Used in method DestroyTranslateServer in module ModAllgTran
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReleaseVB6TranslateServer()
        If Not objVB6TranslateServer Is Nothing Then
            ' Setting the field to Nothing lets the next Translate call create a fresh server.
            Runtime.InteropServices.Marshal.ReleaseComObject(objVB6TranslateServer)
            objVB6TranslateServer = Nothing
        End If
    End Sub

End Class
