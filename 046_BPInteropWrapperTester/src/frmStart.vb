''' <summary>
''' Checks at startup whether each listed interop wrapper assembly loads with all its types, and
''' reports the result. The Shown handler runs the checks once. It fills the protocol text box and
''' keeps the same text in btnEmail.Tag, which the copy button later puts on the clipboard. The
''' show/hide button and the ResizeEnd handler share btnShowErrors.Tag as the state of whether the
''' protocol area is expanded. They switch the form between 500 pixels tall and its minimum height.
''' </summary>
Public Class frmStart

    Public Sub New()
        InitializeComponent()
        AddHandler Shown, AddressOf frmStart_Shown
    End Sub

    ' The interop wrappers of the suite, by assembly name.
    Private Shared ReadOnly InteropWrappers As String() = {"bpRuntime", "bradaVel", "bpdXML", "bpPro", "bpClsStammtext"}

    ''' <summary>
    ''' Loads each interop wrapper with all its types, naming the one in hand in lblActualInteropWrapper. The
    ''' protocol lists each with its file or its error; btnEmail.Tag keeps it for the clipboard.
    ''' </summary>
    Private Sub frmStart_Shown(sender As Object, e As EventArgs)
        Dim Loaded As New List(Of String)
        Dim Protokoll As New System.Text.StringBuilder
        For Each Wrapper As String In InteropWrappers
            lblActualInteropWrapper.Text = Wrapper
            ' Repaints the label at once, because the loop blocks the UI thread until all wrappers
            ' are checked.
            lblActualInteropWrapper.Refresh()
            Try
                Dim WrapperAssembly As Reflection.Assembly = Reflection.Assembly.Load(Wrapper)
                ' GetTypes forces every type to resolve, so a missing dependency surfaces here as
                ' a ReflectionTypeLoadException instead of later.
                WrapperAssembly.GetTypes()
                Loaded.Add(WrapperAssembly.GetName.Name & " " & WrapperAssembly.GetName.Version.ToString)
                Protokoll.AppendLine(Wrapper & ": OK (" & WrapperAssembly.Location & ")")
            Catch ex As Reflection.ReflectionTypeLoadException
                ' Distinct drops repeated loader messages so each cause is listed once.
                Protokoll.AppendLine(Wrapper & ": FEHLER " & String.Join(" ", ex.LoaderExceptions.Select(Function(LoaderException) LoaderException.Message).Distinct))
            Catch ex As Exception
                Protokoll.AppendLine(Wrapper & ": FEHLER " & ex.Message)
            End Try
        Next
        lblActualInteropWrapper.Text = String.Join(", ", Loaded)
        txtErrorProtokoll.Text = Protokoll.ToString
        btnEmail.Tag = Protokoll.ToString
    End Sub

    Private Sub frmStart_ContextMenuStripChanged(sender As Object, e As EventArgs) Handles Me.ContextMenuStripChanged

    End Sub

    Private Sub btnShowErrors_Click(sender As Object, e As EventArgs) Handles btnShowErrors.Click
        If btnShowErrors.Tag = "ERRORS HIDDEN" OrElse btnShowErrors.Tag = "" Then
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
            btnShowErrors.Tag = "ERRORS SHOWN"
            btnShowErrors.Text = "Hide Errors"
            Me.Height = 500
        ElseIf btnShowErrors.Tag = "ERRORS SHOWN" Then
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
            btnShowErrors.Tag = "ERRORS HIDDEN"
            btnShowErrors.Text = "Show Errors"
            Me.Height = Me.MinimumSize.Height
        End If


    End Sub

    Private Sub frmStart_ResizeEnd(sender As Object, e As EventArgs) Handles MyBase.ResizeEnd
        ' Dragging the form down to its minimum height counts as hiding the errors, which keeps
        ' the button text and state in step.
        If Me.Height = Me.MinimumSize.Height Then
            btnShowErrors.Tag = "ERRORS HIDDEN"
            btnShowErrors.Text = "Show Errors"
        End If
    End Sub

    Private Sub btnEmail_Click(sender As Object, e As EventArgs) Handles btnEmail.Click
        ' OrElse skips the prompt when the clipboard holds no text; otherwise the clipboard is
        ' overwritten only after a Yes.
        If Not Clipboard.ContainsText OrElse MessageBox.Show(Me, "CLIPBOARD ist nicht leer!!! Trotzdem Fehlerliste speichern und Clipboard leeren???", "VORSICHT", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            Clipboard.Clear()
            Clipboard.SetText(btnEmail.Tag)
        End If

    End Sub
End Class
