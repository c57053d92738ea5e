' Dialog where the user ticks one or more views, each backed by a checkbox, and the caller reads
' the choice afterwards. Callers can switch boxes off through the *_Enabled properties, and the
' Nach* properties then report False for those boxes whatever their tick state. Load restores tick
' states and window position from stored settings when TransForm returns True. OK rejects an empty
' effective selection and stores every tick state, and each close saves the window position.
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Public Class frmLB_DIN_Auswahl

#Region "Form Param"
    ''' <summary>
    ''' Only the OK handler sets this, after validation, and Cancel resets it; closing the window
    ''' any other way leaves its current value, which starts as False.
    ''' </summary>
    Private _OutOKPressed As Boolean = False

    ''' <summary>
    ''' The *_Enabled properties pass straight through to each checkbox's Enabled state; a disabled
    ''' box makes the matching Nach* property read False and does not count in the OK check.
    ''' </summary>
    Public Property FreieKG_Enabled() As Boolean
        Get
            Return Me.chkFreieKG.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.chkFreieKG.Enabled = value
        End Set
    End Property

    Public Property LB_Enabled() As Boolean
        Get
            Return Me.chkLB.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.chkLB.Enabled = value
        End Set
    End Property

    Public Property DIN18_Enabled() As Boolean
        Get
            Return Me.chkDIN18.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.chkDIN18.Enabled = value
        End Set
    End Property

    Public Property DIN06_Enabled() As Boolean
        Get
            Return Me.chkDIN06.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.chkDIN06.Enabled = value
        End Set
    End Property

    Public Property DIN93_Enabled() As Boolean
        Get
            Return Me.chkDIN93.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.chkDIN93.Enabled = value
        End Set
    End Property

    Public Property DIN81_Enabled() As Boolean
        Get
            Return Me.chkDIN81.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.chkDIN81.Enabled = value
        End Set
    End Property

    Public Property AKS_Enabled() As Boolean
        Get
            Return Me.chkAKS.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.chkAKS.Enabled = value
        End Set
    End Property


    ''' <summary>
    ''' True only after OK was accepted with at least one effective selection, so callers should
    ''' test it before reading the Nach* properties.
    ''' </summary>
    Public ReadOnly Property OKPressed() As Boolean
        Get
            Return _OutOKPressed
        End Get
    End Property

    ''' <summary>
    ''' The getter reports the tick only for an enabled box, so checked but disabled gives False;
    ''' the setter writes Checked regardless of Enabled. A value set before the form loads is
    ''' replaced in Load when TransForm returns True.
    ''' </summary>
    Public Property NachLB() As Boolean
        Get
            Dim outVal As Boolean = Me.chkLB.Checked
            If Not Me.chkLB.Enabled Then outVal = False
            Return outVal
        End Get
        Set(ByVal value As Boolean)
            Me.chkLB.Checked = value
        End Set
    End Property


    Public Property NachDIN18() As Boolean
        Get
            Dim outVal As Boolean = Me.chkDIN18.Checked
            If Not Me.chkDIN18.Enabled Then outVal = False
            Return outVal
        End Get
        Set(ByVal value As Boolean)
            Me.chkDIN18.Checked = value
        End Set
    End Property

    Public Property NachDIN06() As Boolean
        Get
            Dim outVal As Boolean = Me.chkDIN06.Checked
            If Not Me.chkDIN06.Enabled Then outVal = False
            Return outVal
        End Get
        Set(ByVal value As Boolean)
            Me.chkDIN06.Checked = value
        End Set
    End Property

    Public Property NachDIN93() As Boolean
        Get
            Dim outVal As Boolean = Me.chkDIN93.Checked
            If Not Me.chkDIN93.Enabled Then outVal = False
            Return outVal
        End Get
        Set(ByVal value As Boolean)
            Me.chkDIN93.Checked = value
        End Set
    End Property

    Public Property NachDIN81() As Boolean
        Get
            Dim outVal As Boolean = Me.chkDIN81.Checked
            If Not Me.chkDIN81.Enabled Then outVal = False
            Return outVal
        End Get
        Set(ByVal value As Boolean)
            Me.chkDIN81.Checked = value
        End Set
    End Property

    Public Property NachFreieKG() As Boolean
        Get
            Dim outVal As Boolean = Me.chkFreieKG.Checked
            If Not Me.chkFreieKG.Enabled Then outVal = False
            Return outVal
        End Get
        Set(ByVal value As Boolean)
            Me.chkFreieKG.Checked = value
        End Set
    End Property

    Public Property NachAKS() As Boolean
        Get
            Dim outVal As Boolean = Me.chkAKS.Checked
            If Not Me.chkAKS.Enabled Then outVal = False
            Return outVal
        End Get
        Set(ByVal value As Boolean)
            Me.chkAKS.Checked = value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Clearing the flag marks the dialog as cancelled; FormClosing still saves the window
    ''' position.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        _OutOKPressed = False
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' This uses the Nach* getters, so a checked but disabled box does not count: with only
        ' chkAKS ticked and AKS_Enabled False, the message appears and the dialog stays open.
        If Not (Me.NachLB Or Me.NachDIN18 Or Me.NachDIN06 Or Me.NachDIN93 Or Me.NachDIN81 Or Me.NachFreieKG Or Me.NachAKS) Then
            MsgBox(Trt("Bitte wählen Sie mindestens eine Ansicht"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, _
                   Trt("Wähle Ansicht"))
            Exit Sub
        End If


        ' Every box's raw Checked state is stored, disabled ones included, as -1 or 0 (the
        ' integers VB gives True and False), keyed by form name and checkbox name so Load reads
        ' the same keys.
        _OutOKPressed = True
        Call Bechwin_Schreiben("frmLB_DIN_Auswahl", "chkLB", CInt(VB.IIf(Me.chkLB.Checked, -1, 0)))
        Call Bechwin_Schreiben("frmLB_DIN_Auswahl", "chkDIN18", CInt(VB.IIf(Me.chkDIN18.Checked, -1, 0)))
        Call Bechwin_Schreiben("frmLB_DIN_Auswahl", "chkDIN06", CInt(VB.IIf(Me.chkDIN06.Checked, -1, 0)))
        Call Bechwin_Schreiben("frmLB_DIN_Auswahl", "chkDIN93", CInt(VB.IIf(Me.chkDIN93.Checked, -1, 0)))
        Call Bechwin_Schreiben("frmLB_DIN_Auswahl", "chkDIN81", CInt(VB.IIf(Me.chkDIN81.Checked, -1, 0)))
        Call Bechwin_Schreiben("frmLB_DIN_Auswahl", "chkFreieKG", CInt(VB.IIf(Me.chkFreieKG.Checked, -1, 0)))
        Call Bechwin_Schreiben("frmLB_DIN_Auswahl", "chkAKS", CInt(VB.IIf(Me.chkAKS.Checked, -1, 0)))

        Me.Close()
    End Sub

    Private Sub frmLB_DIN_Auswahl_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call SaveWindowPosKPL(Me)
    End Sub

    Private Sub frmLB_DIN_Auswahl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Tick states and window position are restored only when TransForm(Me, Nothing) returns
        ' True; otherwise the boxes keep the state they already had.
        If TransForm(Me, Nothing) Then
            ' CBool turns any nonzero stored value into True and 0 into False. The third argument
            ' is -1 for chkLB, chkDIN18 and chkDIN06 and 0 for the other boxes.
            Me.chkLB.Checked = CBool(Bechwin_Eintrag("frmLB_DIN_Auswahl", "chkLB", -1))
            Me.chkDIN18.Checked = CBool(Bechwin_Eintrag("frmLB_DIN_Auswahl", "chkDIN18", -1))
            Me.chkDIN06.Checked = CBool(Bechwin_Eintrag("frmLB_DIN_Auswahl", "chkDIN06", -1))
            Me.chkDIN93.Checked = CBool(Bechwin_Eintrag("frmLB_DIN_Auswahl", "chkDIN93", 0))
            Me.chkDIN81.Checked = CBool(Bechwin_Eintrag("frmLB_DIN_Auswahl", "chkDIN81", 0))
            Me.chkFreieKG.Checked = CBool(Bechwin_Eintrag("frmLB_DIN_Auswahl", "chkFreieKG", 0))
            Me.chkAKS.Checked = CBool(Bechwin_Eintrag("frmLB_DIN_Auswahl", "chkAKS", 0))

            ' The window position is restored only in this branch, while FormClosing saves it on
            ' every close.
            Call LoadWindowPosKPL(Me)
        End If

    End Sub
End Class
