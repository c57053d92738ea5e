' DeleteAll sends an unfiltered DELETE for the inherited table name to FullDatabaseName, removing
' every row of that table in one statement.
Imports System.Windows.Forms
Imports System.Drawing
Imports Qualevia.Allgemein.DB

Public Class ClassElementKatalog_DB_Elemente
    Inherits cBaseElementKatalog_Elemente

#Region "Überhaupt nicht SingleLayer-DB"
    Public Sub DeleteAll()
        Dim s As String = ""
        s = "DELETE FROM " & TabellenName
        BPDBEngine.SetUpNonSELECT(FullDatabaseName, s)
    End Sub


#End Region
End Class
