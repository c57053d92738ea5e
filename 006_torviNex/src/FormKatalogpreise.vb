''' <summary>
''' Options dialog for catalog price calculation that won't let OK close it until the required dates
''' and price column are filled in. The base reference date lives in a field: the property reads and
''' writes it, and the menu edits it through a child dialog. The price column picker does nothing
''' until ReferenceElement has been set. Both date buttons fill an empty box with the current
''' quarter and year before asking the index module for a date.
''' </summary>
Public Class FormKatalogpreise
    Private _element As bpEleKatBase.bpEleKat.ClassInnerPosition
    ''' <summary>
    ''' An empty string means no base date is set; btnOk_Click tests for exactly "".
    ''' </summary>
    Private _BezugsDatumGrund As String = ""

    Public Property BezugsDatumGrund() As String
        Get
            Return _BezugsDatumGrund
        End Get
        Set(ByVal value As String)
            _BezugsDatumGrund = value
        End Set
    End Property

    Public WriteOnly Property ReferenceElement() As bpEleKatBase.bpEleKat.ClassInnerPosition
        Set(ByVal value As bpEleKatBase.bpEleKat.ClassInnerPosition)
            _element = value
        End Set
    End Property

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' And binds tighter than Or, so this fires when the base date is empty and either index
        ' mode is on, or another column is chosen with index price from master data.
        If _BezugsDatumGrund = "" And (radPreisspalteAndere.Checked And chkIndexpreisAusStamm.Checked _
                Or radPreisindex.Checked) Then
            MsgBox(Trt("Bitte wählen Sie unter Optionen/Grund-Bezugsdatum ein Grund-Bezugsdatum. Dieses Datum wird als Referenzdatum für alle Preise ohne Preisdatum verwendet."), MsgBoxStyle.Information)
            ' Setting None after the click cancels the close that the OK button would otherwise
            ' trigger.
            DialogResult = DialogResult.None
        ElseIf txtBezugsdatum.Text = "" And radPreisindex.Checked _
                Or txtBezugsdatumStamm.Text = "" And (radPreisspalteAndere.Checked And chkIndexpreisAusStamm.Checked) Then
            MsgBox(Trt("Bitte wählen Sie ein Bezugsdatum für die Preisberechnung."), MsgBoxStyle.Information)
            DialogResult = DialogResult.None
        ElseIf radPreisspalteAndere.Checked And txtPreisspalte.Text = "" Then
            MsgBox(Trt("Bitte wählen Sie ein Preisspalte"), MsgBoxStyle.Information)
            DialogResult = DialogResult.None
        End If
    End Sub

    Private Sub btnBezugsdatumStamm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBezugsdatumStamm.Click
        Dim tmp As String
        tmp = txtBezugsdatumStamm.Text
        ' Gives the picker a starting value built as DateToQuarter's result, "/", then the current
        ' year.
        If tmp = "" Then tmp = modPrIndexNET.DateToQuarter(DateTime.Now).ToString & "/" & DateTime.Now.Year.ToString
        tmp = modPrIndexNET.getIndexPreisBezugsdatum(Me, tmp)
        ' A blank result leaves the box unchanged.
        If tmp.Trim <> "" Then
            txtBezugsdatumStamm.Text = tmp.Trim
        End If
    End Sub

    Private Sub btnBezugsdatum_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBezugsdatum.Click
        Dim tmp As String
        tmp = txtBezugsdatum.Text
        If tmp = "" Then tmp = modPrIndexNET.DateToQuarter(DateTime.Now).ToString & "/" & DateTime.Now.Year.ToString
        tmp = modPrIndexNET.getIndexPreisBezugsdatum(Me, tmp)
        If tmp.Trim <> "" Then
            txtBezugsdatum.Text = tmp.Trim
        End If
    End Sub

    Private Sub btnPreisspalte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreisspalte.Click
        Dim add As Boolean = False
        Dim PreisWahlNR As Integer

        If Not _element Is Nothing Then
            ' The lookup key joins StammLB and StammTextQuelle with "_". add and PreisWahlNR are
            ' read back after the call, and the column number is copied only when add is True.
            Call modPrIndexNET.PreisWahl(True, _element.StammLB & "_" & _element.StammTextQuelle, 0, 0, Nothing, True, False, PreisWahlNR, add)
            If add Then
                txtPreisspalte.Text = PreisWahlNR.ToString
            End If

        End If
    End Sub

    Private Sub txtPrzSatz_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPrzSatz.Validating
        ' Cancelling keeps focus in the box until its text is numeric.
        If Not IsNumeric(txtPrzSatz.Text) Then e.Cancel = True
    End Sub

    Private Sub GrundBezugsdatumFestlegenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrundBezugsdatumFestlegenToolStripMenuItem.Click
        Dim frm As New FormGrundBezug
        frm.txtBezugsdatumGrund.Text = _BezugsDatumGrund
        ' The base date changes only on OK. The dialog is disposed explicitly because ShowDialog
        ' leaves it alive.
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then _BezugsDatumGrund = frm.txtBezugsdatumGrund.Text
        frm.Dispose()
    End Sub

    Private Sub FormKatalogpreise_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call TransForm(Me, Nothing)
    End Sub
End Class
