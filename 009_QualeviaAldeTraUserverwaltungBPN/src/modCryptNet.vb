Module modCryptNet

    Public Function Crypt(ByVal sText As String) As String

        ' Function: modCrypt      Abt. BP-M
        '
        ' Usage:                          Var = Crypt(Text)
        '                     Input:  Text    (String)
        '                     Output: Var     (String)
        '
        ' Def Glob:             --
        ' Def Mod:              Private Function Hash(a As String) As String

        ' Teilhash
        Crypt = Hash(ModBpIniNET.Left(sText, Len(sText) \ 2)) & Hash(ModBpIniNET.Right(sText, Len(sText) \ 2))

    End Function

    Private Function Hash(A As String) As String

        Dim ASC_IX As Integer
        Dim HashLong As Integer
        Dim Alpha As String

        For ASC_IX = 1 To Len(A)
            HashLong = HashLong + Asc(Mid(A, ASC_IX, 1))
            HashLong = ((HashLong * 1717 + 1717)) Mod 1048576
        Next

        For ASC_IX = 1 To 7
            HashLong = ((HashLong * 997 + 997)) Mod 1048576
        Next

        Alpha = ModBpIniNET.Right("0000" + Hex(HashLong), 4)

        For ASC_IX = 1 To Len(A)
            HashLong = HashLong + Asc(Mid(A, ASC_IX, 1))
            HashLong = ((HashLong * 997 + 997)) Mod 1048576
        Next

        For ASC_IX = 1 To 7
            HashLong = ((HashLong * 1717 + 1717)) Mod 1048576
        Next

        Hash = Alpha & ModBpIniNET.Right("0000" + Hex(HashLong), 4)

    End Function

End Module
