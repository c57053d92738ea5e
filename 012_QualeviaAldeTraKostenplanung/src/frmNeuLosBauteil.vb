''' <summary>
''' Dialog for entering or editing a number and a description for a lot ("LOSNR"), a component
''' ("BAUNR") or a free entry ("FRENR"), whose subtype may be a position, heading or hierarchy. Each
''' constructor fills the fields first and assigns Kennung last, because that setter reads the
''' detail ID and the subtype to choose the title, icon and layout. After the dialog closes, the
''' caller reads WhatBtnPressed and then Nr, Bez, Langtext and LBNr. Nr and Bez take the text box
''' values only on a valid confirm. Langtext and LBNr change through a separate long-text dialog.
''' </summary>
Public Class frmNeuLosBauteil

    ''' <summary>
    ''' Zero means a new entry; any value above zero makes the Kennung setter treat the dialog as an
    ''' edit and hide the continue button.
    ''' </summary>
    Private mvarBKBNetDetailID As Long = 0
    ''' <summary>
    ''' Starts at 3 so that closing the window any other way reports a cancel.
    ''' </summary>
    Private mvarWhatBtnPressed As Integer = 3
    Private mvarKennung As String
    ''' <summary>
    ''' Only set when Kennung is "FRENR"; otherwise it stays Nothing, which skips the subtype
    ''' branches in the setter and makes the number required on confirm.
    ''' </summary>
    Private mvarFRENRTyp As String
    Private mvarNr As String
    Private mvarBez As String
    Private mvarLangtext As Byte()
    Private mvarLBNr As String

    '********************************************************************************************
    'Konstruktoren zum Einstellen der Kennung
    '********************************************************************************************

    'Konstruktor zum Anlegen eines Bauteils bzw. Loses bzw. einer Freien Eingabe mit neuer BauteilNr bzw. LosNr
    Public Sub New(ByVal parKennung As String)

        InitializeComponent()

        ' Must follow InitializeComponent, because the Kennung setter changes controls.
        Kennung = parKennung
    End Sub

    'Konstruktor zum Freien Eingabe 'position' bzw. 'überschrift' zum Einfügen
    Public Sub New(ByVal parKennung As String, ByVal parFRENRTyp As String)

        InitializeComponent()

        ' The subtype is ignored for any other Kennung.
        If parKennung = "FRENR" Then mvarFRENRTyp = parFRENRTyp

        Kennung = parKennung
    End Sub

    'Konstruktor zum Editieren von Bauteil bzw. Los bzw. Freie Eingabe
    Public Sub New(ByVal parKennung As String, ByVal parFRENRTyp As String, ByVal parBKBNetDetailID As Long, _
                   ByVal parNr As String, ByVal parBezeichnung As String, ByVal parLangtext() As Byte, ByVal parLBNr As String)

        InitializeComponent()

        If parKennung = "FRENR" Then mvarFRENRTyp = parFRENRTyp

        ' Assigned before Kennung so the setter sees an ID above zero and switches to edit mode;
        ' with an ID of 0 this constructor still opens the dialog as "new".
        BKBNetDetailID = parBKBNetDetailID

        Nr = parNr
        txtNr.Text = Nr

        Bez = parBezeichnung
        txtBez.Text = Bez

        ' Langtext and LBNr are not shown on this form; they are only handed to the long-text
        ' dialog.
        Langtext = parLangtext

        LBNr = parLBNr

        Kennung = parKennung
    End Sub

    Private WriteOnly Property Kennung() As String
        Set(ByVal Value As String)
            Dim tmpNewEdit As String

            'Kennung auswerten, was soll bearbeitet werden?
            btnLangtext.Visible = False 'zuerst einmal den LBNr-Button aus
            mvarKennung = Value

            'Für Titel
            tmpNewEdit = Trt("Neu")

            If mvarBKBNetDetailID > 0 Then 'Edit
                tmpNewEdit = Trt("Bearbeiten")
                btnNeuWeiter.Visible = False 'Neu Weiter aus, beim Editieren
            End If

            ' The comparison here is case-insensitive, but Load and KeyPress compare the exact
            ' uppercase value, so a lowercase "losnr" gets the lot title but no length limit or
            ' key filter.
            If mvarKennung.ToUpper = "LOSNR" Then
                'Für LosNr
                Text = tmpNewEdit & Trt(" Los")
                Icon = My.Resources.frm_los
            ElseIf mvarKennung.ToUpper = "BAUNR" Then
                'Für BauteilNr
                Text = tmpNewEdit & Trt(" Bauteil")
                Icon = My.Resources.frm_bau
            Else
                'Für Freie Eingabe
                Text = tmpNewEdit & Trt(" 'Freie Eingabe'")

                'Freie Eingabe "position" ?
                If mvarFRENRTyp Is Nothing = False Then

                    ' Only the "POSITION" subtype shows the long-text button; every other case
                    ' leaves it hidden from the start of the setter.
                    If mvarFRENRTyp.ToUpper = "POSITION" Then
                        Text = tmpNewEdit & Trt(" 'Position'")
                        lblBez.Text = Trt("Kurztext")
                        btnLangtext.Visible = True
                    ElseIf mvarFRENRTyp.ToUpper = "UEBERSCHRIFT" Then
                        'Freie Eingabe "ueberschrift" ?
                        Text = tmpNewEdit & Trt(" 'Überschrift'")

                        'Textfeld 'Nummer' ausblenden
                        lblNr.Visible = False
                        txtNr.Visible = False
                        'Textfeld 'Bezeichnung' neue Position
                        lblBez.Left = lblNr.Left
                        txtBez.Left = txtNr.Left
                        ' Stretches the description box to the right edge of the cancel button,
                        ' e.g. cancel at Left 300 with Width 80 and txtBez at Left 20 gives a
                        ' width of 360.
                        txtBez.Width = btnCancel.Left + btnCancel.Width - txtBez.Left

                    ElseIf mvarFRENRTyp.ToUpper = "HIERARCHIE" Then
                        'Freie Eingabe "hierarchie" ?
                        Text = tmpNewEdit & Trt(" 'Hierarchie'")

                        'Textfeld 'Nummer' ausblenden
                        lblNr.Visible = False
                        txtNr.Visible = False
                        'Textfeld 'Bezeichnung' neue Position
                        lblBez.Left = lblNr.Left
                        txtBez.Left = txtNr.Left
                        txtBez.Width = btnCancel.Left + btnCancel.Width - txtBez.Left
                    End If
                End If

            End If
        End Set
    End Property

    '********************************************************************************************
    'Funktionen zum Zurückliefern an aufrufendes Modul
    '********************************************************************************************
#Region "Properties Liefern/Auswerten"
    'Rückgabe an parent, welcher Button gedrückt wurde
    'Rückgabe: 1 - Neu Weiter/Neu
    '          2 - Ok/Neu
    '          3 - Cancel
    Public ReadOnly Property WhatBtnPressed() As Integer
        Get
            WhatBtnPressed = mvarWhatBtnPressed
        End Get
    End Property
    Public Property Nr() As String
        Get
            Nr = mvarNr
        End Get

        Set(ByVal Value As String)
            mvarNr = Value
        End Set
    End Property

    Public Property Bez() As String
        Get
            Bez = mvarBez
        End Get

        Set(ByVal Value As String)
            mvarBez = Value
        End Set
    End Property
    Public Property Langtext() As Byte()
        Get
            Langtext = mvarLangtext
        End Get

        Set(ByVal Value As Byte())
            mvarLangtext = Value
        End Set
    End Property
    Public Property LBNr() As String
        Get
            LBNr = mvarLBNr
        End Get

        Set(ByVal Value As String)
            mvarLBNr = Value
        End Set
    End Property

    Public Property BKBNetDetailID() As Long
        Get
            BKBNetDetailID = mvarBKBNetDetailID
        End Get

        Set(ByVal Value As Long)
            mvarBKBNetDetailID = Value
        End Set
    End Property
#End Region
    '********************************************************************************************
    'Ok/Cancel
    '********************************************************************************************
#Region "Ok/Neu, Neu Weiter/Neu, Abbrechen"
    Private Sub btnOkNeuWeiter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNeuWeiter.Click, btnOk.Click

        ' Reset on every click so that a failed validation leaves the result at cancel.
        mvarWhatBtnPressed = 3 'Default mvarWhatBtnPressed: Nicht bestätigt

        ' The number may stay empty only when the type is "UEBERSCHRIFT" or "HIERARCHIE" in any case;
        ' otherwise an empty number or description moves focus to that field and the dialog stays
        ' open.
        If String.Compare(mvarFRENRTyp, "UEBERSCHRIFT", True) = 0 OrElse String.Compare(mvarFRENRTyp, "HIERARCHIE", True) = 0 OrElse txtNr.Text <> "" Then
            ' The description is required for every type.
            If txtBez.Text <> "" Then

                ' Both buttons share this handler and are told apart by the control Name.
                If CType(sender, Windows.Forms.Button).Name = "btnOk" Then
                    mvarWhatBtnPressed = 2
                Else
                    mvarWhatBtnPressed = 1
                End If

                ' Only here are the text box values copied back; otherwise Nr and Bez keep what
                ' the constructor set.
                mvarNr = txtNr.Text
                mvarBez = txtBez.Text

                Me.Close()
            Else
                txtBez.Focus()
            End If
        Else
            txtNr.Focus()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click

        Me.Close() 'WhatBtnPressed steht bereits auf Default cancel mvarWhatBtnPressed 3

    End Sub
#End Region
    ''' <summary>
    ''' Changes from the long-text dialog are kept only when its bOk is True, and they stay in the
    ''' properties even if this dialog is later cancelled.
    ''' </summary>
    Private Sub btnLangtext_Click(sender As System.Object, e As System.EventArgs) Handles btnLangtext.Click

        Dim objfrmLangtextEingabe As New frmLangtextEingabe
        objfrmLangtextEingabe.Langtext = Langtext
        objfrmLangtextEingabe.LBNr = LBNr
        objfrmLangtextEingabe.ShowDialog()
        If objfrmLangtextEingabe.bOk = True Then
            Langtext = objfrmLangtextEingabe.Langtext
            LBNr = objfrmLangtextEingabe.LBNr
        End If
        ' A form shown with ShowDialog is not disposed on close, so it is disposed here.
        objfrmLangtextEingabe.Dispose()
        objfrmLangtextEingabe = Nothing
    End Sub

    Private Sub frmNeuLosBauteil_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' The length limits are applied only when TransForm returns True.
        If ModAllgTranNet.TransForm(Me, Nothing) Then
            If mvarKennung = "LOSNR" Or mvarKennung = "BAUNR" Then
                ' Lot and component numbers are limited to 3 characters.
                txtNr.MaxLength = 3
                'KeyPress-Prozedur
            End If

            If mvarKennung = "LOSNR" Or mvarKennung = "BAUNR" Or mvarKennung = "FRENR" Then
                ' Descriptions are limited to 50 characters for the three known Kennung values;
                ' any other value keeps the designer's limit.
                txtBez.MaxLength = 50
            End If

        End If
    End Sub

    Private Sub txtNr_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtNr.KeyPress

        If mvarKennung = "LOSNR" Or mvarKennung = "BAUNR" Then
            ' Setting KeyChar to Nothing suppresses the key, so only letters, digits and control
            ' keys such as Backspace reach the number field.
            If Not (Char.IsLetterOrDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then 'Zulassen, nur alphanumerische Zeichen bzw. BackSpace
                e.KeyChar = Nothing
            End If
        End If
    End Sub
End Class
