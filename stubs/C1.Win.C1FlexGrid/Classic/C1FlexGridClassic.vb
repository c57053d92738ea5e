' Stand-in for the ComponentOne FlexGrid Classic layer (C1.Win.C1FlexGrid.Classic): the grid with the
' classic, index-based members (Rows and Cols as counts, TextMatrix, Cell(...), ColKey, RowData,
' outline by IsSubtotal/RowOutlineLevel ...), all mapped onto the grid of C1.Win.C1FlexGrid. Written
' from the suite's callers.
Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid.Classic

    ''' <summary>
    ''' The classic members. They live in this base class so that C1FlexGridClassic can also offer
    ''' them as get_Xxx/set_Xxx methods, the form the suite's callers use in places.
    ''' </summary>
    Public Class C1FlexGridClassicBase
        Inherits C1FlexGrid

        Private _editable As EditableSettings = EditableSettings.flexEDKbdMouse
        Private _redrawSetting As RedrawSettings = RedrawSettings.flexRDDirect
        Private _outlineBar As OutlineBarSettings = OutlineBarSettings.flexOutlineBarComplete
        Private _sort As SortSettings = SortSettings.flexSortNone
        Private ReadOnly _colSort As New Dictionary(Of Column, SortSettings)

        Public Sub New()
            MyBase.New()
            MyBase.SelectionMode = SelectionModeEnum.CellRange
            Tree.Column = 0
        End Sub

#Region "Counts"
        ''' <summary>The number of rows; setting it adds or removes rows at the end.</summary>
        Public Shadows Property Rows As Integer
            Get
                Return MyBase.Rows.Count
            End Get
            Set(value As Integer)
                MyBase.Rows.Count = value
            End Set
        End Property

        Public Shadows Property Cols As Integer
            Get
                Return MyBase.Cols.Count
            End Get
            Set(value As Integer)
                MyBase.Cols.Count = value
            End Set
        End Property

        Public ReadOnly Property ColumnCollection As ColumnCollection
            Get
                Return MyBase.Cols
            End Get
        End Property

        Public Property FixedRows As Integer
            Get
                Return MyBase.Rows.Fixed
            End Get
            Set(value As Integer)
                MyBase.Rows.Fixed = value
            End Set
        End Property

        Public Property FixedCols As Integer
            Get
                Return MyBase.Cols.Fixed
            End Get
            Set(value As Integer)
                MyBase.Cols.Fixed = value
            End Set
        End Property

        Public Property FrozenCols As Integer
            Get
                Return MyBase.Cols.Frozen
            End Get
            Set(value As Integer)
                MyBase.Cols.Frozen = value
            End Set
        End Property
#End Region

#Region "Cells"
        ''' <summary>
        ''' The text of a cell as shown; setting it stores the value. A column that the grid does not
        ''' hold (ColIndex of a key not yet added: -1) shows no text, as forms read it while they are
        ''' laid out before their columns exist; nor does row -1 (no row chosen), as a form reads it
        ''' when it takes the selection away.
        ''' </summary>
        Public Property TextMatrix(row As Integer, col As Integer) As String
            Get
                If col = -1 OrElse row = -1 Then Return ""
                Return GetDataDisplay(row, col)
            End Get
            Set(value As String)
                SetData(row, col, value)
            End Set
        End Property

        ''' <summary>The value of a cell as a number; 0 when it holds none.</summary>
        Public ReadOnly Property ValueMatrix(row As Integer, col As Integer) As Double
            Get
                Dim v As Object = GetData(row, col)
                If v Is Nothing OrElse TypeOf v Is DBNull Then Return 0
                If TypeOf v Is Boolean Then Return If(CBool(v), -1, 0)
                If TypeOf v Is String Then
                    Dim d As Double
                    If Double.TryParse(CStr(v), NumberStyles.Any, CultureInfo.CurrentCulture, d) Then Return d
                    Return 0
                End If
                Try
                    Return Convert.ToDouble(v, CultureInfo.CurrentCulture)
                Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException
                    Return 0
                End Try
            End Get
        End Property

        ''' <summary>
        ''' A property of the cells from (row1, col1) to (row2, col2); reading gives that of
        ''' (row1, col1). Colours, fonts, alignment and format go into each cell's own style.
        ''' </summary>
        Public Property Cell(setting As CellPropertySettings, row1 As Integer, col1 As Integer, Optional row2 As Integer = -1, Optional col2 As Integer = -1) As Object
            Get
                Select Case setting
                    Case CellPropertySettings.flexcpText : Return GetDataDisplay(row1, col1)
                    Case CellPropertySettings.flexcpData : Return GetData(row1, col1)
                    Case CellPropertySettings.flexcpPicture : Return GetCellImage(row1, col1)
                End Select
                Dim s As CellStyle = GetCellStyleDisplay(row1, col1)
                Select Case setting
                    Case CellPropertySettings.flexcpAlignment : Return CType(s.TextAlign, AlignmentSettings)
                    Case CellPropertySettings.flexcpPictureAlignment : Return CType(CInt(s.ImageAlign) * 3 + 1, PictureAlignmentSettings)
                    Case CellPropertySettings.flexcpBackColor : Return s.BackColor
                    Case CellPropertySettings.flexcpForeColor : Return s.ForeColor
                    Case CellPropertySettings.flexcpFont : Return s.Font
                    Case CellPropertySettings.flexcpFontBold : Return s.Font.Bold
                    Case CellPropertySettings.flexcpFontItalic : Return s.Font.Italic
                    Case CellPropertySettings.flexcpCustomFormat : Return s.Format
                End Select
                Return Nothing
            End Get
            Set(value As Object)
                ' Callers also format the grid from a thread of their own; GDI+ under Mono (libgdiplus)
                ' is not safe for that, so the change is made on the grid's thread.
                If InvokeRequired Then
                    Invoke(New MethodInvoker(Sub() Cell(setting, row1, col1, row2, col2) = value))
                    Return
                End If
                If row2 < 0 Then row2 = row1
                If col2 < 0 Then col2 = col1
                Dim wasRedraw As Boolean = MyBase.Redraw
                MyBase.Redraw = False
                Try
                    For r As Integer = Math.Min(row1, row2) To Math.Max(row1, row2)
                        For c As Integer = Math.Min(col1, col2) To Math.Max(col1, col2)
                            SetCellProperty(setting, r, c, value)
                        Next
                    Next
                Finally
                    MyBase.Redraw = wasRedraw
                End Try
            End Set
        End Property

        Private Sub SetCellProperty(setting As CellPropertySettings, row As Integer, col As Integer, value As Object)
            Select Case setting
                Case CellPropertySettings.flexcpText, CellPropertySettings.flexcpData
                    SetData(row, col, value)
                Case CellPropertySettings.flexcpPicture
                    SetCellImage(row, col, TryCast(value, Image))
                Case CellPropertySettings.flexcpAlignment
                    CellStyleNew(row, col).TextAlign = CType(CInt(value), TextAlignEnum)
                Case CellPropertySettings.flexcpPictureAlignment
                    CellStyleNew(row, col).ImageAlign = CType(Math.Max(0, Math.Min(2, (CInt(value) - 1) \ 3)), ImageAlignEnum)
                Case CellPropertySettings.flexcpBackColor
                    CellStyleNew(row, col).BackColor = ToColor(value)
                Case CellPropertySettings.flexcpForeColor
                    CellStyleNew(row, col).ForeColor = ToColor(value)
                Case CellPropertySettings.flexcpFont
                    CellStyleNew(row, col).Font = TryCast(value, Font)
                Case CellPropertySettings.flexcpFontBold, CellPropertySettings.flexcpFontItalic
                    Dim flag As FontStyle = If(setting = CellPropertySettings.flexcpFontBold, FontStyle.Bold, FontStyle.Italic)
                    Dim f As Font = GetCellStyleDisplay(row, col).Font
                    Dim style As FontStyle = If(CBool(value), f.Style Or flag, f.Style And Not flag)
                    If style <> f.Style Then CellStyleNew(row, col).Font = New Font(f, style)
                Case CellPropertySettings.flexcpCustomFormat
                    CellStyleNew(row, col).Format = If(value Is Nothing, "", value.ToString())
            End Select
        End Sub

        Private Shared Function ToColor(value As Object) As Color
            If TypeOf value Is Color Then Return DirectCast(value, Color)
            If value Is Nothing Then Return Color.Empty
            Return ColorTranslator.FromOle(CInt(value))
        End Function

        ''' <summary>Free data of a row.</summary>
        Public Property RowData(row As Integer) As Object
            Get
                Return MyBase.Rows(row).UserData
            End Get
            Set(value As Object)
                MyBase.Rows(row).UserData = value
            End Set
        End Property

        Public ReadOnly Property IsCellValid(row As Integer, col As Integer) As Boolean
            Get
                Return row >= 0 AndAlso row < MyBase.Rows.Count AndAlso col >= 0 AndAlso col < MyBase.Cols.Count
            End Get
        End Property

        ''' <summary>
        ''' The first row from startRow whose cell in col holds the item, or -1; without a column the
        ''' rows' RowData is searched.
        ''' </summary>
        Public Shadows Function FindRow(item As Object, Optional startRow As Integer = -1, Optional col As Integer = -1, Optional caseSensitive As Boolean = True, Optional fullMatch As Boolean = True) As Integer
            If startRow < 0 Then startRow = MyBase.Rows.Fixed
            If col < 0 Then Return MyBase.FindRow(item, startRow, -1, False)
            Return MyBase.FindRow(If(item Is Nothing, "", item.ToString()), startRow, col, caseSensitive, fullMatch, False)
        End Function

#End Region

#Region "Columns"
        ''' <summary>The key (name) of a column.</summary>
        Public Property ColKey(col As Integer) As String
            Get
                Return MyBase.Cols(col).Name
            End Get
            Set(value As String)
                MyBase.Cols(col).Name = value
            End Set
        End Property

        ''' <summary>The index of the column with that key, or -1.</summary>
        Public ReadOnly Property ColIndex(key As String) As Integer
            Get
                Return MyBase.Cols.IndexOf(key)
            End Get
        End Property

        Public Property ColWidth(col As Integer) As Integer
            Get
                Return MyBase.Cols(col).WidthDisplay
            End Get
            Set(value As Integer)
                MyBase.Cols(col).Width = value
            End Set
        End Property

        Public Property ColWidthMin As Integer

        Public Property ColAlignment(col As Integer) As AlignmentSettings
            Get
                Return CType(MyBase.Cols(col).TextAlign, AlignmentSettings)
            End Get
            Set(value As AlignmentSettings)
                ' Column -1 stands for every column, as in the classic grid.
                If col = -1 Then
                    For Each column As Column In MyBase.Cols
                        column.TextAlign = CType(CInt(value), TextAlignEnum)
                    Next
                    Return
                End If
                MyBase.Cols(col).TextAlign = CType(CInt(value), TextAlignEnum)
            End Set
        End Property

        Public Property ColHidden(col As Integer) As Boolean
            Get
                Return Not MyBase.Cols(col).Visible
            End Get
            Set(value As Boolean)
                MyBase.Cols(col).Visible = Not value
            End Set
        End Property

        Public Property ColDataType(col As Integer) As Type
            Get
                Return MyBase.Cols(col).DataType
            End Get
            Set(value As Type)
                MyBase.Cols(col).DataType = value
            End Set
        End Property

        Public Property ColFormat(col As Integer) As String
            Get
                Return MyBase.Cols(col).Format
            End Get
            Set(value As String)
                MyBase.Cols(col).Format = value
            End Set
        End Property

        ''' <summary>The order for this column when Sort is flexSortUseColSort.</summary>
        Public Property ColSort(col As Integer) As SortSettings
            Get
                Dim s As SortSettings
                If _colSort.TryGetValue(MyBase.Cols(col), s) Then Return s
                Return SortSettings.flexSortNone
            End Get
            Set(value As SortSettings)
                _colSort(MyBase.Cols(col)) = value
            End Set
        End Property

        ''' <summary>Moves the column to another position.</summary>
        Public Property ColPosition(col As Integer) As Integer
            Get
                Return col
            End Get
            Set(value As Integer)
                MyBase.Cols.Move(col, value)
            End Set
        End Property

        Public Property MergeCol(col As Integer) As Boolean
            Get
                Return MyBase.Cols(col).AllowMerging
            End Get
            Set(value As Boolean)
                MyBase.Cols(col).AllowMerging = value
            End Set
        End Property

        ''' <summary>Whether the column is shown in the scrolled view.</summary>
        Public ReadOnly Property ColIsVisible(col As Integer) As Boolean
            Get
                If col < 0 OrElse col >= MyBase.Cols.Count OrElse Not MyBase.Cols(col).Visible Then Return False
                If col < MyBase.Cols.Fixed + MyBase.Cols.Frozen Then Return True
                Return col >= LeftCol AndAlso col <= RightCol
            End Get
        End Property

        ''' <summary>Sizes the columns col1 to col2 (col1 alone without col2) to their texts.</summary>
        Public Shadows Sub AutoSize(col1 As Integer, Optional col2 As Integer = -1)
            If col2 < 0 Then col2 = col1
            For c As Integer = col1 To col2
                AutoSizeCol(c)
                If MyBase.Cols(c).Width < ColWidthMin Then MyBase.Cols(c).Width = ColWidthMin
            Next
        End Sub

        ''' <summary>
        ''' Stored only here. AutoSize in this stub always sizes column widths. The classic grid
        ''' reads this setting to decide whether AutoSize fits column widths or row heights.
        ''' </summary>
        Public Property AutoSizeMode As AutoSizeSettings
#End Region

#Region "Rows and outline"
        Public Property RowHidden(row As Integer) As Boolean
            Get
                Return Not MyBase.Rows(row).Visible
            End Get
            Set(value As Boolean)
                MyBase.Rows(row).Visible = Not value
            End Set
        End Property

        Public Property RowHeight(row As Integer) As Integer
            Get
                Return MyBase.Rows(row).HeightDisplay
            End Get
            Set(value As Integer)
                MyBase.Rows(row).Height = value
            End Set
        End Property

        ''' <summary>Whether the row is shown in the scrolled view.</summary>
        Public ReadOnly Property RowIsVisible(row As Integer) As Boolean
            Get
                If row < 0 OrElse row >= MyBase.Rows.Count OrElse Not MyBase.Rows(row).IsVisible Then Return False
                If row < MyBase.Rows.Fixed + MyBase.Rows.Frozen Then Return True
                Return row >= TopRow AndAlso row <= BottomRow
            End Get
        End Property

        Public Property MergeRow(row As Integer) As Boolean
            Get
                Return MyBase.Rows(row).AllowMerging
            End Get
            Set(value As Boolean)
                MyBase.Rows(row).AllowMerging = value
            End Set
        End Property

        ''' <summary>A subtotal row is a node of the outline.</summary>
        Public Property IsSubtotal(row As Integer) As Boolean
            Get
                Return MyBase.Rows(row).IsNode
            End Get
            Set(value As Boolean)
                MyBase.Rows(row).IsNode = value
            End Set
        End Property

        Public Property RowOutlineLevel(row As Integer) As Integer
            Get
                Return MyBase.Rows(row)._level
            End Get
            Set(value As Integer)
                MyBase.Rows(row)._level = value
                LayoutChanged()
            End Set
        End Property

        Public Property IsCollapsed(row As Integer) As Boolean
            Get
                Return MyBase.Rows(row)._collapsed
            End Get
            Set(value As Boolean)
                SetCollapsed(MyBase.Rows(row), value)
            End Set
        End Property

        ''' <summary>The row of the node related to that row, or -1.</summary>
        Public Function GetNodeRow(row As Integer, nodeType As NodeTypeEnum) As Integer
            Dim r As Row = MyBase.Rows(row)
            If Not r._isNode Then
                If nodeType <> NodeTypeEnum.Parent Then Return -1
                For i As Integer = row - 1 To MyBase.Rows.Fixed Step -1
                    If MyBase.Rows(i)._isNode Then Return i
                Next
                Return -1
            End If
            Dim n As Node = r.Node.GetNode(nodeType)
            Return If(n Is Nothing, -1, n.Row.Index)
        End Function

        Public Property OutlineCol As Integer
            Get
                Return Tree.Column
            End Get
            Set(value As Integer)
                Tree.Column = value
            End Set
        End Property

        Public Property OutlineBar As OutlineBarSettings
            Get
                Return _outlineBar
            End Get
            Set(value As OutlineBarSettings)
                _outlineBar = value
                Select Case value
                    Case OutlineBarSettings.flexOutlineBarNone : Tree.Style = TreeStyleFlags.None
                    Case OutlineBarSettings.flexOutlineBarCompleteLeaf : Tree.Style = TreeStyleFlags.CompleteLeaf
                    Case OutlineBarSettings.flexOutlineBarSimpleLeaf : Tree.Style = TreeStyleFlags.SimpleLeaf
                    Case OutlineBarSettings.flexOutlineBarSymbols, OutlineBarSettings.flexOutlineBarSymbolsLeaf : Tree.Style = TreeStyleFlags.Symbols
                    Case Else : Tree.Style = TreeStyleFlags.Complete
                End Select
            End Set
        End Property

        Public Property TreeColor As Color
            Get
                Return Tree.LineColor
            End Get
            Set(value As Color)
                Tree.LineColor = value
            End Set
        End Property

        Public Property NodeOpenPicture As Image
            Get
                Return Tree.NodeImageExpanded
            End Get
            Set(value As Image)
                Tree.NodeImageExpanded = value
            End Set
        End Property

        Public Property NodeClosedPicture As Image
            Get
                Return Tree.NodeImageCollapsed
            End Get
            Set(value As Image)
                Tree.NodeImageCollapsed = value
            End Set
        End Property
#End Region

#Region "Selection and editing"
        Public Shadows Property SelectionMode As SelModeSettings
            Get
                Select Case MyBase.SelectionMode
                    Case SelectionModeEnum.Row, SelectionModeEnum.RowRange : Return SelModeSettings.flexSelectionByRow
                    Case SelectionModeEnum.Column, SelectionModeEnum.ColumnRange : Return SelModeSettings.flexSelectionByColumn
                    Case SelectionModeEnum.ListBox : Return SelModeSettings.flexSelectionListBox
                End Select
                Return SelModeSettings.flexSelectionFree
            End Get
            Set(value As SelModeSettings)
                Select Case value
                    Case SelModeSettings.flexSelectionByRow : MyBase.SelectionMode = SelectionModeEnum.RowRange
                    Case SelModeSettings.flexSelectionByColumn : MyBase.SelectionMode = SelectionModeEnum.ColumnRange
                    Case SelModeSettings.flexSelectionListBox : MyBase.SelectionMode = SelectionModeEnum.ListBox
                    Case Else : MyBase.SelectionMode = SelectionModeEnum.CellRange
                End Select
            End Set
        End Property

        ''' <summary>Whether the row is selected (marked in ListBox mode, else within the selection).</summary>
        Public Property IsSelected(row As Integer) As Boolean
            Get
                Return MyBase.Rows(row).Selected
            End Get
            Set(value As Boolean)
                MyBase.Rows(row).Selected = value
            End Set
        End Property

        ''' <summary>The number of selected rows.</summary>
        Public ReadOnly Property SelectedRows As Integer
            Get
                Return MyBase.Rows.Selected.Count
            End Get
        End Property

        ''' <summary>The index of the i-th selected row.</summary>
        Public ReadOnly Property SelectedRow(index As Integer) As Integer
            Get
                Return MyBase.Rows.Selected(index).Index
            End Get
        End Property

        ''' <summary>The selection, from its top-left to its bottom-right cell.</summary>
        Public Sub GetSelection(ByRef row1 As Integer, ByRef col1 As Integer, ByRef row2 As Integer, ByRef col2 As Integer)
            Dim sel As CellRange = Selection
            row1 = sel.r1
            col1 = sel.c1
            row2 = sel.r2
            col2 = sel.c2
        End Sub

        Public Property Editable As EditableSettings
            Get
                Return _editable
            End Get
            Set(value As EditableSettings)
                _editable = value
                ' Any setting other than flexEDNone simply switches AllowEditing on. The classic
                ' grid's flexEDKbd lets editing start only by typing, but here a mouse
                ' double-click can also open the editor.
                AllowEditing = (value <> EditableSettings.flexEDNone)
            End Set
        End Property

        Public Sub EditCell()
            StartEditing()
        End Sub

        ''' <summary>The selected text in the cell editor.</summary>
        Public ReadOnly Property EditSelText As String
            Get
                ' This is read-only in this stub. In the classic grid callers can also set
                ' EditSelText to replace the selected text in the editor.
                Return EditorSelectedText
            End Get
        End Property

        Public Property TabBehavior As TabBehaviorSettings
            Get
                Return If(KeyActionTab = KeyActionEnum.None, TabBehaviorSettings.flexTabControls, TabBehaviorSettings.flexTabCells)
            End Get
            Set(value As TabBehaviorSettings)
                KeyActionTab = If(value = TabBehaviorSettings.flexTabCells, KeyActionEnum.MoveAcross, KeyActionEnum.None)
            End Set
        End Property

        Public ReadOnly Property MouseCol As Integer
            Get
                Dim pt As Point = PointToClient(MousePosition)
                Return HitTest(pt.X, pt.Y).Column
            End Get
        End Property

        ''' <summary>
        ''' Setting it sorts: the selected rows (all scrollable rows when one row is selected) by the
        ''' columns Col to ColSel.
        ''' </summary>
        Public Shadows Property Sort As SortSettings
            Get
                Return _sort
            End Get
            Set(value As SortSettings)
                _sort = value
                If value = SortSettings.flexSortNone OrElse Col < 0 Then Return
                Dim first As Integer = MyBase.Rows.Fixed, last As Integer = MyBase.Rows.Count - 1
                If RowSel <> Row AndAlso Math.Min(Row, RowSel) >= MyBase.Rows.Fixed Then
                    first = Math.Min(Row, RowSel)
                    last = Math.Max(Row, RowSel)
                End If
                Dim c1 As Integer = Math.Min(Col, ColSel), c2 As Integer = Math.Max(Col, ColSel)
                If value = SortSettings.flexSortUseColSort Then
                    For c As Integer = c1 To c2
                        MyBase.Cols(c)._sort = ToSortFlags(ColSort(c))
                    Next
                    SortRows(first, last, SortFlags.UseColSort, c1, c2)
                Else
                    SortRows(first, last, ToSortFlags(value), c1, c2)
                End If
            End Set
        End Property

        Private Shared Function ToSortFlags(value As SortSettings) As SortFlags
            Select Case value
                Case SortSettings.flexSortGenericAscending, SortSettings.flexSortNumericAscending : Return SortFlags.Ascending
                Case SortSettings.flexSortGenericDescending, SortSettings.flexSortNumericDescending : Return SortFlags.Descending
                Case SortSettings.flexSortStringNoCaseAscending : Return SortFlags.Ascending Or SortFlags.AsDisplayed Or SortFlags.IgnoreCase
                Case SortSettings.flexSortStringNoCaseDescending : Return SortFlags.Descending Or SortFlags.AsDisplayed Or SortFlags.IgnoreCase
                Case SortSettings.flexSortStringAscending : Return SortFlags.Ascending Or SortFlags.AsDisplayed
                Case SortSettings.flexSortStringDescending : Return SortFlags.Descending Or SortFlags.AsDisplayed
            End Select
            Return SortFlags.None
        End Function
#End Region

#Region "Look"
        Public Shadows Property Redraw As RedrawSettings
            Get
                Return _redrawSetting
            End Get
            Set(value As RedrawSettings)
                _redrawSetting = value
                MyBase.Redraw = (value <> RedrawSettings.flexRDNone)
            End Set
        End Property

        Public Property MergeCells As MergeSettings
            Get
                Return CType(CInt(AllowMerging), MergeSettings)
            End Get
            Set(value As MergeSettings)
                AllowMerging = CType(CInt(value), AllowMergingEnum)
            End Set
        End Property

        Public Property BackColorAlternate As Color
            Get
                Return Styles.Alternate.BackColor
            End Get
            Set(value As Color)
                Styles.Alternate.BackColor = value
            End Set
        End Property

        Public Property BackColorBkg As Color
            Get
                Return Styles.EmptyArea.BackColor
            End Get
            Set(value As Color)
                Styles.EmptyArea.BackColor = value
            End Set
        End Property

        Public Property ForeColorSel As Color
            Get
                Return Styles.Highlight.ForeColor
            End Get
            Set(value As Color)
                Styles.Highlight.ForeColor = value
            End Set
        End Property

        Public Property GridColorFixed As Color
            Get
                Return Styles.Fixed.Border.Color
            End Get
            Set(value As Color)
                Styles.Fixed.Border.Color = value
            End Set
        End Property
#End Region

    End Class

    ''' <summary>The classic grid of the suite's forms.</summary>
    Public Class C1FlexGridClassic
        Inherits C1FlexGridClassicBase

        ' The classic properties as the accessor methods that some callers name directly.
        Public Shadows Function get_TextMatrix(row As Integer, col As Integer) As String
            Return TextMatrix(row, col)
        End Function

        Public Shadows Sub set_TextMatrix(row As Integer, col As Integer, value As String)
            TextMatrix(row, col) = value
        End Sub

        Public Shadows Function get_ValueMatrix(row As Integer, col As Integer) As Double
            Return ValueMatrix(row, col)
        End Function

        Public Shadows Function get_Cell(setting As CellPropertySettings, row1 As Integer, col1 As Integer, Optional row2 As Integer = -1, Optional col2 As Integer = -1) As Object
            Return Cell(setting, row1, col1, row2, col2)
        End Function

        Public Shadows Sub set_Cell(setting As CellPropertySettings, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer, value As Object)
            Cell(setting, row1, col1, row2, col2) = value
        End Sub

        Public Shadows Function get_RowData(row As Integer) As Object
            Return RowData(row)
        End Function

        Public Shadows Sub set_RowData(row As Integer, value As Object)
            RowData(row) = value
        End Sub

        Public Shadows Function get_ColKey(col As Integer) As String
            Return ColKey(col)
        End Function

        Public Shadows Sub set_ColKey(col As Integer, value As String)
            ColKey(col) = value
        End Sub

        Public Shadows Function get_ColIndex(key As String) As Integer
            Return ColIndex(key)
        End Function

        Public Shadows Sub set_ColWidth(col As Integer, value As Integer)
            ColWidth(col) = value
        End Sub

        Public Shadows Sub set_ColAlignment(col As Integer, value As AlignmentSettings)
            ColAlignment(col) = value
        End Sub

        Public Shadows Function get_ColHidden(col As Integer) As Boolean
            Return ColHidden(col)
        End Function

        Public Shadows Sub set_ColHidden(col As Integer, value As Boolean)
            ColHidden(col) = value
        End Sub

        Public Shadows Sub set_ColDataType(col As Integer, value As Type)
            ColDataType(col) = value
        End Sub

        Public Shadows Sub set_ColSort(col As Integer, value As SortSettings)
            ColSort(col) = value
        End Sub

        Public Shadows Sub set_IsSubtotal(row As Integer, value As Boolean)
            IsSubtotal(row) = value
        End Sub

        Public Shadows Sub set_MergeRow(row As Integer, value As Boolean)
            MergeRow(row) = value
        End Sub

        Public Shadows Sub set_RowOutlineLevel(row As Integer, value As Integer)
            RowOutlineLevel(row) = value
        End Sub
    End Class

End Namespace
