Imports System.Windows.Forms
Imports Xunit

''' <summary>Picks contact folders from the Outlook stand-in's mailbox, answering the dialog as a user would.</summary>
Public Class ContactFolderTests
    ''' <summary>
    ''' The answer runs from a timer started before the call, because Get_Outlook_Kontaktordner does
    ''' not return while its dialog is open. Every 100 ms the timer looks for the form named frmMain
    ''' and hands it to answer, which must close the dialog.
    ''' </summary>
    Private Shared Function Pick(answer As Action(Of Form)) As String
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "frmMain")
                                   If dialog Is Nothing Then Return
                                   ' Stopping before answering keeps later ticks from answering
                                   ' the same dialog again while the click is being handled.
                                   timer.Stop()
                                   answer(dialog)
                               End Sub
        timer.Start()
        Dim result = New Qualevia.AldeTra.BPOutlook.clsBPOutlook().Get_Outlook_Kontaktordner()
        ' Disposed after the call returns, so no timer is left ticking into later tests.
        timer.Dispose()
        Return result
    End Function

    Private Shared Function Find(Of T As Control)(dialog As Form, name As String) As T
        ' Searches nested controls too. Single fails the test if the name is missing or occurs
        ' more than once.
        Return DirectCast(dialog.Controls.Find(name, True).Single, T)
    End Function

    <Fact>
    Public Sub PicksTheCheckedContactFolders()
        Dim listed As String() = Nothing
        Dim result = Pick(Sub(dialog)
                              Dim list = Find(Of ListView)(dialog, "LiView")
                              ' Records each item as its text plus "+" when checked, which
                              ' captures the state the dialog opened with before the test changes
                              ' anything.
                              listed = list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & If(i.Checked, "+", "")).ToArray
                              ' Checks the second folder in addition to the first, which the
                              ' dialog already shows as checked.
                              list.Items(1).Checked = True
                              Find(Of Button)(dialog, "cmdOK").PerformClick()
                          End Sub)
        ' Only the contact folders, the first one checked.
        Assert.Equal({"\\Persönlicher Ordner\Kontakte+", "\\Persönlicher Ordner\Kontakte\Firmenkontakte"}, listed)
        ' Each checked folder path is followed by "|", including the last.
        Assert.Equal("\\Persönlicher Ordner\Kontakte|\\Persönlicher Ordner\Kontakte\Firmenkontakte|", result)
    End Sub

    <Fact>
    Public Sub CancelPicksNothing()
        ' Cancel must give an empty string, even though the first folder was shown checked.
        Assert.Equal("", Pick(Sub(dialog) Find(Of Button)(dialog, "cmdCancel").PerformClick()))
    End Sub
End Class
