Imports TXTextControl

''' <summary>
''' The dialog of "Speichern unter": a file name and the format to write it in, chosen by the
''' file type of the dialog (RTF, Word DOCX and DOC, HTML, plain text, TX).
''' </summary>
Friend Class ClassSaveDocumentFileDialog

    Private Shared ReadOnly _FileTypes() As StreamType = {StreamType.RichTextFormat, StreamType.WordprocessingML, StreamType.MSWord, StreamType.HTMLFormat, StreamType.PlainText, StreamType.InternalUnicodeFormat}

    Friend ReadOnly Dialog As New SaveFileDialog With {
        .Filter = "Rich Text Format (*.rtf)|*.rtf|Word (*.docx)|*.docx|Word 97-2003 (*.doc)|*.doc|HTML (*.htm;*.html)|*.htm;*.html|Text (*.txt)|*.txt|TX Text Control (*.tx)|*.tx",
        .FilterIndex = 1,
        .AddExtension = True,
        .OverwritePrompt = True}

    Public Function ShowDialog() As DialogResult
        Return Dialog.ShowDialog()
    End Function

    Public ReadOnly Property FileName As String
        Get
            Return Dialog.FileName
        End Get
    End Property

    ''' <summary>The format of the file type chosen; FilterIndex counts from 1.</summary>
    Public ReadOnly Property SelectedFileType As StreamType
        Get
            Return _FileTypes(Math.Max(1, Math.Min(Dialog.FilterIndex, _FileTypes.Length)) - 1)
        End Get
    End Property
End Class
