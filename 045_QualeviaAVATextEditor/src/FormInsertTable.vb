''' <summary>
''' The dialog of "Tabelle einfügen": the number of rows and columns of the new table.
''' </summary>
Friend Class FormInsertTable
    Inherits Form

    ''' <summary>
    ''' Asks for a table size: the caller shows the form modally and, on OK, reads the two
    ''' NumericUpDown fields directly, which keep rows within 1 to 100 and columns within 1 to 30,
    ''' both starting at 2.
    ''' </summary>
    Friend _numUpDownRows As New NumericUpDown With {.Minimum = 1, .Maximum = 100, .Value = 2}
    Friend _numUpDownColumns As New NumericUpDown With {.Minimum = 1, .Maximum = 30, .Value = 2}

    Public Sub New()
        Text = "Tabelle einfügen"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(240, 110)
        ' Each button carries its DialogResult, so a click closes the modal dialog with that
        ' result without a Click handler.
        Dim ButtonOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(70, 75)}
        Dim ButtonAbbruch As New Button With {.Text = "Abbrechen", .DialogResult = DialogResult.Cancel, .Location = New Point(155, 75)}
        Controls.Add(New Label With {.Text = "Zeilen:", .Location = New Point(12, 14), .AutoSize = True})
        Controls.Add(New Label With {.Text = "Spalten:", .Location = New Point(12, 44), .AutoSize = True})
        _numUpDownRows.Location = New Point(110, 12)
        _numUpDownColumns.Location = New Point(110, 42)
        Controls.AddRange(New Control() {_numUpDownRows, _numUpDownColumns, ButtonOk, ButtonAbbruch})
        ' Enter and Esc act as the OK and Cancel buttons.
        AcceptButton = ButtonOk
        CancelButton = ButtonAbbruch
        ModAllgTranNet.TransForm(Me)
    End Sub
End Class
