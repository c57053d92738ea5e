Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports bp_EPSCalc
Imports bp_FlexCalcGrid

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One bid price comparison as the example host opens it: TabEPS in a folder of its own, the
''' parameters of the example (changed as a test needs), and clsEPSCalc.Show called on a thread of
''' its own, since it returns only when the window is closed. The test drives the window as a user
''' would: its ribbon, grid and dialogs. Windows are looked at only on their own thread, when it is
''' idle (Mono's X11 driver can crash when another thread reads a window that is being built), and
''' called through Invoke once they are up.
''' </summary>
Friend Class Comparison
    Implements IDisposable

    Public Shared ReadOnly IniFolder As String = PrepareIni()

    Public ReadOnly Folder As String
    Public ReadOnly Param As clsEPSCalcParam
    Public Form As frmMain
    ''' <summary>What Show threw, which the host would see.</summary>
    Public ShowFailure As Exception
    ''' <summary>The window was seen while answering.</summary>
    Public WindowShown As Boolean
    Private _show As Thread
    Private ReadOnly _answered As New List(Of Form)

    ''' <summary>The tests write AldeTra.INI in a folder of their own.</summary>
    Private Shared Function PrepareIni() As String
        Dim iniFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AldeTra.INI"), Path.Combine(iniFolder, "AldeTra.INI"))
        Environment.SetEnvironmentVariable("ALDETRA_INI_DIR", iniFolder)
        Return iniFolder
    End Function

    Public Sub New(Optional change As Action(Of clsEPSCalcParam) = Nothing)
        Xunit.Assert.NotNull(IniFolder)
        Folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Param = bpEPSCalc.Example.Program.MakeComparison(Folder)
        If change IsNot Nothing Then change(Param)
    End Sub

    ''' <summary>Calls Show as the host does; with AWait, waits for the filled window.</summary>
    Public Sub Open(Optional AWait As Boolean = True)
        Dim calc As New clsEPSCalc
        calc.EPSCalcParamStr = clsEPSCalcParam.Serialize(Param)
        _show = New Thread(Sub()
                               Try
                                   calc.Show()
                                   calc.Dispose()
                               Catch ex As Exception
                                   ShowFailure = ex
                               End Try
                           End Sub)
        _show.Start()
        If Not AWait Then Return
        WhenIdle(Function()
                     Form = OwnForms().OfType(Of frmMain).FirstOrDefault(Function(f) f.Visible)
                     Return Form IsNot Nothing
                 End Function)
        ' Shown has run: the search is set up.
        Dim searcher As FieldInfo = GetType(frmMain).GetField("_Searcher", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim until As Date = Now.AddSeconds(60)
        While OnForm(Function() searcher.GetValue(Form) Is Nothing)
            If Now > until Then Throw New TimeoutException()
            Thread.Sleep(50)
        End While
    End Sub

    Public ReadOnly Property Grid As FlexCalcGrid
        Get
            Return Form.Flex
        End Get
    End Property

    ''' <summary>Runs the function on the window's thread and waits for it.</summary>
    Public Function OnForm(Of T)(f As Func(Of T)) As T
        Return CType(Form.Invoke(f), T)
    End Function

    Public Sub OnForm(a As Action)
        Form.Invoke(a)
    End Sub

    ''' <summary>
    ''' The function's value on the window's thread once it is the expected one, or after 10 s:
    ''' what a dialog of the window's own thread leads to may come a moment after it is closed.
    ''' </summary>
    Public Function Settled(Of T)(expected As T, f As Func(Of T)) As T
        Dim until As Date = Now.AddSeconds(10)
        Dim value As T = OnForm(f)
        While Not Equals(value, expected) AndAlso Now < until
            Thread.Sleep(50)
            value = OnForm(f)
        End While
        Return value
    End Function

    ''' <summary>
    ''' Clicks a ribbon element: its tab is selected, its menu opened, and a hidden one (the designer
    ''' hides some) is shown first. Does not wait: a dialog it opens is answered with Answer.
    ''' </summary>
    Public Sub Click(itemName As String, Optional tabName As String = Nothing, Optional menuName As String = Nothing)
        OnForm(Sub()
                   Item(itemName).Visible = True
                   If menuName IsNot Nothing Then Item(menuName).Visible = True
                   If tabName IsNot Nothing Then View(tabName).PerformClick()
               End Sub)
        ' The ribbon lays its strips out again after the current message.
        OnForm(Sub()
                   If menuName IsNot Nothing Then CType(View(menuName), ToolStripDropDownItem).ShowDropDown()
               End Sub)
        Form.BeginInvoke(New MethodInvoker(Sub() View(itemName).PerformClick()))
    End Sub

    Private Function Item(name As String) As C1.Win.C1Ribbon.RibbonItem
        Return CType(GetType(frmMain).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Form), C1.Win.C1Ribbon.RibbonItem)
    End Function

    ''' <summary>The ToolStrip item that shows a ribbon element.</summary>
    Private Function View(name As String) As ToolStripItem
        Dim items As New List(Of ToolStripItem)
        For Each strip As ToolStrip In Form.C1Ribbon1.Controls.OfType(Of ToolStrip)()
            Collect(strip.Items, items)
        Next
        Return items.First(Function(i) i.Name = name)
    End Function

    Private Shared Sub Collect(source As ToolStripItemCollection, items As List(Of ToolStripItem))
        For Each item As ToolStripItem In source
            items.Add(item)
            Dim dropDown = TryCast(item, ToolStripDropDownItem)
            If dropDown IsNot Nothing AndAlso dropDown.HasDropDownItems Then Collect(dropDown.DropDownItems, items)
        Next
    End Sub

    ''' <summary>Types the text into the ribbon's quick search and presses Enter (on the window's thread).</summary>
    Public Sub QuickSearch(value As String)
        Dim host = CType(View("RibbonQuickSearch"), ToolStripControlHost)
        Dim box = host.Control.Controls.OfType(Of TextBox)().Single()
        box.Text = value
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(box, {New KeyEventArgs(Keys.Enter)})
    End Sub

    ''' <summary>
    ''' Waits for the next dialog or message box the window opens and answers it on its own thread;
    ''' returns when it is closed and the window has done what follows, with the message box's text.
    ''' </summary>
    Public Function Answer(handle As Action(Of Form)) As String
        Dim message As String = Nothing
        Dim closed As New ManualResetEvent(False)
        WhenIdle(Function()
                     Dim dialog As Form = OwnForms().FirstOrDefault(AddressOf IsDialog)
                     If dialog Is Nothing Then Return False
                     _answered.Add(dialog)
                     ' Mono's message box keeps its text in msgbox_text.
                     Dim text = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                     If text IsNot Nothing Then message = CStr(text.GetValue(dialog))
                     AddHandler dialog.FormClosed, Sub(s, e) closed.Set()
                     dialog.BeginInvoke(New MethodInvoker(Sub() handle(dialog)))
                     Return True
                 End Function)
        If Not closed.WaitOne(60000) Then Throw New TimeoutException()
        If Form IsNot Nothing AndAlso _show.IsAlive Then OnForm(Sub() Application.DoEvents())
        Return message
    End Function

    ''' <summary>Answers every dialog with the result until Show has returned.</summary>
    Public Sub AnswerUntilClosed(value As DialogResult)
        Dim handler As EventHandler = Sub(s, e)
                                          SyncLock _answered
                                              For Each f As Form In OwnForms()
                                                  If TypeOf f Is frmMain AndAlso f.Visible Then WindowShown = True
                                                  If IsDialog(f) Then
                                                      _answered.Add(f)
                                                      f.BeginInvoke(New MethodInvoker(Sub() f.DialogResult = value))
                                                  End If
                                              Next
                                          End SyncLock
                                      End Sub
        AddHandler Application.Idle, handler
        Try
            If Not _show.Join(60000) Then Throw New TimeoutException()
        Finally
            RemoveHandler Application.Idle, handler
        End Try
    End Sub

    Public Shared Function Result(value As DialogResult) As Action(Of Form)
        Return Sub(dialog) dialog.DialogResult = value
    End Function

    ''' <summary>Answers the save or open dialog with a file and the filter of that number (from 0).</summary>
    Public Shared Function FileChoice(fileName As String, filter As Integer) As Action(Of Form)
        Return Sub(dialog)
                   Dim boxes = dialog.Controls.OfType(Of ComboBox).Where(Function(b) b.GetType().Name <> "DirComboBox").ToList()
                   Dim types = boxes.First(Function(b) b.Items.Count > 0 AndAlso CStr(b.Items(0)).Contains("(*."))
                   types.SelectedIndex = filter
                   boxes.First(Function(b) b IsNot types).Text = fileName
                   dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
               End Sub
    End Function

    ''' <summary>Closes the window and waits until Show has returned; a dialog still open is cancelled.</summary>
    Public Sub Close()
        If Form IsNot Nothing AndAlso Not Form.IsDisposed Then Form.BeginInvoke(New MethodInvoker(AddressOf Form.Close))
        AnswerUntilClosed(DialogResult.Cancel)
    End Sub

    ''' <summary>A dialog not answered yet.</summary>
    Private Function IsDialog(f As Form) As Boolean
        Return f.Modal AndAlso f.Visible AndAlso Not TypeOf f Is frmMain AndAlso Not _answered.Contains(f)
    End Function

    ''' <summary>The open windows of the calling thread; the list of all may change while it is read.</summary>
    Private Shared Function OwnForms() As List(Of Form)
        Do
            Try
                Return Application.OpenForms.Cast(Of Form).Where(Function(f) f.IsHandleCreated AndAlso Not f.InvokeRequired).ToList()
            Catch ex As InvalidOperationException
            End Try
        Loop
    End Function

    ''' <summary>Runs the check on each thread that shows windows when it is idle, until it is True.</summary>
    Private Shared Sub WhenIdle(check As Func(Of Boolean))
        Dim done As New ManualResetEvent(False)
        Dim gate As New Object
        Dim handler As EventHandler = Sub(s, e)
                                          SyncLock gate
                                              If Not done.WaitOne(0) AndAlso check() Then done.Set()
                                          End SyncLock
                                      End Sub
        AddHandler Application.Idle, handler
        Try
            If Not done.WaitOne(60000) Then Throw New TimeoutException()
        Finally
            RemoveHandler Application.Idle, handler
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _show IsNot Nothing AndAlso _show.IsAlive Then Close()
        If ShowFailure IsNot Nothing Then Throw New Exception("Show failed", ShowFailure)
    End Sub
End Class
