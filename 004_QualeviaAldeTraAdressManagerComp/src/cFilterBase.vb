Imports System.Text

''' <summary>Basis-Filter für die Arbeit mit Datenbankfeldern - Custom Filter, SFF</summary>
''' <remarks></remarks>
Public MustInherit Class cFilterBase

	''' <summary>Name/Bezeichnung des Filters.</summary><returns></returns><remarks></remarks>
	Public MustOverride ReadOnly Property Name As String

	''' <summary>SQL WHERE Ausdruck des Filters.
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public MustOverride ReadOnly Property SqlWhereExpression As String

	''' <summary>Benötigt für die Anlage einer Select Anfrage</summary>
	''' <remarks></remarks>
	Public MustOverride ReadOnly Property SqlFromExpression As String

	''' <summary>Gibt an, ob eine SQL Select Distinct Anfrage notwendig ist, um Duplikate zu verhindern - so wie bei der Filterung nach HPT Kategorien</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Protected Overridable ReadOnly Property SelectDistinct As Boolean
		Get
			Return False 'Standardmäßig wird keine SQL Select Distinct Anfrage benötigt
		End Get
	End Property

	''' <summary>Erstellt eine SELECT SQL-Anweisung unter Verwendung der übergebenen Felder, des SQLFrom- und des SQLWhere-Abschnitts.</summary>
	''' <param name="Fields">Die Namen der DB-Felder, die eingesetzt werden sollen</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function CreateSelectSQL(ByVal fields As String()) As String
		Dim sqlSelect As New StringBuilder

		sqlSelect.Append("SELECT ")

		If SelectDistinct Then
			sqlSelect.Append("DISTINCT ")
		End If

		For Each field In fields
			sqlSelect.Append("[")
			sqlSelect.Append(field)
			sqlSelect.Append("],")
		Next
		'letztes Komma entfernen
		sqlSelect.Remove(sqlSelect.Length - 1, 1)

		'FROM <?>
		sqlSelect.Append(" FROM ")
		sqlSelect.Append(SqlFromExpression)

		'WHERE
		sqlSelect.Append(" WHERE ")
		sqlSelect.Append(SqlWhereExpression.Replace("*"c, "%"c))

		Return sqlSelect.ToString
	End Function
End Class
