Imports System.IO
Imports Xunit

Public Class FileTests

    ''' <summary>
    ''' Reading TestSetup.IniFolder makes the TestSetup module initialise first, so the ini copy
    ''' exists and ALDETRA_INI_DIR points at it before any test runs.
    ''' </summary>
    Public Sub New()
        Assert.NotNull(TestSetup.IniFolder)
    End Sub

    <Fact>
    Public Sub FilesAreFoundCopiedAndDeletedWithTheirLockFile()
        ' A new random temp folder per run, so files from earlier runs cannot make the existence
        ' checks pass.
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim source As String = Path.Combine(folder, "Daten.MDB")
        Dim copy As String = Path.Combine(folder, "Kopie.MDB")
        File.WriteAllText(source, "Inhalt")
        ' The empty Daten.LDB sits beside Daten.MDB as its lock file; the delete at the end must
        ' remove it together with the data file.
        File.WriteAllText(Path.Combine(folder, "Daten.LDB"), "")

        Assert.True(UexistNet(source, False, False))
        Assert.False(UexistNet(copy, False, False))
        ' A folder counts only when it is asked for.
        Assert.False(UexistNet(folder & "\", False, False))
        ' With True as the second argument the folder path without a trailing separator counts as
        ' existing.
        Assert.True(UexistNet(folder, True, False))

        ' Starts at -1 so the 0 asserted next can only have been written by the copy call.
        Dim copyError As Integer = -1
        UFileCopyNET(source, copy, copyError)
        Assert.Equal(0, copyError)
        Assert.Equal("Inhalt", File.ReadAllText(copy))

        ' True here also asks for the lock file to be removed, which the check on Daten.LDB below
        ' confirms, while the copy must survive.
        Assert.True(UnserKillNET(source, True))
        Assert.False(UexistNet(source, False, False))
        Assert.False(File.Exists(Path.Combine(folder, "Daten.LDB")))
        Assert.True(UexistNet(copy, False, False))
    End Sub
End Class
