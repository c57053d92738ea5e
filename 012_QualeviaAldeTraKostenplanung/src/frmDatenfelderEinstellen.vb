''' <summary>
''' Lets the user manage the columns of another grid through a two-column list: one row per
''' captioned source column, holding its caption and a visibility checkbox. QuellFlex must be set
''' before Load, which builds the list layout and then fills it from the source. Edits in the list
''' are written straight back to the source grid: the checkbox shows or hides the column, and
''' editing the name sets its header caption. The move buttons reorder the source columns and then
''' rebuild the list. Three menus load, save or clear five stored column layouts, keyed by slot
''' number.
''' </summary>
Public Class frmDatenfelderEinstellen

    ''' <summary>
    ''' Only one of these two fields is set, chosen by the run-time type given to QuellFlex.
    ''' IsClassic records which one; filling, editing and moving act only on the classic grid.
    ''' </summary>
    Private mvarFlexClassicQuelle As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic = Nothing
    Private mvarFlexNonClassicQuelle As C1.Win.C1FlexGrid.C1FlexGrid = Nothing
    Private IsClassic As Boolean = False
    Public WriteOnly Property QuellFlex As Object
        Set(value As Object)
            ' The type check is exact, so a subclass of either grid matches neither branch and
            ' leaves both fields and IsClassic unchanged. value must not be Nothing, because
            ' calling GetType on Nothing throws a NullReferenceException.
            If value.GetType Is GetType(C1.Win.C1FlexGrid.Classic.C1FlexGridClassic) Then
                IsClassic = True
                mvarFlexClassicQuelle = value
            ElseIf value.GetType Is GetType(C1.Win.C1FlexGrid.C1FlexGrid) Then
                IsClassic = False
                mvarFlexNonClassicQuelle = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Resets the list to a header row and a narrow fixed column, then adds the SPALTENNAME and
    ''' SICHTBAR columns with translated captions. It runs again before every refill, from Load,
    ''' MoveCols and loading a stored layout.
    ''' </summary>
    Private Sub init_FlexClassicMain()
        With FlexClassicMain
            ' The handler is detached while rows and columns are rebuilt, so the status-bar code
            ' never reads a half-built layout. Re-adding it afterwards leaves the number of
            ' subscriptions unchanged.
            RemoveHandler FlexClassicMain.AfterRowColChange, AddressOf FlexClassicMain_AfterRowColChange
            .Rows = 1
            .FixedRows = 1

            .Cols = 1
            .FixedCols = 1
            .ColKey(0) = "FIXEDCOL"
            .ColWidth(.ColIndex("FIXEDCOL")) = 25

            .Cols += 1
            .ColKey(.Cols - 1) = "SPALTENNAME"
            .TextMatrix(0, .Cols - 1) = ModAllgTranNet.Trt("Spaltenname")

            .Cols += 1
            .ColKey(.Cols - 1) = "SICHTBAR"
            .TextMatrix(0, .Cols - 1) = ModAllgTranNet.Trt("Sichtbar")
            ' A Boolean data type makes the cells show as checkboxes, with cell text "True" or
            ' "False". AfterEdit relies on that text.
            .ColDataType(.Cols - 1) = GetType(Boolean)

            ' AfterRowColChange later looks up this image by the key "flex_arrow".
            imlFlex.Images.Add("flex_arrow", My.Resources.flex_arrow)

            AddHandler FlexClassicMain.AfterRowColChange, AddressOf FlexClassicMain_AfterRowColChange
        End With

    End Sub

    ''' <summary>
    ''' Adds one list row for each source column that has a name and non-empty header text in row 0.
    ''' Columns without a caption are left out, so list rows need not line up one-to-one with source
    ''' column indexes.
    ''' </summary>
    Private Sub fill_FlexClassicMain()
        If IsClassic Then
            With mvarFlexClassicQuelle
                ' The list is cut back to its header row before refilling, so repeated calls never
                ' duplicate entries.
                FlexClassicMain.Rows = 1

                For Each c As C1.Win.C1FlexGrid.Column In .ColumnCollection
                    If c.Name <> "" AndAlso
                        .TextMatrix(0, .ColIndex(c.Name)) <> "" Then
                        FlexClassicMain.Rows += 1

                        FlexClassicMain.TextMatrix(FlexClassicMain.Rows - 1,
                                           FlexClassicMain.ColIndex("SPALTENNAME")) = .TextMatrix(0, .ColIndex(c.Name))
                        FlexClassicMain.TextMatrix(FlexClassicMain.Rows - 1,
                                           FlexClassicMain.ColIndex("SICHTBAR")) = c.Visible.ToString()
                        ' RowData keeps the source column key, because the caption shown can be
                        ' edited. Every later lookup into the source grid uses this key.
                        FlexClassicMain.RowData(FlexClassicMain.Rows - 1) = c.Name
                        ' Columns whose key starts with "$" get sperrFarbeFlex as the back colour
                        ' of their name cell. BeforeEdit compares against that colour to block
                        ' renaming; their checkbox stays editable. Example: keys "BETRAG" and
                        ' "$ID" give two rows, and only the second name cell is locked.
                        If c.Name.StartsWith("$") Then
                            FlexClassicMain.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, FlexClassicMain.Rows - 1, FlexClassicMain.ColIndex("SPALTENNAME")) = sperrFarbeFlex
                        End If
                    End If
                Next

                FlexNetSpaltenOptimierenAuchVergroessern(FlexClassicMain, 0, 0)
            End With

        End If
        ' Runs even when the source is not a classic grid, so the form is still sized to the list,
        ' which then shows only its header.
        FensterGroesseAnpassenAnFlex(Me, FlexClassicMain, ToolStrip1.Size.Height, StatusStrip1.Height + ToolStrip1.Top)
    End Sub
    ''' <summary>
    ''' Pushes a finished list edit back to the source grid. A checkbox edit toggles the column's
    ''' visibility there, and a name edit changes its header caption.
    ''' </summary>
    Private Sub FlexClassicMain_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexClassicMain.AfterEdit
        If IsClassic Then
            If e.Col = FlexClassicMain.ColIndex("SICHTBAR") Then
                Dim mvarSpalte = FlexClassicMain.RowData(e.Row).ToString
                ' Despite its name, this holds the hidden state passed to ColHidden. Example:
                ' ticking the box leaves cell text "True", which gives False, so the column is
                ' shown.
                Dim mvarSichtbar As Boolean = Not CBool(FlexClassicMain.TextMatrix(e.Row, e.Col).ToString)
                mvarFlexClassicQuelle.ColHidden(mvarFlexClassicQuelle.ColIndex(mvarSpalte)) = mvarSichtbar
                ' The rules below run only when bIstEntwicklungNET() is false, only when a column
                ' was just made visible, and only when the source grid is named
                ' C1FlexGridClassicDetail (in any case).
                If Not bIstEntwicklungNET() Then
                    If Not mvarSichtbar Then
                        If mvarFlexClassicQuelle.Name.ToUpper = "C1FlexGridClassicDetail".ToUpper Then
                            '############ Diese Spalte weg und andere wieder anzeigen
                            Select Case mvarSpalte.ToUpper
                                ' Showing DIMENSION hides DIMENSIONONLY and KENNWERTONLY, and sets
                                ' their checkbox cells to FALSE so the list still matches the
                                ' source.
                                Case "DIMENSION"
                                    mvarFlexClassicQuelle.ColHidden(mvarFlexClassicQuelle.ColIndex("DIMENSIONONLY")) = True
                                    mvarFlexClassicQuelle.ColHidden(mvarFlexClassicQuelle.ColIndex("KENNWERTONLY")) = True
                                    Dim iRowIndex As Integer = -1
                                    iRowIndex = FlexClassicMain.FindRow("DIMENSIONONLY")
                                    FlexClassicMain.TextMatrix(iRowIndex, e.Col) = "FALSE"
                                    iRowIndex = FlexClassicMain.FindRow("KENNWERTONLY")
                                    FlexClassicMain.TextMatrix(iRowIndex, e.Col) = "FALSE"
                                ' Showing either DIMENSIONONLY or KENNWERTONLY hides DIMENSION,
                                ' and its checkbox is cleared the same way.
                                Case "DIMENSIONONLY", "KENNWERTONLY"
                                    mvarFlexClassicQuelle.ColHidden(mvarFlexClassicQuelle.ColIndex("DIMENSION")) = True
                                    Dim iRowIndex As Integer = -1
                                    iRowIndex = FlexClassicMain.FindRow("DIMENSION")
                                    FlexClassicMain.TextMatrix(iRowIndex, e.Col) = "FALSE"
                                Case Else
                            End Select
                        End If

                    End If
                End If

            End If
            If e.Col = FlexClassicMain.ColIndex("SPALTENNAME") Then
                Dim mvarSpalte = FlexClassicMain.RowData(e.Row).ToString
                Dim mvarSpaltenName As String = FlexClassicMain.TextMatrix(e.Row, e.Col)
                ' Semicolons, commas and colons in a new caption become underscores. Example:
                ' "Menge;Stk" becomes "Menge_Stk".
                If mvarSpaltenName.Contains(";") Or mvarSpaltenName.Contains(",") Or mvarSpaltenName.Contains(":") Then
                    mvarSpaltenName = mvarSpaltenName.Replace(";", "_")
                    mvarSpaltenName = mvarSpaltenName.Replace(",", "_")
                    mvarSpaltenName = mvarSpaltenName.Replace(":", "_")
                End If
                ' A blank or all-space caption falls back to the text BeforeEdit saved in Tag, so
                ' the edit is undone.
                If mvarSpaltenName.Trim = "" Then mvarSpaltenName = FlexClassicMain.Tag.ToString
                ' The caption goes into the last fixed row of the source. fill_FlexClassicMain
                ' reads captions from row 0, so both refer to the same row when the source has
                ' exactly one fixed row.
                mvarFlexClassicQuelle.TextMatrix(mvarFlexClassicQuelle.FixedRows - 1, mvarFlexClassicQuelle.ColIndex(mvarSpalte)) = mvarSpaltenName
                FlexClassicMain.TextMatrix(e.Row, e.Col) = mvarSpaltenName
                ' Moving away and back forces AfterRowColChange to run again, so the status bar
                ' shows the new caption at once.
                FlexClassicMain.Row = -1
                FlexClassicMain.Row = e.Row
            End If

        End If

    End Sub
    ''' <summary>
    ''' Refreshes the row marker through AfterRowColChangeNet and then writes the status bar. The
    ''' caption text is set only while a data row is current; otherwise it stays a single blank.
    ''' </summary>
    Private Sub FlexClassicMain_AfterRowColChange(sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles FlexClassicMain.AfterRowColChange
        AfterRowColChangeNet(FlexClassicMain, e, imlFlex.Images.Item("flex_arrow"))
        ' ############## Statuszeile #########################
        Dim mvarLBAktDetailAnzeigeText As String = " "
        With FlexClassicMain
            If .Row >= .FixedRows And .Row <= .Rows - 1 Then
                mvarLBAktDetailAnzeigeText = Trt("Spalte") & ": " & .TextMatrix(.Row, .ColIndex("SPALTENNAME"))
            End If
        End With
        Dim mvarLBPositionText As String = ""
        With FlexClassicMain
            ' In Visual Basic the arithmetic is done before the & joins. Example: FixedRows 1,
            ' Rows 6, Row 3 gives "3 / 5".
            mvarLBPositionText = .Row - .FixedRows + 1 & " / " & .Rows - 1 - .FixedRows + 1
        End With

        SetStatusBarLabels(mvarLBAktDetailAnzeigeText, mvarLBPositionText)
    End Sub

    ''' <summary>
    ''' The list layout must exist before filling, and TransForm runs last, over the finished form.
    ''' </summary>
    Private Sub frmDatenfelderEinstellen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        init_FlexClassicMain()

        fill_FlexClassicMain()

        TransForm(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Saves the cell's current text in Tag for AfterEdit's blank-caption fallback. It cancels the
    ''' edit when the cell carries the locked colour set for "$" columns.
    ''' </summary>
    Private Sub FlexClassicMain_BeforeEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexClassicMain.BeforeEdit
        With FlexClassicMain
            .Tag = .TextMatrix(e.Row, e.Col)
            If .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, e.Row, e.Col, e.Row, e.Col).Equals(sperrFarbeFlex) Then
                e.Cancel = True
            End If
        End With
    End Sub
    ''' <summary>
    ''' Stretches the list to fill the space between the tool strip and the status strip, then
    ''' redraws the status bar for the new width.
    ''' </summary>
    Private Sub frmDatenfelderEinstellen_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' ##########################################################################################
        ' ###
        ' ### ToolStrip, StatusStrip,  MenuStrip sollen automatisch bei Größenamnderung verrutschen
        ' ###
        ' ##########################################################################################
        With FlexClassicMain
            ' size Control Quelle, relativ zum Parent
            .Top = ToolStrip1.Top + ToolStrip1.Height
            .Left = ToolStrip1.Left
            .Width = ToolStrip1.Width
            ' Example: ClientSize.Height 500, tool strip at top 0 with height 25, and a status
            ' strip 22 high give a list height of 453.
            .Height = Me.ClientSize.Height - (ToolStrip1.Top + ToolStrip1.Height) - StatusStrip1.Height
        End With

        ' ############## Statuszeile #########################
        Dim mvarLBAktDetailAnzeigeText As String = " "
        With FlexClassicMain
            If .Row >= .FixedRows And .Row <= .Rows - 1 Then
                mvarLBAktDetailAnzeigeText = Trt("Spalte") & ": " & .TextMatrix(.Row, .ColIndex("SPALTENNAME"))
            End If
        End With
        Dim mvarLBPositionText As String = ""
        With FlexClassicMain
            ' The position text is worked out the same way as in AfterRowColChange.
            mvarLBPositionText = .Row - .FixedRows + 1 & " / " & .Rows - 1 - .FixedRows + 1
        End With

        SetStatusBarLabels(mvarLBAktDetailAnzeigeText, mvarLBPositionText)
    End Sub
    Private Sub TSBCloseApp_Click(sender As Object, e As EventArgs) Handles TSBCloseApp.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Widens the detail label to the status strip width minus a 20-pixel margin. When position
    ''' text is given, that label's width is also taken off. Example: strip width 600 and position
    ''' label width 80 leave 500 for the detail text.
    ''' </summary>
    Private Sub SetStatusBarLabels(parLBAktDetailAnzeigeText As String, parLBPositionText As String)
        Dim iAbstand As Integer = 20

        LBAktDetailAnzeige.Visible = True
        LBAktDetailAnzeige.Text = parLBAktDetailAnzeigeText
        LBAktDetailAnzeige.Width = StatusStrip1.Width - iAbstand

        ' With empty position text, the position label is hidden and takes no width from the
        ' detail label.
        If parLBPositionText <> "" Then
            LBPosition.Visible = True
            LBPosition.Text = parLBPositionText
            LBAktDetailAnzeige.Width = LBAktDetailAnzeige.Width - LBPosition.Width
        Else
            LBPosition.Visible = False
            LBPosition.Text = parLBPositionText
        End If
    End Sub

    Private Sub TSBMoveDown_Click(sender As Object, e As EventArgs) Handles TSBMoveDown.Click
        MoveCols(1)
    End Sub

    Private Sub TSBMoveUp_Click(sender As Object, e As EventArgs) Handles TSBMoveUp.Click
        MoveCols(-1)
    End Sub
    ''' <summary>
    ''' Shifts each selected source column by one place, either up (-1) or down (+1), then rebuilds
    ''' the list and moves the selection with it.
    ''' </summary>
    Private Sub MoveCols(parRelativePosition As Integer)
        With FlexClassicMain
            Dim iRantang As Integer = 0
            Dim iRend As Integer = 0
            iRantang = Math.Min(.Selection.r1, .Selection.r2)
            iRend = Math.Max(.Selection.r1, .Selection.r2)
            ' A selection that touches row 0, the header row, falls back to the current row alone.
            If iRantang = 0 Or iRend = 0 Then
                iRantang = .Row
                iRend = .Row
            End If
            If iRantang > 0 And iRend > 0 Then
                ' Nothing moves when the block already touches the first data row and the move is
                ' up, or the last row and the move is down.
                If (parRelativePosition < 0 AndAlso iRantang = .FixedRows) OrElse
                   (parRelativePosition > 0 AndAlso iRend = .Rows - 1) Then
                    Exit Sub
                End If
                If parRelativePosition < 0 Then
                    ' When moving up, the columns are handled from top to bottom, so each one
                    ' drops into the slot its upper neighbour has just left.
                    For iR As Integer = iRantang To iRend
                        If IsClassic Then
                            Dim mvarSpalte As String = .RowData(iR)
                            Dim mvarOldIndex = mvarFlexClassicQuelle.ColIndex(mvarSpalte)
                            ' The new position is worked out from the source column index, not
                            ' from the list row. This uses the key stored in RowData.
                            mvarFlexClassicQuelle.ColPosition(mvarOldIndex) = mvarOldIndex + parRelativePosition
                        End If
                    Next
                ElseIf parRelativePosition > 0 Then
                    ' When moving down, the columns are handled from bottom to top, so the lowest
                    ' one moves first and an upper column never jumps over its selected neighbour.
                    For iR As Integer = iRend To iRantang Step -1
                        If IsClassic Then
                            Dim mvarSpalte As String = .RowData(iR)
                            Dim mvarOldIndex = mvarFlexClassicQuelle.ColIndex(mvarSpalte)
                            mvarFlexClassicQuelle.ColPosition(mvarOldIndex) = mvarOldIndex + parRelativePosition
                        End If
                    Next
                End If
                init_FlexClassicMain()

                fill_FlexClassicMain()

                ' Example: rows 2 to 3 moved up end with rows 1 to 2 selected, over the same
                ' column.
                .Row = iRantang + parRelativePosition
                .Select(.Row, .Col, iRend + parRelativePosition, .Col)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Sets up one of three submenus for the five stored layout slots, according to the mode LADEN,
    ''' SPEICHERN or LOESCHEN. The array from GetAnsichtenC1FlexGridClassicDetail is read at indexes
    ''' 0 to 4, so it needs at least five entries.
    ''' </summary>
    Private Sub init_TSMIDateiAnsicht(parLadenSpeichernLoeschen As String)
        Dim ansichten As String() = {}
        ansichten = GetAnsichtenC1FlexGridClassicDetail()

        Select Case parLadenSpeichernLoeschen.ToUpper
            ' For loading, a filled slot is enabled and checked and carries the stored layout
            ' string in Tag. An empty slot is disabled and its Tag is cleared.
            Case "LADEN"
                For i As Integer = 0 To 4
                    If ansichten(i) <> "" Then
                        Select Case i
                            Case 0
                                With TSMIlAnsicht1
                                    .Enabled = True
                                    .Checked = True
                                    .Tag = ansichten(i)
                                End With
                            Case 1
                                With TSMIlAnsicht2
                                    .Enabled = True
                                    .Checked = True
                                    .Tag = ansichten(i)
                                End With
                            Case 2
                                With TSMIlAnsicht3
                                    .Enabled = True
                                    .Checked = True
                                    .Tag = ansichten(i)
                                End With
                            Case 3
                                With TSMIlAnsicht4
                                    .Enabled = True
                                    .Checked = True
                                    .Tag = ansichten(i)
                                End With
                            Case 4
                                With TSMIlAnsicht5
                                    .Enabled = True
                                    .Checked = True
                                    .Tag = ansichten(i)
                                End With
                            Case Else

                        End Select
                    Else
                        Select Case i
                            Case 0
                                With TSMIlAnsicht1
                                    .Enabled = False
                                    .Checked = False
                                    .Tag = ""
                                End With
                            Case 1
                                With TSMIlAnsicht2
                                    .Enabled = False
                                    .Checked = False
                                    .Tag = ""
                                End With
                            Case 2
                                With TSMIlAnsicht3
                                    .Enabled = False
                                    .Checked = False
                                    .Tag = ""
                                End With
                            Case 3
                                With TSMIlAnsicht4
                                    .Enabled = False
                                    .Checked = False
                                    .Tag = ""
                                End With
                            Case 4
                                With TSMIlAnsicht5
                                    .Enabled = False
                                    .Checked = False
                                    .Tag = ""
                                End With
                            Case Else

                        End Select
                    End If

                Next

            ' For saving, every slot stays enabled so any slot can be overwritten, and the check
            ' mark shows which ones are already in use. Tag holds the slot number, 1 to 5.
            Case "SPEICHERN"
                For i As Integer = 0 To 4
                    If ansichten(i) <> "" Then
                        Select Case i
                            Case 0
                                With TSMIsAnsicht1
                                    .Enabled = True
                                    .Checked = True
                                    .Tag = i + 1
                                End With
                            Case 1
                                With TSMIsAnsicht2
                                    .Enabled = True
                                    .Checked = True
                                    .Tag = i + 1
                                End With
                            Case 2
                                With TSMIsAnsicht3
                                    .Enabled = True
                                    .Checked = True
                                    .Tag = i + 1
                                End With
                            Case 3
                                With TSMIsAnsicht4
                                    .Enabled = True
                                    .Checked = True
                                    .Tag = i + 1
                                End With
                            Case 4
                                With TSMIsAnsicht5
                                    .Enabled = True
                                    .Checked = True
                                    .Tag = i + 1
                                End With
                            Case Else

                        End Select
                    Else
                        Select Case i
                            Case 0
                                With TSMIsAnsicht1
                                    .Enabled = True
                                    .Checked = False
                                    .Tag = i + 1
                                End With
                            Case 1
                                With TSMIsAnsicht2
                                    .Enabled = True
                                    .Checked = False
                                    .Tag = i + 1
                                End With
                            Case 2
                                With TSMIsAnsicht3
                                    .Enabled = True
                                    .Checked = False
                                    .Tag = i + 1
                                End With
                            Case 3
                                With TSMIsAnsicht4
                                    .Enabled = True
                                    .Checked = False
                                    .Tag = i + 1
                                End With
                            Case 4
                                With TSMIsAnsicht5
                                    .Enabled = True
                                    .Checked = False
                                    .Tag = i + 1
                                End With
                            Case Else

                        End Select
                    End If

                Next


            ' For deleting, only filled slots are enabled. Tag holds the slot number, 1 to 5, the
            ' same as for saving.
            Case "LOESCHEN"
                For i As Integer = 0 To 4
                    If ansichten(i) <> "" Then
                        Select Case i
                            Case 0
                                With TSMIdAnsicht1
                                    .Enabled = True
                                    .Checked = True
                                    .Tag = i + 1
                                End With
                            Case 1
                                With TSMIdAnsicht2
                                    .Enabled = True
                                    .Checked = True
                                    .Tag = i + 1
                                End With
                            Case 2
                                With TSMIdAnsicht3
                                    .Enabled = True
                                    .Checked = True
                                    .Tag = i + 1
                                End With
                            Case 3
                                With TSMIdAnsicht4
                                    .Enabled = True
                                    .Checked = True
                                    .Tag = i + 1
                                End With
                            Case 4
                                With TSMIdAnsicht5
                                    .Enabled = True
                                    .Checked = True
                                    .Tag = i + 1
                                End With
                            Case Else

                        End Select
                    Else
                        Select Case i
                            Case 0
                                With TSMIdAnsicht1
                                    .Enabled = False
                                    .Checked = False
                                    .Tag = i + 1
                                End With
                            Case 1
                                With TSMIdAnsicht2
                                    .Enabled = False
                                    .Checked = False
                                    .Tag = i + 1
                                End With
                            Case 2
                                With TSMIdAnsicht3
                                    .Enabled = False
                                    .Checked = False
                                    .Tag = i + 1
                                End With
                            Case 3
                                With TSMIdAnsicht4
                                    .Enabled = False
                                    .Checked = False
                                    .Tag = i + 1
                                End With
                            Case 4
                                With TSMIdAnsicht5
                                    .Enabled = False
                                    .Checked = False
                                    .Tag = i + 1
                                End With
                            Case Else

                        End Select
                    End If

                Next


        End Select

    End Sub

    ''' <summary>
    ''' Applies the layout string from the clicked item's Tag to the source grid, then rebuilds the
    ''' list so it shows the new order, captions and visibility.
    ''' </summary>
    Private Sub TSMIlAnsichtX_Click(sender As Object, e As EventArgs) Handles TSMIlAnsicht1.Click, TSMIlAnsicht2.Click, TSMIlAnsicht3.Click, TSMIlAnsicht4.Click, TSMIlAnsicht5.Click
        Dim mvarAnsicht As String = CType(sender, ToolStripMenuItem).Tag.ToString
        LoadSettingStringToFlex(mvarFlexClassicQuelle, mvarAnsicht)

        init_FlexClassicMain()

        fill_FlexClassicMain()
    End Sub

    Private Sub TSMIsAnsichtX_Click(sender As Object, e As EventArgs) Handles TSMIsAnsicht1.Click, TSMIsAnsicht2.Click, TSMIsAnsicht3.Click, TSMIsAnsicht4.Click, TSMIsAnsicht5.Click
        ' Tag holds the Integer slot number set by init_TSMIDateiAnsicht.
        Dim mvarAnsichtNr As Integer = CType(sender, ToolStripMenuItem).Tag
        ' Captures the source grid's current layout as a string and stores it under that slot
        ' number.
        Dim mvarAnsicht As String = BuildSettingsStringOfFlex(mvarFlexClassicQuelle)
        SetAnsichtenC1FlexGridClassicDetail(mvarAnsichtNr, mvarAnsicht)
    End Sub

    Private Sub TSMIdAnsichtX_Click(sender As Object, e As EventArgs) Handles TSMIdAnsicht1.Click, TSMIdAnsicht2.Click, TSMIdAnsicht3.Click, TSMIdAnsicht4.Click, TSMIdAnsicht5.Click
        Dim mvarAnsichtNr As Integer = CType(sender, ToolStripMenuItem).Tag
        Dim mvarAnsicht As String = ""
        ' Storing an empty string empties the slot. The next time the menus open,
        ' init_TSMIDateiAnsicht treats that slot as unused.
        SetAnsichtenC1FlexGridClassicDetail(mvarAnsichtNr, mvarAnsicht)
    End Sub

    ''' <summary>
    ''' The submenus are rebuilt each time they open, so they show saves and deletes made since the
    ''' last time.
    ''' </summary>
    Private Sub TSMIAnsichtLaden_DropDownOpening(sender As Object, e As EventArgs) Handles TSMIAnsichtLaden.DropDownOpening
        init_TSMIDateiAnsicht("LADEN")
    End Sub

    Private Sub TSMIAnsichtSpeichernUnter_DropDownOpening(sender As Object, e As EventArgs) Handles TSMIAnsichtSpeichernUnter.DropDownOpening
        init_TSMIDateiAnsicht("SPEICHERN")
    End Sub

    Private Sub TSMIAnsichtLoeschen_DropDownOpening(sender As Object, e As EventArgs) Handles TSMIAnsichtLoeschen.DropDownOpening
        init_TSMIDateiAnsicht("LOESCHEN")
    End Sub
End Class
