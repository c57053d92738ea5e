Imports System.Reflection
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid.Classic

''' <summary>
''' Plays the user's part at the main window: opens frmStart as the program does after the start,
''' hands it to the job once it is shown and closes it. Meanwhile each step waits for a window that
''' it fits (a message box by its text, a form by its type) and acts on it, in the given order. The
''' texts of the message boxes are kept; one that no step expects is closed and counted as
''' unexpected, as is a step that fails, except the licence server's refusal, which the project tree
''' meets. Windows still open after a minute are closed, so that a broken job fails instead of
''' waiting forever.
''' </summary>
Friend Class MainWindowUser
    Private Const LicenceRefused As String = "Lizenzdatei nicht gefunden!"
    Private ReadOnly steps As New Queue(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Friend ReadOnly Messages As New List(Of String)
    Friend ReadOnly Unexpected As New List(Of String)
    Private ReadOnly running As New List(Of Form)
    Private ReadOnly handled As New HashSet(Of Form)

    ''' <summary>The next message box, whose text holds textPart, is answered with the button (Yes, No, Cancel, OK).</summary>
    Friend Function Answer(button As String, Optional textPart As String = "") As MainWindowUser
        steps.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) IsMessageBox(f) AndAlso MessageText(f).Contains(textPart),
            Sub(f) ClickCaption(f, button)))
        Return Me
    End Function

    ''' <summary>The next shown form of type T gets the user's inputs.</summary>
    Friend Function OnForm(Of T As Form)(act As Action(Of T)) As MainWindowUser
        steps.Enqueue(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
            Function(f) TypeOf f Is T AndAlso f.Modal, Sub(f) act(CType(f, T))))
        Return Me
    End Function

    ''' <summary>
    ''' Opens the main window, runs the job on it and closes it; every step must have been taken.
    ''' </summary>
    Friend Sub Run(job As Action(Of frmStart))
        Dim started As Date = Now
        Dim failure As Exception = Nothing
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub() Tick(started)
            timer.Start()
            failure = TestSetup.OpenMainWindow(
                Sub(form)
                    ' Windows activates the window once it is shown; Xvfb without a window manager does not.
                    If System.Windows.Forms.Form.ActiveForm IsNot form Then GetType(System.Windows.Forms.Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, New Object() {EventArgs.Empty})
                    job(form)
                    ' The main window takes clicks again after the job's dialogs (it is enabled all the
                    ' same, so that a failing test can close it).
                    Dim enabled As Boolean = form.Enabled
                    form.Enabled = True
                    Xunit.Assert.True(enabled, "the main window stays disabled")
                End Sub)
        End Using
        If failure IsNot Nothing Then Throw New Exception("The job failed; messages: " & String.Join(" | ", Messages), failure)
        Xunit.Assert.True(Unexpected.Count = 0, "unexpected: " & String.Join(" | ", Unexpected) & "; messages: " & String.Join(" | ", Messages))
        Xunit.Assert.True(steps.Count = 0, steps.Count & " steps not taken; messages: " & String.Join(" | ", Messages))
    End Sub

    ''' <summary>
    ''' A tick only starts the step, on a timer of its own: the timer does not tick again while its
    ''' handler runs, and a step may open a modal window that the next step answers. A step waits
    ''' while another one runs, unless its window is the newest one, opened by the running step.
    ''' </summary>
    Private Sub Tick(started As Date)
        Dim open As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).Reverse().ToList()
        If (Now - started).TotalMinutes > 1 Then
            Unexpected.Add("timeout")
            ' A window that Mono left disabled ignores Close.
            open.Where(Function(f) Not TypeOf f Is frmStart).ToList().ForEach(Sub(f)
                                                                                  f.Enabled = True
                                                                                  f.Close()
                                                                              End Sub)
            Return
        End If
        ' The licence server's refusal is no step.
        For Each f As Form In open
            If IsMessageBox(f) AndAlso Not handled.Contains(f) AndAlso MessageText(f).Contains(LicenceRefused) Then
                handled.Add(f)
                Messages.Add(MessageText(f))
                f.Close()
                Return
            End If
        Next
        If steps.Count > 0 Then
            Dim target As Form = open.FirstOrDefault(Function(f) Not handled.Contains(f) AndAlso steps.Peek().Key(f))
            If target IsNot Nothing AndAlso (running.Count = 0 OrElse (target Is open(0) AndAlso Not running.Contains(target))) Then
                Dim act As Action(Of Form) = steps.Dequeue().Value
                If IsMessageBox(target) Then
                    Messages.Add(MessageText(target))
                    handled.Add(target)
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
            If IsMessageBox(f) AndAlso Not handled.Contains(f) Then
                handled.Add(f)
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
            Application.OpenForms.Cast(Of Form)().Where(Function(f) Not TypeOf f Is frmStart).ToList().ForEach(Sub(f) f.Close())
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
    Friend Shared Sub ClickCaption(f As Control, caption As String)
        Dim button As Button = AllControls(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = caption)
        button.PerformClick()
    End Sub

    ''' <summary>Clicks the tool bar button of that name in one of the form's tool bars.</summary>
    Friend Shared Sub ClickTool(f As Control, name As String)
        AllControls(f).OfType(Of ToolStrip)().SelectMany(Function(t) t.Items.Find(name, True)).First().PerformClick()
    End Sub

    Private Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>The user leaves the field (Xvfb without a window manager moves no focus).</summary>
    Friend Shared Sub LeaveField(field As Control)
        GetType(Control).GetMethod("OnLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(field, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>The named control of the form.</summary>
    Friend Shared Function Named(Of T As Control)(f As Control, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>A member of the main window that is no child control: a menu item, a ribbon item, a field.</summary>
    Friend Shared Function Member(Of T)(form As frmStart, name As String) As T
        Return CType(JobSetup.Feld(form, name), T)
    End Function

    ''' <summary>Clicks the main window's menu item, context menu item, button or ribbon item of that name.</summary>
    Friend Shared Sub Click(form As frmStart, name As String)
        Dim item As Object = Member(Of Object)(form, name)
        If TypeOf item Is ToolStripItem Then
            DirectCast(item, ToolStripItem).PerformClick()
        ElseIf TypeOf item Is Button Then
            DirectCast(item, Button).PerformClick()
        Else
            item.GetType().GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, New Object() {EventArgs.Empty})
        End If
    End Sub

    ''' <summary>Calls a handler or method of the main window as its caller does.</summary>
    Friend Shared Function [Call](form As frmStart, name As String, ParamArray args As Object()) As Object
        Return GetType(frmStart).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(form, args)
    End Function

    Friend Shared Function Grid(form As frmStart) As C1FlexGridClassic
        Return Named(Of C1FlexGridClassic)(form, "C1FlexGridClassicDetail")
    End Function

    ''' <summary>
    ''' The user drops the text on the grid's row, in screen coordinates as the drop event gives them.
    ''' </summary>
    Friend Shared Sub DropText(grid As C1FlexGridClassic, row As Integer, text As String, effect As DragDropEffects)
        Dim cell As Drawing.Rectangle = grid.GetCellRect(row, 1)
        Dim screen As Drawing.Point = grid.PointToScreen(New Drawing.Point(cell.X + 1, cell.Y + 1))
        Dim args As New DragEventArgs(New DataObject(DataFormats.StringFormat, text), 0, screen.X, screen.Y, DragDropEffects.Move Or DragDropEffects.Copy, effect)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, New Object() {args})
    End Sub

    ''' <summary>The grid's row whose column NR shows nr.</summary>
    Friend Shared Function RowOf(grid As C1FlexGridClassic, nr As String) As Integer
        For row As Integer = grid.FixedRows To grid.Rows - 1
            If grid.TextMatrix(row, grid.ColIndex("NR")) = nr Then Return row
        Next
        Return -1
    End Function

    ''' <summary>The grid's first row that shows text in one of its columns.</summary>
    Friend Shared Function RowWith(grid As C1FlexGridClassic, text As String) As Integer
        For row As Integer = grid.FixedRows To grid.Rows - 1
            For col As Integer = 0 To grid.Cols - 1
                If grid.TextMatrix(row, col) = text Then Return row
            Next
        Next
        Return -1
    End Function

    ''' <summary>The value of the column key in the grid's row whose NR is nr.</summary>
    Friend Shared Function Cell(grid As C1FlexGridClassic, nr As String, key As String) As Object
        Dim row As Integer = RowOf(grid, nr)
        Xunit.Assert.True(row >= 0, "no row " & nr)
        Return grid(row, grid.ColIndex(key))
    End Function

    ''' <summary>The NR column of the grid, top to bottom.</summary>
    Friend Shared Function Numbers(grid As C1FlexGridClassic) As String()
        Return Enumerable.Range(grid.FixedRows, grid.Rows - grid.FixedRows).Select(Function(r) grid.TextMatrix(r, grid.ColIndex("NR"))).ToArray()
    End Function

    ''' <summary>Selects the project's node of the tree, then the estimate's.</summary>
    Friend Shared Sub OpenEstimate(form As frmStart, projektID As Integer, nachLBoderDIN As String, bkbNetID As Integer)
        Dim tree = Named(Of TreeView)(form, "tvProjekte")
        Dim projekt As TreeNode = tree.Nodes("P" & projektID)
        tree.SelectedNode = projekt
        projekt.Expand()
        Dim katalog As TreeNode = projekt.Nodes("X" & nachLBoderDIN)
        katalog.Expand()
        tree.SelectedNode = katalog.Nodes("K" & bkbNetID)
    End Sub
End Class
