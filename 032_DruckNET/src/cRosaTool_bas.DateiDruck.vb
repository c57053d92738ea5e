' Prepares and runs a print job from the rows returned for sCommandline, then shows the result in
' the preview form. List_DateiDruck reads print options through Calletra_Eintrag and loads the
' Druckbeschreibung rows as Hashtables. It may append a cloned table-of-contents row, copies each
' row's settings into shared fields and may ask for a page range. It then calls List_Print to
' build mdoc and assigns mdoc to frmPreview. FixPreviewIconsPageNumbers must run after the preview
' holds the document, because it relabels existing thumbnails using iInhaltCount and
' InhaltPosition.
Option Strict Off
Option Explicit On

Imports C1.C1Preview
Imports C1.C1Preview.Export
Imports System.Collections.Generic
Imports VB = Microsoft.VisualBasic
Imports Qualevia.Allgemein.DB.BPDBEngine
Partial Public Class cRosaTool_bas

	
    ''' <summary>
    ''' Returns True when the preview was filled. It returns False when the print dialog is
    ''' cancelled or any exception occurs; in that case the message is shown first.
    ''' </summary>
    Public Function List_DateiDruck(ByVal sCommandline As String) As Boolean
        Try
            Dim ClonedInhalt As Hashtable
            ' With Option Strict Off the setting converts to Boolean, so "-1" selects disk storage
            ' and "0" selects memory.
            If Calletra_Eintrag("DRUCKOPT", "UseDiskStorage", -1) Then
                mdoc.SetStorage(StorageType.Disk)
            Else
                mdoc.SetStorage(StorageType.Memory)
            End If

            UseNewRendering = Calletra_Eintrag("DRUCKOPT", "UseRtfRendering", -1)
            ' Only the exact text "-1" enables fast rendering; any other value, including "1",
            ' disables it.
            UseFastRendering = IIf(Calletra_Eintrag("DRUCKOPT", "UseFastRendering", -1) = "-1", True, False)
            MaxRtfObjectsInDoc = Calletra_Eintrag("DRUCKOPT", "MaxRtfObjectsInDoc", 100)
            ' A stored value of 1000 is replaced by 100, both in the settings and for this run.
            If MaxRtfObjectsInDoc = 1000 Then
                Calletra_Schreiben("DRUCKOPT", "MaxRtfObjectsInDoc", "100")
                MaxRtfObjectsInDoc = 100
            End If

            If MaxRtfObjectsInDoc = 1000 Then
                Calletra_Schreiben("DRUCKOPT", "MaxRtfObjectsInDoc", "100")
                MaxRtfObjectsInDoc = 100
            End If
            Dim DeafultFontVal() As String
            ' The size field is divided by 4, so the value "Arial,36,0,0" gives font Arial at size
            ' 9. A malformed entry is swallowed by the inner Try. If the entry has no comma, the
            ' font name is still set but DefaultFontSize keeps its previous value.
            DeafultFontVal = Calletra_Eintrag("HighEdit", "DefaultFont", "Arial,36,0,0").Split(",")
            Try
                DefaultFont = DeafultFontVal(0)
                DefaultFontSize = CInt(DeafultFontVal(1)) / 4
            Catch ex As Exception

            End Try
            Dim BreitenString As String = Calletra_Eintrag("Highedit", "txtBreite_AVA", "9000, 12000, 17000")
            ' PosBreiten is padded so that indices 1 and 2 always exist. For example, "9000"
            ' becomes 9000, 12000, 17000, and a fourth empty slot appears because ReDim (3) gives
            ' four elements.
            PosBreiten = Split(BreitenString, ",")
            If PosBreiten.Count < 2 Then
                ReDim Preserve PosBreiten(3)
                PosBreiten(1) = 12000
                PosBreiten(2) = 17000
            ElseIf PosBreiten.Count < 3 Then
                ReDim Preserve PosBreiten(3)
                PosBreiten(2) = 17000
            End If

            List_DateiDruck = True
            ' The row keys are upper-case column names, which is why every lookup below
            ' upper-cases its key.
            m_ResDruckbeschr = SetUpSELECT(sCommandline, "Select * From Druckbeschreibung")
            Dim tmpInhaltHash As Hashtable = Nothing
            ' Finds the first LV-LISTE row that prints with a table of contents; that row is the
            ' template for the contents job.
            For Each resdr As Hashtable In m_ResDruckbeschr
                If CBool(resdr("bMitInhalt".ToUpper)) = True And resdr("ListTyp".ToUpper).ToString.ToUpper = "LV-LISTE" Then
                    tmpInhaltHash = resdr
                    Exit For
                End If
            Next
            If Not tmpInhaltHash Is Nothing Then
                ' Hashtable.Clone is shallow but the changed entries are plain values, so the
                ' template row itself stays unchanged. The clone is appended last, so the loop
                ' below processes it after all real rows.
                ClonedInhalt = CType(tmpInhaltHash.Clone, Hashtable)
                ClonedInhalt("LISTTYP".ToUpper) = "INHALT-DRUCK"
                ClonedInhalt("SQLSTRING") = "Select * from tblInhalt order by ID"
                ClonedInhalt("ALLGMETERTEXT") = "Inhaltsverzeichnis drucken"
                ' OrElse skips the numeric comparison when INHALTID is empty. A DBNull INHALTID
                ' also gives "" and therefore falls back to 2086.
                If ClonedInhalt("INHALTID").ToString = "" OrElse ClonedInhalt("INHALTID") = 0 Then
                    ClonedInhalt("LISTNAMENID") = 2086
                Else
                    ClonedInhalt("LISTNAMENID") = ClonedInhalt("INHALTID")
                End If
                m_ResDruckbeschr.Add(ClonedInhalt)
            End If
            Dim i As Integer = 0


            'prüfen ob eine Startseite angegeben wurde!
            nStartPageNum = 1
            oPrinterSettings = New Printing.PrinterSettings

            If m_ResDruckbeschr.Count > 0 Then
                ' The three arrays are indexed by the row counter i, one slot per row, including
                ' the appended contents row.
                ReDim lListenIds(m_ResDruckbeschr.Count - 1)
                ReDim sListenNamen(m_ResDruckbeschr.Count - 1)
                ReDim lListenTypenIds(m_ResDruckbeschr.Count - 1)

                ' Scalar settings are overwritten row by row, so the last non-null value wins. The
                ' exceptions are InhaltPosition, which only takes values above 0, and bNumInhalt,
                ' which can only be switched to True.
                For Each resDR As Hashtable In m_ResDruckbeschr

                    sDruckDatum = resDR("DruckDatum".ToUpper).ToString
                    If Not IsDBNull(resDR("LETZTESEITE")) Then
                        sLetzteSeite = resDR("LETZTESEITE").ToString
                    End If
                    If Not IsDBNull(resDR("StartSeitenNummer".ToUpper)) Then
                        ' Only a StartSeitenNummer above 0 counts; a value of 4 makes numbering
                        ' start at page 5.
                        If CShort(resDR("StartSeitenNummer".ToUpper)) + 1 > 1 Then
                            nStartPageNum = CShort(resDR("StartSeitenNummer".ToUpper)) + 1
                        End If
                    End If
                    If Not IsDBNull(resDR("NeueSeitenNummer".ToUpper)) Then
                        bNeueSeitenNummer = CShort(resDR("NeueSeitenNummer".ToUpper))
                    End If
                    If Not IsDBNull(resDR("AlteListeDrucken".ToUpper)) Then
                        bAlteListeDrucken = CBool(resDR("AlteListeDrucken".ToUpper))
                    End If
                    If Not IsDBNull(resDR("bIsLandscape".ToUpper)) Then
                        b_quer = CBool(resDR("bIsLandscape".ToUpper))
                    End If
                    If Not IsDBNull(resDR("loeschNachDruck".ToUpper)) Then
                        bKillAfterPrint = CBool(resDR("loeschNachDruck".ToUpper))
                    End If
                    If Not IsDBNull(resDR("IsEasy".ToUpper)) Then
                        bPrintIsEasy = CBool(resDR("IsEasy".ToUpper))
                    End If
                    If Not IsDBNull(resDR("EINHEITWAEHRUNG".ToUpper)) Then
                        sWaehrungEinheit = resDR("EINHEITWAEHRUNG").ToString
                    End If
                    If Not IsDBNull(resDR("PDFDATEI".ToUpper)) Then
                        sPDFName = resDR("PDFDATEI").ToString
                    End If
                    If Not IsDBNull(resDR("StartAktion".ToUpper)) Then
                        bPDFOnly = CShort(resDR("StartAktion".ToUpper))
                    End If
                    If Not IsNothing(resDR("InhaltPosition".ToUpper)) AndAlso Not IsDBNull(resDR("InhaltPosition".ToUpper)) AndAlso CInt(resDR("InhaltPosition".ToUpper)) > 0 Then
                        InhaltPosition = CInt(resDR("InhaltPosition".ToUpper))
                    End If
                    If Not IsNothing(resDR("bNumInhalt".ToUpper)) AndAlso Not IsDBNull(resDR("bNumInhalt".ToUpper)) AndAlso CBool(resDR("bNumInhalt".ToUpper)) = True Then
                        bNumInhalt = CBool(resDR("bNumInhalt".ToUpper))
                    End If
                    ' The system currency symbol, prefixed with a space, is used only when no row
                    ' supplied a currency unit.
                    If sWaehrungEinheit = "" Then sWaehrungEinheit = " " & GetSystemWaehrungsEinheit()

                    ' A zero id leaves lListenIds(i) at its default, but i still advances, so the
                    ' later rows keep their positions.
                    If CInt(resDR("ListNamenId".ToUpper)) = 0 Then
                        MsgBox("Keine ListNamenID vorhanden!")
                    Else
                        lListenIds(i) = CInt(resDR("ListNamenId".ToUpper))
                    End If
                    'prüfen ob eine Inhaltsverzeichnis vorhanden sein muss
                    If resDR("ListTyp".ToUpper).ToString.ToUpper = "LV-LISTE" Then
                        ' Holds the 1-based position of the last LV-LISTE row.
                        iLvListePosition = i + 1
                    End If
                    i += 1
                Next

                ' The printer settings are applied to the preview before the dialog, so they are
                ' valid even when no dialog appears.
                frmPreview.C1Preview.PreviewPane.PrinterSettings = oPrinterSettings
                TransferPageSettings(oPrinterSettings.DefaultPageSettings, False)
                frmPreview.C1Preview.PreviewPane.PrintOptions.AutoPaperSource = (oPrinterSettings.DefaultPageSettings.PaperSource.Kind = Drawing.Printing.PaperSourceKind.AutomaticFeed)
                Dim iaskForPrinter As Integer = Calletra_Eintrag("DRUCKOPT", "APIDIALOG", -1)

                ' Outside preview mode ("V") the dialog is always suppressed by setting
                ' bVorschauOhneDlg to True.
                If sPrevPrintParm2 = "V" Then
                    bVorschauOhneDlg = CBool(Val(Calletra_Eintrag("DRUCKOPT", "Vorschau_Ohne_Dialog", "")))
                Else
                    bVorschauOhneDlg = True
                End If

                ' The page dialog appears only when all four conditions hold: no anchor to jump
                ' to, not a PDF-only start, APIDIALOG -1 and the dialog not disabled. Otherwise
                ' the full range 1 to 9999 is used with one copy.
                If sPrevPage = "" And bPDFOnly = 0 And iaskForPrinter = -1 And bVorschauOhneDlg = False Then

                    Dim diaPages As New PrintDialog
                    diaPages.AllowSomePages = True
                    diaPages.PrinterSettings = oPrinterSettings
                    diaPages.PrinterSettings.FromPage = 1
                    diaPages.PrinterSettings.ToPage = 9999

                    If diaPages.ShowDialog = Windows.Forms.DialogResult.OK Then
                        VonSeite = CShort(diaPages.PrinterSettings.FromPage)
                        BisSeite = diaPages.PrinterSettings.ToPage
                        nAnzCopy = diaPages.PrinterSettings.Copies
                        oPrinterSettings = diaPages.PrinterSettings
                        TransferPageSettings(oPrinterSettings.DefaultPageSettings, False)
                        frmPreview.C1Preview.PreviewPane.PrintOptions.AutoPaperSource = (oPrinterSettings.DefaultPageSettings.PaperSource.Kind = Drawing.Printing.PaperSourceKind.AutomaticFeed)
                    Else
                        ' Cancelling returns False before any rendering starts.
                        List_DateiDruck = False
                        Exit Function
                    End If
                Else
                    VonSeite = 1
                    BisSeite = 9999
                    nAnzCopy = 1
                End If
            End If

            bp_M.AllgMeterStart(TrtCached("Drucken QUALEVIA AVA"), TrtCached("Daten werden aufbereitet!"), 0, 100, True, 1)

            ' Landscape must be set on m_C1DOC before the page settings are transferred again.
            ' sgPrintHeightMm is then read from the page height with the landscape orientation
            ' applied.
            If b_quer = True Then
                m_C1DOC.PageLayout.PageSettings.Landscape = True
                TransferPageSettings(oPrinterSettings.DefaultPageSettings, True)
                sgPrintHeightMm = m_C1DOC.PageLayout.PageSettings.Height.Value
            End If


            If sPrevPage <> "" Then
                nAnzCopy = 1
                VonSeite = 1
                ' The stored BISSEITE value applies once, because the setting is reset to 9999
                ' immediately afterwards.
                BisSeite = Calletra_Eintrag("DRUCKOPT", "BISSEITE", "9999")
                Calletra_Schreiben("DRUCKOPT", "BISSEITE", "9999")
            End If

            List_Print(sCommandline, False, Nothing)

            ' The handler is attached only while the document is assigned to the preview, so
            ' progress from that step maps onto the last fifth of the meter.
            AddHandler mdoc.LongOperation, AddressOf LongOperationHandler
            frmPreview.C1Preview.Document = mdoc
            RemoveHandler mdoc.LongOperation, AddressOf LongOperationHandler
            bp_M.AllgMeterUpdate2(100)
            Windows.Forms.Application.DoEvents()

            'Seiten für Inhalt aufbereiten
            If bMitInhalt And Not bAbbruch Then
                FixPreviewIconsPageNumbers()
                ' When the contents pages come first, every RTF size range moves back by their
                ' count; with iInhaltCount 2, pages 3 to 4 become 5 to 6.
                If InhaltPosition < 1 Then
                    For Each SizeInfo As ClassRtfSizeInfo In _RtfSizeInfo
                        SizeInfo.StartPage += iInhaltCount
                        SizeInfo.EndPage += iInhaltCount
                    Next
                End If
            End If
            If mdoc.Items.Count > 0 Then
                ' The first item restarts numbering at nStartPageNum, so the document begins with
                ' the page chosen from StartSeitenNummer.
                mdoc.Items(0).PageNumberingChange = New PageNumberingChange(PageNumberingChangeModeEnum.[Set], nStartPageNum)
            End If
            mdoc.MakeOutlines()
            GC.Collect()
            If bShowOutline Then
                frmPreview.C1Preview.PreviewOutlineView.Visible = True
            Else
                frmPreview.C1Preview.PreviewOutlineView.Visible = False
                ' The outline view's parent is removed as a TabPage from its TabControl. If the
                ' controls are nested differently, the DirectCast throws and the outer Catch
                ' returns False.
                DirectCast(frmPreview.C1Preview.PreviewOutlineView.Parent.Parent, TabControl).TabPages.Remove(DirectCast(frmPreview.C1Preview.PreviewOutlineView.Parent, TabPage))
            End If
            frmPreview.Cursor = Cursors.Default

            Windows.Forms.Application.DoEvents()
            ' For strings, > "" is true for any non-empty value.
            If sPrevPage > "" Then
                frmPreview.C1Preview.PreviewPane.GotoAnchor(sPrevPage)
            End If
            frmPreview.PDFName = sPDFName
            frmPreview.VorschauOhneDialogToolStripMenuItem.Checked = bVorschauOhneDlg
            frmPreview.RibbonCheckBoxVDialog.Checked = bVorschauOhneDlg
            frmPreview.RibbonCheckBoxAbstand.Checked = bLangtextVerkleinern
            ' The layout arrays shrink to one element only after the preview holds the finished
            ' document.
            ReDim TopList(0)
            ReDim ToplistHead(0)
            ReDim TopListFoot(0)
            ReDim Felder(0)
            ReDim Kopfzeile(0)
            ReDim Fusszeile(0)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rewrites the thumbnail captions only when contents pages exist and are not numbered
    ''' themselves; any InhaltPosition above 1 changes nothing. With contents at the front and
    ''' iInhaltCount 2, the thumbnails read "Inhalt 1", "Inhalt 2", then "Seite 1" and onward. With
    ''' InhaltPosition 1 only the last iInhaltCount thumbnails are renamed.
    ''' </summary>
    Public Sub FixPreviewIconsPageNumbers()
        If bMitInhalt = True Then
            If InhaltPosition < 1 Then
                If bNumInhalt = False Then
                    'Seitennummerierungen reinreparieren!
                    Dim inhaltNum As Integer = 1
                    For iCount As Integer = 0 To (frmPreview.C1Preview.PreviewThumbnailView.Items.Count - 1)
                        If iCount < iInhaltCount Then
                            If iInhaltCount > 1 Then
                                frmPreview.C1Preview.PreviewThumbnailView.Items(iCount).Text = TrtCached("Inhalt") & " " & inhaltNum
                            Else
                                frmPreview.C1Preview.PreviewThumbnailView.Items(iCount).Text = TrtCached("Inhalt")
                            End If
                            inhaltNum += 1
                        Else
                            frmPreview.C1Preview.PreviewThumbnailView.Items(iCount).Text = TrtCached("Seite ") & (iCount + 1 - iInhaltCount)
                        End If
                    Next
                End If
            ElseIf InhaltPosition = 1 Then ' Inhaltsverzeichnis ans Ende
                If bNumInhalt = False Then
                    'Seitennummerierungen reinreparieren!
                    Dim inhaltNum As Integer = 1
                    For iCount As Integer = frmPreview.C1Preview.PreviewThumbnailView.Items.Count - iInhaltCount To (frmPreview.C1Preview.PreviewThumbnailView.Items.Count - 1)
                        If iInhaltCount > 1 Then
                            frmPreview.C1Preview.PreviewThumbnailView.Items(iCount).Text = TrtCached("Inhalt") & " " & inhaltNum
                        Else
                            frmPreview.C1Preview.PreviewThumbnailView.Items(iCount).Text = TrtCached("Inhalt")
                        End If
                        inhaltNum += 1
                    Next
                End If
            End If
        End If
    End Sub
    Private Sub FixDocumentInfosFromRtfSize()
        For Each DocInfo As PartialDocumentInfo In PartialDocuments
            ' The local copy gives the query its own variable for each iteration instead of the
            ' loop variable.
            Dim Docinfo1 As PartialDocumentInfo = DocInfo
            ' A partial document takes the start page of the first size info of the same document
            ' whose record (DataInfo) equals its StartRecord. Without a match, StartPage stays
            ' unchanged.
            Dim SizeInfos = From SizeInfo As ClassRtfSizeInfo In Me._RtfSizeInfo Where SizeInfo.MultiDocNumber = Docinfo1.DocNumber And SizeInfo.DataInfo = Docinfo1.StartRecord
            ' Count and First each run the query again over _RtfSizeInfo.
            If SizeInfos IsNot Nothing Then
                If SizeInfos.Count > 0 Then
                    DocInfo.StartPage = SizeInfos.First.StartPage
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Maps the operation's completion fraction onto 80 to 100 of the meter; for example, a
    ''' Complete value of 0.5 shows 90. DoEvents keeps the form responsive while the operation runs.
    ''' </summary>
    Private Sub LongOperationHandler(sender As Object, e As LongOperationEventArgs)
        bp_M.AllgMeterUpdate2(CInt(80 + e.Complete * 20))
        Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Exports whatever document the preview currently holds, with no options dialog and no preview
    ''' of the PDF.
    ''' </summary>
    Private Sub Report2PDF()
        With New PdfExporter()
            .ShowOptions = False
            .Preview = False
            .Document = frmPreview.C1Preview.Document
            .Export("c:\testPDF.pdf")
        End With
    End Sub
    ''' <summary>
    ''' GetProfileString is called with section intl and key sCurrency and fills a buffer of 255
    ''' null characters. Only the first nLenBuf characters of that buffer are kept as the result.
    ''' </summary>
    Public Function GetSystemWaehrungsEinheit() As String
        Dim nLenBuf As Short
        Dim sStr As String = New String(vbNullChar, 255)

        nLenBuf = GetProfileString("intl", "sCurrency", "", sStr, Len(sStr))

        sStr = Left(sStr, nLenBuf)

        GetSystemWaehrungsEinheit = sStr


    End Function

End Class
