' Shows the key figures of the current project's estimate in a grid, lets the user add, rename,
' delete and quantify them, and on OK writes changed quantities into every estimate detail whose
' Dimension equals a key figure's abbreviation and recalculates those details. Load builds the
' columns first (initFlex) and then the rows (fillFlex). Each data row keeps "K" plus the record
' ID in RowData, which is also the key into KoBKBNetKenngroessenCol, so saving, deleting and the
' quantity-form handlers all find their record through it. Quantities can come from a separate
' quantity form opened by MassenCall, whose events arrive on other threads and are passed back to
' the UI thread with Invoke. After quantities change, the form can only be left through OK.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports Qualevia.Allgemein.DB

Imports Kostenplanung

Public Class frmBauparameter

    ''' <summary>
    ''' Taken by btnOk from the abbreviation column of the current grid row.
    ''' </summary>
    Public OutRetKennwertKuerzel As String = ""                                              'Kenngrößenkürzel zurückgeben
    ''' <summary>
    ''' Set by btnOk to the RowData key ("K" plus ID) of the selected row, or to an empty string
    ''' when that row has no RowData.
    ''' </summary>
    Public OutRetKennwertIDCollectionKey As String = ""
    ''' <summary>
    ''' Abbreviation of the row to preselect; fillFlex moves the cursor to the last row whose
    ''' abbreviation equals it and leaves the row unchanged when none does.
    ''' </summary>
    Public InKennwertToPositionTo As String = ""
    ''' <summary>
    ''' Set to True when a key figure is added, edited or deleted, or when the quantity form saves.
    ''' </summary>
    Public OutRetSomethingChanged As Boolean = False
    ''' <summary>
    ''' Set by CellChanged for a change in a row whose abbreviation, upper-cased, is BRI, BGF, WF,
    ''' HNF or NF.
    ''' </summary>
    Public OutRetWertChanged_BRI_BGF_WF_HNF As Boolean = False

    ''' <summary>
    ''' Passed to AfterRowColChangeNet whenever the grid moves to another row.
    ''' </summary>
    Private ImageFlexArrow As System.Drawing.Image = frmStart.imlFlex.Images.Item("flex_arrow") '--> das Bild kommt wieder aus dem imlFlex

    ''' <summary>
    ''' Created on first use in MassenCall and released in MassenDestroy when the form closes.
    ''' </summary>
    Private clsMassen As bradaVel.bp_Massen                                   'Referenz auf die Massenklasse
    ''' <summary>
    ''' Set by MassenSaved and by deleting a key figure with a nonzero quantity; while True,
    ''' FormClosing cancels every close and btnAbbruch does nothing, and only btnOk resets it.
    ''' </summary>
    Private bMassenAnsaetzeChanged As Boolean = False                            'Kennzeichen, ob etwas über Massen geändert wurde

    Private Const neuSchaetzparamDummy As String = ""                            'neuen Parameter/Kenngröße erstmal als leeren String einfügen über Btn "Neu"
    ''' <summary>
    ''' Clones of deleted key figures, kept so saveAndCalcNew can re-point the estimate details that
    ''' still use their abbreviation.
    ''' </summary>
    Private CollDeletedParameter As New Collection
    Private CollNewParameter As New Collection

    ''' <summary>
    ''' Set by BeforeMouseDown when the press lands in the fixed column below the header;
    ''' DoubleClick reads it and then resets it.
    ''' </summary>
    Private bClickOnFixedColumn As Boolean = False                               'Doppelklick auf Spaltentitel 

    ''' <summary>
    ''' Rebuilds every data row from KoBKBNetKenngroessenCol; does nothing without a current project
    ''' or estimate. Called at load and again after each delete.
    ''' </summary>
    Private Sub fillFlex()
        ' Zero means no row matched, because data rows start at 1.
        Dim lOffset As Integer = 0

        If Not KoProjektAktuell Is Nothing Then
            If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                Dim sToPosition As String = InKennwertToPositionTo
                With C1FlexGridClassicParameter
                    ' One row keeps only the header, so all old data rows go before the refill.
                    .Rows = 1

                    For Each koBKBNetKenngroessen As cKoBKBNetKenngroessen In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol
                        .Rows = .Rows + 1
                        .TextMatrix(.Rows - 1, .ColIndex("KUERZEL")) = koBKBNetKenngroessen.KoKenngroessenKuerzel
                        .TextMatrix(.Rows - 1, .ColIndex("BEZEICHNUNG")) = koBKBNetKenngroessen.Bezeichnung
                        .TextMatrix(.Rows - 1, .ColIndex("MENGE")) = koBKBNetKenngroessen.Menge.ToString
                        .TextMatrix(.Rows - 1, .ColIndex("MENGEKZ")) = koBKBNetKenngroessen.MengeKZ.ToString
                        .TextMatrix(.Rows - 1, .ColIndex("DIMENSION")) = koBKBNetKenngroessen.Dimension
                        ' Same "K" plus ID format as the collection keys, so RowData can be used
                        ' directly as a lookup key.
                        .RowData(.Rows - 1) = "K" & koBKBNetKenngroessen.ID

                        If koBKBNetKenngroessen.KoKenngroessenKuerzel = sToPosition Then
                            lOffset = .Rows - 1
                        End If
                    Next

                    ' Must run after the loop, because the colours depend on the MENGEKZ text just
                    ' written.
                    setCellColors()

                    ' Without a match the current row is left where the grid puts it.
                    If lOffset > 0 Then
                        .Row = lOffset
                    End If

                End With
            End If
        End If

    End Sub

    ''' <summary>
    ''' The back colour doubles as the edit lock: BeforeEdit and KeyDown treat any cell painted
    ''' sperrFarbeFlex as read-only. KUERZEL and MENGEKZ are always locked; MENGE is locked when
    ''' MENGEKZ is True, meaning the quantity comes from the quantity form, and open otherwise.
    ''' </summary>
    Private Sub setCellColors()
        With C1FlexGridClassicParameter
            ' With only the header row there is no range to paint.
            If .Rows > 1 Then
                .Cell(CellPropertySettings.flexcpBackColor, 1, .ColIndex("KUERZEL"), .Rows - 1, .ColIndex("KUERZEL")) = sperrFarbeFlex
                .Cell(CellPropertySettings.flexcpBackColor, 1, .ColIndex("MENGEKZ"), .Rows - 1, .ColIndex("MENGEKZ")) = sperrFarbeFlex

                For i As Integer = 1 To .Rows - 1
                    ' The flag column holds Boolean.ToString text ("True"/"False"), written by
                    ' fillFlex, TSBNeu and MassenSaved, so CBool can parse it.
                    If CBool(.TextMatrix(i, .ColIndex("MENGEKZ")).ToString) = True Then
                        .Cell(CellPropertySettings.flexcpBackColor, i, .ColIndex("MENGE"), i, .ColIndex("MENGE")) = sperrFarbeFlex
                    Else
                        .Cell(CellPropertySettings.flexcpBackColor, i, .ColIndex("MENGE"), i, .ColIndex("MENGE")) = entsperrFarbeFlex
                    End If
                Next
            End If
        End With

    End Sub

    ''' <summary>
    ''' Builds the ComboList for the dimension column from all dimensions with ShowInKo set, sorted
    ''' by Dimension. Each entry gets a leading "|", e.g. two dimensions m² and m³ give "|m²|m³"; in
    ''' C1FlexGrid a list starting with "|" gives an editable drop-down, so free text can also be
    ''' typed.
    ''' </summary>
    Private Function getOnlyDimensionComboStr() As String
        Dim sDimCombo As String = ""

        Dim KoDimension As New cKoDimensionen
        Dim DimensionCol As Collection

        DimensionCol = BPDBEngine.GetObjectResultColl(KoDimension.FullDatabaseName, KoDimension.GetType, "[ShowInKo] = True", "[Dimension]", Nothing, Nothing)

        For Each KoDim As cKoDimensionen In DimensionCol
            sDimCombo = sDimCombo & "|" & KoDim.Dimension
        Next

        Return sDimCombo
    End Function

    ''' <summary>
    ''' Clears the grid and builds one header row, one fixed marker column and five keyed data
    ''' columns. All other code addresses columns through ColIndex with these keys, except
    ''' SetupEditor, which relies on KUERZEL being column 1.
    ''' </summary>
    Private Sub initFlex()
        With C1FlexGridClassicParameter
            ' Setting both counts to zero drops every earlier column, key and setting before the
            ' layout is rebuilt.
            .Rows = 0
            .Cols = 0
            .Rows = 1
            .FixedRows = 1
            .Cols = 1
            .FixedCols = 1

            .ColKey(0) = "FIXEDCOL"
            .ColWidth(.ColIndex("FIXEDCOL")) = 25

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "KUERZEL"
            .TextMatrix(0, .Cols - 1) = ModAllgTranNet.Trt("Kürzel")

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "BEZEICHNUNG"
            .TextMatrix(0, .Cols - 1) = ModAllgTranNet.Trt("Bezeichnung")

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "MENGE"
            .TextMatrix(0, .Cols - 1) = ModAllgTranNet.Trt("Menge")

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "MENGEKZ"
            .TextMatrix(0, .Cols - 1) = ModAllgTranNet.Trt("Menge KZ")
            ' Boolean type makes the flag column display as a check box.
            .ColDataType(.Cols - 1) = GetType(Boolean)

            .Cols = .Cols + 1
            .ColKey(.Cols - 1) = "DIMENSION"
            .TextMatrix(0, .Cols - 1) = ModAllgTranNet.Trt("Dimension")

            .ColumnCollection("DIMENSION").ComboList = getOnlyDimensionComboStr()
        End With
    End Sub

    ''' <summary>
    ''' Refuses to close while quantity changes are pending, because only OK writes them through.
    ''' The window position is saved even when closing is cancelled.
    ''' </summary>
    Private Sub frmBauparameter_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If bMassenAnsaetzeChanged = True Then
            MsgBox(ModAllgTranNet.Trt("Da Massenansätze verändert wurden kann das Fenster nur über 'Ok' verlassen werden."), MsgBoxStyle.Information, ModAllgTranNet.Trt("Parameter eingeben"))
            e.Cancel = True
        Else
            ' Releases the quantity-form object only when the close goes ahead.
            MassenDestroy()
        End If
        SaveWindowPosKPL(Me)
    End Sub

    ''' <summary>
    ''' Runs only when TransForm returns True. Columns must exist before fillFlex, since it
    ''' addresses them by key, and sizing comes last so the widths fit the loaded content.
    ''' </summary>
    Private Sub frmBauparameter_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        If TransForm(Me, Nothing) = True Then
            Call initFlex()
            Call fillFlex()
            LoadWindowPosKPL(Me)
            Call FlexNetSpaltenOptimierenAuchVergroessern(C1FlexGridClassicParameter, 0, 0)
            Call FensterGroesseAnpassenAnFlex(Me, C1FlexGridClassicParameter, ToolStrip1.Size.Height, StatusBar.Height)
        End If
    End Sub

    ''' <summary>
    ''' Confirms the selection and saves; also reached from the toolbar and by double-clicking the
    ''' fixed column.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As System.EventArgs) Handles btnOk.Click

        With C1FlexGridClassicParameter            'Parameter-Kenngrößen: Namen der Kenngrößen aus dem Flexgrid 

            OutRetKennwertKuerzel = .TextMatrix(.Row, .ColIndex("KUERZEL"))

            ' The header row has no record, so OK on it stops here without saving or closing.
            If .Row > 0 Then
                If Not .RowData(.Row) Is Nothing Then
                    OutRetKennwertIDCollectionKey = .RowData(.Row).ToString
                Else
                    OutRetKennwertIDCollectionKey = ""
                End If
            Else
                Exit Sub
            End If

            C1FlexGridClassicParameter.Col = -1

            ' Reset before saving, because saveAndCalcNew ends with Me.Close and FormClosing would
            ' cancel that close while the flag is still True.
            bMassenAnsaetzeChanged = False

            Call saveAndCalcNew()

        End With
    End Sub

    ''' <summary>
    ''' Writes grid quantities back and recalculates in two phases, then closes the form.
    ''' </summary>
    Private Sub saveAndCalcNew()
        With C1FlexGridClassicParameter
            'erst mal die gelöschten Kenngrößen bearbeiten
            For Each DeleteKKNetKenngroessen As cKoBKBNetKenngroessen In CollDeletedParameter
                ' Phase one: a detail whose Dimension still names a deleted key figure gets that
                ' key figure's own Dimension (its unit) instead, so it no longer points at the
                ' removed abbreviation.
                For Each KoBKBNetDetail As cKoBKBNetDetail In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Values
                    If KoBKBNetDetail.Dimension = DeleteKKNetKenngroessen.KoKenngroessenKuerzel Then
                        KoBKBNetDetail.Dimension = DeleteKKNetKenngroessen.Dimension
                        KoBKBNetDetail.Speichern()

                        KoBKBNetDetail.WertChanged = True
                    End If
                Next
            Next
            'jetzt neue oder über Popup geänderte Kenngrößen sammeln und Berechnung anstoßen 
            For iRow As Integer = 1 To .Rows - 1
                'Zellwerte in Variablen schreiben 
                Dim lIDCollectionKey As String = CStr(.RowData(iRow))
                ' The row's RowData key selects the matching in-memory record.
                Dim tmpKenngroesse As cKoBKBNetKenngroessen = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol(lIDCollectionKey)

                ' Only rows whose grid quantity or flag differs from the stored record are
                ' written; unchanged rows cause no recalculation.
                If ((.ValueMatrix(iRow, .ColIndex("MENGE"))) <> tmpKenngroesse.Menge) Or _
                                        (CBool(.TextMatrix(iRow, .ColIndex("MENGEKZ")).ToString)) <> tmpKenngroesse.MengeKZ Then

                    tmpKenngroesse.Menge = .ValueMatrix(iRow, .ColIndex("MENGE"))
                    tmpKenngroesse.MengeKZ = CBool(.TextMatrix(iRow, .ColIndex("MENGEKZ")).ToString)
                    tmpKenngroesse.Speichern()

                    ' Phase two: each detail linked through its Dimension takes over the key
                    ' figure's quantity.
                    For Each KoBKBNetDetail As cKoBKBNetDetail In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Values
                        If KoBKBNetDetail.Dimension = tmpKenngroesse.KoKenngroessenKuerzel Then
                            KoBKBNetDetail.Menge = tmpKenngroesse.Menge
                            ' Estimated total = quantity × unit price with surcharge; for example
                            ' 120 × 45.50 gives 5460.
                            KoBKBNetDetail.GPSchaetz = CDec(KoBKBNetDetail.Menge * KoBKBNetDetail.EPZuschlag)
                            KoBKBNetDetail.Speichern()
                            ' Recalculation is started from the changed GPSchaetz field of this
                            ' detail.
                            KoProjektAktuell.KoBKBNetAktuell.NewCalc(KoBKBNetDetail, "GPSchaetz", Nothing, False)
                            KoBKBNetDetail.WertChanged = True
                        End If
                    Next
                End If

            Next
        End With
        ' Closing here goes through FormClosing, which now finds the flag reset and releases the
        ' quantity form.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Cancel closes only while no quantity changes are pending. Key figures added, renamed or
    ''' deleted were already saved when edited and stay saved.
    ''' </summary>
    Private Sub btnAbbruch_Click(sender As Object, e As System.EventArgs) Handles btnAbbruch.Click
        If bMassenAnsaetzeChanged = False Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Event from the quantity form asking the grid to move. The ByRef arguments are copied into a
    ''' Collection and handed to a new thread, so the handler returns at once; the grid is changed
    ''' later via Invoke in MassenChangePos.
    ''' </summary>
    Private Sub clsMassen_MassenChangePos(ByRef lId As Integer, ByRef sPosNr As String, ByRef bVorwaerts As Boolean, ByRef bRueckwaerts As Boolean)

        Dim TMassenChangePos As New System.Threading.Thread(AddressOf MassenChangePos2)
        Dim MyCollParameter As New Collection

        MyCollParameter.Add(lId)
        MyCollParameter.Add(sPosNr)
        MyCollParameter.Add(bVorwaerts)
        MyCollParameter.Add(bRueckwaerts)

        TMassenChangePos.Start(MyCollParameter)
    End Sub

    ''' <summary>
    ''' Thread entry point: unpacks the Collection in the order it was filled, using its 1-based
    ''' indexes.
    ''' </summary>
    Private Sub MassenChangePos2(obj As Object)
        Dim MyCollParameter As Collection = CType(obj, Collection)

        Dim lId As Integer = CInt(MyCollParameter(1))
        Dim sPosNr As String = CStr(MyCollParameter(2))
        Dim bVorwaerts As Boolean = CBool(MyCollParameter(3))
        Dim bRueckwaerts As Boolean = CBool(MyCollParameter(4))

        MassenChangePos(lId, sPosNr, bVorwaerts, bRueckwaerts)

    End Sub

    Private Delegate Sub MassenChangePosDelegate(parId As Integer, parPosNr As String, parVorwaerts As Boolean, parRueckwaerts As Boolean)
    ''' <summary>
    ''' Runs on the UI thread, calling itself through Invoke when needed. The forward or backward
    ''' flag moves one row and stays inside the data rows; when both are set, PREV wins because it
    ''' is checked last. Then a positive ID selects the row whose RowData is "K" plus that ID.
    ''' Failing that, a non-empty position number is searched in the abbreviation column from the
    ''' current row, case-sensitively. Changing Row fires AfterRowColChange, which refills an open
    ''' quantity form for the new row.
    ''' </summary>
    Private Sub MassenChangePos(parId As Integer, parPosNr As String, parVorwaerts As Boolean, parRueckwaerts As Boolean)
        If Me.InvokeRequired Then
            Dim d As New MassenChangePosDelegate(AddressOf MassenChangePos)
            Me.Invoke(d, New Object() {parId, parPosNr, parVorwaerts, parRueckwaerts})
        Else

            Dim sFix As String = ""
            Dim lFindRow As Integer = 0

            If parVorwaerts = True Then                                      'parVorwaerts wird vom Massenansatz gesetzt
                sFix = "NEXT"                                                '--> vom aktuellen Feld eins runter
            End If

            If parRueckwaerts = True Then                                    'parRueckwaerts wird vom Massenansatz gesetzt
                sFix = "PREV"                                                '--> vom aktuellen Feld eins hoch
            End If

            If sFix <> "" Then
                With C1FlexGridClassicParameter
                    If sFix = "NEXT" Then
                        If .Row < .Rows - 1 Then
                            .Row += 1
                        End If
                    ElseIf sFix = "PREV" Then
                        If .Row > .FixedRows Then
                            .Row -= 1
                        End If
                    End If
                End With
            End If

            If parId > 0 Then
                'der RowData-Schlüssel hat einen Wert 
                With C1FlexGridClassicParameter
                    Dim lRow As Integer = .FindRow("K" & parId.ToString)
                    ' FindRow returns -1 when nothing matches, so this range check keeps the
                    ' current row in that case.
                    If lRow >= .FixedRows AndAlso lRow <= .Rows - 1 Then
                        .Row = lRow
                        Exit Sub
                    End If
                End With
            End If

            If parPosNr <> "" Then
                'die Position ist nicht leer --> also im Grid nach der Position suchen 
                With C1FlexGridClassicParameter
                    lFindRow = .FindRow(parPosNr, .Row, .ColIndex("KUERZEL"), True)
                    If lFindRow >= .FixedRows AndAlso lFindRow <= .Rows - 1 Then
                        .Row = lFindRow
                        Exit Sub
                    End If
                End With
            End If
        End If
    End Sub

    Private Sub clsMassen_MassenClosed()
    End Sub

    ''' <summary>
    ''' Moves focus back to this form on a new thread, which hands the work to SetFocus on the UI
    ''' thread.
    ''' </summary>
    Private Sub clsMassen_MassenFocusBack(ByRef lHWND_MassenFenster As Integer)

        'Beim Sichern der Massen wird auch der Focus zurückgegeben
        Dim tmpThread As New System.Threading.Thread(AddressOf SetFocus)
        tmpThread.Start()
    End Sub

    Private Delegate Sub SetFocusDelegate()
    ''' <summary>
    ''' Activates the form only while it is visible, so a hidden form is not brought forward.
    ''' </summary>
    Private Sub SetFocus()
        If Me.InvokeRequired Then
            Dim d As New SetFocusDelegate(AddressOf SetFocus)
            Me.Invoke(d, New Object() {})
        Else
            If Me.Visible = True Then
                Me.Activate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts the saved sum and the flag into the row of the key figure the quantity form worked on,
    ''' found by its ID. Only the grid changes here; the record is written by OK, which is why the
    ''' close lock is set. For example, a sum of 12.5 with bMitMassen True writes "True" and "12.5",
    ''' and setCellColors then locks MENGE.
    ''' </summary>
    Private Sub clsMassen_MassenSaved(ByRef dMassenSumme As Double, ByRef bMitMassen As Boolean)
        With C1FlexGridClassicParameter
            Dim lId As Integer = clsMassen.lIdVon
            Dim lRow As Integer = .FindRow("K" & lId)

            Dim lIDCollectionKey As String = CStr(.RowData(lRow))
            Dim tmpKenngroesse As cKoBKBNetKenngroessen = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol(lIDCollectionKey)

            bMassenAnsaetzeChanged = True
            OutRetSomethingChanged = True

            .TextMatrix(lRow, .ColIndex("MENGEKZ")) = bMitMassen.ToString
            .TextMatrix(lRow, .ColIndex("MENGE")) = dMassenSumme.ToString
        End With
        setCellColors()
    End Sub

    '''''''''''''''' FLEXGRID''''''''''''''''''''''''''''''''''''''''

    Private Sub C1FlexGridClassicParameter_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGridClassicParameter.AfterEdit
        ' Edits in the quantity column are left only in the grid and saved by saveAndCalcNew on
        ' OK; this checks the grid's current column rather than e.Col.
        With C1FlexGridClassicParameter
            If .Col <> .ColIndex("MENGE") Then
                ' No RowData marks a row added by TSBNeu. That row is stored right after its first
                ' edit, usually the abbreviation, so later edits of name or dimension take the
                ' existing-row branch.
                If .RowData(e.Row) Is Nothing Then      ' neu eingefügt 
                    If .TextMatrix(e.Row, .ColIndex("KUERZEL")).ToString.Trim = "" Then
                        ' A new row without an abbreviation is dropped.
                        .RemoveItem(e.Row)
                    Else
                        Dim KoKoKenngroessen As New cKoKoKenngroessen
                        Dim KoBKBNetKenngroessen As New cKoBKBNetKenngroessen
                        KoBKBNetKenngroessen.FullDatabaseName = WinPfad("BKB", False) & KoProjektAktuell.ProNr & ".BP3KS"

                        KoKoKenngroessen.Kuerzel = .TextMatrix(e.Row, .ColIndex("KUERZEL"))
                        If KoKoKenngroessen.Exist > 0 Then
                            ' An abbreviation already in the master list is dropped without a
                            ' message.
                            .RemoveItem(e.Row)
                        Else
                            KoKoKenngroessen.Bezeichnung = .TextMatrix(e.Row, .ColIndex("BEZEICHNUNG"))
                            KoKoKenngroessen.Dimension = .TextMatrix(e.Row, .ColIndex("DIMENSION"))
                            KoKoKenngroessen.Aktualisierung = Date.Now
                            KoKoKenngroessen.LastUser = 0
                            KoKoKenngroessen.Speichern()

                            'Projekt eigene Kenngroesse 
                            KoBKBNetKenngroessen.KoKenngroessenKuerzel = .TextMatrix(e.Row, .ColIndex("KUERZEL"))
                            KoBKBNetKenngroessen.KoID = KoProjektAktuell.KoBKBNetAktuell.ID
                            KoBKBNetKenngroessen.Bezeichnung = .TextMatrix(e.Row, .ColIndex("BEZEICHNUNG"))
                            KoBKBNetKenngroessen.Dimension = .TextMatrix(e.Row, .ColIndex("DIMENSION"))
                            KoBKBNetKenngroessen.Aktualisierung = Date.Now
                            KoBKBNetKenngroessen.LastUser = 0
                            KoBKBNetKenngroessen.Speichern()

                            ' The new ID gives the row its key, and the reload below puts the
                            ' record into KoBKBNetKenngroessenCol under that key for
                            ' saveAndCalcNew and MassenCall.
                            .RowData(e.Row) = "K" & KoBKBNetKenngroessen.ID

                            Call KoProjektAktuell.KoBKBNetAktuell.Fill_Kenngroessen()
                        End If
                    End If

                    OutRetSomethingChanged = True

                Else 'schon vorhanden

                    ' Restores the text that BeforeEdit kept in Tag when the abbreviation was
                    ' cleared.
                    If .TextMatrix(e.Row, .ColIndex("KUERZEL")).ToString.Trim = "" Then    'Kürzel darf nicht gelöscht werden 
                        .TextMatrix(e.Row, .ColIndex("KUERZEL")) = .Tag.ToString
                        Exit Sub
                    End If

                    Dim KoKoKenngroessen As New cKoKoKenngroessen
                    Dim KoBKBNetKenngroessen As New cKoBKBNetKenngroessen

                    KoBKBNetKenngroessen.FullDatabaseName = WinPfad("BKB", False) & KoProjektAktuell.ProNr & ".BP3KS"
                    KoBKBNetKenngroessen.KoKenngroessenKuerzel = .TextMatrix(e.Row, .ColIndex("KUERZEL"))
                    KoBKBNetKenngroessen.KoID = KoProjektAktuell.KoBKBNetAktuell.ID

                    ' When the abbreviation was edited to one that already exists for this
                    ' estimate, the record is reloaded by ID and its stored abbreviation is put
                    ' back, so duplicates are refused.
                    If KoBKBNetKenngroessen.Exist > 0 And e.Col = .ColIndex("KUERZEL") Then
                        ' Drops the leading "K" from the key, e.g. "K17" becomes 17.
                        KoBKBNetKenngroessen.ID = CInt(.RowData(e.Row).ToString.Substring(1))
                        KoBKBNetKenngroessen.Laden()

                        .TextMatrix(e.Row, .ColIndex("KUERZEL")) = KoBKBNetKenngroessen.KoKenngroessenKuerzel
                        e.Cancel = True

                    Else
                        'Feststellen, ob Kürzel abgeändert wurde! 
                        '...definieren und übergeben
                        KoBKBNetKenngroessen.ID = CInt(.RowData(e.Row).ToString.Substring(1))
                        KoBKBNetKenngroessen.Laden()
                        ' The collection instance replaces the loaded copy, so the object other
                        ' code reads is the one updated and saved.
                        KoBKBNetKenngroessen = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol("K" & KoBKBNetKenngroessen.ID)

                        KoBKBNetKenngroessen.KoKenngroessenKuerzel = .TextMatrix(e.Row, .ColIndex("KUERZEL"))
                        KoBKBNetKenngroessen.Bezeichnung = .TextMatrix(e.Row, .ColIndex("BEZEICHNUNG"))
                        KoBKBNetKenngroessen.Dimension = .TextMatrix(e.Row, .ColIndex("DIMENSION"))
                        KoBKBNetKenngroessen.Aktualisierung = Date.Now
                        KoBKBNetKenngroessen.LastUser = 0
                        KoBKBNetKenngroessen.Speichern()

                        ' soll Aktuelles Projekt- und Stammblatt beschreiben 
                        KoKoKenngroessen.Kuerzel = KoBKBNetKenngroessen.KoKenngroessenKuerzel
                        KoKoKenngroessen.Bezeichnung = .TextMatrix(e.Row, .ColIndex("BEZEICHNUNG"))
                        KoKoKenngroessen.Dimension = .TextMatrix(e.Row, .ColIndex("DIMENSION"))
                        KoKoKenngroessen.Aktualisierung = Date.Now
                        KoKoKenngroessen.LastUser = 0
                        KoKoKenngroessen.Speichern()

                        OutRetSomethingChanged = True
                    End If

                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Acts only when the move reaches another data row.
    ''' </summary>
    Private Sub C1FlexGridClassicParameter_AfterRowColChange(sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles C1FlexGridClassicParameter.AfterRowColChange
        If e.NewRange.r1 >= 1 Then
            If e.NewRange.r1 <> e.OldRange.r1 Then
                Call AfterRowColChangeNet(C1FlexGridClassicParameter, e, ImageFlexArrow)

                With C1FlexGridClassicParameter
                    Dim sDetailText As String = .TextMatrix(.Row, .ColIndex("KUERZEL")) & "   " & .TextMatrix(.Row, .ColIndex("BEZEICHNUNG"))
                    Dim sStatusBarPosText As String = ""

                    ' Position within the data rows; for example row 3 with 10 rows, header
                    ' included, shows "3 / 9".
                    sStatusBarPosText = CStr(.Row - .FixedRows + 1) & " / " & CStr(.Rows - 1 - .FixedRows + 1)

                    Call SetStatusBarLabels(sDetailText, sStatusBarPosText)
                End With

                ' An open quantity form follows the grid, so it is refilled for the new row.
                If Not clsMassen Is Nothing Then            'Massen sind vor einer Änderung der aktuellen Positionsnummer noch nicht aufgerufen worden bzw.
                    If clsMassen.bFrmOpen = True Then       ' wurden schon mal aufgerufen und es ist noch nichts gesichert worden
                        Call MassenCall()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Blocks editing of locked cells. For other cells it keeps the trimmed old text in Tag, which
    ''' AfterEdit uses to restore a cleared abbreviation.
    ''' </summary>
    Private Sub C1FlexGridClassicParameter_BeforeEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGridClassicParameter.BeforeEdit
        With C1FlexGridClassicParameter
            If .Cell(CellPropertySettings.flexcpBackColor, e.Row, e.Col, e.Row, e.Col).Equals(sperrFarbeFlex) Then                '--> ein gesperrtes Feld kann nicht editiert werden
                e.Cancel = True
            Else
                .Tag = .TextMatrix(e.Row, e.Col).ToString.Trim
            End If
        End With
    End Sub

    ''' <summary>
    ''' A double-click in the fixed column on a data row acts as OK. Elsewhere, a double-click on
    ''' the flag column opens the quantity form; that column is always locked, so this is the only
    ''' way to change it.
    ''' </summary>
    Private Sub C1FlexGridClassicParameter_DoubleClick(sender As Object, e As System.EventArgs) Handles C1FlexGridClassicParameter.DoubleClick
        With C1FlexGridClassicParameter
            If bClickOnFixedColumn Then
                If .Row > 0 And .Row < .Rows Then
                    btnOk_Click(Nothing, Nothing)
                End If
                bClickOnFixedColumn = False
            Else
                If .Row > 0 And .Rows > 1 Then
                    Select Case .Col
                        Case .ColIndex("MENGEKZ")
                            MassenCall()
                    End Select
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Detail label width = status bar width minus a margin of 20, minus the position label width
    ''' when that label shows; for example 600 − 20 − 80 = 500.
    ''' </summary>
    Private Sub SetStatusBarLabels(ByVal parLBAktDetailAnzeigeText As String, parLBPositionText As String)
        Dim iAbzug As Integer = 20  'sicherheitsabzug

        LBAktDetailAnzeige.Visible = True
        LBAktDetailAnzeige.Text = parLBAktDetailAnzeigeText
        LBAktDetailAnzeige.Width = StatusBar.Width - iAbzug

        If parLBPositionText <> "" Then
            LBPosition.Visible = True
            LBPosition.Text = parLBPositionText
            LBAktDetailAnzeige.Width = LBAktDetailAnzeige.Width - LBPosition.Width
        Else
            LBPosition.Visible = False
            LBPosition.Text = parLBPositionText
        End If
    End Sub

    ''' <summary>
    ''' Keeps the grid filling the space between the toolbar and the status bar.
    ''' </summary>
    Private Sub frmBauparameter_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        With C1FlexGridClassicParameter
            .Top = ToolStrip1.Height
            .Left = ToolStrip1.Left
            .Width = ToolStrip1.Width
            .Height = Me.ClientSize.Height - ToolStrip1.Height - StatusBar.Height
        End With
    End Sub

    ''' <summary>
    ''' Toolbar OK does the same as the OK button.
    ''' </summary>
    Private Sub TSBOk_Click(sender As Object, e As EventArgs) Handles TSBOk.Click
        btnOk_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Toolbar close follows the Cancel button's rules.
    ''' </summary>
    Private Sub TSBCloseApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBCloseApp.Click
        btnAbbruch_Click(Nothing, Nothing)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Appends an empty row with quantity 0 and flag False, so the CBool checks can parse it. The
    ''' row has no RowData, so AfterEdit treats it as new. setCellColors has not painted it, so its
    ''' abbreviation cell stays editable; editing is switched on and the editor opens on that cell.
    ''' </summary>
    Private Sub TSBNeu_Click(sender As Object, e As EventArgs) Handles TSBNeu.Click
        With C1FlexGridClassicParameter
            .Rows += 1
            .TopRow = .Rows - 1
            .Row = .Rows - 1
            .TextMatrix(.Rows - 1, .ColIndex("MENGE")) = 0.ToString
            .TextMatrix(.Rows - 1, .ColIndex("MENGEKZ")) = False.ToString
            .Col = .ColIndex("KUERZEL")

            TSBEdit.CheckState = CheckState.Checked
            TSBEdit_Click(Nothing, Nothing)
            .EditCell()


        End With
    End Sub

    ''' <summary>
    ''' Toggles keyboard and mouse editing for the whole grid; the colour locks still apply inside
    ''' it.
    ''' </summary>
    Private Sub TSBEdit_Click(sender As Object, e As EventArgs) Handles TSBEdit.Click
        If TSBEdit.Checked = True Then
            C1FlexGridClassicParameter.Editable = EditableSettings.flexEDKbdMouse
        Else
            C1FlexGridClassicParameter.Editable = EditableSettings.flexEDNone
        End If
    End Sub

    ''' <summary>
    ''' Only rows with a record can be deleted; the header and unsaved new rows are skipped.
    ''' </summary>
    Private Sub TSBDelete_Click(sender As Object, e As EventArgs) Handles TSBDelete.Click
        With C1FlexGridClassicParameter
            If .Row > 0 AndAlso Not .RowData(.Row) Is Nothing Then

                Dim GUIDkey As String = .RowData(.Row).ToString
                Dim answer As MsgBoxResult = MsgBox(ModAllgTranNet.Trt("Soll die Kostenkenngröße tatsächlich entfernt werden?"),
                                              MsgBoxStyle.YesNo Or MsgBoxStyle.Question,
                                              ModAllgTranNet.Trt("Kostenkenngröße entfernen"))

                Select Case answer
                    Case MsgBoxResult.Yes
                        'Remove Parameter from Project
                        Dim DelKennwert As cKoBKBNetKenngroessen = CType(CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol(GUIDkey), cKoBKBNetKenngroessen).Clone, cKoBKBNetKenngroessen)
                        DelKennwert.DeleteFromStamm = True
                        CollDeletedParameter.Add(DelKennwert)
                        CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol(GUIDkey), cKoBKBNetKenngroessen).Loeschen()

                        'Remove Parameter from Stammblatt
                        Dim obj As New cBaseKoKenngroessen
                        obj.Kuerzel = DelKennwert.KoKenngroessenKuerzel
                        If obj.Exist > 0 Then
                            obj.Loeschen()
                        End If

                        'Remove Parameter from Collection
                        KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol.Remove(GUIDkey)
                        ' A nonzero quantity means linked details are affected, so the form must
                        ' be left through OK, which runs the re-pointing.
                        If DelKennwert.Menge <> 0 Then
                            bMassenAnsaetzeChanged = True
                        End If

                        OutRetSomethingChanged = True
                        ' The rebuild places the cursor on InKennwertToPositionTo again, not on
                        ' the neighbour of the deleted row.
                        Call fillFlex()
                    Case MsgBoxResult.No
                        Exit Sub
                End Select

            End If
        End With
    End Sub

    ''' <summary>
    ''' Enter on a locked cell jumps on to the next editable cell, moving left to right and then
    ''' down.
    ''' </summary>
    Private Sub C1FlexGridClassicParameter_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles C1FlexGridClassicParameter.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim weiter As FlexCellWeiterschaltung = FlexCellWeiterschaltung.LeftRightDown

            With C1FlexGridClassicParameter
                If .Cell(CellPropertySettings.flexcpBackColor, .Row, .Col, .Row, .Col).Equals(sperrFarbeFlex) Then
                    Flex_PositionToNextEditableCell(C1FlexGridClassicParameter, weiter, "")
                End If
            End With

        End If


    End Sub

    ''' <summary>
    ''' Enter inside the editor always moves on to the next editable cell.
    ''' </summary>
    Private Sub C1FlexGridClassicParameter_KeyDownEdit(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles C1FlexGridClassicParameter.KeyDownEdit
        If e.KeyCode = Keys.Enter Then
            Dim weiter As FlexCellWeiterschaltung = FlexCellWeiterschaltung.LeftRightDown

            With C1FlexGridClassicParameter
                Flex_PositionToNextEditableCell(C1FlexGridClassicParameter, weiter, "")
            End With
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds both labels so their widths follow the new status bar size.
    ''' </summary>
    Private Sub StatusBar_Resize(sender As Object, e As EventArgs) Handles StatusBar.Resize
        With C1FlexGridClassicParameter
            Dim sDetailText As String = .TextMatrix(.Row, .ColIndex("KUERZEL")) & "   " & .TextMatrix(.Row, .ColIndex("BEZEICHNUNG"))
            Dim sStatusBarPosText As String = ""

            sStatusBarPosText = CStr(.Row - .FixedRows + 1) & " / " & CStr(.Rows - 1 - .FixedRows + 1)

            SetStatusBarLabels(sDetailText, sStatusBarPosText)
        End With
    End Sub

    ''' <summary>
    ''' Hit test for the fixed column: left of its right edge, below the header and above the bottom
    ''' of the last row. Presses at zero or negative coordinates clear the flag.
    ''' </summary>
    Private Sub C1FlexGridClassicParameter_BeforeMouseDown(sender As Object, e As BeforeMouseDownEventArgs) Handles C1FlexGridClassicParameter.BeforeMouseDown
        With C1FlexGridClassicParameter
            If e.X > 0 And e.Y > 0 Then
                Dim rectFix00 As Rectangle = .GetCellRect(0, 0)
                Dim rectXy0 As Rectangle = .GetCellRect(.Rows - 1, 0)

                If e.X < (rectFix00.X + rectFix00.Width) And e.Y > (rectFix00.Y + rectFix00.Height) And e.Y < (rectXy0.Y + .RowHeight(.Rows - 1)) Then
                    bClickOnFixedColumn = True
                Else
                    bClickOnFixedColumn = False
                End If
            Else
                bClickOnFixedColumn = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Upper-casing makes the abbreviation check case-insensitive; a change in any column of such a
    ''' row sets the flag.
    ''' </summary>
    Private Sub C1FlexGridClassicParameter_CellChanged(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGridClassicParameter.CellChanged
        With C1FlexGridClassicParameter
            If e.Row >= .FixedRows Then
                Dim sNfKurzText As String = .TextMatrix(e.Row, .ColIndex("KUERZEL")).ToUpper
                If sNfKurzText = "BRI" Or sNfKurzText = "BGF" Or sNfKurzText = "WF" Or sNfKurzText = "HNF" Or sNfKurzText = "NF" Then
                    OutRetWertChanged_BRI_BGF_WF_HNF = True
                End If
            End If
        End With
    End Sub

    Private Sub C1FlexGridClassicParameter_Click(sender As Object, e As EventArgs) Handles C1FlexGridClassicParameter.Click

    End Sub

    Private Sub C1FlexGridClassicParameter_KeyPressEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyPressEditEventArgs) Handles C1FlexGridClassicParameter.KeyPressEdit

    End Sub

    Private Sub C1FlexGridClassicParameter_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles C1FlexGridClassicParameter.KeyPress

    End Sub

    Private Sub C1FlexGridClassicParameter_SetupEditor(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGridClassicParameter.SetupEditor
        ' Column 1 is KUERZEL by initFlex's order, so abbreviations are limited to 6 characters.
        If e.Col = 1 Then
            Dim t As TextBoxBase = TryCast(C1FlexGridClassicParameter.Editor, TextBoxBase)
            If t IsNot Nothing Then t.MaxLength = 6
        End If
    End Sub

    ''' <summary>
    ''' Opens the quantity form on the current key figure, or moves the open one to it. The
    ''' quantities of a key figure are kept in the estimate's file under "KSPARAM" and its ID; the
    ''' form answers through the Massen* events, joined here.
    ''' </summary>
    Private Sub MassenCall()
        With C1FlexGridClassicParameter
            ' Needs a data row with a record; the header and unsaved new rows cannot open the
            ' quantity form.
            If .Row < .FixedRows OrElse .RowData(.Row) Is Nothing Then Exit Sub
            Dim oKenngroesse As cKoBKBNetKenngroessen = CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol(CStr(.RowData(.Row))), cKoBKBNetKenngroessen)

            ' One instance is reused, so the handlers are attached only once.
            If clsMassen Is Nothing Then
                clsMassen = New bradaVel.bp_Massen
                AddHandler clsMassen.MassenChangePos, AddressOf clsMassen_MassenChangePos
                AddHandler clsMassen.MassenClosed, AddressOf clsMassen_MassenClosed
                AddHandler clsMassen.MassenFocusBack, AddressOf clsMassen_MassenFocusBack
                AddHandler clsMassen.MassenSaved, AddressOf clsMassen_MassenSaved
            End If
            ' Parent handle, caption and target are set again on each call, so an open quantity
            ' form switches to the current key figure.
            clsMassen.HWND_ParentForm = Handle.ToInt32()
            clsMassen.sCaption = ModAllgTranNet.Trt("Massenberechnung") & ": " & oKenngroesse.KoKenngroessenKuerzel & " " & oKenngroesse.Bezeichnung
            clsMassen.sPosNr = oKenngroesse.KoKenngroessenKuerzel
            clsMassen.sMasDim = oKenngroesse.Dimension

            Dim sPfad As String = WinPfad("BKB", False)
            Dim sDatei As String = KoProjektAktuell.ProNr & ".BP3KS"
            Dim sKennVon As String = "KSPARAM"
            Dim lIdVon As Integer = oKenngroesse.ID
            Dim lLVIdInPro As Integer = KoProjektAktuell.KoBKBNetAktuell.ID
            Dim lProId As Integer = KoProjektAktuell.ID
            clsMassen.NewFill(sPfad, sDatei, sKennVon, lIdVon, lLVIdInPro, lProId)
        End With
    End Sub

    Private Sub MassenDestroy()
        ' Only the reference is dropped; MassenCall creates a new instance on its next call.
        clsMassen = Nothing
    End Sub

End Class
