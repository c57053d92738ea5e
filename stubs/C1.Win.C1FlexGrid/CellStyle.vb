' Stand-in for the ComponentOne FlexGrid for WinForms (C1.Win.C1FlexGrid): CellStyle, CellBorder and
' CellStyleCollection. Written from the suite's callers: a style holds the elements that were set on
' it and takes every other element from the style it is based on (Normal, in the end).
Imports System.Drawing
Imports System.Globalization
Imports System.Text
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid

    ''' <summary>The border drawn at the right and bottom edges of a cell.</summary>
    Public Class CellBorder
        Private ReadOnly _owner As CellStyle
        Friend _style As BorderStyleEnum?
        Friend _color As Color?
        Friend _width As Integer?
        Friend _direction As BorderDirEnum?

        Friend Sub New(owner As CellStyle)
            _owner = owner
        End Sub

        Private ReadOnly Property Fallback As CellBorder
            Get
                Dim b As CellStyle = _owner.BaseStyle
                If b Is Nothing Then Return Nothing
                Return b.Border
            End Get
        End Property

        Public Property Style As BorderStyleEnum
            Get
                If _style.HasValue Then Return _style.Value
                If Fallback IsNot Nothing Then Return Fallback.Style
                Return BorderStyleEnum.Flat
            End Get
            Set(value As BorderStyleEnum)
                _style = value
                _owner.Changed()
            End Set
        End Property

        Public Property Color As Color
            Get
                If _color.HasValue Then Return _color.Value
                If Fallback IsNot Nothing Then Return Fallback.Color
                Return SystemColors.ControlDark
            End Get
            Set(value As Color)
                _color = value
                _owner.Changed()
            End Set
        End Property

        Public Property Width As Integer
            Get
                If _width.HasValue Then Return _width.Value
                If Fallback IsNot Nothing Then Return Fallback.Width
                Return 1
            End Get
            Set(value As Integer)
                _width = value
                _owner.Changed()
            End Set
        End Property

        Public Property Direction As BorderDirEnum
            Get
                If _direction.HasValue Then Return _direction.Value
                If Fallback IsNot Nothing Then Return Fallback.Direction
                Return BorderDirEnum.Both
            End Get
            Set(value As BorderDirEnum)
                _direction = value
                _owner.Changed()
            End Set
        End Property

        Friend ReadOnly Property IsDefined As Boolean
            Get
                Return _style.HasValue OrElse _color.HasValue OrElse _width.HasValue OrElse _direction.HasValue
            End Get
        End Property

        Friend Sub CopyDefinedFrom(other As CellBorder)
            If other._style.HasValue Then _style = other._style
            If other._color.HasValue Then _color = other._color
            If other._width.HasValue Then _width = other._width
            If other._direction.HasValue Then _direction = other._direction
        End Sub
    End Class

    ''' <summary>
    ''' A set of display elements. Elements not set on the style come from its base style; a style
    ''' of a grid without a base takes them from the grid's Normal style.
    ''' </summary>
    Public Class CellStyle
        Friend _grid As C1FlexGridBase
        Friend _baseStyle As CellStyle
        ' A style that Cell()/SetCellXxx made for one cell only; such a style may be changed in place.
        Friend _private As Boolean
        ' A style computed for drawing or reading (GetCellStyleDisplay); changing it changes no cell.
        Friend _detached As Boolean
        Private _name As String
        Private _backColor As Color?
        Private _foreColor As Color?
        Private _font As Font
        Private _textAlign As TextAlignEnum?
        Private _imageAlign As ImageAlignEnum?
        Private _format As String
        Private _wordWrap As Boolean?
        Private _textDirection As TextDirectionEnum?
        Private ReadOnly _border As CellBorder
        Private _userData As Object

        Friend Sub New(grid As C1FlexGridBase, name As String, baseStyle As CellStyle)
            _grid = grid
            _name = name
            _baseStyle = baseStyle
            _border = New CellBorder(Me)
        End Sub

        ''' <summary>The style that supplies the elements this one does not set.</summary>
        Friend ReadOnly Property BaseStyle As CellStyle
            Get
                If _baseStyle IsNot Nothing Then Return _baseStyle
                If _grid Is Nothing Then Return Nothing
                Dim normal As CellStyle = _grid.Styles.Normal
                If normal Is Me Then Return Nothing
                Return normal
            End Get
        End Property

        Friend Sub Changed()
            If _grid IsNot Nothing AndAlso Not _detached Then _grid.InvalidateGrid()
        End Sub

        ''' <summary>No element is set on this style.</summary>
        Friend ReadOnly Property IsEmpty As Boolean
            Get
                Return Not (_backColor.HasValue OrElse _foreColor.HasValue OrElse _font IsNot Nothing OrElse _textAlign.HasValue OrElse
                            _imageAlign.HasValue OrElse _format IsNot Nothing OrElse _wordWrap.HasValue OrElse _textDirection.HasValue OrElse
                            _border.IsDefined)
            End Get
        End Property

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property

        Public Property BackColor As Color
            Get
                If _backColor.HasValue Then Return _backColor.Value
                If BaseStyle IsNot Nothing Then Return BaseStyle.BackColor
                Return SystemColors.Window
            End Get
            Set(value As Color)
                _backColor = value
                Changed()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                If _foreColor.HasValue Then Return _foreColor.Value
                If BaseStyle IsNot Nothing Then Return BaseStyle.ForeColor
                Return SystemColors.WindowText
            End Get
            Set(value As Color)
                _foreColor = value
                Changed()
            End Set
        End Property

        Public Property Font As Font
            Get
                If _font IsNot Nothing Then Return _font
                If BaseStyle IsNot Nothing Then Return BaseStyle.Font
                If _grid IsNot Nothing Then Return _grid.Font
                Return Control.DefaultFont
            End Get
            Set(value As Font)
                _font = value
                Changed()
            End Set
        End Property

        Public Property TextAlign As TextAlignEnum
            Get
                If _textAlign.HasValue Then Return _textAlign.Value
                If BaseStyle IsNot Nothing Then Return BaseStyle.TextAlign
                Return TextAlignEnum.GeneralCenter
            End Get
            Set(value As TextAlignEnum)
                _textAlign = value
                Changed()
            End Set
        End Property

        ''' <summary>
        ''' This stub makes ImageAlign Friend, so code outside the assembly cannot read or set it,
        ''' unlike the C1FlexGrid library, where CellStyle.ImageAlign is public.
        ''' </summary>
        Friend Property ImageAlign As ImageAlignEnum
            Get
                If _imageAlign.HasValue Then Return _imageAlign.Value
                If BaseStyle IsNot Nothing Then Return BaseStyle.ImageAlign
                Return ImageAlignEnum.LeftCenter
            End Get
            Set(value As ImageAlignEnum)
                _imageAlign = value
                Changed()
            End Set
        End Property

        Public Property Format As String
            Get
                If _format IsNot Nothing Then Return _format
                If BaseStyle IsNot Nothing Then Return BaseStyle.Format
                Return ""
            End Get
            Set(value As String)
                _format = value
                Changed()
            End Set
        End Property

        Public Property WordWrap As Boolean
            Get
                If _wordWrap.HasValue Then Return _wordWrap.Value
                If BaseStyle IsNot Nothing Then Return BaseStyle.WordWrap
                Return False
            End Get
            Set(value As Boolean)
                _wordWrap = value
                Changed()
            End Set
        End Property

        Public Property TextDirection As TextDirectionEnum
            Get
                If _textDirection.HasValue Then Return _textDirection.Value
                If BaseStyle IsNot Nothing Then Return BaseStyle.TextDirection
                Return TextDirectionEnum.Normal
            End Get
            Set(value As TextDirectionEnum)
                _textDirection = value
                Changed()
            End Set
        End Property

        Public ReadOnly Property Border As CellBorder
            Get
                Return _border
            End Get
        End Property

        ''' <summary>Free data of the caller; not inherited from the base style.</summary>
        Public Property UserData As Object
            Get
                Return _userData
            End Get
            Set(value As Object)
                _userData = value
            End Set
        End Property

        ''' <summary>Copies the elements set on other into this style.</summary>
        Friend Sub MergeWith(other As CellStyle)
            If other Is Nothing Then Return
            If other._backColor.HasValue Then _backColor = other._backColor
            If other._foreColor.HasValue Then _foreColor = other._foreColor
            If other._font IsNot Nothing Then _font = other._font
            If other._textAlign.HasValue Then _textAlign = other._textAlign
            If other._imageAlign.HasValue Then _imageAlign = other._imageAlign
            If other._format IsNot Nothing Then _format = other._format
            If other._wordWrap.HasValue Then _wordWrap = other._wordWrap
            If other._textDirection.HasValue Then _textDirection = other._textDirection
            _border.CopyDefinedFrom(other._border)
            Changed()
        End Sub

        ''' <summary>A style of the same grid and base, with the same elements set.</summary>
        Friend Function CloneDefined(name As String) As CellStyle
            Dim s As New CellStyle(_grid, name, _baseStyle)
            s.MergeWith(Me)
            s._userData = _userData
            Return s
        End Function

        ''' <summary>
        ''' The elements as "Key:Value;" pairs, Font first. With includeEmpty the inherited values are
        ''' written too.
        ''' </summary>
        Friend Function BuildString(Optional includeEmpty As Boolean = False) As String
            Dim sb As New StringBuilder()
            If _font IsNot Nothing OrElse includeEmpty Then sb.Append("Font:").Append(FontToString(Font)).Append(";"c)
            If _backColor.HasValue OrElse includeEmpty Then sb.Append("BackColor:").Append(ColorToString(BackColor)).Append(";"c)
            If _foreColor.HasValue OrElse includeEmpty Then sb.Append("ForeColor:").Append(ColorToString(ForeColor)).Append(";"c)
            If _textAlign.HasValue OrElse includeEmpty Then sb.Append("TextAlign:").Append(TextAlign.ToString()).Append(";"c)
            If _imageAlign.HasValue Then sb.Append("ImageAlign:").Append(ImageAlign.ToString()).Append(";"c)
            If (_format IsNot Nothing AndAlso _format <> "") Then sb.Append("Format:").Append(_format).Append(";"c)
            If _wordWrap.HasValue OrElse includeEmpty Then sb.Append("WordWrap:").Append(WordWrap.ToString()).Append(";"c)
            If _textDirection.HasValue Then sb.Append("TextDirection:").Append(TextDirection.ToString()).Append(";"c)
            If _border.IsDefined OrElse includeEmpty Then
                sb.Append("Border:").Append(Border.Style.ToString()).Append(","c).Append(Border.Width).Append(","c) _
                  .Append(Border.Direction.ToString()).Append(","c).Append(ColorToString(Border.Color)).Append(";"c)
            End If
            Return sb.ToString()
        End Function

        ''' <summary>Sets the elements named in a string as BuildString writes it.</summary>
        Friend Sub ParseString(value As String)
            If value Is Nothing Then Return
            For Each part As String In value.Split(";"c)
                Dim i As Integer = part.IndexOf(":"c)
                If i <= 0 Then Continue For
                Dim key As String = part.Substring(0, i).Trim()
                Dim v As String = part.Substring(i + 1).Trim()
                Try
                    Select Case key.ToLowerInvariant()
                        Case "font" : _font = FontFromString(v)
                        Case "backcolor" : _backColor = ColorFromString(v)
                        Case "forecolor" : _foreColor = ColorFromString(v)
                        Case "textalign" : _textAlign = CType([Enum].Parse(GetType(TextAlignEnum), v, True), TextAlignEnum)
                        Case "imagealign" : _imageAlign = CType([Enum].Parse(GetType(ImageAlignEnum), v, True), ImageAlignEnum)
                        Case "format" : _format = v
                        Case "wordwrap" : _wordWrap = Boolean.Parse(v)
                        Case "textdirection" : _textDirection = CType([Enum].Parse(GetType(TextDirectionEnum), v, True), TextDirectionEnum)
                        Case "border"
                            Dim b As String() = v.Split(New Char() {","c}, 4)
                            If b.Length > 0 AndAlso b(0).Trim() <> "" Then _border._style = CType([Enum].Parse(GetType(BorderStyleEnum), b(0).Trim(), True), BorderStyleEnum)
                            If b.Length > 1 Then _border._width = Integer.Parse(b(1).Trim(), CultureInfo.InvariantCulture)
                            If b.Length > 2 Then _border._direction = CType([Enum].Parse(GetType(BorderDirEnum), b(2).Trim(), True), BorderDirEnum)
                            If b.Length > 3 Then _border._color = ColorFromString(b(3))
                    End Select
                Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is OverflowException
                    ' An element this grid cannot read is left as it was.
                End Try
            Next
            Changed()
        End Sub

        Friend Shared Function ColorToString(c As Color) As String
            If c.IsNamedColor Then Return c.Name
            Return "#" & c.ToArgb().ToString("X8", CultureInfo.InvariantCulture)
        End Function

        Friend Shared Function ColorFromString(s As String) As Color
            s = s.Trim()
            If s.StartsWith("#") Then
                Dim argb As Integer = Integer.Parse(s.Substring(1), NumberStyles.HexNumber, CultureInfo.InvariantCulture)
                If s.Length <= 7 Then argb = argb Or &HFF000000
                Return Color.FromArgb(argb)
            End If
            If s.Contains(",") Then
                Dim p As String() = s.Split(","c)
                If p.Length = 3 Then Return Color.FromArgb(CInt(p(0).Trim()), CInt(p(1).Trim()), CInt(p(2).Trim()))
                Return Color.FromArgb(CInt(p(0).Trim()), CInt(p(1).Trim()), CInt(p(2).Trim()), CInt(p(3).Trim()))
            End If
            Dim named As Color = Color.FromName(s)
            If Not named.IsKnownColor Then Throw New FormatException(s)
            Return named
        End Function

        ''' <summary>"Name, 8.25pt" with ", style=Bold, Italic" when the font has a style.</summary>
        Friend Shared Function FontToString(f As Font) As String
            Dim s As String = f.Name & ", " & f.SizeInPoints.ToString(CultureInfo.InvariantCulture) & "pt"
            If f.Style <> FontStyle.Regular Then s &= ", style=" & f.Style.ToString()
            Return s
        End Function

        Friend Shared Function FontFromString(s As String) As Font
            Dim parts As String() = s.Split(New Char() {","c}, 2)
            Dim name As String = parts(0).Trim()
            Dim size As Single = 8.25F
            Dim style As FontStyle = FontStyle.Regular
            If parts.Length > 1 Then
                Dim rest As String = parts(1)
                Dim iStyle As Integer = rest.IndexOf("style=", StringComparison.OrdinalIgnoreCase)
                If iStyle >= 0 Then
                    style = CType([Enum].Parse(GetType(FontStyle), rest.Substring(iStyle + 6).Trim(), True), FontStyle)
                    rest = rest.Substring(0, iStyle)
                End If
                rest = rest.Trim().TrimEnd(","c).Trim()
                If rest.EndsWith("pt", StringComparison.OrdinalIgnoreCase) Then rest = rest.Substring(0, rest.Length - 2)
                If rest <> "" Then size = Single.Parse(rest.Trim(), CultureInfo.InvariantCulture)
            End If
            Return New Font(name, size, style)
        End Function
    End Class

    ''' <summary>The named styles of a grid: the built-in ones and those the program adds.</summary>
    Public Class CellStyleCollection
        Implements IEnumerable

        Private ReadOnly _grid As C1FlexGridBase
        Private ReadOnly _styles As New List(Of CellStyle)

        Friend Sub New(grid As C1FlexGridBase)
            _grid = grid
            Dim normal As New CellStyle(grid, "Normal", Nothing)
            _styles.Add(normal)
            normal.BackColor = SystemColors.Window
            normal.ForeColor = SystemColors.WindowText
            normal.Border.Style = BorderStyleEnum.Flat
            normal.Border.Color = SystemColors.ControlDark
            normal.Border.Width = 1
            normal.Border.Direction = BorderDirEnum.Both
            _styles.Add(New CellStyle(grid, "Alternate", Nothing))
            Dim fixed As New CellStyle(grid, "Fixed", Nothing)
            _styles.Add(fixed)
            fixed.BackColor = SystemColors.Control
            fixed.ForeColor = SystemColors.ControlText
            fixed.Border.Color = SystemColors.ControlDark
            Dim highlight As New CellStyle(grid, "Highlight", Nothing)
            _styles.Add(highlight)
            highlight.BackColor = SystemColors.Highlight
            highlight.ForeColor = SystemColors.HighlightText
            Dim focus As New CellStyle(grid, "Focus", Nothing)
            _styles.Add(focus)
            _styles.Add(New CellStyle(grid, "Editor", Nothing))
            _styles.Add(New CellStyle(grid, "Search", Nothing))
            _styles.Add(New CellStyle(grid, "Frozen", Nothing))
            Dim empty As New CellStyle(grid, "EmptyArea", Nothing)
            _styles.Add(empty)
            empty.BackColor = SystemColors.AppWorkspace
            empty.Border.Style = BorderStyleEnum.None
        End Sub

        Public ReadOnly Property Normal As CellStyle
            Get
                Return _styles(0)
            End Get
        End Property

        Public ReadOnly Property Alternate As CellStyle
            Get
                Return Me("Alternate")
            End Get
        End Property

        Public ReadOnly Property Fixed As CellStyle
            Get
                Return Me("Fixed")
            End Get
        End Property

        Public ReadOnly Property Highlight As CellStyle
            Get
                Return Me("Highlight")
            End Get
        End Property

        Public ReadOnly Property Focus As CellStyle
            Get
                Return Me("Focus")
            End Get
        End Property

        Public ReadOnly Property Frozen As CellStyle
            Get
                Return Me("Frozen")
            End Get
        End Property

        Public ReadOnly Property EmptyArea As CellStyle
            Get
                Return Me("EmptyArea")
            End Get
        End Property

        ''' <summary>The style of that name (case-insensitive), or Nothing.</summary>
        Default Public ReadOnly Property Item(name As String) As CellStyle
            Get
                For Each s As CellStyle In _styles
                    If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return s
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>The built-in style of that kind.</summary>
        Default Public ReadOnly Property Item(kind As CellStyleEnum) As CellStyle
            Get
                Return Me(kind.ToString())
            End Get
        End Property

        Public Function Contains(name As String) As Boolean
            Return Me(name) IsNot Nothing
        End Function

        ''' <summary>Adds a style of that name, or returns the one that exists.</summary>
        Public Function Add(name As String) As CellStyle
            Return Add(name, Nothing)
        End Function

        ''' <summary>Adds a style of that name based on basedOn (its set elements are copied).</summary>
        Public Function Add(name As String, basedOn As CellStyle) As CellStyle
            Dim s As CellStyle = Me(name)
            If s Is Nothing Then
                s = New CellStyle(_grid, name, Nothing)
                _styles.Add(s)
            End If
            If basedOn IsNot Nothing AndAlso basedOn IsNot s Then s.MergeWith(basedOn)
            Return s
        End Function

        ''' <summary>Every style as "Name{elements}", one per line.</summary>
        Public Function BuildString(Optional includeEmpty As Boolean = False) As String
            Dim sb As New StringBuilder()
            For Each s As CellStyle In _styles
                Dim body As String = s.BuildString(includeEmpty AndAlso s Is Normal)
                If body = "" AndAlso Not includeEmpty Then Continue For
                sb.Append(s.Name).Append("{"c).Append(body).Append("}"c).Append(vbTab)
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Reads "Name{elements}" entries (tab- or line-separated); new names are added.</summary>
        Public Sub ParseString(value As String)
            If String.IsNullOrEmpty(value) Then Return
            Dim pos As Integer = 0
            While pos < value.Length
                Dim open As Integer = value.IndexOf("{"c, pos)
                If open < 0 Then Exit While
                Dim close As Integer = value.IndexOf("}"c, open)
                If close < 0 Then Exit While
                Dim name As String = value.Substring(pos, open - pos).Trim(" "c, vbTab(0), vbCr(0), vbLf(0))
                If name <> "" Then Add(name).ParseString(value.Substring(open + 1, close - open - 1))
                pos = close + 1
            End While
            _grid.InvalidateGrid()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _styles.GetEnumerator()
        End Function
    End Class

End Namespace
