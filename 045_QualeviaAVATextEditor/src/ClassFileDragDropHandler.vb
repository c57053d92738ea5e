' Checks dropped file paths and decides whether the first one can be loaded into the text control,
' and in which stream format. CheckDraggedFiles clears the earlier result with Reset, then sets
' FileName, StreamType and CanDrop from the file extension; callers read those properties
' afterwards. GetDragDropEffect picks the effect to report while dragging.
Imports TXTextControl

Friend Class ClassFileDragDropHandler

    Private m_FileName As String
    Private m_StreamType As TXTextControl.StreamType
    Private m_CanDrop As Boolean

    ''' <summary>
    ''' Der Filename
    ''' </summary>
    Public Property FileName As String
        Get
            Return m_FileName
        End Get
        Private Set(value As String)
            m_FileName = value
        End Set
    End Property
    ''' <summary>
    ''' Der Streamtype auf Basis des Dateinamens
    ''' </summary>
    Public Property StreamType As TXTextControl.StreamType
        Get
            Return m_StreamType
        End Get
        Private Set(value As TXTextControl.StreamType)
            m_StreamType = value
        End Set
    End Property
    ''' <summary>
    ''' Gibt Aufschluss, ob der Dateiname in sich Passt (Also bereits umformatiert ist!)
    ''' </summary>
    Public Property CanDrop As Boolean
        Get
            Return m_CanDrop
        End Get
        Private Set(value As Boolean)
            m_CanDrop = value
        End Set
    End Property

    Public Sub Reset()


        FileName = Nothing

        ' Nothing sets the enum to its default value, so StreamType only means something while
        ' CanDrop is True.
        StreamType = Nothing

        CanDrop = False
    End Sub

    Public Sub CheckDraggedFiles(ByVal fileList As String())

        Reset()
        If fileList IsNot Nothing Then

            ' Only the first path is checked; any further dropped files are ignored.
            FileName = fileList(0)

            ' The extension is lowercased, so "Letter.DOCX" maps to WordprocessingML.
            Dim ext As String = IO.Path.GetExtension(FileName).ToLower()

            Select Case ext
                Case ".rtf"
                    StreamType = StreamType.RichTextFormat
                Case ".doc"
                    StreamType = StreamType.MSWord
                Case ".docx"
                    StreamType = StreamType.WordprocessingML
                Case ".htm", ".html"
                    StreamType = StreamType.HTMLFormat
                Case ".pdf"
                    StreamType = StreamType.AdobePDF
                Case ".txt"
                    StreamType = StreamType.PlainText
                Case ".tx"
                    StreamType = StreamType.InternalUnicodeFormat
                Case Else
                    ' An unknown extension empties FileName, which keeps CanDrop False below.
                    FileName = String.Empty
            End Select

            If FileName.Length > 0 Then
                CanDrop = True
            End If
        End If

    End Sub

    Public Function GetDragDropEffect(ByVal allowedEffects As DragDropEffects) As DragDropEffects

        ' Copy wins when both are allowed: Copy Or Move gives Copy, Move alone gives Move, and
        ' neither gives None.
        If ((allowedEffects And DragDropEffects.Copy) = DragDropEffects.Copy) Then
            Return DragDropEffects.Copy
        ElseIf ((allowedEffects And DragDropEffects.Move) = DragDropEffects.Move) Then
            Return DragDropEffects.Move
        Else
            Return DragDropEffects.None
        End If
    End Function

End Class
