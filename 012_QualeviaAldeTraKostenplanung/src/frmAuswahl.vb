' Shows a grid from which the user picks one or several records of a chosen kind, and hands the
' chosen row IDs back through public fields. The caller sets typeOfObjects and fills either
' CollOfSingleDBObjects (entity objects) or CollOfHashtable (query rows), plus flags such as
' bWithEdit, bWithNeu, bWithDelete and bWithMultilineSelect, before the form loads.
' frmAuswahl_Load calls fillFlexAuswahl, which builds the columns for that type and stores each
' record's ID as the row data. For a few entity types the grid is editable in place: doNeu appends
' a blank row, FlexAuswahl_AfterEdit saves new or changed rows and keeps the collection in step,
' and doDelete removes records. btnOk_Click turns the current row or the selection into RetID and
' RetIDs; project header rows carry a "P" prefix and are not returned as IDs.
Imports BPLVPosDllNET
Imports BPStrukturIdReturnNET
Imports C1.Win.C1FlexGrid.Classic


''' <summary>
''' Public fields act as input parameters, set before the form is shown, and as results, read
''' afterwards. Load resets RetIDs, bOk and bPressedChangeViewKostengruppen on every load, so a
''' reused instance starts with clean results.
''' </summary>
Public Class frmAuswahl

    ''' <summary>
    ''' Read by fillFlexAuswahl to enable the edit button and menu item. It also decides whether
    ''' some entity lists switch into edit mode as soon as they open.
    ''' </summary>
    Public bWithEdit As Boolean = False
    ''' <summary>
    ''' Enables the delete button and menu item; doDelete itself does not check it.
    ''' </summary>
    Public bWithDelete As Boolean = False
    ''' <summary>
    ''' Enables adding rows. It is also checked when Enter in the last cell appends a row and when
    ''' an empty list opens a new row at once.
    ''' </summary>
    Public bWithNeu As Boolean = False
    ''' <summary>
    ''' Chooses which branch of fillFlexAuswahl, FlexAuswahl_AfterEdit, doNeu and
    ''' FlexAuswahl_BeforeEdit runs. The checks use Is against GetType, so only the exact type
    ''' matches; a subclass matches no branch and leaves the grid empty.
    ''' </summary>
    Public typeOfObjects As Type
    'Collection für Objekte, die nur als Entität angelegt sind (SingleDBBObjects)
    Public CollOfSingleDBObjects As Collection
    ''' <summary>
    ''' Selected ID. It is 0 after cancelling; btnOk_Click uses -1 internally while only a project
    ''' header row has been seen.
    ''' </summary>
    Public RetID As Integer = 0
    ''' <summary>
    ''' Comma-separated IDs of all selected data rows, e.g. "17,22". It holds the single RetID when
    ''' nothing is selected, and is empty after cancelling.
    ''' </summary>
    Public RetIDs As String = ""
    ''' <summary>
    ''' Works both ways: on input it names the reference quantity to preselect in the combo box, and
    ''' btnOk_Click writes the combo's text back into it.
    ''' </summary>
    Public RetBezugsKenngroesse As String = ""

    ''' <summary>
    ''' Row marker image handed to AfterRowColChangeNet on every row change.
    ''' </summary>
    Private ImageFlexArrow As Image = frmStart.imlFlex.Images("flex_arrow")

    Private Const neuSchaetzparamDummy As String = ""

    Private Const neuDINNummerDummy As String = ""

    Private Const neuDimensionDummy As String = ""

    ''' <summary>
    ''' Format for the quantity columns added in the project view: three decimals with group
    ''' separators, e.g. 1234.5 is shown as 1,234.500 in a culture that uses those separators.
    ''' </summary>
    Private Const MYNumberFormatMENGE As String = "#,###,###,##0.000"
    ''' <summary>
    ''' Format for the estimated-total column in the project view: two decimals with group
    ''' separators.
    ''' </summary>
    Private Const MYNumberFormatEUR As String = "#,###,###,##0.00"

    ''' <summary>
    ''' Set True by entering edit mode, by doNeu and by doDelete, and never set back to False within
    ''' this form. It therefore tells the caller the list may have changed, not that it did.
    ''' </summary>
    Private mvarHatListeBearbeitet As Boolean
    Public ReadOnly Property HatListeBearbeitet() As Boolean
        Get
            HatListeBearbeitet = mvarHatListeBearbeitet
        End Get
    End Property

    ''' <summary>
    ''' Lower bound for the form width, applied after the form has been sized to the grid. The
    ''' cost-group detail branch raises it to 450 so the extra toolbar buttons fit.
    ''' </summary>
    Private minFensterWidth As Integer = 350
    Public bWithMultilineSelect As Boolean = False
    ''' <summary>
    ''' Comma-separated keys. The first character of each key is dropped before the rest is parsed
    ''' as an ID, e.g. "I12,I40" preselects the rows with IDs 12 and 40.
    ''' </summary>
    Public sMultiLineSelectPreSelectionKeys As String = ""
    ''' <summary>
    ''' Row ID to move to after filling. For tree rows at outline level 1, the parent node is
    ''' expanded first.
    ''' </summary>
    Public lIDToPositionTo As Int32 = 0
    Public CollOfHashtable As List(Of Hashtable)
    ''' <summary>
    ''' Written into HeadID of every cost-group detail row saved from this form.
    ''' </summary>
    Public ParentIDfuerKostengruppen As Integer
    ''' <summary>
    ''' When nonzero, the cost-group detail view shows the "Alle" button, the hierarchy controls and
    ''' the view-change button. The hierarchy text box starts with this value.
    ''' </summary>
    Public MaxStufeFuerKostengruppen As Int64 = 0
    Public IsKostengruppenViewStandard As Boolean = True
    ''' <summary>
    ''' Set True in btnOk_Click once a valid current row exists. This happens before the project-row
    ''' check, so it stays True even if that check later routes to btnAbbruch_Click, which does not
    ''' reset it.
    ''' </summary>
    Public bOk As Boolean = False
    ''' <summary>
    ''' Set by the view-change button just before it runs the OK path, so the caller receives the
    ''' request together with the current selection.
    ''' </summary>
    Public bPressedChangeViewKostengruppen As Boolean = False

    ''' <summary>
    ''' Gives the shared search helper back the grid it had before FlexAuswahl_Enter took it over.
    ''' If no other grid was remembered, the helper is left pointing to Nothing and its timer is not
    ''' restarted.
    ''' </summary>
    Private Sub frmAuswahl_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        clsSearchInFlexC.FlexGridClassic = merkeClsSearchInFlexC_Flex
        If merkeClsSearchInFlexC_Flex IsNot Nothing Then
            clsSearchInFlexC.StartTimer()
        End If
    End Sub

    ''' <summary>
    ''' Outside the development environment, On Error Resume Next makes the rest of Load skip over
    ''' failing statements instead of stopping. If TransForm returns False, the grid is never
    ''' filled.
    ''' </summary>
    Private Sub frmAuswahl_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If bIstEntwicklungNET() = False Then
            On Error Resume Next
        End If
        RetIDs = ""
        bPressedChangeViewKostengruppen = False
        bOk = False
        If TransForm(Me, Nothing) = False Then
            Exit Sub
        End If
        fillFlexAuswahl()
        ' A single space stands in for an empty detail text. With FixedRows 1 and Rows 6, the
        ' position reads "1 / 5": (1 - 1 + 1) over (6 - 1 - 1 + 1).
        Dim myString As String = " "
        If LBAktDetailAnzeige.Text <> "" Then
            myString = LBAktDetailAnzeige.Text
        End If
        Dim myStringPos As String = ""
        With FlexAuswahl
            myStringPos = CStr(.Row - .FixedRows + 1) & " / " & CStr(.Rows - 1 - .FixedRows + 1)
        End With
        SetStatusBarLabels(myString, myStringPos)
    End Sub

    ''' <summary>
    ''' Builds the whole grid for typeOfObjects. The row-change and selection handlers are detached
    ''' first so that clearing and refilling the grid does not run status updates or the
    ''' single-selection rule on half-built data. They are attached again before the first row is
    ''' positioned, so that positioning updates the marker and status bar.
    ''' </summary>
    Private Sub fillFlexAuswahl()
        RemoveHandler FlexAuswahl.AfterRowColChange, AddressOf FlexAuswahl_AfterRowColChange
        RemoveHandler FlexAuswahl.AfterSelChange, AddressOf FlexAuswahl_AfterSelChange

        ' Set when an empty list immediately gets a new row. The later jump to row 1 is then
        ' skipped so the cursor stays in the new row.
        Dim neuAmEnde As Boolean = False        'Wurde eine Zeile angehängt?

        TSBEdit.Enabled = bWithEdit
        mnuEditiermodusToolStripMenuItem.Enabled = bWithEdit
        TSBNeu.Enabled = bWithNeu
        mnuNeuToolStripMenuItem.Enabled = bWithNeu
        TSBDelete.Enabled = bWithDelete
        mnuLoeschenToolStripMenuItem.Enabled = bWithDelete
        ' Multi-select puts the grid in list-box selection mode for the whole session. Otherwise
        ' the mode is left as it is here and changed per click by FlexAuswahl_BeforeMouseDown.
        If bWithMultilineSelect Then
            FlexAuswahl.SelectionMode = SelModeSettings.flexSelectionListBox
            Me.mnuAllesSelektierenToolStripMenuItem.Enabled = True
            Me.mnuSelektierungAufhebenToolStripMenuItem.Enabled = True
        Else
            Me.mnuAllesSelektierenToolStripMenuItem.Enabled = False
            Me.mnuSelektierungAufhebenToolStripMenuItem.Enabled = False
        End If
        ' Cleared so that text left from an earlier fill does not survive. Only the key-figure
        ' branch sets a message again.
        LBAktDetailAnzeige.Text = ""

        With FlexAuswahl
            'Grid leeren für neue Füllung
            .Rows = 0
            .Cols = 0

            ' Each entity branch uses the same layout: a 25-pixel fixed column 0, header row 0,
            ' then data columns found later by their ColKey, and the object's ID as row data.
            ' Because cells are addressed by key, the order of the data columns only affects how
            ' they are displayed.
            If Not CollOfSingleDBObjects Is Nothing Then
                'Collection für Entitäten 
                If typeOfObjects Is GetType(cKoListNamen) Then
                    ' The title is set only when the caller left it empty or at the designer
                    ' default "Form1", so a caller-set title is kept.
                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("Listen-/Kopfauswahl")
                    End If
                    Dim lKoListName As cKoListNamen

                    .Rows = 0
                    .Cols = 0

                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)
                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "LISTNAME")
                    .set_TextMatrix(0, .Cols - 1, Trt("Listen-/Kopfname"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "BESCHREIBUNG")
                    .set_TextMatrix(0, .Cols - 1, Trt("Beschreibung"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "ISTSYSTEM")
                    .set_TextMatrix(0, .Cols - 1, Trt("Systemliste"))
                    ' Boolean data type makes the grid treat the "True"/"False" text written below
                    ' as a Boolean value rather than plain text.
                    .set_ColDataType(.Cols - 1, GetType(Boolean))

                    For Each lKoListName In CollOfSingleDBObjects
                        .Rows = .Rows + 1

                        .set_RowData(.Rows - 1, lKoListName.Id)

                        .set_TextMatrix(.Rows - 1, .get_ColIndex("LISTNAME"), lKoListName.ListName)
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("BESCHREIBUNG"), lKoListName.Beschreibung)
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("ISTSYSTEM"), lKoListName.IstSystem.ToString)
                    Next
                End If

                If typeOfObjects Is GetType(cKoWaehrung) Then
                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("Währungsauswahl")
                    End If
                    Dim lKoWaehrung As cKoWaehrung
                    .Rows = 0
                    .Cols = 0

                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)
                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "WAEHRUNG")
                    .set_TextMatrix(0, .Cols - 1, Trt("Währung"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "WAEHRUNGSBEZEICHNUNG")
                    .set_TextMatrix(0, .Cols - 1, Trt("Bezeichnung"))


                    For Each lKoWaehrung In CollOfSingleDBObjects
                        .Rows = .Rows + 1

                        .set_RowData(.Rows - 1, lKoWaehrung.ID)

                        .set_TextMatrix(.Rows - 1, .get_ColIndex("WAEHRUNG"), lKoWaehrung.Waehrung)
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("WAEHRUNGSBEZEICHNUNG"), lKoWaehrung.Waehrungsbezeichnung)

                    Next
                End If

                If typeOfObjects Is GetType(cKoKoKenngroessen) Then
                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("Kostenkennwerte bearbeiten")
                    End If
                    Dim lKoKenngroesse As cKoKoKenngroessen
                    .Rows = 0
                    .Cols = 0

                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)
                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "KUERZEL")
                    .set_TextMatrix(0, .Cols - 1, Trt("Kürzel"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "BEZEICHNUNG")
                    .set_TextMatrix(0, .Cols - 1, Trt("Bezeichnung"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "DIMENSION")
                    .set_TextMatrix(0, .Cols - 1, Trt("Dim."))
                    ' The dimension column becomes a drop-down of the dimensions flagged for
                    ' display, taken from getOnlyDimensionComboStr.
                    .ColumnCollection("DIMENSION").ComboList = getOnlyDimensionComboStr()

                    For Each lKoKenngroesse In CollOfSingleDBObjects
                        .Rows = .Rows + 1

                        .set_RowData(.Rows - 1, lKoKenngroesse.ID)

                        .set_TextMatrix(.Rows - 1, .get_ColIndex("KUERZEL"), lKoKenngroesse.Kuerzel)
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("BEZEICHNUNG"), lKoKenngroesse.Bezeichnung)
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("DIMENSION"), lKoKenngroesse.Dimension)

                    Next

                    ' An empty list with adding allowed opens a new row at once. This runs while
                    ' the grid handlers are still detached.
                    If bWithNeu And Me.CollOfSingleDBObjects.Count = 0 Then
                        neuAmEnde = True                'wurde Zeile hinzugefügt
                        TSBNeu_Click(Nothing, Nothing)
                    End If
                    ' A non-empty list with editing allowed opens in edit mode. TSBEdit.Checked is
                    ' set first because doEdit reads the button's state to decide the direction.
                    If bWithEdit And Me.CollOfSingleDBObjects.Count > 0 Then
                        TSBEdit.Checked = True
                        doEdit(TSBEdit)
                    End If

                    ' This red hint stays in the status bar: Load and the row-change handler pass
                    ' any non-empty detail text back into SetStatusBarLabels.
                    LBAktDetailAnzeige.Text = Trt("Werteingabe nur schätzungsspezifisch möglich!")
                    LBAktDetailAnzeige.ForeColor = Color.Red

                    LBAktDetailAnzeige.Visible = True

                End If

                If typeOfObjects Is GetType(cKoKostenGrpDetail) Then

                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("Kostengruppenzeilen bearbeiten")
                    End If

                    ' The toolbar controls for hierarchy levels appear only when a maximum level
                    ' was given.
                    If Me.MaxStufeFuerKostengruppen <> 0 Then
                        Me.TSButtonAlle.Visible = True
                        Me.ToolStripSeparatorAlle.Visible = True
                        Me.TSLabelHierarchie.Visible = True
                        Me.TSTextBoxHierarchie.Visible = True
                        Me.TSBKGAnsicht.Visible = True
                        Me.TSTextBoxHierarchie.Text = Me.MaxStufeFuerKostengruppen.ToString
                        Me.minFensterWidth = 450
                    End If
                    ' In the non-standard view only the level label and text box are hidden; the
                    ' "Alle" and view-change buttons remain visible.
                    If Me.IsKostengruppenViewStandard = False Then
                        Me.TSLabelHierarchie.Visible = False
                        Me.TSTextBoxHierarchie.Visible = False
                    End If

                    Dim lKoKostenGrpDetail As cKoKostenGrpDetail
                    .Rows = 0
                    .Cols = 0

                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)
                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "DINNUMMER")
                    .set_TextMatrix(0, .Cols - 1, Trt("Nr."))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "BEZEICHNUNG")
                    .set_TextMatrix(0, .Cols - 1, Trt("Bezeichnung"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "MWST")
                    .set_TextMatrix(0, .Cols - 1, Trt("MWSt-Satz"))

                    For Each lKoKostenGrpDetail In CollOfSingleDBObjects
                        .Rows = .Rows + 1

                        .set_RowData(.Rows - 1, lKoKostenGrpDetail.ID)

                        .set_TextMatrix(.Rows - 1, .get_ColIndex("DINNUMMER"), lKoKostenGrpDetail.DINNummer)
                        ' String type keeps numbers such as "300" as text, so the sort below
                        ' compares them character by character. The same assignment repeats on
                        ' every pass with the same effect.
                        .ColumnCollection("DINNUMMER").DataType = GetType(String)
                        ' A top-level "300" or "400" entry anywhere in the list reveals the button
                        ' that selects all rows whose numbers start with 3 or 4.
                        If lKoKostenGrpDetail.DINNummer.Trim = "300" Or lKoKostenGrpDetail.DINNummer.Trim = "400" Then
                            Me.TSButton300und400.Visible = True
                            Me.ToolStripSeparator300und400.Visible = True
                            minFensterWidth = 450
                        End If
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("BEZEICHNUNG"), lKoKostenGrpDetail.Bezeichnung)
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("MWST"), lKoKostenGrpDetail.MWSt.ToString)

                    Next
                    ' String sorting orders "1000", "300", "310", "400" in exactly that order,
                    ' because the first characters are compared before length.
                    .set_ColSort(.get_ColIndex("DINNUMMER"), SortSettings.flexSortStringAscending)
                    .Sort = SortSettings.flexSortStringAscending
                    ' Same opening behaviour as the key-figure list: add a row at once when the
                    ' list is empty, otherwise enter edit mode if allowed.
                    If bWithNeu And Me.CollOfSingleDBObjects.Count = 0 Then
                        neuAmEnde = True                'wurde Zeile hinzugefügt
                        TSBNeu_Click(Nothing, Nothing)
                    End If
                    If bWithEdit And Me.CollOfSingleDBObjects.Count > 0 Then
                        TSBEdit.Checked = True
                        doEdit(TSBEdit)
                    End If
                End If

                ' Dimensions open in edit mode when editing is allowed; unlike the two lists
                ' above, an empty list does not get an automatic new row.
                If typeOfObjects Is GetType(cKoDimensionen) Then
                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("Dimensionen bearbeiten")
                    End If
                    Dim lKoDimension As cKoDimensionen
                    .Rows = 0
                    .Cols = 0

                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)
                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "DIMENSION")
                    .set_TextMatrix(0, .Cols - 1, Trt("Dimension"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "DIMBEZ")
                    .set_TextMatrix(0, .Cols - 1, Trt("Bezeichnung"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "SHOWINKO")
                    .set_TextMatrix(0, .Cols - 1, Trt("Anzeige"))
                    .set_ColDataType(.Cols - 1, GetType(Boolean))

                    For Each lKoDimension In CollOfSingleDBObjects
                        .Rows = .Rows + 1

                        .set_RowData(.Rows - 1, lKoDimension.ID)

                        .set_TextMatrix(.Rows - 1, .get_ColIndex("DIMENSION"), lKoDimension.Dimension)
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("DIMBEZ"), lKoDimension.DimBez)

                        .set_TextMatrix(.Rows - 1, .get_ColIndex("SHOWINKO"), lKoDimension.ShowInKo.ToString)

                    Next
                    If bWithEdit And Me.CollOfSingleDBObjects.Count > 0 Then
                        TSBEdit.Checked = True
                        doEdit(TSBEdit)
                    End If
                End If

                ' Only existing rows are edited here; FlexAuswahl_BeforeEdit redirects every edit
                ' in this view to the print-name column.
                If typeOfObjects Is GetType(cKoGAEB) Then
                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("Positionstyp Auswahl")
                    End If
                    Dim lKoGAEB As cKoGAEB
                    .Rows = 0
                    .Cols = 0

                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)
                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "POSART")
                    .set_TextMatrix(0, .Cols - 1, Trt("Pos-Typ"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "BEZEICHNUNG")
                    .set_TextMatrix(0, .Cols - 1, Trt("Bezeichnung"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "OHNEGP")
                    .set_TextMatrix(0, .Cols - 1, Trt("ohne GP"))
                    .set_ColDataType(.Cols - 1, GetType(Boolean))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "DRUCKBEZ")
                    .set_TextMatrix(0, .Cols - 1, Trt("Druck-Bezeichnung"))


                    For Each lKoGAEB In CollOfSingleDBObjects
                        .Rows = .Rows + 1

                        .set_RowData(.Rows - 1, lKoGAEB.ID)

                        .set_TextMatrix(.Rows - 1, .get_ColIndex("POSART"), lKoGAEB.Posart)
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("BEZEICHNUNG"), lKoGAEB.Bezeichnung)
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("OHNEGP"), lKoGAEB.ohneGP.ToString)
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("DRUCKBEZ"), lKoGAEB.DruckBez)
                    Next
                End If

                If typeOfObjects Is GetType(cKoBKBNetKenngroessen) Then
                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("Kostenkennwerte Auswahl")
                    End If
                    ' Read-only list of key figures with their quantity.
                    Dim lKoGAEB As cKoBKBNetKenngroessen
                    .Rows = 0
                    .Cols = 0

                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)
                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "KOKENNGROESSENKUERZEL")
                    .set_TextMatrix(0, .Cols - 1, Trt("Kürzel"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "BEZEICHNUNG")
                    .set_TextMatrix(0, .Cols - 1, Trt("Bezeichnung"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "DIMENSION")
                    .set_TextMatrix(0, .Cols - 1, Trt("Dimension"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "MENGE")
                    .set_TextMatrix(0, .Cols - 1, Trt("Menge"))


                    For Each lKoGAEB In CollOfSingleDBObjects
                        .Rows = .Rows + 1

                        .set_RowData(.Rows - 1, lKoGAEB.ID)

                        .set_TextMatrix(.Rows - 1, .get_ColIndex("KOKENNGROESSENKUERZEL"), lKoGAEB.KoKenngroessenKuerzel)
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("BEZEICHNUNG"), lKoGAEB.Bezeichnung)
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("DIMENSION"), lKoGAEB.Dimension)
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("MENGE"), lKoGAEB.Menge.ToString)
                    Next
                End If

                If typeOfObjects Is GetType(cBaseLVHeader) Then
                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("LV Auswahl")
                    End If
                    Dim lcBaseLVHeader As cBaseLVHeader
                    .Rows = 0
                    .Cols = 0

                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)
                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "LVNR")
                    .set_TextMatrix(0, .Cols - 1, Trt("LV-Nr"))
                    .set_ColDataType(.Cols - 1, GetType(String))
                    .set_ColAlignment(.Cols - 1, AlignmentSettings.flexAlignLeftCenter)

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "LVBEZEICHNUNG")
                    .set_TextMatrix(0, .Cols - 1, Trt("Bezeichnung"))


                    For Each lcBaseLVHeader In CollOfSingleDBObjects
                        .Rows = .Rows + 1

                        .set_RowData(.Rows - 1, lcBaseLVHeader.ID)

                        .set_TextMatrix(.Rows - 1, .get_ColIndex("LVNR"), lcBaseLVHeader.LVNr)
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("LVBEZEICHNUNG"), lcBaseLVHeader.LVBezeichnung)
                    Next
                End If

                ' The title is set without Trt. Rows are sorted by their number as text, like the
                ' cost-group detail list.
                If typeOfObjects Is GetType(cKoBKBNetDetail) Then
                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = "Auswahl"
                    End If
                    Dim lKoGAEB As cBaseBKBNetDetail
                    .Rows = 0
                    .Cols = 0

                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)
                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "NR")
                    .set_TextMatrix(0, .Cols - 1, Trt("Nr"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "BEZEICHNUNG")
                    .set_TextMatrix(0, .Cols - 1, Trt("Bezeichnung"))

                    For Each lKoGAEB In CollOfSingleDBObjects
                        .Rows = .Rows + 1

                        .set_RowData(.Rows - 1, lKoGAEB.ID)

                        .set_TextMatrix(.Rows - 1, .get_ColIndex("NR"), lKoGAEB.Nr)
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("BEZEICHNUNG"), lKoGAEB.Bezeichnung)
                    Next

                    .set_ColSort(.get_ColIndex("NR"), SortSettings.flexSortStringAscending)
                    .Sort = SortSettings.flexSortStringAscending
                End If

                If typeOfObjects Is GetType(cKoBKBNet) Then
                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("Schätzungsauswahl")
                    End If
                    Dim lKoGAEB As cKoBKBNet
                    .Rows = 0
                    .Cols = 0

                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)
                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "BEZEICHNUNG")
                    .set_TextMatrix(0, .Cols - 1, Trt("Bezeichnung"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "NACHLBODERDIN")
                    .set_TextMatrix(0, .Cols - 1, Trt("Art"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "LFDNR")
                    .set_TextMatrix(0, .Cols - 1, Trt("LfdNr"))


                    For Each lKoGAEB In CollOfSingleDBObjects
                        .Rows = .Rows + 1

                        .set_RowData(.Rows - 1, lKoGAEB.ID)

                        .set_TextMatrix(.Rows - 1, .get_ColIndex("BEZEICHNUNG"), lKoGAEB.Bezeichnung)
                        ' The stored kind is shown through cKoKostenGrpHead.GetAnzeigeNameFromName
                        ' rather than as it is stored.
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("NACHLBODERDIN"), cKoKostenGrpHead.GetAnzeigeNameFromName(lKoGAEB.NachLBoderDIN))
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("LFDNR"), lKoGAEB.LfdNr.ToString)
                    Next
                End If

                If typeOfObjects Is GetType(cKoKostenGrpHead) Then
                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("KG Auswahl")
                    End If
                    Dim lKoKostenGrpHead As cKoKostenGrpHead
                    .Rows = 0
                    .Cols = 0

                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)
                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "NAME")
                    .set_TextMatrix(0, .Cols - 1, Trt("Name"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "BEZEICHNUNG")
                    .set_TextMatrix(0, .Cols - 1, Trt("Bezeichnung"))


                    For Each lKoKostenGrpHead In CollOfSingleDBObjects
                        .Rows = .Rows + 1

                        .set_RowData(.Rows - 1, lKoKostenGrpHead.ID)

                        .set_TextMatrix(.Rows - 1, .get_ColIndex("NAME"), cKoKostenGrpHead.GetAnzeigeNameFromName(lKoKostenGrpHead.Name))
                        .set_TextMatrix(.Rows - 1, .get_ColIndex("BEZEICHNUNG"), lKoKostenGrpHead.Bezeichnung)
                    Next
                End If

            End If

            ' Hashtable rows are read by upper-case keys, e.g. "PRONR", so the caller's rows must
            ' use upper-case key names.
            If Me.CollOfHashtable IsNot Nothing Then

                ' Project view. The row count is set once to the list count plus the header, and
                ' rows are filled by a running index starting at 1.
                If typeOfObjects Is GetType(cBaseProjekt) Or typeOfObjects Is GetType(cKoProjekt) Then
                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("Projektauswahl")
                    End If
                    'Grid leeren für neue Füllung
                    .Rows = 0
                    .Cols = 0

                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)
                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "PRONR")
                    .set_TextMatrix(0, .Cols - 1, Trt("Projekt-Nr."))
                    .set_ColAlignment(.Cols - 1, AlignmentSettings.flexAlignLeftCenter)

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "PROBEZ")
                    .set_TextMatrix(0, .Cols - 1, Trt("Projektbezeichnung"))

                    Dim indexFuerZeile As Integer = 0
                    .Rows = CollOfHashtable.Count + 1

                    ' Stays True only if every row has a "BVERGL" entry whose text converts to
                    ' True; one missing or false entry turns it off. With an empty list it stays
                    ' True, so the combo is shown without items.
                    Dim bVergleichbar As Boolean = True

                    Dim lHashtable As Hashtable
                    For Each lHashtable In Me.CollOfHashtable
                        indexFuerZeile = indexFuerZeile + 1
                        .set_RowData(indexFuerZeile, lHashtable.Item("ID".ToUpper))
                        .set_TextMatrix(indexFuerZeile, .get_ColIndex("PRONR"), lHashtable.Item("ProNr".ToUpper).ToString)
                        .set_TextMatrix(indexFuerZeile, .get_ColIndex("PROBEZ"), lHashtable.Item("ProBez".ToUpper).ToString)

                        If bVergleichbar Then
                            If lHashtable.ContainsKey("bVergl".ToUpper) Then
                                If Not CBool(lHashtable.Item("bVergl".ToUpper).ToString) Then
                                    bVergleichbar = False
                                End If
                            Else
                                bVergleichbar = False
                            End If
                        End If
                    Next
                    ' For comparable projects, each project's estimate file is queried for its
                    ' top-level total and its quantities, and one column is added per figure.
                    If bVergleichbar Then
                        Me.TSComboBoxBezugsKenngroesse.Visible = True
                        Me.TSLabelBezugsKenngroesse.Visible = True

                        Me.TSComboBoxBezugsKenngroesse.Items.Clear()
                        Dim indexBezugsKenngroesseToSet As Integer = 0
                        Me.TSComboBoxBezugsKenngroesse.Items.Clear()
                        ' Starts at the row above the first data row so that the increment lines
                        ' it up with the rows filled in the first loop, which used the same list
                        ' order.
                        Dim indexZeile As Integer = .FixedRows - 1
                        For Each lHashtable In Me.CollOfHashtable
                            indexZeile = indexZeile + 1
                            Dim lTextProNr As String = lHashtable.Item("ProNr".ToUpper).ToString
                            Dim lTextBKBNetID As Int32 = CInt(lHashtable.Item("BKBNetID".ToUpper))
                            ' Each project has its own database file, named after the project
                            ' number, in the directory returned by WinPfad for "BKB"; e.g. project
                            ' number 4711 gives that directory followed by "4711.BP3KS". The ID in
                            ' the query comes from CInt, so only a number is concatenated.
                            Dim lPfadBKB3KS As String = ModBpIniNET.WinPfad("BKB", False) & lTextProNr & ".BP3KS"
                            ' ParentID = 0 limits the query to the top-level detail rows of the
                            ' estimate.
                            Dim lSQLcommand As String = "SELECT GPSchaetz FROM BKBNetDetail WHERE KoID = " & lTextBKBNetID & " AND ParentID = 0 "
                            Dim lListOfHashTableIndexedGP As List(Of Hashtable) = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(lPfadBKB3KS, lSQLcommand)
                            Dim lhashTabIndexedGP As Hashtable
                            For Each lhashTabIndexedGP In lListOfHashTableIndexedGP
                                Dim lText As String = "GPSCHAETZ"
                                Dim index As Int32 = .get_ColIndex(lText)
                                ' get_ColIndex returns -1 for an unknown key, so the column is
                                ' created on first use and reused afterwards. If several top-level
                                ' rows come back, each writes the same cell and the last one is
                                ' shown.
                                If index <= 0 Then
                                    .Cols = .Cols + 1
                                    .set_ColKey(.Cols - 1, lText)
                                    ' The header uses the currency symbol of the current Windows
                                    ' region.
                                    .set_TextMatrix(.FixedRows - 1, .Cols - 1, Trt("GB in ") & System.Globalization.RegionInfo.CurrentRegion.CurrencySymbol)
                                    .set_ColAlignment(.Cols - 1, AlignmentSettings.flexAlignRightCenter)
                                    .ColumnCollection(.Cols - 1).DataType = GetType(Decimal)
                                    .ColumnCollection(.Cols - 1).Format = MYNumberFormatEUR
                                    index = .Cols - 1
                                End If
                                .set_TextMatrix(indexZeile, index, lhashTabIndexedGP.Item("GPSchaetz".ToUpper).ToString)
                            Next
                            ' One column per distinct figure abbreviation with a positive
                            ' quantity. Columns are created in the order they are first met across
                            ' the projects, and a project without that figure keeps an empty cell.
                            Dim lSQLcommandMenge As String = "SELECT KoKenngroessenKuerzel, Menge, Dimension FROM BKBNetKenngroessen WHERE KoID = " & lTextBKBNetID & " AND Menge > 0 ORDER BY SortIndex, KoKenngroessenKuerzel "
                            Dim lListOfHashTableIndexedMenge As List(Of Hashtable) = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(lPfadBKB3KS, lSQLcommandMenge)
                            Dim lhashTabIndexedMenge As Hashtable
                            For Each lhashTabIndexedMenge In lListOfHashTableIndexedMenge
                                Dim lTextKeingroessenKuerzel As String = lhashTabIndexedMenge.Item("KoKenngroessenKuerzel".ToUpper).ToString
                                Dim lText As String = "KOKENNGROESSENKUERZEL_" & lTextKeingroessenKuerzel
                                Dim index As Int32 = .get_ColIndex(lText)
                                If index <= 0 Then
                                    .Cols = .Cols + 1
                                    .set_ColKey(.Cols - 1, lText)
                                    ' Header combines abbreviation and dimension, e.g. "BGF / m²".
                                    .set_TextMatrix(.FixedRows - 1, .Cols - 1, lhashTabIndexedMenge.Item("KoKenngroessenKuerzel".ToUpper).ToString & " / " & lhashTabIndexedMenge.Item("Dimension".ToUpper).ToString.Trim)
                                    .set_ColAlignment(.Cols - 1, AlignmentSettings.flexAlignRightCenter)
                                    .ColumnCollection(.Cols - 1).DataType = GetType(Double)
                                    .ColumnCollection(.Cols - 1).Format = MYNumberFormatMENGE
                                    index = .Cols - 1
                                End If
                                .set_TextMatrix(indexZeile, index, lhashTabIndexedMenge.Item("Menge".ToUpper).ToString)
                                ' Each abbreviation enters the combo once. The preselection is the
                                ' caller's RetBezugsKenngroesse when one is given, otherwise
                                ' "BGF"; if neither is found, index 0 stays selected.
                                If Not Me.TSComboBoxBezugsKenngroesse.Items.Contains(lTextKeingroessenKuerzel) Then
                                    Dim indexInComboBox As Int32 = Me.TSComboBoxBezugsKenngroesse.Items.Add(lTextKeingroessenKuerzel)
                                    If Me.RetBezugsKenngroesse <> "" Then
                                        If lTextKeingroessenKuerzel = Me.RetBezugsKenngroesse Then
                                            indexBezugsKenngroesseToSet = indexInComboBox
                                        End If
                                    Else
                                        If lTextKeingroessenKuerzel = "BGF" Then
                                            indexBezugsKenngroesseToSet = indexInComboBox
                                        End If
                                    End If
                                End If
                            Next

                        Next
                        ' SelectedIndex is set only when items exist, because assigning 0 to an
                        ' empty combo would be out of range.
                        If Me.TSComboBoxBezugsKenngroesse.Items.Count > 0 Then
                            Me.TSComboBoxBezugsKenngroesse.SelectedIndex = indexBezugsKenngroesseToSet
                        End If
                    End If
                End If

                ' Estimates as a flat list: kind, name and running number, with the ID as row
                ' data.
                If typeOfObjects Is GetType(cBaseBKBNet) Then
                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("Kostenschätzungsauswahl")
                    End If
                    .Rows = 0
                    .Cols = 0

                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)

                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "NACHLBODERDIN")
                    .set_TextMatrix(0, .Cols - 1, Trt("Art"))
                    .set_ColAlignment(.Cols - 1, AlignmentSettings.flexAlignLeftCenter)

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "BEZEICHNUNG")
                    .set_TextMatrix(0, .Cols - 1, Trt("Schätzung"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "LFDNR")
                    .set_TextMatrix(0, .Cols - 1, Trt("Nr"))
                    .set_ColAlignment(.Cols - 1, AlignmentSettings.flexAlignRightCenter)


                    Dim indexFuerZeile As Integer = 0
                    .Rows = Me.CollOfHashtable.Count + 1
                    Dim lHashtable As Hashtable
                    For Each lHashtable In Me.CollOfHashtable
                        indexFuerZeile = indexFuerZeile + 1

                        .set_RowData(indexFuerZeile, lHashtable.Item("ID"))
                        .set_TextMatrix(indexFuerZeile, .get_ColIndex("NACHLBODERDIN"), cKoKostenGrpHead.GetAnzeigeNameFromName(lHashtable.Item("NACHLBODERDIN".ToUpper).ToString))
                        .set_TextMatrix(indexFuerZeile, .get_ColIndex("BEZEICHNUNG"), lHashtable.Item("BEZEICHNUNG".ToUpper).ToString)
                        .set_TextMatrix(indexFuerZeile, .get_ColIndex("LFDNR"), lHashtable.Item("LFDNR".ToUpper).ToString)
                    Next
                End If

                ' Builds a two-level tree: an outline level 0 header row per project, with row
                ' data "P" followed by the project ID, and an outline level 1 row per estimate,
                ' with its estimate ID as row data. The outline drawn in column 1 is the
                ' project-number column.
                If typeOfObjects Is GetType(cKoBKBNet) Then
                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("Kostenschätzungsauswahl")
                    End If
                    .OutlineBar = OutlineBarSettings.flexOutlineBarSimpleLeaf
                    .OutlineCol = 1
                    .Rows = 0
                    .Cols = 0

                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)

                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "PRONR")
                    .set_TextMatrix(0, .Cols - 1, Trt("Projekt Nr."))
                    .set_ColAlignment(.Cols - 1, AlignmentSettings.flexAlignLeftCenter)

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "BEZEICHNUNG")
                    .set_TextMatrix(0, .Cols - 1, Trt("Projekt/Schätzung Bezeichnung"))
                    .set_ColAlignment(.Cols - 1, AlignmentSettings.flexAlignLeftCenter)


                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "NACHLBODERDIN")
                    .set_TextMatrix(0, .Cols - 1, Trt("KG-Art"))
                    .set_ColAlignment(.Cols - 1, AlignmentSettings.flexAlignRightCenter)

                    Dim indexFuerZeile As Integer = 0
                    Dim lastPROIndex As Int32 = 0
                    Dim lastOutlineLevel As Int16 = 0
                    For Each lHashtable In Me.CollOfHashtable
                        ' A header row is added whenever PROID differs from the previous row, so
                        ' the list must be grouped by project or a project gets several headers.
                        ' Because lastPROIndex starts at 0, a first row with PROID 0 gets no
                        ' header.
                        If CInt(lHashtable.Item("PROID".ToUpper)) <> lastPROIndex Then
                            .Rows = .Rows + 1
                            indexFuerZeile = .Rows - 1
                            .set_RowData(indexFuerZeile, "P" & lHashtable.Item("PROID").ToString)
                            .set_TextMatrix(indexFuerZeile, .get_ColIndex("PRONR"), lHashtable.Item("PRONR".ToUpper).ToString)
                            .set_TextMatrix(indexFuerZeile, .get_ColIndex("BEZEICHNUNG"), lHashtable.Item("PROBEZ".ToUpper).ToString)
                            .set_TextMatrix(indexFuerZeile, .get_ColIndex("NACHLBODERDIN"), "")
                            lastOutlineLevel = 0
                            .IsSubtotal(indexFuerZeile) = True
                            .set_RowOutlineLevel(indexFuerZeile, lastOutlineLevel)
                            lastPROIndex = CInt(lHashtable.Item("PROID".ToUpper))
                        End If
                        .Rows = .Rows + 1
                        indexFuerZeile = .Rows - 1
                        .set_RowData(indexFuerZeile, lHashtable.Item("BKBNETID"))
                        Dim lfdNrText As String = ""
                        If Not IsDBNull(lHashtable.Item("BKBNETLFDNR".ToUpper)) Then
                            If lHashtable.Item("BKBNETLFDNR".ToUpper) IsNot Nothing Then
                                lfdNrText = lHashtable.Item("BKBNETLFDNR".ToUpper).ToString
                            End If
                        End If
                        ' The running number read just above is replaced by an empty string, so
                        ' estimate rows show nothing in the project-number column.
                        lfdNrText = ""
                        .set_TextMatrix(indexFuerZeile, .get_ColIndex("PRONR"), lfdNrText)
                        .set_TextMatrix(indexFuerZeile, .get_ColIndex("BEZEICHNUNG"), lHashtable.Item("BKBNETBEZEICHNUNG".ToUpper).ToString)
                        .set_TextMatrix(indexFuerZeile, .get_ColIndex("NACHLBODERDIN"), cKoKostenGrpHead.GetAnzeigeNameFromName(lHashtable.Item("BKBNETNACHLBODERDIN".ToUpper).ToString))
                        lastOutlineLevel = 1
                        .IsSubtotal(indexFuerZeile) = True
                        .set_RowOutlineLevel(indexFuerZeile, lastOutlineLevel)
                    Next
                    ' Shows the tree at outline level 0, so only project rows are visible at
                    ' first; positioning to a level-1 row below expands its project.
                    .Tree.Show(0)
                End If

                ' Calculation list. The number is passed through GetAnzeigeNameFromName like the
                ' kind columns elsewhere.
                If typeOfObjects Is GetType(cBaseKalkulation) Then
                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("Elementkalkulationen v4.x")
                    End If
                    Dim lhashTab As Hashtable
                    .Rows = 0
                    .Cols = 0
                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)
                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "KALKNUMMER")
                    .set_TextMatrix(0, .Cols - 1, Trt("Nummer"))
                    .set_ColAlignment(.Cols - 1, AlignmentSettings.flexAlignLeftCenter)

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "BEZEICHNUNG")
                    .set_TextMatrix(0, .Cols - 1, Trt("Bezeichnung"))

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "DATUM")
                    .set_TextMatrix(.FixedRows - 1, .Cols - 1, Trt("Datum"))
                    .set_ColAlignment(.Cols - 1, AlignmentSettings.flexAlignRightCenter)


                    Dim index As Int32 = 0

                    .Rows = Me.CollOfHashtable.Count + 1

                    For Each lhashTab In Me.CollOfHashtable
                        index = index + 1

                        .set_RowData(index, lhashTab.Item("ID"))
                        .set_TextMatrix(index, .get_ColIndex("KALKNUMMER"), cKoKostenGrpHead.GetAnzeigeNameFromName(lhashTab.Item("KALKNUMMER".ToUpper).ToString))
                        ' If the description or date key is missing or empty, the exception from
                        ' ToString is swallowed. Those cells stay blank and the loop carries on
                        ' with the next row.
                        Try
                            .set_TextMatrix(index, .get_ColIndex("BEZEICHNUNG"), lhashTab.Item("BEZEICHNUNG".ToUpper).ToString)
                            .set_TextMatrix(index, .get_ColIndex("DATUM"), lhashTab.Item("DATUM".ToUpper).ToString)
                        Catch myex As Exception
                        End Try
                    Next
                End If

                If typeOfObjects Is GetType(cKoPLZ_ORT) Then
                    If Me.Text = "" Or Me.Text = "Form1" Then
                        Me.Text = Trt("Postleitzahlen")
                    End If
                    Dim lhashTab As Hashtable
                    ' Redrawing is switched off while the potentially long postcode list is
                    ' filled, and switched back to direct drawing at the end of this branch.
                    .Redraw = RedrawSettings.flexRDNone
                    .Rows = 0
                    .Cols = 0
                    .Rows = 1
                    .Cols = 1
                    .set_ColWidth(0, 25)
                    .FixedCols = 1          'FixedColumn, um Neuanlage einzufügen
                    .FixedRows = 1          'FixedRow mit Überschriften

                    .Cols = .Cols + 1
                    .set_ColKey(.Cols - 1, "PLZ")
                    .set_TextMatrix(0, .Cols - 1, Trt("PLZ"))

                    .Cols = .Cols + 1
                    ' This key is mixed case, unlike the others; the lookups below use the same
                    ' string, while the hashtable key is "ORT".
                    .set_ColKey(.Cols - 1, "Ort")
                    .set_TextMatrix(0, .Cols - 1, Trt("Ort"))

                    Dim index As Int32 = 0

                    .Rows = Me.CollOfHashtable.Count + 1

                    For Each lhashTab In Me.CollOfHashtable
                        index = index + 1

                        .set_RowData(index, lhashTab.Item("ID"))
                        .set_TextMatrix(index, .get_ColIndex("PLZ"), lhashTab.Item("PLZ".ToUpper).ToString)
                        .set_TextMatrix(index, .get_ColIndex("Ort"), lhashTab.Item("Ort".ToUpper).ToString)
                    Next
                    .Redraw = RedrawSettings.flexRDDirect
                End If
            End If
            ' Columns are sized to their content first, because the form size is then derived from
            ' the grid; the minimum width is applied last so it wins.
            FlexNetSpaltenOptimierenAuchVergroessern(FlexAuswahl, 0, 0)
            FensterGroesseAnpassenAnFlex(Me, FlexAuswahl, ToolStrip1.Size.Height, (StatusBar.Height + ToolStrip1.Top))
            If minFensterWidth > 0 Then
                If Me.Width < minFensterWidth Then
                    Me.Width = minFensterWidth
                End If
            End If
            AddHandler FlexAuswahl.AfterSelChange, AddressOf FlexAuswahl_AfterSelChange
            AddHandler FlexAuswahl.AfterRowColChange, AddressOf FlexAuswahl_AfterRowColChange

            ' With data rows and no freshly added row, the cursor goes to row 1. Setting -1 first
            ' makes the move to row 1 a real change even if row 1 was already current, so
            ' AfterRowColChange runs.
            If FlexAuswahl.Rows > 1 And neuAmEnde = False Then
                .Row = -1
                .Row = 1
                ' FindRow searches the row data for the ID. Row 1 is already current, so only hits
                ' below it need a move.
                If lIDToPositionTo > 0 Then
                    Dim foundRow As Integer = FlexAuswahl.FindRow(lIDToPositionTo)
                    If foundRow > 1 Then
                        ' A level-1 tree row can be inside a collapsed project, so it is made
                        ' visible, which can change the visible content; the grid and form are
                        ' then sized again before selecting it. Other rows are just selected and
                        ' scrolled to the top.
                        If FlexAuswahl.RowOutlineLevel(foundRow) = 1 Then
                            ModC1FlexNetC.Flex_MakeRowVisible(FlexAuswahl, foundRow)
                            FlexNetSpaltenOptimierenAuchVergroessern(FlexAuswahl, 0, 0)
                            FensterGroesseAnpassenAnFlex(Me, FlexAuswahl, ToolStrip1.Size.Height, StatusBar.Height + ToolStrip1.Top)
                            .Row = foundRow
                        Else
                            .Row = foundRow
                            .TopRow = .Row
                        End If
                    End If
                End If

            End If
        End With

        'Multiline Select Vorauswahl
        If bWithMultilineSelect = True Then
            If sMultiLineSelectPreSelectionKeys <> "" Then
                Dim array() As String = sMultiLineSelectPreSelectionKeys.Split(CChar(","))
                Dim myIsFirstRow As Boolean = True
                ' Each key loses its first character before parsing. If parsing fails, TryParse
                ' sets the value to 0, so the search looks for row data 0. FindRow's -1 for "not
                ' found" is filtered out by the range check.
                For Each lString In array
                    Dim idToSearchFor As Int32 = -1
                    Int32.TryParse(lString.Substring(1), idToSearchFor)
                    Dim rowIndex As Int32 = -1
                    rowIndex = FlexAuswahl.FindRow(idToSearchFor)
                    If rowIndex >= FlexAuswahl.FixedRows And rowIndex <= FlexAuswahl.Rows - 1 Then
                        ' The first row found becomes current and is scrolled to the top; every
                        ' row found is selected.
                        If myIsFirstRow = True Then
                            FlexAuswahl.Row = rowIndex
                            FlexAuswahl.TopRow = FlexAuswahl.Row
                            myIsFirstRow = False
                        End If
                        Me.FlexAuswahl.IsSelected(rowIndex) = True
                    End If
                Next
            End If
        End If

        ' When the "Alle" button is shown, the list opens with every data row selected.
        If Me.TSButtonAlle.Visible Then
            Me.TSButtonAlle.Checked = True
            TSButtonAlle_Click(Me.TSButtonAlle, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Reads the dimensions flagged ShowInKo, sorted by name, and joins them into a drop-down list
    ''' where each entry is preceded by "|", e.g. "|m|m²". With no such dimensions the result is an
    ''' empty string.
    ''' </summary>
    Private Function getOnlyDimensionComboStr() As String
        Dim returnString As String = ""

        Dim lKoDimension As New cKoDimensionen
        Dim lCol As Collection = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(lKoDimension.FullDatabaseName, lKoDimension.GetType, "[ShowInKo] = True", "[Dimension]", Nothing, Nothing)
        Dim lKoDimensionInLoop As cKoDimensionen
        For Each lKoDimensionInLoop In lCol
            returnString = returnString & "|" & lKoDimensionInLoop.Dimension
        Next

        getOnlyDimensionComboStr = returnString
    End Function

    ''' <summary>
    ''' Clears the ID results and closes. RetBezugsKenngroesse and bOk are left as they are.
    ''' </summary>
    Private Sub btnAbbruch_Click(sender As System.Object, e As System.EventArgs) Handles btnAbbruch.Click
        RetID = 0
        RetIDs = ""
        Me.Close()
    End Sub

    ''' <summary>
    ''' The current row gives RetID; a project header row ("P" prefix) gives -1. With a selection,
    ''' every selected non-header row is added to RetIDs, and the first of them replaces RetID if it
    ''' is still -1. Example: current row "P3", selected rows "P3", 17 and 22 give RetID 17 and
    ''' RetIDs "17,22". If only header rows were involved, RetID stays -1 and the call ends as a
    ''' cancel.
    ''' </summary>
    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        With FlexAuswahl
            ' Row 0 is the header and -1 means no row, so both count as cancelling.
            If .Row < 1 Then
                btnAbbruch_Click(Nothing, Nothing)
                Exit Sub
            End If
            Dim lStrinesgReturn As String = .RowData(.Row).ToString
            If lStrinesgReturn.StartsWith("P") Then
                RetID = -1
            Else
                RetID = CInt(lStrinesgReturn)
            End If
            RetBezugsKenngroesse = Me.TSComboBoxBezugsKenngroesse.Text
            bOk = True
            If .SelectedRows >= 1 Then
                For i As Integer = 0 To .SelectedRows - 1
                    lStrinesgReturn = .RowData(.SelectedRow(i)).ToString
                    If Not lStrinesgReturn.StartsWith("P") Then
                        If Me.RetID = -1 Then
                            Me.RetID = CInt(lStrinesgReturn)
                        End If
                        ' IDs are appended to whatever RetIDs already holds; Load clears it on
                        ' every load. The trailing comma is removed after the loop.
                        RetIDs = RetIDs & lStrinesgReturn & ","
                    End If
                Next
                If RetIDs.EndsWith(",") Then
                    RetIDs = RetIDs.Substring(0, RetIDs.Length - 1)
                End If
            Else
                lStrinesgReturn = .RowData(.Row).ToString
                If lStrinesgReturn.StartsWith("P") Then
                    RetID = -1
                End If
                RetIDs = RetID.ToString
            End If
            If RetID = -1 Then
                btnAbbruch_Click(Nothing, Nothing)
                Exit Sub

            End If
        End With

        Me.Close()

    End Sub

    ''' <summary>
    ''' Saves the committed cell of the edited entity types. Row data Nothing marks a new row that
    ''' has not been saved yet. A new row whose key cell is empty is removed, and so is one whose
    ''' key already exists. An existing row whose key is changed to one that exists is reloaded and
    ''' its stored key put back.
    ''' </summary>
    Private Sub FlexAuswahl_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexAuswahl.AfterEdit
        With FlexAuswahl
            If typeOfObjects Is GetType(cKoKoKenngroessen) Then
                Dim bIsNew As Boolean = False
                If .RowData(e.Row) Is Nothing Then
                    bIsNew = True
                End If
                ' The abbreviation is cut to its first 10 characters, e.g. "ABCDEFGHIJKL" becomes
                ' "ABCDEFGHIJ".
                If .get_TextMatrix(e.Row, .get_ColIndex("KUERZEL")).ToString.Length > 10 Then
                    .set_TextMatrix(e.Row, .get_ColIndex("KUERZEL"), .get_TextMatrix(e.Row, .get_ColIndex("KUERZEL")).ToString.Substring(0, 10))
                End If
                If bIsNew Then
                    ' A new row is removed if its abbreviation is still blank when any of its
                    ' cells is committed. doNeu therefore starts the edit in the abbreviation
                    ' column.
                    If .get_TextMatrix(e.Row, .get_ColIndex("KUERZEL")).ToString.Trim = "" Then
                        .RemoveItem(e.Row)
                    Else
                        Dim lKoKenngroesse As New cKoKoKenngroessen
                        lKoKenngroesse.Kuerzel = .get_TextMatrix(e.Row, .get_ColIndex("KUERZEL"))
                        If lKoKenngroesse.Exist > 0 Then
                            MsgBox("'" & lKoKenngroesse.Kuerzel & "'  " & Trt("bereits vorhanden") & "!", MsgBoxStyle.Information Or MsgBoxStyle.SystemModal)
                            .RemoveItem(e.Row)
                        Else
                            lKoKenngroesse.Bezeichnung = .get_TextMatrix(e.Row, .get_ColIndex("BEZEICHNUNG"))
                            lKoKenngroesse.Dimension = .get_TextMatrix(e.Row, .get_ColIndex("DIMENSION"))
                            lKoKenngroesse.Aktualisierung = Date.Now
                            lKoKenngroesse.LastUser = 0
                            lKoKenngroesse.Speichern()
                            ' The new ID goes into the row data and the collection key, so later
                            ' edits of this row take the update path and doDelete can find the
                            ' object.
                            .set_RowData(e.Row, lKoKenngroesse.ID)
                            CollOfSingleDBObjects.Add(lKoKenngroesse, "I" & lKoKenngroesse.ID)
                        End If
                    End If
                Else
                    ' Clearing an existing abbreviation restores the text FlexAuswahl_BeforeEdit
                    ' kept in Tag, and nothing is saved.
                    If .get_TextMatrix(e.Row, .get_ColIndex("KUERZEL")).ToString.Trim = "" Then
                        .set_TextMatrix(e.Row, .get_ColIndex("KUERZEL"), .Tag.ToString)
                        Exit Sub
                    End If
                    Dim lKoKenngroesse As New cKoKoKenngroessen
                    lKoKenngroesse.Kuerzel = .get_TextMatrix(e.Row, .get_ColIndex("KUERZEL"))
                    ' A duplicate check counts only when the abbreviation column itself was
                    ' edited. Edits to other columns are saved together with the abbreviation
                    ' already in the row.
                    If lKoKenngroesse.Exist > 0 And e.Col = .get_ColIndex("KUERZEL") Then
                        lKoKenngroesse.ID = CInt(.RowData(e.Row))
                        lKoKenngroesse.Laden()
                        .set_TextMatrix(e.Row, .get_ColIndex("KUERZEL"), lKoKenngroesse.Kuerzel)
                        e.Cancel = True
                    Else
                        lKoKenngroesse.ID = CInt(.RowData(e.Row))
                        lKoKenngroesse.Bezeichnung = .get_TextMatrix(e.Row, .get_ColIndex("BEZEICHNUNG"))
                        lKoKenngroesse.Dimension = .get_TextMatrix(e.Row, .get_ColIndex("DIMENSION"))
                        lKoKenngroesse.Aktualisierung = Date.Now
                        lKoKenngroesse.LastUser = 0
                        lKoKenngroesse.Speichern()
                    End If
                End If
            End If

            If typeOfObjects Is GetType(cKoKostenGrpDetail) Then
                Dim bIsNew As Boolean = False
                If .RowData(e.Row) Is Nothing Then
                    bIsNew = True

                End If
                ' Cost-group detail rows use the same new/update pattern with DINNUMMER as the
                ' key. A duplicate is removed without a message, and HeadID comes from
                ' ParentIDfuerKostengruppen.
                If bIsNew Then
                    If .get_TextMatrix(e.Row, .get_ColIndex("DINNUMMER")) = "" Then
                        .RemoveItem(e.Row)
                    Else
                        Dim lKoKostenGrpDetail As New cKoKostenGrpDetail
                        lKoKostenGrpDetail.HeadID = Me.ParentIDfuerKostengruppen
                        lKoKostenGrpDetail.DINNummer = .get_TextMatrix(e.Row, .get_ColIndex("DINNUMMER"))
                        If lKoKostenGrpDetail.Exist > 0 Then
                            .RemoveItem(e.Row)
                        Else
                            lKoKostenGrpDetail.Bezeichnung = .get_TextMatrix(e.Row, .get_ColIndex("BEZEICHNUNG"))
                            lKoKostenGrpDetail.MWSt = .get_ValueMatrix(e.Row, .get_ColIndex("MWST"))
                            lKoKostenGrpDetail.Aktualisierung = Date.Now
                            lKoKostenGrpDetail.LastUser = 0
                            lKoKostenGrpDetail.Speichern()
                            .set_RowData(e.Row, lKoKostenGrpDetail.ID)
                            CollOfSingleDBObjects.Add(lKoKostenGrpDetail, "I" & lKoKostenGrpDetail.ID)
                        End If
                    End If
                Else
                    Dim lKoKostenGrpDetail As New cKoKostenGrpDetail
                    lKoKostenGrpDetail.HeadID = Me.ParentIDfuerKostengruppen
                    lKoKostenGrpDetail.DINNummer = .get_TextMatrix(e.Row, .get_ColIndex("DINNUMMER"))
                    If lKoKostenGrpDetail.Exist > 0 And e.Col = .get_ColIndex("DINNUMMER") Then
                        lKoKostenGrpDetail.ID = CInt(.RowData(e.Row))
                        lKoKostenGrpDetail.Laden()
                        .set_TextMatrix(e.Row, .get_ColIndex("DINNUMMER"), lKoKostenGrpDetail.DINNummer)
                        e.Cancel = True
                    Else
                        lKoKostenGrpDetail.ID = CInt(.RowData(e.Row))
                        lKoKostenGrpDetail.Bezeichnung = .get_TextMatrix(e.Row, .get_ColIndex("BEZEICHNUNG"))
                        lKoKostenGrpDetail.MWSt = .get_ValueMatrix(e.Row, .get_ColIndex("MWST"))
                        lKoKostenGrpDetail.Aktualisierung = Date.Now
                        lKoKostenGrpDetail.LastUser = 0
                        lKoKostenGrpDetail.Speichern()
                    End If
                End If
            End If

            If typeOfObjects Is GetType(cKoDimensionen) Then
                Dim bIsNew As Boolean = False
                If .RowData(e.Row) Is Nothing Then
                    bIsNew = True

                End If
                If bIsNew Then
                    If .get_TextMatrix(e.Row, .get_ColIndex("DIMENSION")) = "" Then
                        .RemoveItem(e.Row)
                    Else
                        Dim lKoDimension As New cKoDimensionen
                        lKoDimension.Dimension = .get_TextMatrix(e.Row, .get_ColIndex("DIMENSION"))
                        If lKoDimension.Exist > 0 Then
                            .RemoveItem(e.Row)
                        Else
                            lKoDimension.DimBez = .get_TextMatrix(e.Row, .get_ColIndex("DIMBEZ"))
                            lKoDimension.Aktualisierung = Date.Now
                            lKoDimension.LastUser = 0
                            ' New dimensions are always saved as shown, and the display cell is
                            ' ticked so it matches the stored value.
                            .set_TextMatrix(e.Row, .get_ColIndex("SHOWINKO"), "True")
                            lKoDimension.ShowInKo = CBool(.get_TextMatrix(e.Row, .get_ColIndex("SHOWINKO")))
                            lKoDimension.Speichern()
                            .set_RowData(e.Row, lKoDimension.ID)
                            CollOfSingleDBObjects.Add(lKoDimension, "I" & lKoDimension.ID)
                        End If
                    End If
                Else
                    Dim lKoDimension As New cKoDimensionen
                    lKoDimension.Dimension = .get_TextMatrix(e.Row, .get_ColIndex("DIMENSION"))
                    If lKoDimension.Exist > 0 And e.Col = .get_ColIndex("DIMENSION") Then
                        lKoDimension.ID = CLng(.RowData(e.Row))
                        lKoDimension.Laden()
                        .set_TextMatrix(e.Row, .get_ColIndex("DIMENSION"), lKoDimension.Dimension)
                        e.Cancel = True
                    Else
                        lKoDimension.ID = CLng(.RowData(e.Row))
                        lKoDimension.DimBez = .get_TextMatrix(e.Row, .get_ColIndex("DIMBEZ"))
                        lKoDimension.Aktualisierung = Date.Now
                        lKoDimension.LastUser = 0

                        Dim myString As String = .get_TextMatrix(e.Row, .get_ColIndex("SHOWINKO"))
                        lKoDimension.ShowInKo = CBool(.get_TextMatrix(e.Row, .get_ColIndex("SHOWINKO")))
                        lKoDimension.Speichern()
                    End If
                End If
            End If

            ' Position types are only updated, never created here. An existing position type
            ' entered into the type column is reverted to the stored one.
            If typeOfObjects Is GetType(cKoGAEB) Then
                If .RowData(e.Row) IsNot Nothing Then
                    Dim lKoGAEB As New cKoGAEB
                    lKoGAEB.Posart = .get_TextMatrix(e.Row, .get_ColIndex("POSART"))
                    If lKoGAEB.Exist > 0 And e.Col = .get_ColIndex("POSART") Then
                        lKoGAEB.ID = CInt(.RowData(e.Row))
                        lKoGAEB.Laden()
                        .set_TextMatrix(e.Row, .get_ColIndex("POSART"), lKoGAEB.Posart)
                        e.Cancel = True
                    Else
                        lKoGAEB.ID = CInt(.RowData(e.Row))
                        lKoGAEB.Bezeichnung = .get_TextMatrix(e.Row, .get_ColIndex("BEZEICHNUNG"))
                        Dim myString As String = .get_TextMatrix(e.Row, .get_ColIndex("OHNEGP"))

                        ' The checkbox text is stored as a short, -1 for "True" and 0 otherwise.
                        lKoGAEB.ohneGP = CShort(IIf(CBool(.get_TextMatrix(e.Row, .get_ColIndex("OHNEGP"))), -1, 0))
                        lKoGAEB.DruckBez = .get_TextMatrix(e.Row, .get_ColIndex("DRUCKBEZ"))
                        lKoGAEB.Aktualisierung = Date.Now
                        lKoGAEB.LastUser = 0
                        lKoGAEB.Speichern()
                    End If
                End If
            End If
        End With
    End Sub


    ''' <summary>
    ''' Besides the marker and status update, a move to another column clears the type-ahead buffer,
    ''' so the search starts fresh in each column.
    ''' </summary>
    Private Sub FlexAuswahl_AfterRowColChange(sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles FlexAuswahl.AfterRowColChange
        AfterRowColChangeNet(FlexAuswahl, e, ImageFlexArrow)
        If e.NewRange.c1 <> e.OldRange.c1 Then
            clsSearchInFlexC.ClearBuffer()
        End If
        Dim myString As String = " "
        If LBAktDetailAnzeige.Text <> "" Then
            myString = LBAktDetailAnzeige.Text
        End If
        Dim myStringPos As String = ""
        With FlexAuswahl
            myStringPos = (.Row - .FixedRows + 1) & " / " & (.Rows - 1 - .FixedRows + 1)
        End With

        SetStatusBarLabels(myString, myStringPos)
    End Sub

    Private Sub TSBOk_Click(sender As System.Object, e As System.EventArgs) Handles TSBOk.Click
        btnOk_Click(Nothing, Nothing)
    End Sub

    Private Sub TSBCloseApp_Click(sender As System.Object, e As System.EventArgs) Handles TSBCloseApp.Click
        btnAbbruch_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Keeps the grid filling the space between the toolbar and the status bar.
    ''' </summary>
    Private Sub frmAuswahl_Resize(sender As System.Object, e As System.EventArgs) Handles MyBase.Resize
        FlexAuswahl.Top = ToolStrip1.Top + ToolStrip1.Height
        FlexAuswahl.Left = ToolStrip1.Left
        FlexAuswahl.Width = ToolStrip1.Width
        FlexAuswahl.Height = Me.ClientSize.Height - (ToolStrip1.Top + ToolStrip1.Height) - StatusBar.Height
    End Sub

    Private Sub TSBEdit_Click(sender As System.Object, e As System.EventArgs) Handles TSBEdit.Click
        doEdit(TSBEdit)
    End Sub

    ''' <summary>
    ''' Toggles edit mode from either the toolbar button or the menu item and keeps both in the same
    ''' state. The button branch reads the button's current Checked value, while the menu branch
    ''' reads its own value before flipping it. Any other sender type changes nothing.
    ''' </summary>
    Private Sub doEdit(sender As Object)
        If sender.GetType Is GetType(System.Windows.Forms.ToolStripButton) Then
            Dim lToolStripBtn As System.Windows.Forms.ToolStripButton = CType(sender, System.Windows.Forms.ToolStripButton)
            If lToolStripBtn.Name.ToUpper = "TSBEdit".ToUpper Then
                If lToolStripBtn.Checked Then
                    mvarHatListeBearbeitet = True
                    mnuEditiermodusToolStripMenuItem.Checked = True
                    ' Keyboard-and-mouse editing also stops the type-ahead search, which runs only
                    ' while the grid is not editable.
                    FlexAuswahl.Editable = EditableSettings.flexEDKbdMouse
                Else
                    mnuEditiermodusToolStripMenuItem.Checked = False
                    FlexAuswahl.Editable = EditableSettings.flexEDNone
                End If
            End If
        End If
        If sender.GetType Is GetType(System.Windows.Forms.ToolStripMenuItem) Then
            Dim lToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem = CType(sender, System.Windows.Forms.ToolStripMenuItem)
            If lToolStripMenuItem.Name.ToUpper = "mnuEditiermodusToolStripMenuItem".ToUpper Then
                If lToolStripMenuItem.Checked = False Then
                    mvarHatListeBearbeitet = True
                    lToolStripMenuItem.Checked = True
                    TSBEdit.Checked = True
                    FlexAuswahl.Editable = EditableSettings.flexEDKbdMouse
                Else
                    lToolStripMenuItem.Checked = False
                    TSBEdit.Checked = False
                    FlexAuswahl.Editable = EditableSettings.flexEDNone
                End If
            End If
        End If
    End Sub

    Private Sub TSBNeu_Click(sender As System.Object, e As System.EventArgs) Handles TSBNeu.Click
        doNeu()
    End Sub

    ''' <summary>
    ''' Appends an empty row, scrolls to it and opens its key cell in edit mode. The row data stays
    ''' Nothing, which FlexAuswahl_AfterEdit treats as a new record. For types with no key column,
    ''' the current column is kept.
    ''' </summary>
    Private Sub doNeu()
        mvarHatListeBearbeitet = True
        With FlexAuswahl
            'neue Zeile hinzufügen
            .Rows = .Rows + 1
            .TopRow = .Rows - 1
            .Row = .Rows - 1
            If typeOfObjects Is GetType(cKoKoKenngroessen) Then
                .Col = .get_ColIndex("KUERZEL")
            End If

            If typeOfObjects Is GetType(cKoKostenGrpDetail) Then
                .Col = .get_ColIndex("DINNUMMER")
            End If

            If typeOfObjects Is GetType(cKoDimensionen) Then
                .Col = .get_ColIndex("DIMENSION")
            End If
            TSBEdit.CheckState = CheckState.Checked
            doEdit(TSBEdit)
            .EditCell()
        End With
    End Sub

    Private Sub TSBDelete_Click(sender As System.Object, e As System.EventArgs) Handles TSBDelete.Click
        doDelete()
    End Sub

    ''' <summary>
    ''' Deletes the record of the current row from the database, from the collection and from the
    ''' grid. A row without an ID (CLng of Nothing is 0) is left untouched.
    ''' </summary>
    Private Sub doDelete()
        mvarHatListeBearbeitet = True
        With FlexAuswahl
            If .Row > 0 Then
                If CLng(.RowData(.Row)) > 0 Then
                    CType(CollOfSingleDBObjects("I" & CLng(.RowData(.Row))), Qualevia.Allgemein.DB.SingleDBObj).Loeschen()
                    CollOfSingleDBObjects.Remove("I" & CLng(.RowData(.Row)))
                    .RemoveItem(.Row)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Without multi-select, a list-box selection set by a click in the fixed column is reduced to
    ''' the current row. The handler is detached while rows are deselected so those changes do not
    ''' call it again, and the loop runs backwards because deselecting shrinks the list being read.
    ''' </summary>
    Private Sub FlexAuswahl_AfterSelChange(sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles FlexAuswahl.AfterSelChange
        With FlexAuswahl
            If Me.bWithMultilineSelect = False Then
                If .SelectionMode = SelModeSettings.flexSelectionListBox Then
                    If .SelectedRows > 1 Then
                        RemoveHandler FlexAuswahl.AfterSelChange, AddressOf FlexAuswahl_AfterSelChange
                        For i As Integer = (.SelectedRows - 1) To 0 Step -1
                            If .SelectedRow(i) <> .Row Then
                                .IsSelected(.SelectedRow(i)) = False
                            End If
                        Next
                        AddHandler FlexAuswahl.AfterSelChange, AddressOf FlexAuswahl_AfterSelChange
                    End If

                End If
            End If
        End With
        With FlexAuswahl
            ' "Alle" is checked only when every data row is selected, e.g. 5 selected rows with
            ' Rows 6 and FixedRows 1.
            If .SelectedRows = .Rows - .FixedRows Then
                TSButtonAlle.Checked = True
            Else
                TSButtonAlle.Checked = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' In the position-type view every edit is redirected to the print-name column. Otherwise the
    ''' cell's text is kept in Tag so FlexAuswahl_AfterEdit can restore a cleared key.
    ''' </summary>
    Private Sub FlexAuswahl_BeforeEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles FlexAuswahl.BeforeEdit
        With FlexAuswahl
            If typeOfObjects Is GetType(cKoGAEB) Then
                If e.Col <> .get_ColIndex("DRUCKBEZ") Then
                    .Col = .get_ColIndex("DRUCKBEZ")
                    .EditCell()
                    Exit Sub
                End If
            End If
            .Tag = .get_TextMatrix(e.Row, e.Col)
        End With
    End Sub

    ''' <summary>
    ''' Grid the shared search helper pointed to before this form took it over; given back when the
    ''' form closes.
    ''' </summary>
    Dim merkeClsSearchInFlexC_Flex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic = Nothing
    ''' <summary>
    ''' The previous grid is remembered only when it is not this one, so re-entering the grid does
    ''' not overwrite it. The helper is then pointed here with an empty buffer.
    ''' </summary>
    Private Sub FlexAuswahl_Enter(sender As Object, e As EventArgs) Handles FlexAuswahl.Enter
        If clsSearchInFlexC.FlexGridClassic IsNot FlexAuswahl Then
            merkeClsSearchInFlexC_Flex = clsSearchInFlexC.FlexGridClassic
        End If
        clsSearchInFlexC.FlexGridClassic = FlexAuswahl
        clsSearchInFlexC.ClearBuffer()
        clsSearchInFlexC.FromBeginning = False
        clsSearchInFlexC.StartTimer()
    End Sub

    Private Sub FlexAuswahl_Leave(sender As Object, e As EventArgs) Handles FlexAuswahl.Leave
        clsSearchInFlexC.EndTimer()
    End Sub

    ''' <summary>
    ''' Outside edit mode each typed character extends the search text; a result above 0 is a row
    ''' found, which becomes current and is scrolled into view.
    ''' </summary>
    Private Sub FlexAuswahl_KeyPress(sender As Object, e As KeyPressEventArgs) Handles FlexAuswahl.KeyPress
        With FlexAuswahl
            If .Editable = EditableSettings.flexEDNone Then
                clsSearchInFlexC.Buffer = clsSearchInFlexC.Buffer & e.KeyChar.ToString

                Dim index As Integer = clsSearchInFlexC.Search(False)
                If index > 0 Then
                    .Row = index
                    ModC1FlexNetC.Flex_MakeRowVisible(FlexAuswahl, .Row)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Enter on a cell painted in the lock colour jumps on to the next editable cell in
    ''' left-right-down order.
    ''' </summary>
    Private Sub FlexAuswahl_KeyDown(sender As Object, e As KeyEventArgs) Handles FlexAuswahl.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim myC1FlexCellWeiterschaltung As ModC1FlexNetC.FlexCellWeiterschaltung = ModC1FlexNetC.FlexCellWeiterschaltung.LeftRightDown
            With FlexAuswahl
                'Prüfen ob die aktuelle Zelle gesperrt ist
                Dim myColorDarunterDerUngleicheCellInRow As Object = .Cell(CellPropertySettings.flexcpBackColor, .Row, .Col, .Row, .Col)
                If myColorDarunterDerUngleicheCellInRow.Equals(ModC1FlexNetC.sperrFarbeFlex) Then
                    ModC1FlexNetC.Flex_PositionToNextEditableCell(FlexAuswahl, myC1FlexCellWeiterschaltung, "")
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Enter while a cell is being edited always moves on in the same left-right-down order.
    ''' </summary>
    Private Sub FlexAuswahl_KeyDownEdit(sender As Object, e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles FlexAuswahl.KeyDownEdit
        If e.KeyCode = Keys.Enter Then
            Dim myC1FlexCellWeiterschaltung As ModC1FlexNetC.FlexCellWeiterschaltung = ModC1FlexNetC.FlexCellWeiterschaltung.LeftRightDown
            With FlexAuswahl
                ModC1FlexNetC.Flex_PositionToNextEditableCell(FlexAuswahl, myC1FlexCellWeiterschaltung, "")
            End With
        End If
    End Sub

    Private Sub FlexAuswahl_KeyUp(sender As Object, e As KeyEventArgs) Handles FlexAuswahl.KeyUp
        'letzte Zeile
        With FlexAuswahl
            ' Enter in the last cell of the last row appends a new row when adding is allowed.
            If .Col = FlexAuswahl.Cols - 1 And .Row = FlexAuswahl.Rows - 1 Then
                If e.KeyCode = Keys.Enter And bWithNeu Then
                    TSBNeu_Click(Nothing, Nothing)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Only digits and control characters such as Backspace pass unchanged; every other character
    ''' is replaced by Chr(0).
    ''' </summary>
    Private Sub TSTextBoxHierarchie_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TSTextBoxHierarchie.KeyPress
        If Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.KeyChar = Chr(0)
        End If
    End Sub

    ''' <summary>
    ''' The button's checked state decides whether all data rows are selected or cleared.
    ''' </summary>
    Private Sub TSButtonAlle_Click(sender As Object, e As EventArgs) Handles TSButtonAlle.Click
        Dim selMode As Int32 = 0
        If Me.TSButtonAlle.Checked Then
            With Me.FlexAuswahl
                selMode = .SelectionMode
            End With
            de_selektiereAlle(True)
        Else
            de_selektiereAlle(False)
        End If
    End Sub

    ''' <summary>
    ''' Sets the selection of every data row, skipping the fixed header rows.
    ''' </summary>
    Private Sub de_selektiereAlle(parTrueFalse As Boolean)
        With FlexAuswahl
            For i As Integer = .FixedRows To .Rows - 1
                .IsSelected(i) = parTrueFalse
            Next
        End With
    End Sub

    ''' <summary>
    ''' Selects every row whose number starts with 3 or 4, e.g. "3", "310" or "400", and clears all
    ''' others. "Alle" is unchecked because the selection is no longer complete. Without the number
    ''' column (index -1), nothing changes.
    ''' </summary>
    Private Sub TSButton300und400_Click(sender As Object, e As EventArgs) Handles TSButton300und400.Click
        Dim selMode As Int32 = 0
        With FlexAuswahl
            selMode = .SelectionMode
        End With
        With FlexAuswahl
            Dim indexDIN As Int32 = .get_ColIndex("DINNUMMER")
            If indexDIN >= 0 Then
                For i As Integer = .FixedRows To .Rows - 1
                    Dim myDinNummer As String = .get_TextMatrix(i, indexDIN).Trim
                    If myDinNummer.StartsWith("3") Or myDinNummer.StartsWith("4") Then
                        .IsSelected(i) = True
                    Else
                        .IsSelected(i) = False
                    End If
                Next
                Me.TSButtonAlle.Checked = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' The detail label takes the status bar width minus 20 pixels, and minus the position label
    ''' when that is shown; e.g. 600 wide with an 80-pixel position label leaves 500.
    ''' </summary>
    Private Sub SetStatusBarLabels(ByVal parLBAktDetailAnzeigeText As String, ByVal parLBPositionText As String)
        Dim myReduziereBreiteFuerSchatten As Int32 = 20
        Me.LBAktDetailAnzeige.Visible = True
        Me.LBAktDetailAnzeige.Text = parLBAktDetailAnzeigeText
        Me.LBAktDetailAnzeige.Width = StatusBar.Width - myReduziereBreiteFuerSchatten
        If parLBPositionText <> "" Then
            Me.LBPosition.Visible = True
            Me.LBPosition.Text = parLBPositionText
            Me.LBAktDetailAnzeige.Width -= Me.LBPosition.Width
        Else
            Me.LBPosition.Visible = False
            Me.LBPosition.Text = parLBPositionText
        End If
    End Sub

    ''' <summary>
    ''' The labels are recalculated with the same position text as the row-change handler so their
    ''' widths follow the status bar.
    ''' </summary>
    Private Sub StatusBar_Resize(sender As Object, e As EventArgs) Handles StatusBar.Resize
        Dim myString As String = " "
        If LBAktDetailAnzeige.Text <> "" Then
            myString = LBAktDetailAnzeige.Text
        End If
        Dim myStringPos As String = ""
        With FlexAuswahl
            myStringPos = (.Row - .FixedRows + 1) & " / " & (.Rows - 1 - .FixedRows + 1)
        End With
        SetStatusBarLabels(myString, myStringPos)
    End Sub

    Private Sub mnuUebernehmenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuUebernehmenToolStripMenuItem.Click
        btnOk_Click(Nothing, Nothing)
    End Sub

    Private Sub mnuNeuToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuNeuToolStripMenuItem.Click
        doNeu()
    End Sub

    Private Sub mnuAbbrechenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuAbbrechenToolStripMenuItem.Click
        btnAbbruch_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The print preview uses the window title. The second line with the project directory in front
    ''' of the title is added only when a current project directory is found.
    ''' </summary>
    Private Sub mnuDruckvorschauToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuDruckvorschauToolStripMenuItem.Click
        Dim lTitelWithProjektDir As String = Me.Text
        Dim lText As String = ""
        Dim lPath As String = getProjektDirOfKoProjektAktuell()
        If lPath <> "" Then
            lText = lPath & "\" & lTitelWithProjektDir
        End If
        ModC1FlexNetC_VsFlex.C1FlexSchnelldruck(Me, FlexAuswahl, lTitelWithProjektDir, "", lText, "", "")
    End Sub

    Private Sub mnuLoeschenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuLoeschenToolStripMenuItem.Click
        doDelete()
    End Sub

    Private Sub mnuEditiermodusToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuEditiermodusToolStripMenuItem.Click
        doEdit(mnuEditiermodusToolStripMenuItem)
    End Sub

    Private Sub mnuAllesSelektierenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuAllesSelektierenToolStripMenuItem.Click
        de_selektiereAlle(True)
        If Me.TSButtonAlle.Visible Then
            Me.TSButtonAlle.Checked = True
        End If
    End Sub

    Private Sub mnuSelektierungAufhebenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuSelektierungAufhebenToolStripMenuItem.Click
        de_selektiereAlle(False)
        If Me.TSButtonAlle.Visible Then
            Me.TSButtonAlle.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Exports the grid as shown, named after the window title, with the current project directory
    ''' as the target.
    ''' </summary>
    Private Sub mnuExportierenNachToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuExportierenNachToolStripMenuItem.Click
        Dim ProjektDir As String = getProjektDirOfKoProjektAktuell()
        Dim DocuName As String = Me.Text
        ModC1FlexNetC_VsFlex.C1FlexExportieren(Me, FlexAuswahl, ProjektDir, DocuName, "")

    End Sub
    'Übernahme bei Doppel klick auf fixed-column
    Private bClickOnFixedColumn As Boolean = False

    ''' <summary>
    ''' A double click accepts the row only when the preceding mouse-down was in the fixed column.
    ''' The flag is cleared afterwards so the next double click needs a new fixed-column press.
    ''' </summary>
    Private Sub FlexAuswahl_DoubleClick(sender As Object, e As EventArgs) Handles FlexAuswahl.DoubleClick
        With Me.FlexAuswahl
            If Me.bClickOnFixedColumn Then
                If .Row > 0 And .Row < .Rows Then
                    Me.btnOk_Click(Nothing, Nothing)
                End If
                Me.bClickOnFixedColumn = False
            End If

        End With
    End Sub

    ''' <summary>
    ''' A press inside column 0 (left of its right edge, below the header row and above the bottom
    ''' of the last row) counts as a row pick and switches to list-box selection. Any press
    ''' elsewhere in the grid switches back to free selection.
    ''' </summary>
    Private Sub FlexAuswahl_BeforeMouseDown(sender As Object, e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles FlexAuswahl.BeforeMouseDown
        With FlexAuswahl
            If e.X > 0 And e.Y > 0 Then
                Dim myRect As Rectangle = .GetCellRect(0, 0)
                Dim myRectLast As Rectangle = .GetCellRect(.Rows - 1, 0)
                If e.X < myRect.X + myRect.Width And e.Y > myRect.Y + myRect.Height And e.Y < myRectLast.Y + .RowHeight(.Rows - 1) Then
                    Me.bClickOnFixedColumn = True
                    .SelectionMode = SelModeSettings.flexSelectionListBox
                Else
                    Me.bClickOnFixedColumn = False
                    .SelectionMode = SelModeSettings.flexSelectionFree
                End If
            Else
                Me.bClickOnFixedColumn = False
            End If
        End With
    End Sub

    Private Sub ToolStripDropDownButton1_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' The view-change button sets its flag and then runs the normal OK path, so the current
    ''' selection is returned along with the request.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles TSBKGAnsicht.Click
        Me.bPressedChangeViewKostengruppen = True
        Me.btnOk_Click(Nothing, Nothing)
    End Sub

End Class
