''' <summary>Klasse zur Verwaltung von Simplified Field Filters</summary>
Friend Class cSFF
	Inherits cFeldFilterBase
	Implements ICloneable

	Public ReadOnly Overrides Property SqlFromExpression As String
		Get
			Return CreateSqlFromExpression()
		End Get
	End Property

	''' <summary>Gibt das zu filternde DB Feld zurück. Wenn das Tag ungültig ist, wird ein leerer String zurückgegeben.</summary>
	''' <value><see cref="cDbFields.GetFieldNameWithTblPrefix"/></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property FilterFeld As String
		Get
			Return GetFilterFeld()
		End Get
		Set(ByVal Feld As String)
			SetFilterFeld(Feld)
		End Set
	End Property

	''' <summary>Gibt die Feldbezeichnung ohne den Tabellen Prefix zurück. Z.B. Name1. Wenn das Tag ungültig ist, wird ein leerer String zurückgegeben.</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property FilterFeldOhneTblPrefix As String
		Get
			Return GetFilterFeldOhneTblPrefix()
		End Get
		Set(ByVal Feld As String)
			SetFilterFeldOhneTblPrefix(Feld)
		End Set
	End Property

	''' <summary>Gibt den DB-Operator des Filters zurück -> z.B.: =, LIKE</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property FilterOperator As String
		Get
			Return GetFilterOperator()
		End Get
		Set(ByVal NewOperator As String)
			SetFilterOperator(NewOperator)
		End Set
	End Property

	Public Property FilterPattern As String
		Get
			Return GetFilterPattern()
		End Get
		Set(ByVal pattern As String)
			SetFilterPattern(pattern)
		End Set
	End Property

	Sub New(ByVal dbEntry As cDbFilterEntry)
		MyBase.New(dbEntry)
	End Sub

	Sub New()
		MyBase.New(New cDbFilterEntry(0, 0, String.Empty, String.Empty, "-Filter;10; LIKE ''"))
	End Sub

	Private Function CreateSqlFromExpression() As String
		Dim filterField = FilterFeld

		If filterField.StartsWith("SB.") Then
			Return "ADR INNER JOIN SB ON ADR.ID = SB.SB_AdrID"
		ElseIf filterField.StartsWith("KAT.") Then
			Return "ADR INNER JOIN KAT ON ADR.ID = KAT.KAT_AdrID"
		Else
			Return "ADR"
		End If
	End Function

	'READ
	''' <summary>Knoten 2 - Text -> Filterfeld</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GetFilterFeld() As String
		Return SqlWhereExpression.Split({" "c}, 2)(0)
	End Function

	'READ, UPDATE
	''' <summary>Knoten 2 - Text -> Filterfeld ohne SB., KAT. und ADR. Prefix</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GetFilterFeldOhneTblPrefix() As String
		Dim field = FilterFeld
		If field.StartsWith("ADR.") Or field.StartsWith("KAT.") Then
			field = field.Remove(0, 4)
		ElseIf field.StartsWith("SB.") Then
			field = field.Remove(0, 3)
		End If

		Return field
	End Function

	'UPDATE
	''' <summary>Setzt Knoten 2 - Text</summary>
	''' <param name="Feld"></param>
	''' <remarks></remarks>
	Private Sub SetFilterFeld(ByVal Feld As String)
		dbEntry.Tag = "-Filter;10;" & Feld & " " & FilterOperator & " " & QuotePattern(FilterPattern)
	End Sub

	'UPDATE
	''' <summary>Knoten 2 - Text -> Filterfeld ohne Tabellen Prefix</summary>
	''' <param name="Feld"></param>
	''' <remarks></remarks>
	Private Sub SetFilterFeldOhneTblPrefix(ByVal Feld As String)
		FilterFeld = cDbFields.GetFieldNameWithTblPrefix(Feld)
	End Sub

	'READ
	''' <summary>Knoten 2 -> Text -> Operator</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GetFilterOperator() As String
		Return SqlWhereExpression.Split({" "c}, 3)(1)
	End Function

	'UPDATE
	''' <summary>Knoten 2 - Text -> Operator</summary>
	''' <param name="sOperator"></param>
	''' <remarks></remarks>
	Private Sub SetFilterOperator(ByVal sOperator As String)
		dbEntry.Tag = "-Filter;10;" & FilterFeld & " " & sOperator & " " & QuotePattern(FilterPattern)
	End Sub

	'READ
	''' <summary>Knoten 2 - Text -> Muster</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GetFilterPattern() As String
		Dim FilterMuster = SqlWhereExpression.Split({" "c}, 3)(2)
		FilterMuster = FilterMuster.Remove(0, 1)
		FilterMuster = FilterMuster.Remove(FilterMuster.Length - 1, 1) 'Letztes '-Zeichen löschen
		Return FilterMuster.Replace("''", "'")
	End Function

	''' <summary>Setzt das Muster als SQL-Zeichenkettenliteral in Hochkommas, enthaltene Hochkommas werden verdoppelt</summary>
	Private Shared Function QuotePattern(ByVal pattern As String) As String
		If pattern Is Nothing Then pattern = String.Empty
		Return "'" & pattern.Replace("'", "''") & "'"
	End Function

	'UPDATE
	''' <summary>Setzt Knoten 2 -> Text -> Muster</summary>
	''' <param name="pattern"></param>
	''' <remarks></remarks>
	Private Sub SetFilterPattern(ByVal pattern As String)
		dbEntry.Tag = "-Filter;10;" & FilterFeld & " " & FilterOperator & " " & QuotePattern(pattern)
	End Sub

	Private Function _Clone() As Object Implements ICloneable.Clone
		Return New cSFF(dbEntry.Clone())
	End Function

	Public Shadows Function Clone() As cSFF
		Return CType(_Clone(), cSFF)
	End Function

End Class
