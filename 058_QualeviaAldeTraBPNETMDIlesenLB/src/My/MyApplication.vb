Imports System.IO
Imports Qualevia.Allgemein.DB

Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The installation's part: the empty LB file STRUKTUREN\LBStruk.bp3lb, from which the import
        ''' makes each new LB file, and the list of the LBs, LB\LBINHALT.BP3DB, are made from their
        ''' schemas beside the program when they are missing.
        ''' </summary>
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            For Each database As String() In {New String() {WinPfad("STRUKTUREN", False) & "LBStruk.bp3lb", "LBStruk.sql"},
                                              New String() {WinPfad("LB", False) & "LBINHALT.BP3DB", "LBINHALT.sql"}}
                If File.Exists(database(0)) Then Continue For
                File.WriteAllBytes(database(0), New Byte() {})
                For Each statement As String In File.ReadAllLines(Path.Combine(Application.Info.DirectoryPath, database(1)))
                    If Not statement.StartsWith("--") Then BPDBEngine.SetUpNonSELECT(database(0), statement)
                Next
            Next
        End Sub
    End Class
End Namespace
