' Runs the element form's lifecycle events and fills the C1FlexGrid that shows an element's detail
' tree. Closing and hiding release ElementRoot, unless its TextQuelle is DBD-KOSELE or DBD-BIMELE.
' Hiding parks the root in mvarSavedElementRoot, and showing the form again puts it back.
' init_flex rebuilds the columns by key and picks the unit-price format, and fill_flex and
' fill_flex_rek then write those keyed columns. fill_flex adds the root row and recurses through
' the matching TreeView subtree of schaetzungAktuell.TvDetailTree, storing each node's name in
' RowData. The resize and checkbox handlers use that name as the key into
' schaetzungAktuell.KoBKBNetDetailCol.
Imports Qualevia.AldeTra.Kostenplanung.Constants
Imports Qualevia.Kostenschaetzung.Strings
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic

Partial Public Class frmElemente
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' IsUnloading is set before any work, so a second FormClosing raised during teardown returns
    ''' at once and nothing is released or saved twice.
    ''' </summary>
    Private Sub frmElemente_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If IsUnloading Then Exit Sub
        IsUnloading = True

        Try

            ' True means the root element gets released. It stays True when there is no root, when
            ' TextQuelle is Nothing, or when the source is neither of the two listed. ToUpper
            ' makes the match case-insensitive, so "dbd-bimele" also keeps the root.
            Dim intCancelUnloadGetSource As Boolean = True
            If Not mvarElementRoot Is Nothing AndAlso Not mvarElementRoot.TextQuelle Is Nothing Then
                If (mvarElementRoot.TextQuelle.ToUpper = "DBD-KOSELE") OrElse (mvarElementRoot.TextQuelle.ToUpper = "DBD-BIMELE") Then
                    intCancelUnloadGetSource = False
                End If
            End If

            If intCancelUnloadGetSource Then
                ' Clears the root through the ElementRoot property rather than the backing field,
                ' so whatever that property does on assignment also runs here.
                ElementRoot = Nothing

            End If

            ' Text teardown and both settings saves run whether or not the root was kept. The
            ' empty Catch swallows any exception, and e.Cancel is never set, so the close goes
            ' ahead.
            StammtexteDestroy()
            SaveSetting_C1FlexRootElementDetailSpalten()
            SaveSettings_FRMElemente()

        Catch ex As Exception

        End Try

    End Sub
    Private Sub frmElemente_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' On Error Resume Next is active only outside design mode: a failing statement below is
        ' then skipped and the next one runs. In design mode errors propagate.
        If Not IsDesignNET() Then On Error Resume Next

        ' When TransForm returns False, loading stops here, and the image list, grid docking,
        ' settings and clipboard object are not set up.
        If Not TransForm(Me, Nothing) Then Exit Sub

        init_ImageListTabPagePics()

        C1FlexRootElementDetail.Dock = DockStyle.Fill

        If editableNrUndBezeichnung Then TSBEdit.Checked = True
        LoadSettings_FRMElemente()

        ' The clipboard helper is created only once and reused if the form loads again.
        If clsClip Is Nothing Then clsClip = New bp_Runtime.bp_Clip()

        ' The TextQuelle history checkbox is offered only when bIstEntwicklungNET() returns True.
        If bIstEntwicklungNET() Then
            chkShowTextQuellenHistoryXML.Visible = True
        Else
            chkShowTextQuellenHistoryXML.Visible = False
        End If
        ' Keeps a clsBorderProperties built from the Normal style's border as it stands once the
        ' form has loaded.
        _BorderStandard_C1FlexRootElementDetail = New clsBorderProperties(C1FlexRootElementDetail.Styles.Normal.Border)

    End Sub

    ''' <summary>
    ''' Checking the box lays txtTextQuellenHistory exactly over Axbp_HELangtext by copying its
    ''' bounds, then shows the history of the detail in the current grid row.
    ''' </summary>
    Private Sub chkShowTextQuellenHistoryXML_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowTextQuellenHistoryXML.CheckedChanged
        If chkShowTextQuellenHistoryXML.Checked Then

            txtTextQuellenHistory.Visible = True
            ' The text is cleared first, so the box stays empty when the row is the header, has no
            ' key, is unknown, or is not one of the three detail kinds below.
            txtTextQuellenHistory.Text = ""
            txtTextQuellenHistory.Left = Axbp_HELangtext.Left
            txtTextQuellenHistory.Top = Axbp_HELangtext.Top
            txtTextQuellenHistory.Width = Axbp_HELangtext.Width
            txtTextQuellenHistory.Height = Axbp_HELangtext.Height

            txtTextQuellenHistory.BringToFront()

            ' Row 0 is the fixed header. RowData holds the tree node name that fill_flex stored,
            ' and that name is the key into KoBKBNetDetailCol.
            If C1FlexRootElementDetail.Row >= 1 AndAlso C1FlexRootElementDetail.RowData(C1FlexRootElementDetail.Row) IsNot Nothing Then
                Dim tmpKeyString As String = C1FlexRootElementDetail.RowData(C1FlexRootElementDetail.Row).ToString
                Dim tmpELEPos As cKoBKBNetDetail = Nothing

                If schaetzungAktuell.KoBKBNetDetailCol.Contains(tmpKeyString) Then
                    tmpELEPos = DirectCast(schaetzungAktuell.KoBKBNetDetailCol(tmpKeyString), cKoBKBNetDetail)

                    ' Only sub-element positions, sub-elements and root elements carry a history
                    ' that is shown here.
                    If tmpELEPos.DetailIsSUBELE_POSITION OrElse tmpELEPos.DetailIsSUBELEMENT OrElse tmpELEPos.DetailIsROOTELEMENT Then
                        txtTextQuellenHistory.Text = tmpELEPos.TextQuelleHistory
                    End If
                End If
            End If
        Else
            ' Unchecking only hides the box, and its text stays until the next check.
            txtTextQuellenHistory.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Rewrites the status bar from the current row on every resize. When the cursor is on the
    ''' header or on a row without RowData, the labels are left as they are.
    ''' </summary>
    Private Sub frmElemente_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize

        With C1FlexRootElementDetail
            If .Row >= 1 AndAlso .RowData(.Row) IsNot Nothing Then

                Dim strTRImmedStr As String = ""
                Dim strKeyElementPath As String = .RowData(.Row).ToString
                If schaetzungAktuell.KoBKBNetDetailCol.Contains(strKeyElementPath) Then
                    With DirectCast(schaetzungAktuell.KoBKBNetDetailCol(strKeyElementPath), cKoBKBNetDetail)
                        Dim strKennung As String = .BezeichnungKennung
                        Dim strNR As String = .Nr
                        ' Headings show no number, so the text becomes "K:    Wand" instead of "K:
                        ' 1.2   Wand". Here K stands for Trt of the BezeichnungKennung, with Nr
                        ' "1.2" and Bezeichnung "Wand".
                        If .ELENRTyp = "UEBERSCHRIFT" Then strNR = ""
                        strTRImmedStr = Trt(strKennung) & ": " & strNR & "   " & .Bezeichnung
                    End With
                End If

                ' Turns the position into a 1-based count over the data rows only. For example,
                ' with FixedRows 1, Rows 11 and Row 3 this gives 3-1+1 = 3 and (11-1)-1+1 = 10, so
                ' "3 / 10". The arithmetic runs before the & concatenation.
                Dim strCountOfRows As String = .Row - .FixedRows + 1 & " / " & (.Rows - 1) - .FixedRows + 1
                SetStatusBarLabels(strTRImmedStr, strCountOfRows)
            End If
        End With

    End Sub

    Private Sub frmElemente_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

        ' Same source test as in FormClosing: only a root whose TextQuelle is DBD-KOSELE or
        ' DBD-BIMELE (any case) is left untouched when the form is hidden or shown.
        Dim intCancelUnloadGetSource As Boolean = True
        If Not mvarElementRoot Is Nothing Then
            If Not mvarElementRoot.TextQuelle Is Nothing Then
                If (mvarElementRoot.TextQuelle.ToUpper = "DBD-KOSELE") OrElse (mvarElementRoot.TextQuelle.ToUpper = "DBD-BIMELE") Then
                    intCancelUnloadGetSource = False
                End If
            End If
        End If

        If Not Me.Visible Then
            If intCancelUnloadGetSource Then
                ' When the form is hidden, the root is parked before it is cleared, so showing the
                ' form again can restore the same object.
                mvarSavedElementRoot = ElementRoot
                ElementRoot = Nothing
            End If

        Else
            If intCancelUnloadGetSource Then
                ' The parked root is restored only if one was parked. The parking field is then
                ' cleared, so a later show without a hide in between does not restore it again.
                If Not IsNothing(mvarSavedElementRoot) Then
                    ElementRoot = mvarSavedElementRoot
                    mvarSavedElementRoot = Nothing
                End If
            End If
        End If

    End Sub



    ''' <summary>
    ''' Resets the grid to the header row and the fixed column only, then appends columns one at a
    ''' time. After each Cols + 1 the new column is at Cols - 1. fill_flex and fill_flex_rek address
    ''' cells through these ColKey names, so this must run before them.
    ''' </summary>
    Private Sub init_flex()
        'Init C1FlexGrid RootElementDetail
        If Not schaetzungAktuell.KoBKBNetDetailAktuell Is Nothing Then
            ' The brutto price format is used only when BruttoFlag is set, MYDigitsBruttoEle is
            ' between 2 and 5, and it exceeds MYDigitsEP. For example, 4 brutto digits against 2
            ' EP digits selects the brutto format with 4 digits. The whole choice is skipped when
            ' KoBKBNetDetailAktuell is Nothing, and the earlier values stay.
            If schaetzungAktuell.BruttoFlag And _
               MYDigitsBruttoEle >= 2 And MYDigitsBruttoEle <= 5 And _
               MYDigitsBruttoEle > MYDigitsEP Then
                MYNumberFormatEP4Detail = MYNumberFormatEPBruttoEle
                MYDigitsEP4Detail = MYDigitsBruttoEle
            Else
                MYNumberFormatEP4Detail = MYNumberFormatEP
                ' In the fallback branch, brutto digits outside 2..5 are reset to 2. So 6 digits
                ' fails the test above and ends up as 2, while the detail format falls back to the
                ' EP format.
                If MYDigitsBruttoEle < 2 Or MYDigitsBruttoEle > 5 Then MYDigitsBruttoEle = 2
                MYDigitsEP4Detail = MYDigitsEP
            End If
        End If

        With C1FlexRootElementDetail
            ' AfterRowColChange is detached while Rows and Cols are rebuilt, so the handler does
            ' not run against a half-built grid. It is attached again after the saved column
            ' settings are loaded.
            RemoveHandler C1FlexRootElementDetail.AfterRowColChange, AddressOf C1FlexRootElementDetail_AfterRowColChange
            ' Setting Rows to 1 discards every data row and keeps only the header.
            .Rows = 1
            .FixedRows = 1
            .Cols = 1
            .FixedCols = 1
            .ColKey(0) = "FIXEDCOL"
            .ColWidth(.ColIndex("FIXEDCOL")) = 25
            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "NR"
            .TextMatrix(0, .Cols - 1) = Trt("Nummer")
            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "BEZEICHNUNG"
            .TextMatrix(0, .Cols - 1) = Trt("Bezeichnung")
            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "POSTYP"
            .TextMatrix(0, .Cols - 1) = Trt("Typ")
            .ColumnCollection(.Cols - 1).TextAlign = TextAlignEnum.LeftCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = TextAlignEnum.LeftCenter
            .ColumnCollection(.Cols - 1).ComboList = getPosTypComboStr()
            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "DIMENSION"
            .TextMatrix(0, .Cols - 1) = Trt("Dim.")
            .ColumnCollection(.Cols - 1).TextAlign = TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = TextAlignEnum.RightCenter
            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "ELEFAKTOR"
            .TextMatrix(0, .Cols - 1) = Trt("Faktor")
            .ColumnCollection(.Cols - 1).TextAlign = TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = TextAlignEnum.RightCenter
            ' The factor column is typed Double with three decimals, the same pattern fill_flex
            ' and fill_flex_rek use when they write the factor as text.
            CType(.ColumnCollection("ELEFAKTOR"), C1.Win.C1FlexGrid.Column).DataType = GetType(System.Double)
            CType(.ColumnCollection("ELEFAKTOR"), C1.Win.C1FlexGrid.Column).Format = "#,###,###,##0.000"

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "ELEFAKTORKZ"
            .TextMatrix(0, .Cols - 1) = Trt("Faktor berechnet")
            ' Typed Boolean, so the grid shows this column as a check box.
            .ColDataType(.Cols - 1) = GetType(System.Boolean)
            .ColumnCollection(.Cols - 1).TextAlignFixed = TextAlignEnum.LeftCenter

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "ELEPREIS"
            .TextMatrix(0, .Cols - 1) = Trt("EP")
            .ColumnCollection(.Cols - 1).TextAlign = TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = TextAlignEnum.RightCenter
            CType(.ColumnCollection("ELEPREIS"), C1.Win.C1FlexGrid.Column).DataType = GetType(System.Decimal)
            ' Unit prices use the format chosen at the top of this method, so they show brutto
            ' digits when that branch applied.
            CType(.ColumnCollection("ELEPREIS"), C1.Win.C1FlexGrid.Column).Format = MYNumberFormatEP4Detail

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "EP"
            .TextMatrix(0, .Cols - 1) = Trt("GB")
            .ColumnCollection(.Cols - 1).TextAlign = TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = TextAlignEnum.RightCenter
            CType(.ColumnCollection("EP"), C1.Win.C1FlexGrid.Column).DataType = GetType(System.Decimal)
            CType(.ColumnCollection("EP"), C1.Win.C1FlexGrid.Column).Format = MYNumberFormatEP


            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "DIN06NR"
            .TextMatrix(0, .Cols - 1) = Trt("DIN 276-08")
            .ColumnCollection(.Cols - 1).TextAlign = TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = TextAlignEnum.RightCenter
            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "DIN18NR"
            .TextMatrix(0, .Cols - 1) = Trt("DIN 276-18")
            .ColumnCollection(.Cols - 1).TextAlign = TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = TextAlignEnum.RightCenter

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "DINFREINR"
            .TextMatrix(0, .Cols - 1) = Trt("Freie KG")
            .ColumnCollection(.Cols - 1).TextAlign = TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = TextAlignEnum.RightCenter

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "LBNR"
            .TextMatrix(0, .Cols - 1) = Trt("LBNr.")
            .ColumnCollection(.Cols - 1).TextAlign = TextAlignEnum.RightCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = TextAlignEnum.RightCenter

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "WINGMARKER"
            .TextMatrix(0, .Cols - 1) = Trt("Check")
            .ColumnCollection(.Cols - 1).TextAlign = TextAlignEnum.CenterCenter
            .ColumnCollection(.Cols - 1).TextAlignFixed = TextAlignEnum.CenterCenter

            ' The outline tree is drawn in column 1, which is NR, because column 0 is the fixed
            ' column added first.
            .OutlineBar = OutlineBarSettings.flexOutlineBarSimpleLeaf
            .OutlineCol = 1
            .ColAlignment(.ColIndex("NR")) = AlignmentSettings.flexAlignLeftCenter


            ' Saved column settings are applied only once every keyed column exists.
            LoadSetting_C1FlexRootElementDetailSpalten()
            AddHandler C1FlexRootElementDetail.AfterRowColChange, AddressOf C1FlexRootElementDetail_AfterRowColChange
        End With
    End Sub

    Private Sub fill_flex(ByVal parKoBKBNetDetailELE As cKoBKBNetDetail)
        ' mvarIsFilling marks the bulk fill. Redraw is off and both row-change handlers are
        ' detached, so the AddItem and RemoveItem calls below neither repaint nor fire navigation
        ' logic. Every exit from this fill puts those three back.
        mvarIsFilling = True
        With C1FlexRootElementDetail
            .Redraw = RedrawSettings.flexRDNone
            RemoveHandler .BeforeRowColChange, AddressOf C1FlexRootElementDetail_BeforeRowColChange
            RemoveHandler .AfterRowColChange, AddressOf C1FlexRootElementDetail_AfterRowColChange

            Dim tnp As TreeNode = Nothing
            Try
                ' Tree nodes are named "D" plus the detail ID, so ID 42 searches for "D42" across
                ' all levels. If nothing is found, indexing the empty result throws, and the Catch
                ' restores the grid state and leaves without any rows.
                tnp = schaetzungAktuell.TvDetailTree.Nodes.Find("D" & parKoBKBNetDetailELE.ID, True)(0)
            Catch ex As Exception
                AddHandler .AfterRowColChange, AddressOf C1FlexRootElementDetail_AfterRowColChange
                AddHandler .BeforeRowColChange, AddressOf C1FlexRootElementDetail_BeforeRowColChange
                .Redraw = RedrawSettings.flexRDDirect
                mvarIsFilling = False
                If bIstEntwicklungNET() Then MsgBox(Trt("Appears just when bIstEntwicklungNET() = TRUE -> Detail nicht im Baum"), MsgBoxStyle.SystemModal + MsgBoxStyle.Critical, "frmElemente -> fill_flex")
                Exit Sub
            End Try

            ' The root row is added only when the grid holds just its header. Otherwise the
            ' existing rows stay, and fill_flex_rek rebuilds the children beneath the root's
            ' existing row.
            If .Rows < 2 Then
                If parKoBKBNetDetailELE Is Nothing Then Exit Sub
                ' A detail whose Kennung is not ELENR gets no rows at all. Redraw, the handlers
                ' and the flag are restored before leaving.
                If Not parKoBKBNetDetailELE.Kennung = "ELENR" Then
                    AddHandler .AfterRowColChange, AddressOf C1FlexRootElementDetail_AfterRowColChange
                    AddHandler .BeforeRowColChange, AddressOf C1FlexRootElementDetail_BeforeRowColChange
                    .Redraw = RedrawSettings.flexRDDirect
                    mvarIsFilling = False
                    Exit Sub
                Else
                    Dim intFlexRow As Integer = 0

                    intFlexRow = intFlexRow + 1
                    .AddItem("", intFlexRow)
                    ' IsSubtotal rows with an outline level taken from the tree depth form the
                    ' outline nodes. RowData stores the node name so rows can be mapped back to
                    ' the tree and to KoBKBNetDetailCol.
                    .IsSubtotal(intFlexRow) = True
                    .RowOutlineLevel(intFlexRow) = CShort(tnp.Level)
                    .RowData(intFlexRow) = tnp.Name
                    .TextMatrix(intFlexRow, .ColIndex("NR")) = parKoBKBNetDetailELE.Nr
                    .TextMatrix(intFlexRow, .ColIndex("BEZEICHNUNG")) = parKoBKBNetDetailELE.Bezeichnung
                    .TextMatrix(intFlexRow, .ColIndex("DIMENSION")) = parKoBKBNetDetailELE.Dimension
                    .TextMatrix(intFlexRow, .ColIndex("POSTYP")) = parKoBKBNetDetailELE.PosTyp
                    .TextMatrix(intFlexRow, .ColIndex("ELEFAKTOR")) = parKoBKBNetDetailELE.ELEFaktor.ToString("#,###,###,##0.000")
                    .TextMatrix(intFlexRow, .ColIndex("ELEFAKTORKZ")) = parKoBKBNetDetailELE.ELEFaktorKZ.ToString
                    .TextMatrix(intFlexRow, .ColIndex("ELEPREIS")) = parKoBKBNetDetailELE.ELEPreis.ToString(MYNumberFormatEP4Detail)
                    .TextMatrix(intFlexRow, .ColIndex("EP")) = parKoBKBNetDetailELE.EP.ToString(MYNumberFormatEP4Detail)
                    .TextMatrix(intFlexRow, .ColIndex("DIN06NR")) = parKoBKBNetDetailELE.DIN06Nr
                    .TextMatrix(intFlexRow, .ColIndex("DIN18NR")) = parKoBKBNetDetailELE.DIN18Nr
                    .TextMatrix(intFlexRow, .ColIndex("DINFREINR")) = parKoBKBNetDetailELE.DINFreiNr
                    .TextMatrix(intFlexRow, .ColIndex("LBNR")) = parKoBKBNetDetailELE.LBNr
                    .TextMatrix(intFlexRow, .ColIndex("WINGMARKER")) = ""
                End If
            End If

            ' Fills every descendant of the root node under the root row.
            fill_flex_rek(tnp)

            AddHandler .AfterRowColChange, AddressOf C1FlexRootElementDetail_AfterRowColChange
            AddHandler .BeforeRowColChange, AddressOf C1FlexRootElementDetail_BeforeRowColChange
            .Redraw = RedrawSettings.flexRDDirect
        End With
        mvarIsFilling = False
    End Sub

    ''' <summary>
    ''' Looks up the parent's row with FindRow by node name. It then deletes the rows that are
    ''' deeper in the outline below that row, inserts one row per direct child right after it, and
    ''' recurses into each child. Recursion stops at nodes whose detail is missing or is not ELENR.
    ''' </summary>
    Private Sub fill_flex_rek(ByVal parTreeNodeParentELE As TreeNode)

        If parTreeNodeParentELE Is Nothing Then Exit Sub

        Dim bkdParentELESelected As cKoBKBNetDetail = DirectCast(parTreeNodeParentELE.Tag, cKoBKBNetDetail)
        If bkdParentELESelected Is Nothing OrElse bkdParentELESelected.Kennung <> "ELENR" Then Exit Sub

        With C1FlexRootElementDetail

            Dim intPparentELERowAct As Integer = .FindRow(parTreeNodeParentELE.Name)
            ' A result of 0 or less means no usable row was found (or the header matched), so
            ' nothing is deleted or inserted.
            If intPparentELERowAct <= 0 Then
                MsgBox("fill_flex_rek: Korrespondierende Zeile zur TreeNode nicht gefunden.", MsgBoxStyle.SystemModal + MsgBoxStyle.Information, "frmElemente")
                Exit Sub
            End If

            'Delete all child rows
            Dim intPparentELERowStart As Integer = intPparentELERowAct + 1
            intPparentELERowStart = intPparentELERowAct + 1
            ' RemoveItem shifts the following rows up, so the index stays fixed while deeper rows
            ' are removed. For example, with the parent at row 2 (level 1), rows 3 and 4 (levels 2
            ' and 3) are removed. The old row 5 at level 1 then becomes row 3 and ends the loop.
            Do While intPparentELERowStart <= .Rows - 1
                If .RowOutlineLevel(intPparentELERowStart) <= .RowOutlineLevel(intPparentELERowAct) Then Exit Do
                .RemoveItem(intPparentELERowStart)
            Loop

            ' The start index never moves during deletion, so this points back at the parent row,
            ' and the first child is inserted directly after it.
            intPparentELERowAct = intPparentELERowStart - 1

            Dim bkdChild As cKoBKBNetDetail = Nothing
            For Each tNChild As TreeNode In parTreeNodeParentELE.Nodes
                bkdChild = DirectCast(tNChild.Tag, cKoBKBNetDetail)

                intPparentELERowAct = intPparentELERowAct + 1
                .AddItem("", intPparentELERowAct)
                .IsSubtotal(intPparentELERowAct) = True
                .RowOutlineLevel(intPparentELERowAct) = CShort(tNChild.Level)
                .RowData(intPparentELERowAct) = tNChild.Name
                .TextMatrix(intPparentELERowAct, .ColIndex("NR")) = bkdChild.Nr
                .TextMatrix(intPparentELERowAct, .ColIndex("BEZEICHNUNG")) = bkdChild.Bezeichnung
                .TextMatrix(intPparentELERowAct, .ColIndex("DIMENSION")) = bkdChild.Dimension
                .TextMatrix(intPparentELERowAct, .ColIndex("POSTYP")) = bkdChild.PosTyp
                .TextMatrix(intPparentELERowAct, .ColIndex("ELEFAKTOR")) = bkdChild.ELEFaktor.ToString("#,###,###,##0.000")
                .TextMatrix(intPparentELERowAct, .ColIndex("ELEFAKTORKZ")) = bkdChild.ELEFaktorKZ.ToString
                .TextMatrix(intPparentELERowAct, .ColIndex("ELEPREIS")) = bkdChild.ELEPreis.ToString(MYNumberFormatEP4Detail)
                .TextMatrix(intPparentELERowAct, .ColIndex("EP")) = bkdChild.EP.ToString(MYNumberFormatEP4Detail)
                .TextMatrix(intPparentELERowAct, .ColIndex("DIN06NR")) = bkdChild.DIN06Nr
                .TextMatrix(intPparentELERowAct, .ColIndex("DIN18NR")) = bkdChild.DIN18Nr
                .TextMatrix(intPparentELERowAct, .ColIndex("DINFREINR")) = bkdChild.DINFreiNr
                .TextMatrix(intPparentELERowAct, .ColIndex("LBNR")) = bkdChild.LBNr
                .TextMatrix(intPparentELERowAct, .ColIndex("WINGMARKER")) = ""
                ' A child gets the "L" marker when its source is DBD-KOSELE, DBD-BIMELE or
                ' STLB-BAU, and the first entry of exactly type cTextQuelleSTLBBau in its text
                ' sources has STLBPosIsComplete equal to "FALSE" in any case. Subclasses of that
                ' type are not matched by GetType().Equals.
                If Not bkdChild.TextQuelle Is Nothing Then
                    If (bkdChild.TextQuelle.ToUpper = "DBD-KOSELE".ToUpper) OrElse (bkdChild.TextQuelle.ToUpper = "DBD-BIMELE".ToUpper) _
                        OrElse (bkdChild.TextQuelle.ToUpper = "STLB-BAU".ToUpper) Then
                        Dim cTextQuellen As Collection = bkdChild.GetCollectionOfTextQuellen
                        Dim cTextQuelle As cTextQuelleSTLBBau = Nothing
                        For Each oITextQuelle As Object In cTextQuellen
                            If oITextQuelle.GetType().Equals(GetType(cTextQuelleSTLBBau)) Then
                                cTextQuelle = DirectCast(oITextQuelle, cTextQuelleSTLBBau)
                                Exit For
                            End If
                        Next

                        If Not cTextQuelle Is Nothing Then
                            If cTextQuelle.STLBPosIsComplete.ToUpper = "FALSE" Then .TextMatrix(intPparentELERowAct, .ColIndex("WINGMARKER")) = "L"
                        End If

                    End If
                End If

                ' Heading rows get the factor and price values written above, and then have those
                ' cells blanked.
                If bkdChild.ELENRTyp = "UEBERSCHRIFT" Then
                    .TextMatrix(intPparentELERowAct, .ColIndex("ELEFAKTOR")) = Nothing
                    .TextMatrix(intPparentELERowAct, .ColIndex("ELEPREIS")) = Nothing
                    .TextMatrix(intPparentELERowAct, .ColIndex("EP")) = Nothing
                End If
            Next
            ' Recursion runs only after all direct children are in place. Each child's subtree is
            ' then inserted right under that child's row, which pushes later siblings down.
            For Each tNChild As TreeNode In parTreeNodeParentELE.Nodes
                fill_flex_rek(tNChild)
            Next
        End With
    End Sub

End Class
