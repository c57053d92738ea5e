' Holds a list of cKoProjekt objects and fills it from the project database in one of two ways.
' One reads the IDs sorted by ProNr and loads each project separately through Laden. The other has
' the engine build the project objects directly, without calling Laden. Neither load clears the
' list first, so calling it again appends duplicates.
Imports Qualevia.Allgemein.DB

Class cKoProjektCol
    Inherits CollectionBase

    Public Sub Add(ByVal value As cKoProjekt)
        Me.List.Add(value)
    End Sub

    Default Public Property Item(ByVal index As Integer) As cKoProjekt
        Get
            Return Me.List.Item(index)
        End Get
        Set(ByVal Value As cKoProjekt)
            ' The setter only replaces an existing position; an index equal to Count throws
            ' instead of appending.
            If index <= (Me.Count - 1) Then
                Me.List.Item(index) = Value
            Else
                Throw New System.IndexOutOfRangeException
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lädt alle Projekte und dessen Beträge.
    ''' </summary>
    Public Sub LoadMitLaden()
        Dim dbFullName As String
        Dim strSQL As String
        Dim myDBList As Collections.Generic.List(Of Hashtable)

        strSQL = "SELECT [ID] " _
            & "FROM Projekt " _
            & "ORDER BY [ProNr]"
        dbFullName = WinPfad("Projekt", False) & "PROJEKT.BP3DB"
        myDBList = BPDBEngine.SetUpSELECT(dbFullName, strSQL)

        For Each entry As Hashtable In myDBList
            ' Rows with an ID of zero or less are skipped.
            If CInt(entry("ID".ToUpper)) > 0 Then
                Dim aProj As New cKoProjekt
                aProj.FullDatabaseName = dbFullName
                aProj.ID = CInt(entry("ID"))
                aProj.Laden()
                ' A project whose load leaves ProNr empty is dropped.
                If aProj.ProNr <> "" Then Me.Add(aProj)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Legt ein Projekt zur Liste hinzu, d.h. es werden nur Projektobjekte (noch) keine Beträge geladen.
    ''' </summary>
    Public Sub LoadMitGetObjectResultList()
        Dim prjList As List(Of SingleDBObj)
        prjList = BPDBEngine.GetObjectResultList(WinPfad("Projekt", False) & "PROJEKT.BP3DB", GetType(cKoProjekt), "", "[ProNr]", Nothing, Nothing)
        ' The cast relies on the engine returning instances of the type passed to it; only
        ' positive IDs are kept.
        For Each prj As cKoProjekt In prjList
            If prj.ID > 0 Then Me.Add(prj)
        Next
    End Sub

End Class
