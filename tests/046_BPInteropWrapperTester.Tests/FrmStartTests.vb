Imports System.Windows.Forms
Imports Xunit

Public Class FrmStartTests
    ''' <summary>
    ''' Shown creates and shows frmStart, then pumps pending window messages once, so work posted
    ''' while showing has been processed before a test reads the form's controls.
    ''' </summary>
    Private Shared Function Shown() As Form
        Dim form As New BPInteropWrapperTester.frmStart
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    <Fact>
    Public Sub ShowingTheTesterLoadsEveryInteropWrapper()
        Using form = Shown()
            ' Splitting on both CRLF and LF and dropping empty entries gives one entry per
            ' protocol line, whatever the line ending, and ignores a trailing line break.
            Dim protokoll = form.Controls("txtErrorProtokoll").Text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            ' The text before the first colon of each protocol line must name these five wrappers,
            ' in exactly this order.
            Assert.Equal({"bpRuntime", "bradaVel", "bpdXML", "bpPro", "bpClsStammtext"}, protokoll.Select(Function(l) l.Split(":"c)(0)))
            Assert.All(protokoll, Sub(l) Assert.Contains(": OK (", l))
            Assert.StartsWith("bpRuntime ", form.Controls("lblActualInteropWrapper").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ShowErrorsTogglesTheProtocol()
        Using form = Shown()
            Dim button = DirectCast(form.Controls("btnShowErrors"), Button)
            button.PerformClick()
            ' The first click grows the form to 500 and relabels the button; the second returns
            ' the height to MinimumSize.Height.
            Assert.Equal(500, form.Height)
            Assert.Equal("Hide Errors", button.Text)
            button.PerformClick()
            Assert.Equal(form.MinimumSize.Height, form.Height)
            Assert.Equal("Show Errors", button.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CopyPutsTheProtocolOnTheClipboard()
        Using form = Shown()
            ' Clearing first means text left on the clipboard by an earlier run cannot make the
            ' comparison pass.
            Clipboard.Clear()
            DirectCast(form.Controls("btnEmail"), Button).PerformClick()
            Assert.Equal(form.Controls("txtErrorProtokoll").Text, Clipboard.GetText())
        End Using
    End Sub
End Class
