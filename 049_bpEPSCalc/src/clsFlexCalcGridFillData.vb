' Fills a FlexCalcGrid from the rows of table TabEPS, one grid row per record, and styles each
' cell from marker characters in its text. Execute loads the records through MakeRecordset and
' hands them to DoExecute. For each named column, DoExecute reads the cell text from the record
' or, for QTY columns, from the clsDText stored on the row. MakeVerticalBorders and then
' WriteTextToCell style that text, strip its markers, write it, and register named ranges,
' formulas and lock state. The helpers share class fields (lRow, sText, sColKey, border rows,
' price columns, bTake4Zus), so they rely on the call order DoExecute uses, and CleanUp drops
' every reference once Execute ends.
Option Explicit On

Imports Qualevia.Allgemein.Base.ModAllgTranNet
Imports Qualevia.Allgemein.Base
Imports Qualevia.Allgemein.DB
Imports bp_Runtime
Imports C1.Win.C1FlexGrid
Imports C1.C1Excel
Imports bp_FlexCalcGrid



Public Class clsFlexCalcGridFillData
  Implements IDisposable

  ''' <summary>
  ''' Gives access to EPSCalcParam, from which every setting in this class is read; CleanUp clears
  ''' it.
  ''' </summary>
  Private _Sender As clsEPSCalc
  ''' <summary>
  ''' Created on first use by ResolveFormel or ResolveRangeName, bound to the grid passed at that
  ''' time, and reused for the rest of the run.
  ''' </summary>
  Private _TemplateResolver As clsFormelTemplateResolver
  ''' <summary>
  ''' Rows of TabEPS in ID order; each Hashtable is looked up with upper-case column names.
  ''' </summary>
  Private _Records As List(Of Hashtable)

  ''' <summary>
  ''' Current grid row. It starts at 0 (the header row), DoExecute raises it before each record, and
  ''' compact mode raises it once more beforehand so the first record lands in row 2.
  ''' </summary>
  Dim lRow As Integer
  ''' <summary>
  ''' Text of the cell being processed, kept as a field so MakeVerticalBorders can inspect the value
  ''' DoExecute just filled in.
  ''' </summary>
  Dim sText As String

  ''' <summary>
  ''' Bounds of a long-text block. The begin row is set when a column-2 text ends in "@"; the end
  ''' row is set at a later unmarked column-2 cell or at the last grid row.
  ''' </summary>
  Dim lRowBeginBorder As Long
  Dim lRowEndBorder As Long

  ''' <summary>
  ''' Last row whose text contained the gross-sum label or began with the VAT label.
  ''' </summary>
  Dim lRowbrutto As Long
  ''' <summary>
  ''' Set by the first net or gross sum row; from then on DoExecute marks column 1 of each processed
  ''' row with "H".
  ''' </summary>
  Dim bTake4Zus As Boolean

  ''' <summary>
  ''' Columns to highlight as cheapest or most expensive. WriteTextToCell resets them to 0 (meaning
  ''' none) on each call, so they only ever refer to the current cell's row.
  ''' </summary>
  Dim lColBilligst As Long
  Dim lColTeuerst As Long
  ''' <summary>
  ''' Labels from Trt, filled once before the fill loop and matched as substrings of cell text in
  ''' AssignCellStyle and the row-style helpers.
  ''' </summary>
  Dim sSummen_netto As String
  Dim sSummen_brutto As String
  Dim sSumme As String
  Dim sMwst As String
  Dim lColBilligst2 As Long
  Dim lColTeuerst2 As Long

  Dim sNotizNr As String
  ''' <summary>
  ''' Name of the current column, read by WriteTextToCell for the F1/F3 blanking rule and by
  ''' AssignCellStyleForColumn_0To2 for the KURZTEXT height rule.
  ''' </summary>
  Dim sColKey As String
  Dim sInklProz As String
  ''' <summary>
  ''' Receives the line estimate from ErsetzLangtextChars.
  ''' </summary>
  Dim nAnzZl As Integer


  ''' <summary>
  ''' Only stores the sender; no data is read until Execute.
  ''' </summary>
  Sub New(ASender As clsEPSCalc)

    _Sender = ASender

  End Sub

  ''' <summary>
  ''' Set after the first Dispose so a repeated call does nothing.
  ''' </summary>
  Protected disposed As Boolean = False

  ''' <summary>
  ''' Drops references only when called from Dispose(); the flag is set on both paths.
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposed Then
      If disposing Then
        ' Release other disposable objects owned by this instance.
        CleanUp()

      End If
    End If
    Me.disposed = True
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Call Dispose with disposing = True.
    Dispose(True)
    ' Use SuppressFinalize in case a subclass
    ' of this type implements a finalizer.
    GC.SuppressFinalize(Me)
  End Sub

  ''' <summary>
  ''' Returns True unless DoExecute returns otherwise; an empty or failed load leaves the grid
  ''' untouched and the result True, and any exception thrown here is swallowed.
  ''' </summary>
  Public Function Execute(AFlexCalcGrid As FlexCalcGrid) As Boolean

    Execute = True

    Try

      If MakeRecordset() Then
        Execute = DoExecute(AFlexCalcGrid)
      End If

    Catch ex As Exception

    Finally
      ' Runs on every path, so after Execute the instance holds no sender, records or resolver.
      CleanUp()
    End Try

  End Function

  ''' <summary>
  ''' Only drops references; nothing is disposed here.
  ''' </summary>
  Private Sub CleanUp()

    _TemplateResolver = Nothing
    _Records = Nothing
    _Sender = Nothing

  End Sub

  ''' <summary>
  ''' Sets border and wrap options, sizes the rows, writes one row per record under a progress
  ''' meter, and finally hides QTY columns that stayed empty in every row. Exceptions inside the
  ''' fill loop are shown in a message box and end the fill, and the method still returns True.
  ''' </summary>
  Private Function DoExecute(AFlexCalcGrid As FlexCalcGrid) As Boolean

    Dim lCol As Integer

    Cursor.Current = Cursors.WaitCursor

    Dim lLvDruck As Integer = _Sender.EPSCalcParam.nLvDruck

    ' The empty area gets a flat border while the Normal style starts without borders;
    ' ShowBorderLines may clear further styles below.
    AFlexCalcGrid.Styles.EmptyArea.Border.Style = BorderStyleEnum.Flat
    AFlexCalcGrid.Styles.Normal.Border.Style = BorderStyleEnum.None

    ' Any nonzero bKompakt removes the borders. Otherwise the bitwise Not decides: bVertikal of 0
    ' (False) gives -1 and removes them, a value of -1 (True) gives 0 and keeps them.
    If _Sender.EPSCalcParam.bKompakt <> 0 Then

      Call ShowBorderLines(AFlexCalcGrid, FlexGridBorderType.None)

    Else
      If (Not _Sender.EPSCalcParam.bVertikal) <> 0 Then
        Call ShowBorderLines(AFlexCalcGrid, FlexGridBorderType.None)
      End If

    End If

    If _Sender.EPSCalcParam.bMitLt = True Then
      Call SetWordWrap(AFlexCalcGrid, True)
      AFlexCalcGrid.AllowResizing = CType(-1, AllowResizingEnum)
    End If

    ' Wrap is switched on for every style present here whether or not bMitLt is set; the Normal
    ' style is switched back off further down.
    Call SetWordWrap(AFlexCalcGrid, True)

    Cursor.Current = Cursors.WaitCursor

    ' One extra row for the header row 0, and compact mode adds one more. Example: 10 records give
    ' 11 rows (data in rows 1–10), or 12 rows in compact mode (data in rows 2–11).
    AFlexCalcGrid.Rows.Count = _Records.Count + 1

    If _Sender.EPSCalcParam.bKompakt <> 0 Then
      AFlexCalcGrid.Rows.Count = _Records.Count + 2
      lRow += 1

    Else
      AFlexCalcGrid.Rows.Count = _Records.Count + 1
    End If

    sSummen_netto = Trt("Summen netto")
    sSummen_brutto = Trt("Summen brutto")
    sSumme = Trt("Summe:")
    sMwst = Trt("Mwst.")

    sNotizNr = Trt("Notiz Nr.:")

    sInklProz = Trt("inkl.%")

    ' Repainting is suspended until EndUpdate in the Finally block.
    AFlexCalcGrid.BeginUpdate()

    Dim bp_Meter As bp_Meter
    bp_Meter = New bp_Runtime.bp_Meter
    bp_Meter.AllgmeterInit()
    ' The meter runs from 0 to Count-1 and advances by one per record; a True result from
    ' AllgmeterUpdate ends the loop, leaving later rows without text.
    bp_Meter.AllgmeterStart(AFlexCalcGrid.Handle, Trt("Aufbereitung der Berechnungsregeln"), Trt("Bitte warten"), 0, _Records.Count - 1, -1)
    bp_Meter.Show()

    Try

      ' The Normal style is fetched or created and then given the configured font; WordWrap is
      ' turned off again after SetWordWrap enabled it.
      Dim cellStyleNormal = AFlexCalcGrid.Styles("Normal")
      If IsNothing(cellStyleNormal) Then
        cellStyleNormal = AFlexCalcGrid.Styles.Add("Normal")
      End If

      cellStyleNormal.TextAlign = TextAlignEnum.LeftTop
      cellStyleNormal.BackColor = Color.White
      cellStyleNormal.ForeColor = Color.Black
      cellStyleNormal.Font = New Font(_Sender.EPSCalcParam.sFont, _Sender.EPSCalcParam.sgFontSize)
      cellStyleNormal.WordWrap = False


      Dim bCalcLimit As Boolean = False

      ' Maps each QTY column name to whether any row produced text for it; read after the loop to
      ' set column visibility.
      Dim newBidders As New Hashtable
      For Each record In _Records

        If bp_Meter.AllgmeterUpdate(bp_Meter.lAktwert + 1) Then

          Exit For

        End If
        ' Adds one row to the first sheet of the grid's XLBook for each record processed.
        AFlexCalcGrid.XLBook.Sheets(0).Rows.Add()
        lRow = lRow + 1

        ' Reaching the last grid row closes any long-text block still open.
        If AFlexCalcGrid.Rows.Count - 1 = lRow Then
          lRowEndBorder = lRow
        End If

        ' The record must hold a DTEXT entry: a missing key yields Nothing and ToString throws,
        ' which the Catch below reports and which ends the fill.
        Dim inString As String = record.Item("DText".ToUpper).ToString

        If Not String.IsNullOrEmpty(inString) Then
          ' The row's UserData holds the deserialized clsDText, whose DInfo is later read by
          ' SaveFormel, SaveNamedRange and AssignCellStyleForColumn_0To2.
          AFlexCalcGrid.Rows(lRow).UserData = clsDText.DeSerialize(inString)
        Else
          AFlexCalcGrid.Rows(lRow).UserData = Nothing
        End If

        ' Column 0 is skipped, and columns without a Name get neither text nor style.
        For lCol = 1 To AFlexCalcGrid.Cols.Count - 1

          sText = ""
          sColKey = AFlexCalcGrid.Cols(lCol).Name

          If sColKey <> "" Then

            ' Columns that match a record field take that field's value; all other columns are
            ' resolved from the row's clsDText, which only yields text for QTY columns.
            If record.ContainsKey(sColKey.ToUpper) Then

              sText = GetDataFromRecord(record, sColKey)
            Else

              sText = GetDataFromDTextField(CType(AFlexCalcGrid.Rows(lRow).UserData, clsDText), sColKey)

              ' A QTY column is entered as False on first sight and becomes True once any row
              ' gives it text.
              If IsBidderQtyColumn(sColKey) Then

                If Not newBidders.ContainsKey(sColKey) Then
                  newBidders.Add(sColKey, False)
                End If
                Dim bBieterFound As Boolean = CBool(newBidders.Item(sColKey))

                If Not String.IsNullOrEmpty(sText) Then

                  If IsNothing(bBieterFound) Then
                    newBidders.Add(sColKey, False)
                  End If

                  bBieterFound = bBieterFound Or True
                  newBidders.Item(sColKey) = bBieterFound

                End If

              End If

            End If

            ' Runs once sText is filled for this cell, so it sees the cell's border marker.
            Call MakeVerticalBorders(AFlexCalcGrid, lRow, lCol, cellStyleNormal)

            ' Called for every named column, including cells whose text is empty.
            Call WriteTextToCell(AFlexCalcGrid, sText, lRow, lCol)

          End If

        Next lCol

        If bCalcLimit = True Then Exit For

        ' The marker is set after this row's cells were written, so it changes the highlighting
        ' side for cells written from the next row on.
        If bTake4Zus Then

          Call SetUserDataExtra(AFlexCalcGrid, lRow, 1, "H")

        End If

      Next record

      ' Example: if QTY_0 has values in some rows and QTY_1 has none in any row, QTY_0 is shown
      ' and QTY_1 is hidden.
      If newBidders.Count > 0 Then

        For Each key As String In newBidders.Keys

          For Each col As Column In AFlexCalcGrid.Cols

            If col.Name = key Then
              col.Visible = CBool(newBidders.Item(key))
              Exit For
            End If

          Next

        Next

      End If

    Catch ex As Exception

      ' Runs after partial filling; rows written so far stay in the grid.
      MessageBox.Show(ex.Message)

    Finally
      AFlexCalcGrid.EndUpdate()
      bp_Meter.AllgmeterEnd()
      ' The release runs only when the meter really is a COM object.
      If System.Runtime.InteropServices.Marshal.IsComObject(bp_Meter) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(bp_Meter)
      bp_Meter = Nothing
      Cursor.Current = Cursors.Default

    End Try

    AFlexCalcGrid.Col = 1

    Return True

  End Function

  ''' <summary>
  ''' Changes every style whose name does not contain "Fixed", so header styles keep their borders.
  ''' A Top or Right value, or a combination of flags, matches no case and leaves the styles as they
  ''' are.
  ''' </summary>
  Private Sub ShowBorderLines(AFlexCalcGrid As FlexCalcGrid, ABorderType As FlexGridBorderType)

    For Each cellStyle In (From Item As CellStyle In AFlexCalcGrid.Styles
                           Where Not Item.Name Like "*Fixed*")
      Select Case ABorderType
        Case FlexGridBorderType.None
          cellStyle.Border.Direction = BorderDirEnum.Both
          cellStyle.Border.Style = BorderStyleEnum.None
        Case FlexGridBorderType.Left
          cellStyle.Border.Direction = BorderDirEnum.Vertical
          cellStyle.Border.Style = BorderStyleEnum.Flat
        Case FlexGridBorderType.Bottom
          cellStyle.Border.Direction = BorderDirEnum.Horizontal
          cellStyle.Border.Style = BorderStyleEnum.Fillet
      End Select
    Next cellStyle

  End Sub

  ''' <summary>
  ''' Only affects styles that exist at the time of the call.
  ''' </summary>
  Private Sub SetWordWrap(AFlexCalcGrid As FlexCalcGrid, AFlag As Boolean)
    For Each s As CellStyle In AFlexCalcGrid.Styles
      s.WordWrap = AFlag
    Next
  End Sub

  ''' <summary>
  ''' Turns LF, CR and doubled CR into CRLF, tabs into two spaces, drops Chr(31) and turns Chr(11)
  ''' into a space. It also estimates display lines: a line longer than 80 characters counts
  ''' Round(length/60), any other non-empty line counts 1, and an empty line counts 0. Example: a
  ''' 150-character line gives Math.Round(2.5) = 2 (rounding to even), and a 100-character line
  ''' gives 1.67, which rounds to 2.
  ''' </summary>
  Private Function ErsetzLangtextChars(sTx As String, _
                                 ByRef nAnzZl As Long) As String
    Dim sT As String
    Dim sArr() As String  'Split
    Dim i As Long

    sT = sTx

    nAnzZl = 0

    Ersetz(sT, vbLf, vbCr, CompareMethod.Text)       'Linebreak
    Ersetz(sT, vbCr & vbCr, vbCr, CompareMethod.Text)
    Ersetz(sT, vbCr, vbCrLf, CompareMethod.Text)
    Ersetz(sT, vbTab, "  ", CompareMethod.Text)      'Tabulator
    Ersetz(sT, Chr(31), "", CompareMethod.Text)      'Unit Separator
    Ersetz(sT, Chr(11), " ", CompareMethod.Text)    'Vertikal Tabulator

    ' The return value is taken here, before trailing blank lines are trimmed; the trimmed copy
    ' below is only used for counting.
    ErsetzLangtextChars = sT
    ' Removes two characters at a time while the text ends in two CRLFs, so "abc" followed by
    ' three CRLFs becomes "abc" plus one CRLF.
    Do While Right$(sT, 4) = vbCrLf & vbCrLf

      If Len(sT) < 4 Then
        Exit Do
      End If

      sT = Left$(sT, Len(sT) - 2)

    Loop

    sArr = Split(sT, vbCrLf)

    For i = 0 To UBound(sArr)

      If Len(sArr(i)) > 80 Then
        nAnzZl = nAnzZl + Math.Round(Len(sArr(i)) / 60, 0)
      ElseIf Len(sArr(i)) > 0 Then
        nAnzZl = nAnzZl + 1
      End If

    Next i

  End Function

  ''' <summary>
  ''' Loads all TabEPS rows ordered by ID and returns True only if at least one was found; an
  ''' exception is shown in a message box and leaves the result False.
  ''' </summary>
  Private Function MakeRecordset() As Boolean

    MakeRecordset = False

    Try

      _Records = BPDBEngine.SetUpSELECT(_Sender.EPSCalcParam.DataDBName, "Select * from TabEPS order by ID")
      MakeRecordset = (_Records.Count > 0)

    Catch ex As Exception

      MessageBox.Show(ex.Message)

    End Try

  End Function

  ''' <summary>
  ''' Builds a combined style name "&lt;range style&gt; &lt;AStyleName&gt;", for example "Normal
  ''' LineRight", then creates that style once (based on the range's style or on AStyle) with a flat
  ''' vertical border and assigns it to the range. If the range's style already is AStyleName or
  ''' ends with it, shouldReturn is set and the range is left alone. That check matters because
  ''' callers apply full-column ranges again for every row.
  ''' </summary>
  Private Shared Sub MakeVerticalBordersForRange(AStyleName As String, _
                                                  AFlexCalcGrid As FlexCalcGrid, _
                                                  AStyle As CellStyle, _
                                                  rn As CellRange, _
                                                ByRef shouldReturn As Boolean)

    shouldReturn = False
    Dim styleExtension As String = AStyleName
    If (Not IsNothing(rn.Style)) Then
      styleExtension = String.Format("{0} {1}", rn.Style.Name, styleExtension)
      ' The range already carries this border style, alone or combined, so the caller stops.
      If rn.Style.Name = AStyleName OrElse rn.Style.Name.EndsWith(" " & AStyleName) Then
        shouldReturn = True
        Return
      End If
    End If
    ' A style found by name is reused as is; its border is only set when the style is first
    ' created.
    Dim intrCellStyle As CellStyle = AFlexCalcGrid.Styles(styleExtension)
    If IsNothing(intrCellStyle) Then
      intrCellStyle = AFlexCalcGrid.Styles.Add(styleExtension, IIf(Not IsNothing(rn.Style), rn.Style, AStyle))
      intrCellStyle.Border.Style = BorderStyleEnum.Flat
      intrCellStyle.Border.Direction = BorderDirEnum.Vertical
    End If
    rn.Style = intrCellStyle

  End Sub

  ''' <summary>
  ''' Only acts when neither bKompakt nor bVertikal is set (Not of 0 gives -1). With a single
  ''' bidder, a column whose UserData ends in "|A" gets a "MiddelIdeal" border across all data rows.
  ''' With several bidders, text ending in "¯|" or column UserData containing "|E" triggers the
  ''' border. A hidden column puts "LineLeft" on the whole column to its left; a visible column puts
  ''' "LineRight" on the current cell only.
  ''' </summary>
  Private Sub MakeVerticalBorders(AFlexCalcGrid As FlexCalcGrid, _
                                    ARow As Integer, _
                                    lCol As Integer, _
                                    AStyle As CellStyle)

    Dim borderOK As Boolean
    Dim borderOK2 As Boolean
    Dim borderOK3 As Boolean

    If (Not (_Sender.EPSCalcParam.bKompakt Or _Sender.EPSCalcParam.bVertikal)) <> 0 Then

      If _Sender.EPSCalcParam.nAnzBieter = 1 And Right$(CStr(AFlexCalcGrid.Cols(lCol).UserData), 2) = "|A" Then

        Dim rn As CellRange = AFlexCalcGrid.GetCellRange(1, lCol, AFlexCalcGrid.Rows.Count - 1, lCol)
        Call MakeVerticalBordersForRange("MiddelIdeal", AFlexCalcGrid, AStyle, rn, borderOK)

      ElseIf _
        ((Right$(sText, 2) = "¯|") Or
         (Not String.IsNullOrEmpty(AFlexCalcGrid.Cols(lCol).UserData) _
          AndAlso AFlexCalcGrid.Cols(lCol).UserData.Contains("|E"))) _
        And (_Sender.EPSCalcParam.nAnzBieter > 1) Then

        If Not AFlexCalcGrid.Cols(lCol).IsVisible Then

          Dim rn As CellRange = AFlexCalcGrid.GetCellRange(1, lCol - 1, AFlexCalcGrid.Rows.Count - 1, lCol - 1)
          Call MakeVerticalBordersForRange("LineLeft", AFlexCalcGrid, AStyle, rn, borderOK2)
          ' An already bordered range ends the call before the trailing "|" is removed below.
          If borderOK2 Then
            Exit Sub
          End If

        Else

          Dim rn As CellRange = AFlexCalcGrid.GetCellRange(ARow, lCol, ARow, lCol)
          Call MakeVerticalBordersForRange("LineRight", AFlexCalcGrid, AStyle, rn, borderOK3)
          If borderOK3 Then
            Exit Sub
          End If

        End If

        ' The "¯|" ending becomes "¯" in the grid directly; WriteTextToCell later overwrites the
        ' cell with Validate(sText), which also strips a trailing "|".
        If Right$(sText, 2) = "¯|" Then
          AFlexCalcGrid(lRow, lCol) = Left$(sText, Len(sText) - 1) & "¯"
        End If

      End If

    End If

  End Sub

  ''' <summary>
  ''' Reads the column definition stored as row-0 UserData and the row's DInfo, and lets
  ''' clsColumnDataInfo pick a formula template for that row and column. The resolved formula is
  ''' stored on the cell. Its evaluated value replaces the cell only when the cell had no text, so
  ''' values already written by WriteTextToCell win. Errors from setting or evaluating the formula
  ''' are ignored.
  ''' </summary>
  Private Sub SaveFormel(AFlexCalcGrid As FlexCalcGrid, lRow As Integer, lCol As Integer)

    Dim lRowData As clsDText
    lRowData = CType(AFlexCalcGrid.Rows(lRow).UserData, clsDText)

    Dim sRowData As String
    sRowData = String.Empty

    If Not IsNothing(lRowData) Then
      sRowData = lRowData.DInfo
    End If

    Dim sFieldData As String
    sFieldData = CStr(AFlexCalcGrid.GetUserData(0, lCol))

    If Not String.IsNullOrEmpty(sFieldData) Then

      Dim formelTemplateItem As clsCellCalcDefItem

      formelTemplateItem = New clsColumnDataInfo(sFieldData).GetFormelTemplateItemForRowData(sRowData, lCol, _Sender.EPSCalcParam)
      If Not IsNothing(formelTemplateItem) Then

        Dim loesterFormel As String
        loesterFormel = ResolveFormel(AFlexCalcGrid, formelTemplateItem, lRow, lCol)
        Dim vOldText As Object = AFlexCalcGrid(lRow, lCol)

        Try

          AFlexCalcGrid.Formula(lRow, lCol) = loesterFormel

          If String.IsNullOrEmpty(CStr(vOldText)) And Not String.IsNullOrEmpty(loesterFormel) Then

            AFlexCalcGrid(lRow, lCol) = AFlexCalcGrid.Evaluate(loesterFormel)

          End If

        Catch ex As Exception

        End Try

      End If

    End If

  End Sub

  ''' <summary>
  ''' Creates the shared resolver on the first call, bound to this grid and to the sender's
  ''' parameters.
  ''' </summary>
  Private Function ResolveFormel(AFlexCalcGrid As FlexCalcGrid, AFormulaTemplateItem As clsCellCalcDefItem, lRow As Integer, lCol As Integer) As String

    If IsNothing(_TemplateResolver) Then
      _TemplateResolver = New clsFormelTemplateResolver(AFlexCalcGrid, _Sender.EPSCalcParam)
    End If
    Return _TemplateResolver.Resolve(AFormulaTemplateItem, lRow, lCol)

  End Function

  ''' <summary>
  ''' Strips display markers from a value. It removes a leading "**", "&gt;&gt;" or "&lt;&lt;", a
  ''' leading "Sk.", up to two trailing "%", one trailing "|", empties text that starts with
  ''' "fehlt", and cuts at the print currency. Example: "&gt;&gt; 12,50 €" with sDruWaehrung "€"
  ''' becomes "12,50 €"; IndexOf then gives 6 and Mid keeps the first 5 characters, "12,50". A
  ''' currency at position 0 is not cut.
  ''' </summary>
  Private Function Validate(AValue As String) As String

    Validate = Trim(AValue)
    If _
      Left$(Validate, 2) = "**" Or Left$(Validate, 2) = ">>" Or _
        Left$(Validate, 2) = "<<" Then
      Validate = Trim(Mid$(Validate, 3, Validate.Length - 2))
    End If

    If Left$(Validate, 3) = "Sk." Then
      Validate = Trim(Mid$(Validate, 4, Validate.Length - 3))
    End If

    If Right$(Validate, 1) = "%" Then
      Validate = Trim(Mid$(Validate, 1, Validate.Length - 1))
    End If

    If Right$(Validate, 1) = "%" Then
      Validate = Trim(Mid$(Validate, 1, Validate.Length - 1))
    End If

    If Right$(Validate, 1) = "|" Then
      Validate = Trim(Mid$(Validate, 1, Validate.Length - 1))
    End If

    If Mid$(Validate, 1, 5) = "fehlt" Then
      Validate = ""
    End If

    Dim n As Integer
    n = Validate.IndexOf(_Sender.EPSCalcParam.sDruWaehrung)

    If n > 0 Then
      Validate = Trim(Mid$(Validate, 1, n - 1))
    End If

  End Function

  ''' <summary>
  ''' For each group defined for this row and column, this resolves a range name and records the
  ''' cell under that name in the XLBook. A new name gets a single-cell range. When the existing
  ''' range ends on the previous row, it is extended downward; otherwise the name is rebuilt as a
  ''' union. Example: a range over rows 3–4 grows to 3–5 for row 5, while row 8 is added as a
  ''' separate union member.
  ''' </summary>
  Private Sub SaveNamedRange(AFlexCalcGrid As FlexCalcGrid, lRow As Integer, lCol As Integer)

    Dim lRowData As clsDText
    lRowData = CType(AFlexCalcGrid.Rows(lRow).UserData, clsDText)

    Dim sRowData As String
    sRowData = String.Empty

    If Not IsNothing(lRowData) Then
      sRowData = lRowData.DInfo
    End If

    Dim sFieldData As String
    sFieldData = CStr(AFlexCalcGrid.GetUserData(0, lCol))

    If Not String.IsNullOrEmpty(sFieldData) Then

      Dim groupDefinitionItems As List(Of clsGroupDefinitionItem)
      Dim colDefisnitionItem As New clsColumnDataInfo(sFieldData)
      groupDefinitionItems = colDefisnitionItem.GetGroupDefinitionItemsForRowData(sRowData)

      For Each groupItem In groupDefinitionItems

        Dim loesterName As String
        loesterName = ResolveRangeName(AFlexCalcGrid, groupItem, lRow, lCol)

        If Not String.IsNullOrEmpty(loesterName) Then

          Dim rng As C1.C1Excel.XLNamedRange

          rng = AFlexCalcGrid.XLBook.NamedRanges(loesterName)

          If IsNothing(rng) Then

            rng = AFlexCalcGrid.XLBook.NamedRanges.Add(loesterName, New XLCellRange(lRow, lRow, lCol, lCol))

          Else

            If rng.CellRange.RowTo + 1 = lRow Then

              rng.CellRange.RowTo = lRow

            Else

              ' The array holds one more element than the existing ranges, leaving room for the
              ' new cell.
              Dim ranges(rng.CellRanges.Count) As XLCellRange
              For idx As Integer = 0 To rng.CellRanges.Count - 1
                ranges(idx) = rng.CellRanges(idx)
                ranges(idx).RangeType = XLRangeType.Normal
              Next
              ranges(rng.CellRanges.Count) = New XLCellRange(lRow, lRow, lCol, lCol)
              ranges(rng.CellRanges.Count).RangeType = XLRangeType.Union
              ' The name is removed and added again because the list of ranges is built anew here.
              AFlexCalcGrid.XLBook.NamedRanges.Remove(loesterName)
              AFlexCalcGrid.XLBook.NamedRanges.Add(loesterName, ranges)
              rng = AFlexCalcGrid.XLBook.NamedRanges(loesterName)
            End If

          End If

        End If
      Next

    End If

  End Sub

  ''' <summary>
  ''' Shares the lazily created resolver with ResolveFormel.
  ''' </summary>
  Private Function ResolveRangeName(AFlexCalcGrid As FlexCalcGrid, AGroupDefinitionItem As clsGroupDefinitionItem, lRow As Integer, lCol As Integer) As String

    If IsNothing(_TemplateResolver) Then
      _TemplateResolver = New clsFormelTemplateResolver(AFlexCalcGrid, _Sender.EPSCalcParam)
    End If
    Return _TemplateResolver.ResolveGroup(AGroupDefinitionItem, lRow, lCol)

  End Function


  ''' <summary>
  ''' Styles the cell through AssignCellStyle, highlights cheapest and most expensive prices, writes
  ''' the validated text, then adds named ranges, the formula and the lock state. Highlight styles
  ''' are assigned after AssignCellStyle and so replace its cell style. sText is a ByVal copy here,
  ''' so changes made by AssignCellStyle stay local and do not reach the field.
  ''' </summary>
  Private Sub WriteTextToCell(AFlexCalcGrid As FlexCalcGrid, ByVal sText As String, ByVal lRow As Integer, ByVal lCol As Integer)

    ' AFlexCalcGrid(lRow, lCol) hat der Wert schon, nur wir benutzen sText für die
    ' Insertion in die Zelle, und dann müssen wir wissen welche Zelle gemeint ist.


    Dim cellStyleNormal As CellStyle
    cellStyleNormal = AFlexCalcGrid.Styles("Normal")
    If IsNothing(cellStyleNormal) Then
      cellStyleNormal = AFlexCalcGrid.Styles.Add("Normal")
      cellStyleNormal.Font = New Font(_Sender.EPSCalcParam.sFont, _Sender.EPSCalcParam.sgFontSize, FontStyle.Regular)
      cellStyleNormal.BackColor = Color.White
      cellStyleNormal.ForeColor = Color.Black
    End If


    AssignCellStyle(AFlexCalcGrid, cellStyleNormal, sText, lRow, lCol)

    lColBilligst = 0
    lColTeuerst = 0
    lColBilligst2 = 0
    lColTeuerst2 = 0

    ' A "**" prefix or a "€ *" or "R *" suffix marks the current cell as cheapest.
    If Left$(sText, 2) = "**" Or Right$(sText, 3) = "€ *" Or Right$(sText, 3) = "R *" Then
      lColBilligst = lCol
    End If

    ' A leading space before "**" points at a neighbour column. In vertical layout that is column
    ' 2. Example without bZus and without an "H" row marker: text " ** 5,00" in column 9, whose
    ' left neighbour is named "F2", highlights column 8, and also column 10 when bZuProzAusblenden
    ' is set.
    If Left$(sText, 3) = " **" Then  '  siehe unter "mit "

      If _Sender.EPSCalcParam.bVertikal <> 0 Then

        lColBilligst = 2

      Else

        ' bZus or an "H" marker on the row's column 1 moves the main highlight to the right
        ' neighbour and the optional second one to the left.
        If (Not (_Sender.EPSCalcParam.bZus Or _
               (GetUserDataExtra(AFlexCalcGrid, lRow, 1) = "H"))) <> 0 Then

          If Left$(AFlexCalcGrid.Cols(lCol - 1).Name, 1) = "F" Then
            lColBilligst = lCol - 1
          End If

          If _Sender.EPSCalcParam.bZuProzAusblenden Then
            lColBilligst2 = lCol + 1
          End If

        Else

          ' zu spaltekonten.  Wenn zusatzangebot kostet für eAnbieter, sind die werten in H.
          lColBilligst = lCol + 1
          If _Sender.EPSCalcParam.bZuProzAusblenden Then
            If Left$(AFlexCalcGrid.Cols(lCol - 1).Name, 1) = "F" Then
              lColBilligst2 = lCol - 1
            End If
          End If

        End If

      End If

    End If

    If Left$(sText, 2) = ">>" Or Right$(sText, 3) = "€ >" Or Right$(sText, 3) = "R >" Then
      lColTeuerst = lCol
    End If

    ' Same rule as for the cheapest price, except that the left neighbour is taken without
    ' checking for an "F" name.
    If Left$(sText, 3) = " >>" Then

      If _Sender.EPSCalcParam.bVertikal <> 0 Then

        lColTeuerst = 2

      Else

        If (Not (_Sender.EPSCalcParam.bZus Or _
               (GetUserDataExtra(AFlexCalcGrid, lRow, 1) = "H"))) <> 0 Then

          lColTeuerst = lCol - 1

          If _
            _Sender.EPSCalcParam.bZuProzAusblenden Then lColTeuerst2 = lCol + 1

        Else

          lColTeuerst = lCol + 1

          If _
            _Sender.EPSCalcParam.bZuProzAusblenden Then lColTeuerst2 = lCol - 1

        End If

      End If

    End If

    ' bei 5 spalt hier färben:
    If (Left$(sText, 2) = "> ") And _Sender.EPSCalcParam.bAusreis Then

      Dim cellStyleOutPrice As CellStyle
      cellStyleOutPrice = AFlexCalcGrid.Styles("OutPrice")
      If IsNothing(cellStyleOutPrice) Then
        cellStyleOutPrice = AFlexCalcGrid.Styles.Add("OutPrice")
        ' OutPrice and the price styles below get their colours only when first created, so later
        ' colour changes in the parameters do not reach styles that already exist.
        cellStyleOutPrice.BackColor = ColorTranslator.FromOle(&H80000016)
      End If

      Dim rn As CellRange = AFlexCalcGrid.GetCellRange(lRow, lCol)
      rn.Style = cellStyleOutPrice

      ' In non-compact mode the "> " prefix is cut off and the shortened text written; the final
      ' write below replaces it with the validated text.
      If (Not _Sender.EPSCalcParam.bKompakt) <> 0 Then
        sText = Mid$(sText, 3)
        AFlexCalcGrid(lRow, lCol) = sText
      End If

    End If

    If lColBilligst > 0 Then

      Dim cellStyleCheapPrice1 As CellStyle = AFlexCalcGrid.Styles("CheapPrice1")
      If IsNothing(cellStyleCheapPrice1) Then
        cellStyleCheapPrice1 = AFlexCalcGrid.Styles.Add("CheapPrice1")
        cellStyleCheapPrice1.BackColor = ColorTranslator.FromOle(_Sender.EPSCalcParam.lColorBill)
        cellStyleCheapPrice1.Font = New Font(cellStyleNormal.Font.Name, cellStyleNormal.Font.Size, FontStyle.Bold)
      End If

      Dim rn As CellRange = AFlexCalcGrid.GetCellRange(lRow, lColBilligst)
      rn.Style = cellStyleCheapPrice1

    End If

    If lColBilligst2 > 0 Then

      Dim cellStyleCheapPrice2 As CellStyle = AFlexCalcGrid.Styles("CheapPrice2")
      If IsNothing(cellStyleCheapPrice2) Then
        cellStyleCheapPrice2 = AFlexCalcGrid.Styles.Add("CheapPrice2")
        cellStyleCheapPrice2.BackColor = ColorTranslator.FromOle(_Sender.EPSCalcParam.lColorBill)
        cellStyleCheapPrice2.Font = New Font(cellStyleNormal.Font.Name, cellStyleNormal.Font.Size, FontStyle.Bold)
      End If

      Dim rn As CellRange = AFlexCalcGrid.GetCellRange(lRow, lColBilligst2)
      rn.Style = cellStyleCheapPrice2

    End If

    If lColTeuerst > 0 Then

      Dim cellStyleHighPrice1 As CellStyle = AFlexCalcGrid.Styles("HighPrice1")
      If IsNothing(cellStyleHighPrice1) Then
        cellStyleHighPrice1 = AFlexCalcGrid.Styles.Add("HighPrice1")
        cellStyleHighPrice1.BackColor = ColorTranslator.FromOle(_Sender.EPSCalcParam.lColorTeu)
      End If

      Dim rn As CellRange = AFlexCalcGrid.GetCellRange(lRow, lColTeuerst)
      rn.Style = cellStyleHighPrice1

    End If

    If lColTeuerst2 > 0 Then

      Dim cellStyleHighPrice2 As CellStyle = AFlexCalcGrid.Styles("HighPrice2")
      If IsNothing(cellStyleHighPrice2) Then
        cellStyleHighPrice2 = AFlexCalcGrid.Styles.Add("HighPrice2")
        cellStyleHighPrice2.BackColor = ColorTranslator.FromOle(_Sender.EPSCalcParam.lColorTeu)
      End If

      Dim rn As CellRange = AFlexCalcGrid.GetCellRange(lRow, lColTeuerst2)
      rn.Style = cellStyleHighPrice2

    End If

    ' nLvDruck uses for the Kopiervorlage Lageplan.
    If _
      _Sender.EPSCalcParam.nLvDruck = 1 AndAlso (sColKey = "F1" Or sColKey = "F3") AndAlso ToVal(sText) = 0# AndAlso _
      _Sender.EPSCalcParam.dLvGP = 0.0# AndAlso InStr(sText, "¯¯¯¯¯¯¯") = 0 Then
      AFlexCalcGrid(lRow, lCol) = ""
    Else

      sText = Validate(sText)
      AFlexCalcGrid(lRow, lCol) = sText

    End If

    ' These run after the final text is written, so SaveFormel sees the written value when
    ' deciding whether to overwrite it.
    SaveNamedRange(AFlexCalcGrid, lRow, lCol)

    SaveFormel(AFlexCalcGrid, lRow, lCol)

    SaveLockedState(AFlexCalcGrid, lRow, lCol)

  End Sub

  ''' <summary>
  ''' Handles a trailing marker character: "*" styles the whole row as a bold, underlined
  ''' subheading, "#" makes the whole row bold, and "@" in column 2 opens a long-text block at the
  ''' previous row. The marker is removed from sText, which is passed ByRef. An unmarked column-2
  ''' cell closes an open block at the current row. Column-1 text is then prefixed with "'".
  ''' </summary>
  Private Sub AssignCellStyleForColumn_0To2(AFlexCalcGrid As FlexCalcGrid, _
                                             ACellStyleNormal As CellStyle, _
                                             ByRef sText As String, _
                                             lRow As Integer, _
                                             lCol As Integer)

    Dim cellStyleNew As CellStyle

    If sText <> "" AndAlso InStr("*#@", Right(sText, 1)) > 0 Then

      Select Case Right$(sText, 1)

        Case "*"
          'Kennzeichnung Zwischenüberschrift
          cellStyleNew = AFlexCalcGrid.Styles("Bkdn")
          If IsNothing(cellStyleNew) Then
            cellStyleNew = AFlexCalcGrid.Styles.Add("Bkdn",
                                                    ACellStyleNormal)
          End If

          ' Font and colour are assigned on every call, so the shared Bkdn and Bold styles always
          ' follow the current parameters.
          cellStyleNew.Font = New Font(ACellStyleNormal.Font.Name,
                                       ACellStyleNormal.Font.Size,
                                       FontStyle.Bold Or FontStyle.Underline)
          cellStyleNew.BackColor = ColorTranslator.FromOle(_Sender.EPSCalcParam.lColorHier)

          Dim rn As CellRange = AFlexCalcGrid.GetCellRange(lRow, 1,
                                                           lRow, AFlexCalcGrid.Cols.Count - 1)
          rn.Style = cellStyleNew

        Case "#"
          cellStyleNew = AFlexCalcGrid.Styles("Bold")
          If IsNothing(cellStyleNew) Then
            cellStyleNew = AFlexCalcGrid.Styles.Add("Bold",
                                                    ACellStyleNormal)
          End If
          cellStyleNew.Font = New Font(ACellStyleNormal.Font.Name,
                                       ACellStyleNormal.Font.Size,
                                       FontStyle.Bold)
          cellStyleNew.BackColor = ColorTranslator.FromOle(_Sender.EPSCalcParam.lColorHier)

          Dim rn As CellRange = AFlexCalcGrid.GetCellRange(lRow, 1,
                                                           lRow, AFlexCalcGrid.Cols.Count - 1)
          rn.Style = cellStyleNew

        Case "@"
          'Begin border of the LangText.
          If lCol = 2 And lRowBeginBorder = 0 Then
            lRowBeginBorder = lRow - 1
            lRowEndBorder = 0
          End If

        Case Else
          Dim rn As CellRange = AFlexCalcGrid.GetCellRange(lRow, 1, lRow, AFlexCalcGrid.Cols.Count - 1)
          rn.Style = ACellStyleNormal

      End Select

      If Len(sText) > 1 Then
        sText = Mid$(sText, 1, Len(sText) - 1)
      Else
        sText = ""
      End If

    Else
      'End border of the LangText.
      If lCol = 2 And lRowBeginBorder > 0 Then
        lRowEndBorder = lRow
      End If

      Dim rn As CellRange = AFlexCalcGrid.GetCellRange(lRow, lCol, lRow, lCol)
      rn.Style = ACellStyleNormal

    End If

    If lCol = 1 Then
      sText = "'" & sText
    End If


    Dim lRowData As clsDText
    lRowData = CType(AFlexCalcGrid.Rows(lRow).UserData, clsDText)

    Dim sRowData As String
    sRowData = String.Empty

    If Not IsNothing(lRowData) Then
      sRowData = lRowData.DInfo
    End If

    ' Rows whose DInfo contains "|LT|" and that have text start at a height of 1200 twips with a
    ' wrapping Description style across the whole row.
    If InStr(sRowData, "|LT|") > 0 AndAlso sText <> "" Then

      AFlexCalcGrid.Rows(lRow).Height = C1XLBook.TwipsToPixels(1200)

      Dim cellStyleDescription As CellStyle = AFlexCalcGrid.Styles("Description")
      If IsNothing(cellStyleDescription) Then
        cellStyleDescription = AFlexCalcGrid.Styles.Add("Description", ACellStyleNormal)
      End If
      cellStyleDescription.WordWrap = True

      Dim rn As CellRange = AFlexCalcGrid.GetCellRange(lRow, 1, lRow, AFlexCalcGrid.Cols.Count - 1)
      rn.Style = cellStyleDescription

      If UCase(sColKey) = "KURZTEXT" Then

        sText = ErsetzLangtextChars(sText, nAnzZl)

        ' Each estimated line adds 12 × 20 twips once there are more than 5 lines, capped at 100
        ' lines. Example: 8 lines give 1920 twips; 5 or fewer keep 1200.
        If nAnzZl > 5 Then

          If nAnzZl > 100 Then
            nAnzZl = 100
          End If

          AFlexCalcGrid.Rows(lRow).Height = C1XLBook.TwipsToPixels(12 * 20 * nAnzZl)

        End If

      End If

    End If

  End Sub

  ''' <summary>
  ''' Makes the whole row bold, records the row if it is a gross or VAT row, and marks column 1 with
  ''' "H". For net or gross sums the previous row is marked too, and bTake4Zus is switched on so
  ''' that following rows are also marked.
  ''' </summary>
  Private Sub AssignCellStyleForRow_Summe(AFlexCalcGrid As FlexCalcGrid, _
                                           ACellStyleNormal As CellStyle, _
                                           ByVal sText As String, _
                                           ByVal lRow As Integer)

    Dim cellStyleSum As CellStyle = AFlexCalcGrid.Styles("RowSumBold")
    If IsNothing(cellStyleSum) Then
      cellStyleSum = AFlexCalcGrid.Styles.Add("RowSumBold", ACellStyleNormal)
      cellStyleSum.Font = New Font(ACellStyleNormal.Font.Name, ACellStyleNormal.Font.Size, FontStyle.Bold)
    End If

    Dim rn As CellRange = AFlexCalcGrid.GetCellRange(lRow, 1, lRow, AFlexCalcGrid.Cols.Count - 1)
    rn.Style = cellStyleSum

    If _
      InStr(sText, sSummen_brutto) > 0 Or Left$(sText, Len(sMwst)) = sMwst Then
      lRowbrutto = lRow
    End If

    SetUserDataExtra(AFlexCalcGrid, lRow, 1, "H")  'Notiz Initialer

    If _
      InStr(sText, sSummen_netto) > 0 Or InStr(sText, sSummen_brutto) > 0 Then
      SetUserDataExtra(AFlexCalcGrid, lRow - 1, 1, "H")  'Notiz Initialer
      bTake4Zus = True
    End If

  End Sub

  ''' <summary>
  ''' The sum and surcharge checks run for every column, so a label found in any cell styles the
  ''' whole row. When both match, the surcharge check runs second and its style and marker changes
  ''' win. Columns 1 and 2, then bidder columns, then columns 3 to 6 are styled by their own
  ''' helpers.
  ''' </summary>
  Private Sub AssignCellStyle(AFlexCalcGrid As FlexCalcGrid,
                               ACellStyleNormal As CellStyle,
                               ByRef sText As String, lRow As Integer, lCol As Integer)

    If InStr(sText, sSummen_netto) > 0 Or InStr(sText,
                                                sSummen_brutto) > 0 Or InStr(sText,
                                                                             sSumme) > 0 Then
      AssignCellStyleForRow_Summe(AFlexCalcGrid, ACellStyleNormal, sText, lRow)
    End If

    If InStr(sText, sInklProz) > 0 Then
      AssignCellStyleForRow_Zuschlag(AFlexCalcGrid, ACellStyleNormal, sText, lRow)
    End If

    If lCol < 3 Then
      AssignCellStyleForColumn_0To2(AFlexCalcGrid, ACellStyleNormal, sText, lRow, lCol)

    ElseIf IsBidderColumn(lCol) Then
      AssignCellStyleforColumn_Bidder(AFlexCalcGrid, ACellStyleNormal, lRow, lCol)

    Else

      Select Case lCol

        Case 3 To 6
          AssignCellStyleforColumn_3To6(AFlexCalcGrid, ACellStyleNormal, lRow, lCol)

      End Select

    End If

  End Sub

  ''' <summary>
  ''' The five Mod tests cover every remainder of 5, so every column above 6 counts as a bidder
  ''' column. Example: column 12 matches (12-7) Mod 5 = 0, and column 13 matches (13-8) Mod 5 = 0.
  ''' </summary>
  Private Function IsBidderColumn(ACol As Integer) As Boolean

    If _
      ACol > 6 _
      AndAlso ((ACol - 7) Mod 5 = 0 _
                    Or (ACol - 8) Mod 5 = 0 _
                    Or (ACol - 9) Mod 5 = 0 _
                    Or (ACol - 10) Mod 5 = 0 _
                    Or (ACol - 11) Mod 5 = 0) Then
      'Part of the Column A,B,C,D,E

      Return True

    Else

      Return False

    End If

  End Function

  ''' <summary>
  ''' A cell without a style gets a style named after the column's Fieldname, based on Normal. A
  ''' cell that already has one, such as "LineRight" from MakeVerticalBorders, gets a combined style
  ''' "&lt;Fieldname&gt; &lt;style name&gt;" based on it, so borders and colours are kept while
  ''' alignment and format are added. Alignment and format are reassigned on every call. With an
  ''' empty column definition and no style, Nothing is passed to SetCellStyle.
  ''' </summary>
  Private Sub AssignCellStyleforColumn_Bidder(AFlexCalcGrid As FlexCalcGrid, _
                                               ACellStyleNormal As CellStyle, _
                                               ARow As Integer, ACol As Integer)
    Dim sFieldData As String
    Dim cellStyleNew As CellStyle
    Dim formatedCellStyle As CellStyle
    cellStyleNew = AFlexCalcGrid.GetCellStyle(ARow, ACol)
    sFieldData = CStr(AFlexCalcGrid.GetUserData(0, ACol))

    'Hier werden alle anderen Spalten abgehandelt, welches vom Grid nicht abgedeckt werden
    ' z.B. Spalten A - E  oder F1 - Fn

    If IsNothing(cellStyleNew) Then

      If Not String.IsNullOrEmpty(sFieldData) Then

        Dim colDefisnitionItem As New clsColumnDataInfo(sFieldData)
        cellStyleNew = AFlexCalcGrid.Styles(colDefisnitionItem.Fieldname)

        If IsNothing(cellStyleNew) Then
          cellStyleNew = AFlexCalcGrid.Styles.Add(colDefisnitionItem.Fieldname,
                                                  ACellStyleNormal)
        End If

        cellStyleNew.TextAlign = colDefisnitionItem.ColAlignment
        cellStyleNew.Format = colDefisnitionItem.ColFormat

      End If

    Else

      If Not String.IsNullOrEmpty(sFieldData) Then

        Dim colDefisnitionItem As New clsColumnDataInfo(sFieldData)

        formatedCellStyle = AFlexCalcGrid.Styles(
          String.Format("{0} {1}", colDefisnitionItem.Fieldname, cellStyleNew.Name))

        If IsNothing(formatedCellStyle) Then
          formatedCellStyle = AFlexCalcGrid.Styles.Add(
            String.Format("{0} {1}", colDefisnitionItem.Fieldname, cellStyleNew.Name),
            cellStyleNew)
        End If

        cellStyleNew = formatedCellStyle

        cellStyleNew.TextAlign = colDefisnitionItem.ColAlignment
        cellStyleNew.Format = colDefisnitionItem.ColFormat

      End If

    End If

    AFlexCalcGrid.SetCellStyle(ARow, ACol, cellStyleNew)

  End Sub

  ''' <summary>
  ''' Follows the same rules as the bidder columns. In addition, column 6 gets a flat vertical
  ''' border, but only on the combined-style path, that is, when the cell already had a style.
  ''' </summary>
  Private Sub AssignCellStyleforColumn_3To6(AFlexCalcGrid As FlexCalcGrid, _
                                             ACellStyleNormal As CellStyle, _
                                             ARow As Integer, ACol As Integer)
    Dim sFieldData As String
    Dim cellStyleNew As CellStyle
    Dim formatedCellStyle As CellStyle
    cellStyleNew = AFlexCalcGrid.GetCellStyle(ARow, ACol)
    sFieldData = CStr(AFlexCalcGrid.GetUserData(0, ACol))

    'Hier werden alle anderen Spalten abgehandelt, welches vom Grid nicht abgedeckt werden
    ' z.B. Spalten A - E  oder F1 - Fn

    If IsNothing(cellStyleNew) Then

      If Not String.IsNullOrEmpty(sFieldData) Then

        Dim colDefisnitionItem As New clsColumnDataInfo(sFieldData)
        cellStyleNew = AFlexCalcGrid.Styles(colDefisnitionItem.Fieldname)

        If IsNothing(cellStyleNew) Then
          cellStyleNew = AFlexCalcGrid.Styles.Add(colDefisnitionItem.Fieldname,
                                                  ACellStyleNormal)
        End If

        cellStyleNew.TextAlign = colDefisnitionItem.ColAlignment
        cellStyleNew.Format = colDefisnitionItem.ColFormat

      End If

    Else

      If Not String.IsNullOrEmpty(sFieldData) Then

        Dim colDefisnitionItem As New clsColumnDataInfo(sFieldData)

        formatedCellStyle = AFlexCalcGrid.Styles(
          String.Format("{0} {1}", colDefisnitionItem.Fieldname, cellStyleNew.Name))

        If IsNothing(formatedCellStyle) Then
          formatedCellStyle = AFlexCalcGrid.Styles.Add(
            String.Format("{0} {1}", colDefisnitionItem.Fieldname, cellStyleNew.Name),
            cellStyleNew)
        End If

        cellStyleNew = formatedCellStyle

        cellStyleNew.TextAlign = colDefisnitionItem.ColAlignment
        cellStyleNew.Format = colDefisnitionItem.ColFormat

        If ACol = 6 Then

          cellStyleNew.Border.Style = BorderStyleEnum.Flat
          cellStyleNew.Border.Direction = BorderDirEnum.Vertical

        End If

      End If

    End If

    AFlexCalcGrid.SetCellStyle(ARow, ACol, cellStyleNew)

  End Sub

  ''' <summary>
  ''' Makes the whole row bold with its own style and records a gross or VAT row. It marks this
  ''' row's column 1 with "H" and clears the marker on the previous row, where the sum-row rule
  ''' would set it.
  ''' </summary>
  Private Sub AssignCellStyleForRow_Zuschlag(AFlexCalcGrid As FlexCalcGrid, _
                                              ACellStyleNormal As CellStyle, _
                                              ByVal sText As String, _
                                              ByVal lRow As Integer)

    Dim cellStyleSum As CellStyle = AFlexCalcGrid.Styles("RowZuSumBold")
    If IsNothing(cellStyleSum) Then
      cellStyleSum = AFlexCalcGrid.Styles.Add("RowZuSumBold", ACellStyleNormal)
      cellStyleSum.Font = New Font(ACellStyleNormal.Font.Name, ACellStyleNormal.Font.Size, FontStyle.Bold)
    End If

    Dim rn As CellRange = AFlexCalcGrid.GetCellRange(lRow, 1, lRow, AFlexCalcGrid.Cols.Count - 1)
    rn.Style = cellStyleSum

    If _
      InStr(sText, sSummen_brutto) > 0 Or Left$(sText, Len(sMwst)) = sMwst Then
      lRowbrutto = lRow
    End If

    SetUserDataExtra(AFlexCalcGrid, lRow, 1, "H")  'Notiz Initialer
    SetUserDataExtra(AFlexCalcGrid, lRow - 1, 1, "")


  End Sub

  ''' <summary>
  ''' True only when the name starts with "QTY" in any letter case; "XQTY" gives InStr 2 and returns
  ''' False.
  ''' </summary>
  Private Function IsBidderQtyColumn(sColKey As String) As Boolean

    Return InStr(sColKey.ToUpper, "QTY") = 1

  End Function

  ''' <summary>
  ''' Returns the field's text, or an empty string. NachtragKz is turned into "X" for a positive
  ''' integer and into "" otherwise; for example "3" gives "X" and "0" gives "". The key comparison
  ''' here is case-sensitive.
  ''' </summary>
  Private Function GetDataFromRecord(ARecord As Hashtable, AKey As String) As String

    GetDataFromRecord = String.Empty

    Dim sRecordValue As String = ARecord.Item(AKey.ToUpper).ToString

    If Not String.IsNullOrEmpty(sRecordValue) Then
      GetDataFromRecord = sRecordValue
    Else
      GetDataFromRecord = String.Empty
    End If

    If AKey = "NachtragKz" Then
      GetDataFromRecord = CStr(IIf((GetDataFromRecord <> "" AndAlso CInt(GetDataFromRecord) > 0), "X", ""))
    End If

  End Function

  ''' <summary>
  ''' Only QTY columns yield a value. The number after the first "_" indexes the sender's bidder
  ''' list; for example "QTY_2" selects Bidders(2). The quantity is taken from the row's clsDText
  ''' entry with that bidder id, and only when exactly one entry matches. An index outside the list
  ''' gives an empty string, and the key must carry a numeric suffix after "_".
  ''' </summary>
  Private Function GetDataFromDTextField(ADText As clsDText, AKey As String) As String

    GetDataFromDTextField = String.Empty

    If IsBidderQtyColumn(AKey) Then

      If Not IsNothing(ADText) Then

        Dim nIndex As Integer = CInt(Mid$(AKey, InStr(AKey, "_") + 1))
        If nIndex > -1 AndAlso nIndex < _Sender.EPSCalcParam.Bidders.Count Then

          Dim nBieterId As Integer = CInt(_Sender.EPSCalcParam.Bidders(nIndex).lBieterId)
          Dim bieterMngItemList = From Item As clsBidderItem In ADText.Bidders
                                  Where Item.lBieterId = nBieterId
          If bieterMngItemList.Count = 1 Then

            GetDataFromDTextField = bieterMngItemList(0).BieterMenge.ToString

          End If
        End If

      End If

    End If

  End Function

  ''' <summary>
  ''' Cells are locked by default. When editing is allowed, a fresh clsFlexCalcGridProps decides
  ''' through CheckEditAllowed, and a Cancel result of True keeps the cell locked.
  ''' </summary>
  Private Sub SaveLockedState(AFlexCalcGrid As FlexCalcGrid, lRow As Integer, lCol As Integer)

    Dim bLockedState As Boolean
    bLockedState = True

    If _Sender.EPSCalcParam.bAllowEditing Then

      Dim aEvtArgs As New C1.Win.C1FlexGrid.RowColEventArgs(lRow, lCol)

      Dim editChecker As New clsFlexCalcGridProps(AFlexCalcGrid)
      editChecker.CheckEditAllowed(aEvtArgs)

      bLockedState = aEvtArgs.Cancel

    End If

    AFlexCalcGrid.CellLocked(lRow, lCol) = bLockedState

  End Sub

  ''' <summary>
  ''' Returns the Data of the cell's clsCellUserData as a string, or an empty string when the cell
  ''' has none.
  ''' </summary>
  Private Function GetUserDataExtra(AFlexCalcGrid As FlexCalcGrid, ARow As Integer,
                                    ACol As Integer) As String
    GetUserDataExtra = String.Empty
    Dim oCellUserData As clsCellUserData = CType(AFlexCalcGrid.GetUserData(ARow, ACol), clsCellUserData)
    If Not IsNothing(oCellUserData) Then
      GetUserDataExtra = CStr(oCellUserData.Data)
    End If
  End Function
  ''' <summary>
  ''' When the cell has no clsCellUserData yet, Formula is set to "" and the user data read again.
  ''' The object read again is used without a further check, so this relies on that assignment
  ''' attaching one.
  ''' </summary>
  Private Sub SetUserDataExtra(AFlexCalcGrid As FlexCalcGrid, ARow As Integer,
                               ACol As Integer, AValue As Object)

    Dim oCellUserData As clsCellUserData = CType(AFlexCalcGrid.GetUserData(ARow, ACol), clsCellUserData)

    If IsNothing(oCellUserData) Then
      AFlexCalcGrid.Formula(ARow, ACol) = ""
      oCellUserData = CType(AFlexCalcGrid.GetUserData(ARow, ACol), clsCellUserData)
    End If

    oCellUserData.Data = AValue

  End Sub

#Region "Grid- und Zeilenstruktur"

  ''' <summary>
  ''' The values are single bits, but ShowBorderLines matches exact values only, and DoExecute
  ''' passes only None.
  ''' </summary>
  <Flags>
  Private Enum FlexGridBorderType As Integer
    None = 0
    Top = 1
    Right = 2
    Bottom = 4
    Left = 8
  End Enum


#End Region

End Class
