''' <summary>
''' One take-off line of a DA11 file, cut by the layout of the file's header line. Header and lines
''' share their columns: 1-160 the take-off row, 161-173 the ordinal number (the header holds its mask
''' there: runs of 1-5 are the BoQ levels, P the item, I the index), 174-319 the BVBS explanation. The
''' header's columns 320-322 flag the splits 1-3; a line holds their codes in columns 323-342, 343-362
''' and 363-382. Trailing blanks may be missing; a line without an item number is malformed.
''' </summary>
Friend Class DA11Infos
    Public HierNrs As New List(Of String)
    Public PosNr As String = ""
    Public IndexNr As String = ""
    Public Row As String
    Public BVBSExplanation As String
    Public Split1 As String
    Public Split2 As String
    Public Split3 As String
    Public Split1Kat As Boolean
    Public Split2Kat As Boolean
    Public Split3Kat As Boolean

    Public Sub New(sLine As String, sHeaderline As String)
        Dim sMask As String = Mid(sHeaderline, 161, 13)
        Dim sOZ As String = Mid(sLine, 161, 13).PadRight(sMask.Length)
        Dim iStart As Integer = 0
        ' Each run of equal mask characters is one part of the ordinal number.
        For iPos As Integer = 1 To sMask.Length
            If iPos = sMask.Length OrElse sMask(iPos) <> sMask(iStart) Then
                Dim sPart As String = sOZ.Substring(iStart, iPos - iStart).Trim
                Select Case sMask(iStart)
                    Case "1"c, "2"c, "3"c, "4"c, "5"c
                        HierNrs.Add(sPart)
                    Case "P"c
                        PosNr = sPart
                    Case "I"c
                        IndexNr = sPart
                End Select
                iStart = iPos
            End If
        Next
        If PosNr = "" Then Throw New FormatException("DA11 line without item number: " & sLine)
        ' Items outside any BoQ level stay on the root.
        If HierNrs.Count = 0 Then HierNrs.Add("")

        Row = Mid(sLine, 1, 160).TrimEnd
        BVBSExplanation = Mid(sLine, 174, 146).Trim
        Dim sSplit As String = Mid(sHeaderline, 320, 3).PadRight(3)
        Split1Kat = sSplit(0) = "1"c
        Split2Kat = sSplit(1) = "1"c
        Split3Kat = sSplit(2) = "1"c
        Split1 = Mid(sLine, 323, 20).Trim
        Split2 = Mid(sLine, 343, 20).Trim
        Split3 = Mid(sLine, 363, 20).Trim
    End Sub
End Class
