''' <summary>
''' Provides a dialog that asks for a heading text and where to insert it relative to the current
''' position: after, before or as a child. The caller sets FallX to choose which insert options are
''' offered, plus any text or label, then shows the form. After it closes, the caller reads
''' OKPressed, Bezeichnung and Position. Position is read from which radio button is checked, and
''' FallX from which ones are enabled.
''' </summary>
Public Class frmELEUeberschrift
    Public Property Bezeichnung As String
        Get
            Return Me.txtBezeichnung.Text.Trim
        End Get
        Set(ByVal value As String)
            txtBezeichnung.Text = value
        End Set
    End Property
    Public Property AktuellePositionLabel As String
        Get

            Return Me.lblAktuellePosition.Text

        End Get
        Set(ByVal value As String)

            Me.lblAktuellePosition.Text = value

        End Set
    End Property
    ''' <summary>
    ''' The getter returns NEXT whenever no radio button is checked. The setter checks NACH first,
    ''' so an unknown value still ends as NEXT.
    ''' </summary>
    Public Property Position() As String
        Get
            Dim strReturn As String = "NEXT"


            If radNACH.Checked Then
                strReturn = "NEXT"
            ElseIf radVOR.Checked Then
                strReturn = "PREVIOUS"
            ElseIf radUNTERGEORDNET.Checked Then
                strReturn = "CHILD"
            Else
                strReturn = "NEXT"
            End If

            Return strReturn
        End Get
        Set(ByVal ParamValue As String)
            radNACH.Checked = True
            Select Case ParamValue
                Case "NEXT"
                    radNACH.Checked = True
                Case "PREVIOUS"
                    radVOR.Checked = True
                Case "CHILD"
                    radUNTERGEORDNET.Checked = True
                Case Else
                    radNACH.Checked = True
            End Select
        End Set
    End Property
    ''' <summary>
    ''' The getter works the case out from the Enabled flags alone: none enabled gives FALL1, all
    ''' enabled gives FALL3, and any mix gives FALL2. The setter ignores unknown values, leaving the
    ''' state as it was.
    ''' </summary>
    Public Property FallX() As String
        Get
            Dim strReturn As String = ""

            If (Not radNACH.Enabled) And (Not radVOR.Enabled) And (Not radUNTERGEORDNET.Enabled) Then
                strReturn = "FALL1"
            ElseIf (radNACH.Enabled) And (radVOR.Enabled) And (radUNTERGEORDNET.Enabled) Then
                strReturn = "FALL3"
            Else
                strReturn = "FALL2"
            End If

            Return strReturn
        End Get
        Set(ByVal ParamValue As String)
            Select Case ParamValue
                Case "FALL1"
                    ' The position is set before the buttons are disabled, so Position still reads
                    ' CHILD, because its getter looks at Checked, not Enabled.
                    Position = "CHILD"
                    radNACH.Enabled = False
                    radVOR.Enabled = False
                    radUNTERGEORDNET.Enabled = False

                Case "FALL3"
                    Position = "NEXT"
                    radNACH.Enabled = True
                    radVOR.Enabled = True
                    radUNTERGEORDNET.Enabled = True

                Case "FALL2"
                    Position = "NEXT"
                    radNACH.Enabled = True
                    radVOR.Enabled = True
                    radUNTERGEORDNET.Enabled = False
            End Select
        End Set
    End Property
    ''' <summary>
    ''' The stored point is applied only when both coordinates are above zero, so the default (0,0)
    ''' keeps the form's normal start location.
    ''' </summary>
    Public FormPositionOnScreen As New System.Drawing.Point(0, 0)

    Public OKPressed As Boolean = False

    Private Sub frmELEUeberschrift_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If TransForm(Me, Nothing) Then

            Me.TopMost = True
            If FormPositionOnScreen.X > 0 And FormPositionOnScreen.Y > 0 Then

                Me.Left = FormPositionOnScreen.X
                Me.Top = FormPositionOnScreen.Y

            End If

            txtBezeichnung.Focus()
            ' OKPressed is reset on every load, so a reused instance does not report an OK from an
            ' earlier showing.
            OKPressed = False

        End If

    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' A blank or whitespace-only heading is rejected and the form stays open, so OKPressed is
        ' True only with a non-empty text.
        If txtBezeichnung.Text.Trim = "" Then

            MsgBox(Trt("Bitte geben Sie eine Überschrift ein."), vbInformation + vbSystemModal, Trt("Überschrift fehlt"))
            txtBezeichnung.Focus()
            Exit Sub
        End If

        OKPressed = True
        Me.Close()

    End Sub
End Class
