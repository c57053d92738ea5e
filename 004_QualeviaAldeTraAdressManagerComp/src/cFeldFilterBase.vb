''' <summary>Basis-Filter für die Arbeit mit Datenbankfeldern</summary>
''' <remarks>Feldfilter besitzen einen leeren Key und ein Tag der Form "-Filter;...;..."</remarks>
Friend MustInherit Class cFeldFilterBase
	Inherits cFilterBase

	Private _dbEntry As cDbFilterEntry

	''' <summary>Name/Bezeichnung des Filters (Text des DB-Eintrags).</summary><returns></returns><remarks></remarks>
	Overrides ReadOnly Property Name As String
		Get
			Return dbEntry.Text
		End Get
	End Property

	''' <summary>SQL WHERE Ausdruck des Filters. Wird aus dem Tag des DB-Eintrags gebildet. Hat das Tag weniger als drei Teile, wird String.Empty zurückgegeben.
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Overrides ReadOnly Property SqlWhereExpression As String
		Get
			Return GetSqlWhereExpression()
		End Get
	End Property

	''' <summary>Der DB Eintrag des Filters</summary><returns></returns><remarks></remarks>
	Public ReadOnly Property dbEntry As cDbFilterEntry
		Get
			Return _dbEntry
		End Get
	End Property

	'Konstruktor
	Public Sub New(ByVal dbEntry As cDbFilterEntry)
		_dbEntry = dbEntry
	End Sub

	'READ
	''' <summary>Gibt den Knoten 2 aus dem Tag zurück. Dies ist der Filtertext bzw. das SQL WHERE.</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GetSqlWhereExpression() As String
		Dim strFilter = dbEntry.Tag.Split(New Char() {CChar(";")}, 3)
		If strFilter.Length > 2 Then
			Return strFilter(2)
		Else
			Return String.Empty
		End If
	End Function

	'UPDATE
	''' <summary>Setzt den Namen des Filters (Text des DB-Eintrags)</summary>
	''' <param name="Name"></param>
	''' <remarks></remarks>
	Public Sub SetName(ByVal Name As String)
		dbEntry.Text = Name
	End Sub

	Public Overrides Function Equals(obj As Object) As Boolean
		If obj Is Nothing Then Return False
		If Not Me.GetType().Equals(obj.GetType()) Then Return False

		Dim other = CType(obj, cFeldFilterBase)
		Return dbEntry.Equals(other.dbEntry)
	End Function

	Public Shared Function TryCreateFilter(ByVal dbEntry As cDbFilterEntry) As cFeldFilterBase
		If (String.IsNullOrEmpty(dbEntry.Key) And dbEntry.Tag.StartsWith("-Filter")) Then
			Dim strFilter = dbEntry.Tag.Split(CChar(";"))
			If strFilter.Length > 2 Then
				If String.IsNullOrEmpty(strFilter(1)) Then 'MFF
					Return New cMFF(dbEntry)
				Else 'SFF
					Return New cSFF(dbEntry)
				End If
			Else
				Return Nothing
			End If
		Else
			Return Nothing
		End If
	End Function
End Class
