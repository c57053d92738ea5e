' Reloads Contents as cBaseD276_18 objects, while the database path comes from the inherited
' cBaseD276_06 property, which points at the same DPOOL.BP3DB file.
Imports System.Windows.Forms
Imports System.Drawing
Imports Qualevia.Allgemein.DB

Public Class ClassElementKatalog_DB_D276_18
    Inherits cBaseD276_06

    Property Contents As Collection = New Collection

#Region "Preis-Funktionen"
    Public Overrides Sub Laden()
        MyBase.Laden()
        Contents.Clear()
        Contents = BPDBEngine.GetObjectResultColl(FullDatabaseName, GetType(cBaseD276_18), "", "", Nothing, Nothing)
    End Sub


    'D276/18

#End Region


End Class
