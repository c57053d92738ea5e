' Reloads Contents after the base load by emptying the old collection in place and replacing it
' with the engine's cBaseDimensionen objects from FullDatabaseName.
Imports System.Windows.Forms
Imports System.Drawing
Imports Qualevia.Allgemein.DB

Public Class ClassElementKatalog_DB_Dimensionen
    Inherits cBaseDimensionen

    Property Contents As Collection = New Collection

#Region "Preis-Funktionen"
    Public Overrides Sub Laden()
        MyBase.Laden()
        Contents.Clear()
        Contents = BPDBEngine.GetObjectResultColl(FullDatabaseName, GetType(cBaseDimensionen), "", "", Nothing, Nothing)
    End Sub

#End Region


End Class
