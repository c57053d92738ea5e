' Reads and maintains the category assignments of addresses. The KAT table in the addresses
' database holds main and sub categories per address ID, and the Kategorien table in the preset
' database holds the catalogue of known categories. All access goes through the IDatabase in
' InterfaceDB of the shared instance from dbLogic, so it must be set before any call. Read methods
' return Nothing and existence checks return False while it is unset; the other methods use it
' without a check. Assigning a category to an address also adds it to the catalogue when it is not
' there yet.
Imports Qualevia.AldeTra.AdressManager.Common


Public Class cDbLogic
    ''' <summary>
    ''' Protected, so callers reach the single instance through dbLogic.
    ''' </summary>
    Protected Sub New()
    End Sub

    Private Shared _dbLogic As cDbLogic
    ''' <summary>
    ''' Creates the instance on first access and returns that same one afterwards.
    ''' </summary>
    Public Shared ReadOnly Property dbLogic As cDbLogic
        Get
            If _dbLogic Is Nothing Then
                _dbLogic = New cDbLogic()
            End If
            Return _dbLogic
        End Get
    End Property

    Public Enum KatTypeEnum
        HauptKategorie = 1
        UnterKategorie = 2
    End Enum

    Public _InterfaceDB As IDatabase
    Public Property InterfaceDB As IDatabase
        Get
            Return _InterfaceDB
        End Get
        Set
            _InterfaceDB = Value
        End Set
    End Property

    ''' <summary>
    ''' Doubles single quotes so the text can sit inside a '...' SQL literal, e.g. O'Neil becomes
    ''' O''Neil. ID values are concatenated as numbers and need no quoting.
    ''' </summary>
    Private Shared Function SqlText(parText As String) As String
        Return Replace(parText, "'", "''")
    End Function

    ''' <summary>
    ''' Returns one cKAT per KAT row of the address, an empty list when it has none, and Nothing
    ''' when no database is set or the query throws. Columns are read back by their upper-case
    ''' names.
    ''' </summary>
    Public Function GetKategorienForAdrID(ID As Int32) As IList(Of cKAT)
        Dim result As New List(Of cKAT)
        If InterfaceDB Is Nothing Then
            Return Nothing
        End If
        Dim tb As List(Of Hashtable)
        Try
            tb = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), "SELECT KAT_HauptKat,KAT_UnterKat FROM KAT WHERE KAT_AdrID=" & ID.ToString)
        Catch ex As Exception
            Return Nothing
        End Try
        For Each lHt As Hashtable In tb
            result.Add(New cKAT(lHt("KAT_HAUPTKAT").ToString, lHt("KAT_UNTERKAT").ToString))
        Next
        Return result
    End Function

    Public Function GetListLB() As IList
        Dim result As New ArrayList
        If InterfaceDB Is Nothing Then
            Return Nothing
        End If
        Dim tb As List(Of Hashtable)
        Try
            ' GROUP BY on both columns gives each number and description pair once.
            tb = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_LBINHALT), "SELECT LBNummer,Bezeichnung" & " FROM LBTabelle group by LBNummer,Bezeichnung" & " ORDER BY LBNummer,Bezeichnung")
        Catch ex As Exception
            Return Nothing
        End Try
        For Each lHt As Hashtable In tb
            result.Add(New With {.LB_Nummer = lHt("LBNUMMER").ToString, .Bezeichnung = lHt("BEZEICHNUNG").ToString})
        Next
        Return result
    End Function

    Public Function GetHauptKategorien() As IList
        Dim result As New ArrayList
        If InterfaceDB Is Nothing Then
            Return Nothing
        End If
        Dim tb As List(Of Hashtable)
        Try
            ' The main category 'LB' is left out of this list.
            tb = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_AdrVorgabe), "SELECT DISTINCT HauptKat" & " FROM Kategorien WHERE HauptKat<>'LB'")
        Catch ex As Exception
            Return Nothing
        End Try
        For Each lHt As Hashtable In tb
            result.Add(New With {.Hauptkategorie = lHt("HAUPTKAT").ToString})
        Next
        Return result
    End Function

    Public Function GetUnterKategorien(HauptKAT As String) As IList
        Dim result As New ArrayList
        If InterfaceDB Is Nothing Then
            Return Nothing
        End If
        Dim tb As List(Of Hashtable)
        Try
            ' UnterKat<>'' skips the catalogue row that TryInsertHauptKatInAdrVorgabe writes with
            ' an empty sub category for the main category alone.
            tb = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_AdrVorgabe), "SELECT DISTINCT UnterKat" & " FROM Kategorien WHERE HauptKat='" & SqlText(HauptKAT) & "' AND UnterKat<>''")
        Catch ex As Exception
            Return Nothing
        End Try
        For Each lHt As Hashtable In tb
            result.Add(New With {.Unterkategorie = lHt("UNTERKAT").ToString})
        Next
        Return result
    End Function

    ''' <summary>
    ''' True as soon as any KAT row of the address carries this main category, whatever its sub
    ''' category.
    ''' </summary>
    Public Function HauptKatExistiertForAdrID(ID As Int32, HauptKAT As String) As Boolean
        Dim sSQL As String = "SELECT KAT_ID FROM KAT WHERE KAT_AdrID=" & ID.ToString & " AND KAT_HauptKat='" & SqlText(HauptKAT) & "'"
        If InterfaceDB Is Nothing Then
            Return False
        End If
        Dim lRows As List(Of Hashtable) = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)
        If lRows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function UnterKatExistiertForAdrID(ID As Int32, HauptKAT As String, UnterKAT As String) As Boolean
        Dim sSQL As String = "SELECT KAT_ID FROM KAT WHERE KAT_AdrID=" & ID.ToString & " AND KAT_HauptKat='" & SqlText(HauptKAT) & "' AND KAT_UnterKat='" & SqlText(UnterKAT) & "'"
        If InterfaceDB Is Nothing Then
            Return False
        End If
        Dim lRows As List(Of Hashtable) = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)
        If lRows.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub RemoveHauptKatForAdrID(ID As Int32, HauptKAT As String)
        ' And evaluates both sides, so HauptKAT must not be Nothing even when ID is 0. Deletes
        ' every row of the address under this main category, with all its sub categories.
        If ID > 0 And HauptKAT.Length > 0 Then
            Dim sSQL As String
            sSQL = "DELETE FROM KAT WHERE KAT_AdrID=" & ID.ToString & " AND KAT_HauptKat='" & SqlText(HauptKAT) & "'"
            InterfaceDB.ExecuteNonSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)
        End If
    End Sub

    Public Sub RemoveUnterKatForAdrID(ID As Int32, HauptKAT As String, UnterKAT As String)
        If ID > 0 And HauptKAT.Length > 0 And UnterKAT.Length > 0 Then
            Dim sSQL As String
            Dim lRows As List(Of Hashtable)
            ' Looks for other rows of the address under the same main category, including one with
            ' a NULL sub category.
            sSQL = "SELECT KAT_ID FROM KAT WHERE KAT_AdrID=" & ID.ToString & " AND KAT_HauptKat='" & SqlText(HauptKAT) & "' AND (KAT_UnterKat<>'" & SqlText(UnterKAT) & "' OR KAT_UnterKat IS NULL)"
            lRows = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)
            ' If such rows exist, the matching row is deleted. If it is the only one, its sub
            ' category is blanked so the main category stays assigned. Example: address 7 with
            ' (A,x) and (A,y) loses (A,y); with only (A,y) it keeps (A,'').
            If lRows.Count > 0 Then
                sSQL = "DELETE FROM KAT WHERE KAT_AdrID=" & ID.ToString & " AND KAT_HauptKat='" & SqlText(HauptKAT) & "' AND KAT_UnterKat='" & SqlText(UnterKAT) & "'"
            Else
                sSQL = "UPDATE KAT SET KAT_UnterKat='' WHERE KAT_AdrID=" & ID.ToString & " AND KAT_HauptKat='" & SqlText(HauptKAT) & "' AND KAT_UnterKat='" & SqlText(UnterKAT) & "'"
            End If
            InterfaceDB.ExecuteNonSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)
        End If
    End Sub

    Public Sub DeleteAllCategoriesForAdrID(ID As Int32)
        If ID > 0 Then
            Dim sSQL As String
            sSQL = "DELETE FROM KAT WHERE KAT_AdrID=" & ID.ToString
            InterfaceDB.ExecuteNonSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)
        End If
    End Sub

    Public Function SetHauptKatForAdrID(ID As Int32, HauptKAT As String) As Boolean
        Dim sSQL As String
        ' Inserts without checking for an existing row, so assigning the same main category twice
        ' gives two rows. The result is True in every case.
        sSQL = "INSERT INTO KAT(KAT_AdrID,KAT_HauptKAT) VALUES (" & ID.ToString & ",'" & SqlText(HauptKAT) & "')"
        InterfaceDB.ExecuteNonSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)
        TryInsertHauptKatInAdrVorgabe(HauptKAT)
        Return True
    End Function

    Public Function SetUnterKatForAdrID(ID As Int32, HauptKAT As String, UnterKAT As String) As Boolean
        Dim sSQL As String
        Dim lRows As List(Of Hashtable)
        sSQL = ""
        ' An empty UnterKAT matches a row whose sub category is empty or NULL; otherwise only the
        ' exact pair matches.
        If UnterKAT.Length = 0 Then
            sSQL = "SELECT KAT_ID FROM KAT WHERE KAT_AdrID=" & ID.ToString & " AND KAT_HauptKat='" & SqlText(HauptKAT) & "' AND (KAT_UnterKat='' OR KAT_UnterKat IS NULL)"
        Else
            sSQL = "SELECT KAT_ID FROM KAT WHERE KAT_AdrID=" & ID.ToString & " AND KAT_HauptKat='" & SqlText(HauptKAT) & "' AND KAT_UnterKat='" & SqlText(UnterKAT) & "'"
        End If
        lRows = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)
        ' The first found row is updated by its KAT_ID; otherwise a new row is inserted. Example:
        ' address 7 holding only (A,'') gets a second row (A,x) from
        ' SetUnterKatForAdrID(7,"A","x"), because a non-empty sub category does not match the
        ' blank row.
        If lRows.Count > 0 Then
            sSQL = "UPDATE KAT SET KAT_UnterKat='" & SqlText(UnterKAT) & "' WHERE KAT_ID=" & lRows.Item(0)("KAT_ID").ToString
        Else
            sSQL = "INSERT INTO KAT(KAT_AdrID,KAT_HauptKat,KAT_UnterKat) VALUES(" & ID.ToString & ",'" & SqlText(HauptKAT) & "','" & SqlText(UnterKAT) & "')"
        End If
        InterfaceDB.ExecuteNonSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)
        TryInsertUnterKatInAdrVorgabe(HauptKAT, UnterKAT)
        Return True
    End Function

    ''' <summary>
    ''' Counts only rows of other addresses, so the result is also True when no address uses the
    ''' main category at all.
    ''' </summary>
    Public Function HauptKatIsExclusivelyUsedByAdrID(ID As Int32, HauptKAT As String) As Boolean
        Dim sSQL As String = "SELECT KAT_ID FROM KAT WHERE KAT_AdrID<>" & ID.ToString & " AND KAT_HauptKat='" & SqlText(HauptKAT) & "'"
        Dim lRows As List(Of Hashtable) = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)
        If lRows.Count > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub DeleteHauptKatFromAdrVorgabe(HauptKAT As String)
        If HauptKAT.Length > 0 Then
            ' Removes the main category together with all its sub category rows from the
            ' catalogue.
            Dim sSQL As String = "DELETE FROM Kategorien WHERE HauptKat='" & SqlText(HauptKAT) & "'"
            InterfaceDB.ExecuteNonSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_AdrVorgabe), sSQL)
        End If
    End Sub

    ''' <summary>
    ''' Inserts only when no catalogue row for the main category exists, with any sub category.
    ''' Aktualisierung gets Now as text in the current culture's format.
    ''' </summary>
    Private Sub TryInsertHauptKatInAdrVorgabe(HauptKAT As String)
        Dim sSQL As String = "SELECT ID FROM Kategorien WHERE HauptKat='" & SqlText(HauptKAT) & "'"
        Dim lRows As List(Of Hashtable) = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_AdrVorgabe), sSQL)
        If lRows.Count = 0 Then
            sSQL = "INSERT INTO Kategorien(HauptKat,UnterKat,Aktualisierung) VALUES ('" & SqlText(HauptKAT) & "','','" & Now.ToString & "')"
            InterfaceDB.ExecuteNonSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_AdrVorgabe), sSQL)
        End If
    End Sub

    ''' <summary>
    ''' Checks the exact main and sub category pair, so an existing sub category is not added twice.
    ''' </summary>
    Private Sub TryInsertUnterKatInAdrVorgabe(HauptKAT As String, UnterKAT As String)
        Dim sSQL As String = "SELECT ID FROM Kategorien WHERE HauptKat='" & SqlText(HauptKAT) & "' AND UnterKat='" & SqlText(UnterKAT) & "'"
        Dim lRows As List(Of Hashtable) = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_AdrVorgabe), sSQL)
        If lRows.Count = 0 Then
            sSQL = "INSERT INTO Kategorien(HauptKat,UnterKat,Aktualisierung) VALUES ('" & SqlText(HauptKAT) & "','" & SqlText(UnterKAT) & "','" & Now.ToString & "')"
            InterfaceDB.ExecuteNonSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_AdrVorgabe), sSQL)
        End If
    End Sub


End Class
