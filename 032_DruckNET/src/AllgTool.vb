''' <summary>
''' Provides two string helpers: GetCommandOhnePRG returns the trimmed command line without a
''' leading PRG: marker, and Zaehle counts occurrences of one text in another.
''' </summary>
Module AllgTool

    Public Function GetCommandOhnePRG() As String
        dim strCommand as String = command()

        ' The prefix test ignores case; Mid from position 5 drops the four marker characters.
        if UCase(Left(strCommand, 4))="PRG:" Then
            strCommand=Trim(Mid(strCommand,5))                      ' Kein Freistellen des Wertes PRG: 
            Ersetz(strCommand, "DATA:", "", vbTextCompare)          ' Entferne DATA: falls eingefügt
            Ersetz(strCommand, "data:", "", vbTextCompare)
        End If
        GetCommandOhnePRG=Trim(strCommand)                          ' Nicht ohne Grund darf trim nicht wieder eliminiert werden
    End Function

    Function Zaehle(ByRef VarText$, ByRef Suchtext$) As Integer
        Dim VarTextTemp As String = ""

        On Error Resume Next

        If Suchtext = "" Then
            Zaehle = 0
            Exit Function
        End If

        If IsDBNull(VarText) = False Then
            VarTextTemp = VarText
        End If

        Dim nPosition As Integer
        Dim Anzahl As Integer

        nPosition = InStr(1, VarTextTemp, Suchtext)
        ' Each search restarts just past the previous match, so matches never overlap: "aaaa"
        ' searched for "aa" finds positions 1 and 3 and returns 2.
        While nPosition > 0
            Anzahl = Anzahl + 1
            nPosition = InStr(nPosition + Len(Suchtext), VarTextTemp, Suchtext)
        End While

        Zaehle = Anzahl
    End Function

End Module
