' Wraps a modal dialog for choosing a structure entry. The caller may set StrukturID and
' NoMessage, then calls Start_Struktur_Auswahl and reads StrukturID, StrukturBezeichnung and
' OK_Pressed afterwards. These results are copied only when the dialog's Tag is "OK"; otherwise
' they keep their earlier values.
Imports Qualevia.AldeTra.BPStrukturIdReturn.frmMain
Public Class clsStrukturIdReturn

    Private lngfStrukturID As Integer
    Private strfStrukturBezeichnung As String
    Private blnfOK_Pressed As Boolean = False
    Private blnfNoMessage As Boolean    'Ausgabe von Meldungen kann unterdrückt werden; z.B.  keine Trveistruktur oder Treestruktur ist kaputt

    Property StrukturID As Integer
        Set(value As Integer)
            Me.lngfStrukturID = value
        End Set
        Get
            Return Me.lngfStrukturID
        End Get
    End Property
    Property StrukturBezeichnung As String
        Set(value As String)
            Me.strfStrukturBezeichnung = value
        End Set
        Get
            Return Me.strfStrukturBezeichnung
        End Get
    End Property
    Property OK_Pressed As Boolean
        Set(value As Boolean)
            Me.blnfOK_Pressed = value
        End Set
        Get
            Return Me.blnfOK_Pressed
        End Get
    End Property

    Property NoMessage As Boolean
        Set(value As Boolean)
            Me.blnfNoMessage = value
        End Set
        Get
            Return Me.blnfNoMessage
        End Get
    End Property
    ''' <summary>
    ''' Returns False only when Fill_Struktur(True) fails. A dialog closed without "OK" still
    ''' returns True, so callers must check OK_Pressed.
    ''' </summary>
    Public Function Start_Struktur_Auswahl() As Boolean
        Dim frm As New frmMain
        If frm.Fill_Struktur(True) = False Then
            If Me.blnfNoMessage = False Then
                MsgBox("Keine Projektstruktur vorhanden.", vbSystemModal, "Hinweis")
            End If
            frm.Dispose()
            Return False
        End If

        ' The current StrukturID goes to TreeAufsetzen before the dialog opens, so set it before
        ' calling this method.
        frm.TreeAufsetzen(Me.StrukturID)

        frm.ShowDialog()

        If frm.Tag = "OK" Then
            Me.StrukturID = frm.ID_selected
            Me.StrukturBezeichnung = frm.StrukturBezeichnung
            Me.OK_Pressed = frm.OK_Pressed
        End If
        frm.Dispose()

        Return True

    End Function
End Class
