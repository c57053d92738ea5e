''' <summary>
''' Converts a fixed-column text file into a differently laid-out fixed-column output file.
''' ReadFromStlk parses each input line into an STLKLine and keeps it in stlklines. It then runs
''' four passes over those records that fill in numbers, AE values, heading chunks and free-text
''' markers. CreateStlbFromStlk formats the kept records into sequence-numbered lines in stlblines
''' and writes them to a new file, so it must run after ReadFromStlk. Both public routines report
''' failures with a message box and return False.
''' </summary>
Public Class STLK

    ''' <summary>
    ''' Parsed input records in file order, 1-based like every Collection; only ever added to, so a
    ''' second read on the same instance appends to the first.
    ''' </summary>
    Private stlklines As New Collection
    ''' <summary>
    ''' Output lines built by CreateStlbFromStlk; never cleared either.
    ''' </summary>
    Private stlblines As New Collection

    Public Function CreateStlbFromStlk(ByVal filename As String, ByVal newpath As String) As Boolean
        Dim i As Integer
        Dim tmp As String
        ' i is the running output line number, printed as five digits at the end of every line,
        ' continuation and closing lines included.
        i = 0
        For Each stlkline As STLKLine In stlklines
            Try
                ' SA1 and SA2 are strings converted for these comparisons. Records with SA1 above
                ' 0 other than 4 and SA2 not 2 or 3 are formatted, SA1 = 4 emits the closing pair,
                ' and all others are dropped.
                If stlkline.SA1 > 0 And stlkline.SA2 <> 2 And stlkline.SA2 <> 3 And stlkline.SA1 <> 4 Then
                    If i = 0 Then
                        ' Only the first emitted line gets the date with slashes removed in place
                        ' of AE.
                        stlkline.AE = Replace(stlkline.Datum, "/", "")
                    End If
                    ' KT longer than 18 means UpdateUeberschriften appended "@@@"-separated
                    ' chunks; each chunk after the first goes on its own line, with LB and 75
                    ' spaces so it lines up with the KT column.
                    If Len(stlkline.KT) > 18 Then
                        Dim tmpArr As String()
                        tmpArr = Split(stlkline.KT, "@@@")
                        ' Layout: LB, STLBNum padded to 11, AE, LT, TE, a space, KT, four spaces,
                        ' sequence. An STLBNum longer than 11 makes Space throw, which ends the
                        ' run with False before anything is written.
                        tmp = stlkline.LB & stlkline.STLBNum & Space(11 - Len(stlkline.STLBNum)) & stlkline.AE & stlkline.LT & stlkline.TE & " " & tmpArr(0) & "    " & Format(i, "00000")
                        i = i + 1
                        stlblines.Add(tmp)
                        For j As Integer = 1 To tmpArr.Length - 1
                            tmp = stlkline.LB & "                                                                           " & tmpArr(j) & "    " & Format(i, "00000")
                            i = i + 1
                            stlblines.Add(tmp)
                        Next
                    Else
                        tmp = stlkline.LB & stlkline.STLBNum & Space(11 - Len(stlkline.STLBNum)) & stlkline.AE & stlkline.LT & stlkline.TE & " " & stlkline.KT & "    " & Format(i, "00000")
                        i = i + 1
                        stlblines.Add(tmp)
                    End If
                ElseIf stlkline.SA1 = 4 Then
                    ' Count - 1 is the next-to-last record; its LB prefixes two identical lines of
                    ' eleven nines followed by blanks.
                    tmp = stlklines(stlklines.Count - 1).LB + "99999999999                                                                                      " + Format(i, "00000")
                    i = i + 1
                    stlblines.Add(tmp)
                    tmp = stlklines(stlklines.Count - 1).LB + "99999999999                                                                                      " + Format(i, "00000")
                    i = i + 1
                    stlblines.Add(tmp)
                End If
            Catch ex As Exception
                MsgBox("Fehler bei erzeugen des STLB-Files von " & filename)
                Return False
            End Try
        Next

        Try
            ' Example: "lb0815.txt" becomes newpath\STB0815.txt, matched case-insensitively;
            ' "x.txt" becomes newpath\STB_x.txt.
            If UCase(Microsoft.VisualBasic.Left(System.IO.Path.GetFileName(filename), 2)) = "LB" Then
                filename = newpath & "\STB" & Mid(System.IO.Path.GetFileName(filename), 3)
            Else
                filename = newpath & "\STB_" & System.IO.Path.GetFileName(filename)
            End If
            ' Overwrites any existing file, using code page 1252 like the reader.
            Using writer As New System.IO.StreamWriter(filename, False, System.Text.Encoding.GetEncoding(1252))
                For Each tmp In stlblines
                    writer.WriteLine(tmp)
                Next
                writer.Close()
            End Using
        Catch ex As Exception
            MsgBox("Fehler bei schreiben des STLB-Files " & filename)
            Return False
        End Try
        Return True

    End Function
    ''' <summary>
    ''' After a record whose KT reads "... Freitext ...", each record with "..." in LT gets it
    ''' replaced by "&amp;$&amp;" and a TE of level digit plus counter. This continues until the
    ''' next record with a non-blank STLBNum.
    ''' </summary>
    Private Sub UpdateFreitext()
        Dim index1 As Integer = 1
        Dim index2 As Integer = 1
        Dim bStart As Boolean = False

        For Each stlkline As STLKLine In stlklines
            If Trim(stlkline.STLBNum) <> "" Then
                bStart = False
                ' Level comes from the leading spaces that UpdateStlbNums put in STLBNum: 0–2
                ' gives 1, 3–4 gives 2, 5–6 gives 3, 7–8 gives 4, more gives 5. For example, "
                ' 12" has 3 spaces and gets level 2.
                Dim l As Integer = Len(stlkline.STLBNum) - Len(LTrim(stlkline.STLBNum))
                Dim i As Integer
                If l < 3 Then
                    i = 1
                ElseIf l < 5 Then
                    i = 2
                ElseIf l < 7 Then
                    i = 3
                ElseIf l < 9 Then
                    i = 4
                Else
                    i = 5
                End If
                ' The counter restarts only when the level changes, so it keeps counting across
                ' free-text blocks at the same level.
                If i <> index1 Then
                    index2 = 1
                End If
                index1 = i

            End If

            If Trim(stlkline.KT) = "... Freitext ..." Then
                bStart = True
            End If

            If InStr(stlkline.LT, "...") > 0 And bStart Then
                stlkline.LT = Replace(stlkline.LT, "...", "&$&")
                ' Example: at level 2 the third marked line gets "23"; from the tenth on, TE is
                ' three characters.
                stlkline.TE = CStr(index1) & CStr(index2)
                index2 += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' An SA2 = 4 record takes the GT of the nearest preceding SA2 = 3 record, once only; an SA2 =
    ''' 5 record builds an indented number from FT.
    ''' </summary>
    Private Sub UpdateStlbNums()
        Dim tmp As String = ""


        For Each stlkline As STLKLine In stlklines
            If stlkline.SA1 > 0 And stlkline.SA2 = 3 Then
                tmp = stlkline.GT
            End If

            If stlkline.SA1 > 0 And stlkline.SA2 = 4 And tmp > "" Then
                stlkline.STLBNum = tmp
                tmp = ""
            End If

            If stlkline.SA1 > 0 And stlkline.SA2 = 5 Then
                Dim checker As Char() = stlkline.FT
                Dim nums As String = ""
                ' FT needs three characters with a digit first. Example: "2-5" gives 4 spaces and
                ' "5"; "112" gives 3 spaces and "12".
                If checker(1) = "-" Then
                    nums = checker(2)
                Else
                    nums = checker(1) & checker(2)
                End If
                stlkline.STLBNum = Space(CInt(checker(0).ToString) + 2) & nums
            End If
        Next
    End Sub
    ''' <summary>
    ''' Cuts the trimmed LT of each SA2 = 3 record into chunks of at most 18 characters. The first
    ''' chunk becomes KT of the next SA2 = 4 record, and the next SA2 = 5 record appends the rest to
    ''' that same record's KT.
    ''' </summary>
    Private Sub UpdateUeberschriften()
        Dim Überschrift As String = ""
        Dim lastline As STLKLine = Nothing

        For Each stlkline As STLKLine In stlklines
            If stlkline.SA1 > 0 And stlkline.SA2 = 3 Then
                Überschrift = Trim(stlkline.LT)
            End If

            If stlkline.SA1 > 0 And stlkline.SA2 = 4 Then
                If Überschrift > "" Then

                    Dim NewKT As String = Überschrift
                    If Len(Überschrift) > 17 Then
                        NewKT = ""
                        Dim checker As Char() = Überschrift
                        Dim i As Integer = 0
                        ' InStr gives 0 when there is no space, which also takes this branch. The
                        ' backward scan from index 17 cuts before a space or after a period:
                        ' "Concrete walls and floor slabs" stops at index 14, giving "Concrete
                        ' walls" and leaving "and floor slabs".
                        If InStr(Überschrift, " ") < 18 Then
                            i = 17
                            Do
                                If checker(i) = " " Then
                                    NewKT = Microsoft.VisualBasic.Left(Überschrift, i)
                                    Exit Do
                                End If
                                If checker(i) = "." Then
                                    NewKT = Microsoft.VisualBasic.Left(Überschrift, i + 1)
                                    Exit Do
                                End If
                                i -= 1
                            Loop Until i < 0
                        Else
                            ' The first space lies beyond column 17, so this is a hard cut at 18
                            ' characters.
                            NewKT = Microsoft.VisualBasic.Left(Überschrift, 18)
                        End If

                    End If
                    Überschrift = Trim(Microsoft.VisualBasic.Mid(Überschrift, Len(NewKT) + 1))
                    NewKT = Trim(NewKT)
                    ' Padded to exactly 18 so CreateStlbFromStlk can recognise appended chunks by
                    ' length alone.
                    stlkline.KT = NewKT & Space(18 - Len(NewKT))
                    lastline = stlkline
                End If
            End If

            If stlkline.SA1 > 0 And stlkline.SA2 = 5 And Überschrift > "" Then
                ' The whole remainder is used up here, and a hyphen also counts as a break point.
                While Überschrift > ""

                    Dim NewKT As String = Überschrift
                    If Len(Überschrift) > 17 Then
                        NewKT = ""
                        Dim checker As Char() = Überschrift
                        Dim i As Integer = 0
                        i = 17
                        Do
                            If checker(i) = " " Then
                                NewKT = Microsoft.VisualBasic.Left(Überschrift, i)
                                Exit Do
                            End If
                            If checker(i) = "." Or checker(i) = "-" Then
                                NewKT = Microsoft.VisualBasic.Left(Überschrift, i + 1)
                                Exit Do
                            End If
                            i -= 1
                        Loop Until i < 0
                    End If
                    ' No break point found: 16 characters plus a hyphen, then Mid restarts at
                    ' character 17, so nothing is lost.
                    If NewKT = "" Then
                        NewKT = Microsoft.VisualBasic.Left(Überschrift, 16) & "-"
                        Überschrift = Trim(Microsoft.VisualBasic.Mid(Überschrift, Len(NewKT)))
                    Else
                        Überschrift = Trim(Microsoft.VisualBasic.Mid(Überschrift, Len(NewKT) + 1))
                    End If
                    NewKT = Trim(NewKT)
                    ' Chunks go onto lastline, the SA2 = 4 record that took the first chunk, not
                    ' onto the current record.
                    lastline.KT = lastline.KT & "@@@" & NewKT & Space(18 - Len(NewKT))
                End While
            End If
        Next

    End Sub

    ''' <summary>
    ''' The forward pass copies the AE of each SA2 = 3 record to the SA2 = 4 and 5 records that
    ''' follow it and blanks any AE of "/". The backward pass then blanks AE selectively, relying on
    ''' STLBNum already being set.
    ''' </summary>
    Private Sub UpdateAEs()
        Dim Überschrift As String = ""
        Dim LastKT8 As Integer = 0

        For Each stlkline As STLKLine In stlklines
            If stlkline.SA1 > 0 And stlkline.SA2 = 3 Then
                Überschrift = stlkline.AE
            End If

            If stlkline.SA1 > 0 And (stlkline.SA2 = 5 Or stlkline.SA2 = 4) Then
                stlkline.AE = Überschrift
            End If

            If Trim(stlkline.AE) = "/" Then stlkline.AE = "    "
        Next

        ' Walks backwards; LastKT8 resets at each SA2 = 3 record. The first 4/5 record met sets it
        ' from the first FT digit, and earlier records with a smaller digit lose AE. Example:
        ' digits 1,2,2 in file order blank the record with 1.
        For i As Integer = stlklines.Count To 1 Step -1
            Dim stlkline As STLKLine = stlklines(i)
            If stlkline.SA1 > 0 And stlkline.SA2 = 3 Then
                LastKT8 = 0
            End If

            If stlkline.SA1 > 0 And (stlkline.SA2 = 5 Or stlkline.SA2 = 4) Then
                Dim checker As Char() = stlkline.FT
                If LastKT8 = 0 Then
                    LastKT8 = CInt(checker(0).ToString)
                Else
                    If LastKT8 > CInt(checker(0).ToString) Then
                        stlkline.AE = "    "
                    End If
                End If

                ' SA2 = 4 records left without a number also lose AE.
                If stlkline.SA2 = 4 And Trim(stlkline.STLBNum) = "" Then stlkline.AE = "    "
            End If
        Next
    End Sub

    ''' <summary>
    ''' Swaps seven specific character codes for the German umlauts and ß as listed; other
    ''' characters pass through.
    ''' </summary>
    Public Function fixExtendedAsciiString(line As String) As String
        line = Replace(line, Chr(132), "ä")
        line = Replace(line, Chr(142), "Ä")
        line = Replace(line, Chr(148), "ö")
        line = Replace(line, Chr(153), "Ö")
        line = Replace(line, Chr(129), "ü")
        line = Replace(line, Chr(154), "Ü")
        line = Replace(line, Chr(225), "ß")
        Return line
    End Function

    ''' <summary>
    ''' No return type is declared, so the Boolean result comes back as Object.
    ''' </summary>
    Public Function ReadFromStlk(ByVal filename As String)
        Try

            Using reader As New System.IO.StreamReader(filename, System.Text.Encoding.GetEncoding(1252))
                Dim line As String
                Do
                    line = reader.ReadLine()
                    ' The last ReadLine gives Nothing, and Mid on Nothing gives "". That record,
                    ' like any line with no character at column 110, fails the SA1 check and is
                    ' skipped.
                    Dim stlkline As New STLKLine(line)
                    If stlkline.SA1 <> "" Then
                        stlklines.Add(stlkline)
                    End If
                Loop Until line Is Nothing
                reader.Close()
            End Using

            ' Order matters: UpdateAEs and UpdateFreitext read the STLBNum values set here, and
            ' UpdateFreitext reads the KT that UpdateUeberschriften may rewrite.
            UpdateStlbNums()
            UpdateAEs()
            UpdateUeberschriften()
            UpdateFreitext()

        Catch ex As Exception
            MsgBox("Fehler beim Einlesen von " & filename)
            Return False
        End Try
        Return True

    End Function
End Class

''' <summary>
''' One input line cut into fixed-column fields; STLKText spans columns 2–89 and so overlaps AE, LT
''' and KT.
''' </summary>
Public Class STLKLine

    Public Property STLKText As String
    Public Property Datum As String
    Public Property FT As String
    Public Property GT As String
    Public Property LB As String
    Public Property SA1 As String
    Public Property SA2 As String
    Public Property VersNr As String
    Public Property ZeilenNr As String
    Public Property ZGNr As String
    Public Property LT As String
    Public Property KT As String
    Public Property AE As String
    Public Property STLBNum As String
    Public Property TE As String

    ''' <summary>
    ''' Mid is 1-based and yields "" or a shorter piece past the end of a line, so short lines give
    ''' empty fields. TE starts as two blanks and only UpdateFreitext changes it.
    ''' </summary>
    Public Sub New(ByVal line As String)
        STLKText = Mid(line, 2, 88)
        Datum = Mid(line, 92, 5)
        VersNr = Mid(line, 98, 2)
        LB = Mid(line, 101, 3)
        GT = Mid(line, 104, 3)
        FT = Mid(line, 107, 3)
        SA1 = Mid(line, 110, 1)
        SA2 = Mid(line, 111, 1)
        ZGNr = Mid(line, 112, 2)
        ZeilenNr = Mid(line, 114, 7)
        AE = Mid(line, 10, 4)
        LT = Mid(line, 15, 57)
        KT = Mid(line, 73, 18)
        TE = "  "
        STLBNum = ""
    End Sub
End Class
