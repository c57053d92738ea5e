' Shows a selection dialog whose grid is filled from one of three sources, picked by
' typeOfObjects: LV headers or estimates from CollOfSingleDBObjects, or projects from
' CollOfHashtable. The caller sets the public fields before showing the form; Load builds the
' grid, sizes the window and moves to the requested ID. OK writes the chosen row's RowData into
' RetID and a comma-joined list into RetIDs and sets bOk, while cancel resets both results.
' Toolbar toggles allow editing or deleting rows, type-to-search runs through clsSearchInFlexC,
' and each row change refreshes the "row / total" status label.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic

Public Class frmAuswahl

    Public bWithEdit As Boolean = False 'Die Funktionen bleiben aus parameter/Optionsgründen
    Public bWithDelete As Boolean = False 'erhalten, werden aber gegebenfalls auf False gesetzt
    Public bWithNeu As Boolean = False 'und Controls damit Enabled false gesetzt , wenn der
    'entsprechende Button unsichtbar ist. 
    Public bWithMultilineSelect As Boolean = False
    ''' <summary>
    ''' Compared by identity with GetType in fillFlexAuswahl; a type matching none of the three
    ''' branches leaves the grid with no rows or columns.
    ''' </summary>
    Public typeOfObjects As Type
    ''' <summary>
    ''' For LV headers or estimates; TSBDelete expects items keyed "I" plus the ID, e.g. "I42".
    ''' </summary>
    Public CollOfSingleDBObjects As Collection
    ''' <summary>
    ''' Zero skips positioning; a positive value is handed to FindRow after the grid is filled.
    ''' </summary>
    Public lIDToPositionTo As Integer = 0
    ''' <summary>
    ''' Stays 0 when the dialog is cancelled; otherwise it is the RowData (object ID) of the current
    ''' row.
    ''' </summary>
    Public RetID As Integer = 0 'LVPos.ID
    Public RetIDs As String = "" 'LVPos.ID1, LVPos.ID2..
    ''' <summary>
    ''' Project rows, each read with the upper-case keys "ID", "PRONR" and "PROBEZ".
    ''' </summary>
    Public CollOfHashtable As List(Of Hashtable)
    Public ParentIDfuerKostengruppen As Long
    Public MaxStufeFuerKostengruppen As Long = 0
    ''' <summary>
    ''' Set only by btnOk_Click, so the caller can tell a confirmed choice from a closed window.
    ''' </summary>
    Public bOk As Boolean = False

    Private ImageFlexArrow As Drawing.Image = Nothing

    Const neuSchaetzparamDummy = ""
    Const neuDINNummerDummy = ""
    Const neuDimensionDummy = ""

    ''' <summary>
    ''' Set to True by turning on edit mode or by deleting a row, and exposed through
    ''' HatListeBearbeitet.
    ''' </summary>
    Private mvarHatListeBearbeitet As Boolean = False
    ''' <summary>
    ''' Lower bound applied after the window is sized to the grid, so narrow lists still get a
    ''' usable dialog.
    ''' </summary>
    Private minFensterWidth As Integer = 400

    Public ReadOnly Property HatListeBearbeitet() As Boolean

        Get
            Return mvarHatListeBearbeitet
        End Get


    End Property


    ''' <summary>
    ''' Registers the row-marker image under the key "flex_arrow", which the row-change handler
    ''' later reads.
    ''' </summary>
    Private Sub fill_imlFlexAuswahl()
        imlFlexAuswahl.Images.Clear()
        imlFlexAuswahl.Images.Add("flex_arrow", My.Resources.flex_arrow)
    End Sub

    Private Sub frmAuswahl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Load übersetzen
        TransForm(Me, Nothing)
        Me.fill_imlFlexAuswahl()
        Call fillFlexAuswahl()

        'StatusLabels:
        Dim LBAktDetailAnzeigeText As String = " "
        Dim LBPositionText As String = ""
        With FlexAuswahl
            ' One-based position among data rows, e.g. Row 1, FixedRows 1, Rows 11 gives "1 / 10".
            LBPositionText = (.Row - .FixedRows + 1).ToString() + " / " + (.Rows - 1 - .FixedRows + 1).ToString()
        End With
        SetStatusBarLabels(LBAktDetailAnzeigeText, LBPositionText)
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch for the source chosen by typeOfObjects, then sizes the window
    ''' and sets the starting row. Toolbar buttons are enabled from the bWith flags.
    ''' </summary>
    Private Sub fillFlexAuswahl()
        ' Detached while rows and columns are rebuilt so the row-change handler does not run on a
        ' half-built grid; it is attached again after sizing.
        RemoveHandler FlexAuswahl.AfterRowColChange, AddressOf Me.FlexAuswahl_AfterRowColChange
        Dim bHatRowPositionToParentID As Boolean = False
        TSBEdit.Enabled = bWithEdit
        TSBNeu.Enabled = bWithNeu
        TSBDelete.Enabled = bWithDelete

        If bWithMultilineSelect Then
            FlexAuswahl.SelectionMode = SelModeSettings.flexSelectionListBox
        End If

        With FlexAuswahl
            ' Clearing first means a list with neither collection set still ends up empty rather
            ' than showing earlier contents.
            .Rows = 0 : .Cols = 0
        End With

        If Not CollOfSingleDBObjects Is Nothing Then
            If typeOfObjects Is GetType(cBaseLVHeader) Then
                ' Only replaces a blank or designer-default caption, so a caller may set its own
                ' title before showing the form.
                If Me.Text = "" Or Me.Text = "Form1" Then
                    Me.Text = Trt("LV Auswahl")
                End If
                With FlexAuswahl
                    .Rows = 0 : .Cols = 0
                    ' Row 0 becomes the header row and column 0 the fixed marker column; data
                    ' columns are appended after it.
                    .Rows = 1 : .Cols = 1

                    'Breitenangaben
                    .ColWidth(0) = FIXED_COL_WIDTH

                    'fixierte Spalten 
                    .FixedCols = 1 'damit die Spalte 1 nicht weggescrollt werden kann
                    .FixedRows = 1

                    .Cols = .Cols + 1 : .ColKey(.Cols - 1) = "LVNR" : .TextMatrix(0, .Cols - 1) = Trt("LV-Nr") : .ColAlignment(.Cols - 1) = AlignmentSettings.flexAlignLeftCenter
                    .Cols = .Cols + 1 : .ColKey(.Cols - 1) = "LVBEZEICHNUNG" : .TextMatrix(0, .Cols - 1) = Trt("Bezeichnung") : .ColAlignment(.Cols - 1) = AlignmentSettings.flexAlignLeftCenter
                    For Each SDBObject As cBaseLVHeader In CollOfSingleDBObjects
                        .Rows = .Rows + 1
                        ' RowData carries the object ID; btnOk and TSBDelete read the selection
                        ' back from here, never from the visible text.
                        .RowData(.Rows - 1) = SDBObject.ID
                        .TextMatrix(.Rows - 1, .ColIndex("LVNR")) = SDBObject.LVNr
                        .TextMatrix(.Rows - 1, .ColIndex("LVBEZEICHNUNG")) = SDBObject.LVBezeichnung

                    Next
                End With
            End If
            If typeOfObjects Is GetType(cKoBKBNet) Then
                If Me.Text = "" Or Me.Text = "Form1" Then
                    Me.Text = Trt("Schätzungs Auswahl")
                End If

                With FlexAuswahl
                    .Rows = 0 : .Cols = 0
                    .Rows = 1 : .Cols = 1

                    'Breitenangaben
                    .ColWidth(0) = FIXED_COL_WIDTH

                    'fixierte Spalten 
                    .FixedCols = 1 'damit die Spalte 1 nicht weggescrollt werden kann
                    .FixedRows = 1

                    .Cols = .Cols + 1 : .ColKey(.Cols - 1) = "BEZEICHNUNG" : .TextMatrix(0, .Cols - 1) = Trt("Bezeichnung") : .ColAlignment(.Cols - 1) = AlignmentSettings.flexAlignLeftCenter
                    .Cols = .Cols + 1 : .ColKey(.Cols - 1) = "LFDNR" : .TextMatrix(0, .Cols - 1) = Trt("LfdNr")
                    .Cols = .Cols + 1 : .ColKey(.Cols - 1) = "NACHLBODERDIN" : .TextMatrix(0, .Cols - 1) = Trt("Art")


                    For Each SDBObject As cKoBKBNet In CollOfSingleDBObjects
                        .Rows = .Rows + 1
                        .RowData(.Rows - 1) = SDBObject.ID
                        .TextMatrix(.Rows - 1, .ColIndex("BEZEICHNUNG")) = SDBObject.Bezeichnung
                        .TextMatrix(.Rows - 1, .ColIndex("LFDNR")) = SDBObject.LfdNr.ToString
                        .TextMatrix(.Rows - 1, .ColIndex("NACHLBODERDIN")) = SDBObject.NachLBoderDIN
                    Next
                End With
            End If
        End If

        If Not CollOfHashtable Is Nothing Then
            If typeOfObjects Is GetType(cBaseProjekt) Then
                If Me.Text = "" Or Me.Text = "Form1" Then
                    Me.Text = Trt("Projektauswahl")
                End If
                With FlexAuswahl
                    .Rows = 0 : .Cols = 0
                    .Rows = 1 : .Cols = 1

                    'Breitenangaben
                    .ColWidth(0) = FIXED_COL_WIDTH

                    'fixierte Spalten 
                    .FixedCols = 1 'damit die Spalte 1 nicht weggescrollt werden kann
                    .FixedRows = 1

                    .Cols = .Cols + 1 : .ColKey(.Cols - 1) = "PRONR" : .TextMatrix(0, .Cols - 1) = Trt("Projekt-Nr.") : .ColAlignment(.Cols - 1) = AlignmentSettings.flexAlignLeftCenter
                    .Cols = .Cols + 1 : .ColKey(.Cols - 1) = "PROBEZ" : .TextMatrix(0, .Cols - 1) = Trt("Projektbezeichnung") : .ColAlignment(.Cols - 1) = AlignmentSettings.flexAlignLeftCenter

                    Dim lIDX As Integer = 0
                    ' Rows are allocated in one step (count plus header), so lIDX starts at 1 and
                    ' fills each data row in turn.
                    .Rows = CollOfHashtable.Count + 1

                    Dim Proj As Hashtable

                    For Each Proj In CollOfHashtable
                        lIDX += 1
                        ' The keys are written as upper-case strings, so the Hashtables must hold
                        ' their keys in upper case too.
                        .RowData(lIDX) = Proj.Item("ID".ToUpper)
                        .TextMatrix(lIDX, .ColIndex("PRONR")) = Proj.Item("ProNr".ToUpper).ToString
                        .TextMatrix(lIDX, .ColIndex("PROBEZ")) = Proj.Item("ProBez".ToUpper).ToString
                    Next

                End With

            End If
        End If


        ' Columns are fitted to content first, so the window size computed next can follow the
        ' grid's width.
        Call FlexNetSpaltenOptimierenAuchVergroessern(FlexAuswahl, 0, 0)
        Call FensterGroesseAnpassenAnFlex(Me, FlexAuswahl, ToolStrip1.Size.Height, StatusBar.Height)
        If Me.Width < minFensterWidth Then
            Me.Width = minFensterWidth
        End If
        AddHandler FlexAuswahl.AfterRowColChange, AddressOf Me.FlexAuswahl_AfterRowColChange


        ' Positioning only happens when there is at least one data row; with just the header, Row
        ' is left as it is.
        If FlexAuswahl.Rows > 1 And bHatRowPositionToParentID = False Then
            'damit erste Fixaktion durchläuft
            FlexAuswahl.Row = -1
            FlexAuswahl.Row = 1
            'wenn lIDToPositionTo verlangt wurde und vorhanden ist dorthin springen und ggf Flex-Arrows positionieren
            If lIDToPositionTo > 0 Then
                Dim iRow As Integer = FlexAuswahl.FindRow(lIDToPositionTo)
                ' Row 1 is already current, so only a hit on a later row needs another move.
                If iRow > 1 Then
                    FlexAuswahl.Row = iRow
                End If
            End If

        End If


        ' When the "all" button is shown, the dialog opens with every data row selected, through
        ' the same code path as a user click.
        If TSButtonAlle.Visible = True Then
            TSButtonAlle.Checked = True
            TSButtonAlle_Click(TSButtonAlle, Nothing)
        End If
    End Sub

#Region "Button Esc und Ok"
    Private Sub btnAbbruch_Click(sender As Object, e As EventArgs) Handles btnAbbruch.Click
        ' Cleared so the caller reads 0 and "" after a cancel, even if they held values before.
        Me.RetID = 0
        Me.RetIDs = ""
        ' Closing a dialog shown with ShowDialog keeps the form and its public result fields, so
        ' the caller can still read RetID and RetIDs.
        Me.Close()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        With FlexAuswahl
            ' Row is below 1 when no data row is current (header or -1), which is treated like
            ' cancel.
            If .Row < 1 Then '1 black, bestätigt trotzdem aktuelle Zeile
                btnAbbruch_Click(Nothing, Nothing)
                Exit Sub
            End If
            Me.RetID = .RowData(.Row)
            Me.bOk = True

            ' With several rows marked, their IDs are joined, e.g. rows with IDs 5 and 9 give
            ' "5,9"; the final Substring drops the trailing comma. Otherwise RetIDs is just RetID
            ' as text.
            If FlexAuswahl.SelectedRows > 1 Then
                For i As Integer = 0 To .SelectedRows - 1
                    Me.RetIDs &= .RowData(.SelectedRow(i)).ToString + ","
                Next

                Me.RetIDs = Me.RetIDs.Substring(0, Me.RetIDs.Length - 1)
            Else
                Me.RetIDs = Me.RetID.ToString
            End If

            Me.Close()
        End With

    End Sub
#End Region

#Region "Events und Procedures Flex"

    Private Sub FlexAuswahl_AfterEdit(sender As Object, e As RowColEventArgs) Handles FlexAuswahl.AfterEdit
        With FlexAuswahl
        End With
    End Sub

    Private Sub FlexAuswahl_AfterRowColChange(sender As Object, e As RangeEventArgs) Handles FlexAuswahl.AfterRowColChange
        ' The image is fetched from the list once and cached for later row changes.
        If ImageFlexArrow Is Nothing Then ImageFlexArrow = imlFlexAuswahl.Images.Item("flex_arrow")
        AfterRowColChangeNet(FlexAuswahl, e, ImageFlexArrow)

        ' Typed search text is discarded when the column changes, so typing starts a new search.
        If Not e.NewRange.c1 = e.OldRange.c1 Then clsSearchInFlexC.ClearBuffer()

        'StatusLabels:
        Dim LBAktDetailAnzeigeText As String = " "
        Dim LBPositionText As String = ""
        With FlexAuswahl
            LBPositionText = (.Row - .FixedRows + 1).ToString() + " / " + (.Rows - 1 - .FixedRows + 1).ToString()
        End With
        SetStatusBarLabels(LBAktDetailAnzeigeText, LBPositionText)

    End Sub

#End Region

#Region "Toolbar und Menü"

    Private Sub TSBOk_Click(sender As Object, e As EventArgs) Handles TSBOk.Click
        btnOk_Click(Nothing, Nothing)
    End Sub

    Private Sub TSBCloseApp_Click(sender As Object, e As EventArgs) Handles TSBCloseApp.Click
        btnAbbruch_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Puts the grid under the toolbar and stretches it to the full client height; changing the
    ''' grid's height here raises its own Resize, which then leaves room for the status bar.
    ''' </summary>
    Private Sub frmAuswahl_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        FlexAuswahl.Top = ToolStrip1.Height
        FlexAuswahl.Left = ToolStrip1.Left
        FlexAuswahl.Width = ToolStrip1.Width
        FlexAuswahl.Height = Me.ClientSize.Height - ToolStrip1.Height
    End Sub

    ''' <summary>
    ''' Checking the button opens keyboard and mouse editing and marks the list as edited;
    ''' unchecking makes the grid read-only again without resetting that mark.
    ''' </summary>
    Private Sub TSBEdit_Click(sender As Object, e As EventArgs) Handles TSBEdit.Click
        If TSBEdit.Checked Then
            mvarHatListeBearbeitet = True
            With FlexAuswahl
                .Editable = EditableSettings.flexEDKbdMouse
            End With
        Else
            With FlexAuswahl
                .Editable = EditableSettings.flexEDNone
            End With

        End If

    End Sub

    Private Sub TSBNeu_Click(sender As Object, e As EventArgs) Handles TSBNeu.Click
        'wird nicht verwendet, da sonst neu-defaults
    End Sub

    ''' <summary>
    ''' Deletes the current object through Loeschen, then removes it from the collection and the
    ''' grid. Rows whose RowData is 0 or less, and the header row, are left alone.
    ''' </summary>
    Private Sub TSBDelete_Click(sender As Object, e As EventArgs) Handles TSBDelete.Click
        mvarHatListeBearbeitet = True
        With FlexAuswahl
            If .Row > 0 Then
                If CLng(.RowData(.Row)) > 0 Then
                    ' The collection key is "I" plus the ID, e.g. ID 42 gives "I42"; Loeschen runs
                    ' before the entry is removed.
                    CType(CollOfSingleDBObjects.Item("I" & CLng(.RowData(.Row)).ToString), Qualevia.Allgemein.DB.SingleDBObj).Loeschen()
                    CollOfSingleDBObjects.Remove("I" & CLng(.RowData(.Row)).ToString)
                    .RemoveItem(.Row)

                End If

            End If

        End With

    End Sub


#End Region

    Private Sub FlexAuswahl_AfterSelChange(sender As Object, e As RangeEventArgs) Handles FlexAuswahl.AfterSelChange
        With Me.FlexAuswahl
            ' Keeps the "all" toggle in step with the grid: checked only when the count of
            ' selected rows equals the count of data rows.
            If .SelectedRows = .Rows - .FixedRows Then
                TSButtonAlle.Checked = True
            Else
                TSButtonAlle.Checked = False
            End If
        End With
    End Sub

    Private Sub FlexAuswahl_BeforeEdit(sender As Object, e As RowColEventArgs) Handles FlexAuswahl.BeforeEdit
        With FlexAuswahl
            'für Zurückschreiben bei Esc
            .Tag = .TextMatrix(e.Row, e.Col)
        End With

    End Sub


    ''' <summary>
    ''' Points the shared search helper at this grid and starts it with an empty buffer;
    ''' FlexAuswahl_Leave stops its timer again.
    ''' </summary>
    Private Sub FlexAuswahl_Enter(sender As Object, e As EventArgs) Handles FlexAuswahl.Enter
        clsSearchInFlexC.FlexGridClassic = FlexAuswahl
        clsSearchInFlexC.ClearBuffer()
        clsSearchInFlexC.FromBeginning = False
        clsSearchInFlexC.StartTimer()
    End Sub

    Private Sub FlexAuswahl_KeyDown(sender As Object, e As KeyEventArgs) Handles FlexAuswahl.KeyDown
        'reagieren auf Return, abweichende Richtungen möglich
        If e.KeyCode = Keys.Return Then

            ' Enter moves the cursor in the LeftRightDown order defined by the weiterschaltung
            ' setting.
            Dim mod1 As FlexCellWeiterschaltung = ModC1FlexNetC.FlexCellWeiterschaltung.LeftRightDown

            With FlexAuswahl
                ' Outside edit mode only cells painted in sperrFarbeFlex jump on; on other cells
                ' Return keeps its normal handling.
                If .Cell(CellPropertySettings.flexcpBackColor, .Row, .Col, .Row, .Col).Equals(sperrFarbeFlex) Then
                    Flex_PositionToNextEditableCell(FlexAuswahl, mod1, "")
                End If
            End With
        End If

    End Sub

    Private Sub FlexAuswahl_KeyDownEdit(sender As Object, e As KeyEditEventArgs) Handles FlexAuswahl.KeyDownEdit

        'reagieren auf Return, abweichende Richtungen möglich
        If e.KeyCode = Keys.Return Then
            ' Inside the editor, Return always moves on to the next editable cell.
            Dim mod1 As FlexCellWeiterschaltung = ModC1FlexNetC.FlexCellWeiterschaltung.LeftRightDown

            With FlexAuswahl
                Flex_PositionToNextEditableCell(FlexAuswahl, mod1, "")
            End With
        End If

    End Sub

    Private Sub FlexAuswahl_KeyPress(sender As Object, e As KeyPressEventArgs) Handles FlexAuswahl.KeyPress
        Dim R As Integer
        ' Each key is added to the buffer, and the search runs on the whole buffer; a result above
        ' 0 is a row, which is made current and scrolled into view.
        clsSearchInFlexC.Buffer &= e.KeyChar.ToString
        R = clsSearchInFlexC.Search(False)
        With Me.FlexAuswahl
            If R > 0 Then
                .Row = R
                Call Flex_MakeRowVisible(FlexAuswahl, .Row)
            End If
        End With
    End Sub

    Private Sub FlexAuswahl_KeyUp(sender As Object, e As KeyEventArgs) Handles FlexAuswahl.KeyUp
        ' Applies only at the bottom-right cell of the grid.
        If FlexAuswahl.Col = FlexAuswahl.Cols - 1 And FlexAuswahl.Row = FlexAuswahl.Rows - 1 Then
            If e.KeyCode = Keys.Return Then
                TSBNeu_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub TSTextBoxHierarchie_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TSTextBoxHierarchie.KeyPress
        'Die digits und control also backspace etc akzeptieren, alles ander nicht
        If Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            ' Setting KeyChar to the null character swallows the key, so the box accepts only
            ' digits and control keys such as Backspace.
            e.KeyChar = ChrW(0)
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Selects or clears every data row from FixedRows to the last row, following the button's
    ''' checked state; the header row is never touched.
    ''' </summary>
    Private Sub TSButtonAlle_Click(sender As Object, e As EventArgs) Handles TSButtonAlle.Click
        Dim i As Integer

        If TSButtonAlle.Checked Then
            With Me.FlexAuswahl
                For i = .FixedRows To .Rows - 1
                    .IsSelected(i) = True
                Next
            End With

        Else
            With Me.FlexAuswahl
                For i = .FixedRows To .Rows - 1
                    .IsSelected(i) = False
                Next
            End With
        End If

    End Sub

    ''' <summary>
    ''' The detail label takes the status bar width minus the 20-pixel offset, minus the position
    ''' label's width when that is shown, e.g. 500 - 20 - 80 = 400.
    ''' </summary>
    Private Sub SetStatusBarLabels(ByVal parLBAktDetailAnzeigeText As String, ByVal parLBPositionText As String)
        Dim Offset As Integer = 20 'wegen des ersten Kästchens mit Lupensymbol

        LBAktDetailAnzeige.Visible = True
        LBAktDetailAnzeige.Text = parLBAktDetailAnzeigeText
        LBAktDetailAnzeige.Width = StatusBar.Width - Offset

        If Not parLBPositionText = "" Then
            LBPosition.Visible = True
            LBPosition.Text = parLBPositionText
            LBAktDetailAnzeige.Width = LBAktDetailAnzeige.Width - LBPosition.Width
        Else
            ' An empty position text hides the label, so the detail label keeps its full width.
            LBPosition.Visible = False
            LBPosition.Text = parLBPositionText
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the same "row / total" text as Load, so the labels' widths follow the new bar
    ''' width.
    ''' </summary>
    Private Sub StatusBar_Resize(sender As Object, e As EventArgs) Handles StatusBar.Resize
        'StatusLabels:
        Dim LBAktDetailAnzeigeText As String = " "
        Dim LBPositionText As String = ""
        With FlexAuswahl
            LBPositionText = (.Row - .FixedRows + 1).ToString() + " / " + (.Rows - 1 - .FixedRows + 1).ToString()
        End With
        SetStatusBarLabels(LBAktDetailAnzeigeText, LBPositionText)
    End Sub

    Private Sub FlexAuswahl_Leave(sender As Object, e As EventArgs) Handles FlexAuswahl.Leave
        clsSearchInFlexC.EndTimer()
    End Sub

    ''' <summary>
    ''' Runs after every size change of the grid and recomputes its bounds so the status bar below
    ''' stays uncovered.
    ''' </summary>
    Private Sub FlexAuswahl_Resize(sender As Object, e As EventArgs) Handles FlexAuswahl.Resize
        FlexAuswahl.Top = ToolStrip1.Height
        FlexAuswahl.Left = ToolStrip1.Left
        FlexAuswahl.Width = ToolStrip1.Width
        FlexAuswahl.Height = Me.ClientSize.Height - ToolStrip1.Height - StatusBar.Height

    End Sub
End Class
