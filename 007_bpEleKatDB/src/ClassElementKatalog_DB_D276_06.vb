' Reloads Contents after the base load: the old collection is emptied in place, then replaced by
' the engine's cBaseD276_06 objects read from FullDatabaseName.
Imports System.Windows.Forms
Imports System.Drawing
Imports Qualevia.Allgemein.DB

Public Class ClassElementKatalog_DB_D276_06
    Inherits cBaseD276_06

    Property Contents As Collection = New Collection

#Region "Preis-Funktionen"
    Public Overrides Sub Laden()
        MyBase.Laden()
        Contents.Clear()
        Contents = BPDBEngine.GetObjectResultColl(FullDatabaseName, GetType(cBaseD276_06), "", "", Nothing, Nothing)
    End Sub

#End Region


End Class
