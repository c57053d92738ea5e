' Input dialog for a single category name, used for main or sub categories: the caller sets
' Fensterart, and OK stores the trimmed text in the matching property and sets OkPressed.
Option Explicit On

Public Class frmNeuKategorie

    Public OkPressed As Boolean = False
    ''' <summary>
    ''' Only "HAUPTKAT" and "UNTERKAT" are recognized; any other value makes OK clear both
    ''' properties and close with OkPressed still False.
    ''' </summary>
    Public Fensterart As String = "HAUPTKAT" 'default-Wert
    Private mvarHauptkategorie As String = ""
    Private mvarUnterkategorie As String = ""

    Public Property Hauptkategorie() As String
        Get
            Hauptkategorie = mvarHauptkategorie
        End Get
        Set(ByVal Value As String)
            mvarHauptkategorie = Value
        End Set
    End Property

    Public Property Unterkategorie() As String
        Get
            Unterkategorie = mvarUnterkategorie
        End Get
        Set(ByVal Value As String)
            mvarUnterkategorie = Value
        End Set
    End Property

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' Blank or whitespace-only text keeps the dialog open and refocuses the box, so an
        ' accepted name is never empty.
        If txtBezHauptKat.Text.Trim = "" Then
            MsgBox(Trt("Geben Sie eine Bezeichnung für die Kategorie ein."), vbSystemModal, Trt("Neue Hauptkategorie"))
            txtBezHauptKat.Focus()
            Exit Sub
        End If


        If Fensterart = "HAUPTKAT" Then
            mvarHauptkategorie = txtBezHauptKat.Text.Trim
            OkPressed = True
        ElseIf Fensterart = "UNTERKAT" Then
            mvarUnterkategorie = txtBezHauptKat.Text.Trim
            OkPressed = True
        Else
            mvarHauptkategorie = ""
            mvarUnterkategorie = ""
        End If

        Me.Close()
    End Sub

    Private Sub btnAbbruch_Click(sender As Object, e As EventArgs) Handles btnAbbruch.Click

        Me.Close()

    End Sub

End Class
