''' <summary>Klasse zur Verwaltung von Multi Field Filter</summary>
''' <remarks></remarks>
Friend Class cMFF
	Inherits cFeldFilterBase

	Public Overrides ReadOnly Property SqlFromExpression As String
		Get
			Return CreateSqlFromExpression()
		End Get
	End Property

	''' <summary>Überschreibung des Standardverhaltens -> Bei Hauptkategorienfilter liefert das JOIN der Tabellen Duplikate, daher wird SELECT DISTINCT verwendet</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Protected Overrides ReadOnly Property SelectDistinct As Boolean
		Get
			Return IsSelectDistinctRequired()
		End Get
	End Property

	Public Property FilterText As String
		Get
			Return SqlWhereExpression
		End Get
		Set(value As String)
			dbEntry.Tag = "-Filter;;" & value
		End Set
	End Property

	''' <summary>Erstellt einen MFF, basierend auf einen existierenden DB-Eintrag</summary>
	''' <param name="dbEntry"></param>
	''' <remarks></remarks>
	Public Sub New(ByVal dbEntry As cDbFilterEntry)
		MyBase.New(dbEntry)

	End Sub

	''' <summary>Erstellt einen neuen DB Eintrag vom Typ Mehrfeldfilter und setzt den Filtertext</summary>
	''' <param name="Name"></param>
	''' <param name="FilterText"></param>
	''' <remarks></remarks>
	Public Sub New(ByVal Name As String, ByVal FilterText As String)
		MyBase.New(New cDbFilterEntry(0, 0, Nothing, Nothing, "-Filter;;" & FilterText))

		SetName(Name)
	End Sub

	Private Function CreateSqlFromExpression() As String
		Dim hasKAT As Boolean = False
		Dim hasSB As Boolean = False
		Dim FilterExpressions = cExpressionParser.SplitExpression(SqlWhereExpression)
		If FilterExpressions Is Nothing Then Return String.Empty

		For Each FilterExpression In FilterExpressions
			If FilterExpression(1).StartsWith("KAT_") Then
				hasKAT = True
			ElseIf FilterExpression(1).StartsWith("SB_") Then
				hasSB = True
			End If
		Next

		If hasKAT And hasSB Then
			Return "(ADR INNER JOIN SB ON ADR.ID = SB.SB_AdrID) INNER JOIN KAT ON SB.SB_AdrID = KAT.KAT_AdrID"
		ElseIf hasKAT Then
			Return "ADR INNER JOIN KAT ON ADR.ID = KAT.KAT_AdrID"
		ElseIf hasSB Then
			Return "ADR INNER JOIN SB ON ADR.ID = SB.SB_AdrID"
		Else
			Return "ADR"
		End If
	End Function

	Private Function IsSelectDistinctRequired() As Boolean
		Dim FilterExpressions = cExpressionParser.SplitExpression(SqlWhereExpression)
		If FilterExpressions Is Nothing Then Return False

		If FilterExpressions.FirstOrDefault(Function(x) x(1).ToUpper.Equals("KAT_HAUPTKAT")) IsNot Nothing Then Return True
		Return False
	End Function

End Class
