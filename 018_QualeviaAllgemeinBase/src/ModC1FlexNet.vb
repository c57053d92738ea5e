' Helpers for C1FlexGrid grids: they save and restore column widths and order as a text string,
' auto-size columns, and mark the current row in the fixed first column. They also expand the
' ancestor nodes of a tree row and turn the cursor range or the selected rows into tab-and-CRLF
' text for the clipboard. BuildSettingsStringOfFlex and LoadSettingStringToFlex share one string
' format, so the output of one can be read by the other. The colors and FIXED_COL_WIDTH are
' module-level values shared with callers.
Imports C1.Win.C1FlexGrid
Public Module ModC1FlexNet
    Public Enum FlexCellWeiterschaltung
        LeftRightDown = 1
        DownLeftRight = 2
    End Enum

    Public sperrFarbeFlex As Color = Color.LightGray
    Public entsperrFarbeFlex As Color = Color.White
    Public entsperrFarbeFlexAlternate As Color = Color.FromArgb(255, 255, 192)

    Public Const FIXED_COL_WIDTH As Integer = 25

    ''' <summary>
    ''' Writes "Name:Width,Index" for each named column and joins the entries with ";". Unnamed
    ''' columns are left out because the loader finds columns by name. Example: column A with width
    ''' 80 at index 1 and column B with width 120 at index 2 give "A:80,1;B:120,2".
    ''' </summary>
    Public Function BuildSettingsStringOfFlex(parC1Flex As C1FlexGrid) As String
        Dim ret As String = ""

        For Each col As Column In parC1Flex.Cols
            If col.Name <> "" Then
                ret += col.Name & ":" & col.Width & "," & col.Index & ";"
            End If
        Next

        ' Drops the ";" added after the last entry. With no named columns the result stays empty.
        If String.IsNullOrEmpty(ret) = False Then
            ret = ret.Substring(0, ret.Length - 1)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Reads the format written by BuildSettingsStringOfFlex. Entries without ":" or without ","
    ''' are skipped, and so are names the grid no longer has. Entries are applied in string order,
    ''' and each Move shifts the columns between the old and new place. Restoring in ascending index
    ''' order, as the builder writes them, puts each column at its saved index. A width or position
    ''' that is not an integer makes Integer.Parse throw to the caller.
    ''' </summary>
    Public Sub LoadSettingStringToFlex(parC1Flex As C1FlexGrid,
                                       parSettingString As String)

        Dim spaltenArr = parSettingString.Split(";")

        For Each onestrI In spaltenArr
            If onestrI.Contains(":") Then
                Dim strArr = onestrI.Split(":")

                Dim spaltenName = strArr(0)
                Dim spaltenEinzelSettings = strArr(1)

                If spaltenEinzelSettings.Contains(",") Then
                    Dim einzelArr = spaltenEinzelSettings.Split(",")
                    Dim spaltenWidth As String = ""
                    Dim spaltenPos As String = ""

                    ' Only the first two parts are used: part 0 is the width and part 1 the
                    ' position. Any further parts are ignored.
                    For I As Integer = 0 To einzelArr.Length - 1
                        Select Case I
                            Case 0
                                spaltenWidth = einzelArr(I)
                                Exit Select
                            Case 1
                                spaltenPos = einzelArr(I)
                        End Select
                    Next

                    If parC1Flex.Cols.Contains(spaltenName) Then
                        Dim colTmp As Column
                        colTmp = parC1Flex.Cols(spaltenName)

                        If String.IsNullOrEmpty(spaltenWidth) = False Then
                            colTmp.Width = Integer.Parse(spaltenWidth)
                        End If

                        If String.IsNullOrEmpty(spaltenPos) = False Then
                            parC1Flex.Cols.Move(colTmp.Index, Integer.Parse(spaltenPos))
                        End If
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' A column number above 0 sizes just that column. A value of 0 or below sizes all columns, so
    ''' column 0 cannot be sized alone through this call.
    ''' </summary>
    Public Sub FlexNetSpaltenOptimierenAuchVergroessern(parC1Flex As C1FlexGrid, _
                                           parCol As Integer)
        With parC1Flex
            If parCol > 0 Then
                .AutoSizeCol(parCol)
            Else
                .AutoSizeCols()
            End If
        End With
    End Sub
    ''' <summary>
    ''' Enter für Wechseln in nächste Zeile, TAB und Pfeiltasten
    ''' </summary>
    ''' <param name="parFlex"></param>
    ''' <param name="e"></param>
    ''' <param name="parImage"></param>
    ''' <returns></returns>
    Public Function AfterRowColChangeNet(ByVal parFlex As C1FlexGrid, _
                                       ByVal e As RangeEventArgs, _
                                       ByVal parImage As Image) As Boolean
        With parFlex
            ' Without a fixed column there is no place for the marker, so the grid is left
            ' unchanged. Every path through this function returns True.
            If .Cols.Fixed < 1 Then Return True

            ' Clears the image and the text from column 0 of the previous row. Row 0 is skipped,
            ' and so is an index at or beyond the current row count.
            If e.OldRange.r1 > 0 And e.OldRange.r1 < .Rows.Count Then
                .SetCellImage(e.OldRange.r1, 0, Nothing)
                .SetData(e.OldRange.r1, 0, "")
            End If

            ' Row 0 or no row (-1) gets no marker. Otherwise the image is used when one is given,
            ' and the text ">>" is used when it is not.
            If e.NewRange.r1 < 1 Then Return True
            If Not parImage Is Nothing Then
                .SetCellImage(e.NewRange.r1, 0, parImage)
            Else
                .SetData(e.NewRange.r1, 0, ">>")
            End If
        End With
        Return True
    End Function


    ''' <summary>
    ''' Only expands each ancestor node of the row up to the root, so the row is no longer inside a
    ''' collapsed branch. No scrolling is done here. Fixed rows and indices past the last row are
    ''' ignored.
    ''' </summary>
    Public Sub Flex_MakeRowVisibleNewGrid(parFlex As C1FlexGrid, parRow As Integer)
        Dim rowCounter As Integer = parRow
        With parFlex
            If rowCounter < .Rows.Fixed Then Exit Sub
            If rowCounter > .Rows.Count - 1 Then Exit Sub

            ' Expand all the required nodes
            Dim nd As Node = .Rows(rowCounter).Node
            Do While Not nd.Parent Is Nothing
                nd.Parent.Expanded = True
                nd = nd.Parent
            Loop

        End With
    End Sub


    ''' <summary>
    ''' Builds clipboard text from displayed values: tabs separate cells and CRLF ends each row.
    ''' Without explicitly selected rows it takes the cursor range Row..RowSel and Col..ColSel. With
    ''' selected rows it takes each selected row across the columns. Hidden or zero-width columns
    ''' are left out. Any error jumps to FehlerNeu, and the text built up to that point is returned.
    ''' </summary>
    Public Function Flex_2_Clip_New(parC1Flex As C1FlexGrid) As String
        'funktioniert so: es wird ab zeile 0 bis Rows.Count - 1 durchgegangen
        Flex_2_Clip_New = ""
        Dim iRow As Integer
        Dim iCol As Integer
        Dim iFirstdatarow As Integer = 0
        Dim iLastDataRow As Integer = 0
        On Error GoTo FehlerNeu

        ' Returns an empty string when there is no cursor row or the grid has only one row.
        If parC1Flex.Row < 0 Or parC1Flex.Rows.Count <= 1 Then Exit Function


        If parC1Flex.Rows.Selected.Count = 0 Then
            ' Orders the range so the loop runs upward, e.g. Row 5 with RowSel 2 gives rows 2 to
            ' 5.
            If parC1Flex.Row <= parC1Flex.RowSel Then
                iFirstdatarow = parC1Flex.Row
                iLastDataRow = parC1Flex.RowSel
            Else
                iFirstdatarow = parC1Flex.RowSel
                iLastDataRow = parC1Flex.Row
            End If

            If iFirstdatarow = 0 And iLastDataRow = 0 Then
                Exit Function
            End If

            ' For a single cell, text in an open TextBox or ComboBox editor wins, so an edit not
            ' yet committed is copied. The type test is exact, so any other editor type falls back
            ' to the stored cell value.
            If parC1Flex.Row = parC1Flex.RowSel And parC1Flex.Col = parC1Flex.ColSel Then
                Dim objAct As System.Windows.Forms.Control
                Dim sTmp As String
                objAct = parC1Flex.Editor
                sTmp = ""
                If Not objAct Is Nothing Then
                    If objAct.[GetType]().Equals(GetType(System.Windows.Forms.TextBox)) Then
                        sTmp = CType(objAct, System.Windows.Forms.TextBox).Text
                    ElseIf objAct.[GetType]().Equals(GetType(System.Windows.Forms.ComboBox)) Then
                        sTmp = CType(objAct, System.Windows.Forms.ComboBox).Text
                    End If
                End If
                If sTmp <> "" Then
                    Flex_2_Clip_New = sTmp
                Else
                    Flex_2_Clip_New = parC1Flex.Rows(parC1Flex.Row).Item(parC1Flex.Col).ToString
                End If
                Exit Function
            End If

            For iRow = iFirstdatarow To iLastDataRow
                ' Row 0 and hidden rows add nothing to the text.
                If iRow <> 0 Then
                    If parC1Flex.Rows(iRow).IsVisible = True Then
                        For iCol = Math.Min(parC1Flex.Col, parC1Flex.ColSel) To Math.Max(parC1Flex.Col, parC1Flex.ColSel)
                            If parC1Flex.Cols(iCol).IsVisible = True AndAlso parC1Flex.Cols(iCol).Width <> 0 Then
                                Flex_2_Clip_New = Flex_2_Clip_New & parC1Flex.GetDataDisplay(iRow, iCol).ToString & vbTab
                            End If
                        Next
                        ' Replaces the last tab with CRLF to close the row.
                        If Flex_2_Clip_New <> "" Then
                            Flex_2_Clip_New = ModBpIniNET.Left(Flex_2_Clip_New, Len(Flex_2_Clip_New) - 1) & vbCrLf
                        End If
                    End If
                End If
                ' The limit is checked after each full row, so the text can pass 30000 characters
                ' by up to one row before copying stops.
                If Len(Flex_2_Clip_New) > 30000 Then Exit For
            Next
        Else
            'einzelne Zeilen
            If Convert.ToString(parC1Flex.Rows(0).Item(0)) <> "" Then
                iFirstdatarow = 0
            Else
                iFirstdatarow = 1
            End If
            For iRow = 0 To parC1Flex.Rows.Selected.Count - 1
                If parC1Flex.Cols.Count <= 0 Then
                    Exit Function
                End If
                For iCol = iFirstdatarow To parC1Flex.Cols.Count - 1
                    If parC1Flex.Cols(iCol).IsVisible = True AndAlso parC1Flex.Cols(iCol).Width <> 0 Then
                        Flex_2_Clip_New = Flex_2_Clip_New & parC1Flex.GetDataDisplay(parC1Flex.Rows.Selected(iRow).Index, iCol).ToString & vbTab
                    End If
                Next
                If Flex_2_Clip_New <> "" Then
                    Flex_2_Clip_New = ModBpIniNET.Left(Flex_2_Clip_New, Len(Flex_2_Clip_New) - 1) & vbCrLf
                End If
                If Len(Flex_2_Clip_New) > 30000 Then Exit For
            Next
        End If
        Exit Function

FehlerNeu:
        ' The message appears only when FunktionenNET.bIstEntwicklungNET() is true; otherwise the
        ' error passes without notice.
        If FunktionenNET.bIstEntwicklungNET() Then
            MsgBox("Flex_2_Clip Fehler beim Erstellen des ClipboardStrings", MsgBoxStyle.Information, "Hinweis")
        End If
        Exit Function


    End Function


End Module
