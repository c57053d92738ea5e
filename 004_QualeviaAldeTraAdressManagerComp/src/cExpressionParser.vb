''' <summary>
''' Breaks a filter expression text into a list of clauses, each a six-element array: opening
''' brackets, field name without table prefix, operator in German, unquoted value, closing brackets
''' and the joining operator, which is empty on the last clause. Every helper takes the remaining
''' text by reference and cuts off what it read, so SplitExpression must call them in this order.
''' </summary>
Friend Class cExpressionParser

	Public Sub New()
	End Sub

	Private Shared Sub RemoveLeadingSpaces(ByRef expr As String)
		Dim offset = 0
		While expr(offset) = " "c
			offset += 1
		End While

		expr = expr.Substring(offset)
	End Sub

	Private Shared Function ParseOpenBrackets(ByRef expr As String) As String
		Dim offset = 0
		Dim result = String.Empty
		While True
			If expr(offset) = "("c Then
				result &= "("
				offset += 1
			ElseIf expr(offset) = " "c Then
				offset += 1
			Else : Exit While
			End If
		End While

		expr = expr.Substring(offset)
		Return result
	End Function

	Private Shared Function ParseUntilSpace(ByRef expr As String) As String
		Dim offset = 0
		RemoveLeadingSpaces(expr)

		While Not expr(offset) = " "c
			offset += 1
		End While

		Dim result = expr.Substring(0, offset)
		expr = expr.Substring(offset)

		Return result
	End Function

	Private Shared Function ParseFeldName(ByRef expr As String) As String
		Dim feldName = ParseUntilSpace(expr)

		Dim table = feldName.Split({"."c}, 2)(0)
		If table = "ADR" Or table = "KAT" Then
			' ADR. and KAT. are four characters and SB. is three, so for example ADR.Name1 becomes
			' Name1 and SB.SB_Ort becomes SB_Ort.
			Return feldName.Remove(0, 4)
		ElseIf table = "SB" Then
			Return feldName.Remove(0, 3)
		Else
			Return feldName
		End If
	End Function

	Private Shared Function ParseOperator(ByRef expr As String) As String
		Dim result = ParseUntilSpace(expr)

		Select Case result
			Case "LIKE" : Return "WIE"
			Case "AND" : Return "UND"
			Case "OR" : Return "ODER"
			' NOT also consumes the following token, so NOT LIKE yields NICHT WIE.
			Case "NOT" : Return "NICHT " & ParseOperator(expr)
		End Select

		Return result
	End Function

	Private Shared Function ParseValue(ByRef expr As String) As String
		RemoveLeadingSpaces(expr)

		If Not expr(0) = "'"c Then
			Return Nothing
		End If

		Dim offset = 1
		While Not expr(offset) = "'"c
			offset += 1
		End While

		Dim result = expr.Substring(1, offset - 1)
		expr = expr.Substring(offset + 1)

		Return result
	End Function

	Private Shared Function ParseClosedBrackets(ByRef expr As String) As String
		Dim offset = 0
		Dim result = String.Empty

		While True
			If offset >= expr.Length Then
				' Reaching the end sets expr to Nothing, which SplitExpression uses as its signal
				' to stop.
				expr = Nothing
				Return result
			ElseIf expr(offset) = ")"c Then
				result &= ")"
				offset += 1
			ElseIf expr(offset) = " "c Then
				offset += 1
			Else : Exit While
			End If
		End While

		expr = expr.Substring(offset)
		Return result
	End Function

	Public Shared Function SplitExpression(ByVal expr As String) As List(Of String())
		Dim result As New List(Of String())
		Try
			Dim elem As List(Of String)
			While True
				elem = New List(Of String)

				elem.Add(ParseOpenBrackets(expr))
				elem.Add(ParseFeldName(expr))
				elem.Add(ParseOperator(expr))
				elem.Add(ParseValue(expr))
				elem.Add(ParseClosedBrackets(expr))

				If expr Is Nothing Then Exit While

				elem.Add(ParseOperator(expr))
				result.Add(elem.ToArray())
			End While

			' The last clause gets an empty joining operator, so every array has six entries.
			elem.Add(String.Empty)
			result.Add(elem.ToArray())
		Catch ex As Exception
			Return Nothing
		End Try

		Return result
	End Function

End Class
