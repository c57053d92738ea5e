Imports System.IO
Imports Qualevia.AldeTra.AdressManager.Common

''' <summary>
''' The start of AdressManager behind Startup.Main: the fields that Main fills from the argument, and
''' RunApplication, which opens the address database through DatabaseWrapper and shows the main window.
''' </summary>
Public Class ApplicationStartup
    ''' <summary>Field 1 of the argument: the calling module; also the window caption unless field 6 gives one.</summary>
    Public Shared ModulKennung As String = ""
    ''' <summary>Field 2: the address shown first.</summary>
    Public Shared AdressID As String = ""
    ''' <summary>Field 3: the address database; empty means ADRESSEN.BP3DB in the ADRESSEN folder.</summary>
    Public Shared DatabasePath As String = ""
    ''' <summary>Fields 4 and 5: view mode and the contact person wanted; callers send them empty.</summary>
    Public Shared ViewMode As String = ""
    Public Shared SBIDwanted As String = ""
    Public Shared Caption As String = ""
    Public Shared MySplashScreen As frmSplashScreen

    ''' <summary>The databases the address manager reads, and the schema that makes an empty one.</summary>
    Private Shared ReadOnly Schemas As New Dictionary(Of DbPath.DatabaseEnum, String) From {
        {DbPath.DatabaseEnum.DB_ADRESSEN, "ADRESSEN.sql"},
        {DbPath.DatabaseEnum.DB_AdrVorgabe, "AdrVorgabe.sql"},
        {DbPath.DatabaseEnum.DB_LBINHALT, "LBINHALT.sql"},
        {DbPath.DatabaseEnum.DB_Projekt, "PROJEKT.sql"}}

    ''' <summary>
    ''' With speedUp (started only to have the program's files loaded once) the window is made and
    ''' dropped again without being shown.
    ''' </summary>
    Public Shared Sub RunApplication(speedUp As Boolean)
        If DatabasePath <> "" Then DbPath.ChangeDbPath(DbPath.DatabaseEnum.DB_ADRESSEN, DatabasePath)
        CreateMissingDatabases()
        DatabaseWrapper.Instance.OpenDbConnection(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN))
        Try
            Using mainForm As New frmAdressManager
                If MySplashScreen IsNot Nothing Then MySplashScreen.Close()
                If Not speedUp Then
                    mainForm.Text = If(Caption <> "", Caption, "AdressManager")
                    Dim id As Integer
                    If Integer.TryParse(AdressID, id) Then mainForm.SelectAddress(id)
                    Application.Run(mainForm)
                End If
            End Using
        Finally
            DatabaseWrapper.Instance.CloseDbConnection()
        End Try
    End Sub

    ''' <summary>
    ''' The installation's part: a database that is not there yet is made empty from its schema, which
    ''' lies beside the program (Jet SQL, one statement a line).
    ''' </summary>
    Private Shared Sub CreateMissingDatabases()
        For Each schema In Schemas
            Dim database As String = DbPath.GetDbPath(schema.Key)
            If File.Exists(database) Then Continue For
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(database)))
            File.WriteAllBytes(database, New Byte() {})
            For Each statement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, schema.Value))
                If statement.Trim <> "" AndAlso Not statement.StartsWith("--") Then
                    DatabaseWrapper.Instance.ExecuteNonSelectSQL(database, statement)
                End If
            Next
        Next
    End Sub
End Class
