' Dialog that gathers options for creating estimates and hands them back through public fields
' once closed. On load, TransForm decides whether the defaults apply: both checkboxes start
' checked, and the cost-group list is filled from the database with DIN18 preselected. Each
' cost-group choice fills the level list with 1 to 5 and selects that group's structure depth. OK
' copies the selections into the Out_ fields and sets OKPressed, so callers read those fields only
' after the form has closed.
Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports Qualevia.Allgemein.DB

Public Class frmBKIOptions
    ''' <summary>
    ''' Stays False when the form is closed without OK, so callers can tell a cancel from a
    ''' confirmation.
    ''' </summary>
    Public OKPressed As Boolean = False

    Public Out_NachLBoderDIN As String = ""
    Public Out_BisStufe As Integer = 0
    Public Out_AuchNachLB As Boolean = False

    ''' <summary>
    ''' Structure depths kept in the same order as the cboNachLBoderDIN items, indexed from 1 as
    ''' Collection requires.
    ''' </summary>
    Private collOfStufen As Collection = Nothing

    Private Sub btnAbbruch_Click(sender As Object, e As EventArgs) Handles btnAbbruch.Click
        OKPressed = False
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' With the box unchecked, Out_NachLBoderDIN and Out_BisStufe keep their defaults of "" and
        ' 0.
        If ckbKGSchaetzungErstellen.Checked Then
            Dim myAnzeigeName As String

            If cboNachLBoderDIN.Text <> "" Then
                myAnzeigeName = cboNachLBoderDIN.Text
                Out_NachLBoderDIN = cKoKostenGrpHead.GetNameFromAnzeigeName(myAnzeigeName)
            End If
            If cboBisStufe.Text <> "" Then
                ' TryParse writes 0 into Out_BisStufe if the text is not a whole number.
                Integer.TryParse(cboBisStufe.Text, Out_BisStufe)
            End If
        End If

        If ckbLBSchaetzungErstellen.Checked Then
            ' Never reset to False here, so the field stays False only while this box is unchecked
            ' at OK.
            Out_AuchNachLB = True
        End If

        OKPressed = True

        Me.Close()
    End Sub

    Private Sub frmBKIOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The defaults are applied only when TransForm returns True.
        If TransForm(Me, Nothing) Then
            Me.ckbKGSchaetzungErstellen.Checked = True
            ' Setting Checked in code does not raise Click, so the handler is called directly to
            ' fill and enable the combo boxes.
            Me.ckbKGSchaetzungErstellen_Click(Nothing, Nothing)
            Me.ckbLBSchaetzungErstellen.Checked = True
        End If
    End Sub

    Private Sub ckbKGSchaetzungErstellen_Click(sender As Object, e As EventArgs) Handles ckbKGSchaetzungErstellen.Click
        If Me.ckbKGSchaetzungErstellen.Checked Then
            fillCboNachLBoderDIN(cKoKostenGrpHead.GetAnzeigeNameFromName("DIN18"))
            Me.cboNachLBoderDIN.Enabled = True
            Me.cboBisStufe.Enabled = True
        Else
            Me.cboNachLBoderDIN.Items.Clear()
            Me.cboNachLBoderDIN.Enabled = False
            Me.cboBisStufe.Items.Clear()
            Me.cboBisStufe.Enabled = False
        End If
    End Sub

    Private Sub fillCboNachLBoderDIN(ByVal parNachLBoderDINposTo As String)
        Dim myCN As New cBaseKostenGrpHead
        Dim oList As System.Collections.Generic.List(Of System.Collections.Hashtable)
        Dim oHT As System.Collections.Hashtable
        Dim mySQL As String

        Dim lngSelectedIndex As Integer = -1

        ' The customer's own cost-group heads without a project-specific entry, plus DIN06 and
        ' DIN18, with the customer's heads listed first.
        mySQL = "SELECT Name, StrukTiefe FROM KostenGrpHead " & _
                "WHERE (VonKunde = TRUE AND (ProjektSpezialKG = '' OR ProjektSpezialKG IS NULL)) OR Name IN ('DIN06', 'DIN18') " & _
                "ORDER BY VonKunde DESC, Name"

        oList = BPDBEngine.SetUpSELECT(myCN.FullDatabaseName, mySQL)

        ' This local list shadows the field; it is assigned to the field before any item is
        ' selected, because selecting raises SelectedIndexChanged, which reads the field.
        Dim collOfStufen As New Collection
        Me.cboNachLBoderDIN.Items.Clear()

        For Each oHT In oList
            Me.cboNachLBoderDIN.Items.Add(cKoKostenGrpHead.GetAnzeigeNameFromName(oHT("Name".ToUpper).ToString))
            collOfStufen.Add(CInt(oHT("StrukTiefe".ToUpper)))
            ' The match is made on display names, because the parameter holds a display name.
            If cKoKostenGrpHead.GetAnzeigeNameFromName(oHT("Name".ToUpper).ToString) = parNachLBoderDINposTo Then
                lngSelectedIndex = Me.cboNachLBoderDIN.Items.Count - 1
            End If
        Next
        Me.collOfStufen = collOfStufen

        If lngSelectedIndex > -1 Then Me.cboNachLBoderDIN.SelectedIndex = lngSelectedIndex
    End Sub

    Private Sub cboNachLBoderDIN_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboNachLBoderDIN.SelectedIndexChanged
        Dim lngFillTo As Integer = 5

        ' Collection indices start at 1, so combo index 0 maps to item 1.
        Dim lngGrp As Integer = CInt(collOfStufen(Me.cboNachLBoderDIN.SelectedIndex + 1))
        Dim lngStuf As Integer = 0
        Dim i As Integer

        Me.cboBisStufe.Items.Clear()

        For i = 1 To lngFillTo
            Me.cboBisStufe.Items.Add(i.ToString)
            If i = lngGrp Then
                lngStuf = i
            End If
        Next
        ' If the group's depth is 3, items "1" to "5" are added and index 2 ("3") is selected.
        If lngStuf > 0 Then Me.cboBisStufe.SelectedIndex = lngStuf - 1 'von 1 ausgehend
        ' A depth outside 1 to 5, such as 7, selects the last item, "5".
        If lngStuf = 0 Then Me.cboBisStufe.SelectedIndex = Me.cboBisStufe.Items.Count - 1
    End Sub
End Class
