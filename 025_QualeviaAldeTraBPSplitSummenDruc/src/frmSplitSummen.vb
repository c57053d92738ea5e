''' <summary>
''' Shows the split sums of one project in a flex grid laid out as an outline tree. On Load,
''' init_Flex first builds the fixed header row and the six keyed columns, then fill_flex fills the
''' rows. fill_flex reads split-sum records for ProjektID, optionally limited to the LV headers
''' listed in sLVHeaderID, and inserts a bold group row whenever the LV header changes, followed by
''' one data row per record. Both properties are read only during Load, so they must be set before
''' the form is shown.
''' </summary>
Public Class frmSplitSummen

    ''' <summary>
    ''' Grid column indexes used by fill_flex; they must match the order in which init_Flex appends
    ''' columns, with column 0 being the fixed column, and colDATUM addresses the column keyed
    ''' AKTUALISIERUNG.
    ''' </summary>
    Private colSPLITNUMMER As Integer = 1
    Private colBEZ As Integer = 2
    Private colWERTLV As Integer = 3
    Private colWERTLA As Integer = 4
    Private colWERTRP As Integer = 5
    Private colDATUM As Integer = 6

    Private lngfProjektID As Long
    Dim strfsLVHeaderID As String

    Public Property ProjektID As Long
        Get
            Return lngfProjektID
        End Get
        Set(value As Long)
            lngfProjektID = value
        End Set
    End Property

    ''' <summary>
    ''' Comma-separated list of LV header IDs; when empty, fill_flex shows every record of the
    ''' project.
    ''' </summary>
    Public Property sLVHeaderID As String
        Get
            Return strfsLVHeaderID
        End Get
        Set(value As String)
            strfsLVHeaderID = value
        End Set
    End Property

    Private Sub cmdEnde_Click(sender As Object, e As EventArgs) Handles cmdEnde.Click
        Me.Close()
    End Sub

    Private Sub init_Flex()
        With C1Flex
            ' Starting with one row leaves only the fixed caption row 0, so fill_flex's first
            ' added row gets index 1.
            .Rows = 1
            .Cols = 1
            .FixedRows = 1
            .FixedCols = 1
            .Cols = 1
            .FixedCols = 1
            .ColWidth(0) = 25
            ' Each column is added by raising Cols and then configuring the new last index (Cols -
            ' 1), which yields keys at indexes 1 to 6 in this order.
            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "SPLITNUMMER"
            .ColWidth(.ColIndex("SPLITNUMMER")) = 170
            .ColAlignment(.ColIndex("SPLITNUMMER")) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignLeftCenter
            .TextMatrix(0, .Cols - 1) = "Split-Nummer"
            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "BEZ"
            .ColWidth(.ColIndex("BEZ")) = 220
            .ColAlignment(.ColIndex("BEZ")) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignLeftCenter
            .TextMatrix(0, .Cols - 1) = "Bezeichnung"
            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "WERTLV"
            .ColWidth(.ColIndex("WERTLV")) = 110
            .ColAlignment(.ColIndex("WERTLV")) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignRightCenter
            .TextMatrix(0, .Cols - 1) = "Wert LV"
            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "WERTLA"
            .ColWidth(.ColIndex("WERTLA")) = 110
            .ColAlignment(.ColIndex("WERTLA")) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignRightCenter
            .TextMatrix(0, .Cols - 1) = "Wert LA"
            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "WERTRP"
            .ColWidth(.ColIndex("WERTRP")) = 110
            .ColAlignment(.ColIndex("WERTRP")) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignRightCenter
            .TextMatrix(0, .Cols - 1) = "Wert RP"
            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "AKTUALISIERUNG"
            .ColWidth(.ColIndex("AKTUALISIERUNG")) = 110
            .ColAlignment(.ColIndex("AKTUALISIERUNG")) = C1.Win.C1FlexGrid.Classic.AlignmentSettings.flexAlignLeftCenter
            .TextMatrix(0, .Cols - 1) = "Datum"
            ' The outline tree is drawn in column 1, so the split numbers and LV numbers carry the
            ' expand and collapse buttons.
            .OutlineBar = C1.Win.C1FlexGrid.Classic.OutlineBarSettings.flexOutlineBarCompleteLeaf
            .OutlineCol = 1

        End With

    End Sub

    Private Sub C1Flex_AfterRowColChange(sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs)


    End Sub
    Private Sub frmSplitSummen_Load(sender As Object, e As EventArgs) Handles Me.Load

        init_Flex()
        fill_flex()

    End Sub

    Private Sub SplitContainer1_Panel2_Paint(sender As Object, e As PaintEventArgs) Handles SplitContainer1.Panel2.Paint


    End Sub

    Private Sub fill_flex()
        Dim strProNr As String = ""
        Dim strProBez As String = ""
        Dim strLVNr As String = ""
        Dim strLVBez As String = ""
        Dim objBase As cBaseTabSplitSummen = New cBaseTabSplitSummen()
        Dim lngRow As Integer = 0
        Dim strWhere As String = ""
        Dim lngHDR As Long
        Dim collBase As Collection
        Dim strOrderBy = "SplitNrGes"
        ' Two fixed decimals with group separators from the current culture, for example 1234567.5
        ' becomes 1,234,567.50.
        Dim strFormat As String = "###,###,###,##0.00"


        ' Without an ID list, the filter is on the project alone.
        If (strfsLVHeaderID = Nothing Or strfsLVHeaderID = "") Then
            strWhere = "ProjektID=" & lngfProjektID
        Else
            Dim lstIDs As New List(Of String)
            ' Each piece is trimmed and kept only if it parses as a Long, and the number is
            ' rebuilt from the parsed value, so only digits reach the SQL text; for example "12,
            ' 7,abc" becomes "LVHeaderID IN (12,7)".
            For Each strID As String In strfsLVHeaderID.Split(","c)
                Dim lngID As Long
                If Long.TryParse(Trim(strID), lngID) Then lstIDs.Add(lngID.ToString())
            Next
            strWhere = "ProjektID=" & lngfProjektID & " and LVHeaderID IN (" & String.Join(",", lstIDs) & ")"
        End If

        ' Records come back sorted by the overall split number, and that order decides where group
        ' rows fall.
        collBase = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(objBase.FullDatabaseName, objBase.GetType(), strWhere, strOrderBy, Nothing, Nothing)

        With C1Flex
            FunktionenNET.GetProNrBezFromProId(lngfProjektID, strProNr, strProBez)
            Me.Text() = "Massensplit Summen für Projekt: " & strProNr & "  " & strProBez

            For Each objBase In collBase
                ' lngHDR starts at 0, so the first record opens a group unless its LVHeaderID is
                ' 0; after that, a new group row is inserted on every change, so LV headers that
                ' alternate in the sort order (for example 5, 5, 8, 5) produce three group rows.
                If lngHDR <> objBase.LVHeaderID Then
                    lngHDR = objBase.LVHeaderID
                    lngRow = lngRow + 1
                    .Rows = .Rows + 1
                    FunktionenNET.GetLVNrBezFromLVId(objBase.LVHeaderID, strLVNr, strLVBez, 0)
                    .TextMatrix(lngRow, colSPLITNUMMER) = strLVNr
                    .TextMatrix(lngRow, colBEZ) = strLVBez
                    .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpFontBold, lngRow, colSPLITNUMMER, lngRow, colBEZ) = True
                    .IsSubtotal(lngRow) = True
                    ' The group row takes the level of its group's first record, and data rows sit
                    ' one level deeper (Stufe + 1), so they fold under it.
                    .RowOutlineLevel(lngRow) = objBase.Stufe
                End If
                ' lngRow is incremented together with Rows, so it always points at the row just
                ' added.
                lngRow += 1
                .Rows = .Rows + 1
                .TextMatrix(lngRow, colSPLITNUMMER) = objBase.SplitNrGes
                .TextMatrix(lngRow, colBEZ) = objBase.SplitBez
                .TextMatrix(lngRow, colWERTLV) = Format(objBase.WertLV, strFormat)
                .TextMatrix(lngRow, colWERTRP) = Format(objBase.WertRP, strFormat)
                .TextMatrix(lngRow, colWERTLA) = Format(objBase.WertLA, strFormat)
                .TextMatrix(lngRow, colDATUM) = Format(objBase.Aktualisierung, "dd.MM.yyyy HH:mm:ss")
                ' Top-level splits are set in bold from the split number through Wert RP, leaving
                ' the date column in normal font.
                If objBase.Stufe = 1 Then
                    .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpFontBold, lngRow, colSPLITNUMMER, lngRow, colWERTRP) = True
                End If
                .IsSubtotal(lngRow) = True
                .RowOutlineLevel(lngRow) = objBase.Stufe + 1

            Next
        End With
    End Sub

    Private Sub C1Flex_Click(sender As Object, e As EventArgs) Handles C1Flex.Click

    End Sub

End Class
