Imports System.Reflection

''' <summary>
''' Plays the user's part while a job runs: each step waits for a window that it fits (a message box
''' by its text, a form by its type) and acts on it, in the given order. The texts of the message
''' boxes are kept. A message box that no step expects is closed and counted as unexpected, as is a
''' step that fails; windows still open after a minute are closed, so that a broken job fails instead
''' of waiting forever.
''' </summary>
Friend Class Dialogs
    Private ReadOnly steps As New Queue(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Friend ReadOnly Messages As New List(Of String)
    Friend ReadOnly Unexpected As New List(Of String)
    Private ReadOnly running As New List(Of Form)

    ''' <summary>The next message box, whose text holds textPart, is answered with the button (Yes, No, Cancel, OK).</summary>
    Friend Function Answer(button As String, Optional textPart As String = "") As Dialogs
        steps.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) IsMessageBox(f) AndAlso MessageText(f).Contains(textPart),
            Sub(f) Click(f, button)))
        Return Me
    End Function

    ''' <summary>The next shown form of type T gets the user's inputs.</summary>
    Friend Function OnForm(Of T As Form)(act As Action(Of T)) As Dialogs
        steps.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) TypeOf f Is T, Sub(f) act(CType(f, T))))
        Return Me
    End Function

    ''' <summary>
    ''' Runs the job from a window of the program that starts it; the job returns once its windows are
    ''' closed, every step must have been taken and the caller's window takes clicks again.
    ''' </summary>
    Friend Sub Run(job As Action)
        Dim started As Date = Now
        Using caller As New Form With {.Text = "Aufrufer"}, timer As New Timer With {.Interval = 50}
            caller.Show()
            AddHandler timer.Tick, Sub() Tick(started)
            timer.Start()
            job()
            Xunit.Assert.True(caller.Enabled, "the caller's window stays disabled")
        End Using
        Xunit.Assert.Empty(Unexpected)
        Xunit.Assert.True(steps.Count = 0, steps.Count & " steps not taken; messages: " & String.Join(" | ", Messages))
    End Sub

    ''' <summary>
    ''' A tick only starts the step, on a timer of its own: the timer does not tick again while its
    ''' handler runs, and a step may open a modal window that the next step answers (posted with
    ''' BeginInvoke instead, a step that opens a modal window leaves Mono's window below disabled). A
    ''' step waits while another one runs, unless its window is the newest one, opened by the running
    ''' step.
    ''' </summary>
    Private Sub Tick(started As Date)
        Dim open As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).Reverse().ToList()
        If (Now - started).TotalMinutes > 1 Then
            Unexpected.Add("timeout")
            ' A window that Mono left disabled ignores Close.
            open.ForEach(Sub(f)
                             f.Enabled = True
                             f.Close()
                         End Sub)
            Return
        End If
        If steps.Count > 0 Then
            Dim target As Form = open.FirstOrDefault(steps.Peek().Key)
            If target IsNot Nothing AndAlso (running.Count = 0 OrElse (target Is open(0) AndAlso Not running.Contains(target))) Then
                Dim act As Action(Of Form) = steps.Dequeue().Value
                If IsMessageBox(target) Then
                    Messages.Add(MessageText(target))
                    target.Tag = "handled"
                End If
                running.Add(target)
                Dim once As New Timer With {.Interval = 1}
                AddHandler once.Tick, Sub()
                                          once.Dispose()
                                          Take(act, target)
                                      End Sub
                once.Start()
                Return
            End If
        End If
        For Each f As Form In open
            If IsMessageBox(f) AndAlso f.Tag Is Nothing Then
                f.Tag = "handled"
                Unexpected.Add(MessageText(f))
                f.Close()
            End If
        Next
    End Sub

    ''' <summary>A step that fails ends the job: its windows are closed.</summary>
    Private Sub Take(act As Action(Of Form), target As Form)
        Try
            act(target)
        Catch ex As Exception
            Unexpected.Add("step failed: " & ex.ToString())
            Application.OpenForms.Cast(Of Form)().ToList().ForEach(Sub(f) f.Close())
        Finally
            running.Remove(target)
        End Try
    End Sub

    Private Shared Function IsMessageBox(f As Form) As Boolean
        Return f.GetType().Name = "MessageBoxForm"
    End Function

    ''' <summary>Mono's message box keeps its text in the field msgbox_text.</summary>
    Private Shared Function MessageText(f As Form) As String
        Return CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
    End Function

    ''' <summary>Clicks the button of the form whose caption (without its access key) is given.</summary>
    Friend Shared Sub Click(f As Form, caption As String)
        CType(Find(Of Button)(f, Function(b) b.Text.Replace("&", "") = caption), Button).PerformClick()
    End Sub

    ''' <summary>Clicks the named button of the form.</summary>
    Friend Shared Sub ClickNamed(f As Form, name As String)
        CType(f.Controls.Find(name, True).Single(), Button).PerformClick()
    End Sub

    ''' <summary>The user types the file's full name into Mono's open-file dialog and clicks Open.</summary>
    Friend Shared Sub PickFile(dialogForm As Form, file As String)
        Dim dialog As Object = dialogForm.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialogForm)
        CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), Control).Text = file
        CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), Button).PerformClick()
    End Sub

    ''' <summary>The named control of the form.</summary>
    Friend Shared Function Named(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Function Find(Of T As Control)(parent As Control, fits As Func(Of T, Boolean)) As Control
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso fits(CType(c, T)) Then Return c
            Dim inner As Control = Find(Of T)(c, fits)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function
End Class
