' A dialog lists a collection of objects in a FlexGrid, either cost-group detail lines (number,
' description, VAT rate) or cost-group heads (name, description), and stores each object's ID in
' the row's RowData. The caller sets the public fields before showing the form, and Load then
' builds the grid from them. OK writes the chosen ID or IDs back into RetID, RetIDs and bOk, and
' cancel clears them. When the edit, new or delete buttons are enabled, the grid writes detail
' changes straight to the database and keeps CollOfSingleDBObjects, keyed "I" & ID, in step.
' HatListeBearbeitet then tells the caller that the list may have changed.
Imports Qualevia.Allgemein.Base

Public Class frmAuswahl

    ''' <summary>
    ''' fillFlexAuswahl reads these flags to enable the toolbar buttons; bWithNeu also lets Enter in
    ''' the last cell append a row.
    ''' </summary>
    Public bWithEdit As Boolean = False
    Public bWithDelete As Boolean = False
    Public bWithNeu As Boolean = False
    Public bWithMultilineSelect As Boolean = False

    ''' <summary>
    ''' Picks one of two grid layouts; for any other type the grid is left with zero rows and
    ''' columns.
    ''' </summary>
    Public typeOfObjects As Type
    ''' <summary>
    ''' Each item must match typeOfObjects, because the fill loops cast every element;
    ''' TSBDelete_Click finds items by the key "I" &amp; ID.
    ''' </summary>
    Public CollOfSingleDBObjects As Collection
    ''' <summary>
    ''' ID of the row to select after filling; ignored when zero or when FindRow does not find it
    ''' past the first data row.
    ''' </summary>
    Public lIDToPositionTo As Integer = 0

    Public RetID As Integer = 0
    Public RetIDs As String = ""
    Public CollOfHashtable As List(Of Hashtable)

    ''' <summary>
    ''' Set as HeadID on every detail row that is created or saved, and in place before each Exist
    ''' check.
    ''' </summary>
    Public ParentIDfuerKostengruppen As Integer
    ''' <summary>
    ''' A nonzero value shows the select-all button and the hierarchy box, and fills the box with
    ''' this number.
    ''' </summary>
    Public MaxStufeFuerKostengruppen As Long = 0
    Public bOk As Boolean = False

    Public ImageFlexArrow As Image = Nothing

    Private Const neuSchaetzparamDummy As String = ""
    Private Const neuDINNummerDummy As String = ""
    Private Const neuDimensionDummy As String = ""

    ''' <summary>
    ''' Set by edit mode, new row and delete, and never reset, so it stays True for the rest of the
    ''' form's life.
    ''' </summary>
    Dim mvarHatListeBearbeitet As Boolean = False

    ''' <summary>
    ''' TransForm runs before the grid is filled, so the filled grid cannot be touched by what
    ''' TransForm does to the form.
    ''' </summary>
    Private Sub frmAuswahl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TransForm(Me, Nothing)
        fillFlexAuswahl()
    End Sub

    Private Sub fillFlexAuswahl()

        ' Detached while rows are rebuilt so AfterRowColChangeNet does not run for every
        ' intermediate row; it is attached again just before the final selection is made.
        RemoveHandler FlexAuswahl.AfterRowColChange, AddressOf FlexAuswahl_AfterRowColChange

        Dim toHandleNeu As Boolean = False

        Me.TSBEdit.Enabled = Me.bWithEdit
        Me.TSBNeu.Enabled = Me.bWithNeu
        Me.TSBDelete.Enabled = Me.bWithDelete

        ' List-box selection is what lets SelectedRows exceed one, which btnOk_Click turns into a
        ' comma-separated RetIDs.
        If bWithMultilineSelect Then
            Me.FlexAuswahl.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionListBox
        End If

        With Me.FlexAuswahl
            .Rows = 0
            .Cols = 0

            If Not CollOfSingleDBObjects Is Nothing Then
                If Me.typeOfObjects Is GetType(cKoKostenGrpDetail) Then

                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("Kostengruppenzeilen bearbeiten")
                    End If

                    If MaxStufeFuerKostengruppen <> 0 Then
                        Me.TSButtonAlle.Visible = True
                        Me.TSLabelHierarchie.Visible = True
                        Me.TSTextBoxHierarchie.Visible = True
                        Me.TSTextBoxHierarchie.Text = MaxStufeFuerKostengruppen.ToString
                    End If

                    With Me.FlexAuswahl
                        .Rows = 0
                        .Cols = 0
                        .Rows = 1
                        .Cols = 1
                        ' Column 0 is a fixed, 25-wide marker column with one fixed header row;
                        ' data columns are appended after it and always addressed through ColKey,
                        ' not by position.
                        .ColWidth(0) = 25
                        .FixedCols = 1
                        .FixedRows = 1

                        .Cols = .Cols + 1
                        .ColKey(.Cols - 1) = "DINNUMMER"
                        .TextMatrix(0, .Cols - 1) = Trt("Nr.")
                        .ColAlignment(.Cols - 1) = 1

                        .Cols = .Cols + 1
                        .ColKey(.Cols - 1) = "BEZEICHNUNG"
                        .TextMatrix(0, .Cols - 1) = Trt("Bezeichnung")
                        .ColAlignment(.Cols - 1) = 1

                        .Cols = .Cols + 1
                        .ColKey(.Cols - 1) = "MWST"
                        .TextMatrix(0, .Cols - 1) = Trt("MWSt-Satz")

                        Dim cKoKoGrpD As cKoKostenGrpDetail
                        For Each cKoKoGrpD In CollOfSingleDBObjects
                            .Rows = .Rows + 1
                            ' RowData carries the object's ID. OK returns it, delete builds the
                            ' collection key from it, and a row whose RowData is Nothing counts as
                            ' new and unsaved.
                            .RowData(.Rows - 1) = cKoKoGrpD.ID
                            .TextMatrix(.Rows - 1, .ColIndex("DINNUMMER")) = cKoKoGrpD.DINNummer
                            ' Typing the column as String sorts numbers as text, so "300" comes
                            ' before "41".
                            .ColumnCollection("DINNUMMER").DataType = GetType(System.String)

                            .TextMatrix(.Rows - 1, .ColIndex("BEZEICHNUNG")) = cKoKoGrpD.Bezeichnung

                            .TextMatrix(.Rows - 1, .ColIndex("MWST")) = cKoKoGrpD.MWSt.ToString
                        Next

                        .ColSort(.ColIndex("DINNUMMER")) = C1.Win.C1FlexGrid.Classic.SortSettings.flexSortStringAscending
                        .Sort = C1.Win.C1FlexGrid.Classic.SortSettings.flexSortStringAscending

                        ' An empty list that allows new rows opens a new row in edit mode at once;
                        ' toHandleNeu then stops the later selection code from moving the cursor
                        ' off that row.
                        If bWithNeu And CollOfSingleDBObjects.Count = 0 Then
                            toHandleNeu = True
                            TSBNeu_Click(Nothing, Nothing)
                        End If
                        ' A non-empty list that allows editing starts in edit mode, with the
                        ' toolbar button shown as pressed.
                        If bWithEdit And CollOfSingleDBObjects.Count > 0 Then
                            Me.TSBEdit.Checked = True
                            TSBEdit_Click(Nothing, Nothing)
                        End If
                    End With

                End If
                If Me.typeOfObjects Is GetType(cKoKostenGrpHead) Then

                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("KG Auswahl")
                    End If

                    With Me.FlexAuswahl
                        .Rows = 0
                        .Cols = 0
                        .Rows = 1
                        .Cols = 1
                        .ColWidth(0) = 25
                        .FixedCols = 1
                        .FixedRows = 1

                        .Cols = .Cols + 1
                        .ColKey(.Cols - 1) = "NAME"
                        .TextMatrix(0, .Cols - 1) = Trt("Name")

                        .Cols = .Cols + 1
                        .ColKey(.Cols - 1) = "BEZEICHNUNG"
                        .TextMatrix(0, .Cols - 1) = Trt("Bezeichnung")

                        Dim cKoKoGrpH As cKoKostenGrpHead
                        For Each cKoKoGrpH In CollOfSingleDBObjects
                            .Rows = .Rows + 1
                            .RowData(.Rows - 1) = cKoKoGrpH.ID
                            .TextMatrix(.Rows - 1, .ColIndex("NAME")) = cKoKoGrpH.Name
                            .TextMatrix(.Rows - 1, .ColIndex("BEZEICHNUNG")) = cKoKoGrpH.Bezeichnung
                        Next
                    End With

                End If
            End If

            If Not CollOfHashtable Is Nothing Then

            End If

            FlexNetSpaltenOptimierenAuchVergroessern(Me.FlexAuswahl, 0)
            AddHandler FlexAuswahl.AfterRowColChange, AddressOf FlexAuswahl_AfterRowColChange
            ' Going to -1 and then to 1 makes the row really change, so the reattached handler
            ' runs for the first data row even if row 1 was already current.
            If Me.FlexAuswahl.Rows > 1 And Not toHandleNeu Then
                .Row = -1
                .Row = 1
                If lIDToPositionTo > 0 Then
                    Dim rowToSel As Integer = Me.FlexAuswahl.FindRow(lIDToPositionTo)
                    ' FindRow returns -1 when the ID is missing, and row 1 is already selected, so
                    ' only a later row needs setting.
                    If rowToSel > 1 Then
                        .Row = rowToSel
                    End If
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Sizes the client area to the grid's full content: the sum of all column widths plus 25 by
    ''' the sum of all row heights plus the toolbar plus 25; for example, columns 25, 100 and 200
    ''' give a width of 350.
    ''' </summary>
    Private Sub FensterGroesseAnpassenAnFlexLocal()

        Dim iBreite As Integer = 0
        Dim iHoehe As Integer = 0

        For i As Integer = 0 To Me.FlexAuswahl.Cols - 1
            iBreite = iBreite + Me.FlexAuswahl.ColWidth(i)
        Next

        For i As Integer = 0 To Me.FlexAuswahl.Rows - 1
            iHoehe = iHoehe + Me.FlexAuswahl.RowHeight(i)
        Next

        If iBreite > 0 And iHoehe > 0 Then

            Dim se As Size = New Size(iBreite + 25, iHoehe + Me.ToolStrip1.Size.Height + 25)

            Me.ClientSize = se

        End If


    End Sub

    ''' <summary>
    ''' Closing a dialog shown with ShowDialog keeps the form, so the caller can still read the
    ''' cleared return fields.
    ''' </summary>
    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        RetID = 0
        RetIDs = ""
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        With Me.FlexAuswahl
            ' No data row is current (header or none), so OK acts like cancel and clears the
            ' return values.
            If .Row < 1 Then
                btnAbbruch_Click(Nothing, Nothing)
                Exit Sub
            End If

            ' RetID always comes from the current row, even when several rows are selected.
            RetID = .RowData(.Row)
            bOk = True

            ' RowData of every selected row is joined with commas and the trailing comma is cut
            ' off, so selected IDs 5 and 9 give "5,9".
            If .SelectedRows > 1 Then
                For i As Integer = 0 To .SelectedRows - 1
                    RetIDs = RetIDs & .RowData(.SelectedRow(i)).ToString & ","
                Next
                RetIDs = RetIDs.Substring(0, RetIDs.Length - 1)
            Else
                RetIDs = RetID.ToString
            End If

            Me.Close()
        End With
    End Sub

    Private Sub FlexAuswahl_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexAuswahl.AfterEdit
        With Me.FlexAuswahl
            ' Only detail rows are saved here; edits made in the head layout are not written
            ' anywhere.
            If Me.typeOfObjects Is GetType(cKoKostenGrpDetail) Then
                If .RowData(e.Row) Is Nothing Then
                    'neu
                    If .TextMatrix(e.Row, .ColIndex("DINNUMMER")) = "" Then
                        .RemoveItem(e.Row)
                    Else
                        Dim cKoKGD As New cKoKostenGrpDetail
                        cKoKGD.HeadID = ParentIDfuerKostengruppen
                        cKoKGD.DINNummer = .TextMatrix(e.Row, .ColIndex("DINNUMMER"))
                        ' If Exist reports a match for this head and number, the new row is
                        ' dropped rather than saved twice.
                        If cKoKGD.Exist > 0 Then
                            .RemoveItem(e.Row)
                        Else
                            cKoKGD.Bezeichnung = .TextMatrix(e.Row, .ColIndex("BEZEICHNUNG"))
                            ' ValueMatrix reads the cell as a number, so the VAT rate is stored
                            ' numerically rather than as the displayed text.
                            cKoKGD.MWSt = .ValueMatrix(e.Row, .ColIndex("MWST"))
                            cKoKGD.Aktualisierung = Date.Now
                            cKoKGD.LastUser = 0
                            cKoKGD.Speichern()
                            ' Once the row has been saved, its RowData takes the new ID, so later
                            ' edits of the same row take the update path and delete can find it
                            ' under "I" & ID.
                            .RowData(e.Row) = cKoKGD.ID
                            Me.CollOfSingleDBObjects.Add(cKoKGD, "I" & cKoKGD.ID)
                        End If

                    End If

                Else
                    'vorhandene zeile editiert
                    Dim cKoKGD As New cKoKostenGrpDetail
                    cKoKGD.HeadID = ParentIDfuerKostengruppen
                    cKoKGD.DINNummer = .TextMatrix(e.Row, .ColIndex("DINNUMMER"))
                    ' A changed number that Exist already reports is rejected: the stored record
                    ' is reloaded, its number is put back in the cell, and the edit is cancelled
                    ' without saving.
                    If cKoKGD.Exist > 0 And (e.Col = .ColIndex("DINNUMMER")) Then
                        cKoKGD.ID = .RowData(e.Row)
                        cKoKGD.Laden()
                        .TextMatrix(e.Row, .ColIndex("DINNUMMER")) = cKoKGD.DINNummer
                        e.Cancel = True
                        Exit Sub
                    End If
                    ' Otherwise the whole row is saved under its ID, including the number read
                    ' from the grid above.
                    cKoKGD.ID = .RowData(e.Row)
                    cKoKGD.Bezeichnung = .TextMatrix(e.Row, .ColIndex("BEZEICHNUNG"))
                    cKoKGD.MWSt = .ValueMatrix(e.Row, .ColIndex("MWST"))
                    cKoKGD.Aktualisierung = Date.Now
                    cKoKGD.LastUser = 0
                    cKoKGD.Speichern()
                End If

            End If


        End With

    End Sub

    Private Sub FlexAuswahl_AfterRowColChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles FlexAuswahl.AfterRowColChange
        ' Every row or column change goes through AfterRowColChangeNet with the arrow image set by
        ' the caller.
        AfterRowColChangeNet(Me.FlexAuswahl, e, Me.ImageFlexArrow)
    End Sub

    Private Sub TSBOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBOk.Click
        btnOk_Click(Nothing, Nothing)
    End Sub

    Private Sub TSBCloseApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBCloseApp.Click
        btnAbbruch_Click(Nothing, Nothing)
    End Sub
    Private Sub frmAuswahl_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The grid fills the client area below the toolbar and matches the toolbar's width.
        Me.FlexAuswahl.Top = ToolStrip1.Height
        Me.FlexAuswahl.Left = ToolStrip1.Left
        Me.FlexAuswahl.Width = ToolStrip1.Width
        Me.FlexAuswahl.Height = Me.ClientSize.Height - ToolStrip1.Height
    End Sub

    Private Sub TSBEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSBEdit.Click
        If TSBEdit.Checked Then
            mvarHatListeBearbeitet = True
            ' Editing is possible only while the button is checked; unchecking makes the grid
            ' read-only again.
            FlexAuswahl.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDKbdMouse
        Else
            FlexAuswahl.Editable = C1.Win.C1FlexGrid.Classic.EditableSettings.flexEDNone
        End If
    End Sub

    ''' <summary>
    ''' Appends an empty row, scrolls to it, puts detail rows in the number column, forces edit mode
    ''' and opens the cell editor; the row stays unsaved until AfterEdit handles it.
    ''' </summary>
    Private Sub TSBNeu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSBNeu.Click
        mvarHatListeBearbeitet = True
        With Me.FlexAuswahl
            .Rows = .Rows + 1
            .TopRow = .Rows - 1
            .Row = .Rows - 1
            If Me.typeOfObjects Is GetType(cKoKostenGrpDetail) Then
                .Col = .ColIndex("DINNUMMER")
            End If

            ' The check state is set first because TSBEdit_Click chooses the editable branch from
            ' it.
            TSBEdit.CheckState = CheckState.Checked
            TSBEdit_Click(Nothing, Nothing)
            .EditCell()

        End With
    End Sub

    Private Sub TSBDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBDelete.Click
        mvarHatListeBearbeitet = True
        With Me.FlexAuswahl
            If .Row > 0 Then
                ' CLng of a new row's empty RowData gives 0, so unsaved rows are skipped; deletion
                ' runs against the database first, then the collection, then the grid.
                If CLng(.RowData(.Row)) > 0 Then
                    DirectCast(Me.CollOfSingleDBObjects("I" & CLng(.RowData(.Row))), Qualevia.Allgemein.DB.SingleDBObj).Loeschen()
                    Me.CollOfSingleDBObjects.Remove("I" & CLng(.RowData(.Row)))
                    .RemoveItem(.Row)

                End If

            End If

        End With
    End Sub

    Private Sub FlexAuswahl_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles FlexAuswahl.AfterSelChange
        With Me.FlexAuswahl

            ' Keeps the select-all button in step with the grid: with 4 data rows it is checked
            ' only when all 4 are selected.
            If .SelectedRows = (.Rows - .FixedRows) Then
                Me.TSButtonAlle.Checked = True
            Else
                Me.TSButtonAlle.Checked = False
            End If

        End With
    End Sub

    Private Sub FlexAuswahl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlexAuswahl.KeyDown
        If e.KeyCode = Keys.Enter Then
            With Me.FlexAuswahl
                If .Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, .Row, .Col, .Row, .Col).Equals(sperrFarbeFlex) Then

                Else

                End If
            End With

        End If
    End Sub

    Private Sub FlexAuswahl_KeyDownEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles FlexAuswahl.KeyDownEdit
        If e.KeyCode = Keys.Enter Then
            With Me.FlexAuswahl

            End With
        End If
    End Sub

    ''' <summary>
    ''' Enter in the last cell of the last row appends a new row where new rows are allowed, so entry
    ''' can continue without the mouse.
    ''' </summary>
    Private Sub FlexAuswahl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FlexAuswahl.KeyUp
        If Me.FlexAuswahl.Col = Me.FlexAuswahl.Cols - 1 Then
            If Me.FlexAuswahl.Row = Me.FlexAuswahl.Rows - 1 Then
                If e.KeyCode = Keys.Enter AndAlso Me.bWithNeu Then
                    TSBNeu_Click(Nothing, Nothing)
                End If
            End If
        End If
    End Sub

    Private Sub TSTextBoxHierarchie_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TSTextBoxHierarchie.KeyPress
        ' Only digits and control keys such as Backspace get through; any other character is
        ' replaced with the null character.
        If Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.KeyChar = Nothing
        End If
    End Sub
    Private Sub TSButtonAlle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSButtonAlle.Click
        With Me.FlexAuswahl
            ' Checking the button selects every data row; unchecking it leaves the current
            ' selection as it is.
            If Me.TSButtonAlle.Checked = True Then
                Dim temp As Integer = .SelectionMode
                For X As Integer = .FixedRows To .Rows - 1
                    .IsSelected(X) = True
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' The caller reads this after the dialog closes to find out whether edit mode, a new row or a
    ''' delete was used.
    ''' </summary>
    Public ReadOnly Property HatListeBearbeitet As Boolean
        Get
            Return mvarHatListeBearbeitet
        End Get
    End Property

    Private Sub FlexAuswahl_Click(sender As Object, e As EventArgs) Handles FlexAuswahl.Click

    End Sub

End Class
