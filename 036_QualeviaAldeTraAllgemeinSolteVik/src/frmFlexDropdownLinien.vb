' Shows a combo box of border-style names as a dropdown under one fixed cell of a C1FlexGrid and
' reports the chosen style through DropDownSelection. Clicking that cell's button shows the form,
' activation places it under the cell and opens the list, and closing the list hides the form for
' reuse. InitializeBorderStyleDataMap must fill the shared name map before any instance is built.
Imports C1.Win.C1FlexGrid

Friend Class frmFlexDropdownLinien

    Public Event DropDownSelection(ByVal borderStyle As BorderStyleEnum)

    ''' <summary>
    ''' WithEvents lets this form receive the grid's button and change events, which row and col
    ''' filter down to the one cell it serves.
    ''' </summary>
    Dim WithEvents flexgrid As C1FlexGrid
    Dim row As Integer
    Dim col As Integer
    Public Shared BorderStyleDataMap As Hashtable

    Public Sub New(ByVal flexgrid As C1FlexGrid, ByVal row As Integer, ByVal col As Integer)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.flexgrid = flexgrid
        Me.row = row
        Me.col = col

        ' These Add calls must follow the numbering of BorderStyleEnum. SelectedIndexChanged turns
        ' the list index straight back into that enum.
        Me.ComboBox.Items.Add(BorderStyleDataMap(BorderStyleEnum.None))
        Me.ComboBox.Items.Add(BorderStyleDataMap(BorderStyleEnum.Flat))
        Me.ComboBox.Items.Add(BorderStyleDataMap(BorderStyleEnum.Double))
        Me.ComboBox.Items.Add(BorderStyleDataMap(BorderStyleEnum.Raised))
        Me.ComboBox.Items.Add(BorderStyleDataMap(BorderStyleEnum.Inset))
        Me.ComboBox.Items.Add(BorderStyleDataMap(BorderStyleEnum.Groove))
        Me.ComboBox.Items.Add(BorderStyleDataMap(BorderStyleEnum.Fillet))
        Me.ComboBox.Items.Add(BorderStyleDataMap(BorderStyleEnum.Dotted))
        ' A match happens only if the cell holds one of these name strings. Otherwise nothing is
        ' selected. Changing the selection already raises SelectedIndexChanged here.
        Me.ComboBox.SelectedItem = flexgrid.Item(row, col)

    End Sub

    Private Sub flexgrid_CellButtonClick(ByVal sender As Object, ByVal e As RowColEventArgs) Handles flexgrid.CellButtonClick
        If (e.Row = Me.row And e.Col = Me.col) Then
            Me.Show()
        End If
    End Sub

    Private Sub flexgrid_CellChanged(ByVal sender As Object, ByVal e As RowColEventArgs) Handles flexgrid.CellChanged
        If (e.Row = Me.row And e.Col = Me.col) Then
            ' Keeps the list in step with edits made to the cell elsewhere. A changed selection
            ' raises DropDownSelection again.
            Me.ComboBox.SelectedItem = flexgrid.Item(row, col)
        End If
    End Sub

    Private Sub frmFlexDropdownLinien_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim rect As Rectangle = flexgrid.GetCellRect(row, col)
        ' GetCellRect gives grid-client coordinates, so they are converted to screen coordinates.
        ' Using rect.Bottom puts the form just below the cell, as wide as the cell.
        Me.Location = flexgrid.PointToScreen(New Point(rect.X, rect.Bottom))
        Me.Size = New Size(rect.Width, Me.ComboBox.Height)
        Me.ComboBox.DroppedDown = True
    End Sub

    Private Sub ComboBox_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox.DropDownClosed
        ' Hide rather than Close keeps the instance and its grid handlers alive for the next
        ' button click.
        Me.Hide()
    End Sub

    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox.SelectedIndexChanged
        RaiseEvent DropDownSelection(CType(ComboBox.SelectedIndex, BorderStyleEnum))
    End Sub

    Public Shared Sub InitializeBorderStyleDataMap()
        ' Replaces any earlier map. Its keys are the enum values the constructor looks up.
        BorderStyleDataMap = New Hashtable
        BorderStyleDataMap.Add(BorderStyleEnum.None, "None")
        BorderStyleDataMap.Add(BorderStyleEnum.Flat, "Flat")
        BorderStyleDataMap.Add(BorderStyleEnum.Double, "Double")
        BorderStyleDataMap.Add(BorderStyleEnum.Raised, "Raised")
        BorderStyleDataMap.Add(BorderStyleEnum.Inset, "Inset")
        BorderStyleDataMap.Add(BorderStyleEnum.Groove, "Groove")
        BorderStyleDataMap.Add(BorderStyleEnum.Fillet, "Fillet")
        BorderStyleDataMap.Add(BorderStyleEnum.Dotted, "Dotted")
    End Sub

End Class
