''' <summary>
''' Dialog that asks for the name of a new hierarchy. Before showing it, the caller sets
''' BinNeueHierarchieEinfuegen to reveal a checkbox for inserting before the current position. After
''' it closes, OkPressed is True only if a non-blank name was confirmed.
''' </summary>
Public Class frmNeueHierarchie

    Public OkPressed As Boolean = False

    Public Property HierarchieBez() As String
        Get
            HierarchieBez = mvarHierarchieBez
        End Get

        Set(ByVal Value As String)
            mvarHierarchieBez = Value
        End Set
    End Property
    Public Property BinNeueHierarchieEinfuegen() As Boolean
        Get
            BinNeueHierarchieEinfuegen = mvarBinNeueHierarchieEinfuegen
        End Get

        Set(ByVal Value As Boolean)
            mvarBinNeueHierarchieEinfuegen = Value
        End Set
    End Property
    Public Property VorAktuellerHierarchieEinfuegen() As Boolean
        Get
            VorAktuellerHierarchieEinfuegen = mvarVorAktuellerHierarchieEinfuegen
        End Get

        Set(ByVal Value As Boolean)
            mvarVorAktuellerHierarchieEinfuegen = Value
        End Set
    End Property

    Private mvarHierarchieBez As String = ""

    Private mvarBinNeueHierarchieEinfuegen As Boolean = False

    Private mvarVorAktuellerHierarchieEinfuegen As Boolean = False

    ''' <summary>
    ''' Closing here leaves OkPressed False, which the caller reads as a cancel.
    ''' </summary>
    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' The name is stored as typed, including spaces. Only the check below trims it, so "  " is
        ' rejected but " A " is kept with its spaces.
        mvarHierarchieBez = txtHierarchieBez.Text

        If mvarHierarchieBez.Trim = "" Then
            MsgBox(Trt("Hierarchiebezeichnung fehlt."), vbSystemModal, Trt("Hinweis"))
            txtHierarchieBez.Focus()
            Exit Sub
        End If

        Me.OkPressed = True
        Me.Close()
    End Sub

    Private Sub frmNeueHierarchie_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TransForm(Me, Nothing)

        ' Load resets the result, so any HierarchieBez the caller set beforehand is discarded and
        ' a reused form does not report an earlier OK.
        OkPressed = False
        mvarHierarchieBez = ""

        If mvarBinNeueHierarchieEinfuegen = True Then
            chkVorAktuellerPosition.Visible = True
        Else
            chkVorAktuellerPosition.Visible = False
        End If

    End Sub

    Private Sub chkVorAktuellerPosition_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVorAktuellerPosition.CheckedChanged
        ' The flag changes only when the box is toggled. Otherwise it keeps whatever value it held
        ' before the dialog was shown.
        mvarVorAktuellerHierarchieEinfuegen = chkVorAktuellerPosition.Checked
    End Sub
End Class
