' Copies a worksheet into a FlexCalcGrid and writes the grid back into a workbook. LoadFromSheet
' sizes the grid to the sheet plus its fixed rows and columns, can fill the fixed headers with row
' numbers and column letters, then copies row, column and cell sizes, visibility, styles and
' values or formulas. SaveToBook writes the grid to the first sheet, going through row properties,
' column properties and then values. When the grid has a DataContext, it also adds a sheet of that
' object's readable properties. Two Hashtables cache style conversions: one for each direction,
' cleared at the start of each load or save.
Imports System.Drawing
Imports System.Windows.Forms
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid
Imports bp_Runtime

''' <summary>
''' Allows to read from and to write to C1Excel XLSheets
''' </summary>
Public Class FlexSheetReadWrite
#Region "Member"
    ''' <summary>
    ''' Cache of XLStyle to CellStyle, keyed by the Excel style object; LoadFromSheet replaces it
    ''' with an empty table on each load.
    ''' </summary>
    Private _Styles As Hashtable = New Hashtable
    ''' <summary>
    ''' Cache of CellStyle to XLStyle, keyed by the grid style object; SaveGridToSheet replaces it
    ''' on each save because every XLStyle is built for one particular book.
    ''' </summary>
    Private _FlexStyles As Hashtable = New Hashtable
    ''' <summary>
    ''' The grid that every load, save and style conversion in this class reads from or writes to.
    ''' </summary>
    Private _flex As FlexCalcGrid
#End Region

#Region "Inner TokenFunction Class"

    ''' <summary>
    ''' Formula pre-processor. Parse hands its input to DoParsing, which returns it unchanged, so
    ''' the result of Parse always equals the input.
    ''' </summary>
    Private Class ExpressionParser
        Public OnToken As TokenFunction

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Returns the expression exactly as given, because DoParsing returns its argument.
        ''' </summary>
        Public Function Parse(AExpression As String) As String
            Return DoParsing(AExpression)
        End Function

        Private Function DoParsing(AExpression As String) As String

            Return AExpression
        End Function

        ''' <summary>
        ''' Passes a token through OnToken when a delegate is assigned; otherwise returns the token
        ''' as it is.
        ''' </summary>
        Private Function ConvertToken(AToken As Object) As String
            If Not IsNothing(OnToken) Then
                Return OnToken(AToken)
            End If
            Return AToken
        End Function

    End Class

#End Region
    ''' <summary>
    ''' The grid is fixed for the life of the instance; every later call reads or writes this grid.
    ''' </summary>
    Public Sub New(AFlex As FlexCalcGrid)
        _flex = AFlex
    End Sub

    ''' <summary>
    ''' Delegate that allows to pre-process the formula expressions
    ''' </summary>
    ''' <param name="AToken"></param>
    ''' <returns></returns>
    Public Delegate Function TokenFunction(ByVal AToken As String) As String

    ''' <summary>
    ''' Reads the Sheet into the flexgrid
    ''' </summary>
    ''' <param name="sheet"></param>
    ''' <remarks></remarks>
    Public Sub LoadFromSheet(ByVal sheet As XLSheet, fixedCells As Boolean)
        ' The fixed (header) row and column counts are the offsets between sheet indexes and grid
        ' indexes: sheet row r goes to grid row r + nfrows.
        Dim nfrows As Integer = _flex.Rows.Fixed
        Dim nfcols As Integer = _flex.Cols.Fixed

        Try

            ' adjust size to fit new content
            _flex.Rows.Count = sheet.Rows.Count + nfrows
            ' Grid size is content plus headers. For example, a sheet of 10 rows and 5 columns in
            ' a grid with 1 fixed row and 1 fixed column gives 11 rows and 6 columns.
            _flex.Cols.Count = sheet.Columns.Count + nfcols

            'If exists fixedCells allocate "A", "B", 0, 1, 2
            If fixedCells AndAlso nfrows > 0 AndAlso nfcols > 0 Then

                'ausrichtung zentrieren
                _flex.Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter

                ' Writes row numbers into the fixed first column, starting at 1 for the first data
                ' row.
                For row As Integer = 1 To _flex.Rows.Count - 1

                    _flex(row, 0) = row
                Next
                For col As Integer = 1 To _flex.Cols.Count - 1
                    ' Column letter is counted from "A": grid column 1 gives "A" and column 3
                    ' gives "C".
                    Dim c As Char = ChrW(Asc("A") + col - 1)
                    Dim strCol As String = String.Format("{0}", c)
                    _flex(0, col) = strCol
                Next
            End If

            ' set default styles
            _flex.Font = sheet.Book.DefaultFont
            ' Sheet sizes are in twips and grid sizes are in pixels, so every size is converted on
            ' the way in.
            _flex.Rows.DefaultSize = C1XLBook.TwipsToPixels(sheet.DefaultRowHeight)
            _flex.Cols.DefaultSize = C1XLBook.TwipsToPixels(sheet.DefaultColumnWidth)

            ' convert rows, columns and cells
            _Styles = New Hashtable()

            ' convert rows

            For r As Integer = 0 To sheet.Rows.Count - 1

                ' Rows are converted before columns and before cells, so the cell styles set later
                ' are applied on top of the row and column styles.
                Dim row As Row = _flex.Rows(r + nfrows)
                Dim xlr As XLRow = sheet.Rows(r)

                ' Only non-negative heights are copied; for any other height the grid keeps its
                ' default row size.
                If xlr.Height >= 0 Then
                    row.Height = C1XLBook.TwipsToPixels(xlr.Height)
                End If
                row.Visible = xlr.Visible

                ' Returns Nothing for a row without a style, and in that case the grid row style
                ' is left untouched.
                Dim cellStyle As CellStyle = StyleFromExcel(_flex, xlr.Style)

                If cellStyle IsNot Nothing Then

                    row.Style = cellStyle

                End If
            Next

            ' convert columns
            For c As Integer = 0 To sheet.Columns.Count - 1

                ' Same offset as for rows: sheet column c goes to grid column c + nfcols.
                Dim col As Column = _flex.Cols(c + nfcols)
                Dim xlc As XLColumn = sheet.Columns(c)

                If xlc.Width >= 0 Then
                  col.Width = C1XLBook.TwipsToPixels(xlc.Width)
                End If

                col.Visible = xlc.Visible

                Dim cellStyle As CellStyle = StyleFromExcel(_flex, xlc.Style)

                If cellStyle IsNot Nothing Then
                    col.Style = cellStyle

                End If
            Next

            ' convert cells
            For r As Integer = 0 To sheet.Rows.Count - 1

                For c As Integer = 0 To sheet.Columns.Count - 1

                    ' A missing cell is written as an empty string, so old content at that grid
                    ' position is cleared.
                    Dim xlc As XLCell = sheet.GetCell(r, c)
                    If xlc Is Nothing Then
                        _flex(r + nfrows, c + nfcols) = String.Empty
                        Continue For
                    End If

                    ' Formulas take precedence over values. The formula is trimmed, and its
                    ' trimmed form is also stored back into the source cell.
                    If Not String.IsNullOrEmpty(xlc.Formula) Then

                        xlc.Formula = Trim(xlc.Formula)
                        ' Strips one leading "=" so that the next step adds exactly one. For
                        ' example, " =A1+B1" and "A1+B1" both end up in the grid as "=A1+B1".
                        If xlc.Formula(0) = "=" Then

                            xlc.Formula = Mid(xlc.Formula, 2)
                        End If

                        ' The grid holds a formula as text that starts with "="; DoSetValues
                        ' relies on this prefix when it writes formulas back.
                        _flex(r + nfrows, c + nfcols) = "=" & xlc.Formula
                    Else

                        ' Cells without a formula get their stored value as it is.
                        _flex(r + nfrows, c + nfcols) = xlc.Value
                    End If


                    ' Cell style is looked up through the same cache as row and column styles, so
                    ' equal XLStyle objects share one grid style.
                    Dim cellStyle As CellStyle = StyleFromExcel(_flex, xlc.Style)

                    If cellStyle IsNot Nothing Then
                        _flex.SetCellStyle(r + nfrows, c + nfcols, cellStyle)

                    End If

                Next
            Next
        Catch ex As Exception
            ' Any exception ends the whole conversion after showing its message; whatever was
            ' copied before that point stays in the grid.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Write the content of the FlexGrid to the Book (whole Book)
    ''' </summary>
    ''' <param name="ABook"></param>
    ''' <param name="AFixedCells"></param>
    Public Sub SaveToBook(ABook As C1XLBook, AFixedCells As Boolean, ALockSheets As Boolean)
        ' The grid always goes to the first sheet, so the book must already contain at least one
        ' sheet.
        SaveGridToSheet(ABook.Sheets(0), AFixedCells, ALockSheets)
        If (Not IsNothing(_flex.DataContext)) Then
            ' The property sheet is added only when the grid has a DataContext, and it is placed
            ' after the existing sheets.
            SaveDataContextToSheet(ABook.Sheets.Add(), AFixedCells, ALockSheets)
        End If
    End Sub

    ' create and cache a CellStyle for a given XLStyle
    Private Function StyleFromExcel(ByVal _flex As C1FlexGrid, ByVal style As XLStyle) As CellStyle
        ' sanity
        If style Is Nothing Then
            Return Nothing
        End If

        ' check cache

        If (_Styles.Contains(style)) Then
            ' Cache hit. The _flex parameter hides the field of the same name, and callers pass
            ' that field.
            Return TryCast(_Styles(style), CellStyle)
        End If

        ' create new style in grid
        Dim cs As CellStyle = _flex.Styles.Add(_Styles.Count.ToString())

        ' fill style from XLStyle
        If style.Font IsNot Nothing Then
            ' Each attribute is copied only when set: a Nothing font, or a Transparent colour,
            ' leaves the new grid style's default in place.
            cs.Font = style.Font
        End If
        If style.ForeColor <> Color.Transparent Then
            cs.ForeColor = style.ForeColor
        End If
        If style.BackColor <> Color.Transparent Then
            cs.BackColor = style.BackColor
        End If
        ' Only rotations of exactly 90 and 180 are mapped, to Up and Down; any other rotation
        ' keeps the default text direction.
        If style.Rotation = 90 Then
            cs.TextDirection = TextDirectionEnum.Up
        End If

        If style.Rotation = 180 Then
            cs.TextDirection = TextDirectionEnum.Down
        End If
        ' Excel number formats are converted to .NET format strings; a Nothing or empty format
        ' leaves the grid style without one.
        If (style.Format IsNot Nothing) Then
            If style.Format.Length > 0 Then
                cs.Format = XLStyle.FormatXLToDotNet(style.Format)

            End If
        End If

        ' Every horizontal case copies WordWrap and maps Top and Center directly, with any other
        ' vertical value treated as Bottom. Horizontal values other than Center, Right and Left
        ' map to the General alignments.
        Select Case (style.AlignHorz)
            Case XLAlignHorzEnum.Center
                cs.WordWrap = style.WordWrap

                Select Case (style.AlignVert)
                    Case XLAlignVertEnum.Top
                        cs.TextAlign = TextAlignEnum.CenterTop
                        Exit Select
                    Case XLAlignVertEnum.Center
                        cs.TextAlign = TextAlignEnum.CenterCenter
                        Exit Select
                    Case Else
                        cs.TextAlign = TextAlignEnum.CenterBottom
                        Exit Select
                End Select
                Exit Select
            Case XLAlignHorzEnum.Right
                cs.WordWrap = style.WordWrap

                Select Case (style.AlignVert)
                    Case XLAlignVertEnum.Top
                        cs.TextAlign = TextAlignEnum.RightTop
                        Exit Select
                    Case XLAlignVertEnum.Center
                        cs.TextAlign = TextAlignEnum.RightCenter
                        Exit Select
                    Case Else
                        cs.TextAlign = TextAlignEnum.RightBottom
                        Exit Select
                End Select
                Exit Select
            Case XLAlignHorzEnum.Left
                cs.WordWrap = style.WordWrap
                Select Case (style.AlignVert)
                    Case XLAlignVertEnum.Top
                        cs.TextAlign = TextAlignEnum.LeftTop
                        Exit Select
                    Case XLAlignVertEnum.Center
                        cs.TextAlign = TextAlignEnum.LeftCenter
                        Exit Select
                    Case Else
                        cs.TextAlign = TextAlignEnum.LeftBottom
                        Exit Select
                End Select
                Exit Select
            Case Else
                cs.WordWrap = style.WordWrap
                Select Case (style.AlignVert)
                    Case XLAlignVertEnum.Top
                        cs.TextAlign = TextAlignEnum.GeneralTop
                        Exit Select
                    Case XLAlignVertEnum.Center
                        cs.TextAlign = TextAlignEnum.GeneralCenter
                        Exit Select
                    Case Else
                        cs.TextAlign = TextAlignEnum.GeneralBottom
                        Exit Select
                End Select
                Exit Select
        End Select

        ' save and return new style
        _Styles.Add(style, cs)
        ' The new style is cached under the XLStyle object before it is returned. Grid style names
        ' come from the cache count, so the first new style after a reset is "0", the next "1",
        ' and so on.
        Return cs
    End Function

    ' create and cache a XLStyle for a given CellStyle '
    Private Function StyleFromFlex(ByVal sheet As XLSheet, ByVal style As CellStyle) As XLStyle
        ' sanity
        If style Is Nothing Then
            Return Nothing
        End If

        ' check cache

        If (_FlexStyles.Contains(style)) Then
            ' A cache hit returns a clone, not the cached instance. A cache miss, further below,
            ' returns the same instance that was stored.
            Return TryCast(_FlexStyles(style), XLStyle).Clone()
        End If

        ' create new style
        Dim xs As New XLStyle(sheet.Book)

        ' fill style from CellStyle
        If style.Font IsNot Nothing Then
            ' Mirrors StyleFromExcel: Nothing fonts and Transparent colours are skipped, Up
            ' becomes rotation 90 and Down becomes 180.
            xs.Font = style.Font
        End If
        If style.ForeColor <> Color.Transparent Then
            xs.ForeColor = style.ForeColor
        End If
        If style.BackColor <> Color.Transparent Then
            xs.BackColor = style.BackColor
        End If
        If style.TextDirection = TextDirectionEnum.Up Then
            xs.Rotation = 90
        End If

        If style.TextDirection = TextDirectionEnum.Down Then
            xs.Rotation = 180
        End If
        If (style.Format IsNot Nothing) Then
            If style.Format.Length > 0 Then
                xs.Format = XLStyle.FormatDotNetToXL(style.Format)

            End If
        End If
        ' WordWrap is always copied, unlike in StyleFromExcel, where it is set only inside the
        ' alignment branches.
        xs.WordWrap = style.WordWrap

        ' Each of the twelve TextAlign values maps back to a horizontal and vertical pair. Any
        ' other value leaves the alignment of the new XLStyle at its default.
        Select Case style.TextAlign
            Case TextAlignEnum.LeftTop
                xs.AlignHorz = XLAlignHorzEnum.Left
                xs.AlignVert = XLAlignVertEnum.Top
                Exit Select
            Case TextAlignEnum.LeftCenter
                xs.AlignHorz = XLAlignHorzEnum.Left
                xs.AlignVert = XLAlignVertEnum.Center
                Exit Select
            Case TextAlignEnum.LeftBottom
                xs.AlignHorz = XLAlignHorzEnum.Left
                xs.AlignVert = XLAlignVertEnum.Bottom
                Exit Select
            Case TextAlignEnum.RightTop
                xs.AlignHorz = XLAlignHorzEnum.Right
                xs.AlignVert = XLAlignVertEnum.Top
                Exit Select
            Case TextAlignEnum.RightCenter
                xs.AlignHorz = XLAlignHorzEnum.Right
                xs.AlignVert = XLAlignVertEnum.Center
                Exit Select
            Case TextAlignEnum.RightBottom
                xs.AlignHorz = XLAlignHorzEnum.Right
                xs.AlignVert = XLAlignVertEnum.Bottom
                Exit Select
            Case TextAlignEnum.CenterTop
                xs.AlignHorz = XLAlignHorzEnum.Center
                xs.AlignVert = XLAlignVertEnum.Top
                Exit Select
            Case TextAlignEnum.CenterCenter
                xs.AlignHorz = XLAlignHorzEnum.Center
                xs.AlignVert = XLAlignVertEnum.Center
                Exit Select
            Case TextAlignEnum.CenterBottom
                xs.AlignHorz = XLAlignHorzEnum.Center
                xs.AlignVert = XLAlignVertEnum.Bottom
                Exit Select
            Case TextAlignEnum.GeneralTop
                xs.AlignHorz = XLAlignHorzEnum.General
                xs.AlignVert = XLAlignVertEnum.Top
                Exit Select
            Case TextAlignEnum.GeneralCenter
                xs.AlignHorz = XLAlignHorzEnum.General
                xs.AlignVert = XLAlignVertEnum.Center
                Exit Select
            Case TextAlignEnum.GeneralBottom
                xs.AlignHorz = XLAlignHorzEnum.General
                xs.AlignVert = XLAlignVertEnum.Bottom
                Exit Select
        End Select

        ' get border values
        GetBorderValuesFromFlex(style, xs)

        ' save and return new style
        _FlexStyles.Add(style, xs)
        ' The style is cached with its border settings, which GetBorderValuesFromFlex has just
        ' filled in.
        Return xs
    End Function
    '################## Dataset to Sheet ##################
    Private Sub SaveDataContextToSheet(ASheet As XLSheet, fixedCells As Boolean, ALockSheets As Boolean)
        ' The property sheet always gets this fixed name.
        ASheet.Name = "Eigenschaften"

        ' Starts at -1 so that the first readable property lands in sheet row 0.
        Dim nrows As Integer = -1
        Dim ncols As Integer
        ' set some book, sheet properties
        ASheet.Locked = ALockSheets
        Dim prop As System.Reflection.PropertyInfo
        For Each prop In _flex.DataContext.GetType().GetProperties()
            If (prop.CanRead) Then
                nrows += 1
                ncols = 0
                ASheet(nrows, ncols).Value = prop.Name
                ncols += 1
                ' Column 0 holds the property name and column 1 holds its current value read
                ' through reflection; properties that cannot be read are skipped.
                ASheet(nrows, ncols).Value = prop.GetValue(_flex.DataContext, Nothing)
                ' Each value cell gets a named range called after its property. For example, a
                ' readable property "Width" found third is named "Width" and points at row 2,
                ' column 1.
                ASheet.Book.NamedRanges.Add(prop.Name, ASheet, nrows, ncols)
            End If
        Next
    End Sub
    '################## FlexGrid to Sheet ##################
    Private ReadOnly Property frows(Optional fixedCells As Boolean = True) As Object
        Get
            ' With fixedCells True the offset is 0, so the fixed header rows are exported too.
            ' With False the export starts after the fixed rows. The Object result is converted to
            ' Integer where it is used.
            If fixedCells Then
                Return 0
            Else
                Return _flex.Rows.Fixed
            End If
        End Get
    End Property

    ''' <summary>
    ''' Column counterpart of frows: offset 0 when fixed cells are included, otherwise the grid's
    ''' fixed column count.
    ''' </summary>
    Private ReadOnly Property fcols(Optional fixedCells As Boolean = True) As Object
        Get
            If fixedCells Then
                Return 0
            Else
                Return _flex.Cols.Fixed
            End If
        End Get
    End Property
    ''' <summary>
    ''' Writes the grid into one sheet. Rows, then columns, then cell values use the same offsets,
    ''' so each value lands in the row and column whose size, visibility and style were set from the
    ''' same grid position.
    ''' </summary>
    Private Sub SaveGridToSheet(sheet As XLSheet, fixedCells As Boolean, ALockSheets As Boolean)
        ' reset flex styles cache
        _FlexStyles = New Hashtable()

        ' set some book, sheet properties
        sheet.Book.DefaultFont = _flex.Font
        ' Grid pixel sizes are converted back to twips for the sheet defaults.
        sheet.DefaultRowHeight = C1XLBook.PixelsToTwips(_flex.Rows.DefaultSize)
        sheet.DefaultColumnWidth = C1XLBook.PixelsToTwips(_flex.Cols.DefaultSize)
        sheet.Locked = ALockSheets

        ' set row properties
        DoSetRowProperties(sheet, frows(fixedCells))

        ' set column properties
        DoSetColumnProperties(sheet, fcols(fixedCells))

        ' set values
        DoSetValues(sheet, fixedCells)

        ' hide column for fixed cols
        If fixedCells Then
            ' When the fixed cells were exported, sheet column 0 holds the grid's fixed first
            ' column (the row numbers written by LoadFromSheet), so it is hidden. The header row
            ' stays visible.
            sheet.Columns(0).Visible = False

        End If
    End Sub

    ''' <summary>
    ''' Copies height, visibility and style for each grid row from AOffset onward. Grid row r goes
    ''' to sheet row r - AOffset; for example, with offset 1, grid row 1 becomes sheet row 0.
    ''' </summary>
    Private Sub DoSetRowProperties(sheet As XLSheet, AOffset As Integer)
        For r As Integer = AOffset To _flex.Rows.Count - 1

            Dim row As Row = _flex.Rows(r)
            Dim xlr As XLRow = sheet.Rows(r - AOffset)

            ' Only non-negative heights are written; for any other height the sheet row keeps the
            ' sheet default.
            If row.Height >= 0 Then
                xlr.Height = C1XLBook.PixelsToTwips(row.Height)

            End If
            xlr.Visible = row.Visible

            Dim xs As XLStyle = StyleFromFlex(sheet, row.Style)

            If xs IsNot Nothing Then
                xlr.Style = xs
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as DoSetRowProperties but for columns, using the column offset.
    ''' </summary>
    Private Sub DoSetColumnProperties(sheet As XLSheet, AOffset As Integer)
        For c As Integer = AOffset To _flex.Cols.Count - 1

            Dim col As Column = _flex.Cols(c)
            Dim xlc As XLColumn = sheet.Columns(c - AOffset)

            If col.Width >= 0 Then
                xlc.Width = C1XLBook.PixelsToTwips(col.Width)

            End If
            xlc.Visible = col.Visible

            Dim xs As XLStyle = StyleFromFlex(sheet, col.Style)

            If xs IsNot Nothing Then
                ' Column styles are written unlocked. Cell styles written later by DoSetValues set
                ' Locked per cell from the grid.
                xs.Locked = False
                xlc.Style = xs
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes every grid cell from the chosen offsets onward into the sheet. It converts numeric
    ''' text when a format applies, handles text that starts with a quote, and handles formulas. A
    ''' failing cell is reported and skipped.
    ''' </summary>
    Private Sub DoSetValues(sheet As XLSheet, fixedCells As Boolean)
        Dim Meter As bp_Runtime.bp_Meter = New bp_Meter()
        Try
            Meter.AllgmeterInit()
            ' The meter range is (cols - 1) * (rows - 1). For example, 5 rows and 4 columns give
            ' 12, and the loop counts one step per visited cell.
            Meter.AllgmeterStart(Nothing, "Export der Daten", "Bitte warten", 0, ((_flex.Cols.Count - 1) * (_flex.Rows.Count - 1)))
            Meter.Show()

            ' The For bounds convert the Object returned by frows and fcols to Integer.
            For r As Integer = frows(fixedCells) To _flex.Rows.Count - 1
                For c As Integer = fcols(fixedCells) To _flex.Cols.Count - 1

                    ' When the update call returns True, Exit For leaves only the column loop, so
                    ' the remaining cells of that row are skipped and the next row still runs.
                    If Meter.AllgmeterUpdate(Meter.lAktwert + 1) = True Then Exit For     ' Fortschrittsbalken aktualisieren
                    Dim fval = _flex(r, c)
                    Dim dval As Double = 0.0
                    ' Two readings of the same cell: fval keeps the raw object for the value, and
                    ' sval is its string form, checked for a leading "=" below.
                    Dim sval As String = _flex(r, c)
                    Try
                        ' The same offsets as for the row and column properties are used, so each
                        ' value lands in the sheet row and column that carry its properties.
                        Dim xlc As XLCell = sheet(r - frows(fixedCells), c - fcols(fixedCells))
                        ' Returns Nothing for a cell without a style, and then the format, lock
                        ' and numeric conversion steps are skipped.
                        Dim xs As XLStyle = StyleFromFlex(sheet, _flex.GetCellStyle(r, c))

                        ' set cell format and lock according to grid
                        ' workaround to use rowcol format


                        If (Not IsNothing(xs)) Then
                            ' The column's format replaces the style's format, and the lock state
                            ' comes from the grid cell.
                            xs.Format = _flex.Cols(c).Format
                            xs.Locked = _flex.CellLocked(r, c)

                            ' workaround to set format if it is not assigned to gridcellstyle
                            ' this is the default format in the assigned CellStyle this
                            ' should be done within cellstylebase format property but it's ot

                            If Not String.IsNullOrEmpty(xs.Format) AndAlso Double.TryParse(fval, dval) Then
                                ' Text is stored as a Double only when a format is set and the
                                ' text parses as a number. For example, "12.5" under a column
                                ' format becomes the number 12.5, so the sheet can apply the
                                ' format.
                                fval = dval
                            End If
                        End If
                        ' set cell value
                        If Not IsNothing(fval) Then
                            ' Clears any formula already in the sheet cell before the value is
                            ' set, so only the grid's content remains.
                            xlc.Formula = String.Empty
                            xlc.SetValue(fval, xs)
                            Dim strFval As String = TryCast(fval, String)

                            ' handle properly strings starting with quotes
                            If Not String.IsNullOrEmpty(strFval) Then
                                ' A leading quote is removed, a space is appended and the "@"
                                ' format is set. For example, "'007" is written as "007 " in text
                                ' format.
                                Dim result As String = Left(strFval, 1)
                                If result = "'" Then
                                    strFval = Mid(strFval, 2) & Space(1)
                                    xs.Format = "@"
                                    xlc.SetValue(strFval, xs)
                                End If
                            End If
                            ' handle formula
                            If Not String.IsNullOrEmpty(sval) Then
                                ' Reverses LoadFromSheet: grid text "=A1*2" becomes the sheet
                                ' formula "A1*2". The value written just before stays as the
                                ' cell's value.
                                Dim result As String = Left(sval, 1)
                                If result = "=" Then
                                    xlc.Formula = Mid(sval, 2)
                                End If
                            End If
                        Else
                            ' A Nothing grid value is written as an empty string, still carrying
                            ' the cell's style.
                            xlc.SetValue("", xs)
                        End If

                    Catch ex As Exception

                        ' Reports the failing row and column and continues with the next cell, so
                        ' one bad cell does not stop the export.
                        MessageBox.Show(ex.Message & " row: " & r & " col: " & c)

                    End Try
                Next
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Meter.AllgmeterEnd()
            ' Runs in Finally, so the meter is ended and, if it is a COM object, released even
            ' when the export fails.
            If Runtime.InteropServices.Marshal.IsComObject(Meter) Then Runtime.InteropServices.Marshal.ReleaseComObject(Meter)
            Meter = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Identity token handler: returns its input unchanged.
    ''' </summary>
    Private Function DoOnToken(AToken As String) As String
        Return AToken
    End Function

    ''' <summary>
    ''' Returns the expression untouched when fixedCells is False; otherwise it sends it through
    ''' ExpressionParser, whose Parse also returns it unchanged.
    ''' </summary>
    Private Function MergeExpressionForFixed(AExpression As String, fixedCells As Boolean) As String

        If Not fixedCells Then
            Return AExpression
        End If

        ' A new parser is created per call, and DoOnToken is attached as its token handler.
        Dim MyParser As New ExpressionParser()

        MyParser.OnToken = New TokenFunction(AddressOf DoOnToken)

        Return MyParser.Parse(AExpression)

    End Function

    '#############################################################
    ' Handle borders
    ''' <summary>
    ''' NOTE: the following method does not work if no border is specified, or if the border is different
    ''' at the various sides (left vs top, etc).
    ''' Also, the various XLLineStyleEnum values are not converted correctly.
    ''' </summary>
    ''' <param name="style"></param>
    Private Sub GetBorderValuesFromFlex(ByVal style As CellStyle, ByVal cs As XLStyle)
        ' Dispatches on the border direction; any other direction leaves every border of the
        ' XLStyle as it is.
        Select Case style.Border.Direction
            Case BorderDirEnum.Vertical
                GetBorderValuesFromFlexForDirVertical(style, cs)
                Exit Select
            Case BorderDirEnum.Horizontal
                GetBorderValuesFromFlexForDirHorizontal(style, cs)
                Exit Select
            Case BorderDirEnum.Both
                GetBorderValuesFromFlexForDirBoth(style, cs)
                Exit Select

        End Select

    End Sub

    ''' <summary>
    ''' Vertical direction: the left, bottom and top edges are set to None, and only the right edge
    ''' carries the grid's border style.
    ''' </summary>
    Private Sub GetBorderValuesFromFlexForDirVertical(ByVal style As CellStyle, ByVal cs As XLStyle)
        cs.BorderLeft = XLLineStyleEnum.None
        cs.BorderBottom = XLLineStyleEnum.None
        cs.BorderTop = XLLineStyleEnum.None

        ' Raised maps to Dashed, Groove to Thick, and both Flat and Inset to Thin. Any style not
        ' listed leaves BorderRight unchanged.
        Select Case style.Border.Style

            Case BorderStyleEnum.Dotted
                cs.BorderRight = XLLineStyleEnum.Dotted
                Exit Select
            Case BorderStyleEnum.Double
                cs.BorderRight = XLLineStyleEnum.Double
                Exit Select
            ' Fillet is written as a hairline.
            Case BorderStyleEnum.Fillet
                cs.BorderRight = XLLineStyleEnum.Hair
                Exit Select
            Case BorderStyleEnum.Flat
                cs.BorderRight = XLLineStyleEnum.Thin
                Exit Select
            Case BorderStyleEnum.Groove
                cs.BorderRight = XLLineStyleEnum.Thick
                Exit Select
            Case BorderStyleEnum.Inset
                cs.BorderRight = XLLineStyleEnum.Thin
                Exit Select
            Case BorderStyleEnum.None

                cs.BorderRight = XLLineStyleEnum.None
                Exit Select
            Case BorderStyleEnum.Raised
                cs.BorderRight = XLLineStyleEnum.Dashed
                Exit Select

        End Select

    End Sub

    ''' <summary>
    ''' Horizontal direction: only the bottom edge gets a style, the other three are set to None,
    ''' and the style mapping is the same as for the vertical case.
    ''' </summary>
    Private Sub GetBorderValuesFromFlexForDirHorizontal(ByVal style As CellStyle, ByVal cs As XLStyle)

        cs.BorderLeft = XLLineStyleEnum.None
        cs.BorderRight = XLLineStyleEnum.None
        cs.BorderTop = XLLineStyleEnum.None


        Select Case style.Border.Style

            Case BorderStyleEnum.Dotted
                cs.BorderBottom = XLLineStyleEnum.Dotted
                Exit Select
            Case BorderStyleEnum.Double
                cs.BorderBottom = XLLineStyleEnum.Double
                Exit Select
            Case BorderStyleEnum.Fillet
                cs.BorderBottom = XLLineStyleEnum.Hair
                Exit Select
            Case BorderStyleEnum.Flat
                cs.BorderBottom = XLLineStyleEnum.Thin
                Exit Select
            Case BorderStyleEnum.Groove
                cs.BorderBottom = XLLineStyleEnum.Thick
                Exit Select
            Case BorderStyleEnum.Inset
                cs.BorderBottom = XLLineStyleEnum.Thin
                Exit Select
            Case BorderStyleEnum.None
                cs.BorderBottom = XLLineStyleEnum.None
                Exit Select
            Case BorderStyleEnum.Raised
                cs.BorderBottom = XLLineStyleEnum.Dashed
                Exit Select

        End Select

    End Sub

    ''' <summary>
    ''' Both directions: the right and bottom edges get the same mapped style, and the left and top
    ''' edges are set to None.
    ''' </summary>
    Private Sub GetBorderValuesFromFlexForDirBoth(ByVal style As CellStyle, ByVal cs As XLStyle)
        cs.BorderLeft = XLLineStyleEnum.None
        cs.BorderTop = XLLineStyleEnum.None

        ' Any border style not listed leaves the right and bottom edges unchanged.
        Select Case style.Border.Style

            Case BorderStyleEnum.Dotted
                cs.BorderRight = XLLineStyleEnum.Dotted
                cs.BorderBottom = XLLineStyleEnum.Dotted
                Exit Select
            Case BorderStyleEnum.Double
                cs.BorderRight = XLLineStyleEnum.Double
                cs.BorderBottom = XLLineStyleEnum.Double
                Exit Select
            Case BorderStyleEnum.Fillet
                cs.BorderRight = XLLineStyleEnum.Hair
                cs.BorderBottom = XLLineStyleEnum.Hair
                Exit Select
            Case BorderStyleEnum.Flat
                cs.BorderRight = XLLineStyleEnum.Thin
                cs.BorderBottom = XLLineStyleEnum.Thin
                Exit Select
            Case BorderStyleEnum.Groove
                cs.BorderRight = XLLineStyleEnum.Thick
                cs.BorderBottom = XLLineStyleEnum.Thick
                Exit Select
            Case BorderStyleEnum.Inset
                cs.BorderRight = XLLineStyleEnum.Thin
                cs.BorderBottom = XLLineStyleEnum.Thin
                Exit Select
            Case BorderStyleEnum.None
                cs.BorderRight = XLLineStyleEnum.None
                cs.BorderBottom = XLLineStyleEnum.None
                Exit Select
            Case BorderStyleEnum.Raised
                cs.BorderRight = XLLineStyleEnum.Dashed
                cs.BorderBottom = XLLineStyleEnum.Dashed
                Exit Select

        End Select

    End Sub

End Class
