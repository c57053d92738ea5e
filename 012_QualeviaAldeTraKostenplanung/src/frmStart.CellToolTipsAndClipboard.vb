' Drives the detail grid's hover tooltips and the toolbar's cut, copy and paste buttons. Entering
' a cell picks tooltip text by column: remarks, the dimension list of a detail, or header text
' that is too wide for its column. Leaving the cell hides the tooltip and clears it. Cut and copy
' put the grid text on the system clipboard, then store the selected detail keys, the mode and a
' serialized description in form fields. Paste reads those fields, so cut or copy must run first.
' It then checks whether the first marked detail may go under the current detail, and either calls
' the grid's DragDrop handler with built event arguments or falls back to TryClipboardInsert.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Color
Imports System.Drawing.FontStyle
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Imports BPCoreLib.modBP
Imports BPCoreLib.ModBPAllg
Imports BPCoreLib.modCompActiveX

Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1Ribbon

Imports bpDBDElemente


Partial Public Class frmStart
    Inherits C1RibbonForm

#Region "Declarations"


#End Region


#Region "Methoden Grid Form"

    ''' <summary>
    ''' Only one branch runs per cell: the remark column, the dimension columns, or, for any other
    ''' column, header rows only. Row bounds are checked inside each branch because the last branch
    ''' needs rows below FixedRows.
    ''' </summary>
    Private Sub C1FlexGridClassicDetail_MouseEnterCell(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGridClassicDetail.MouseEnterCell

        Dim intActCol As Integer = e.Col
        Dim intActRow As Integer = e.Row

        Dim GRID As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic = C1FlexGridClassicDetail

        ' Fixed columns and column indexes past the last column get no tooltip at all.
        If intActCol < GRID.FixedCols Then Exit Sub
        If intActCol > GRID.Cols - 1 Then Exit Sub
        Dim GRIDHelp As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic

        Dim sHelp As String = ""

        ' sHelp is computed for every row of this column, but it is only used by the header
        ' branch, and only when the header text is wider than the column.
        If intActCol = GRID.ColIndex("PRZVONGPSCHAETZ") Then
            If Not GRID.ColHidden(intActCol) Then
                If bShowPRZVONGPSCHAETZByRoot Then
                    sHelp = Trt("Bezug: Gesamtschätzwert")
                Else
                    sHelp = Trt("Bezug: Überhierarchie")
                End If
            End If
        End If

        ' Bemerkung als Tooltip
        If intActCol = GRID.ColIndex("BEMERKUNG") And Not GRID.ColHidden(intActCol) Then
            ' Header rows and out-of-range rows show no remark tooltip.
            If intActRow < GRID.FixedRows Then Exit Sub
            If intActRow > GRID.Rows - 1 Then Exit Sub
            Dim sBemerkung As String = GRID.TextMatrix(intActRow, intActCol)
            If sBemerkung.Trim <> "" Then
                ' All delays are zero so the tooltip appears at once and stays. Show with Me
                ' positions it relative to the form rather than the grid.
                With ToolTipC1FlexGridClassicDetail
                    .ReshowDelay = 0
                    .InitialDelay = 0
                    .AutoPopDelay = 0
                    .AutomaticDelay = 0
                    .ToolTipTitle = "Bemerkung"
                    .SetToolTip(C1FlexGridClassicDetail, sBemerkung)
                    .Active = True
                    .Show(sBemerkung, Me)
                End With
            End If
        ElseIf (intActCol = GRID.ColIndex("DIMENSION") OrElse intActCol = GRID.ColIndex("DIMENSIONONLY")) AndAlso Not GRID.ColHidden(intActCol) Then
            If intActRow < GRID.FixedRows Then Exit Sub
            If intActRow > GRID.Rows - 1 Then Exit Sub
            ' RowData of a data row holds the key into KoBKBNetDetailCol. The lookup below depends
            ' on that key being present for the hovered row.
            Dim sDetailID As String = GRID.RowData(intActRow).ToString
            Dim KoBKBDetailAusDetailID As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Item(sDetailID)
            Dim sDimension As String = ""
            ' Dimensions are only shown for details whose text source is "DBD-KOSELE", compared
            ' case-insensitively.
            If KoBKBDetailAusDetailID.TextQuelle IsNot Nothing AndAlso KoBKBDetailAusDetailID.TextQuelle.ToUpper = "DBD-KOSELE" Then
                ' BGSC20
                Dim collTXTQ As Collection = KoBKBDetailAusDetailID.GetCollectionOfTextQuellen
                For Each objTXTQ As Object In collTXTQ
                    ' Matching is by type name, so only entries whose runtime class has the name
                    ' of cTextQuelleSTLBBau are read.
                    If objTXTQ.GetType.Name = GetType(cTextQuelleSTLBBau).Name Then
                        ' The variable string is split into ";"-separated entries and each entry
                        ' into "="-separated parts. Only entries with exactly four parts are
                        ' shown, as part 0, part 3 and part 2. For example, "A=b=c=d" becomes the
                        ' line "A: d c". Entries with any other part count are skipped silently.
                        Dim arrDims As String() = CType(objTXTQ, cTextQuelleSTLBBau).STLBDBDKosEleVariablen.Split(";"c)
                        For Each sDim As String In arrDims
                            Dim arrDim As String() = sDim.Split("="c)
                            If arrDim.Length = 4 Then
                                sDimension &= arrDim(0) & ": " & arrDim(3) & " " & arrDim(2) & vbNewLine
                            End If
                        Next
                    End If
                Next
                With ToolTipC1FlexGridClassicDetail
                    .ReshowDelay = 0
                    .InitialDelay = 0
                    .AutoPopDelay = 0
                    .AutomaticDelay = 0
                    If KoBKBDetailAusDetailID.TextQuelle IsNot Nothing AndAlso KoBKBDetailAusDetailID.TextQuelle.ToUpper = "DBD-KOSELE" Then
                        .ToolTipTitle = Trt("DBD-Kostenelement Dimension(en)")
                    End If
                    .SetToolTip(C1FlexGridClassicDetail, sDimension)
                    .Active = True
                    .Show(sDimension, Me)
                End With
            End If
        Else

            ' Any other column only gets a tooltip on fixed (header) rows. Data cells of these
            ' columns show nothing.
            If intActRow < GRID.FixedRows Then
                Select Case True
                    ' Headers of columns whose key starts with these prefixes always show their
                    ' full text when it is not blank, whatever its width.
                    Case GRID.ColKey(intActCol).StartsWith("$GPSCHAETZVGL") OrElse GRID.ColKey(intActCol).StartsWith("$EPPROKENNWERT_AKTUELLE")
                        Dim sHelp2 As String = GRID.TextMatrix(intActRow, intActCol)
                        If sHelp2.Trim <> "" Then
                            With ToolTipC1FlexGridClassicDetail
                                .ReshowDelay = 0
                                .InitialDelay = 0
                                .AutoPopDelay = 0
                                .AutomaticDelay = 0
                                .SetToolTip(C1FlexGridClassicDetail, sHelp2)
                                .Active = True
                                .Show(sHelp2, Me)
                            End With
                        End If
                    Case Else
                        ' A throwaway one-cell grid measures the header text. Its column starts 1
                        ' wide and AutoSize widens it to fit the text. If that width exceeds the
                        ' real column width, the header is truncated on screen and the tooltip is
                        ' shown. For example, text needing 120 in an 80-wide column gets a
                        ' tooltip, while the same text in a 150-wide column does not.
                        GRIDHelp = New C1.Win.C1FlexGrid.Classic.C1FlexGridClassic With {
                            .Rows = 1,
                            .Cols = 1,
                            .FixedRows = 1,
                            .FixedCols = 1,
                            .ColWidthMin = 0,
                            .ExtendLastCol = False
                        }
                        GRIDHelp.ColumnCollection(0).Width = 1
                        GRIDHelp.TextMatrix(0, 0) = GRID.TextMatrix(intActRow, intActCol)
                        GRIDHelp.AutoSize(0)
                        If GRIDHelp.ColumnCollection(0).Width > GRID.ColumnCollection(intActCol).Width Then
                            Dim sTip2 As String = GRID.TextMatrix(intActRow, intActCol)

                            ' The note about what PRZVONGPSCHAETZ refers to is added on a second
                            ' line. sHelp is empty for every other column.
                            If sHelp <> "" Then
                                sTip2 &= vbNewLine & sHelp
                            End If

                            If sTip2.Trim <> "" Then
                                With ToolTipC1FlexGridClassicDetail
                                    .ReshowDelay = 0
                                    .InitialDelay = 0
                                    .AutoPopDelay = 0
                                    .AutomaticDelay = 0
                                    .SetToolTip(C1FlexGridClassicDetail, sTip2)
                                    .Active = True
                                    .Show(sTip2, Me)
                                End With
                            End If
                        End If
                        ' The measuring grid is disposed on every pass, including when no tooltip
                        ' was needed.
                        GRIDHelp.Dispose()

                End Select
            End If


        End If

        GRID = Nothing

    End Sub

    ''' <summary>
    ''' RemoveAll drops the text registered with SetToolTip on the grid, so the next cell starts
    ''' with no stale text.
    ''' </summary>
    Private Sub C1FlexGridClassicDetail_MouseLeaveCell(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGridClassicDetail.MouseLeaveCell

        With ToolTipC1FlexGridClassicDetail
            .Active = False
            .Hide(C1FlexGridClassicDetail)
            .RemoveAll()
        End With

    End Sub

    ''' <summary>
    ''' Cut: the grid text goes to the system clipboard whatever control is active. The move
    ''' bookkeeping below only happens when the detail grid itself has focus.
    ''' </summary>
    Private Sub AusschneidenToolStripButton_Click(sender As Object, e As EventArgs) Handles AusschneidenToolStripButton.Click

        Me.Flex2Clipboard()

        Dim ctlActive As Control = GetAbsolutAktiveControl(Me)

        If ctlActive Is Nothing OrElse ctlActive.Name.ToUpper <> "C1FlexGridClassicDetail".ToUpper Then Exit Sub

        ' When nothing is selected but the cursor is on a data row, the grid switches to list-box
        ' selection and marks that row, so the selection helper returns at least the current row.
        ' The changed selection mode stays in effect afterwards.
        If C1FlexGridClassicDetail.SelectedRows <= 0 AndAlso C1FlexGridClassicDetail.Row >= C1FlexGridClassicDetail.FixedRows Then
            C1FlexGridClassicDetail.SelectionMode = SelModeSettings.flexSelectionListBox
            C1FlexGridClassicDetail.IsSelected(C1FlexGridClassicDetail.Row) = True
        End If

        ' CollOfPosIdsToMoveToCopy and MOVEorCOPY are form fields that the paste button reads
        ' later. They stay set until the next cut or copy.
        CollOfPosIdsToMoveToCopy = Me.getSelectedObjectsOfGrid_ForDragAndDrop()
        MOVEorCOPY = "MOVE"

        If CollOfPosIdsToMoveToCopy.Count > 0 Then

            ' copy to XMLKPLDragAndDrop
            Dim sAppGUID As String = GlobalAppGUID.ToString
            Dim iProID As Integer = KoProjektAktuell.ID
            Dim iKoID As Integer = KoProjektAktuell.KoBKBNetAktuell.ID
            Dim sKoNachLBoderDIN As String = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
            ' The Collection is 1-based. The first selected key supplies the Kennung and type
            ' values stored with the whole selection.
            Dim sFirstDetailID As String = CollOfPosIdsToMoveToCopy.Item(1)
            Dim KoBKBDetailFirstMarked As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Item(sFirstDetailID)
            Dim sFirstDetailKennung As String = KoBKBDetailFirstMarked.Kennung
            Dim sFirstDetailFRENRTyp As String = KoBKBDetailFirstMarked.FRENRTyp
            Dim sFirstDetailELENRTyp As String = KoBKBDetailFirstMarked.ELENRTyp
            Dim sDetailIDList As String = ""
            For Each vDetailIDKey As String In CollOfPosIdsToMoveToCopy
                ' The first character of every key is dropped. For keys "D12" and "D15" the loop
                ' builds "12,15," and the trailing comma is removed below, giving "12,15".
                sDetailIDList &= vDetailIDKey.Substring(1) & ","
            Next
            If sDetailIDList.EndsWith(",") Then sDetailIDList = sDetailIDList.Substring(0, sDetailIDList.Length - 1)

            Dim stringwriter As StringWriter
            Dim serializer As Xml.Serialization.XmlSerializer

            Dim kplDragAndDrop As clsKPLDragAndDrop
            Dim kplDragAndDropITem As cKPLDragAndDrop

            ' The serialized list always holds a single item. The XML is kept in XMLKPLDragAndDrop
            ' on the form, not on the clipboard, and paste deserializes it with the same type.
            serializer = New XmlSerializer(GetType(clsKPLDragAndDrop))
            kplDragAndDrop = New clsKPLDragAndDrop
            kplDragAndDropITem = New cKPLDragAndDrop
            kplDragAndDropITem.AppGUID = sAppGUID
            kplDragAndDropITem.ProID = iProID
            kplDragAndDropITem.KoID = iKoID
            kplDragAndDropITem.NachLBoderDIN = sKoNachLBoderDIN
            kplDragAndDropITem.FirstDetailKennung = sFirstDetailKennung
            kplDragAndDropITem.FirstDetailFRENRTyp = sFirstDetailFRENRTyp
            kplDragAndDropITem.FirstDetailELENRTyp = sFirstDetailELENRTyp
            kplDragAndDropITem.DetailIDList = sDetailIDList
            kplDragAndDrop.Add(kplDragAndDropITem)
            stringwriter = New StringWriter
            serializer.Serialize(stringwriter, kplDragAndDrop)

            XMLKPLDragAndDrop = stringwriter.ToString

        End If

    End Sub

    ''' <summary>
    ''' Same as cut, except that the mode is "COPY". The two handlers must be changed in step.
    ''' </summary>
    Private Sub KopierenToolStripButton_Click(sender As Object, e As EventArgs) Handles KopierenToolStripButton.Click

        Me.Flex2Clipboard()

        Dim ctlActive As Control = GetAbsolutAktiveControl(Me)
        If ctlActive Is Nothing OrElse ctlActive.Name.ToUpper <> "C1FlexGridClassicDetail".ToUpper Then Exit Sub

        If C1FlexGridClassicDetail.SelectedRows <= 0 AndAlso C1FlexGridClassicDetail.Row >= C1FlexGridClassicDetail.FixedRows Then
            C1FlexGridClassicDetail.SelectionMode = SelModeSettings.flexSelectionListBox
            C1FlexGridClassicDetail.IsSelected(C1FlexGridClassicDetail.Row) = True
        End If

        CollOfPosIdsToMoveToCopy = Me.getSelectedObjectsOfGrid_ForDragAndDrop()
        MOVEorCOPY = "COPY"

        If CollOfPosIdsToMoveToCopy.Count > 0 Then

            ' copy to XMLKPLDragAndDrop
            Dim sAppGUID As String = GlobalAppGUID.ToString
            Dim iProID As Integer = KoProjektAktuell.ID
            Dim iKoID As Integer = KoProjektAktuell.KoBKBNetAktuell.ID
            Dim sKoNachLBoderDIN As String = KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
            Dim sFirstDetailID As String = CollOfPosIdsToMoveToCopy.Item(1)
            Dim KoBKBDetailFirstMarked As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Item(sFirstDetailID)
            Dim sFirstDetailKennung As String = KoBKBDetailFirstMarked.Kennung
            Dim sFirstDetailFRENRTyp As String = KoBKBDetailFirstMarked.FRENRTyp
            Dim sFirstDetailELENRTyp As String = KoBKBDetailFirstMarked.ELENRTyp
            Dim sDetailIDList As String = ""
            For Each vDetailIDKey As String In CollOfPosIdsToMoveToCopy
                sDetailIDList &= vDetailIDKey.Substring(1) & ","
            Next
            If sDetailIDList.EndsWith(",") Then sDetailIDList = sDetailIDList.Substring(0, sDetailIDList.Length - 1)

            Dim stringwriter As StringWriter
            Dim serializer As Xml.Serialization.XmlSerializer

            Dim kplDragAndDrop As clsKPLDragAndDrop
            Dim kplDragAndDropITem As cKPLDragAndDrop

            serializer = New XmlSerializer(GetType(clsKPLDragAndDrop))
            kplDragAndDrop = New clsKPLDragAndDrop
            kplDragAndDropITem = New cKPLDragAndDrop
            kplDragAndDropITem.AppGUID = sAppGUID
            kplDragAndDropITem.ProID = iProID
            kplDragAndDropITem.KoID = iKoID
            kplDragAndDropITem.NachLBoderDIN = sKoNachLBoderDIN
            kplDragAndDropITem.FirstDetailKennung = sFirstDetailKennung
            kplDragAndDropITem.FirstDetailFRENRTyp = sFirstDetailFRENRTyp
            kplDragAndDropITem.FirstDetailELENRTyp = sFirstDetailELENRTyp
            kplDragAndDropITem.DetailIDList = sDetailIDList
            kplDragAndDrop.Add(kplDragAndDropITem)
            stringwriter = New StringWriter
            serializer.Serialize(stringwriter, kplDragAndDrop)

            XMLKPLDragAndDrop = stringwriter.ToString

        End If

    End Sub

    ''' <summary>
    ''' Only a control whose exact type is C1FlexGridClassic is exported; a subclass instance fails
    ''' the Equals check. The clipboard is cleared and replaced only for non-empty text, so an empty
    ''' export leaves its earlier content in place.
    ''' </summary>
    Private Sub Flex2Clipboard()
        Dim ctlActive As Control = GetAbsolutAktiveControl(Me)
        Dim FlexClipString As String = ""
        If Not ctlActive Is Nothing Then
            If ctlActive.GetType.Equals(GetType(C1FlexGridClassic)) Then
                FlexClipString = Flex_2_Clip(CType(ctlActive, C1FlexGridClassic))
            End If
        End If
        If FlexClipString <> "" Then
            Clipboard.Clear()
            Clipboard.SetText(FlexClipString)
        End If
    End Sub

    ''' <summary>
    ''' Paste needs a prior cut or copy in this form for the drag-and-drop path. Without one it uses
    ''' the plain clipboard insert at the end.
    ''' </summary>
    Private Sub EinfuegenToolStripButton_Click(sender As Object, e As EventArgs) Handles EinfuegenToolStripButton.Click

        Dim ctlActive As Control = GetAbsolutAktiveControl(Me)
        ' When another control is active, the detail grid is focused first. If focusing throws,
        ' paste stops. When no active control is found, no focus attempt is made.
        If ctlActive IsNot Nothing AndAlso ctlActive.Name.ToUpper <> "C1FlexGridClassicDetail".ToUpper Then
            Try
                C1FlexGridClassicDetail.Focus()
            Catch
                Exit Sub
            End Try
        End If

        ' And and Or here do not short-circuit, so every operand is evaluated even when the
        ' collection is Nothing.
        If CollOfPosIdsToMoveToCopy IsNot Nothing And (MOVEorCOPY = "MOVE" Or MOVEorCOPY = "COPY") Then
            Dim de As DragEventArgs = Nothing
            ' The stored XML is wrapped as the data of the built drag event, so the DragDrop
            ' handler receives it as if it had been dropped.
            Dim data As New DataObject(XMLKPLDragAndDrop)

            Dim KoBKBNetAktuellLOS As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
            ' The source net starts as the current net and is only replaced when the stored IDs
            ' point to a different project or net.
            Dim KoBKBNetAktuellCopy As cKoBKBNet = KoBKBNetAktuellLOS

            ' Test: KoNIID ExternLaden ob möglich

            If XMLKPLDragAndDrop.Contains("<KPLDragAndDrop>") Then
                Dim kplDragAndDrop As clsKPLDragAndDrop = Nothing
                Dim kplDragAndDropITem As cKPLDragAndDrop = Nothing
                Dim serializer As New XmlSerializer(GetType(clsKPLDragAndDrop))

                ' The stored string is read as a full XML document. Only the first item is used,
                ' matching the single item written by cut and copy.
                Dim context As New XmlParserContext(Nothing, Nothing, Nothing, XmlSpace.None)
                Dim reader As New XmlTextReader(XMLKPLDragAndDrop, XmlNodeType.Document, context)

                kplDragAndDrop = CType(serializer.Deserialize(reader), clsKPLDragAndDrop)

                If kplDragAndDrop IsNot Nothing Then
                    kplDragAndDropITem = CType(kplDragAndDrop.Items(0), cKPLDragAndDrop)
                    If kplDragAndDropITem IsNot Nothing Then

                        ' prüfen ob grobelemente schon in projekt
                        ' prüfen ob KoprojektAktuell bzw. Copyträgergrobelemente ist
                        Dim iProID As Integer = kplDragAndDropITem.ProID
                        Dim iKoID As Integer = kplDragAndDropITem.KoID

                        ' A new project object is loaded for the stored IDs. Its net becomes the
                        ' source only when the project ID is positive and exactly one net came
                        ' back. Otherwise the lookups below still run against the current net.
                        If iProID <> KoProjektAktuell.ID OrElse iKoID <> KoBKBNetAktuellLOS.ID Then

                            Dim KoProjektCopySch As New cKoProjekt
                            KoProjektCopySch.ID = iProID
                            KoProjektCopySch.Laden(iKoID)

                            If KoProjektCopySch.ID > 0 AndAlso KoProjektCopySch.KoBKBNetCol IsNot Nothing AndAlso KoProjektCopySch.KoBKBNetCol.Count = 1 Then
                                ' vorhandene grobelemente laden
                                KoBKBNetAktuellCopy = CType(KoProjektCopySch.KoBKBNetCol.Item(1), cKoBKBNet)
                                KoBKBNetAktuellCopy.Laden()
                            End If

                        End If

                    End If
                End If

            End If

            Dim KoBKBDetailFirstMarked As cKoBKBNetDetail = Nothing

            ' The first stored key is looked up in the source net. For a cross-project paste,
            ' these keys refer to details of that other project.
            If CollOfPosIdsToMoveToCopy.Count > 0 Then
                ' lese erstes detail ... und verarbeite
                KoBKBDetailFirstMarked = CType(KoBKBNetAktuellCopy.KoBKBNetDetailCol.Item((CType(CollOfPosIdsToMoveToCopy.Item(1), String))), cKoBKBNetDetail)
            End If

            Dim KoBKBDetailZielLOS As cKoBKBNetDetail = Nothing

            ' Without a resolved first detail, the plain clipboard insert is used instead.
            If KoBKBDetailFirstMarked Is Nothing Then
                Me.TryClipboardInsert()
                Exit Sub
            Else
                ' Parent des gleichen LoS-Elements
                KoBKBDetailZielLOS = KoBKBNetAktuellLOS.KoBKBNetDetailAktuell
                ' The target is the current detail of the current net. Each branch below either
                ' exits silently, falls back to TryClipboardInsert, or drops through to the
                ' drag-and-drop call.
                With KoBKBDetailFirstMarked
                    ' Insert nach position; uberschrift; Freie KG oder Freies Leistungsbereich; nach Kb3
                    If .DetailIsPOSITION OrElse .DetailIsUEBERSCHRIFT OrElse .DetailIsFREIEKGorLB Then
                        ' Ziel mindestens LOS; BAUTEIL, ROOTELEMENT oder PRONR immer einfügbar bei SchaetzungNachELEMENTE
                        If KoBKBNetAktuellLOS.IsSchaetzungNachELEMENTE Then
                            ' Under estimation by elements, the target must be a root, los,
                            ' bauteil, root element, position or heading detail. A PRONR target is
                            ' refused when the net has a Los or a Bauteil, and a LOSNR target is
                            ' refused when it has a Bauteil. For example, a PRONR target with
                            ' HasLos True exits without inserting.
                            If Not (KoBKBDetailZielLOS.DetailIsROOT OrElse KoBKBDetailZielLOS.DetailIsLOS OrElse KoBKBDetailZielLOS.DetailIsBAUTEIL OrElse
                                KoBKBDetailZielLOS.DetailIsROOTELEMENT OrElse KoBKBDetailZielLOS.DetailIsPOSITION OrElse KoBKBDetailZielLOS.DetailIsUEBERSCHRIFT) OrElse
                                (KoBKBDetailZielLOS.Kennung = "PRONR" And (KoBKBNetAktuellLOS.HasLos Or KoBKBNetAktuellLOS.HasBauteil)) Then
                                Exit Sub
                            ElseIf KoBKBDetailZielLOS.Kennung = "LOSNR" And KoBKBNetAktuellLOS.HasBauteil Then
                                Exit Sub
                            End If
                        Else
                            ' nicht Schaetzung nach Elementen
                            If KoBKBDetailZielLOS.DetailIsKGorLB OrElse KoBKBDetailZielLOS.DetailIsFREIEKGorLB OrElse .DetailIsPOSITION OrElse .DetailIsUEBERSCHRIFT Then
                            Else
                                ' mindestens KG oder LB
                                Exit Sub
                            End If
                        End If
                    ' Element details (ELENR) are checked exactly like positions, headings and
                    ' free groups above.
                    ElseIf .Kennung = "ELENR" Then
                        ' Zielparent typen elemente und Bauteile müssen gleich sein
                        ' Ziel mindestens LOS; BAUTEIL, ROOTELEMENT oder PRONR immer einfügbar bei SchaetzungNachELEMENTE
                        If KoBKBNetAktuellLOS.IsSchaetzungNachELEMENTE Then
                            If Not (KoBKBDetailZielLOS.DetailIsROOT OrElse KoBKBDetailZielLOS.DetailIsLOS OrElse KoBKBDetailZielLOS.DetailIsBAUTEIL OrElse
                                    KoBKBDetailZielLOS.DetailIsROOTELEMENT OrElse KoBKBDetailZielLOS.DetailIsPOSITION OrElse KoBKBDetailZielLOS.DetailIsUEBERSCHRIFT) OrElse
                                (KoBKBDetailZielLOS.Kennung = "PRONR" And (KoBKBNetAktuellLOS.HasLos Or KoBKBNetAktuellLOS.HasBauteil)) Then
                                Exit Sub
                            ElseIf KoBKBDetailZielLOS.Kennung = "LOSNR" And KoBKBNetAktuellLOS.HasBauteil Then
                                Exit Sub
                            End If
                        Else
                            ' nicht Schaetzung nach Elementen
                            If KoBKBDetailZielLOS.DetailIsKGorLB OrElse KoBKBDetailZielLOS.DetailIsFREIEKGorLB OrElse .DetailIsPOSITION OrElse .DetailIsUEBERSCHRIFT Then
                            Else
                                ' mindestens KG oder LB
                                Exit Sub
                            End If

                        End If
                    ' A LOSNR detail uses the plain insert unless the target is PRONR. It also
                    ' falls back when the two nets differ in NachLBoderDIN and the target has a
                    ' DINNR parent.
                    ElseIf .Kennung = "LOSNR" Then
                        ' nur auf LOS einfügbar mit LOS als Parent
                        If KoBKBDetailZielLOS.Kennung <> "PRONR" Then
                            Me.TryClipboardInsert()
                            Exit Sub
                        Else
                            ' ParentProj hat DIN - original Ohne DIN
                            If Not KoBKBNetAktuellLOS.NachLBoderDIN = KoBKBNetAktuellCopy.NachLBoderDIN AndAlso KoBKBNetAktuellLOS.bParentHasDetailOfKennung(KoBKBDetailZielLOS, "DINNR") Then
                                Me.TryClipboardInsert()
                                Exit Sub
                            End If
                        End If
                    ' And binds tighter than OrElse, so this exits for any target other than PRONR
                    ' or LOSNR, and for a PRONR target when the net has a Los. A LOSNR target that
                    ' already has DINNR or FRENR children uses the plain insert.
                    ElseIf .Kennung = "BAUNR" Then
                        ' nur auf PRONR und LOSNR einfügbar mit LOS als Parent
                        If KoBKBDetailZielLOS.Kennung <> "PRONR" And KoBKBDetailZielLOS.Kennung <> "LOSNR" OrElse KoBKBDetailZielLOS.Kennung = "PRONR" And KoBKBNetAktuellLOS.HasLos Then
                            ' nur PRONR und LOSNR einfügbar oder wenn in Projekt kein LOS vorhanden ist
                            Exit Sub
                        ElseIf KoBKBDetailZielLOS.Kennung = "LOSNR" And (KoBKBNetAktuellLOS.bHasChildrenOfKennung(KoBKBDetailZielLOS, "DINNR") Or KoBKBNetAktuellLOS.bHasChildrenOfKennung(KoBKBDetailZielLOS, "FRENR")) Then
                            ' oder wenn Kb3 oder Kb4 oder Elemente vorhanden sind
                            Me.TryClipboardInsert()
                            Exit Sub
                        Else
                            ' ParentProj hat DIN - original Ohne DIN
                            If Not KoBKBNetAktuellLOS.NachLBoderDIN = KoBKBNetAktuellCopy.NachLBoderDIN AndAlso KoBKBNetAktuellLOS.bParentHasDetailOfKennung(KoBKBDetailZielLOS, "DINNR") Then
                                Me.TryClipboardInsert()
                                Exit Sub
                            End If
                        End If
                    ' A DINNR detail needs the same NachLBoderDIN in both nets and a target other
                    ' than FRENR. Each net's tree-node cache then gives the levels compared below.
                    ElseIf .Kennung = "DINNR" Then
                        ' Projekt intern einfügbar wenn Projekt nicht nach LB ist
                        ' auf DIN und BAUTEIL, FREIEKG und FREIESLB einfügbar
                        ' nur eintragbar wenn Parent = darüberliegend (Details im KoBKBnet)

                        ' nur innerhalb des gleichen LB (funktioniert unter DIN)
                        If Not KoBKBNetAktuellLOS.NachLBoderDIN = KoBKBNetAktuellCopy.NachLBoderDIN Then
                            Me.TryClipboardInsert()
                            Exit Sub
                        Else
                            ' nur FREIEKG und FREIESLB einfügbar
                            If KoBKBDetailZielLOS.Kennung = "FRENR" Then
                                Me.TryClipboardInsert()
                                Exit Sub
                            End If
                        End If

                        ' Level check
                        Dim iZiel As Integer = 0
                        ' Cache keys are "D" plus the detail ID. A missing or unusable entry
                        ' throws, and the catch falls back to the plain insert.
                        Dim sZielID = "D" & KoBKBDetailZielLOS.ID
                        Try
                            Dim trnZiel As TreeNode = CType(KoBKBNetAktuellLOS.TvDetailTreeNodeCache.Item(sZielID), TreeNode)
                            iZiel = trnZiel.Level
                        Catch
                            Me.TryClipboardInsert()
                            Exit Sub
                        End Try

                        Dim iQuelle As Integer = 0
                        sZielID = "D" & .ID
                        Try
                            ' The source level is read from the source net's cache, which may
                            ' belong to another loaded project.
                            Dim trnZiel As TreeNode = CType(KoBKBNetAktuellCopy.TvDetailTreeNodeCache.Item(sZielID), TreeNode)
                            iQuelle = trnZiel.Level
                        Catch
                            Me.TryClipboardInsert()
                            Exit Sub
                        End Try

                        ' Normally the source must sit exactly one level below the target, for
                        ' example target level 2 and source level 3. Otherwise PRONR, BAUNR and
                        ' LOSNR targets still pass when the source is at level 1 or its Pfad has
                        ' no "DINNR__". A DINNR target passes only when the source Pfad ends in
                        ' "DINNR__" plus the target Nr; if not, a message is shown. Any other
                        ' target uses the plain insert.
                        If iQuelle - iZiel <> 1 Then

                            ' Detailparent ist nicht der über liegende
                            If (KoBKBDetailZielLOS.Kennung = "PRONR" Or KoBKBDetailZielLOS.Kennung = "BAUNR" Or KoBKBDetailZielLOS.Kennung = "LOSNR") And (.Level = 1 Or InStr(.Pfad, "DINNR__") = 0) Then
                            Else
                                If KoBKBDetailZielLOS.Kennung = "DINNR" Then
                                    ' 13.02.2024 Aktive Selektierte Position ist verschoben worden, kann nicht mehr gefunden werden
                                    If Not .Pfad.EndsWith("DINNR__" & KoBKBDetailZielLOS.Nr) Then
                                        MsgBox(Trt("Positionieren Sie sich auf die darüberliegende Hierarchie!"), MsgBoxStyle.Information, Trt("Einfügen"))
                                        Exit Sub
                                    End If
                                Else
                                    Me.TryClipboardInsert()
                                    Exit Sub
                                End If
                            End If
                        End If

                        ' original selber Knoten
                        If KoBKBDetailZielLOS.ID = .ID Then
                            Me.TryClipboardInsert()
                            Exit Sub
                        Else
                            If KoBKBDetailZielLOS.Kennung = "DINNR" Then
                                Dim sHelp = KoBKBDetailZielLOS.Nr
                                sHelp = "DINNR__" & sHelp
                                If Not .Pfad.EndsWith(sHelp) Then
                                    MsgBox(Trt("Kein Einfügen an dieser Position!") & vbNewLine & sHelp, MsgBoxStyle.Information, Trt("Einfügen"))
                                    Exit Sub
                                End If
                            End If
                        End If
                    Else
                        ' Any other Kennung is never handled by drag and drop here.
                        Me.TryClipboardInsert()
                        Exit Sub
                    End If
                End With
            End If

            Dim intActivegridRowX As Integer = -1
            Dim intActivegridRowY As Integer = -1
            ' The drop point is one pixel inside the top-left corner of the current cell,
            ' converted to screen coordinates as drag events expect. For example, a cell rectangle
            ' at (40, 60) gives client point (41, 61) before conversion.
            Dim rectActivegridCell As Rectangle = C1FlexGridClassicDetail.GetCellRect(C1FlexGridClassicDetail.Row, C1FlexGridClassicDetail.Col)
            intActivegridRowX = rectActivegridCell.X + 1
            intActivegridRowY = rectActivegridCell.Y + 1
            Dim ptGridScreen As Point = C1FlexGridClassicDetail.PointToScreen(New Point(intActivegridRowX, intActivegridRowY))
            intActivegridRowX = ptGridScreen.X
            intActivegridRowY = ptGridScreen.Y

            ' Pasting from another net always copies, and the form field stays "COPY" for later
            ' pastes.
            If KoBKBNetAktuellLOS.ID <> KoBKBNetAktuellCopy.ID Then MOVEorCOPY = "COPY"

            Select Case MOVEorCOPY
                Case "MOVE"
                    ' Allowed and actual effect are both set to the single chosen effect, with no
                    ' key state.
                    de = New DragEventArgs(data, 0, intActivegridRowX, intActivegridRowY, DragDropEffects.Move, DragDropEffects.Move)
                Case "COPY"
                    de = New DragEventArgs(data, 0, intActivegridRowX, intActivegridRowY, DragDropEffects.Copy, DragDropEffects.Copy)
            End Select

            ' The grid's DragDrop handler is called directly with a Nothing sender, so that
            ' handler performs the actual insertion and must not rely on the sender.
            C1FlexGridClassicDetail_DragDrop(Nothing, de)

            Exit Sub

        Else

            ' Without stored cut or copy data, only the plain clipboard insert is tried.
            Me.TryClipboardInsert()
            Exit Sub

        End If

    End Sub

#End Region
End Class
