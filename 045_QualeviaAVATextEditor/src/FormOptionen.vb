' Lets the user set a text width in millimetres and three image-insertion flags, all started from
' the document's DocumentInfo defaults. The caller reads the values back through the Get functions
' after the dialog closes. The width is shown in millimetres and converted from and to the
' document's own unit through the two ClassDocument conversion methods. The check boxes form a
' chain: WMF conversion forces "insert as character", and that in turn forces scaling. Each forced
' box is locked. The constructor and the CheckedChanged handlers enforce the same chain.
Imports Qualevia.Allgemein.Base

Friend Class FormOptionen
    ''' <summary>
    ''' Used for unit conversion and defaults, so it must be non-null; the constructor dereferences
    ''' it at once.
    ''' </summary>
    Private _Document As ClassDocument


    Private Sub FormOptionen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Traduction
        ModAllgTranNet.TransForm(Me, Nothing)

    End Sub

    Function GetSaveSettings() As Boolean
        Return CheckBoxSave.Checked
    End Function

    Function GetWidth() As String
        ' The millimetre value is converted back to the document's own width unit and returned as
        ' text. If the box holds no valid whole number, the document's stored default is returned.
        Dim breite As Integer
        If Integer.TryParse(TextBoxBreite.Text, breite) Then
            Return CStr(_Document.WidthInMMtoQualeviaIni(breite))
        End If
        Return CStr(_Document.DocumentInfo.DefaultTextBreite)
    End Function
    Function GetScale() As Boolean
        Return CheckBoxScale.Checked
    End Function
    Function GetWmf() As Boolean
        Return CheckBoxWmf.Checked
    End Function
    Function GetChar() As Boolean
        Return CheckBoxChar.Checked
    End Function

    Sub New(ByVal Document As ClassDocument, ByVal DefaultWidth As Integer)
        ' Dieser Aufruf ist zur Designerunterstützung erforderlich.
        InitializeComponent()

        _Document = Document

        ' A DefaultWidth of 0 means the document default converted to millimetres. Any other value
        ' is taken as millimetres as it stands, so 150 shows "150".
        If DefaultWidth = 0 Then
            TextBoxBreite.Text = CStr(_Document.QualeviaIniWidthToMM(_Document.DocumentInfo.DefaultTextBreite))
        Else
            TextBoxBreite.Text = CStr(DefaultWidth)
        End If

        CheckBoxScale.Checked = _Document.DocumentInfo.DefaultSettings.ScaleLargeImages
        CheckBoxWmf.Checked = _Document.DocumentInfo.DefaultSettings.ConvertImagesToWmf
        CheckBoxChar.Checked = _Document.DocumentInfo.DefaultSettings.InsertImagesAsChar

        ' Wmf is checked first so that a forced Char then forces Scale. For example, defaults of
        ' Wmf on with Char and Scale off end with all three checked and both Char and Scale
        ' disabled.
        If CheckBoxWmf.Checked Then
            CheckBoxChar.Checked = True
            CheckBoxChar.Enabled = False
        Else
            CheckBoxChar.Enabled = True
        End If

        If CheckBoxChar.Checked Then
            CheckBoxScale.Checked = True
            CheckBoxScale.Enabled = False
        Else
            CheckBoxScale.Enabled = True
        End If

    End Sub

    Private Sub TextBoxBreite_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxBreite.KeyPress
        ' Only numeric characters and backspace (code 8) are accepted.
        If Char.IsNumber(e.KeyChar) = False And Asc(e.KeyChar) <> 8 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBoxBreite_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxBreite.Validated
        Dim breite As Integer
        ' Normalises the text, so "007" becomes "7". Empty, non-numeric or too-large input is
        ' replaced by the document default in millimetres.
        If Integer.TryParse(TextBoxBreite.Text, breite) Then
            TextBoxBreite.Text = CStr(breite)
        Else
            TextBoxBreite.Text = CStr(_Document.QualeviaIniWidthToMM(_Document.DocumentInfo.DefaultTextBreite))
        End If
    End Sub

    Private Sub CheckBoxChar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxChar.CheckedChanged
        ' Setting CheckBoxChar.Checked here can raise this handler again, but the second run
        ' changes nothing, so it stops.
        If CheckBoxWmf.Checked Then
            CheckBoxChar.Checked = True
            CheckBoxChar.Enabled = False
        Else
            CheckBoxChar.Enabled = True
        End If

        If CheckBoxChar.Checked Then
            CheckBoxScale.Checked = True
            CheckBoxScale.Enabled = False
        Else
            CheckBoxScale.Enabled = True
        End If

    End Sub

    Private Sub CheckBoxWmf_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxWmf.CheckedChanged
        ' Only the Wmf-to-Char rule is set here. Scale follows because a change to
        ' CheckBoxChar.Checked raises CheckBoxChar_CheckedChanged.
        If CheckBoxWmf.Checked Then
            CheckBoxChar.Checked = True
            CheckBoxChar.Enabled = False
        Else
            CheckBoxChar.Enabled = True
        End If
    End Sub
End Class
