' Helper routines for C1FlexGridClassic grids. They save and restore the column layout as a
' settings string, mark the current row in column 0 and expand collapsed outline parents. They
' also step the cursor to the next editable cell, size a form to its grid, build tab-separated
' clipboard text and collect or reselect an outline node's child rows. A cell counts as editable
' by its back color alone: any cell whose back color equals sperrFarbeFlex is treated as locked.
' BuildSettingsStringOfFlex writes the exact format that LoadSettingStringToFlex parses.
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1FlexGrid

Imports Qualevia.AldeTra.Kostenplanung.BPLib

Public Module ModC1FlexNetC
    ''' <summary>
    ''' Pixel margin added to the summed grid size in FensterGroesseAnpassenAnFlex, and kept free
    ''' above the working-area bottom when the form is shortened.
    ''' </summary>
    Public Const FIXED_COL_WIDTH As Integer = 25

    ''' <summary>
    ''' Marks a locked cell: the navigation routines skip any cell whose flexcpBackColor equals this
    ''' value exactly, so locked cells must carry precisely this color.
    ''' </summary>
    Public sperrFarbeFlex As System.Drawing.Color = System.Drawing.Color.FromArgb(231, 231, 231)
    Public entsperrFarbeFlex As System.Drawing.Color = System.Drawing.Color.White
    Public entsperrFarbeFlexAlternate As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 255, 192)

    ' 08.03.2024
    Function BuildSettingsStringOfFlex(parC1Flex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic) As String
        ' Each column with a non-empty name not starting with '$' becomes one entry
        ' "Name:Width,Index,Visible,Caption", and the entries are joined by ';'. For example, two
        ' columns give "Menge:80,1,True,;Preis:60,2,False," when captions are not written.
        BuildSettingsStringOfFlex = ""
        ' Captions are filled only when this entry returns "1"; otherwise each entry ends with an
        ' empty caption field.
        Dim bSprachID1 As Boolean = (Bechwin_Eintrag("Programm Version", "Sprache", 1) = "1")
        Dim bWarMitTrennzeichen As Boolean = True
        For Each tmpCol As C1.Win.C1FlexGrid.Column In parC1Flex.ColumnCollection
            If tmpCol.Name <> "" And Not tmpCol.Name.StartsWith("$") Then
                Dim strCaption As String = ""
                If bSprachID1 Then
                    If tmpCol.Item(parC1Flex.FixedRows - 1) IsNot Nothing Then
                        strCaption = tmpCol.Item(parC1Flex.FixedRows - 1).ToString()
                    End If
                    ' ';', ',' and ':' are the separators of the settings string, so each one is
                    ' replaced by '_' to keep LoadSettingStringToFlex parsing correctly; "Menge,
                    ' netto" becomes "Menge_ netto".
                    If strCaption.Contains(";") Or strCaption.Contains(",") Or strCaption.Contains(":") Then
                        ' 17.04.2023
                        If bWarMitTrennzeichen = True Then
                            ' The flag is cleared after the first message, so one call warns at
                            ' most once even if several captions are changed.
                            MsgBox("Die Überschrift einer Spalte enthält ein ungültiges Zeichen (',' oder ';' oder ':'). Dieses wird durch '_' ersetzt.")
                            bWarMitTrennzeichen = False
                        End If
                        ' ,;: enthält im Caption mind. eines dieser 3 Zeichen, dann ersetzen
                        strCaption = strCaption.Replace(";", "_")
                        strCaption = strCaption.Replace(",", "_")
                        strCaption = strCaption.Replace(":", "_")
                    End If
                End If

                BuildSettingsStringOfFlex = BuildSettingsStringOfFlex & tmpCol.Name & ":" & tmpCol.Width & "," & tmpCol.Index & "," & tmpCol.Visible.ToString & "," & strCaption & ";"
            End If
        Next

        '. letztes ; entfernen
        If Not String.IsNullOrEmpty(BuildSettingsStringOfFlex) Then
            BuildSettingsStringOfFlex = BuildSettingsStringOfFlex.Substring(0, BuildSettingsStringOfFlex.Length - 1)
        End If
    End Function


    Sub LoadSettingStringToFlex(parC1Flex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, parSettingString As String)
        ' Entries without ':' or without ',' are ignored, as are names that are not columns of the
        ' grid. A missing trailing field leaves its setting unchanged.
        For Each strKeyAndSetting As String In parSettingString.Split(";")
            If strKeyAndSetting.Contains(":") Then
                Dim arSettings() As String = strKeyAndSetting.Split(":")
                Dim strKey As String = arSettings(0)
                Dim strFlexSetting As String = arSettings(1)
                If strFlexSetting.Contains(",") Then
                    Dim arFlexSettings() As String = strFlexSetting.Split(",")

                    ' Breite, Index , Sichtbar, Caption
                    Dim strColWidth As String = ""
                    Dim strColIndex As String = ""
                    Dim strColVisible As String = ""
                    Dim strColCaption As String = ""
                    For Z As Integer = 0 To arFlexSettings.Length - 1
                        Select Case Z
                            Case 0
                                strColWidth = arFlexSettings(Z)
                            Case 1
                                strColIndex = arFlexSettings(Z)
                            Case 2
                                strColVisible = arFlexSettings(Z)
                            Case 3
                                strColCaption = arFlexSettings(Z)
                        End Select
                    Next
                    ' Einstellungen setzen
                    If parC1Flex.ColumnCollection.Contains(strKey) Then
                        With parC1Flex.ColumnCollection.Item(strKey)

                            If Not String.IsNullOrEmpty(strColWidth) Then .Width = Integer.Parse(strColWidth)

                            ' 06.02.2021: gesamte Column verschieben und nicht die RowCol[parC1Flex.FixedRows - 1, .Index]

                            If Not String.IsNullOrEmpty(strColIndex) Then
                                ' The whole column is moved, and only when the stored index is
                                ' within the current column count; entries are applied one after
                                ' another in string order.
                                If Integer.Parse(strColIndex) <= parC1Flex.Cols - 1 Then
                                    parC1Flex.ColumnCollection.Move(.Index, Integer.Parse(strColIndex))
                                End If
                            End If

                            If Not String.IsNullOrEmpty(strColVisible) Then
                                ' Only "True" or "False", in any letter case, change visibility;
                                ' any other text is ignored.
                                If strColVisible.ToUpper() = "FALSE".ToUpper() Or strColVisible.ToUpper() = "TRUE".ToUpper() Then
                                    .Visible = CType(strColVisible, Boolean)
                                End If
                            End If

                            If Not String.IsNullOrEmpty(strColCaption) Then
                                If strColCaption <> "" Then
                                    ' The caption goes into the last fixed row, the row
                                    ' BuildSettingsStringOfFlex reads it from, after passing
                                    ' through Trt.
                                    .Item(parC1Flex.FixedRows - 1) = Trt(strColCaption)
                                End If
                            End If

                        End With
                    End If
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Auto-sizes column parCol and then narrows it by parAbzug, so a column sized to 120 with
    ''' parAbzug 10 ends at 110. A parCol of 0 or less auto-sizes every column and ignores parAbzug.
    ''' The grid's AutoSizeMode is switched for the call and restored afterwards.
    ''' </summary>
    Sub FlexNetSpaltenOptimierenAuchVergroessern(parC1Flex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, parCol As Integer, parAbzug As Integer)

        Dim oldAutoSizeMode As AutoSizeSettings = parC1Flex.AutoSizeMode
        parC1Flex.AutoSizeMode = AutoSizeSettings.flexAutoSizeColWidth

        With parC1Flex
            If parCol > 0 Then
                .AutoSizeCol(parCol)
                .ColWidth(parCol) = .ColWidth(parCol) - parAbzug
            Else
                .AutoSizeCols()
            End If
        End With
        parC1Flex.AutoSizeMode = oldAutoSizeMode

    End Sub

    ''' <summary>
    ''' Clears the '&gt;&gt;' text or picture from column 0 of the old row and puts it on the new
    ''' row, using the event's ranges. Grids without a fixed column are not touched, and the result
    ''' is always True.
    ''' </summary>
    Public Function AfterRowColChangeNet(parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, e As C1.Win.C1FlexGrid.RangeEventArgs, parImage As System.Drawing.Image) As Boolean
        With parFlex
            If .FixedCols < 1 Then Return True

            If e.OldRange.r1 > 0 And e.OldRange.r1 < .Rows Then
                .Cell(CellPropertySettings.flexcpPicture, e.OldRange.r1, 0, e.OldRange.r1, 0) = Nothing
                .Cell(CellPropertySettings.flexcpText, e.OldRange.r1, 0, e.OldRange.r1, 0) = ""
            End If

            If e.NewRange.r1 < 1 Then Return True

            If parImage IsNot Nothing Then
                .Cell(CellPropertySettings.flexcpPicture, e.NewRange.r1, 0, e.NewRange.r1, 0) = parImage
            Else
                .Cell(CellPropertySettings.flexcpText, e.NewRange.r1, 0, e.NewRange.r1, 0) = ">>"
            End If
        End With
        Return True
    End Function '

    ''' <summary>
    ''' Walks up the outline parents of lRow and stops at the nearest collapsed one, returning True
    ''' and its row in lCollapsedParentRow; that argument is left unchanged when False is returned.
    ''' With bSetExpanded, only that nearest parent is expanded, so a row under two collapsed levels
    ''' can still be hidden afterwards.
    ''' </summary>
    Public Function Flex_RowIsHiddenByCollapsed(parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, lRow As Integer, ByRef lCollapsedParentRow As Integer, ByVal bSetExpanded As Boolean) As Boolean
        Dim lParentRow As Integer
        Flex_RowIsHiddenByCollapsed = False
        lParentRow = parFlex.GetNodeRow(lRow, NodeTypeEnum.Parent)

        While lParentRow > 0
            If parFlex.IsCollapsed(lParentRow) Then
                Flex_RowIsHiddenByCollapsed = True
                lCollapsedParentRow = lParentRow
                If bSetExpanded Then
                    parFlex.IsCollapsed(lParentRow) = 0
                    Exit While
                Else
                    Exit While
                End If
            End If
            lParentRow = parFlex.GetNodeRow(lParentRow, NodeTypeEnum.Parent)
        End While
    End Function

    ' 25.07.2023, aus BPcoreSIL
    Public Sub Flex_MakeRowVisible(parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, lRow As Integer)
        Dim lParentRow As Integer
        ' Unlike Flex_RowIsHiddenByCollapsed, this expands every ancestor up the chain until the
        ' parent row is no longer above 0.
        lParentRow = parFlex.GetNodeRow(lRow, NodeTypeEnum.Parent)
        While lParentRow > 0
            parFlex.IsCollapsed(lParentRow) = 0
            lParentRow = parFlex.GetNodeRow(lParentRow, NodeTypeEnum.Parent)
        End While
    End Sub

    ''' <summary>
    ''' LeftRightDown searches rightwards along the row and then into the following rows;
    ''' DownLeftRight keeps the column and moves down.
    ''' </summary>
    Enum FlexCellWeiterschaltung
        LeftRightDown = 1
        DownLeftRight = 2
    End Enum
    ''' <summary>
    ''' DownLeftRight falls back to LeftRightDown on the last row. A row qualifies only when it is
    ''' not hidden, RowIsVisible reports it and no collapsed parent hides it. The cursor stays where
    ''' it is when no suitable row or column is found.
    ''' </summary>
    Public Sub Flex_PositionToNextEditableCell(parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, parArt As FlexCellWeiterschaltung, Optional parAlternativeColKey As String = "")
        With parFlex
            If parArt = FlexCellWeiterschaltung.DownLeftRight And .Row = .Rows - 1 Then parArt = FlexCellWeiterschaltung.LeftRightDown

            Dim lOldCol As Integer = .Col
            Dim lCol As Integer = .Col
            Dim lOldRow As Integer = .Row
            Dim lRow As Integer = .Row

            Dim lAlternativeColIdx As Integer = -1
            If parAlternativeColKey <> "" Then
                lAlternativeColIdx = .ColIndex(parAlternativeColKey)
            End If

            Dim lStoreParentRow As Integer = -1
            If parArt = FlexCellWeiterschaltung.DownLeftRight Then

                'abwärts, eine Zeile tiefer
                Do While lRow < .Rows - 1
                    lRow = lRow + 1
                    lStoreParentRow = -1
                    If .RowHidden(lRow) = False AndAlso .RowIsVisible(lRow) = True AndAlso Flex_RowIsHiddenByCollapsed(parFlex, lRow, lStoreParentRow, False) = False Then Exit Do
                Loop
                lStoreParentRow = -1

                If .RowHidden(lRow) = False AndAlso .RowIsVisible(lRow) = True AndAlso Flex_RowIsHiddenByCollapsed(parFlex, lRow, lStoreParentRow, False) = False AndAlso lCol <> -1 Then

                    .Row = lRow
                    .Col = lCol
                End If
            Else
                'Zuerst eine weiter nach rechts:

                lCol = GetNextEditableColInRow(parFlex, lRow, lCol)
                'Quer, eine Spalte nach rechts, dann eine Zeile tiefer
                Do While lCol = -1 And lRow < .Rows - 1

                    lRow = lRow + 1
                    If .RowHidden(lRow) = False AndAlso .RowIsVisible(lRow) = True AndAlso Flex_RowIsHiddenByCollapsed(parFlex, lRow, lStoreParentRow, False) = False Then
                        ' A new row starts at the first non-fixed column; if that column is hidden
                        ' or locked, the scan continues to its right, and lCol - 1 makes
                        ' GetNextEditableColInRow start at FixedCols itself.
                        lCol = .FixedCols
                        ' The first scrollable column is accepted as soon as it is not hidden and
                        ' its color is not the locked color.
                        If .ColHidden(lCol) = False AndAlso .Cell(CellPropertySettings.flexcpBackColor, lRow, lCol).Equals(sperrFarbeFlex) = False Then Exit Do
                        lCol = GetNextEditableColInRow(parFlex, lRow, lCol - 1)
                        If lCol > 0 Then Exit Do
                    End If
                Loop

                If .RowHidden(lRow) = False AndAlso .RowIsVisible(lRow) = True AndAlso Flex_RowIsHiddenByCollapsed(parFlex, lRow, lStoreParentRow, False) = False AndAlso lCol <> -1 Then
                    .Row = lRow
                    .Col = lCol
                End If
            End If
        End With
    End Sub '

    ''' <summary>
    ''' Returns the first column right of parCol in parRow that is not hidden and not colored
    ''' sperrFarbeFlex, or -1. With column 3 locked, 4 hidden and 5 editable, a start of 2 returns
    ''' 5. Starting at the last column returns -1 because c still equals parCol.
    ''' </summary>
    Public Function GetNextEditableColInRow(parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, parRow As Integer, parCol As Integer) As Integer
        With parFlex
            Dim r As Integer = parRow
            Dim c As Integer = parCol
            'Quer, eine Spalte nach rechts
            Do While c < .Cols - 1
                c = c + 1
                If .ColHidden(c) = False AndAlso Not .Cell(CellPropertySettings.flexcpBackColor, r, c).Equals(sperrFarbeFlex) Then Exit Do
            Loop
            ' After the loop c is either the match or the last column, so the last column is
            ' rejected here when it is hidden, locked or the start column.
            If .ColHidden(c) = True Or c = parCol Then
                c = -1
            ElseIf .Cell(CellPropertySettings.flexcpBackColor, r, c).Equals(sperrFarbeFlex) = True Then
                c = -1
            End If

            Return c
        End With
    End Function  ' 
    ''' <summary>
    ''' Client size becomes the summed column widths plus 25, by the summed row heights plus
    ''' parFlexTop, parHeightPlus and 25. Widths of 400, heights of 300, a top of 40 and 10 extra
    ''' give 425 x 375. A form taller than the primary working area is then shortened so that it
    ''' ends 25 above the area's height.
    ''' </summary>
    Sub FensterGroesseAnpassenAnFlex(parForm As Form, parFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, parFlexTop As Integer, parHeightPlus As Integer)

        Dim width As Integer = 0
        Dim height As Integer = 0
        For z As Integer = 0 To parFlex.Cols - 1
            width = width + parFlex.ColWidth(z)
        Next

        For z As Integer = 0 To parFlex.Rows - 1
            height = height + parFlex.RowHeight(z)
        Next

        If width > 0 And height > 0 Then
            Dim newSize As New System.Drawing.Size(width + FIXED_COL_WIDTH, height + parFlexTop + parHeightPlus + FIXED_COL_WIDTH)

            parForm.ClientSize = newSize
        End If

        If parForm.Size.Height > Screen.PrimaryScreen.WorkingArea.Size.Height Then
            Dim Z As Integer = Screen.PrimaryScreen.WorkingArea.Size.Height - parForm.Top - FIXED_COL_WIDTH
            ' If that leaves less room than the border and caption need, the height becomes the
            ' working-area height minus 25, whatever Top is.
            If Z < parForm.Height - parForm.ClientSize.Height Then
                Z = Screen.PrimaryScreen.WorkingArea.Size.Height - FIXED_COL_WIDTH
            End If
            parForm.Height = Z
        End If

    End Sub
    ' 08.05.2024
    Function Flex_2_Clip(parC1Flex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic) As String

        Dim i, j As Integer
        ' Builds tab-separated, CRLF-ended lines from each cell's flexcpData. The Row/RowSel and
        ' Col/ColSel range is used when there is no list selection; otherwise all non-hidden
        ' columns of each selected row are used. An error jumps to L1 and returns the text built
        ' so far.
        Flex_2_Clip = ""
        Dim von As Integer = 0
        Dim bis As Integer = 0

        'Flexfeld auf Clipboard 20.08.97
        On Error GoTo L1

        If parC1Flex.Row < 0 Or parC1Flex.Rows <= 1 Then Exit Function

        If parC1Flex.SelectedRows = 0 Then
            ' Row and RowSel may be in either order, depending on drag direction, so they are
            ' sorted into von..bis.
            If parC1Flex.Row <= parC1Flex.RowSel Then
                von = parC1Flex.Row
                bis = parC1Flex.RowSel
            Else
                von = parC1Flex.RowSel
                bis = parC1Flex.Row
            End If
            If von = 0 And bis = 0 Then
                Exit Function
            End If
            ' For a single cell, the selected text of an open editor wins over the cell's
            ' TextMatrix text.
            If parC1Flex.Row = parC1Flex.RowSel And parC1Flex.Col = parC1Flex.ColSel Then
                ' 08.05.2024
                If parC1Flex.EditSelText <> "" Then
                    Flex_2_Clip = parC1Flex.EditSelText
                Else
                    Flex_2_Clip = parC1Flex.TextMatrix(parC1Flex.Row, parC1Flex.Col)
                End If
                Exit Function
            End If
            For i = von To bis
                ' Row 0, hidden rows, hidden columns and zero-width columns are left out; columns
                ' run from Col up to ColSel.
                If i <> 0 Then
                    If Not parC1Flex.RowHidden(i) Then
                        For j = parC1Flex.Col To parC1Flex.ColSel
                            If Not (parC1Flex.ColHidden(j) Or parC1Flex.ColWidth(j) = 0) Then Flex_2_Clip = Flex_2_Clip & Convert.ToString(parC1Flex.Cell(CellPropertySettings.flexcpData, i, j)) & vbTab ' untere Grenze
                        Next j
                        If Flex_2_Clip <> "" Then Flex_2_Clip = Left(Flex_2_Clip, Len(Flex_2_Clip) - 1) & vbCrLf
                    End If
                End If
                ' Rows stop being added once the text exceeds 30000 characters, so the result ends
                ' with the complete row that crossed the limit.
                If Len(Flex_2_Clip) > 30000 Then Exit For  'Not !! 32767   !! vielleicht *.Txt File und TextBox??
            Next i
        Else
            ' Column 0 is copied only when cell (0,0) has text.
            If parC1Flex.TextMatrix(0, 0) <> "" Then
                von = 0
            Else
                von = 1
            End If
            For i = 0 To parC1Flex.SelectedRows - 1
                If parC1Flex.Cols <= 0 Then
                    Exit Function
                Else
                    For j = von To parC1Flex.Cols - 1
                        If parC1Flex.ColHidden(j) = False Then Flex_2_Clip = Flex_2_Clip & Convert.ToString(parC1Flex.Cell(CellPropertySettings.flexcpData, parC1Flex.SelectedRow(i), j)) & vbTab
                    Next j
                    If Flex_2_Clip <> "" Then Flex_2_Clip = Left(Flex_2_Clip, Len(Flex_2_Clip) - 1) & vbCrLf
                End If
                If Len(Flex_2_Clip) > 30000 Then Exit For
            Next i
        End If

        Exit Function
L1:
        ' The message appears only when bIstEntwicklungNET returns True; otherwise the partial
        ' text is returned without notice.
        If FunktionenNET.bIstEntwicklungNET() Then MsgBox("Flex_2_Clip Fehler beim Erstellen des ClipboardStrings", MsgBoxStyle.Information, "Hinweis")

    End Function  '
    ' 16.03.2023 , 29.04.2024
    Function GetChildRowsSepByKomma(parC1Flex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, parParentRowIdx As Integer) As String
        ' Collects the rows after the parent whose outline level is deeper than its own, stopping
        ' at the first row at the same or a higher level. A level-1 row 4 followed by level-2 rows
        ' 5 and 6 and a level-1 row 7 gives "5,6", the format SelectRowsByStringSepByKomma reads.
        ' Fixed rows and the last row give "".
        GetChildRowsSepByKomma = ""
        ' 16.03.2023
        With parC1Flex
            If parParentRowIdx >= .FixedRows And parParentRowIdx < .Rows - 1 Then
                Dim iMyLevel As Integer = .RowOutlineLevel(parParentRowIdx)

                For zRow As Integer = parParentRowIdx + 1 To .Rows - 1
                    If .RowOutlineLevel(zRow) <= iMyLevel Then
                        Exit For
                    End If
                    GetChildRowsSepByKomma = GetChildRowsSepByKomma & zRow & ","

                Next zRow
            End If
        End With

        If GetChildRowsSepByKomma.EndsWith(",") Then
            GetChildRowsSepByKomma = GetChildRowsSepByKomma.Substring(0, GetChildRowsSepByKomma.Length - 1)
        End If

    End Function

    ''' <summary>
    ''' Sets listbox selection and marks each numeric entry within FixedRows..Rows-1, skipping other
    ''' entries. The previous selection mode is not restored.
    ''' </summary>
    Sub SelectRowsByStringSepByKomma(parC1Flex As C1FlexGridClassic, parStringOfRowIdxSepByKomma As String)
        If parC1Flex IsNot Nothing AndAlso parStringOfRowIdxSepByKomma <> "" Then

            Dim arRowIdxSepByKomma() As String = parStringOfRowIdxSepByKomma.Split(",")

            With parC1Flex
                .SelectionMode = SelModeSettings.flexSelectionListBox
                For Each strRowIdx As String In arRowIdxSepByKomma
                    If IsNumeric(strRowIdx) Then
                        Dim lRowIdx As Integer = Integer.Parse(strRowIdx)
                        If lRowIdx >= .FixedRows And lRowIdx <= .Rows - 1 Then
                            .IsSelected(lRowIdx) = True
                        End If
                    End If
                Next

            End With
        End If
    End Sub
End Module
