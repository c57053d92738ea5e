Friend Module SAPlogging
    ''' <summary>
    ''' Import maps to the out archive and export to the in archive.
    ''' </summary>
    Public PSPProtokollImport As String = "N:\w32\avap\ava_sap\out\archive" ' einmalig im Code anpassen!
    Public PSPProtokollExport As String = "N:\w32\avap\ava_sap\in\archive" ' nicht ändern! Hier muss die Exportdatei abgelegt werden
    Public ProtokollDateiName As String = "AVA_PSP_Protokoll.txt"
End Module
