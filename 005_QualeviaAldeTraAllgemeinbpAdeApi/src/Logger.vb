''' <summary>
''' Writes log messages from the ILog interface into one optional RichTextBox through a shared
''' instance created on first use. Until SetOutputTextbox supplies a box, every call does nothing.
''' Debug output exists only in DEBUG builds, errors are drawn in red and created file paths in
''' green. Each entry is followed by a newline and a scroll to the caret.
''' </summary>
Friend Class Logger
    Implements ILog


    ''' <summary>
    ''' Instance creates it on first access without any locking, and the private constructor keeps
    ''' outside code from making others.
    ''' </summary>
    Private Shared mLoggerInstance As Logger
    Private mTextbox As Windows.Forms.RichTextBox

    Public Shared ReadOnly Property Instance() As Logger
        Get
            If mLoggerInstance Is Nothing Then
                mLoggerInstance = New Logger()
            End If
            Return mLoggerInstance
        End Get
    End Property

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Compiles to an empty method in builds without DEBUG.
    ''' </summary>
    Public Sub Debug(ByVal message As Object) Implements ILog.Debug
#If DEBUG Then
        If mTextbox IsNot Nothing Then
            mTextbox.AppendText(message.ToString())
            mTextbox.AppendText(Environment.NewLine)
            mTextbox.ScrollToCaret()
        End If
#End If
    End Sub

    Public Sub DebugFormat(ByVal format As String, ByVal ParamArray args() As Object) Implements ILog.DebugFormat
#If DEBUG Then
        If mTextbox IsNot Nothing Then
            mTextbox.AppendText(String.Format(format, args))
            mTextbox.AppendText(Environment.NewLine)
            mTextbox.ScrollToCaret()
        End If
#End If
    End Sub

    Public Sub Info(ByVal message As Object) Implements ILog.Info
        If mTextbox IsNot Nothing Then
            mTextbox.AppendText(message.ToString())
            mTextbox.AppendText(Environment.NewLine)
            mTextbox.ScrollToCaret()
        End If
    End Sub

    Public Sub InfoFormat(ByVal format As String, ByVal ParamArray args() As Object) Implements ILog.InfoFormat
        If mTextbox IsNot Nothing Then
            mTextbox.AppendText(String.Format(format, args))
            mTextbox.AppendText(Environment.NewLine)
            mTextbox.ScrollToCaret()
        End If
    End Sub

    Public Sub [Error](ByVal message As Object) Implements ILog.Error
        If mTextbox IsNot Nothing Then
            ' The colour is set before appending so only the message is red, then reset to white
            ' before the newline, so later plain entries, which set no colour, appear white.
            mTextbox.SelectionColor = Drawing.Color.Red
            mTextbox.AppendText(message.ToString())
            mTextbox.SelectionColor = Drawing.Color.White
            mTextbox.AppendText(Environment.NewLine)
            mTextbox.ScrollToCaret()
        End If
    End Sub

    Public Sub ErrorFormat(ByVal format As String, ByVal ParamArray args() As Object) Implements ILog.ErrorFormat
        If mTextbox IsNot Nothing Then
            mTextbox.SelectionColor = Drawing.Color.Red
            mTextbox.AppendText(String.Format(format, args))
            mTextbox.SelectionColor = Drawing.Color.White
            mTextbox.AppendText(Environment.NewLine)
            mTextbox.ScrollToCaret()
        End If
    End Sub

    ''' <summary>
    ''' Passing Nothing turns output off again, because every method checks the field first.
    ''' </summary>
    Public Sub SetOutputTextbox(ByVal textbox As Windows.Forms.RichTextBox)
        mTextbox = textbox
    End Sub

    ''' <summary>
    ''' Info(Environment.NewLine) appends two line breaks, giving a blank separator line before the
    ''' header with the caller name.
    ''' </summary>
    Public Sub OutputMethodInfo(Optional ByVal callerMember As String = "")
        Me.Info(Environment.NewLine)
        Me.Info("--- " + callerMember + " ---")
    End Sub

    Public Sub OutputFileCreated(ByVal filePath As String)
        If mTextbox IsNot Nothing Then
            mTextbox.SelectionColor = Drawing.Color.Green
            mTextbox.AppendText(filePath)
            mTextbox.SelectionColor = Drawing.Color.White
            mTextbox.AppendText(Environment.NewLine)
            mTextbox.ScrollToCaret()
        End If
    End Sub
End Class
