Imports System.Text
Imports Qualevia.AldeTra.AdressManager.Common

''' <summary>Wrapper-Klasse, die die konkrete IDatabase Implementierung kapselt. Dient zum Zugriff auf Datenbanktabellen und Datenfelder</summary>
Friend Class cDbLogic

	Private Shared inst As cDbLogic
	Private _InterfaceDB As IDatabase

	''' <summary>Singleton des Database Wrappers cDbLogic. InterfaceDB muss auf das DB-Objekt der Hauptklasse gesetzt werden</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared ReadOnly Property dbLogic As cDbLogic
		Get
			If inst Is Nothing Then inst = New cDbLogic
			Return inst
		End Get
	End Property

	''' <summary>Schnittstelle zur Datenbank -> Implementationsunabhängige Zugriffe</summary>
	''' <remarks></remarks>
	Public Property InterfaceDB As IDatabase
		Get
			Return _InterfaceDB
		End Get
		Set(Value As IDatabase)
			_InterfaceDB = Value
		End Set
	End Property

	Protected Sub New()
	End Sub

	''' <summary>Gibt alle Treeeinträge/Knoten anhand von ID, ParentID, Key, Text und Tag zurück</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function DbGetFilterEntries() As IList(Of cDbFilterEntry)
		StartStopWatch3() 'Testausgabe

		Dim sSQL As String = "SELECT [ID],[ParentID],[Key],[Text],[Tag] FROM [Tree_Filter]"

		Dim queryResult = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)

		Dim entries As New List(Of cDbFilterEntry)
		For Each entry In queryResult
			entries.Add(New cDbFilterEntry(CInt(entry("ID")), CInt(entry("PARENTID")), entry("KEY").ToString, entry("TEXT").ToString, entry("TAG").ToString))
		Next

		ProgDebugOut("__________________AdrFilt cDbLogic Function DbGetFilterEntries() -> DbGetFilterEntries Liste schreiben: " & GetStringOfDuration(EndStopWatch3, "msec"), False)

		Return entries
	End Function

	''' <summary>Liefert die Anzahl an Einträgen des über filter erzeugten Filterausdrucks zurück</summary>
	''' <param name="filter"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function DbGetFilterResultCount(ByVal filter As cFilterBase) As Integer
		Dim sSql = "SELECT COUNT(ADR.ID) AS Anzahl FROM(" & filter.CreateSelectSQL({"ADR.ID"}) & ")"
		Return CInt(InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSql)(0)("ANZAHL"))
	End Function

	''' <summary>Fügt einen neuen Filtereintrag in die Datenbank ein und setzt die für anschließende Aktionen benötigte DB-ID</summary>
	''' <param name="dbEntry"></param>
	''' <remarks></remarks>
	Public Function DbInsertFilterEntry(ByVal dbEntry As cDbFilterEntry) As Boolean
		Dim bReturn As Boolean = True
		Dim sImage As String = String.Empty 'Image für Tree/ImageList
		If dbEntry.Tag.StartsWith("-Filter") Then
			sImage = "FILTER.FILTER"
		ElseIf dbEntry.Tag.StartsWith("-Field") Then
			sImage = "FILTER.FIELD"
		End If

		Dim sSQL As String = "INSERT INTO Tree_Filter([ParentID],[Text],[Tag],[Image]) VALUES (" & dbEntry.ParentID.ToString & ",""" & Replace(dbEntry.Text, """", """""") & """,""" & Replace(dbEntry.Tag, """", """""") & """,""" & sImage & """)"
		Try
			InterfaceDB.ExecuteNonSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)
			sSQL = "SELECT MAX(ID) AS MAXID FROM Tree_Filter"
			dbEntry.ID = CInt(InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)(0)("MAXID"))
		Catch ex As Exception
			bReturn = False
		End Try
		Return bReturn
	End Function

	''' <summary>Aktualisiert ParentID, Text und Tag des Eintrags</summary>
	''' <param name="dbEntry"></param>
	''' <remarks></remarks>
	Public Function DbUpdateFilterEntry(ByVal dbEntry As cDbFilterEntry) As Boolean
		Dim bReturn As Boolean = True
		Dim sSQL As String = "UPDATE Tree_Filter SET [ParentID]=" & dbEntry.ParentID.ToString & ",[Text]=""" & Replace(dbEntry.Text, """", """""") & """,[Tag]=""" & Replace(dbEntry.Tag, """", """""") & """ WHERE [ID]=" & dbEntry.ID.ToString
		Try
			InterfaceDB.ExecuteNonSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)
		Catch ex As Exception
			bReturn = False
		End Try

		Return bReturn
	End Function

	Public Sub DbDeleteFilterEntries(ByVal dbEntries As IList(Of cDbFilterEntry), Optional ByVal sSQL As String = "")
		Dim i As Integer = 0 'Anzahl an zu löschenden Einträgen
		Dim sbSQL As New StringBuilder

		If Not sSQL = "" Then
			sbSQL.Append(sSQL)
		Else
			sbSQL.Append("DELETE FROM Tree_Filter WHERE ID IN(")

			For Each dbEntry In dbEntries
				If dbEntry.ID > 0 Then
					sbSQL.Append(dbEntry.ID)
					sbSQL.Append(",")
					i += 1
				End If
			Next

			sbSQL.Remove(sbSQL.Length - 1, 1)
			sbSQL.Append(")")
		End If

		If Not sSQL = "" Or i > 0 Then InterfaceDB.ExecuteNonSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sbSQL.ToString)
	End Sub

	Public Sub DbDeleteFilterEntries(ByVal dbEntry As cDbFilterEntry)
		DbDeleteFilterEntries(New List(Of cDbFilterEntry) From {dbEntry})
	End Sub

	''' <summary>Gibt ein Array aus allen vorkommenden einzigartigen DB-Feldwerten zurück (AS_Gewerk, KAT_Hauptkategorie, KAT_Unterkategorie)</summary>
	''' <param name="Feld"></param>
	''' <returns></returns>
	''' <remarks>String-Array zum Füllen der Dropdowns für die Selektion von Gewerken und Kategorien</remarks>
	Public Function DbGetValues(ByVal Feld As String) As String()
		Dim sTable As String
		If Feld.StartsWith("SB_") Then
			sTable = "SB"
		ElseIf Feld.StartsWith("KAT_") Then
			sTable = "KAT"
		Else
			sTable = "ADR"
		End If

		Dim sSQL = "SELECT DISTINCT " & Feld & " FROM " & sTable & " WHERE (" & Feld & " IS NOT NULL) AND (" & Feld & " <> '') ORDER BY " & Feld
		Dim queryResult = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)

		Dim listofStrings(queryResult.Count - 1) As String
		For i = 0 To queryResult.Count - 1
			listofStrings(i) = queryResult(i)(Feld.ToUpper).ToString
		Next

		Return listofStrings
	End Function

	''' <summary>Gibt alle vorkommenden Kombinationen aus Haupt- und Unterkategorie zurück</summary>
	Public Function GetKategorien() As IList(Of cKAT)
		StartStopWatch4() 'Testausgabe

		Dim sSQL As String = "SELECT DISTINCT KAT_HauptKat,KAT_UnterKat FROM KAT"

		Dim queryResult = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)

		Dim Ret As New List(Of cKAT)

		ProgDebugOut("________________AdrFilt cDbLogic Function GetKategorien -> Query Aufbau: " & GetStringOfDuration(EndStopWatch4, "msec"), False)
		StartStopWatch4() 'Testausgabe

		For Each result In queryResult
			Ret.Add(New cKAT(result("KAT_HAUPTKAT").ToString, result("KAT_UNTERKAT").ToString))
		Next

		ProgDebugOut("________________AdrFilt cDbLogic Function GetKategorien -> HauptKAT und UnterKAT Aufbau: " & GetStringOfDuration(EndStopWatch4, "msec"), False)

		Return Ret
	End Function

	''' <summary>Gibt alle gesetzten Gewerknamen zurück</summary>
	Public Function GetAS_GewerkNamen() As IList(Of cAS_ADR)

		Dim sSQL As String = "SELECT DISTINCT ASGEWERK FROM ADR"

		Dim queryResult = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN), sSQL)

		Dim Ret As New List(Of cAS_ADR)

		For Each result In queryResult
			If ((result("ASGEWERK") IsNot Nothing) AndAlso (Not IsDBNull(result("ASGEWERK"))) AndAlso Not (CStr(result("ASGEWERK")).Trim.ToString = "")) Then
				Ret.Add(New cAS_ADR(result("ASGEWERK").ToString))
			End If
		Next

		Return Ret
	End Function

	''' <summary>Liste mit Aufträgen</summary>
	''' <returns> Gibt Liste mit ProNr, ProBez und ID aus Datenbank zurück </returns>
	Public Function GetAuftragnehmer() As IList(Of cProNr_ProBez)

		Dim sSQL As String = "SELECT DISTINCT Projekt.ProNr, Projekt.ProBez, Projekt.ID FROM Projekt inner join ProjAdr on Projekt.ID = ProjAdr.ProjId where ProjAdr.LVID > 0"
		Dim queryResult = InterfaceDB.ExecuteSelectSQL(DbPath.GetDbPath(DbPath.DatabaseEnum.DB_Projekt), sSQL)

		Dim Ret As New List(Of cProNr_ProBez)

		For Each result In queryResult

			If ((result("PRONR") IsNot Nothing) AndAlso (Not IsDBNull(result("PRONR"))) AndAlso
			  Not (CStr(result("PRONR")).Trim.ToString = "")) Then Ret.Add(New cProNr_ProBez(result("PRONR").ToString, result("PROBEZ").ToString, result("ID").ToString))
		Next
		Return Ret

	End Function

End Class
