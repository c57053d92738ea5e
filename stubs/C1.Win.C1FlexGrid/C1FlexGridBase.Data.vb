' Stand-in for the ComponentOne FlexGrid for WinForms (C1.Win.C1FlexGrid): binding to a list, the
' designer's ColumnInfo, sorting, sizing columns to their content, the clipboard, and saving and
' loading the grid as text or XML. Written from the suite's callers.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml

Namespace C1.Win.C1FlexGrid

    Partial Public Class C1FlexGridBase
        Implements ISupportInitialize

        Private _dataSource As Object
        Private _initRedraw As Boolean = True

        Private _updateDepth As Integer
        Private _updateRedraw As Boolean

        ''' <summary>Stops repainting until the matching EndUpdate.</summary>
        Public Sub BeginUpdate()
            If _updateDepth = 0 Then
                _updateRedraw = _redraw
                _redraw = False
            End If
            _updateDepth += 1
        End Sub

        Public Sub EndUpdate()
            If _updateDepth = 0 Then Return
            _updateDepth -= 1
            If _updateDepth = 0 Then Redraw = _updateRedraw
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initRedraw = _redraw
            _redraw = False
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Redraw = _initRedraw
        End Sub

#Region "Binding"
        ''' <summary>
        ''' A list (IList or IListSource) shown one item per row below the fixed rows; with
        ''' AutoGenerateColumns the columns are made from the items' properties.
        ''' </summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                ' The list's values are copied into the cells once, here, when DataSource is set.
                ' Later changes to the list's items or to its length do not show in this stub. The
                ' library's bound grid follows the list's change notifications instead.
                Bind()
            End Set
        End Property

        Private Sub Bind()
            Dim list As IList = Nothing
            If TypeOf _dataSource Is IListSource Then
                list = DirectCast(_dataSource, IListSource).GetList()
            Else
                list = TryCast(_dataSource, IList)
            End If
            If list Is Nothing Then
                _rows.Count = _rows.Fixed
                Return
            End If
            Dim props As PropertyDescriptorCollection = ListBindingHelper.GetListItemProperties(list)
            If props.Count = 0 AndAlso list.Count > 0 AndAlso list(0) IsNot Nothing Then props = TypeDescriptor.GetProperties(list(0))
            If AutoGenerateColumns Then
                _cols.Count = _cols.Fixed + props.Count
                For i As Integer = 0 To props.Count - 1
                    Dim c As Column = _cols(_cols.Fixed + i)
                    c.Name = props(i).Name
                    c.DataType = If(Nullable.GetUnderlyingType(props(i).PropertyType), props(i).PropertyType)
                    c.AllowEditing = Not props(i).IsReadOnly
                    If _rows.Fixed > 0 Then _rows(0).GetCell(c, True).Value = props(i).DisplayName
                Next
            End If
            _rows.Count = _rows.Fixed
            _rows.Count = _rows.Fixed + list.Count
            For i As Integer = 0 To list.Count - 1
                Dim r As Row = _rows(_rows.Fixed + i)
                r.DataSource = list(i)
                For Each c As Column In _cols
                    Dim p As PropertyDescriptor = If(c.Name = "", Nothing, props.Find(c.Name, True))
                    If p IsNot Nothing Then r.GetCell(c, True).Value = p.GetValue(list(i))
                Next
            Next
            LayoutChanged()
        End Sub

        ''' <summary>An edit of a bound row goes into the item's property of the column's name.</summary>
        Private Shared Sub WriteBack(r As Row, c As Column, value As Object)
            If r.DataSource Is Nothing OrElse c.Name = "" Then Return
            Dim p As PropertyDescriptor = TypeDescriptor.GetProperties(r.DataSource).Find(c.Name, True)
            If p Is Nothing OrElse p.IsReadOnly Then Return
            Dim converted As Boolean
            Dim v As Object = Coerce(value, p.PropertyType, converted)
            If converted Then p.SetValue(r.DataSource, v)
        End Sub
#End Region

#Region "ColumnInfo"
        ''' <summary>Reads "count,fixed,0,0,0,size,Columns:index{Key:Value;...}" with tab between the columns.</summary>
        Private Sub ParseColumnInfo(value As String)
            If String.IsNullOrEmpty(value) Then Return
            Dim k As Integer = value.IndexOf("Columns:", StringComparison.Ordinal)
            Dim head As String() = If(k < 0, value, value.Substring(0, k)).Split(","c)
            Dim n As Integer
            If head.Length > 0 AndAlso Integer.TryParse(head(0), n) Then _cols.Count = n
            If head.Length > 1 AndAlso Integer.TryParse(head(1), n) Then _cols.Fixed = Math.Min(n, _cols.Count)
            If k < 0 Then Return
            For Each entry As String In value.Substring(k + 8).Split(ControlChars.Tab)
                Dim open As Integer = entry.IndexOf("{"c)
                If open <= 0 OrElse Not Integer.TryParse(entry.Substring(0, open), n) OrElse n >= _cols.Count Then Continue For
                Dim c As Column = _cols(n)
                Dim body As String = entry.Substring(open + 1).TrimEnd("}"c)
                For Each pair As KeyValuePair(Of String, String) In SplitPairs(body)
                    Select Case pair.Key.ToLowerInvariant()
                        Case "width" : c.Width = CInt(pair.Value)
                        Case "name" : c.Name = pair.Value
                        Case "caption" : c.Caption = pair.Value
                        Case "visible" : c.Visible = CBool(pair.Value)
                        Case "allowsorting" : c.AllowSorting = CBool(pair.Value)
                        Case "allowdragging" : c.AllowDragging = CBool(pair.Value)
                        Case "allowresizing" : c.AllowResizing = CBool(pair.Value)
                        Case "allowediting" : c.AllowEditing = CBool(pair.Value)
                        Case "allowmerging" : c.AllowMerging = CBool(pair.Value)
                        Case "format" : c.Format = pair.Value
                        Case "combolist" : c.ComboList = pair.Value
                        Case "datatype" : c.DataType = Type.GetType(pair.Value)
                        Case "textalign" : c.TextAlign = CType([Enum].Parse(GetType(TextAlignEnum), pair.Value, True), TextAlignEnum)
                    End Select
                Next
            Next
        End Sub

        ''' <summary>"Key:Value;" pairs; a value in double quotes may hold ';' and '""'.</summary>
        Private Shared Function SplitPairs(body As String) As List(Of KeyValuePair(Of String, String))
            Dim result As New List(Of KeyValuePair(Of String, String))
            Dim i As Integer = 0
            While i < body.Length
                Dim colon As Integer = body.IndexOf(":"c, i)
                If colon < 0 Then Exit While
                Dim key As String = body.Substring(i, colon - i).Trim()
                Dim j As Integer = colon + 1
                Dim sb As New StringBuilder()
                If j < body.Length AndAlso body(j) = """"c Then
                    j += 1
                    While j < body.Length
                        If body(j) = """"c Then
                            If j + 1 < body.Length AndAlso body(j + 1) = """"c Then
                                sb.Append(""""c)
                                j += 2
                                Continue While
                            End If
                            j += 1
                            Exit While
                        End If
                        sb.Append(body(j))
                        j += 1
                    End While
                    Dim semi As Integer = body.IndexOf(";"c, j)
                    j = If(semi < 0, body.Length, semi + 1)
                Else
                    Dim semi As Integer = body.IndexOf(";"c, j)
                    If semi < 0 Then semi = body.Length
                    sb.Append(body.Substring(j, semi - j))
                    j = semi + 1
                End If
                result.Add(New KeyValuePair(Of String, String)(key, sb.ToString()))
                i = j
            End While
            Return result
        End Function

        Private Function BuildColumnInfo() As String
            Dim sb As New StringBuilder()
            sb.Append(_cols.Count).Append(","c).Append(_cols.Fixed).Append(",0,0,0,").Append(_cols.DefaultSize).Append(",Columns:")
            For i As Integer = 0 To _cols.Count - 1
                Dim c As Column = _cols(i)
                Dim body As String = If(c.Width >= 0, "Width:" & c.Width & ";", "") & If(c.Name <> "", "Name:""" & c.Name.Replace("""", """""") & """;", "") &
                                     If(c.Visible, "", "Visible:False;")
                If body <> "" Then sb.Append(i).Append("{"c).Append(body).Append("}"c).Append(ControlChars.Tab)
            Next
            Return sb.ToString()
        End Function
#End Region

#Region "Sorting"
        ''' <summary>Sorts the scrollable rows by one column.</summary>
        Public Sub Sort(order As SortFlags, col As Integer)
            Sort(order, col, col)
        End Sub

        ''' <summary>
        ''' Sorts the scrollable rows by the columns col1 to col2. Outline nodes move with their
        ''' rows, and the rows under each node are sorted among themselves.
        ''' </summary>
        Public Sub Sort(order As SortFlags, col1 As Integer, col2 As Integer)
            SortRows(_rows.Fixed, _rows.Count - 1, order, Math.Min(col1, col2), Math.Max(col1, col2))
        End Sub

        Friend Sub SortRows(first As Integer, last As Integer, order As SortFlags, col1 As Integer, col2 As Integer)
            If first >= last OrElse col1 < 0 Then Return
            If _editor IsNot Nothing Then FinishEditing(False)
            Dim current As Row = If(_row >= 0 AndAlso _row < _rows.Count, _rows(_row), Nothing)
            Dim sorted As List(Of Row) = SortBlock(_rows._list.GetRange(first, last - first + 1), order, col1, col2)
            _rows._list.RemoveRange(first, last - first + 1)
            _rows._list.InsertRange(first, sorted)
            For c As Integer = col1 To col2
                _cols(c)._sort = order And (SortFlags.Ascending Or SortFlags.Descending)
            Next
            StructureChanged()
            If current IsNot Nothing Then
                _row = current.Index
                _rowSel = _row
            End If
        End Sub

        Private Function SortBlock(rows As List(Of Row), order As SortFlags, col1 As Integer, col2 As Integer) As List(Of Row)
            ' A block is a node row with the rows under it, or a single row outside any node.
            Dim blocks As New List(Of List(Of Row))
            Dim i As Integer = 0
            While i < rows.Count
                Dim block As New List(Of Row) From {rows(i)}
                If rows(i)._isNode Then
                    Dim level As Integer = rows(i)._level
                    Dim j As Integer = i + 1
                    While j < rows.Count AndAlso Not (rows(j)._isNode AndAlso rows(j)._level <= level)
                        block.Add(rows(j))
                        j += 1
                    End While
                End If
                blocks.Add(block)
                i += block.Count
            End While
            Dim keyed As List(Of List(Of Row)) = blocks.Select(Function(b, n) New With {.Block = b, .N = n}).
                OrderBy(Function(x) x.Block(0), New RowComparer(Me, order, col1, col2)).ThenBy(Function(x) x.N).
                Select(Function(x) x.Block).ToList()
            Dim result As New List(Of Row)
            For Each b As List(Of Row) In keyed
                result.Add(b(0))
                If b.Count > 1 Then result.AddRange(SortBlock(b.GetRange(1, b.Count - 1), order, col1, col2))
            Next
            Return result
        End Function

        Private Class RowComparer
            Implements IComparer(Of Row)

            Private ReadOnly _grid As C1FlexGridBase
            Private ReadOnly _order As SortFlags
            Private ReadOnly _col1 As Integer
            Private ReadOnly _col2 As Integer

            Public Sub New(grid As C1FlexGridBase, order As SortFlags, col1 As Integer, col2 As Integer)
                _grid = grid
                _order = order
                _col1 = col1
                _col2 = col2
            End Sub

            Public Function Compare(a As Row, b As Row) As Integer Implements IComparer(Of Row).Compare
                For c As Integer = _col1 To _col2
                    Dim col As Column = _grid._cols(c)
                    Dim order As SortFlags = _order
                    If (order And SortFlags.UseColSort) <> 0 Then order = col._sort
                    Dim cd1 As CellData = a.GetCell(col, False), cd2 As CellData = b.GetCell(col, False)
                    Dim v1 As Object = If(cd1 Is Nothing, Nothing, cd1.Value)
                    Dim v2 As Object = If(cd2 Is Nothing, Nothing, cd2.Value)
                    Dim result As Integer
                    If v1 Is Nothing OrElse v2 Is Nothing Then
                        result = If(v1 Is Nothing, If(v2 Is Nothing, 0, -1), 1)
                    ElseIf (order And SortFlags.AsDisplayed) = 0 AndAlso IsNumber(v1) AndAlso IsNumber(v2) Then
                        result = Convert.ToDouble(v1, CultureInfo.InvariantCulture).CompareTo(Convert.ToDouble(v2, CultureInfo.InvariantCulture))
                    ElseIf (order And SortFlags.AsDisplayed) = 0 AndAlso TypeOf v1 Is Date AndAlso TypeOf v2 Is Date Then
                        result = CDate(v1).CompareTo(CDate(v2))
                    Else
                        result = String.Compare(v1.ToString(), v2.ToString(), (order And SortFlags.IgnoreCase) <> 0, CultureInfo.CurrentCulture)
                    End If
                    If (order And SortFlags.Descending) <> 0 Then result = -result
                    If result <> 0 Then Return result
                Next
                Return 0
            End Function

            Private Shared Function IsNumber(v As Object) As Boolean
                Select Case Type.GetTypeCode(v.GetType())
                    Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                         TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                        Return True
                End Select
                Return False
            End Function
        End Class
#End Region

#Region "Sizing"
        ''' <summary>Makes the column as wide as its widest text.</summary>
        Public Sub AutoSizeCol(col As Integer)
            EnsureLayout()
            Dim width As Integer = 0
            Using g As Graphics = CreateGraphics()
                For r As Integer = 0 To _rows.Count - 1
                    If _rowHeight(r) = 0 Then Continue For
                    Dim text As String = GetDataDisplay(r, col)
                    Dim style As CellStyle = GetCellStyleDisplay(r, col)
                    Dim w As Integer = If(text = "", 0, TextRenderer.MeasureText(g, text, style.Font, Size.Empty, TextFormatFlags.NoPrefix Or TextFormatFlags.NoPadding).Width)
                    Dim img As Image = GetCellImage(r, col)
                    If img IsNot Nothing Then w += img.Width + 2
                    If col = _tree.Column AndAlso r >= _rows.Fixed AndAlso HasOutline() Then w += IndentLevel(r) * _tree.Indent + TreeButtonSize + 5
                    width = Math.Max(width, w + 6)
                Next
            End Using
            _cols(col).Width = Math.Max(width, 8)
        End Sub

        Public Sub AutoSizeCols()
            AutoSizeCols(0, _cols.Count - 1, 0)
        End Sub

        ''' <summary>Sizes the columns col1 to col2 to their texts, plus extraSpace pixels.</summary>
        Public Sub AutoSizeCols(col1 As Integer, col2 As Integer, extraSpace As Integer)
            For c As Integer = Math.Max(0, col1) To Math.Min(col2, _cols.Count - 1)
                If Not _cols(c).Visible Then Continue For
                AutoSizeCol(c)
                If extraSpace <> 0 Then _cols(c).Width += extraSpace
            Next
        End Sub
#End Region

#Region "Clipboard"
        ''' <summary>The texts of a range: tab between columns, CR/LF between rows.</summary>
        Friend Function GetClip(range As CellRange) As String
            Dim sb As New StringBuilder()
            For r As Integer = range.TopRow To range.BottomRow
                If r > range.TopRow Then sb.Append(ControlChars.CrLf)
                For c As Integer = range.LeftCol To range.RightCol
                    If c > range.LeftCol Then sb.Append(ControlChars.Tab)
                    sb.Append(GetDataDisplay(r, c))
                Next
            Next
            Return sb.ToString()
        End Function

        Friend Sub SetClip(range As CellRange, text As String)
            If text Is Nothing Then Return
            Dim lines As String() = text.Replace(ControlChars.CrLf, ControlChars.Lf).TrimEnd(ControlChars.Lf).Split(ControlChars.Lf)
            For i As Integer = 0 To lines.Length - 1
                Dim r As Integer = range.TopRow + i
                If r >= _rows.Count Then Exit For
                Dim fields As String() = lines(i).Split(ControlChars.Tab)
                For j As Integer = 0 To fields.Length - 1
                    Dim c As Integer = range.LeftCol + j
                    If c >= _cols.Count Then Exit For
                    SetData(r, c, fields(j))
                Next
            Next
        End Sub

        ''' <summary>
        ''' This stub handles only the copy keys (Ctrl+C, Ctrl+Insert) and the paste keys (Ctrl+V,
        ''' Shift+Insert). The library's AutoClipboard also handles cut (Ctrl+X, Shift+Delete) and
        ''' Delete, which here go to the base class untouched.
        ''' </summary>
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            If AutoClipboard AndAlso _editor Is Nothing AndAlso _row >= 0 Then
                If keyData = (Keys.Control Or Keys.C) OrElse keyData = (Keys.Control Or Keys.Insert) Then
                    Clipboard.SetText(GetClip(Selection))
                    Return True
                End If
                If (keyData = (Keys.Control Or Keys.V) OrElse keyData = (Keys.Shift Or Keys.Insert)) AndAlso _allowEditing AndAlso Clipboard.ContainsText() Then
                    SetClip(Selection, Clipboard.GetText())
                    Return True
                End If
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function
#End Region

#Region "Files"
        ''' <summary>
        ''' Writes the cells as text, one line per row, tab- or comma-separated; without
        ''' IncludeFixedCells only the scrollable cells.
        ''' </summary>
        Public Sub SaveGrid(fileName As String, format As FileFormatEnum, flags As FileFlags, encoding As Encoding)
            Dim withFixed As Boolean = (flags And FileFlags.IncludeFixedCells) <> 0
            ' Only IncludeFixedCells is read from flags. Hidden rows and columns are written even
            ' with FileFlags.VisibleOnly, and the text is always the displayed text, as if
            ' AsDisplayed were set. The library honours those flags. Any format other than
            ' TextTab, Excel included, is written here as comma-separated text, while the library
            ' writes a workbook for Excel.
            Dim sep As Char = If(format = FileFormatEnum.TextTab, ControlChars.Tab, ","c)
            Using w As New StreamWriter(fileName, False, encoding)
                For r As Integer = If(withFixed, 0, _rows.Fixed) To _rows.Count - 1
                    Dim fields As New List(Of String)
                    For c As Integer = If(withFixed, 0, _cols.Fixed) To _cols.Count - 1
                        Dim s As String = GetDataDisplay(r, c)
                        If format = FileFormatEnum.TextComma AndAlso (s.Contains(",") OrElse s.Contains("""")) Then s = """" & s.Replace("""", """""") & """"
                        fields.Add(s)
                    Next
                    w.WriteLine(String.Join(sep, fields))
                Next
            End Using
        End Sub

        Public Sub SaveGrid(fileName As String, format As FileFormatEnum, flags As FileFlags)
            SaveGrid(fileName, format, flags, Encoding.Default)
        End Sub

        ''' <summary>Reads a file SaveGrid wrote: one row per line, from the first scrollable cell on.</summary>
        Public Sub LoadGrid(fileName As String, format As FileFormatEnum, flags As FileFlags, encoding As Encoding)
            Dim withFixed As Boolean = (flags And FileFlags.IncludeFixedCells) <> 0
            ' As in SaveGrid, any format other than TextTab, Excel included, is read as
            ' comma-separated lines. The library opens a workbook for Excel. A line is split at
            ' every comma, so a quoted field that holds a comma is broken up here.
            Dim sep As Char = If(format = FileFormatEnum.TextTab, ControlChars.Tab, ","c)
            Dim lines As String() = File.ReadAllLines(fileName, encoding)
            Dim r0 As Integer = If(withFixed, 0, _rows.Fixed)
            Dim c0 As Integer = If(withFixed, 0, _cols.Fixed)
            _rows.Count = r0
            _rows.Count = r0 + lines.Length
            For i As Integer = 0 To lines.Length - 1
                Dim fields As String() = lines(i).Split(sep)
                If c0 + fields.Length > _cols.Count Then _cols.Count = c0 + fields.Length
                For j As Integer = 0 To fields.Length - 1
                    If fields(j) <> "" Then SetData(r0 + i, c0 + j, fields(j))
                Next
            Next
        End Sub

        Public Sub LoadGrid(fileName As String, format As FileFormatEnum, flags As FileFlags)
            LoadGrid(fileName, format, flags, Encoding.Default)
        End Sub

        ''' <summary>Writes rows, columns, cell values, styles and images as XML, for ReadXml.</summary>
        Public Sub WriteXml(fileName As String)
            Dim settings As New XmlWriterSettings() With {.Indent = True}
            Using w As XmlWriter = XmlWriter.Create(fileName, settings)
                w.WriteStartElement("C1FlexGrid")
                w.WriteAttributeString("TreeColumn", _tree.Column.ToString(CultureInfo.InvariantCulture))
                w.WriteAttributeString("TreeStyle", _tree.Style.ToString())
                w.WriteAttributeString("AllowMerging", _allowMerging.ToString())
                w.WriteElementString("Styles", _styles.BuildString(True))
                w.WriteStartElement("Columns")
                w.WriteAttributeString("Fixed", _cols.Fixed.ToString(CultureInfo.InvariantCulture))
                w.WriteAttributeString("Frozen", _cols.Frozen.ToString(CultureInfo.InvariantCulture))
                w.WriteAttributeString("DefaultSize", _cols.DefaultSize.ToString(CultureInfo.InvariantCulture))
                For Each c As Column In _cols
                    w.WriteStartElement("Column")
                    w.WriteAttributeString("Name", c.Name)
                    w.WriteAttributeString("Width", c.Width.ToString(CultureInfo.InvariantCulture))
                    w.WriteAttributeString("Visible", c.Visible.ToString())
                    w.WriteAttributeString("AllowMerging", c.AllowMerging.ToString())
                    w.WriteAttributeString("AllowEditing", c.AllowEditing.ToString())
                    w.WriteAttributeString("Format", c.Format)
                    If c.DataType IsNot Nothing Then w.WriteAttributeString("DataType", c.DataType.AssemblyQualifiedName)
                    WriteStyleAttributes(w, c.Style)
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteStartElement("Rows")
                w.WriteAttributeString("Fixed", _rows.Fixed.ToString(CultureInfo.InvariantCulture))
                w.WriteAttributeString("Frozen", _rows.Frozen.ToString(CultureInfo.InvariantCulture))
                w.WriteAttributeString("DefaultSize", _rows.DefaultSize.ToString(CultureInfo.InvariantCulture))
                For Each r As Row In _rows
                    w.WriteStartElement("Row")
                    w.WriteAttributeString("Height", r.Height.ToString(CultureInfo.InvariantCulture))
                    w.WriteAttributeString("Visible", r.Visible.ToString())
                    w.WriteAttributeString("AllowMerging", r.AllowMerging.ToString())
                    If r._isNode Then
                        w.WriteAttributeString("Level", r._level.ToString(CultureInfo.InvariantCulture))
                        w.WriteAttributeString("Collapsed", r._collapsed.ToString())
                    End If
                    WriteValue(w, "UserData", r.UserData)
                    WriteStyleAttributes(w, r.Style)
                    For Each c As Column In _cols
                        Dim cd As CellData = r.GetCell(c, False)
                        If cd Is Nothing Then Continue For
                        w.WriteStartElement("Cell")
                        w.WriteAttributeString("Col", c.Index.ToString(CultureInfo.InvariantCulture))
                        WriteValue(w, "Value", cd.Value)
                        WriteStyleAttributes(w, cd.Style)
                        If cd.Image IsNot Nothing Then
                            Using ms As New MemoryStream()
                                cd.Image.Save(ms, ImageFormat.Png)
                                w.WriteAttributeString("Image", Convert.ToBase64String(ms.ToArray()))
                            End Using
                        End If
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteEndElement()
            End Using
        End Sub

        Private Shared Sub WriteValue(w As XmlWriter, name As String, value As Object)
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return
            w.WriteAttributeString(name & "Type", value.GetType().FullName)
            w.WriteAttributeString(name, Convert.ToString(value, CultureInfo.InvariantCulture))
        End Sub

        Private Shared Function ReadValue(e As XmlElement, name As String) As Object
            If Not e.HasAttribute(name) Then Return Nothing
            Dim text As String = e.GetAttribute(name)
            Dim t As Type = Type.GetType(e.GetAttribute(name & "Type"))
            If t Is Nothing OrElse t Is GetType(String) Then Return text
            Try
                If t.IsEnum Then Return [Enum].Parse(t, text)
                Return Convert.ChangeType(text, t, CultureInfo.InvariantCulture)
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException
                Return text
            End Try
        End Function

        Private Sub WriteStyleAttributes(w As XmlWriter, style As CellStyle)
            If style Is Nothing Then Return
            If Not style._private AndAlso style.Name <> "" AndAlso _styles(style.Name) Is style Then
                w.WriteAttributeString("StyleName", style.Name)
            Else
                w.WriteAttributeString("Style", style.BuildString(False))
            End If
        End Sub

        Private Function ReadStyle(e As XmlElement) As CellStyle
            If e.HasAttribute("StyleName") Then Return _styles(e.GetAttribute("StyleName"))
            If Not e.HasAttribute("Style") Then Return Nothing
            Dim s As New CellStyle(Me, "", Nothing) With {._private = True}
            s.ParseString(e.GetAttribute("Style"))
            Return s
        End Function

        ''' <summary>Replaces the grid's content by what WriteXml wrote.</summary>
        Public Sub ReadXml(fileName As String)
            Dim doc As New XmlDocument()
            doc.Load(fileName)
            Dim root As XmlElement = doc.DocumentElement
            Dim wasRedraw As Boolean = _redraw
            _redraw = False
            Try
                _styles.ParseString(root("Styles").InnerText)
                Dim colsEl As XmlElement = root("Columns")
                Dim rowsEl As XmlElement = root("Rows")
                Dim colEls As XmlNodeList = colsEl.SelectNodes("Column")
                Dim rowEls As XmlNodeList = rowsEl.SelectNodes("Row")
                _rows.Count = 0
                _cols.Count = 0
                _cols.Count = colEls.Count
                _cols.Fixed = CInt(colsEl.GetAttribute("Fixed"))
                _cols.Frozen = CInt(colsEl.GetAttribute("Frozen"))
                _cols.DefaultSize = CInt(colsEl.GetAttribute("DefaultSize"))
                For i As Integer = 0 To colEls.Count - 1
                    Dim e As XmlElement = DirectCast(colEls(i), XmlElement)
                    Dim c As Column = _cols(i)
                    c.Name = e.GetAttribute("Name")
                    c.Width = CInt(e.GetAttribute("Width"))
                    c.Visible = CBool(e.GetAttribute("Visible"))
                    c.AllowMerging = CBool(e.GetAttribute("AllowMerging"))
                    c.AllowEditing = CBool(e.GetAttribute("AllowEditing"))
                    c.Format = e.GetAttribute("Format")
                    If e.HasAttribute("DataType") Then c.DataType = Type.GetType(e.GetAttribute("DataType"))
                    c.Style = ReadStyle(e)
                Next
                _rows.Count = rowEls.Count
                _rows.Fixed = CInt(rowsEl.GetAttribute("Fixed"))
                _rows.Frozen = CInt(rowsEl.GetAttribute("Frozen"))
                _rows.DefaultSize = CInt(rowsEl.GetAttribute("DefaultSize"))
                For i As Integer = 0 To rowEls.Count - 1
                    Dim e As XmlElement = DirectCast(rowEls(i), XmlElement)
                    Dim r As Row = _rows(i)
                    r.Height = CInt(e.GetAttribute("Height"))
                    r.Visible = CBool(e.GetAttribute("Visible"))
                    r.AllowMerging = CBool(e.GetAttribute("AllowMerging"))
                    If e.HasAttribute("Level") Then
                        r._isNode = True
                        r._level = CInt(e.GetAttribute("Level"))
                        r._collapsed = CBool(e.GetAttribute("Collapsed"))
                    End If
                    r.UserData = ReadValue(e, "UserData")
                    r.Style = ReadStyle(e)
                    For Each ce As XmlElement In e.SelectNodes("Cell")
                        Dim cd As CellData = r.GetCell(_cols(CInt(ce.GetAttribute("Col"))), True)
                        cd.Value = ReadValue(ce, "Value")
                        cd.Style = ReadStyle(ce)
                        If ce.HasAttribute("Image") Then
                            cd.Image = Image.FromStream(New MemoryStream(Convert.FromBase64String(ce.GetAttribute("Image"))))
                        End If
                    Next
                Next
                _tree.Column = CInt(root.GetAttribute("TreeColumn"))
                _tree.Style = CType([Enum].Parse(GetType(TreeStyleFlags), root.GetAttribute("TreeStyle")), TreeStyleFlags)
                _allowMerging = CType([Enum].Parse(GetType(AllowMergingEnum), root.GetAttribute("AllowMerging")), AllowMergingEnum)
            Finally
                _redraw = wasRedraw
                StructureChanged()
            End Try
        End Sub
#End Region

    End Class

    ''' <summary>The grid's file functions as shared calls.</summary>
    Public NotInheritable Class Extensions
        Private Sub New()
        End Sub

        Public Shared Sub SaveGrid(grid As C1FlexGridBase, fileName As String, format As FileFormatEnum, flags As FileFlags, encoding As Encoding)
            grid.SaveGrid(fileName, format, flags, encoding)
        End Sub
    End Class

End Namespace
