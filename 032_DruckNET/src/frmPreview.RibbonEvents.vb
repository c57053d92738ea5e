' Handles the commands of the print preview's ribbon: printing, zoom, page layout, page
' navigation, mouse mode, the outline, thumbnail and search panels, the exports, and print options
' passed to Calletra_Schreiben. Most click commands arrive through one central RibbonEvent handler
' that identifies the clicked item by reference; the remaining buttons have their own Click
' handlers. The shared flags _isUpdating, _RestartRequired, _ForceRestart and ComeFromCrash
' connect these handlers with the rest of the form. ComeFromCrash is cleared once the form is
' shown, and this changes how ThreadExceptionHandler reacts. A nested comparer sorts ListView
' items by the number embedded in their text.
Imports System.Threading
Imports System.Reflection
Imports BPCoreLib
Imports TXTextControl
Imports C1.C1Preview
Imports C1.Win.C1Ribbon
Imports System.Runtime.CompilerServices
Imports C1.Win.C1Report
Imports Microsoft.VisualBasic.ApplicationServices


Partial Public Class frmPreview
    Inherits C1.Win.C1Ribbon.C1RibbonForm



    ''' <summary>
    ''' Click items are tested in a fixed order, and a matching branch usually returns at once, so
    ''' each click triggers at most one action. ValueChanged is used only for the page number box.
    ''' </summary>
    Private Sub rbnMain_RibbonEvent(sender As Object, e As RibbonEventArgs) Handles rbnMain.RibbonEvent

        If e.EventType = RibbonEventType.Click Then
            ' print the document
            If e.Item Is rbtnPrint OrElse e.Item Is rbtnPrint2 Then
                C1Preview.PreviewPane.Print()
                Return
            End If

            ' specific zoom mode
            If e.Item Is rbtnZoomFitToWindow Then
                C1Preview.PreviewPane.ZoomMode = C1.Win.C1Preview.ZoomModeEnum.WholePage
                Return
            End If

            ' Items in the zoom drop-down carry their percentage in Tag, so a tag of "150" gives a
            ' ZoomFactor of 1.5. An empty or non-numeric tag leaves the zoom unchanged and does
            ' not fall through to the navigation checks below.
            If TypeOf e.Item.Parent Is RibbonMenu AndAlso e.Item.Parent Is rbtnZoom Then
                ' a custom scaling
                Dim s As String = CStr(e.Item.Tag)
                If s <> "" AndAlso IsNumeric(s) Then
                    C1Preview.PreviewPane.ZoomFactor = CDbl(s) / 100
                    Return
                End If

            ElseIf e.Item Is rbtnZoomOnePage Then
                ' page layout
                Using New C1.Win.C1Preview.C1PreviewPane.LayoutSection(C1Preview.PreviewPane, C1.Win.C1Preview.HistorySavedActionsEnum.All)
                    ' All five settings are made inside the LayoutSection scope opened above,
                    ' which ends at End Using. Single-page layout is one column by one row, with
                    ' the whole page fitted to the window.
                    C1Preview.PreviewPane.Continuous = False
                    C1Preview.PreviewPane.PageLayout = C1.Win.C1Preview.PageLayoutEnum.Single
                    C1Preview.PreviewPane.Cols = 1
                    C1Preview.PreviewPane.Rows = 1
                    C1Preview.PreviewPane.ZoomMode = C1.Win.C1Preview.ZoomModeEnum.WholePage
                End Using

            ElseIf e.Item Is rbtnZoomTwoPages Or _
               e.Item Is rbtnZoomFourPages Or _
               e.Item Is rbtnZoomEightPages Or _
               e.Item Is rbtnZoomTwelvePages Then
                ' The Tag holds "rows,cols". For example, "2,4" gives Rows = 2 and Cols = 4. A tag
                ' that does not split into exactly two parts is ignored, and a part that is not an
                ' integer makes CInt throw.
                Dim s As String = CStr(e.Item.Tag)
                If s <> "" Then
                    Dim parts() As String = s.Split(","c)
                    If parts.Length = 2 Then
                        Using New C1.Win.C1Preview.C1PreviewPane.LayoutSection(C1Preview.PreviewPane, C1.Win.C1Preview.HistorySavedActionsEnum.All)
                            C1Preview.PreviewPane.Continuous = False
                            C1Preview.PreviewPane.PageLayout = C1.Win.C1Preview.PageLayoutEnum.Custom
                            C1Preview.PreviewPane.Cols = CInt(parts(1))
                            C1Preview.PreviewPane.Rows = CInt(parts(0))
                        End Using
                    End If
                End If

            Else
                ' page navigation
                If e.Item Is rbtnFirstPage Then
                    C1Preview.PreviewPane.StartPageIdx = 0
                    Return
                End If
                If e.Item Is rbtnPreviousPage Then
                    ' The start page moves relative to the current one. No range check is made
                    ' here, so the value is handed to the pane as is.
                    C1Preview.PreviewPane.StartPageIdx -= 1
                    Return
                End If
                If e.Item Is rbtnNextPage Then
                    C1Preview.PreviewPane.StartPageIdx += 1
                    Return
                End If
                If e.Item Is rbtnLastPage Then
                    ' StartPageIdx is zero-based, so a document with 10 pages jumps to index 9.
                    C1Preview.PreviewPane.StartPageIdx = C1Preview.PreviewPane.Pages.Count - 1
                    Return
                End If

                ' mouse mode
                If e.Item Is rbtnHandTool Then
                    C1Preview.PreviewPane.MouseMode = C1.Win.C1Preview.MouseModeEnum.Pan
                    Return
                End If
                If e.Item Is rbtnTextSelectTool Then
                    C1Preview.PreviewPane.MouseMode = C1.Win.C1Preview.MouseModeEnum.TextSelect
                    Return
                End If

                'bring up the outline view
                If e.Item Is rbtnOutline Then
                    ' The outline view's grandparent is taken to be the TabControl. Tab 1 shows
                    ' the outline and tab 0 the thumbnails, and both branches reach the control
                    ' through the same path. UpdateUI runs after the switch.
                    Dim mpss As TabControl = C1Preview.PreviewOutlineView.Parent.Parent
                    mpss.SelectedIndex = 1
                    Me.ActiveControl = C1Preview.PreviewOutlineView
                    UpdateUI()
                    Return
                End If

                ' bring up the thumbnail view
                If e.Item Is rbtnPages Then
                    Dim mpts As TabControl = C1Preview.PreviewOutlineView.Parent.Parent
                    mpts.SelectedIndex = 0
                    Me.ActiveControl = C1Preview.PreviewNavigationPanel
                    UpdateUI()
                    Return
                End If

                ' bring up find toolbar
                If e.Item Is rbtnSearch Then
                    ' The search panel is sized to its contents before it is shown. Focus then
                    ' goes to the third child of its first child control, so this depends on the
                    ' order of those controls.
                    C1Preview.PreviewTextSearchPanel.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
                    C1Preview.PreviewTextSearchPanel.AutoSize = True
                    C1Preview.PreviewTextSearchPanel.Show()
                    Dim cs As ContainerControl = C1Preview.PreviewTextSearchPanel
                    cs.ActiveControl = C1Preview.PreviewTextSearchPanel.Controls(0).Controls(2)
                    Return
                End If
            End If

        ElseIf e.EventType = RibbonEventType.ValueChanged Then
            'change the page
            If e.Item Is rebPageNo AndAlso IsNumeric(rebPageNo.Text) Then
                ' The box shows page numbers starting at 1, while StartPageIdx starts at 0.
                ' Entering "3" therefore sets index 2. Text that is not numeric is ignored.
                C1Preview.PreviewPane.StartPageIdx = CInt(rebPageNo.Text) - 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' The zoom is skipped while the pane is busy or _isUpdating is True. A slider value of 75
    ''' becomes a ZoomFactor of 0.75. If setting it throws, the same value is tried once more, but
    ''' only if the pane is not busy by then.
    ''' </summary>
    Private Sub rtbZoom_Scroll(sender As Object, e As EventArgs) Handles rtbZoom.Scroll
        If Not C1Preview.PreviewPane.Busy AndAlso Not _isUpdating Then
            Try
                C1Preview.PreviewPane.ZoomFactor = rtbZoom.Value / 100
            Catch ex As Exception
                If Not C1Preview.PreviewPane.Busy Then
                    C1Preview.PreviewPane.ZoomFactor = rtbZoom.Value / 100
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' One handler serves four buttons, and sender decides which one was clicked. Continuous
    ''' selects scrolling versus paging, and PageLayout selects single versus facing pages, giving
    ''' the four combinations.
    ''' </summary>
    Private Sub rbtnViewSinglePage_Click(sender As Object, e As EventArgs) Handles rbtnViewSinglePage.Click, _
        rbtnViewContinuous.Click, rbtnViewPagesFacing.Click, _
        rbtnViewPagesFacingContinuous.Click
        Using New C1.Win.C1Preview.C1PreviewPane.LayoutSection(C1Preview.PreviewPane, C1.Win.C1Preview.HistorySavedActionsEnum.All)
            If CType(sender, RibbonItem) Is rbtnViewSinglePage Then
                C1Preview.PreviewPane.Continuous = False
                C1Preview.PreviewPane.PageLayout = C1.Win.C1Preview.PageLayoutEnum.Single
            ElseIf CType(sender, RibbonItem) Is rbtnViewContinuous Then
                C1Preview.PreviewPane.Continuous = True
                C1Preview.PreviewPane.PageLayout = C1.Win.C1Preview.PageLayoutEnum.Single
            ElseIf CType(sender, RibbonItem) Is rbtnViewPagesFacing Then
                C1Preview.PreviewPane.Continuous = False
                C1Preview.PreviewPane.PageLayout = C1.Win.C1Preview.PageLayoutEnum.PagesFacing
            ElseIf CType(sender, RibbonItem) Is rbtnViewPagesFacingContinuous Then
                C1Preview.PreviewPane.Continuous = True
                C1Preview.PreviewPane.PageLayout = C1.Win.C1Preview.PageLayoutEnum.PagesFacing
            End If
        End Using
    End Sub

    Private Sub RibbonButtonPDF_Click(sender As Object, e As EventArgs) Handles RibbonButtonPDF.Click
        Export_To_PDF()
    End Sub

    Private Sub RibbonButtonRTF_Click(sender As Object, e As EventArgs) Handles RibbonButtonRTF.Click
        Export_To_RTF()
    End Sub

    Private Sub RibbonButtonHTML_Click(sender As Object, e As EventArgs) Handles RibbonButtonHTML.Click
        Export_To_HTML()
    End Sub

    Private Sub RibbonButtonRand_Click(sender As Object, e As EventArgs) Handles RibbonButtonRand.Click
        ' This calls the menu item's handler with both arguments as Nothing, so that handler must
        ' not use sender or e.
        EinstellenUntererRandToolStripMenuItem_Click(Nothing, Nothing)
    End Sub

    Private Sub RibbonCheckBoxVDialog_CheckedChanged(sender As Object, e As EventArgs) Handles RibbonCheckBoxVDialog.CheckedChanged
        ' CInt on a Boolean yields -1 for True and 0 for False, so those are the values passed for
        ' Vorschau_Ohne_Dialog.
        Calletra_Schreiben("DRUCKOPT", "Vorschau_Ohne_Dialog", CInt(RibbonCheckBoxVDialog.Checked))
    End Sub

    Private Sub rbtnPrint2_Click(sender As Object, e As EventArgs) Handles rbtnPrint2.Click
        rbtnPrint_Click(Nothing, Nothing)
    End Sub

    Private Sub rbtnRTF2_Click(sender As Object, e As EventArgs) Handles rbtnRTF2.Click
        Export_To_RTF()
    End Sub

    Private Sub rbtnHTML2_Click(sender As Object, e As EventArgs) Handles rbtnHTML2.Click
        Export_To_HTML()
    End Sub

    Private Sub rbtnPDF2_Click(sender As Object, e As EventArgs) Handles rbtnPDF2.Click
        Export_To_PDF()
    End Sub

    Private Sub rbtnClose_Click(sender As Object, e As EventArgs) Handles rbtnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The node's Tag is expected to hold a DocumentLocation. A node without one, or with a Tag of
    ''' another type, makes CType throw, and the empty Catch turns the selection into a no-op.
    ''' </summary>
    Private Sub C1Preview_PreviewOutlineView_AfterSelect(sender As Object, e As TreeViewEventArgs)
        Try
            Dim loc As C1.C1Preview.DocumentLocation = CType(e.Node.Tag, C1.C1Preview.DocumentLocation)
            If loc IsNot Nothing Then
                C1Preview.PreviewPane.GotoDocumentLocation(loc)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RibbonCheckBoxAbstand_CheckedChanged(sender As Object, e As EventArgs) Handles RibbonCheckBoxAbstand.CheckedChanged
        ' While the form is not visible, for example when the checkbox gets its initial state, the
        ' value is neither passed on nor used to flag a restart.
        If Me.Visible = False Then Exit Sub
        Calletra_Schreiben("DRUCKOPT", "Langtext_verkleinern", CInt(RibbonCheckBoxAbstand.Checked))
        ' Only flags that a restart is needed. This handler does not perform the restart.
        _RestartRequired = True
    End Sub

    Private Sub RibbonCheckBoxRestartDruck_CheckedChanged(sender As Object, e As EventArgs) Handles RibbonCheckBoxRestartDruck.CheckedChanged
        If Me.Visible = False Then Exit Sub
        Calletra_Schreiben("DRUCKOPT", "RestartAfterChange", CInt(RibbonCheckBoxRestartDruck.Checked))
        ' _ForceRestart mirrors the checkbox, and the stored value is -1 or 0 as in the other
        ' option handlers.
        _ForceRestart = RibbonCheckBoxRestartDruck.Checked
    End Sub

    ''' <summary>
    ''' Applies the slider's final value when the mouse is released. Unlike the Scroll handler, this
    ''' ignores _isUpdating and has no retry.
    ''' </summary>
    Private Sub rtbZoom_MouseUp(sender As Object, e As MouseEventArgs) Handles rtbZoom.MouseUp
        If Not C1Preview.PreviewPane.Busy Then
            C1Preview.PreviewPane.ZoomFactor = rtbZoom.Value / 100
        End If
    End Sub

    Private Function SaveCrashData(ByVal TempFileName As String) As Boolean
        ' Always returns False and does not use TempFileName.
        Return False
    End Function

    Private Function GetCrashTempName() As String
        Return GetTempFileName("")
    End Function

    Private Sub ThreadExceptionHandler(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        Try
            ' ComeFromCrash stays True until the Shown event. Exceptions raised before then are
            ' passed to the application's unhandled-exception handler as
            ' UnhandledExceptionEventArgs with exitApplication set to True.
            If ComeFromCrash Then
                Dim xx As New Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs(True, e.Exception)
                My.Application.MyApplication_UnhandledException(sender, xx)
            Else
                Dim ff = _ChangedRtfId
                ' After the form is shown, and also when the branch above fails, the handler calls
                ' RestartDruck with _ChangedRtfId and the suffix ";C".
                RestartDruck(_ChangedRtfId, ";C")
            End If
        Catch
            Dim ff = _ChangedRtfId
            RestartDruck(_ChangedRtfId, ";C")
        End Try

    End Sub

    Private Sub frmPreview_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' From this point on, thread exceptions take the RestartDruck path in
        ' ThreadExceptionHandler.
        ComeFromCrash = False
    End Sub


    Private Sub RibbonGroup3_DialogLauncherClick(sender As Object, e As EventArgs) Handles RibbonGroup3.DialogLauncherClick
        ' The dialog launcher of this group toggles the visibility of the restart option.
        RibbonCheckBoxRestartDruck.Visible = Not RibbonCheckBoxRestartDruck.Visible
    End Sub

    Private Sub RibbonButtonInfoDruckNET_Click(sender As Object, e As EventArgs) Handles RibbonButtonInfoDruckNET.Click
        ' The file version is read from the executable named after the assembly in the application
        ' directory. The assembly version, by contrast, comes from My.Application.Info.
        Dim myFileVersionInfo As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".exe")
        Dim FileVersion As String = "{0}"
        FileVersion = String.Format(FileVersion, myFileVersionInfo.FileVersion)
        Dim AssemblyVersion As String = "{0}.{1}.{2}.{3}"
        AssemblyVersion = String.Format(AssemblyVersion, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)
        Dim AvaVersion As String = Calletra_Eintrag("Programm Version", "Version", "")
        Dim assString As String = ""
        For Each a As Assembly In My.Application.Info.LoadedAssemblies
            Dim av As String = ""
            Try
                ' Assemblies that have no AssemblyFileVersionAttribute make index 0 throw, and
                ' such assemblies are listed with an empty file version.
                av = CType(a.GetCustomAttributes(GetType(AssemblyFileVersionAttribute), False)(0), AssemblyFileVersionAttribute).Version
            Catch ex As Exception
                av = ""
            End Try
            assString &= a.FullName & IIf(a.GlobalAssemblyCache, " aus GAC", "").ToString & " Fileversion: " & av & vbNewLine
        Next
        MsgBox("QUALEVIA Druck-Modul" & vbNewLine & Trt("Dateiversion") & ": " & FileVersion & vbNewLine & Trt("Assemblyversion") & ": " & AssemblyVersion & vbNewLine & Trt("QUALEVIA AVA - Version") & ": " & AvaVersion & vbNewLine & vbNewLine & Trt("Geladene Assemblies") & ": " & vbNewLine & assString, MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Info zum QUALEVIA Druck-Modul"))
    End Sub


    Private Delegate Sub DruckUpdateEventHandler(ByVal RecordId As String)
    Private Delegate Sub PartialDruckInvoke(ByVal RecId As String)

    ''' <summary>
    ''' Sorts ListView items by the first run of digits that follows at least one non-digit. For
    ''' example, "Pos3" comes before "Pos12" in ascending order because 3 &lt; 12. Descending order
    ''' swaps the operands.
    ''' </summary>
    Friend Class ListViewComparer
        Implements IComparer

        Private order As SortOrder

        Public Sub New(ByVal order As SortOrder)
            Me.order = order
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Try
                Dim a = DirectCast(x, ListViewItem)
                Dim b = DirectCast(y, ListViewItem)
                ' If the text has no such pattern, for example "12" with no leading non-digit,
                ' Groups(1) is empty. Converting the empty string to Decimal then throws, and the
                ' Catch falls back to plain text comparison.
                Dim xS = System.Text.RegularExpressions.Regex.Match(a.Text, "\D+(\d+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Groups(1).ToString
                Dim yS = System.Text.RegularExpressions.Regex.Match(b.Text, "\D+(\d+)", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Groups(1).ToString
                If (Me.order = SortOrder.Ascending) Then
                    Return CType(xS, Decimal).CompareTo(CType(yS, Decimal))
                Else
                    Return CType(yS, Decimal).CompareTo(CType(xS, Decimal))
                End If
            Catch ex As Exception
                If (Me.order = SortOrder.Ascending) Then
                    Return DirectCast(x, ListViewItem).Text.CompareTo(DirectCast(y, ListViewItem).Text)
                Else
                    Return DirectCast(y, ListViewItem).Text.CompareTo(DirectCast(x, ListViewItem).Text)
                End If
            End Try
        End Function
    End Class
    Private Delegate Sub myCloseFormInvoke(ByVal parForm As Form)
End Class
