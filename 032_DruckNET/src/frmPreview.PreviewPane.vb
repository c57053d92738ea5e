' Keeps the ribbon of the preview form in step with the C1 preview pane, and lets the user point
' at printed text blocks and ask for them to be changed. Pane property changes call UpdateUI,
' which copies zoom, page and layout state to the ribbon items under the _isUpdating guard. Mouse
' moves map the pointer to a page point, look it up in _RtfSizeInfo and set sCurrentLfd. A right
' click then posts a DRUCK message for that block. When DruckUpdate fires, the affected partial
' documents are printed again into the shared multi-document, regenerated and shown at the old
' scroll position.
Option Explicit On
Imports System.IO
Imports C1.C1Preview
Imports C1.Win.C1Preview
Imports C1.Win.C1Ribbon
Imports ClassLibrary1
Imports TXTextControl
Imports bp_Runtime

Partial Class frmPreview
    Inherits C1RibbonForm

    ''' <summary>
    ''' Copies the pane's state to the ribbon. The _isUpdating flag stops reentry.
    ''' UpdatePartialDruck also sets it and the PropertyChanged handler checks it, so no sync runs
    ''' while the document is rebuilt.
    ''' </summary>
    Private Sub UpdateUI()
        If _isUpdating Then
            Return
        End If
        _isUpdating = True

        Try

            ' update home tab        
            Dim zoom As Integer = CInt(C1Preview.PreviewPane.ZoomFactor * 100)
            ' Printing needs a loaded document and an idle pane.
            rbtnPrint2.Enabled = Not C1Preview.PreviewPane.Busy And C1Preview.PreviewPane.Document IsNot Nothing
            rbtnZoom.Enabled = Not C1Preview.PreviewPane.Busy
            rbtnZoomOnePage.Enabled = Not C1Preview.PreviewPane.Busy
            rbtnZoomTwoPages.Enabled = Not C1Preview.PreviewPane.Busy
            rbtnZoomMorePages.Enabled = Not C1Preview.PreviewPane.Busy
            rbtnZoomFitToWindow.Pressed = (C1Preview.PreviewPane.ZoomMode = ZoomModeEnum.WholePage)
            ' zoom is ZoomFactor as a whole percent: a factor of 1.5 gives 150 and presses only
            ' rbtnZoom150, while 1.234 gives 123 and presses no preset.
            rbtnZoom10.Pressed = (zoom = 10)
            rbtnZoom25.Pressed = (zoom = 25)
            rbtnZoom50.Pressed = (zoom = 50)
            rbtnZoom75.Pressed = (zoom = 75)
            rbtnZoom100.Pressed = (zoom = 100)
            rbtnZoom150.Pressed = (zoom = 150)
            rbtnZoom200.Pressed = (zoom = 200)
            rbtnZoom500.Pressed = (zoom = 500)
            rbtnZoom1000.Pressed = (zoom = 1000)
            rbtnZoomOnePage.Pressed = (C1Preview.PreviewPane.Cols = 1) And (C1Preview.PreviewPane.Rows = 1)
            rbtnZoomTwoPages.Pressed = (C1Preview.PreviewPane.Cols = 2) And (C1Preview.PreviewPane.Rows = 1)
            rbtnZoomFourPages.Pressed = (C1Preview.PreviewPane.Cols = 2) And (C1Preview.PreviewPane.Rows = 2)
            rbtnZoomEightPages.Pressed = (C1Preview.PreviewPane.Cols = 4) And (C1Preview.PreviewPane.Rows = 2)
            rbtnZoomTwelvePages.Pressed = (C1Preview.PreviewPane.Cols = 4) And (C1Preview.PreviewPane.Rows = 3)
            ' First and Last follow the Previous/Next states, which are set elsewhere, and add an
            ' index test: on page 1 (StartPageIdx 0) First is off, and with 5 pages Last is off at
            ' index 4.
            rbtnFirstPage.Enabled = rbtnPreviousPage.Enabled And C1Preview.PreviewPane.StartPageIdx > 0
            rbtnLastPage.Enabled = rbtnNextPage.Enabled And C1Preview.PreviewPane.StartPageIdx < C1Preview.PreviewPane.Pages.Count - 1
            ' StartPageIdx is zero-based, so index 0 shows as page 1.
            rebPageNo.Text = (C1Preview.PreviewPane.StartPageIdx + 1).ToString
            rebPageNo.Enabled = (C1Preview.PreviewPane.Pages.Count > 0)
            rlblPageCount.Text = C1Preview.PreviewPane.Pages.Count.ToString
            rbtnHandTool.Pressed = C1Preview.PreviewPane.MouseMode = MouseModeEnum.Pan
            rbtnTextSelectTool.Pressed = C1Preview.PreviewPane.MouseMode = MouseModeEnum.Select

            ' view tab
            rbtnPages.Pressed = C1Preview.PreviewThumbnailView.Visible
            ' Outline shows pressed whenever the thumbnail view is hidden, so one of the two is
            ' always pressed.
            rbtnOutline.Pressed = Not rbtnPages.Pressed
            rbtnViewSinglePage.Enabled = Not C1Preview.PreviewPane.Busy
            rbtnViewContinuous.Enabled = Not C1Preview.PreviewPane.Busy
            rbtnViewPagesFacing.Enabled = Not C1Preview.PreviewPane.Busy
            rbtnViewPagesFacingContinuous.Enabled = Not C1Preview.PreviewPane.Busy
            ' The four view buttons cover the two Continuous values for the Single and Facing
            ' layouts; any other PageLayout leaves all four unpressed.
            rbtnViewSinglePage.Pressed = Not C1Preview.PreviewPane.Continuous And (C1Preview.PreviewPane.PageLayout = PageLayoutEnum.Single)
            rbtnViewContinuous.Pressed = C1Preview.PreviewPane.Continuous And (C1Preview.PreviewPane.PageLayout = PageLayoutEnum.Single)
            rbtnViewPagesFacing.Pressed = Not C1Preview.PreviewPane.Continuous And (C1Preview.PreviewPane.PageLayout = PageLayoutEnum.Facing)
            rbtnViewPagesFacingContinuous.Pressed = C1Preview.PreviewPane.Continuous And (C1Preview.PreviewPane.PageLayout = PageLayoutEnum.Facing)

            ' update zoom tab
            rtbZoom.Minimum = CInt(C1Preview.PreviewPane.MinZoomFactor * 100)
            ' The slider range is the pane's zoom range in percent, e.g. factors 0.1 to 10 give 10
            ' to 1000.
            rtbZoom.Maximum = CInt(C1Preview.PreviewPane.MaxZoomFactor * 100)
            rlblZoom.Text = String.Format("{0}%", zoom)

            Try
                ' If setting the slider value throws, for example for a value outside its range,
                ' the catch puts the slider at its minimum.
                If zoom < rtbZoom.Minimum Then
                    rtbZoom.Value = rtbZoom.Minimum
                Else
                    rtbZoom.Value = zoom
                End If
                If zoom > rtbZoom.Maximum Then
                    rtbZoom.Value = rtbZoom.Maximum
                Else
                    rtbZoom.Value = zoom
                End If
            Catch ex As Exception
                rtbZoom.Value = rtbZoom.Minimum
            End Try

            'Verhindert Probleme beim Setzen von partshape und Generieren
            If C1Preview.PreviewOutlineView.Parent.Parent Is Nothing Then
                ' While the outline view has no grandparent control, the Pages and Outline buttons
                ' are disabled; this method never enables them again.
                rbtnPages.Enabled = False
                rbtnOutline.Enabled = False
            End If

        Catch ex As Exception

        End Try
        ' The reset sits outside the Try, so an error swallowed by the empty Catch still frees the
        ' guard.
        _isUpdating = False

        ' The ribbon's minimized state is restored once. _bSettingsRestored is set only when the
        ' ribbon reports the requested value, so a call that does not take effect is retried on
        ' the next UpdateUI.
        If Not _bSettingsRestored Then
            rbnMain.Minimized = _bMinimized
            If rbnMain.Minimized = _bMinimized Then _bSettingsRestored = True
        End If

    End Sub

    Private Sub VorschauOhneDialogToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VorschauOhneDialogToolStripMenuItem.Click
        ' Toggles the option and stores it under DRUCKOPT; CInt of a Boolean gives -1 for checked
        ' and 0 for unchecked.
        VorschauOhneDialogToolStripMenuItem.Checked = Not VorschauOhneDialogToolStripMenuItem.Checked
        Calletra_Schreiben("DRUCKOPT", "Vorschau_Ohne_Dialog", CInt(VorschauOhneDialogToolStripMenuItem.Checked))
    End Sub

    Private Sub SpeichernAlsRTFToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpeichernAlsRTFToolStripMenuItem.Click
        Export_To_RTF()
    End Sub

    ''' <summary>
    ''' Finds the text block under the mouse. ClientToDocument gives a page index in the shown
    ''' document, which is negative off any page. Adding VonSeite turns it into the page number used
    ''' in _RtfSizeInfo, so index 0 with VonSeite 3 looks up page 3.
    ''' </summary>
    Private Sub C1Preview_PreviewPane_MouseMove(sender As Object, e As MouseEventArgs) Handles C1Preview.MouseMove
        Dim sender1 As C1PreviewPane = sender
        Dim pt As New Point(e.X, e.Y)
        Dim iPage As Integer
        Dim ptD As PointF
        sender1.ClientToDocument(pt, iPage, ptD) ' zoomierte Koordinaten auf Metafile ja nach page  umrechnen
        If iPage >= 0 Then
            Dim RenderObj As Integer
            RenderObj = FindRtfObject(sender1.Document, iPage + VonSeite, ptD, sender1.DpiX, sender1.DpiY)
            ' Work runs only when the hit block changes or while no block is current, so moving
            ' within one block does not reset the tooltip on every event.
            If Not (RenderObj = _PreviousObject) Or sCurrentLfd = "" Then
                _PreviousObject = RenderObj
                If RenderObj >= 0 Then
                    rlblStatusBarText.Text = GetObjectName(RenderObj.ToString)
                    If Not (cDatensatz2Lfd Is Nothing) Then
                        ' sCurrentLfd, which the right click uses, is set only for blocks with an
                        ' entry in cDatensatz2Lfd; other blocks just show their name.
                        If cDatensatz2Lfd.ContainsKey(RenderObj.ToString) Then
                            sCurrentLfd = cDatensatz2Lfd(RenderObj.ToString)
                            C1Preview.PreviewPane.ToolTip.ToolTipTitle = rlblStatusBarText.Text
                            C1Preview.PreviewPane.ToolTip.Active = True
                            C1Preview.PreviewPane.ToolTip.SetToolTip(C1Preview.PreviewPane, TrtCached("mit Rechtsklick ist das Ändern der Position möglich"))
                        End If
                    End If

                Else
                    rlblStatusBarText.Text = ""
                    sCurrentLfd = ""
                    C1Preview.PreviewPane.ToolTip.Active = False
                End If
            End If
        Else
            rlblStatusBarText.Text = ""
            sCurrentLfd = ""
            C1Preview.PreviewPane.ToolTip.Active = False
        End If
    End Sub

    ''' <summary>
    ''' Returns the Caption of the entry stored under "N" plus the id, or an empty string when there
    ''' is none or reading it fails.
    ''' </summary>
    Private Function GetObjectName(sLfd As String)
        Dim sBez As String = ""
        If ursprungswert.Contains("N" & sLfd) Then
            Try
                sBez = ursprungswert("N" & sLfd).Caption
            Catch ex As Exception

            End Try
        End If
        Return sBez
    End Function

    ''' <summary>
    ''' Any failure, e.g. a document of another type or a page index past the end, yields Nothing
    ''' instead of an exception.
    ''' </summary>
    Private Function FindRenderObject(document As Object, pageIdx As Integer, pt As PointF, dpix As Decimal, dpiy As Decimal) As RenderObject
        Try
            Dim doc As C1PrintDocument = DirectCast(document, C1PrintDocument)
            If doc IsNot Nothing Then
                Return FindRenderObject(doc.Pages(pageIdx).Fragments, pt, dpix, dpiy)
            Else
                Return Nothing
            End If
        Catch
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Hit test for text blocks on one page. Only blocks whose first or last page is PageNumber are
    ''' taken, and the first block whose rectangle holds pt gives its DataInfo.
    ''' </summary>
    Private Function FindRtfObject(document As Object, PageNumber As Integer, pt As PointF, dpix As Decimal, dpiy As Decimal) As Integer
        Dim RtfObjects = From RtfInfo In _RtfSizeInfo
                         Where ((RtfInfo.EndPage = PageNumber) Or (RtfInfo.StartPage = PageNumber))
                         Select RtfInfo

        If Not RtfObjects Is Nothing Then
            If RtfObjects.Count > 0 Then
                For Each Rtf In RtfObjects
                    Dim Result As Boolean = True
                    If Rtf.StartPage = PageNumber Or Rtf.EndPage = PageNumber Then
                        Try
                            Dim ren As New RenderEmpty
                            ' Vertical span in mm: a one-page block runs from TextTopMM to
                            ' TextBottomMM. On its first page it runs from TextTopMM to
                            ' HeaderHeightMM + PageHeightMM, and on its last page from
                            ' HeaderHeightMM to TextBottomMM. With top 50, header 20, page 250 and
                            ' bottom 100 over pages 3 and 4, page 3 covers 50 to 270 mm and page 4
                            ' covers 20 to 100 mm.
                            If (Rtf.StartPage = PageNumber) And (Rtf.EndPage = PageNumber) Then
                                ren.Y = New Unit(Rtf.TextTopMM, UnitTypeEnum.Mm)
                                ren.Height = New Unit((Rtf.TextBottomMM - Rtf.TextTopMM), UnitTypeEnum.Mm)
                            Else
                                If Rtf.StartPage = PageNumber Then
                                    ren.Y = New Unit(Rtf.TextTopMM, UnitTypeEnum.Mm)
                                    ren.Height = New Unit(Rtf.HeaderHeightMM + Rtf.PageHeightMM - Rtf.TextTopMM, UnitTypeEnum.Mm)
                                Else
                                    If Rtf.EndPage = PageNumber Then
                                        ren.Y = New Unit(Rtf.HeaderHeightMM, UnitTypeEnum.Mm)
                                        ren.Height = New Unit((Rtf.TextBottomMM - Rtf.HeaderHeightMM), UnitTypeEnum.Mm)
                                    End If
                                End If
                            End If
                            ren.X = New Unit(Rtf.TextLeftMM, UnitTypeEnum.Mm)
                            ren.Width = New Unit(Rtf.TextWidthMM, UnitTypeEnum.Mm)

                            ' Millimetres become pixels at the pane's dpi so they match pt from
                            ' ClientToDocument; at 96 dpi, 50 mm is about 189 px.
                            Dim pageBounds As RectangleD = New RectangleD(ren.X.ConvertUnit(UnitTypeEnum.Pixel, Convert.ToSingle(dpix)),
                                                                          ren.Y.ConvertUnit(UnitTypeEnum.Pixel, Convert.ToSingle(dpiy)),
                                                                          ren.Width.ConvertUnit(UnitTypeEnum.Pixel, Convert.ToSingle(dpix)),
                                                                          ren.Height.ConvertUnit(UnitTypeEnum.Pixel, Convert.ToSingle(dpiy)))
                            If Not New RectangleF(CSng(pageBounds.X), CSng(pageBounds.Y), CSng(pageBounds.Width), CSng(pageBounds.Height)).Contains(pt) Then
                                Result = False
                            End If
                        Catch ex As Exception
                            'Abfangen wenn RenderObject noch nicht vorhanden
                        End Try
                    End If
                    If Result Then Return Rtf.DataInfo
                Next Rtf
            End If
        End If
        ' -1 means no block is under the pointer, also when no block lies on the page. MouseMove
        ' treats any negative value as none.
        Return (-1)
    End Function

    ''' <summary>
    ''' Searches fragments depth first in pixels and skips any fragment on the watermark's ZOrder.
    ''' It returns the deepest hit, or the hit fragment itself when no child holds the point.
    ''' </summary>
    Private Function FindRenderObject(frags As RenderFragmentCollection, pt As PointF, dpix As Decimal, dpiy As Decimal) As RenderObject
        For Each fr As RenderFragment In frags
            Dim result As Boolean = True
            If fr.RenderObject.ZOrder <> fr.Document.PageLayout.Watermark.ZOrder Then
                Dim rc As RectangleD = fr.Document.FromRU(fr.Bounds, UnitTypeEnum.Pixel, Convert.ToSingle(dpix), Convert.ToSingle(dpiy))
                If Not New RectangleF(CSng(rc.X), CSng(rc.Y), CSng(rc.Width), CSng(rc.Height)).Contains(pt) Then
                    result = False
                End If

                If result Then
                    ' the geometry test succeeded, but check if there are children
                    If fr.RenderObject.Children.Count > 0 Then
                        ' Children are tested relative to this fragment, so the point is shifted
                        ' by its top left: 120,80 inside a fragment at 100,50 becomes 20,30. Later
                        ' siblings never see the shifted point because this branch always returns.
                        pt.X = CSng(pt.X - rc.Left)
                        pt.Y = CSng(pt.Y - rc.Top)

                        Dim obj As RenderObject = FindRenderObject(fr.Children, pt, dpix, dpiy)
                        If obj IsNot Nothing Then Return obj
                    End If
                    Return fr.RenderObject
                End If
            End If
        Next fr
        Return Nothing
    End Function

    Private Sub ClearUrsprungswert(Di As PartialDocumentInfo)
        ' Drops the stored captions for every record from StartRecord to EndRecord inclusive,
        ' before UpdatePartialDruck prints the part again.
        For i As Integer = Di.StartRecord To Di.EndRecord
            Call ursprungswert.Remove("N" & i)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds only the partial documents affected by a change. The abort and restart flags are
    ''' checked before the thread test, so RestartDruck runs on whichever thread raised the event
    ''' and nothing is rebuilt.
    ''' </summary>
    Private Sub UpdatePartialDruck(RecId As String) Handles Me.DruckUpdate
        If bp_RT.Abbruch Or _RestartRequired Or _ForceRestart Then
            bp_RT.bKillAfterPrint = False
            RestartDruck(RecId, "")
            Exit Sub
        End If
        ' A call from another thread is marshalled to the UI thread by invoking this method again
        ' with the same id.
        If Me.InvokeRequired Then
            Me.Invoke(New PartialDruckInvoke(AddressOf UpdatePartialDruck), RecId)
        Else
            Try
                ' If no partial document is found for the record, Di.DocNumber fails and the Catch
                ' below runs.
                Dim aktDs = GetDatensatzFromId(RecId)
                Dim Di As PartialDocumentInfo = bp_RT.FindPartialDocument(aktDs)
                Dim DocIndex As Integer = Di.DocNumber
                ' Parts are keyed by DocNumber, so they are reprinted in document order. Each part
                ' is added only once, even when several changed ids point to it, and the changed
                ' list is emptied after merging.
                Dim pDi As New SortedDictionary(Of Integer, PartialDocumentInfo)
                Call pDi.Add(DocIndex, Di)
                If Not (_ChangedIdsList Is Nothing) Then
                    If _ChangedIdsList.Count > 0 Then
                        For Each CI In _ChangedIdsList
                            Dim ChangedDi = bp_RT.FindPartialDocument(CInt(CI))
                            If Not (ChangedDi Is Nothing) Then
                                If Not pDi.ContainsKey(ChangedDi.DocNumber) Then Call pDi.Add(ChangedDi.DocNumber, ChangedDi)
                            End If
                        Next
                        _ChangedIdsList.Clear()
                    End If
                End If

                ' The flag is held for the whole rebuild, so PropertyChanged does not call
                ' UpdateUI on a half-built document.
                Me._isUpdating = True

                Dim Doc As C1MultiDocument = Me.C1Preview.Document

                Dim tDi As PartialDocumentInfo = bp_RT.FindPartialDocument(aktDs)

                If Not (pDi) Is Nothing Then
                    If pDi.Count > 0 Then
                        _PreviousObject = 0
                        ' The scroll position is saved before the preview is hidden and applied
                        ' again after it is shown.
                        Dim PrevScrollPosition As PointF = C1Preview.PreviewPane.PreviewScrollPosition
                        Me.C1Preview.SuspendLayout()
                        Me.C1Preview.Hide()
                        ' Page counts of all parts are read from the multi-document before any
                        ' part is reprinted.
                        For Each BerechDi In bp_RT.PartialDocuments
                            Dim index As Integer = bp_RT.FindPartialDocumentIndex(BerechDi.StartRecord)
                            BerechDi.PageCount = Doc.Items(index).PageCount
                        Next
                        bp_M.AllgMeterStart(TrtCached("Drucken QUALEVIA AVA"), TrtCached("Daten werden aufbereitet!"), 0, 100, True, 5)
                        For Each Part In pDi.Values
                            ' For each affected part, the old captions and size info are dropped
                            ' before List_Print fills the part again.
                            Call ClearUrsprungswert(Part)
                            bp_RT.RemovetRtfSizeInfoForPartialDocument(Part.DocNumber)
                            bp_RT.List_Print(sPrevPrintParm1, True, Part)
                        Next

                        ' The progress handler is attached only for this Generate call and removed
                        ' right after it.
                        AddHandler Doc.LongOperation, AddressOf LongOperationHandlerPartial
                        Doc.Generate()

                        RemoveHandler Doc.LongOperation, AddressOf LongOperationHandlerPartial

                        ' Preview icon page numbers and outlines are rebuilt after Generate, once
                        ' the new pages exist.
                        bp_RT.FixPreviewIconsPageNumbers()
                        Doc.MakeOutlines()
                        bp_M.AllgMeterUpdate2(100)
                        Me.C1Preview.Document = Doc
                        Me.C1Preview.Show()
                        C1Preview.ResumeLayout()
                        ' DoEvents lets the shown pane lay out before the saved scroll position is
                        ' applied.
                        Application.DoEvents()
                        Me.C1Preview.PreviewPane.PreviewScrollPosition = PrevScrollPosition
                        bp_M.AllgMeterEnd()
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                    End If

                End If
                Me._isUpdating = False
                UpdateUI()
                Application.DoEvents()
                Call Form_SetTopMost(Me, True, True)
                Call Form_SetTopMost(Me, False, True)
            Catch
                ' A part that cannot be built again leaves the pages shown before: the preview
                ' comes back, the meter and the progress handler go, and the ribbon follows the
                ' pane again.
                If Not Me.C1Preview.Visible Then
                    If TypeOf Me.C1Preview.Document Is C1MultiDocument Then RemoveHandler CType(Me.C1Preview.Document, C1MultiDocument).LongOperation, AddressOf LongOperationHandlerPartial
                    Me.C1Preview.Show()
                    Me.C1Preview.ResumeLayout()
                    bp_M.AllgMeterEnd()
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                End If
                Me._isUpdating = False
                UpdateUI()
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Reverse lookup in cDatensatz2Lfd that scans every entry. It returns the first key whose
    ''' value equals RecId, converted to Integer, or -1 when no value matches.
    ''' </summary>
    Private Function GetDatensatzFromId(RecId As String) As Integer
        If cDatensatz2Lfd.ContainsValue(RecId.ToString) Then
            Dim Value As String = RecId.ToString
            For Each Item In cDatensatz2Lfd
                If Item.Value = Value Then Return Item.Key
            Next
        End If
        Return (-1)
    End Function
    Private Sub C1Preview_PreviewPane_Click(sender As Object, e As MouseEventArgs) Handles C1Preview.Click
        ' Acts only on a right click with a current block; sCurrentLfd > "" holds for any
        ' non-empty id. TopMost is cleared so other windows can come over the preview, and
        ' _ChangedRtfId keeps the block's id.
        If sCurrentLfd > "" And e.Button = Windows.Forms.MouseButtons.Right Then
            Dim sKey = "N" & sCurrentLfd
            Dim sWert As String = "LFD:" & sCurrentLfd
            MyBase.TopMost = False
            _ChangedRtfId = CInt(sCurrentLfd)
            Me.clsPost.PostSend(, "DRUCK", 0, enumPOST_ReceiverType.POST_RECEIVER_ALL, , 0, , 0, False, sPrevPrintParm1, , sWert)
        End If
    End Sub

    Private Sub rbtnPrint_Click(sender As Object, e As EventArgs) Handles rbtnPrint.Click
        ' Goes through the preview's own toolbar print button, so the print runs as if that button
        ' were clicked.
        Me.C1Preview.ToolBars.File.Print.PerformClick()
    End Sub

    Private Sub RibbonButton_Print_Qat_Click(sender As Object, e As EventArgs)
        ' Prints straight from the pane, without the toolbar button.
        Me.C1Preview.PreviewPane.Print()
    End Sub

    Private Sub RibbonButtonExit_Click(sender As Object, e As EventArgs) Handles RibbonButtonExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Resyncs the ribbon only for the listed pane properties, and never while _isUpdating is set,
    ''' i.e. during UpdateUI or a partial rebuild.
    ''' </summary>
    Private Sub C1Preview_PreviewPane_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles C1Preview.PropertyChanged

        If _isUpdating Then
            Return
        End If

        Select Case e.PropertyName
            Case "Busy",
            "MinZoomFactor",
            "MaxZoomFactor",
            "ZoomFactor",
            "ZoomMode",
            "Cols",
            "Rows",
            "StartPageIdx",
            "PreviewScrollPosition",
            "PageLayout",
            "Continuous",
            "CurrentHistoryEntry",
            "MouseMode",
            "ShowRulers",
            "HideMargins",
            "HideMarginsState"
                UpdateUI()
        End Select

    End Sub

End Class
