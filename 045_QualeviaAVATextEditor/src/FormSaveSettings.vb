' A dialog for saving settings: it collects a text width, a font family and a font size, seeded by
' the constructor and read back by the caller through the three getters. Width is converted
' between the document's stored unit and the typed value by methods on the document passed in.
' Font sizes are held by the caller in twentieths of a point and shown as whole points. The width
' box and the size box share one key filter and one validation handler.
Imports Qualevia.Allgemein.Base

Friend Class FormSaveSettings

    Dim _Document As ClassDocument
    Dim _TextControl As TXTextControl.TextControl
    Private Sub FormOptionen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ModAllgTranNet.TransForm(Me, Nothing)
    End Sub


    Public Function GetWidth() As String

        ' The typed width is turned into the document's stored unit before being returned as text.
        Return CType(_Document.WidthInMMtoQualeviaIni(CType(TextBoxBreite.Text, Integer)), String)

    End Function

    Public Function GetFontSize() As Integer
        ' Whole points become twentieths, so typing 12 returns 240.
        Return CType(ComboBoxFontSize.Text, Integer) * 20
    End Function

    Public Function GetFontName() As String
        Return ComboBoxFonts.Text
    End Function
    Public Sub New(ByVal TextControl As TXTextControl.TextControl, ByVal Document As ClassDocument, ByVal DefaultWidth As Integer, ByVal FontFamily As String, ByVal Fontsize As Integer)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        _Document = Document
        _TextControl = TextControl
        ' A width of zero means none was given, so the document's default width is shown instead.
        If DefaultWidth = 0 Then
            Me.TextBoxBreite.Text = CType(_Document.QualeviaIniWidthToMM(_Document.DocumentInfo.DefaultTextBreite), String)
        Else
            Me.TextBoxBreite.Text = CType(DefaultWidth, String)
        End If
        '--------------------------------- ComboBox für Fonts
        FillComboBoxes()
        ComboBoxFonts.Text = FontFamily
        ' The twentieths are turned back into points, so 240 shows as 12; 250 gives 12.5, which
        ' CType rounds to even, showing 12.
        ComboBoxFontSize.Text = CType((Fontsize / 20), Integer).ToString

    End Sub


    Private Sub FillComboBoxes()
        'Fonts
        With ComboBoxFonts.Items
            For Each ff As System.Drawing.FontFamily In System.Drawing.FontFamily.Families
                .Add(ff.Name)
            Next
        End With
    End Sub

    Private Sub TextBoxBreite_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxBreite.KeyPress, ComboBoxFontSize.KeyPress
        'nur Ziffern und Backspace zulassen; e.Handled=True verwirft alle anderen Eingaben
        If Not Char.IsNumber(e.KeyChar) AndAlso Asc(e.KeyChar) <> 8 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Although the font size box also raises this event, only the width text is re-parsed, so
    ''' "007" becomes "7".
    ''' </summary>
    Private Sub TextBoxBreite_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxBreite.Validated, ComboBoxFontSize.Validated

        Dim value As Integer
        If Integer.TryParse(TextBoxBreite.Text, value) Then
            TextBoxBreite.Text = CType(value, String)
        End If

    End Sub

    Private Sub Button1_Click( _
        ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Opens the text control's own tab settings dialog.
        Call _TextControl.TabDialog()

    End Sub
End Class
