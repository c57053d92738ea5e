' Stand-in for the C1 list controls (C1.Win.C1List): the multi-column combo over a WinForms
' ComboBox. It binds to its DataSource, lists the source's columns, shows the visible ones side by
' side in its drop-down and asks FetchCellStyle for each entry's picture.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1List

    Public Enum LineStyleEnum
        None = 0
    End Enum

    Public Enum ForeGroundPicturePositionEnum
        LeftOfText = 0
    End Enum

    ''' <summary>Lines between the rows of the drop-down; kept as set.</summary>
    Public Class GridLines
        Public Property Style As LineStyleEnum
    End Class

    ''' <summary>How one entry of the drop-down is drawn.</summary>
    Public Class Style
        Public Property ForeGroundPicturePosition As ForeGroundPicturePositionEnum
        Public Property ForegroundImage As Image
    End Class

    Public Class FetchCellStyleEventArgs
        Inherits EventArgs

        Public Sub New(row As Integer, col As Integer, cellStyle As Style)
            Me.Row = row
            Me.Col = col
            Me.CellStyle = cellStyle
        End Sub

        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Col As Integer
        Public ReadOnly Property CellStyle As Style
    End Class

    Public Delegate Sub FetchCellStyleEventHandler(sender As Object, e As FetchCellStyleEventArgs)

    ''' <summary>A column of the data source.</summary>
    Public Class C1DataColumn
        Friend Sub New(descriptor As PropertyDescriptor)
            Me.Descriptor = descriptor
            Caption = descriptor.DisplayName
        End Sub

        Friend ReadOnly Property Descriptor As PropertyDescriptor
        Public Property Caption As String
    End Class

    ''' <summary>How a column shows in the drop-down.</summary>
    Public Class C1DisplayColumn
        Public Property Visible As Boolean = True
        Public Property Width As Integer
    End Class

    Public Class Split
        Friend Sub New(displayColumns As IList(Of C1DisplayColumn))
            Me.DisplayColumns = New ReadOnlyCollection(Of C1DisplayColumn)(displayColumns)
        End Sub

        Public ReadOnly Property DisplayColumns As ReadOnlyCollection(Of C1DisplayColumn)
    End Class

    Public Class C1Combo
        Inherits ComboBox
        Implements ISupportInitialize

        Private _columns As New ReadOnlyCollection(Of C1DataColumn)(New List(Of C1DataColumn))
        Private _splits As New ReadOnlyCollection(Of Split)({New Split(New List(Of C1DisplayColumn))})
        Private _limitToList As Boolean

        Public Sub New()
            DrawMode = DrawMode.OwnerDrawFixed
        End Sub

        Public Event FetchCellStyle As FetchCellStyleEventHandler

        Public ReadOnly Property Images As New List(Of Image)
        Public ReadOnly Property RowDivider As New GridLines()
        Public Property AddItemSeparator As Char = ";"c
        Public Property Caption As String
        Public Property CaptionHeight As Integer
        Public Property CharacterCasing As CharacterCasing
        Public Property ColumnCaptionHeight As Integer
        Public Property ColumnFooterHeight As Integer
        Public Property ColumnWidth As Integer = 100
        Public Property ContentHeight As Integer
        Public Property DeadAreaBackColor As Color
        Public Property EditorHeight As Integer
        ''' <summary>
        ''' MatchEntryTimeout is only stored in this stub and has no effect on matching typed text.
        ''' </summary>
        Public Property MatchEntryTimeout As Long
        Public Property PropBag As String
        Public Property RowSubDividerColor As Color

        ''' <summary>False lets the user type text that is not in the list.</summary>
        Public Property LimitToList As Boolean
            Get
                Return _limitToList
            End Get
            Set(value As Boolean)
                _limitToList = value
                DropDownStyle = If(value, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        Public Property EditorBackColor As Color
            Get
                Return BackColor
            End Get
            Set(value As Color)
                BackColor = value
            End Set
        End Property

        Public Property EditorForeColor As Color
            Get
                Return ForeColor
            End Get
            Set(value As Color)
                ForeColor = value
            End Set
        End Property

        Public Property EditorFont As Font
            Get
                Return Font
            End Get
            Set(value As Font)
                Font = value
            End Set
        End Property

        Public Property MouseCursor As Cursor
            Get
                Return Cursor
            End Get
            Set(value As Cursor)
                Cursor = value
            End Set
        End Property

        ''' <summary>The columns of the data source.</summary>
        Public ReadOnly Property Columns As ReadOnlyCollection(Of C1DataColumn)
            Get
                Return _columns
            End Get
        End Property

        Public ReadOnly Property Splits As ReadOnlyCollection(Of Split)
            Get
                Return _splits
            End Get
        End Property

        Protected Overrides Sub OnDataSourceChanged(e As EventArgs)
            MyBase.OnDataSourceChanged(e)
            Dim columns As New List(Of C1DataColumn)
            Dim display As New List(Of C1DisplayColumn)
            If DataSource IsNot Nothing Then
                For Each descriptor As PropertyDescriptor In ListBindingHelper.GetListItemProperties(DataSource)
                    columns.Add(New C1DataColumn(descriptor))
                    display.Add(New C1DisplayColumn() With {.Width = ColumnWidth})
                Next
            End If
            _columns = New ReadOnlyCollection(Of C1DataColumn)(columns)
            _splits = New ReadOnlyCollection(Of Split)({New Split(display)})
        End Sub

        ''' <summary>Draws an entry: its picture, then its visible columns (or its text) side by side;
        ''' the edit part shows the display text only.</summary>
        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index < 0 OrElse e.Index >= Items.Count Then Return
            Dim cellStyle As New Style()
            RaiseEvent FetchCellStyle(Me, New FetchCellStyleEventArgs(e.Index, 0, cellStyle))
            Dim x = e.Bounds.X
            If cellStyle.ForegroundImage IsNot Nothing Then
                e.Graphics.DrawImage(cellStyle.ForegroundImage, x, e.Bounds.Y, e.Bounds.Height, e.Bounds.Height)
                x += e.Bounds.Height + 2
            End If
            Dim item = Items(e.Index)
            Dim shown = Splits(0).DisplayColumns
            Dim inEdit = (e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit
            If inEdit OrElse _columns.Count = 0 Then
                TextRenderer.DrawText(e.Graphics, GetItemText(item), e.Font, New Rectangle(x, e.Bounds.Y, e.Bounds.Right - x, e.Bounds.Height), e.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
            Else
                For i As Integer = 0 To _columns.Count - 1
                    If Not shown(i).Visible Then Continue For
                    Dim text = Convert.ToString(_columns(i).Descriptor.GetValue(item))
                    TextRenderer.DrawText(e.Graphics, text, e.Font, New Rectangle(x, e.Bounds.Y, shown(i).Width, e.Bounds.Height), e.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
                    x += shown(i).Width
                Next
            End If
            e.DrawFocusRectangle()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
