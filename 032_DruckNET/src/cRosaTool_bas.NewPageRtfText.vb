' Lays out a C1 print document page by page and renders RTF long texts into it, either as one TX
' Text Control image per page or as a C1 RenderRichText block. RTF_Liste_Druck_LT_Pre works out
' the text width from the editor control or from the RTF's own page settings, then hands position,
' width and bytes to Print_LT. Print_LT cleans the RTF and chooses between
' RenderRtfByTextControlMetaImage and RenderRichText with a dummy document that measures it. Every
' page break advances AktSeite and sSeitenNr together and stores the break element in lBreak.
' StartNewMultiDocDoc closes the current document, adds it to mdoc and starts the next segment.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports BpCoreLib
Imports C1.C1Preview
Imports C1.C1Report
Imports C1.C1Zip
Imports C1.C1Excel
Imports TXTextControl
Imports System.Drawing.Printing
Imports System.Drawing.Imaging

Partial Public Class cRosaTool_bas



    ''' <summary>
    ''' Adds a page break to m_C1DOC. When ForceNewMultiDoc is set and the list type is not
    ''' "INHALT-DRUCK" (case-insensitive), a normal print starts a new segment document instead, and
    ''' a partial print gives an empty document a new page header.
    ''' </summary>
    Public Sub PrevNewPage(ByRef sString As String, ByVal ForceNewMultiDoc As Boolean, ByVal StartsWithBreak As Boolean)
        'Gibt Seitenwechsel im Previewer aus!!
        Dim bNewMulitDocCreated As Boolean = False

        ' The page counter is raised first, so the StartPage that StartNewMultiDocDoc records is
        ' the page after the break.
        AktSeite = AktSeite + 1S

        If ForceNewMultiDoc And IsPartialPrint = False And UCase(sListenTyp) <> "INHALT-DRUCK" Then
            'Break: Raus nicht biner printen
            PartialFirstNewDoc = False
            ' Marks that the new document boundary replaces the break, so the RenderEmpty below is
            ' not added to the body.
            bNewMulitDocCreated = True
            StartNewMultiDocDoc()
            ' Restarts the counter that sets the z-order of RTF image frames, so the new document
            ' numbers its frames from 1 again.
            RtfObjectsOnPage = 0
            PartialDocument.IsFirstDocumentInList = False
            PartialDocument.StartsWithBreak = StartsWithBreak

        ElseIf ForceNewMultiDoc And IsPartialPrint = True And UCase(sListenTyp) <> "INHALT-DRUCK" Then
            ' The header is replaced only if the body is empty or holds a single RenderEmpty.
            ' Otherwise partial print falls through and just adds a normal break.
            If m_C1DOC.Body.Children.Count = 0 OrElse (m_C1DOC.Body.Children.Count = 1 AndAlso TypeOf m_C1DOC.Body.Children(0) Is RenderEmpty) Then
                'Im Partial eine neue Seite starten, wenn m_C1DOC kein Inhalt drin hat. Sonst wiird in der ersten Seite im Dokument der Header NICHT gedruckt.
                PartialFirstNewDoc = False
                bNewMulitDocCreated = True
                Dim PageHeader As New C1.C1Preview.RenderArea
                ' The header is built with offset 0 into a new RenderArea and assigned to the live
                ' layout, so it applies from the first page on.
                List_HeaderDruckNewpage(recPDS, 0, PageHeader)
                m_C1DOC.PageLayout.PageHeader = PageHeader
            End If
        End If

        ' An invisible element with BreakBefore = Page: adding it to the body forces the content
        ' that follows onto a new page.
        Dim lNewSeite As New C1.C1Preview.RenderEmpty

        ' Runs on every path, including right after a new segment was started.
        List_HeaderfromNewPage()

        lNewSeite.BreakBefore = BreakEnum.Page

        ' When a segment was just started, no break element is added in front of its first page.
        If bNewMulitDocCreated = False Then
            m_C1DOC.Body.Children.Add(lNewSeite)
        End If

        ' The page number is kept as a string: it is parsed as Long, raised by one and stored
        ' back. For example "12" becomes "13".
        sSeitenNr = (CLng(sSeitenNr) + 1).ToString

        ' lBreak always holds the latest break element, even when it was not added to the body.
        lBreak = lNewSeite
    End Sub

    ''' <summary>
    ''' For a normal print, ends and generates the current document, adds it to PartialDocuments and
    ''' mdoc.Items, disposes the cached page images and opens a new document that continues from the
    ''' current record and page. In both modes it then installs a cloned layout with a newly built
    ''' header.
    ''' </summary>
    Private Sub StartNewMultiDocDoc()
        ' The old layout is cloned before m_C1DOC is replaced and assigned only at the end, after
        ' InitDoc and the landscape setup. So the new document ends up with the old page layout
        ' object.
        Dim NewLayout As PageLayout = Nothing
        'Neues Multi Dokoment beginnen
        NewLayout = m_C1DOC.PageLayout.Clone()
        If IsPartialPrint = False Then
            ' EndDoc and Generate run before the document goes to mdoc, so it is complete when
            ' added.
            m_C1DOC.EndDoc()
            m_C1DOC.Generate()
            ' The segment ends one record before the current one, because the current record
            ' becomes StartRecord of the new segment.
            PartialDocument.EndRecord = lAktDatensatz - 1
            PartialDocuments.Add(PartialDocument)
            mdoc.Items.Add(m_C1DOC)

            ' The metafiles are disposed only after Generate, because the RenderImage objects of
            ' the finished document use them until it is generated.
            For Each img As Metafile In PageImagesChache
                img.Dispose()
            Next
            PageImagesChache.Clear()

            PartialNumber += 1

            ' ListDruckNr is saved here because PartialDocument is replaced a few lines below.
            Dim ListDruckNr As Integer = PartialDocument.ListDruckNr

            m_C1DOC = New C1PrintDocument
            PartialDocument = New PartialDocumentInfo
            PartialDocument.ListId = lListenNameId
            PartialDocument.StartRecord = lAktDatensatz
            PartialDocument.DocNumber = PartialNumber
            PartialDocument.StartPage = AktSeite
            PartialDocument.ListDruckNr = ListDruckNr

            InitDoc(m_C1DOC)

            ' For landscape printing, the new document and the printer default settings are
            ' switched, and the print height is read back from the new page height.
            If b_quer = True Then
                m_C1DOC.PageLayout.PageSettings.Landscape = True
                TransferPageSettings(oPrinterSettings.DefaultPageSettings, True)
                sgPrintHeightMm = m_C1DOC.PageLayout.PageSettings.Height.Value
            End If

            m_C1DOC.StartDoc()
        End If

        ' The header is rebuilt with offset 0 on every call, also in partial print where the
        ' document itself is kept.
        Dim NewHeader As New C1.C1Preview.RenderArea
        List_HeaderDruckNewpage(recPDS, 0, NewHeader)
        NewLayout.PageHeader = NewHeader
        m_C1DOC.PageLayout = NewLayout
    End Sub

    ''' <summary>
    ''' Repeats until a free name is found: takes a temp file name, deletes that file, and swaps the
    ''' last three characters for "BMP". For example "...\tmp1A2.tmp" becomes "...\tmp1A2.BMP". The
    ''' loop ends when no file with that name exists.
    ''' </summary>
    Public Function NameForBitmap() As String
        Dim sFilename As String

        Do
            sFilename = GetTempFileName("")
            UnserKillNET(sFilename, False, False, False)
            sFilename = Left(sFilename, Len(sFilename) - 3) & "BMP"
        Loop Until UexistNet(sFilename, False, True) = False

        Return sFilename
    End Function

    ''' <summary>
    ''' Escapes every character of sEinheit with a backslash after a leading escaped space, in the
    ''' style of .NET custom format strings. For example "EUR" gives "\ \E\U\R", and an empty unit
    ''' gives just "\ ".
    ''' </summary>
    Public Function Curr2WaehrungEinheit(ByRef sEinheit As String) As String
        Dim lLen As Short
        Const MASK As String = "\ "

        Dim Curr2WaehrungEinheitRet As String = MASK
        For lLen = 1 To Len(sEinheit)
            Curr2WaehrungEinheitRet = Curr2WaehrungEinheitRet & "\" & Mid(sEinheit, lLen, 1)
        Next

        Return Curr2WaehrungEinheitRet
    End Function

    ''' <summary>
    ''' Removes RTF background colour words (\cbN and \chcbpatN) from the control-word run right
    ''' before a {\txfielddef group or right after a *\txfieldstart...} group. The capture groups
    ''' around the colour word are kept. For example "\plain\cb3\f1{\txfielddef" becomes
    ''' "\plain\f1{\txfielddef".
    ''' </summary>
    Private Function StripTextfieldBackgroundColor(ByVal Text As String) As String
        Text = Regex.Replace(Text, "(\\[\\a-z0-9]*)(\\cb[0-9]*)([\\a-z0-9]*{\\txfielddef)", "$1$3")
        Text = Regex.Replace(Text, "(\\[\\a-z0-9]*)(\\chcbpat[0-9]*)([\\a-z0-9]*{\\txfielddef)", "$1$3")

        Text = Regex.Replace(Text, "(\*\\txfieldstart[^{]*})(\\[\\a-z0-9]*)(\\cb[0-9]*)([\\a-z0-9]*)", "$1$2$4")
        Text = Regex.Replace(Text, "(\*\\txfieldstart[^{]*})(\\[\\a-z0-9]*)(\\chcbpat[0-9]*)([\\a-z0-9]*)", "$1$2$4")

        Return Text
    End Function

    ''' <summary>
    ''' Replaces every "!&lt;&lt;Bobbel&gt;&gt;" marker with "[]".
    ''' </summary>
    Private Function StripBobbel(ByVal Text As String) As String
        Return Replace(Text, "!<<Bobbel>>", "[]")
    End Function

    ''' <summary>
    ''' Renders the RTF into page images that fill the usable height between header and footer. Each
    ''' image goes into a frame at uLeft below the header, with a page break after every image
    ''' except the last. Returns the mm position where the text ends on its last page and, unless
    ''' DontLinkRtf is set, records the text's size info.
    ''' </summary>
    Private Function RenderRtfByTextControlMetaImage(ByVal RtfText As String, ByVal uTop As Double, ByVal uLeft As Double, ByVal uWidth As Double,
                                                     Optional ByVal DontLinkRtf As Boolean = False) As Single
        Const BorderWidth As Integer = 10
        Dim oldLayout As PageLayout = Nothing
        Dim sOldNewPageHeader As Single
        Dim bNewPageBefore As Boolean = False

        Dim seitelabel As String = TrtCached("Seite")

        Dim uHeight As Double = 0
        ' Usable height per image. For example a 297 mm page with a 15 mm footer and a 25 mm
        ' header gives 257 mm. uTop minus the header height is the start offset within the first
        ' page's body.
        Dim uRenderHeight As Double = m_C1DOC.PageLayout.PageSettings.Height.Value - sgFooterHeight - sgHeaderHeight
        Dim ImageCol As List(Of ClassPageImage) = ClassRenderRtfToImage.GetImageCollectionFromPages(ServerTextControlRtf, RtfText, uRenderHeight, uWidth, uTop - sgHeaderHeight, BorderWidth, bLangtextVerkleinern)

        'Seitenposition im Neuen Doc (Im 2ten Render wird wieder bei 0 angefangen)
        Dim uNewRenderPos As Double = sgHeaderHeight

        ' Step2 counts images from 1, so only the first image gets the layout change. Step2Page
        ' keeps the page where the text starts, for the size info.
        Dim Step2 As Integer = 1
        Dim Step2Page As Integer = AktSeite
        'Kompensation des Rahmens
        uWidth += BorderWidth
        ' uWidth was widened by BorderWidth just before this loop, so frame, image and the
        ' recorded size info all use the text width plus 10.
        For Each prevImage In ImageCol
            RtfObjectsOnPage += 1

            Dim NewBorder As New RenderEmpty()
            NewBorder.X = New Unit(uLeft, UnitTypeEnum.Mm)
            NewBorder.Y = New Unit(sgHeaderHeight, UnitTypeEnum.Mm)
            NewBorder.Width = New Unit(uWidth, UnitTypeEnum.Mm)
            NewBorder.Height = New Unit(uRenderHeight, UnitTypeEnum.Mm)
            ' Each later RTF object on the page gets a lower z-order than the one before. The
            ' counter is reset when a new segment starts.
            NewBorder.ZOrder = -1 * RtfObjectsOnPage
            NewBorder.BordersSplitHorzMode = C1.C1Preview.BordersSplitMode.Unsplitted
            NewBorder.SplitHorzBehavior = SplitBehaviorEnum.Never

            Dim NewImage As New RenderImage(prevImage.Image)
            ' The image stays in PageImagesChache until StartNewMultiDocDoc disposes it after
            ' generating the document.
            PageImagesChache.Add(prevImage.Image)

            NewImage.X = New Unit(0, UnitTypeEnum.Mm)
            NewImage.Y = New Unit(0.05, UnitTypeEnum.Mm)
            NewImage.Width = New Unit(uWidth, UnitTypeEnum.Mm)
            NewImage.Height = New Unit(uRenderHeight, UnitTypeEnum.Mm)
            ' Tags the image with the current record.
            NewImage.UserData = lAktDatensatz

            NewBorder.Children.Add(NewImage)
            ' Only when the text spans more than one page, and only on the first image: a cloned
            ' layout with a newly built header is attached as LayoutChangeNoBreak, so the layout
            ' switches without adding a page break.
            If ImageCol.Count > 1 And Step2 = 1 Then
                Dim PageHeader As New C1.C1Preview.RenderArea
                bNewPageBefore = True

                oldLayout = m_C1DOC.PageLayout.Clone()
                List_HeaderDruckNewpage(recPDS, sOldNewPageHeader, PageHeader)
                oldLayout.PageHeader = PageHeader

                NewBorder.LayoutChangeBefore = New C1.C1Preview.LayoutChangeNoBreak(oldLayout)
            End If
            m_C1DOC.Body.Children.Add(NewBorder)

            ' A break follows every image except the last one, so content after the text continues
            ' below it on the same page.
            If prevImage.IsLastPage = False Then
                AktSeite = AktSeite + 1S

                List_HeaderfromNewPage()

                Dim lNewSeite As New C1.C1Preview.RenderEmpty
                lNewSeite.BreakBefore = BreakEnum.Page
                m_C1DOC.Body.Children.Add(lNewSeite)

                sSeitenNr = (CLng(sSeitenNr) + 1).ToString

                lBreak = lNewSeite

                uNewRenderPos = sgHeaderHeight

            End If
            ' Only the last image's value survives the loop. For example an image Height of 80
            ' with a 25 header gives 105.
            uHeight = prevImage.Height + uNewRenderPos

            Step2 += 1
            ' The page label is updated after each image so it shows the page reached so far.
            bp_M.SetSeite(seitelabel & " " & AktSeite.ToString)
        Next
        'Layout vom Seitenwechsel (Rahmen / Seitenposition) wiederherstellen
        If bNewPageBefore = True Then
            oldLayout.Clear()
        End If

        'Control nicht kaputt machen
        If DontLinkRtf = False Then
            ' Records segment, start and end page, position, height, width, render height and
            ' record of this text in _RtfSizeInfo.
            Dim RtfInfo As New ClassRtfSizeInfo(PartialNumber, Step2Page, AktSeite, uTop, uHeight, uLeft, uWidth, uRenderHeight, sgHeaderHeight, lAktDatensatz)
            _RtfSizeInfo.Add(RtfInfo)
        End If
        ImageCol = Nothing
        Return uHeight
    End Function

    ''' <summary>
    ''' Adds an anchor marker for the text, builds clean RTF from bRTFT and renders it either as
    ''' page images or as RenderRichText. It returns in dheight the mm position where the text ends.
    ''' Any error shows a critical message box and leaves dheight unchanged.
    ''' </summary>
    Public Sub Print_LT(sInhalt As String, uTop As Double, uLeft As Double, uWidth As Double, uHeight As Double, ByRef dheight As Single, ByRef FeldVar As FeldType, bRTFT() As Byte)

        Dim bNewPageBefore As Boolean = False
        Dim sOldNewPageHeader As Single
        Dim oldLayout As PageLayout = Nothing

        On Error GoTo PrnLT_Error

        Dim r As New RenderEmpty
        r.X = New Unit(uLeft, UnitTypeEnum.Mm)
        ' The anchor sits 10 mm above the text but never above 0. For example uTop 40 gives 30,
        ' and uTop 5 gives 0.
        Dim uTop2 As Double = uTop - 10
        If uTop2 < 0 Then uTop2 = 0

        r.Y = New Unit(uTop2, UnitTypeEnum.Mm)
        Dim seitenumbruch As Boolean = False

        Dim seitelabel As String = TrtCached("Seite")

        bp_M.SetSeite(seitelabel & " " & AktSeite.ToString)
        r.Anchors.Add(New C1Anchor(sLFDNrPos))
        m_C1DOC.Body.Children.Add(r)
        ' The RTF comes from the byte array; sInhalt is not used for the content.
        Dim sInhaltNew As String = ByteArrayToTextString(bRTFT)
        sInhaltNew = StripTextfieldBackgroundColor(sInhaltNew)
        sInhaltNew = StripBobbel(sInhaltNew)
        ' Turns "\par\page" into a bare "\page". The RenderRichText path below also looks for
        ' "\page" to predict a break.
        sInhaltNew = Replace(sInhaltNew, "\par\page", "\page")

        If UseNewRendering Then
            ' Fields whose name starts with "Projekt." (case-insensitive) are rendered without a
            ' size info record (DontLinkRtf = True).
            If Left(FeldVar.DataFeld, 8).ToUpper = "Projekt.".ToUpper Then
                ' Differenzieren nach Ressorcen Dateian und Dateien im Projekt
                dheight = RenderRtfByTextControlMetaImage(sInhaltNew, uTop, uLeft, uWidth, True)
            Else
                dheight = RenderRtfByTextControlMetaImage(sInhaltNew, uTop, uLeft, uWidth)
            End If
        Else
            Dim r2 As New RenderRichText
            r2.Rtf = sInhaltNew
            r2.X = New Unit(uLeft, UnitTypeEnum.Mm)
            r2.Y = New Unit(uTop, UnitTypeEnum.Mm)
            r2.Width = New Unit(uWidth, UnitTypeEnum.Mm)
            r2.UserData = lAktDatensatz

            ' ------------------------------------------
            ' neues Splitting-Verhalten
            r2.BordersSplitHorzMode = C1.C1Preview.BordersSplitMode.Unsplitted
            ' The block is never split horizontally. How many pages it really needs is measured in
            ' a separate dummy document below.
            r2.SplitHorzBehavior = C1.C1Preview.SplitBehaviorEnum.Never

            ' A break is predicted when the bottom passes the footer line or the RTF holds a page
            ' break. The callers in this class pass uHeight 0, so for example uTop 290 on a 297 mm
            ' page with a 15 mm footer (limit 282) triggers it.
            If uTop + uHeight > m_C1DOC.PageLayout.PageSettings.Height.Value - sgFooterHeight OrElse r2.Rtf.Contains("\page") Then
                seitenumbruch = True
            End If

            If seitenumbruch Then
                Dim PageHeader As New C1.C1Preview.RenderArea
                bNewPageBefore = True

                ' Same header layout change as in the image path: applied before the text without
                ' adding a break.
                oldLayout = m_C1DOC.PageLayout.Clone()
                List_HeaderDruckNewpage(recPDS, sOldNewPageHeader, PageHeader)
                oldLayout.PageHeader = PageHeader

                r2.LayoutChangeBefore = New C1.C1Preview.LayoutChangeNoBreak(oldLayout)
            End If

            m_C1DOC.RenderDirect(uLeft, uTop, r2)

            ' ------------------------------------------------------------------------------------------------------------------------------------
            ' nun tricksen wir im zweiten Schritt, um die tatsächliche Größe (dheight) des RichTextObjekts zu eruieren
            ' ansonsten können wir die Seitenanzahl nicht vorhersagen
            ' wir müssen, wenn der Text einen Page-Umbruch ausmacht - eine komplett neue Seite starten

            If seitenumbruch Then
                ' testgenerator, um korrekte Werte zu bekommen, duch rendern und auswerten
                Dim dummyDocument As New C1PrintDocument
                ' The dummy document copies orientation, size and margins and gets a header of
                ' exactly sgHeaderHeight plus the real footer. Its body therefore starts and ends
                ' at the same height as in the real document.
                dummyDocument.DefaultUnit = UnitTypeEnum.Mm

                dummyDocument.PageLayout.PageSettings.Landscape = m_C1DOC.PageLayout.PageSettings.Landscape
                dummyDocument.PageLayout.PageSettings.Height = m_C1DOC.PageLayout.PageSettings.Height
                dummyDocument.PageLayout.PageSettings.Width = m_C1DOC.PageLayout.PageSettings.Width
                dummyDocument.PageLayout.PageSettings.BottomMargin = m_C1DOC.PageLayout.PageSettings.BottomMargin
                dummyDocument.PageLayout.PageSettings.TopMargin = m_C1DOC.PageLayout.PageSettings.TopMargin
                dummyDocument.PageLayout.PageSettings.LeftMargin = m_C1DOC.PageLayout.PageSettings.LeftMargin
                dummyDocument.PageLayout.PageSettings.RightMargin = m_C1DOC.PageLayout.PageSettings.RightMargin


                Dim RR As New C1.C1Preview.RenderRectangle(New Unit(100, UnitTypeEnum.Mm), New Unit(sgHeaderHeight, UnitTypeEnum.Mm))
                RR.X = 0.0
                RR.Y = 0.0
                dummyDocument.PageLayout.PageHeader = New C1.C1Preview.RenderArea
                dummyDocument.PageLayout.PageHeader.Children.Add(RR)

                dummyDocument.PageLayout.PageFooter = m_C1DOC.PageLayout.PageFooter.Clone

                dummyDocument.AllowNonReflowableDocs = True

                Dim r2Dummy As New RenderRichText
                r2Dummy.X = New Unit(uLeft, UnitTypeEnum.Mm)
                r2Dummy.Y = New Unit(uTop, UnitTypeEnum.Mm)
                r2Dummy.Width = New Unit(uWidth, UnitTypeEnum.Mm)
                r2Dummy.SplitHorzBehavior = C1.C1Preview.SplitBehaviorEnum.SplitIfNeeded
                r2Dummy.BordersSplitHorzMode = C1.C1Preview.BordersSplitMode.Unsplitted

                r2Dummy.Rtf = r2.Rtf
                r2Dummy.SplitHorzBehavior = C1.C1Preview.SplitBehaviorEnum.Never

                dummyDocument.Body.Children.Add(r2Dummy)
                ' Generating lays out the dummy document, so Pages.Count and LastFragment become
                ' available.
                dummyDocument.Generate()

                'Die Hoehe als Differenz eruieren, statt die Einzelhoehe zu nehmen, macht die Berechnung zwar umstaendlich, 
                'tritt auf, wenn der Text als split-tree hinzugefuegt wird, die sich am Ende aber ergibt
                'Achtung! .Bounds.Y ist die Startposition im renderObject, NICHT auf dem Ausgabedokument!
                dheight = dummyDocument.FromRU(r2Dummy.LastFragment.Bounds.Height, UnitTypeEnum.Mm) + dummyDocument.FromRU(r2Dummy.LastFragment.Bounds.Y, UnitTypeEnum.Mm)

                ' dheight is the last fragment's Y plus its height, converted from render units to
                ' mm. Then one break element is added for each extra page the dummy needed. For
                ' example 3 dummy pages add 2 breaks and raise AktSeite and sSeitenNr by 2.
                For AddPage As Integer = 1 To dummyDocument.Pages.Count - 1
                    Dim r3 As New C1.C1Preview.RenderEmpty
                    r3.BreakBefore = C1.C1Preview.BreakEnum.Page
                    m_C1DOC.Body.Children.Add(r3)
                    AktSeite = AktSeite + 1S
                    sSeitenNr = (CLng(sSeitenNr) + 1).ToString

                    lBreak = r3
                Next

                bp_M.SetSeite(seitelabel & " " & AktSeite.ToString)
            Else
                ' Single-Page-RichText

                'Die Hoehe als Differenz eruieren, statt die Einzelhoehe zu nehmen, macht die Berechnung zwar umstaendlich, 
                'tritt auf, wenn der Text als split-tree hinzugefuegt wird, die sich am Ende aber ergibt
                'Achtung! .Bounds.Y ist die Startposition im renderObject, NICHT auf dem Ausgabedokument!

                dheight = m_C1DOC.FromRU(r2.LastFragment.Bounds.Height, UnitTypeEnum.Mm) + m_C1DOC.FromRU(r2.LastFragment.Bounds.Y, UnitTypeEnum.Mm)

            End If

            ' After rendering, the content of the cloned layout used for the header change is
            ' cleared.
            If bNewPageBefore = True Then
                bNewPageBefore = False
                oldLayout.Clear()
            End If

        End If

        sInhaltNew = ""
        Exit Sub

PrnLT_Error:

        ' Shows the error text as a critical message box; the sub then ends.
        MsgBox("Fehler bei Print_LT Formular" & vbCrLf & Err.Description, MsgBoxStyle.Critical)

    End Sub


    'Drucken von Datenbanken im LT-Format
    Private Sub RTF_Liste_Druck_LT_Pre(ByRef sLTFile As String, ByRef sgPrnRefY As Single, ByRef FeldVar As FeldType, ByRef bAufDrucker As Boolean)
        ' Works out width and position for a long-text field and prints it through Print_LT.
        ' sgPrnRefY is passed as Print_LT's ByRef dheight, so it comes back holding the mm
        ' position where the text ends. The stored bytes are removed from BinaryDataCol
        ' afterwards.
        Dim frmPreview_Axbp_HE As AxbpHE.Axbp_HE
        Dim vNext As Object
        Dim RtfBreite As Double
        Dim PBreite, PTop, pLeft As Double
        Dim bRTFT() As Byte = Nothing

        ' Errors are ignored and execution goes on with the next statement, so Print_LT and the
        ' BinaryDataCol cleanup are still reached after a failing step.
        On Error Resume Next

        PBreite = FeldVar.Width
        pLeft = FeldVar.Left
        PTop = sgPrnRefY + FeldVar.Top

        ' The stored bytes decide the path: the editor control for OTHER document types or when
        ' fast rendering is off, direct RTF reading otherwise.
        Dim dokType As ClassDokType.DokType = ClassDokType.GetDocumentType(CType(BinaryDataCol(sLTFile), Byte()))

        If dokType = ClassDokType.DokType.OTHER Or UseFastRendering = False Then
            frmPreview_Axbp_HE = frmPreview.Axbp_HE

            ' The control's document is reset only when fast rendering is off.
            If UseFastRendering = False Then
                frmPreview_Axbp_HE.InitNewDoc()
            End If

            frmPreview_Axbp_HE.sDateiname = sLTFile
            frmPreview_Axbp_HE.bInsertDaten = True
            ' The control works in hundredths: for example a width of 170 becomes 17000, and
            ' RtfBreite divides the control's value by 100 again.
            frmPreview_Axbp_HE.nHeBreite = FeldVar.Width * 100
            frmPreview_Axbp_HE.ReadOnly = True
            frmPreview_Axbp_HE.MemToDoc(BinaryDataCol(sLTFile), False)

            ' Walks over all fields, starting at 0. FieldNext returns the next field id, and the
            ' loop stops at the first value of 0 or less. Each field found gets edit attribute 32.
            vNext = 0
            Do
                vNext = frmPreview_Axbp_HE.GetTextControl.FieldNext(vNext, 0)
                If vNext > 0 Then
                    frmPreview_Axbp_HE.GetTextControl.FieldCurrent = vNext
                    frmPreview_Axbp_HE.GetTextControl.FieldEditAttr(vNext) = 32
                End If
            Loop Until vNext <= 0

            'Abbruch wegen Übergabe von Varobjekt
            RtfBreite = frmPreview_Axbp_HE.nHeBreite / 100

            ' Workaround für kaputtes Aupo XML löschen
            If Trim(sPrevPrintParm3) = "F" Or frmPreview_Axbp_HE.bKeineBreitenInfo = True Then
                ' Selects the whole text before setting the box width, so the new width applies to
                ' all of it.
                frmPreview_Axbp_HE.GetTextControl.SelStart = 0
                frmPreview_Axbp_HE.GetTextControl.SelLength = Len(frmPreview_Axbp_HE.GetTextControl.Text)
                frmPreview_Axbp_HE.SetTextBreite(FeldVar.Width * 100)
                PBreite = FeldVar.Width

                'ALTE Lösung! Topf in der Liste wäre wichtig, damit alle Metafiles die gleiche Breite erhalten und Stempelposition passen!
                'Wenn KEINE Breiteninfos in der Box! Langtext über ganze Box sonst seitenweise '-1' um bei Print_LT neue Seite zu fahren
                If frmPreview_Axbp_HE.bKeineBreitenInfo = True And Trim(sPrevPrintParm3) <> "F" Then
                    ' For list types 74, 86 and 141, the long-text fields LANGTEXT and LANGTEXTV
                    ' (with or without "LV.") take their width from PosBreiten(0) or
                    ' PosBreiten(1), divided by 100 for PBreite.
                    If FeldVar.ListTypid = 74 Or FeldVar.ListTypid = 86 Or FeldVar.ListTypid = 141 Then
                        If UCase(FeldVar.DataFeld) = "LANGTEXT" Or UCase(FeldVar.DataFeld) = "LV.LANGTEXT" Then
                            frmPreview_Axbp_HE.SetTextBreite(PosBreiten(0))
                            PBreite = PosBreiten(0) / 100

                        ElseIf UCase(FeldVar.DataFeld) = "LANGTEXTV" Or UCase(FeldVar.DataFeld) = "LV.LANGTEXTV" Then
                            frmPreview_Axbp_HE.SetTextBreite(PosBreiten(1))
                            PBreite = PosBreiten(1) / 100

                        End If

                    End If
                End If
            Else
                'Die RtfBreite ist nur ein Dummy (->BreitenInfo fehlt), der Langtext geht ueber die ganze Box
                PBreite = RtfBreite
            End If

            ' Position is computed again from FeldVar and sgPrnRefY, as at the start.
            pLeft = FeldVar.Left
            PTop = sgPrnRefY + FeldVar.Top

            ' The edited document is exported to bRTFT, which Print_LT then reads instead of the
            ' stored bytes.
            frmPreview_Axbp_HE.DocToMem(bRTFT)
            Print_LT(sLTFile, PTop, pLeft, PBreite, 0, sgPrnRefY, FeldVar, bRTFT)

            frmPreview_Axbp_HE.Changed = False
            frmPreview_Axbp_HE = Nothing
        Else
            PBreite = FeldVar.Width

            ' Width is evaluated only when sPrevPrintParm3 is not "F". With "F", PBreite stays at
            ' the box width.
            If Trim(sPrevPrintParm3) <> "F" Then
                Dim RTFText As String = ByteArrayToTextString(CType(BinaryDataCol(sLTFile), Byte()))
                Dim IsRTFEvaluate As Boolean = False
                ' RTF without \paperw is treated as having no width info.
                If InStr(RTFText, "\paperw") <= 0 Then
                    IsRTFEvaluate = True
                Else
                    Dim Ma_paperw As Match = Regex.Match(RTFText, "\\paperw(\d+)", RegexOptions.Multiline)

                    If Ma_paperw IsNot Nothing Then
                        If Ma_paperw.Groups.Count > 1 Then
                            Dim Ma_margl As Match = Regex.Match(RTFText, "\\margl(\d+)", RegexOptions.Multiline)
                            Dim Ma_margr As Match = Regex.Match(RTFText, "\\margr(\d+)", RegexOptions.Multiline)
                            Dim iMargl As Integer = 0
                            Dim iMargr As Integer = 0

                            Dim sPaperW As String = Ma_paperw.Groups(1).Value
                            If Ma_margl IsNot Nothing AndAlso Ma_margl.Groups.Count > 1 Then
                                iMargl = CInt(Ma_margl.Groups(1).Value)
                            End If
                            If Ma_margr IsNot Nothing AndAlso Ma_margr.Groups.Count > 1 Then
                                iMargr = CInt(Ma_margr.Groups(1).Value)
                            End If
                            ' Usable width in twips is the paper width minus the left and right
                            ' margins. For example 11906 - 1417 - 1417 = 9072 is inside
                            ' 2268..12240, so the RTF's width info is used.
                            Dim iPaperWInt As Integer = CInt(sPaperW) - iMargl - iMargr
                            If iPaperWInt > 12240 OrElse iPaperWInt < 2268 Then
                                IsRTFEvaluate = True
                            End If
                        End If
                    End If
                End If

                ' Without usable width info, long-text fields of the three list types take
                ' PosBreiten and all other fields keep the box width. With usable width info,
                ' PBreite is set to -1.
                If IsRTFEvaluate Then
                    'Keine Breiteninfos im RTF

                    If FeldVar.ListTypid = 74 Or FeldVar.ListTypid = 86 Or FeldVar.ListTypid = 141 Then
                        If UCase(FeldVar.DataFeld) = "LANGTEXT" Or UCase(FeldVar.DataFeld) = "LV.LANGTEXT" Then
                            PBreite = PosBreiten(0) / 100

                        ElseIf UCase(FeldVar.DataFeld) = "LANGTEXTV" Or UCase(FeldVar.DataFeld) = "LV.LANGTEXTV" Then
                            PBreite = PosBreiten(1) / 100
                        End If
                    End If
                Else
                    'Infos aus dem RTF, die Box kann kleiner oder groesser sein
                    PBreite = -1 'Immer -1 als Kennzeichen
                End If
            End If

            pLeft = FeldVar.Left
            PTop = sgPrnRefY + FeldVar.Top

            ' The stored bytes are passed on unchanged; the editor control is not involved.
            Print_LT(sLTFile, PTop, pLeft, PBreite, 0, sgPrnRefY, FeldVar, CType(BinaryDataCol(sLTFile), Byte()))

        End If

        ' The entry is removed after printing on both paths.
        BinaryDataCol.Remove(sLTFile)

    End Sub

    ''' <summary>
    ''' Returns the result of SendMessage with message 186 and zero parameters to the given window
    ''' handle.
    ''' </summary>
    Public Function List_GetLineCount(ByVal TexthWnd As Long) As Long

        List_GetLineCount = SendMessage(TexthWnd, 186, 0, 0)

    End Function
End Class
