' Example host of 021_QualeviaAldeTraBPSAPLogging: logs an import of the given PSP file in the log that
' [SAP] PSPProtokollDatei-Import of the AldeTra.INI beside the program names (asking for it when it is
' missing), then shows the log, where selected rows can be deleted.
' Usage: BPSAPLogging.Example.exe <PSP file name>
Imports System.Windows.Forms

Module Program
    Function Main(args As String()) As Integer
        Dim logging As New Qualevia.AldeTra.BPSAPLogging.clsPSPLogging With {
            .NOW_Datum_Zeit = Now.ToString(), .Ausfuehrungsart = "Import PSP", .PSP_DateiName = args(0), .Status = "k.Fehler"}
        If Not logging.Log_these_props() Then Return 1
        logging.Show_Logs(Bechwin_Eintrag("SAP", "PSPProtokollDatei-Import", ""))
        Dim shown As Form = Application.OpenForms.OfType(Of Qualevia.AldeTra.BPSAPLogging.frmLookLog)().FirstOrDefault()
        If shown IsNot Nothing Then Application.Run(shown)
        Return 0
    End Function
End Module
