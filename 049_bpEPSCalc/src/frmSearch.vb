' A search dialog that fills its column dropdown with grid column captions whenever Columns is
' assigned, puts focus on the text box when loaded, and closes on Escape.
Option Explicit On
Option Strict On
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms

Public Class frmSearch

  Public Property Columns() As ColumnCollection
    Get
      Return Me._Columns
    End Get
    Set(ByVal Value As ColumnCollection)
      Me._Columns = Value
      Me.FillComboboxColumns()
    End Set
  End Property
  Private _Columns As ColumnCollection

  Private Sub frmSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    If e.KeyCode = Keys.Escape Then
      Me.Close()
      e.Handled = True
    End If
  End Sub

  Private Sub FillComboboxColumns()
    If Not IsNothing(Me.Columns) Then
      ' Starting at Fixed skips the fixed columns; with Fixed = 1 and Count = 4, columns 1 to 3
      ' are listed.
      For i As Integer = Me.Columns.Fixed To Me.Columns.Count - 1
        Me.C1ComboBox2.Items.Add(Me.Columns(i).Caption)
      Next
    End If
  End Sub

  Private Sub frmSearch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Focus starts in the text box, ready for typing.
    Me.ActiveControl = Me.C1TextBox1
  End Sub

End Class
