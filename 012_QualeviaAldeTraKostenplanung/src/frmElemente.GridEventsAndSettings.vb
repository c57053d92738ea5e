' Runs the detail grid of the element form. It loads and saves the grid's column layout and the
' form's position and size, reacts to edits, cell moves and keys in the grid, keeps the root
' element's quantity, unit price and total in step with its text boxes, and stores the element
' when the user accepts. BeforeEdit keeps the old cell text in the grid's Tag and lists the other
' selected, unlocked rows in merkSelectedRows. AfterEdit then compares the new text with that Tag
' and copies it to those rows. BeforeRowColChange saves pending texts before AfterRowColChange
' loads the texts of the new row.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports Qualevia.AldeTra.BPMassen
Imports Qualevia.AldeTra.Kostenplanung.BPNetKPL
Imports BPVariablen
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1FlexGrid.[Enum]

Partial Public Class frmElemente
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True whenever the total, quantity or unit price text boxes take a new numeric or
    ''' recomputed value.
    ''' </summary>
    Private mvarIsDirty As Boolean = False
    Private mvarIsFilling As Boolean = False
    Private MYNumberFormatEP4Detail As String = MYNumberFormatEP
    Private MYDigitsEP4Detail As Integer = MYDigitsEP

    ''' <summary>
    ''' Default column layout passed to Calletra_Eintrag, so it is used when no stored layout exists
    ''' yet.
    ''' </summary>
    Private sC1FlexRootElementDetailSpalten_Voreinstellung As String = "FIXEDCOL:27,0,True;NR:103,1,True;BEZEICHNUNG:208,2,True;POSTYP:57,3,True;DIMENSION:57,4,True;ELEFAKTOR:72,5,True;ELEFAKTORKZ:61,6,True;ELEPREIS:70,7,True;EP:70,8,True;LBNR:55,9,True;DIN06NR:64,10,True;DIN18NR:64,11,True;DINFREINR:117,12,True;WINGMARKER:50,30,True"
    Private LastStammtextDB As String = ""
    ''' <summary>
    ''' These seven text flags are combined by IsDirtyTextHE, which decides whether saveTexte runs
    ''' before the cursor leaves a row.
    ''' </summary>
    Private _LangtextIsDirty As Boolean = False
    Private _PreishinweisIsDirtyW As Boolean = False
    Private _PreishinweisIsDirtyU As Boolean = False
    Private _HinweistextIsDirtyW As Boolean = False
    Private _HinweistextIsDirtyU As Boolean = False
    Private _KomplexbeschreibungIsDirtyW As Boolean = False
    Private _KomplexbeschreibungIsDirtyU As Boolean = False
    ''' <summary>
    ''' Both replacement modes are reset whenever the grid cursor moves and when the element is
    ''' accepted.
    ''' </summary>
    Private _ELEMENTErsetzenMode As Boolean = False
    Private _POSITIONErsetzenMode As Boolean = False
    ''' <summary>
    ''' Stays True until a double-click on ELEFAKTORKZ opens the masses, after which every move to
    ''' another row calls MassenCall again.
    ''' </summary>
    Private bMassenClosed As Boolean = True
    ''' <summary>
    ''' Read once when the form is created; the default -1 converts to True through CBool, so
    ''' highlighting is on unless a stored value turns it off.
    ''' </summary>
    Private _AktuelleZeileHervorheben As Boolean = CBool(Calletra_Eintrag(GlobalAppName, "AktuelleZeileHervorheben", -1))
    Private _InSet As Boolean = False
    Private IsUnloading As Boolean = False
    ''' <summary>
    ''' Set by a key press in the quantity box while IsReadOnlyDBD is set, and cleared by the next
    ''' TextChanged, so the prompt comes only after typing and not after text set by code.
    ''' </summary>
    Private _AskDBDKostenelemente As Boolean = False

    Private Sub LoadSetting_C1FlexRootElementDetailSpalten()
        Dim rchoInfo As String = Calletra_Eintrag(GlobalAppName, "C1FlexRootElementDetailSpalten", sC1FlexRootElementDetailSpalten_Voreinstellung)

        ' A stored layout that contains the translated word for "Preis" between a comma and a
        ' semicolon is not applied at all, and the grid keeps its current layout.
        If Not rchoInfo.Contains("," & Trt("Preis") & ";") Then
            LoadSettingStringToFlex(C1FlexRootElementDetail, rchoInfo)
        End If
    End Sub

    ''' <summary>
    ''' Turns the current column layout of the grid into a string and stores it under the same key
    ''' that LoadSetting_C1FlexRootElementDetailSpalten reads.
    ''' </summary>
    Private Sub SaveSetting_C1FlexRootElementDetailSpalten()
        Dim settingString As String
        settingString = BuildSettingsStringOfFlex(C1FlexRootElementDetail)

        Call Calletra_Schreiben(GlobalAppName, "C1FlexRootElementDetailSpalten", settingString)
    End Sub

    Private Sub LoadSetting_FRMElementeLocationSize()
        Dim rchoInfo As String = Calletra_Eintrag(GlobalAppName, "FRMElementeLocationSize", "")
        LoadSettingStringToForm(Me, rchoInfo)
    End Sub

    Private Sub SaveSetting_FRMElementeLocationSize()
        Dim settingString As String

        ' Leaves the method early while the form is minimized, so the bounds of a minimized window
        ' are never stored.
        If Me.WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If

        settingString = BuildSettingsStringOfForm(Me)

        Call Calletra_Schreiben(GlobalAppName, "FRMElementeLocationSize", settingString)
    End Sub

#Region "Flexevents"

    ''' <summary>
    ''' Makes the collapsed node the current row, so the cursor does not stay on a child row that is
    ''' now hidden.
    ''' </summary>
    Private Sub C1FlexRootElementDetail_AfterCollapse(sender As Object, e As RowColEventArgs) Handles C1FlexRootElementDetail.AfterCollapse
        C1FlexRootElementDetail.Row = e.Row
    End Sub

    Private Sub C1FlexRootElementDetail_AfterEdit(sender As System.Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexRootElementDetail.AfterEdit
        Dim rchoRow As Integer = e.Row
        Dim rchoCol As Integer = e.Col
        Dim rchoText As Object = Nothing

        rchoText = C1FlexRootElementDetail.TextMatrix(e.Row, e.Col)
        ' The Tag holds the text from before the edit, stored in BeforeEdit; if the text did not
        ' change, nothing is processed.
        If rchoText.ToString() <> C1FlexRootElementDetail.Tag.ToString Then
            ' flexDetailAfterEdit does the work for the edited cell, and its return value decides
            ' whether the edit is cancelled.
            e.Cancel = flexDetailAfterEdit(rchoRow, rchoCol, False, False)

            ' Both edit handlers are detached while the other selected rows are written, so
            ' setting TextMatrix does not fire them again; they are attached again once the loop
            ' is done.
            RemoveHandler C1FlexRootElementDetail.AfterEdit, AddressOf C1FlexRootElementDetail_AfterEdit
            RemoveHandler C1FlexRootElementDetail.BeforeEdit, AddressOf C1FlexRootElementDetail_BeforeEdit
            ' Example: rows 3 to 6 are selected and row 4 is edited; if none of them is hidden or
            ' locked, rows 3, 5 and 6 get the same text, and each is run through
            ' flexDetailAfterEdit.
            If Not (merkSelectedRows.Length = 0) Then
                Dim zeile As Integer
                For Each zeile In merkSelectedRows
                    C1FlexRootElementDetail.TextMatrix(zeile, rchoCol) = rchoText.ToString()
                    Call flexDetailAfterEdit(zeile, rchoCol, False, False)
                Next
                ' The row list is emptied here, so the next single-cell edit does not copy into
                ' these rows again.
                Array.Resize(merkSelectedRows, 0)
            End If
            AddHandler C1FlexRootElementDetail.BeforeEdit, AddressOf C1FlexRootElementDetail_BeforeEdit
            AddHandler C1FlexRootElementDetail.AfterEdit, AddressOf C1FlexRootElementDetail_AfterEdit
        End If
    End Sub

    Private Sub C1FlexRootElementDetail_AfterRowColChange(sender As Object, e As RangeEventArgs) Handles C1FlexRootElementDetail.AfterRowColChange
        Dim fgDetail As C1FlexGridClassic

        Dim textstring As String
        Dim ToolTipText As String
        Dim myKoBKBNetDetails As cKoBKBNetDetail

        Dim key As String
        Dim statusText As String

        _ELEMENTErsetzenMode = False
        _POSITIONErsetzenMode = False

        fgDetail = C1FlexRootElementDetail

        ' AutoSearch-Puffer löschen, wenn Spalte wechselt
        If e.NewRange.c1 <> e.OldRange.c1 Then Call clsSearchInFlexC.ClearBuffer()

        ' Vorherige Positionslisten-Zeile aktualisieren
        If e.OldRange.r1 > 0 Then
            ' Removes the arrow from the previous row; if there was no valid previous row, the
            ' arrow is cleared from every row instead.
            fgDetail.Cell(CellPropertySettings.flexcpPicture, e.OldRange.r1, fgDetail.ColIndex("FIXEDCOL"), e.OldRange.r1, fgDetail.ColIndex("FIXEDCOL")) = Nothing
        Else
            Dim ipr As Integer = fgDetail.ColumnCollection("FIXEDCOL").Index
            For Each ror As Row In DirectCast(C1FlexRootElementDetail, C1FlexGridBase).Rows
                fgDetail.SetCellImage(ror.Index, ipr, Nothing)
            Next
        End If

        ' Aktuelle Positionslisten-Zeile aktualisieren
        If e.NewRange.r1 >= 1 Then
            ' Sets the arrow image in FIXEDCOL of the new current row.
            fgDetail.Cell(CellPropertySettings.flexcpPicture, e.NewRange.r1, fgDetail.ColIndex("FIXEDCOL"), e.NewRange.r1, fgDetail.ColIndex("FIXEDCOL")) = My.Resources.flex_arrow

            If _AktuelleZeileHervorheben Then
                If e.OldRange.r1 <> e.NewRange.r1 Then
                    ' The highlight moves only when the previous row was a data row and not a
                    ' fixed row; BeforeRowColChange has already removed the old highlight by this
                    ' point.
                    If e.OldRange.r1 >= C1FlexRootElementDetail.FixedRows Then
                        zeileHervorhebenRueckgaengig(C1FlexRootElementDetail, e.OldRange.r1, _BorderStandard_C1FlexRootElementDetail)
                        zeileHervorheben(C1FlexRootElementDetail, e.NewRange.r1, zeileHervorhebenColor)
                    End If
                End If
            End If
            ' Element-Info anzeigen
            textstring = ""
            ' The RowData of the current row is the key into schaetzungAktuell.KoBKBNetDetailCol;
            ' a key that is not in the collection leaves the status text empty.
            key = fgDetail.RowData(fgDetail.Row).ToString()
            If schaetzungAktuell.KoBKBNetDetailCol.Contains(key) Then
                myKoBKBNetDetails = schaetzungAktuell.KoBKBNetDetailCol(key)
                ToolTipText = myKoBKBNetDetails.BezeichnungKennung
                Dim nr As String = myKoBKBNetDetails.Nr
                ' Heading rows are shown without a number.
                If myKoBKBNetDetails.ELENRTyp = "UEBERSCHRIFT" Then nr = ""

                textstring = Trt(ToolTipText) & ": " & nr & "   " & myKoBKBNetDetails.Bezeichnung
                ' Texts are reloaded only when the row changes, not when only the column changes.
                If e.NewRange.r1 <> e.OldRange.r1 Then
                    fill_Texte(myKoBKBNetDetails)
                End If
            End If

            ' Example: with FixedRows 1, Rows 11 and Row 3, the text is "3 / 10".
            statusText = (fgDetail.Row - fgDetail.FixedRows + 1).ToString() & " / " & (fgDetail.Rows - 1 - fgDetail.FixedRows + 1).ToString()

            SetStatusBarLabels(textstring, statusText)

            fgDetail.Focus()

            If e.NewRange.r1 >= 1 Then
                If e.NewRange.r1 <> e.OldRange.r1 Then
                    ' While the masses are open, they are refreshed for each new row.
                    If Not clsMassen Is Nothing AndAlso Not bMassenClosed Then
                        MassenCall()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' True as soon as any one of the seven text dirty flags is set.
    ''' </summary>
    Private ReadOnly Property IsDirtyTextHE As Boolean
        Get
            Return _LangtextIsDirty Or _PreishinweisIsDirtyW Or _PreishinweisIsDirtyU Or _HinweistextIsDirtyW Or _HinweistextIsDirtyU Or _KomplexbeschreibungIsDirtyW Or _KomplexbeschreibungIsDirtyU
        End Get
    End Property

    Private Sub C1FlexRootElementDetail_BeforeRowColChange(sender As Object, e As RangeEventArgs) Handles C1FlexRootElementDetail.BeforeRowColChange
        If IsDirtyTextHE Then
            ' Saving here, before the move, makes pending text edits go to the row being left,
            ' because AfterRowColChange then fills the texts from the new row.
            saveTexte()
        End If

        If _AktuelleZeileHervorheben Then
            If e.OldRange.r1 <> e.NewRange.r1 Then
                ' die alte Zeile nicht mehr hervorheben
                If e.OldRange.r1 >= C1FlexRootElementDetail.FixedRows Then
                    zeileHervorhebenRueckgaengig(C1FlexRootElementDetail, e.OldRange.r1, _BorderStandard_C1FlexRootElementDetail)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The detail label takes the status bar width minus 20, and then gives up the width of each
    ''' other label that is visible.
    ''' </summary>
    Private Sub SetStatusBarLabels(ByVal parLBAktDetailAnzeigeText As String, ByVal parLBPositionText As String)
        Dim abst As Integer = 20
        ' wurde verschieden gemacht, weil beim debuggen eine Runtimefehler kam, dass die Werte auf 0 gesetzt wurden
        If parLBAktDetailAnzeigeText <> "" Then
            LBAktDetailAnzeige.Visible = True
            LBAktDetailAnzeige.Text = parLBAktDetailAnzeigeText
            ' Example: with a status bar of 800, no go-to labels and a position label of 80, the
            ' detail label ends up 800 - 20 - 80 = 700 wide.
            LBAktDetailAnzeige.Width = StatusBar.Width - abst
        Else
            LBAktDetailAnzeige.Visible = False
            LBAktDetailAnzeige.Text = parLBAktDetailAnzeigeText
        End If

        ' The go-to and previous/next labels are shown according to the text already in
        ' LBGeheZuElement, not according to the parameters.
        If LBGeheZuElement.Text <> "" Then
            LBGeheZuElement.Visible = True
            LBMovePrev.Visible = True
            LBMoveNext.Visible = True

            LBAktDetailAnzeige.Width = LBAktDetailAnzeige.Width - LBGeheZuElement.Width - LBMovePrev.Width - LBMoveNext.Width - LBSep1_Blanks.Width
        Else
            LBGeheZuElement.Visible = False
            LBMovePrev.Visible = False
            LBMoveNext.Visible = False
        End If

        If parLBPositionText <> "" Then
            LBPosition.Visible = True
            LBPosition.Text = parLBPositionText
            LBAktDetailAnzeige.Width = LBAktDetailAnzeige.Width - LBPosition.Width
        Else
            LBPosition.Visible = False
            LBPosition.Text = parLBPositionText
        End If
    End Sub

#End Region

#Region "EigeneTextboxes"

    Private Sub txtELERootGP_TextChanged(sender As Object, e As EventArgs) Handles txtELERootGP.TextChanged
        Dim value As Decimal

        ' Non-numeric text leaves the element and the dirty flag as they are. This handler also
        ' runs when txtELERootMengeBzwEP_TextChanged writes the computed total, so that total
        ' reaches GPSchaetz.
        If IsNumeric(txtELERootGP.Text) Then
            value = Decimal.Parse(txtELERootGP.Text)
            If value <> mvarElementRoot.GPSchaetz Then
                mvarElementRoot.GPSchaetz = value

                Dim isNumMenge As Double = 0
                ' The parsed quantity serves as a condition: any nonzero value is stored, while
                ' zero or unparsable text stores 0.
                Double.TryParse(txtELERootMenge.Text, isNumMenge)
                If isNumMenge Then
                    mvarElementRoot.Menge = isNumMenge
                Else
                    mvarElementRoot.Menge = 0
                End If

            End If

            ' Numeric text marks the form dirty even when the value equals the stored GPSchaetz.
            mvarIsDirty = True
        End If
    End Sub

    Private Sub txtELERootMenge_KeyDown(sender As Object, e As KeyEventArgs) Handles txtELERootMenge.KeyDown
        ' Marks the next text change of the quantity box as a user edit on a read-only DBD
        ' element.
        If IsReadOnlyDBD Then _AskDBDKostenelemente = True
    End Sub

    ''' <summary>
    ''' Puts btnDBDBIMElements exactly on top of btnDBDKostenelemente after the designer has laid
    ''' out the controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        btnDBDBIMElements.Left = btnDBDKostenelemente.Left
        btnDBDBIMElements.Top = btnDBDKostenelemente.Top
    End Sub

    ''' <summary>
    ''' Shared by the quantity and unit price boxes; it recomputes the total text from both.
    ''' </summary>
    Private Sub txtELERootMengeBzwEP_TextChanged(sender As Object, e As EventArgs) Handles txtELERootMenge.TextChanged, txtELERootEP.TextChanged
        Dim isNumMenge As Double = 0.0
        Dim isNumEP, isNumGP As Decimal

        If _AskDBDKostenelemente Then
            _AskDBDKostenelemente = False
            ' Asks only when TextQuelle equals "DBD-KOSELE", ignoring case. Yes clears
            ' IsReadOnlyDBD and the total is recomputed. No restores the stored quantity with
            ' three decimals and returns without recomputing.
            If (Not mvarElementRoot.TextQuelle Is Nothing AndAlso mvarElementRoot.TextQuelle.ToUpper() = "DBD-KOSELE") Then
                Dim DBDHinweisAnzeigen As Boolean = False
                If MsgBox(Trt("Dies ist eine mit DBD-Kostenelemente erstellte Position.") & vbNewLine & Trt("Verbindung zu DBD-Kostenelementen löschen?"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal, Trt("STLB-Bau Texte direkt ändern")) = MsgBoxResult.Yes Then
                    DBDHinweisAnzeigen = True
                End If
                If DBDHinweisAnzeigen Then
                    IsReadOnlyDBD = False
                Else
                    ' Verhindern, dass der TextChanged erneut ausgelöst wird
                    RemoveHandler txtELERootMenge.TextChanged, AddressOf txtELERootMengeBzwEP_TextChanged
                    txtELERootMenge.Text = mvarElementRoot.Menge.ToString("#,###,###,##0.000")
                    AddHandler txtELERootMenge.TextChanged, AddressOf txtELERootMengeBzwEP_TextChanged
                    Return
                End If
            End If
        End If

        ' The total is unit price × quantity × EPFaktor; for example, 12.50 × 4 × 1 gives 50.00.
        ' If either box is not numeric, the total stays 0 and "0.00" is written.
        If IsNumeric(txtELERootMenge.Text) Then
            Double.TryParse(txtELERootMenge.Text, isNumMenge)
            If IsNumeric(txtELERootEP.Text) Then
                Decimal.TryParse(txtELERootEP.Text, isNumEP)
                Dim EPFaktor As Double = 1.0
                ' When there is no root element, a factor of 1 is used.
                If Not IsNothing(mvarElementRoot) Then EPFaktor = mvarElementRoot.EPFaktor
                isNumGP = Convert.ToDecimal(isNumEP * isNumMenge * EPFaktor)
            End If
        End If

        ' Writing the total fires txtELERootGP_TextChanged, which stores it in GPSchaetz.
        txtELERootGP.Text = isNumGP.ToString("#,###,###,##0.00")

        mvarIsDirty = True
    End Sub

#End Region

    Private Sub C1FlexRootElementDetail_BeforeEdit(sender As Object, e As RowColEventArgs) Handles C1FlexRootElementDetail.BeforeEdit
        Dim fgDetail As C1FlexGridClassic = C1FlexRootElementDetail

        ' Bei ReadOnly direkt abbrechen
        If schaetzungAktuell.IsReadOnly Then
            e.Cancel = True
        End If

        ' Alten Wert speichern
        fgDetail.Tag = fgDetail.TextMatrix(e.Row, e.Col)

        ' Zelle ist gesperrt ?
        If fgDetail.Cell(CellPropertySettings.flexcpBackColor, e.Row, e.Col, e.Row, e.Col).Equals(sperrFarbeFlex) Then e.Cancel = True

        ' Bei Spaltenüberschreibungsoperationen die Liste der betreffenden Zeilen erstellen
        Array.Resize(merkSelectedRows, 0)
        ' Builds the list of the other visible, unlocked rows in the selection, which AfterEdit
        ' fills with the same value. The current row is left out because the grid edits it itself.
        With C1FlexRootElementDetail
            Dim minRow As Integer = .Row
            Dim maxRow As Integer = .Row
            ' r1 can be larger than r2 when the selection was made upward, so the bounds are put
            ' in order; without a valid selection, only the current row is looked at, and it is
            ' skipped.
            If .Selection.IsValid Then
                minRow = Math.Min(.Selection.r1, .Selection.r2)
                maxRow = Math.Max(.Selection.r1, .Selection.r2)
            End If
            Dim nrMarkierteZeilen As Integer = 0
            For irow As Integer = minRow To maxRow
                If irow <> .Row Then
                    If Not .RowHidden(irow) Then
                        If Not .Cell(CellPropertySettings.flexcpBackColor, irow, .Col).Equals(sperrFarbeFlex) Then
                            Array.Resize(merkSelectedRows, nrMarkierteZeilen + 1)
                            merkSelectedRows(nrMarkierteZeilen) = irow
                            nrMarkierteZeilen = nrMarkierteZeilen + 1
                        End If
                    End If
                End If
            Next
        End With
    End Sub

    Private Sub C1FlexRootElementDetail_DoubleClick(sender As Object, e As EventArgs) Handles C1FlexRootElementDetail.DoubleClick
        Dim rchoFlex As C1FlexGridClassic

        rchoFlex = C1FlexRootElementDetail

        ' In development mode, a double-click on NR only shows the RowData key, ELEMenge and
        ' TextQuelle of the row's detail, here taken from KoProjektAktuell.KoBKBNetAktuell.
        If bIstEntwicklungNET() AndAlso rchoFlex.Col = rchoFlex.ColIndex("NR") Then
            Dim kobkbNetDetail As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(rchoFlex.RowData(rchoFlex.Row))
            MsgBox("RowData = " + rchoFlex.RowData(rchoFlex.Row).ToString() + vbCrLf +
                   "ELEMenge = " + kobkbNetDetail.ELEMenge.ToString() + vbCrLf +
                   "TextQuelle = " + kobkbNetDetail.TextQuelle)
            Return
        End If

        ' A double-click on ELEFAKTORKZ opens the masses, unless the ELEFAKTOR cell of that row is
        ' locked.
        If rchoFlex.Col = rchoFlex.ColIndex("ELEFAKTORKZ") Then
            If rchoFlex.Cell(CellPropertySettings.flexcpBackColor, rchoFlex.Row, rchoFlex.ColIndex("ELEFAKTOR")).Equals(sperrFarbeFlex) Then Exit Sub

            ' The flag is cleared first, so later row changes also refresh the masses.
            bMassenClosed = False
            MassenCall()
        End If
    End Sub

    Private Sub C1FlexRootElementDetail_Enter(sender As Object, e As EventArgs) Handles C1FlexRootElementDetail.Enter
        ' Binds the shared search helper to this grid, empties its buffer and starts its timer, so
        ' type-ahead searching starts fresh.
        clsSearchInFlexC.FlexGridClassic = C1FlexRootElementDetail

        'autosearch buffer löschen
        clsSearchInFlexC.ClearBuffer()
        clsSearchInFlexC.FromBeginning = False
        clsSearchInFlexC.StartTimer()
    End Sub

    Private Sub C1FlexRootElementDetail_KeyPress(sender As Object, e As KeyPressEventArgs) Handles C1FlexRootElementDetail.KeyPress
        Dim fgDetail As C1FlexGridClassic
        Dim ret As Integer

        fgDetail = C1FlexRootElementDetail

        'autosearch buffer löschen, wenn auf eine andere Flex geklickt wird und dann key press passiert ist
        If Not clsSearchInFlexC.FlexGridClassic Is Nothing Then
            ' If the helper still points to another grid, it is bound to this one, so typed
            ' characters search here.
            If clsSearchInFlexC.FlexGridClassic.Name <> "C1FlexRootElementDetail" Then
                clsSearchInFlexC.FlexGridClassic = C1FlexRootElementDetail
            End If
        End If

        ' Type-ahead works only in NR and BEZEICHNUNG, and only while these columns are not
        ' editable. Each key is added to the buffer, and a positive result is the row that is
        ' found.
        If (fgDetail.Col = fgDetail.ColIndex("NR") Or fgDetail.Col = fgDetail.ColIndex("BEZEICHNUNG")) And Not editableNrUndBezeichnung Then
            clsSearchInFlexC.Buffer = clsSearchInFlexC.Buffer & e.KeyChar.ToString

            ret = clsSearchInFlexC.Search(False)

            If ret > 0 Then
                fgDetail.Row = ret
                Call Flex_MakeRowVisible(C1FlexRootElementDetail, fgDetail.Row)
            End If
        End If
    End Sub

    ''' <summary>
    ''' On Return, the cursor jumps to the first of DIMENSION, ELEFAKTOR and ELEPREIS that is still
    ''' empty and visible. Example: editing DIMENSION with ELEFAKTOR 2.5 and ELEPREIS 0 goes to
    ''' ELEPREIS; if nothing is empty, the general move to the next editable cell is used.
    ''' </summary>
    Private Sub C1FlexRootElementDetail_KeyDownEdit(sender As Object, e As KeyEditEventArgs) Handles C1FlexRootElementDetail.KeyDownEdit
        If e.KeyCode = Keys.Return Then
            Dim flexWeiterschaltung As FlexCellWeiterschaltung
            flexWeiterschaltung = FlexCellWeiterschaltung.DownLeftRight

            Dim fgDetail As C1FlexGridClassic
            fgDetail = C1FlexRootElementDetail
            Dim moveManuell As Boolean
            moveManuell = False


            If fgDetail.Col = fgDetail.ColIndex("DIMENSION") Then
                If fgDetail.ValueMatrix(fgDetail.Row, fgDetail.ColIndex("ELEFAKTOR")) = 0.0# And fgDetail.ColIsVisible(fgDetail.ColIndex("ELEFAKTOR")) Then
                    moveManuell = True
                    fgDetail.Col = fgDetail.ColIndex("ELEFAKTOR")
                ElseIf (fgDetail.ValueMatrix(fgDetail.Row, fgDetail.ColIndex("ELEPREIS")) = 0.0#) And fgDetail.ColIsVisible(fgDetail.ColIndex("ELEPREIS")) Then
                    moveManuell = True
                    fgDetail.Col = fgDetail.ColIndex("ELEPREIS")
                End If
            ElseIf fgDetail.Col = fgDetail.ColIndex("ELEFAKTOR") Then
                If fgDetail.ValueMatrix(fgDetail.Row, fgDetail.ColIndex("ELEPREIS")) = 0.0# And fgDetail.ColIsVisible(fgDetail.ColIndex("ELEPREIS")) Then
                    moveManuell = True
                    fgDetail.Col = fgDetail.ColIndex("ELEPREIS")
                ElseIf (fgDetail.TextMatrix(fgDetail.Row, fgDetail.ColIndex("DIMENSION")) = "") And fgDetail.ColIsVisible(fgDetail.ColIndex("DIMENSION")) Then
                    moveManuell = True
                    fgDetail.Col = fgDetail.ColIndex("DIMENSION")
                End If
            ElseIf fgDetail.Col = fgDetail.ColIndex("ELEPREIS") Then
                If (fgDetail.TextMatrix(fgDetail.Row, fgDetail.ColIndex("DIMENSION")) = "") And fgDetail.ColIsVisible(fgDetail.ColIndex("DIMENSION")) Then
                    moveManuell = True
                    fgDetail.Col = fgDetail.ColIndex("DIMENSION")
                ElseIf (fgDetail.ValueMatrix(fgDetail.Row, fgDetail.ColIndex("ELEFAKTOR")) = 0.0#) And fgDetail.ColIsVisible(fgDetail.ColIndex("ELEFAKTOR")) Then
                    moveManuell = True
                    fgDetail.Col = fgDetail.ColIndex("ELEFAKTOR")
                End If
            End If
            If Not moveManuell Then
                Call Flex_PositionToNextEditableCell(C1FlexRootElementDetail, flexWeiterschaltung, "")
            End If
        End If
    End Sub

    Private Sub C1FlexRootElementDetail_KeyDown(sender As Object, e As KeyEventArgs) Handles C1FlexRootElementDetail.KeyDown
        If e.KeyCode = Keys.Return Then
            Dim flexWeiterschaltung As FlexCellWeiterschaltung
            flexWeiterschaltung = FlexCellWeiterschaltung.DownLeftRight

            With C1FlexRootElementDetail
                ' Return on a locked cell moves on to the next editable cell; ELEFAKTORKZ is
                ' passed to Flex_PositionToNextEditableCell as ELEFAKTOR.
                If .Cell(CellPropertySettings.flexcpBackColor, .Row, .Col, .Row, .Col).Equals(sperrFarbeFlex) Then
                    Dim keyName As String
                    keyName = .ColKey(.Col)
                    If keyName = "ELEFAKTORKZ" Then keyName = "ELEFAKTOR"
                    Flex_PositionToNextEditableCell(C1FlexRootElementDetail, flexWeiterschaltung, keyName)
                End If
            End With
        End If
    End Sub

    Private Sub TSBEdit_Click(sender As Object, e As EventArgs) Handles TSBEdit.Click
        ' Switches the edit mode of NR and Bezeichnung and keeps the toolbar button and the menu
        ' item in step with it.
        editableNrUndBezeichnung = Not editableNrUndBezeichnung
        TSBEdit.Checked = editableNrUndBezeichnung
        mnuEditiermodusToolStripMenuItem.Checked = editableNrUndBezeichnung

        ' Editormodus ausschalten, ohne Übernehmen des Inhalts
        If Not editableNrUndBezeichnung AndAlso C1FlexRootElementDetail.Editor IsNot Nothing Then
            C1FlexRootElementDetail.Editor.Hide()
        End If

        ' Formats the grid again after the edit mode has changed.
        format_flex("")
    End Sub

    Private Sub Uebernehmen_Click(sender As Object, e As EventArgs) Handles mnuUebernehmenToolStripMenuItem.Click, TSBOk.Click
        Dim menge As Double
        Dim RowAfterEdit As Integer

        ' Resets both replacement modes before the element is stored.
        _ELEMENTErsetzenMode = False
        _POSITIONErsetzenMode = False

        'wenn ein editor geöffnet ist => speichern (row ungültig setzen und wieder gültig, dann wird der evt beforeedit ausgelöst) 
        If Not C1FlexRootElementDetail.Editor Is Nothing Then
            RowAfterEdit = C1FlexRootElementDetail.Row
            C1FlexRootElementDetail.Row = -1
            C1FlexRootElementDetail.Row = RowAfterEdit
        End If

        ' An empty or non-numeric quantity is stored as 0.
        menge = 0.0
        If IsNumeric(txtELERootMenge.Text) Then
            menge = Double.Parse(txtELERootMenge.Text)
        End If
        mvarElementRoot.Menge = menge


        ' Stores the element, then tells listeners through SaveButtonClicked.
        mvarElementRoot.Speichern()
        RaiseEvent SaveButtonClicked(Me, mvarElementRoot)
    End Sub

    ''' <summary>
    ''' Same steps as Uebernehmen_Click, except that storing is skipped when there is no root
    ''' element; SaveButtonClicked is still raised before the form closes.
    ''' </summary>
    Private Sub UebernehmenFensterSchliessen_Click(sender As Object, e As EventArgs) Handles TSBCloseApp.Click, mnuUebernehemenUndFensterSchliessenToolStripMenuItem.Click
        Dim menge As Double
        Dim RowAfterEdit As Integer

        'wenn ein editor geöffnet ist => speichern (row ungültig setzen und wieder gültig, dann wird der evt beforeedit ausgelöst) 
        If Not C1FlexRootElementDetail.Editor Is Nothing Then
            RowAfterEdit = C1FlexRootElementDetail.Row
            C1FlexRootElementDetail.Row = -1
            C1FlexRootElementDetail.Row = RowAfterEdit
        End If

        menge = 0.0
        If IsNumeric(txtELERootMenge.Text) Then
            menge = Double.Parse(txtELERootMenge.Text)
        End If

        ' The quantity is written and the element stored only when a root element exists.
        If Not mvarElementRoot Is Nothing Then
            mvarElementRoot.Menge = menge
            mvarElementRoot.Speichern()
        End If

        RaiseEvent SaveButtonClicked(Me, mvarElementRoot)

        Me.Close()
    End Sub

End Class
