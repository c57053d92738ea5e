' Doubles each single quote in the text, so that it can sit inside a quoted SQL literal.
Imports System.Text

Public Class Misc
  Public Shared Function SetupSqlQuotes(text As String) As String
    Dim sb As New StringBuilder()
    For Each c As Char In text
      If c = "'"c Then
        sb.Append("''")
      Else
        sb.Append(c)
      End If
    Next
    Return sb.ToString()
  End Function
End Class
