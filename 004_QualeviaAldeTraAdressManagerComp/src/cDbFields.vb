''' <summary>Klasse zur Verwaltung der Datenbankfelder</summary>
Friend Class cDbFields

	''' <summary>
	''' Field names of the address data; names starting with SB_ or KAT_ get their own table prefix
	''' in GetFieldNameWithTblPrefix.
	''' </summary>
	Private Shared arrFields As String() = {"Ansprechpartner", "Bank", "Bankeinzug", "Bezeichnung", "BLZ",
											"Briefanrede", "GebDat", "Hinweis", "Internet", "KAT_HauptKat", "KAT_UnterKat", "Konto",
											"Name1", "Name2", "Ort", "PLZ", "SB_Abteilung", "SB_BriefAnrede", "SB_Email", "SB_GebDat",
											"SB_Hinweis", "SB_Internet", "SB_Mobil", "SB_Name", "SB_Ort", "SB_PLZ", "SB_Postfach",
											"SB_Strasse", "SB_Telefax", "SB_Telefon1", "SB_Telefon2", "SB_Titel", "SKZ1", "SKZ2", "SKZ3",
											"SKZ4", "Strasse", "Suchname", "IBAN", "BIC"}

	''' <summary>
	''' Returns the shared array itself, so a change made by a caller affects every later reader.
	''' </summary>
	Public Shared ReadOnly Property DbFields() As String()
		Get
			Return arrFields
		End Get
	End Property

	''' <summary>Gibt den Namen des Feldes inkl. Tabellen Prefix zurück</summary>
	''' <param name="FieldName"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetFieldNameWithTblPrefix(ByVal FieldName As String) As String
		' The prefix is chosen from the start of the name: SB_Ort gives SB.SB_Ort, KAT_HauptKat
		' gives KAT.KAT_HauptKat, and Name1 falls back to ADR.Name1.
		If FieldName.StartsWith("SB_") Then
			Return "SB." & FieldName
		ElseIf FieldName.StartsWith("KAT_") Then
			Return "KAT." & FieldName
		Else
			Return "ADR." & FieldName
		End If
	End Function
End Class
