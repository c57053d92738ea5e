''' <summary>
''' Three buttons share one handler that stores the clicked button's Tag, converted by CInt, in
''' WhatButtonPressed and closes; closing another way leaves 3.
''' </summary>
Public Class frmLoeschenDialog

    Public WhatButtonPressed As Integer = 3

    Private Sub btnNurKategorie_Click(sender As Object, e As EventArgs) Handles btnNurKategorie.Click, btnMitAdressbezuegen.Click, btnAbbruch.Click

        Dim myBtn As Button = DirectCast(sender, Button)
        WhatButtonPressed = CInt(myBtn.Tag)
        Me.Close()

    End Sub

    Private Sub frmLoeschenDialog_Load(sender As Object, e As EventArgs) Handles Me.Load
        TransForm(Me, Nothing)
    End Sub
End Class
