''' <summary>
''' Lets the user pick a reference quantity and derive a conversion factor from a source project's
''' value to a target value. The caller must set BaseProjektQuell and KoBKBNetZiel before showing
''' the form, because Load reads both. Each text box's TextChanged handler parses its text into a
''' field, and Faktor divides the target field by the source field, so the factor label follows
''' every edit. After closing, the caller reads OkPressed together with the two values and Faktor.
''' </summary>
Public Class frmBezugsgroessenAbfrage

    Private mvarBaseProjektQuell As cBaseProjekt
    Private mvarKoBKBNetZiel As cKoBKBNet

    Private mvarBezGroesseQuell As Double
    Private mvarBezGroesseZiel As Double

    Private mvarOkPressed As Boolean = False

    Public ReadOnly Property OkPressed() As Boolean
        Get
            OkPressed = mvarOkPressed
        End Get
    End Property

    Public WriteOnly Property BaseProjektQuell() As cBaseProjekt
        Set(ByVal value As cBaseProjekt)
            mvarBaseProjektQuell = value
        End Set
    End Property

    Public WriteOnly Property KoBKBNetZiel() As cKoBKBNet
        Set(ByVal value As cKoBKBNet)
            mvarKoBKBNetZiel = value
        End Set
    End Property


    Public ReadOnly Property BezGroesseQuell() As Double
        Get
            BezGroesseQuell = mvarBezGroesseQuell
        End Get
    End Property

    Public ReadOnly Property BezGroesseZiel() As Double
        Get
            BezGroesseZiel = mvarBezGroesseZiel
        End Get
    End Property

    Public ReadOnly Property Faktor() As Double

        Get
            ' Target divided by source, e.g. 1200 / 1000 gives 1.2. A source of 0 gives an
            ' infinity, or NaN when both are 0, and each of these returns 0, which fill_Values and
            ' fill_FaktorLbl treat as invalid.
            Dim pvarFact As Double = (BezGroesseZiel / BezGroesseQuell)

            If IsNumeric(pvarFact) AndAlso Not Double.IsNaN(pvarFact) Then
                If Double.IsPositiveInfinity(pvarFact) Or Double.IsNegativeInfinity(pvarFact) Then
                    Faktor = 0
                Else
                    Faktor = pvarFact
                End If
            Else
                Faktor = 0
            End If
        End Get
    End Property

    Public Sub New()


        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

    Private Sub frmBezugsgroessenAbfrage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' When the combo gets items, fill_Combo's SelectedIndex assignment raises
    ''' SelectedIndexChanged, which already runs fill_Values. The explicit call also covers an empty
    ''' combo, where the label must still be set.
    ''' </summary>
    Private Sub frmBezugsgroessenAbfrage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        fill_Combo("BGF")
        fill_Values()

    End Sub

    ''' <summary>
    ''' Adds each Kuerzel of the target collection in order and preselects the last item equal to
    ''' parBezugToPos. With no match the first item is selected. With an empty collection nothing is
    ''' selected and Text stays empty.
    ''' </summary>
    Private Sub fill_Combo(ByVal parBezugToPos As String)

        Dim pvarBGFIndex As Integer = 0
        For Each pvarError As cKoBKBNetKenngroessen In mvarKoBKBNetZiel.KoBKBNetKenngroessenCol
            cobBezgroessenKuerzel.Items.Add(pvarError.KoKenngroessenKuerzel)

            If parBezugToPos = pvarError.KoKenngroessenKuerzel Then
                pvarBGFIndex = cobBezgroessenKuerzel.Items.Count - 1
            End If

        Next

        If cobBezgroessenKuerzel.Items.Count > 0 Then cobBezgroessenKuerzel.SelectedIndex = pvarBGFIndex

    End Sub

    ''' <summary>
    ''' The target value comes from the first collection item whose Kuerzel matches the selection;
    ''' if none matches, the target box keeps its previous text. Setting a box's Text raises its
    ''' TextChanged handler when the text differs, which updates the parsed field before
    ''' fill_FaktorLbl runs.
    ''' </summary>
    Private Sub fill_Values()

        If cobBezgroessenKuerzel.Text <> "" Then

            For Each pvarBezGrArt As cKoBKBNetKenngroessen In mvarKoBKBNetZiel.KoBKBNetKenngroessenCol
                If pvarBezGrArt.KoKenngroessenKuerzel = cobBezgroessenKuerzel.Text Then
                    txtZielBezugsgroesseWert.Text = pvarBezGrArt.Menge.ToString("#0.0##")
                    Exit For
                End If
            Next

            Dim pvarWert As Double = 0
            ' Only these four Kuerzel have a source value on the project. Any other gives 0, so
            ' the factor shows as invalid until a source value is typed.
            Select Case cobBezgroessenKuerzel.Text
                Case "HNF" : pvarWert = mvarBaseProjektQuell.HNF
                Case "WF" : pvarWert = mvarBaseProjektQuell.WF
                Case "BGF" : pvarWert = mvarBaseProjektQuell.BGF
                Case "BRI" : pvarWert = mvarBaseProjektQuell.BRI
                Case Else : pvarWert = 0
            End Select

            txtQuellBezugsgroesseWert.Text = pvarWert.ToString("#0.0##")
        End If

        fill_FaktorLbl()

    End Sub

    ''' <summary>
    ''' Faktor is also 0 when the target is 0, so that case shows the same translated text as a
    ''' failed division.
    ''' </summary>
    Private Sub fill_FaktorLbl()

        If Faktor = 0 Then
            lblFaktorWert.Text = Trt("ungültig")
            Exit Sub
        End If
        ' Shows up to six decimals, e.g. 1 / 3 shows as 0.333333.
        lblFaktorWert.Text = Faktor.ToString("#0.0#####")

    End Sub

    ''' <summary>
    ''' Sets Kuerzel and calls Laden. lblDimension is updated only when ID is above zero afterwards;
    ''' otherwise it keeps the last dimension shown.
    ''' </summary>
    Private Sub cobBezgroessenKuerzel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cobBezgroessenKuerzel.SelectedIndexChanged

        Dim pvarNewBaseKoKenngroessen As New cBaseKoKenngroessen

        pvarNewBaseKoKenngroessen.Kuerzel = cobBezgroessenKuerzel.Text
        pvarNewBaseKoKenngroessen.Laden()

        If pvarNewBaseKoKenngroessen.ID > 0 Then lblDimension.Text = pvarNewBaseKoKenngroessen.Dimension

        fill_Values()

    End Sub

    ''' <summary>
    ''' Checks run in the order selection, source, target. The first failure shows a message,
    ''' focuses the related control and leaves OkPressed False. Negative factors can appear in the
    ''' label, but they are rejected here.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        If cobBezgroessenKuerzel.Text = "" Then
            MsgBox(Trt("Wählen Sie erst eine Beugsgrösse!"), MsgBoxStyle.Information, Trt("Ermittlung Umrechnungsfaktor"))
            cobBezgroessenKuerzel.Focus()
            Exit Sub
        End If

        If mvarBezGroesseQuell <= 0 Then
            MsgBox(Trt("Quellen-Bezugsgrößenwert muss eine positive Zahl größer 0 sein!"), MsgBoxStyle.Information, Trt("Ermittlung Umrechnungsfaktor"))
            txtQuellBezugsgroesseWert.Focus()
            Exit Sub
        End If

        If mvarBezGroesseZiel <= 0 Then
            MsgBox(Trt("Ziel-Bezugsgrößenwert muß eine positive Zahl größer 0 sein!"), MsgBoxStyle.Information, Trt("Ermittlung Umrechnungsfaktor"))
            txtZielBezugsgroesseWert.Focus()
            Exit Sub
        End If

        mvarOkPressed = True

        ' Closed from ShowDialog the form stays, so the caller can still read OkPressed, the values
        ' and Faktor.
        Me.Close()

    End Sub

    Private Sub txtQuellBezugsgroesseWert_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtQuellBezugsgroesseWert.KeyPress

        ' Replacing the character with Chr(0) drops the keystroke; only digits, signs, both
        ' decimal separators and backspace pass. Pasted text can still contain other characters,
        ' and TextChanged then stores 0.
        If Not (Char.IsDigit(e.KeyChar) Or e.KeyChar = "-" Or e.KeyChar = "+" Or e.KeyChar = "," Or e.KeyChar = "." Or e.KeyChar = ControlChars.Back) Then e.KeyChar = Chr(0)

    End Sub

    Private Sub txtQuellBezugsgroesseWert_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQuellBezugsgroesseWert.TextChanged

        ' Text that IsNumeric rejects, including empty text, stores 0, so Faktor becomes 0 and the
        ' label shows the invalid text.
        If IsNumeric(txtQuellBezugsgroesseWert.Text) Then
            mvarBezGroesseQuell = Double.Parse(txtQuellBezugsgroesseWert.Text)
        Else
            mvarBezGroesseQuell = 0
        End If

        fill_FaktorLbl()

    End Sub

    Private Sub txtZielBezugsgroesseWert_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtZielBezugsgroesseWert.KeyPress
        If Not (Char.IsDigit(e.KeyChar) Or e.KeyChar = "-" Or e.KeyChar = "+" Or e.KeyChar = "," Or e.KeyChar = "." Or e.KeyChar = ControlChars.Back) Then e.KeyChar = Chr(0)
    End Sub

    Private Sub txtZielBezugsgroesseWert_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtZielBezugsgroesseWert.TextChanged
        If IsNumeric(txtZielBezugsgroesseWert.Text) Then
            mvarBezGroesseZiel = Double.Parse(txtZielBezugsgroesseWert.Text)
        Else
            mvarBezGroesseZiel = 0
        End If
        fill_FaktorLbl()
    End Sub

    Private Sub lblFaktor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblFaktor.TextChanged

    End Sub

    ''' <summary>
    ''' Closes without setting mvarOkPressed, so the caller sees OkPressed as False.
    ''' </summary>
    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        Me.Close()
    End Sub
End Class
