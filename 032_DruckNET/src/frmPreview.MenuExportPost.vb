' Handles the print preview form's menu and ribbon commands, its document export, and the messages
' that close or refresh it. The Quick Access Toolbar buttons and menu items route into
' Export_To_PDF, Export_To_HTML, Export_To_RTF or Export_To_File. Each export asks for a file
' name, then configures a C1 exporter from C1Preview.Document, with menu check states deciding
' Preview. The check states mirror DRUCKOPT entries written with Calletra_Schreiben. PostReceive
' reacts to tagged messages by raising DruckUpdate, recording changed record indexes, setting
' _RestartRequired, or closing the form on a worker thread through myCloseForm2, which marshals
' back to the UI thread in myCloseForm.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports bp_Runtime.Runtime
Imports C1.Win.C1Ribbon
Imports bp_Runtime

Partial Public Class frmPreview
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Rebuilds the Quick Access Toolbar with three buttons (exit, print, save as PDF), which
    ''' appear in the order they are added.
    ''' </summary>
    Private Sub fill_RibbonQat()
        Dim htControls As Hashtable
        Dim rbnbtnExit As RibbonButton
        Dim rbnbtnPrint As RibbonButton
        Dim rbnbtnSave As RibbonButton

        ' Clearing first means repeated calls replace the buttons instead of adding a second set
        ' of them.
        rbnMain.Qat.Items.Clear()

        htControls = New Hashtable

        ' Beenden
        rbnbtnExit = New RibbonButton
        rbnbtnExit.Name = "RibbonButton_Exit_Qat"
        ' Hashtable.Add throws on a duplicate key, so each button name here must stay distinct.
        htControls.Add(rbnbtnExit.Name, rbnbtnExit)
        rbnbtnExit.SmallImage = My.Resources.RibbonButton_Exit_Qat_SmallImage
        AddHandler rbnbtnExit.Click, AddressOf RibbonButtonExit_Click
        rbnbtnExit.CanBeAddedToQat = True
        rbnMain.Qat.Items.Add(rbnbtnExit)

        ' Drucken
        rbnbtnPrint = New RibbonButton
        rbnbtnPrint.Name = "RibbonButton_Print_Qat"
        htControls.Add(rbnbtnPrint.Name, rbnbtnPrint)
        rbnbtnPrint.SmallImage = My.Resources.RibbonButton_Print_Qat_SmallImage
        AddHandler rbnbtnPrint.Click, AddressOf RibbonButton_Print_Qat_Click
        rbnbtnPrint.CanBeAddedToQat = True
        rbnMain.Qat.Items.Add(rbnbtnPrint)

        ' Speichern als PDF
        rbnbtnSave = New RibbonButton
        rbnbtnSave.Name = "RibbonButton_PDFSave_Qat"
        htControls.Add(rbnbtnSave.Name, rbnbtnSave)
        rbnbtnSave.SmallImage = My.Resources.RibbonButton_PDFSave_Qat_SmallImage
        AddHandler rbnbtnSave.Click, AddressOf RibbonButtonPDF_Click
        rbnbtnSave.CanBeAddedToQat = True
        rbnMain.Qat.Items.Add(rbnbtnSave)
    End Sub

    ''' <summary>
    ''' Re-evaluates the UI state whenever the selected tab changes.
    ''' </summary>
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UpdateUI()
    End Sub

    Private Sub SpeichernAlsHTMLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpeichernAlsHTMLToolStripMenuItem.Click
        Me.Export_To_HTML()
    End Sub

    Private Sub SpeichernAlsPDFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpeichernAlsPDFToolStripMenuItem.Click
        Export_To_PDF()
    End Sub

    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeendenToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lets the user edit both margins in one dialog and stores only the values that changed under
    ''' DRUCKOPT.
    ''' </summary>
    Private Sub EinstellenUntererRandToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EinstellenUntererRandToolStripMenuItem.Click
        Dim ret As Short = 0
        Dim OldURand As String
        Dim NewURand As String
        Dim OldORand As String
        Dim NewORand As String

        ' Both old values are read before the dialog opens, so that after it closes they can be
        ' compared with the edited values.
        OldURand = Calletra_Eintrag("DRUCKOPT", "BOTTOMMARGIN_NEW", 0)
        OldORand = Calletra_Eintrag("DRUCKOPT", "TOPMARGIN_NEW", 0)

        ' Neuen Rand abfragen
        frmURand.URand = OldURand
        frmURand.ORand = OldORand
        frmURand.ShowDialog()
        ' A URand_OK of 0 means the dialog was not confirmed, so nothing is written and the dialog
        ' is closed.
        If frmURand.URand_OK = 0 Then
            frmURand.Close()
            Exit Sub
        End If
        NewURand = frmURand.URand
        NewORand = frmURand.ORand

        ' Calletra.ini eintragen
        If OldURand <> NewURand Then
            ret = Calletra_Schreiben("DRUCKOPT", "BOTTOMMARGIN_NEW", NewURand)
            _RestartRequired = True
        End If
        If OldORand <> NewORand Then
            ret = Calletra_Schreiben("DRUCKOPT", "TOPMARGIN_NEW", NewORand)
            _RestartRequired = True
        End If

        ' ret holds the result of the last write actually performed; if neither margin changed it
        ' stays 0 and no message is shown.
        If ret <> 0 Then
            MsgBox(Trt("Einstellung Ränder ab nächstem Druck aktiv!"), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, Trt("QUALEVIA Listen drucken"))
        End If

        frmURand.Close()
    End Sub

    ''' <summary>
    ''' Toggles the menu check and persists it as STARTACROBAT, writing -1 when checked and 0 when
    ''' unchecked, matching the VB numeric values of True and False.
    ''' </summary>
    Private Sub AcrobatReaderNachPDFStartenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcrobatReaderNachPDFStartenToolStripMenuItem.Click
        Dim ret As Short
        If AcrobatReaderNachPDFStartenToolStripMenuItem.Checked = True Then
            AcrobatReaderNachPDFStartenToolStripMenuItem.Checked = False
            ret = Calletra_Schreiben("DRUCKOPT", "STARTACROBAT", 0)
        Else
            AcrobatReaderNachPDFStartenToolStripMenuItem.Checked = True
            ret = Calletra_Schreiben("DRUCKOPT", "STARTACROBAT", -1)
        End If
    End Sub

    ''' <summary>
    ''' Same toggle pattern as the PDF option, stored as STARTRTF; Export_To_RTF reads this check to
    ''' set Preview.
    ''' </summary>
    Private Sub TextToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextToolStripMenuItem.Click
        Dim ret As Short
        If TextToolStripMenuItem.Checked = True Then
            TextToolStripMenuItem.Checked = False
            ret = Calletra_Schreiben("DRUCKOPT", "STARTRTF", 0)
        Else
            TextToolStripMenuItem.Checked = True
            ret = Calletra_Schreiben("DRUCKOPT", "STARTRTF", -1)
        End If
    End Sub

    ''' <summary>
    ''' Same toggle pattern, stored as STARTXLS; both HTML export paths read this item's check state
    ''' for Preview.
    ''' </summary>
    Private Sub XLSDateiNachAusgabeAnzeigenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XLSDateiNachAusgabeAnzeigenToolStripMenuItem.Click
        Dim ret As Short
        If XLSDateiNachAusgabeAnzeigenToolStripMenuItem.Checked = True Then
            XLSDateiNachAusgabeAnzeigenToolStripMenuItem.Checked = False
            ret = Calletra_Schreiben("DRUCKOPT", "STARTXLS", 0)
        Else
            XLSDateiNachAusgabeAnzeigenToolStripMenuItem.Checked = True
            ret = Calletra_Schreiben("DRUCKOPT", "STARTXLS", -1)
        End If
    End Sub

    ''' <summary>
    ''' Offers PDF or HTML in one dialog and picks the exporter from the chosen filter.
    ''' </summary>
    Public Sub Export_To_File()
        ' Create save file dialog
        Dim sfd As New SaveFileDialog()
        C1Preview.ToolBars.File.ToolStrip.Items(0).Visible = True

        ' Set up the filter
        sfd.Filter = "PDF Files (*.pdf)|*.pdf|HTML Files (*.htm)|*.htm"
        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' set busy cursor
            C1Preview.PreviewPane.Cursor = Cursors.WaitCursor


            ' create exporter
            ' depending on the selected filter
            ' you export the document either as pdf OR as html
            Select Case sfd.FilterIndex
                ' FilterIndex is 1-based: 1 selects the PDF filter, and any other value falls
                ' through to the HTML branch.
                Case 1
                    ' create pdf exporter instance
                    Dim exporter As Object = C1.C1Preview.Export.ExportProviders.PdfExportProvider.NewExporter()
                    exporter.Document = C1Preview.Document
                    exporter.ShowOptions = False
                    ' Unlike Export_To_PDF, this path writes the PDF uncompressed and without a
                    ' progress hookup.
                    exporter.UseCompression = False
                    If Me.AcrobatReaderNachPDFStartenToolStripMenuItem.Checked = True Then
                        exporter.Preview = True
                    Else
                        exporter.Preview = False
                    End If
                    exporter.EmbedTrueTypeFonts = True

                    ' export the document
                    exporter.Export(sfd.FileName)

                Case Else

                    ' create HTML exporter instance
                    Dim exporter As C1.C1Preview.Export.HtmlExporter = C1.C1Preview.Export.ExportProviders.HtmlExportProvider.NewExporter()
                    ' export both pdf and html exporters share 
                    ' some common exporter options - through base 'Exporter' class:
                    With exporter
                        .Document = C1Preview.Document
                        ' Here the HTML options dialog is shown, while Export_To_HTML suppresses
                        ' it.
                        .ShowOptions = True ' show standard Export dialog before export
                        If Me.XLSDateiNachAusgabeAnzeigenToolStripMenuItem.Checked = True Then
                            .Preview = True
                        Else
                            .Preview = False
                        End If

                        ' handle long operations (optional):
                        bp_M.AllgMeterStart(Trt("Drucken QUALEVIA AVA"), Trt("Speichern als HTML..."), 0, 100, True, 5)

                        ' The handler is attached just before Export and removed right after, so
                        ' it only reports progress for this single export.
                        AddHandler exporter.LongOperation, AddressOf Me.LongOperationHandler
                        ' export the document
                        .Export(sfd.FileName) ' this shows standard Export dialog
                        ' unsubscribe from LongOperation event
                        RemoveHandler exporter.LongOperation, AddressOf Me.LongOperationHandler
                        bp_M.AllgMeterEnd()
                    End With
            End Select
            C1Preview.PreviewPane.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Exports the preview document to a single PDF file, suggesting _PDFName as the default name
    ''' when one is set.
    ''' </summary>
    Public Sub Export_To_PDF()
        ' Create save file dialog
        Dim sfd As New SaveFileDialog()
        C1Preview.ToolBars.File.ToolStrip.Items(0).Visible = True
        ' Set up the filter
        sfd.Filter = "PDF Files (*.pdf)|*.pdf"


        If Me._PDFName <> "" Then
            sfd.FileName = Me._PDFName
        End If

        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' set busy cursor
            C1Preview.PreviewPane.Cursor = Cursors.WaitCursor


            ' create pdf exporter instance
            Dim exporter As C1.C1Preview.Export.PdfExporter = C1.C1Preview.Export.ExportProviders.PdfExportProvider.NewExporter()
            With exporter
                ' use base 'Exporter' class members:
                .Document = C1Preview.Document
                .ShowOptions = False ' don't show Export dialog
                ' use pdf exporter specific options:
                .UseCompression = True
                If Me.AcrobatReaderNachPDFStartenToolStripMenuItem.Checked = True Then
                    .Preview = True
                Else
                    .Preview = False
                End If
                ' exporter specific options:
                .EmbedTrueTypeFonts = True

                ' handle long operations (optional):
                bp_M.AllgMeterStart(Trt("Drucken QUALEVIA AVA"), Trt("Speichern als PDF..."), 0, 100, True, 5)

                AddHandler exporter.LongOperation, AddressOf Me.LongOperationHandler
                ' export the document

                Try
                    ' Errors are caught and shown, so the RemoveHandler and AllgMeterEnd calls
                    ' after this block still run when the export fails.
                    .Export(sfd.FileName)
                Catch ex As Exception
                    MsgBox(Trt("Fehler bei der PDF-Ausgabe") & vbNewLine & ex.Message)
                End Try


                'now I can unsubscribe from LongOperation event
                RemoveHandler exporter.LongOperation, AddressOf Me.LongOperationHandler
                bp_M.AllgMeterEnd()
            End With
            C1Preview.PreviewPane.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Exports to RTF using paginated, fixed-position layout, without an options dialog or progress
    ''' reporting.
    ''' </summary>
    Public Sub Export_To_RTF()
        ' Create save file dialog
        Dim sfd As New SaveFileDialog()
        C1Preview.ToolBars.File.ToolStrip.Items(0).Visible = True

        sfd.Filter = "RTF Files (*.rtf)|*.rtf"

        ' ".PDF" in any case is replaced, e.g. "LV.PDF" becomes "LV.RTF" and "lv.pdf" "lv.RTF";
        ' every occurrence in the name is replaced.
        sfd.FileName = Replace(Me._PDFName, ".PDF", ".RTF", Compare:=CompareMethod.Text)

        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' set busy cursor
            C1Preview.PreviewPane.Cursor = Cursors.WaitCursor

            ' create rtf exporter instance
            Dim rtfExportPr As Object = C1.C1Preview.Export.ExportProviders.RtfExportProvider.NewExporter()
            ' Properties on this late-bound instance are resolved at run time; Preview follows the
            ' check state of TextToolStripMenuItem.
            Dim rtfExporter As Object = New C1.C1Preview.Export.RtfExporter
            With rtfExporter
                .Document = C1Preview.Document
                .ShowOptions = False
                .Paginated = True
                .FixedPositioning = True

                If Me.TextToolStripMenuItem.Checked = True Then
                    .Preview = True
                Else
                    .Preview = False
                End If
                .Export(sfd.FileName)
            End With
            C1Preview.PreviewPane.Cursor = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Exports to paginated HTML, deriving the default name from _PDFName when it is set.
    ''' </summary>
    Public Sub Export_To_HTML()
        ' Create save file dialog
        Dim sfd As New SaveFileDialog()
        C1Preview.ToolBars.File.ToolStrip.Items(0).Visible = True

        ' Set up the filter
        sfd.Filter = "HTML Files (*.htm)|*.htm"

        If Me._PDFName <> "" Then
            ' As in the RTF export, ".PDF" in any case in the name is replaced.
            sfd.FileName = Replace(Me._PDFName, ".PDF", ".HTM", Compare:=CompareMethod.Text)
        End If

        If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' set busy cursor
            C1Preview.PreviewPane.Cursor = Cursors.WaitCursor

            ' create HTML exporter instance
            Dim exporter As C1.C1Preview.Export.HtmlExporter = C1.C1Preview.Export.ExportProviders.HtmlExportProvider.NewExporter()
            ' The name is captured once, so the Export call below uses exactly the path that was
            ' confirmed in the dialog.
            Dim browseFile As String = sfd.FileName

            ' export both pdf and html exporters share 
            ' some common exporter options - through base 'Exporter' class:
            With exporter
                .Document = C1Preview.Document
                .ShowOptions = False
                ' html exporter specific options:
                .Paginated = True
                If Me.XLSDateiNachAusgabeAnzeigenToolStripMenuItem.Checked = True Then
                    .Preview = True
                Else
                    .Preview = False
                End If

                ' handle long operations (optional):
                bp_M.AllgMeterStart(Trt("Drucken QUALEVIA AVA"), Trt("Speichern als HTML..."), 0, 100, True, 5)
                AddHandler exporter.LongOperation, AddressOf Me.LongOperationHandler
                ' export the document
                Try
                    ' On failure only the exception message is shown, and cleanup continues below.
                    .Export(browseFile)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

                ' unsubscribe from LongOperation event
                RemoveHandler exporter.LongOperation, AddressOf Me.LongOperationHandler
                bp_M.AllgMeterEnd()
            End With
            C1Preview.PreviewPane.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Converts the exporter's completion fraction into a whole percentage, e.g. Complete 0.37
    ''' gives 37.
    ''' </summary>
    Private Sub LongOperationHandler(ByVal sender As Object, ByVal e As C1.C1Preview.LongOperationEventArgs)
        bp_M.AllgMeterUpdate2(CInt(e.Complete * 100))
        ' Exports run on the UI thread, so DoEvents lets queued window messages, such as repaints,
        ' be processed between progress steps.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Maps completion into the range 80 to 100, e.g. Complete 0.5 gives 80 + 10 = 90.
    ''' </summary>
    Private Sub LongOperationHandlerPartial(ByVal sender As Object, ByVal e As C1.C1Preview.LongOperationEventArgs)
        bp_M.AllgMeterUpdate2(CInt(80 + (e.Complete * 20)))
        Application.DoEvents()
    End Sub

    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Goes through the menu item's Click handler, so the save button takes the same path as
        ' the menu, ending in Export_To_PDF.
        SpeichernAlsPDFToolStripMenuItem.PerformClick()
    End Sub

    Private Sub DruckenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DruckenToolStripMenuItem.Click
        ' Reuses the print button of the preview toolbar rather than starting a separate print
        ' path.
        C1Preview.ToolBars.File.Print.PerformClick()
    End Sub

    ''' <summary>
    ''' Reacts only to POST_MESSAGE messages whose receiver subtype is "DRUCK"; vTag selects the
    ''' action.
    ''' </summary>
    Private Sub clsPost_PostReceive(ByRef eSenderType As bp_Runtime.enumPOST_SenderType, ByRef sSenderSubType As String, ByRef lSenderID As Integer, ByRef eReceiverType As bp_Runtime.enumPOST_ReceiverType, ByRef sReceiverSubType As String, ByRef lReceiverID As Integer, ByRef eMessageType As bp_Runtime.enumPOST_MessageType, ByRef lMessageID As Integer, ByRef bMessageToNetwork As Boolean, ByRef sDB_Source As String, ByRef sDB_IDList As String, ByRef vTag As Object, ByRef eCLIP_StorageArea As bp_Runtime.enumCLIP_StorageArea, ByRef bSendBack As Boolean) Handles clsPost.PostReceive

        Dim myThread As System.Threading.Thread, colParams As Collection, myInt As Integer

        ' With On Error Resume Next, a failing statement in any branch is skipped and execution
        ' continues with the next one, so the handler never propagates an error.
        On Error Resume Next

        If sReceiverSubType = "DRUCK" Then
            Select Case eMessageType
                Case enumPOST_MessageType.POST_MESSAGE
                    Select Case vTag
                        Case "BP_DRUCKENDE"
                            ' The close runs on a new thread and receives the form inside a
                            ' Collection; myCloseForm then marshals back to the UI thread.
                            myThread = New System.Threading.Thread(AddressOf myCloseForm2)
                            colParams = New Collection
                            colParams.Add(Me)
                            myThread.Start(colParams)
                        Case "BP_DRUCKENDE_DONTKILLTEMP"
                            ' DruckUpdate is raised on a background thread with _ChangedRtfId, so
                            ' subscribers run off the UI thread.
                            myThread = New System.Threading.Thread(AddressOf RaiseEventDruckUpdate)
                            myThread.Start()
                        Case "BP_DRUCKOK"
                            ' Fenster nach vorne bringen
                            Form_SetTopMost(Me, True, True)
                            Form_SetTopMost(Me, False, True)
                        Case "BP_UPDATEDRUCK"
                            RaiseEvent DruckUpdate(1)
                        Case "BP_DRUCK_CHANGED_LFD"
                            ' A result of -1 is treated as not found, so only valid indexes are
                            ' collected in _ChangedIdsList.
                            myInt = GetDatensatzFromId(sDB_IDList)
                            If myInt > -1 Then
                                _ChangedIdsList.Add(myInt)
                            End If
                        Case "BP_LV_DRUCKAEND_DEL_PAGEBREAK"
                            _RestartRequired = True
                    End Select
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Starts a new Druck.Net.exe process and then closes this form the same way as BP_DRUCKENDE
    ''' does.
    ''' </summary>
    Private Sub RestartDruck(ByVal RecId As String, Optional CrashParams As String = "")
        'restart, Calletra-Daten müssen verfügbar sein
        Call Process.Start(GetEXEmitPfad("Druck.Net.exe"), sPrevPrintParm1 + ";" + bp_RT.sPrevPrintParm2 + ";" + bp_RT.sPrevPrintParm3 + ";" + RecId + CrashParams)
        Dim Tempparam As New Collection
        Dim StartVorgaenge As New Threading.Thread(AddressOf myCloseForm2)
        Tempparam.Add(Me)
        StartVorgaenge.Start(Tempparam)
    End Sub

    Private Sub RaiseEventDruckUpdate()
        RaiseEvent DruckUpdate(_ChangedRtfId)
    End Sub

    ''' <summary>
    ''' When called from a non-UI thread, it re-invokes itself on the UI thread with the same form,
    ''' and only that UI-thread call does the hide and close.
    ''' </summary>
    Private Sub myCloseForm(ByVal parForm As Form)

        If Me.InvokeRequired Then
            Dim d As New myCloseFormInvoke(AddressOf myCloseForm)
            Me.Invoke(d, New Object() {parForm})
        Else
            ' lassen wir es also zuerst mal langsam angehen
            Dim i As Integer = 1
            ' Ten passes of a 1 ms sleep plus DoEvents let pending messages be processed before
            ' the form is hidden and closed.
            Do Until i > 10
                Threading.Thread.Sleep(1)
                Application.DoEvents()
                i = i + 1
            Loop
            parForm.Hide()
            parForm.Close()
        End If


    End Sub

    ''' <summary>
    ''' Takes an Object so it fits Thread.Start(Object); VB Collections are 1-based, so item 1 is
    ''' the form added by the caller.
    ''' </summary>
    Private Sub myCloseForm2(ByVal obj As Object)
        Dim parForm As Form = CType(CType(obj, Collection)(1), Form)
        If formExists(parForm) Then
            myCloseForm(parForm)
        End If
    End Sub

    ''' <summary>
    ''' Returns False only when reading Tag throws; any successful read counts as the form still
    ''' existing.
    ''' </summary>
    Private Function formExists(ByVal parForm As Form) As Boolean
        Dim mytag As Object
        formExists = True
        Try
            mytag = parForm.Tag
        Catch ex As Exception
            formExists = False
        End Try
    End Function

    Private Sub C1Doc_PageAdded(sender As C1.C1Preview.C1PrintDocument, e As C1.C1Preview.PageEventArgs) Handles C1Doc.PageAdded

    End Sub
End Class
