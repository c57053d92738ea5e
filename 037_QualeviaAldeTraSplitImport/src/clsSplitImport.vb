' Reads cost-group entries (number, description and VAT rate per row) from an Excel sheet into the
' details of a named cost-group header, then writes one TabSplit row per node of that header's
' detail tree for a project and split indicator. Both public routines show frmImport filled from
' the instance fields and copy the accepted values back into those fields. When a file is named,
' they rewrite the header's details from the sheet. After checking that the header exists and
' clearing or keeping earlier splits, they hand its tree to the recursive builder. The fields
' persist between calls, so the next dialog opens with the last accepted settings, while frmProg
' is created anew per run and fed by the builder; getProIdByProNr turns the project number into
' the ID that both steps filter on.
Imports Qualevia.Allgemein
Imports Qualevia.AldeTra
Imports Qualevia.Allgemein.Base.FunktionenNET

Public Class clsSplitImport

    Private mvarExcelDatei As String = ""
    Private mvarArbeitsblattName As String = ""
    ''' <summary>
    ''' 1-based sheet row where reading starts; the import walks down from here until the number
    ''' column is blank.
    ''' </summary>
    Private mvarExcelStartLine As Integer = 1
    Private mvarExcelSpalte_Nr As String = "A"
    Private mvarExcelSpalte_Bez As String = "B"
    ''' <summary>
    ''' Column letter for the VAT rate; an empty value makes every imported row take FesterMWStSatz
    ''' instead.
    ''' </summary>
    Private mvarExcelSpalte_MWSt As String = "C"
    Private mvarFesterMWStSatz As Double = 19.0
    Private mvarKoName As String = ""
    ''' <summary>
    ''' Header description; no property exposes it, so only the dialog sets it.
    ''' </summary>
    Private mvarKoBez As String = ""
    ''' <summary>
    ''' Written to the header as its structure depth; the split builder stops at level 4 whatever
    ''' this holds.
    ''' </summary>
    Private mvarKoStufe As Integer = 4
    Private mvarProNr As String = ""
    ''' <summary>
    ''' Split indicator kept as the text of an integer, e.g. "1"; TabSplit rows are counted, deleted
    ''' and written with it as a quoted value.
    ''' </summary>
    Private mvarSplitKZ As String = "1"

    ''' <summary>
    ''' Progress window fed by the recursive builder through its Value; each run replaces it before
    ''' use.
    ''' </summary>
    Private frmProg As New frmProgress

    Property ExcelDatei As String
        Get
            Return mvarExcelDatei
        End Get
        Set(value As String)
            mvarExcelDatei = value
        End Set
    End Property

    Property ArbeitsblattName As String
        Get
            Return mvarArbeitsblattName
        End Get
        Set(value As String)
            mvarArbeitsblattName = value
        End Set
    End Property

    Property ExcelStartLine As Integer
        Get
            Return mvarExcelStartLine
        End Get
        Set(value As Integer)
            mvarExcelStartLine = value
        End Set
    End Property

    Property ExcelSpalte_Nr As String
        Get
            Return mvarExcelSpalte_Nr
        End Get
        Set(value As String)
            mvarExcelSpalte_Nr = value
        End Set
    End Property

    Property ExcelSpalte_Bez As String
        Get
            Return mvarExcelSpalte_Bez
        End Get
        Set(value As String)
            mvarExcelSpalte_Bez = value
        End Set
    End Property

    Property ExcelSpalte_MWSt As String
        Get
            Return mvarExcelSpalte_MWSt
        End Get
        Set(value As String)
            mvarExcelSpalte_MWSt = value
        End Set
    End Property

    Property FesterMWStSatz As Double
        Get
            Return mvarFesterMWStSatz
        End Get
        Set(value As Double)
            mvarFesterMWStSatz = value
        End Set
    End Property

    Property KoName As String
        Get
            Return mvarKoName
        End Get
        Set(value As String)
            mvarKoName = value
        End Set
    End Property


    Property KoStufe As Integer
        Get
            Return mvarKoStufe
        End Get
        Set(value As Integer)
            mvarKoStufe = value
        End Set
    End Property

    Property ProNr As String
        Get
            Return mvarProNr
        End Get
        Set(value As String)
            mvarProNr = value
        End Set
    End Property

    Property SplitKZ As String
        Get
            Return mvarSplitKZ
        End Get
        Set(value As String)
            mvarSplitKZ = value
        End Set
    End Property

    ''' <summary>
    ''' Runs the full import with every dialog input editable. Nothing changes unless the dialog
    ''' returns with bOk set; otherwise the fields keep their old values and no database work takes
    ''' place.
    ''' </summary>
    Sub StartImport()

        Dim frmImp As New frmImport
        With frmImp
            .AufrufRoutine = "StartImport"
            .txtQuellExcelDatei.Text = mvarExcelDatei
            .cobArbeitsblatt.Text = mvarArbeitsblattName
            .nudStartzeile.Value = CDec(mvarExcelStartLine)
            .txtSpaltennameNr.Text = mvarExcelSpalte_Nr
            .txtSpaltennameBez.Text = mvarExcelSpalte_Bez
            .txtSpaltennameMWSt.Text = mvarExcelSpalte_MWSt
            .txtMWSt.Text = mvarFesterMWStSatz.ToString
            .cobKoName.Text = mvarKoName
            .txtKostengruppenBez.Text = mvarKoBez
            .nudStufe.Value = CDec(mvarKoStufe)
            .txtProNr.Text = mvarProNr
            ' The property is passed ByRef, so VB copies the parsed number back into the control;
            ' text that does not parse gives 0.
            Decimal.TryParse(mvarSplitKZ, .nudSplittingKZ.Value)

        End With

        frmImp.ShowDialog()

        If frmImp.bOk Then
            With frmImp
                mvarExcelDatei = .txtQuellExcelDatei.Text
                mvarArbeitsblattName = .cobArbeitsblatt.Text
                mvarExcelStartLine = CInt(.nudStartzeile.Value)
                mvarExcelSpalte_Nr = .txtSpaltennameNr.Text
                mvarExcelSpalte_Bez = .txtSpaltennameBez.Text
                mvarExcelSpalte_MWSt = .txtSpaltennameMWSt.Text
                ' Unparsable text sets the fixed rate to 0 rather than keeping the old value,
                ' because TryParse always writes its result.
                Double.TryParse(.txtMWSt.Text, mvarFesterMWStSatz)
                mvarKoName = .cobKoName.Text
                mvarKoBez = .txtKostengruppenBez.Text
                mvarKoStufe = CInt(.nudStufe.Value)
                ' CInt on the Decimal rounds to the nearest integer (halves to even), so the
                ' indicator is stored as plain digits such as "2".
                mvarSplitKZ = CInt(.nudSplittingKZ.Value).ToString
            End With

            frmImp.Dispose()
            frmImp = Nothing

            ' Each run gets a progress window of its own; the last run disposed of its window.
            frmProg = New frmProgress
            frmProg.Show()

            ' With no file named, the Excel step is skipped and the splits are built from the cost
            ' group as already stored.
            If mvarExcelDatei <> "" Then
                Dim cHeadImport As New cKoKostenGrpHead
                cHeadImport.Name = mvarKoName
                ' An existing header keeps its ID but loses all its detail rows, so the import
                ' replaces rather than appends; a name not yet known goes straight to Speichern
                ' below with these settings.
                If cHeadImport.Exist > 0 Then
                    Dim sSql As String
                    cHeadImport.Laden()
                    sSql = "DELETE FROM [KostenGrpDetail] WHERE [HeadID] = " & cHeadImport.ID
                    DB.BPDBEngine.SetUpNonSELECT(cHeadImport.FullDatabaseName, sSql)
                End If

                cHeadImport.StrukTiefe = mvarKoStufe
                cHeadImport.VonKunde = True
                cHeadImport.Bezeichnung = mvarKoBez
                ' The details saved below take cHeadImport.ID as it stands after this save.
                cHeadImport.Speichern()


                Dim xlsApp As Object = Nothing
                Try
                    ' Starts a separate Excel instance through late-bound COM; every call on
                    ' xlsApp, xlsBuc and xlsSht is resolved at run time.
                    xlsApp = CreateObject("Excel.Application")

                    Dim xlsBuc As Object = xlsApp.Workbooks.Open(mvarExcelDatei)
                    Dim xlsSht As Object = xlsBuc.Worksheets(mvarArbeitsblattName)
                    ' Cells are read by selecting them, which works only on the active sheet.
                    xlsSht.Select()
                    Dim sRangeV1 As String
                    Dim sRangeV2 As String
                    Dim sRangeMWSt As String
                    Dim sValRange1 As String
                    Dim sValRange2 As String
                    Dim sValRangeMWSt As String
                    Dim newDet As cKoKostenGrpDetail

                    Dim iLine As Integer = mvarExcelStartLine
                    Do
                        sRangeV1 = mvarExcelSpalte_Nr & iLine.ToString & ":" & mvarExcelSpalte_Nr & iLine.ToString
                        sRangeV2 = mvarExcelSpalte_Bez & iLine.ToString & ":" & mvarExcelSpalte_Bez & iLine.ToString
                        sRangeMWSt = ""
                        If mvarExcelSpalte_MWSt <> "" Then sRangeMWSt = mvarExcelSpalte_MWSt & iLine.ToString & ":" & mvarExcelSpalte_MWSt & iLine.ToString

                        sValRange1 = ""
                        sValRange2 = ""
                        sValRangeMWSt = ""
                        xlsSht.Range(sRangeV1).Select()
                        ' FormulaR1C1 yields a constant as entered and a formula as its R1C1 text,
                        ' not its computed result; an empty cell yields an empty string.
                        sValRange1 = xlsApp.ActiveCell.FormulaR1C1
                        xlsSht.Range(sRangeV2).Select()
                        sValRange2 = xlsApp.ActiveCell.FormulaR1C1
                        If sRangeMWSt <> "" Then
                            xlsSht.Range(sRangeMWSt).Select()
                            sValRangeMWSt = xlsApp.ActiveCell.FormulaR1C1
                        Else
                            sValRangeMWSt = mvarFesterMWStSatz.ToString
                        End If

                        ' The first row whose number cell is blank or whitespace ends the import,
                        ' so rows after a gap are never read; the cells of that row were read
                        ' above but are dropped.
                        If sValRange1.Trim = "" Then Exit Do

                        newDet = New cKoKostenGrpDetail
                        newDet.HeadID = cHeadImport.ID
                        newDet.DINNummer = sValRange1
                        newDet.Bezeichnung = sValRange2
                        ' Parsing uses the current culture, as does the ToString that supplies the
                        ' fixed rate; text that fails to parse stores 0.
                        Double.TryParse(sValRangeMWSt, newDet.MWSt)
                        newDet.Speichern()
                        iLine += 1
                    Loop

                Catch ex As Exception
                    ' Any failure while opening the file, finding the sheet or reading cells
                    ' ends up here, and the splitting is not built. The old details were already
                    ' deleted; rows saved before the error remain.
                    MsgBox(Trt("Fehler beim erstellen des Excelobjektes"), MsgBoxStyle.Critical, "BPSplitImport->StartImport")
                    frmProg.Hide()
                    Exit Sub
                Finally
                    ' Finally also runs after the Exit Sub in Catch, so Excel is quit and its
                    ' application object released on both paths.
                    If xlsApp IsNot Nothing Then
                        xlsApp.Quit()
                        If System.Runtime.InteropServices.Marshal.IsComObject(xlsApp) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsApp)
                    End If
                    xlsApp = Nothing
                End Try
            End If
            'Ende Me.mvarExcelDatei <> ""

            Dim cHeadKostenGrp As New cKoKostenGrpHead
            Dim iProId As Integer
            Dim strSQL As String
            Dim cBase As cBaseTabSplit

            ' The header is loaded again by name after the import step; an ID of 0 or less means
            ' no such cost group exists, which ends the run before any split is touched.
            cHeadKostenGrp.Name = mvarKoName
            cHeadKostenGrp.Laden()
            If cHeadKostenGrp.ID <= 0 Then
                MsgBox(Trt("Kostengruppe") & " '" & mvarKoName & "' " & Trt("nicht vorhanden"), MsgBoxStyle.Information, Trt("Splitting anlegen aus KGs"))
                Exit Sub
            End If

            ' A project number that matches no project yields 0; the count and delete then filter
            ' on ProjektId 0 and the builder writes nothing.
            iProId = getProIdByProNr(mvarProNr)

            strSQL = "SELECT COUNT(*) AS ANZ FROM [TabSplit] WHERE [ProjektId] = " & iProId & " AND "
            strSQL &= "[SplitKZ] = '" & mvarSplitKZ & "'"

            cBase = New cBaseTabSplit
            ' The first row's ANZ column carries the count of existing splits for this project and
            ' indicator.
            If CInt(DB.BPDBEngine.SetUpSELECT(cBase.FullDatabaseName, strSQL)(0)("ANZ")) > 0 Then
                ' Only Yes deletes the old splits and goes on; No and Cancel both end the run and
                ' leave them untouched.
                If MsgBox(Trt("Es sind schon Splittigs für dieses Projekt und diese Splittingart vorhanden. ") & Trt("Sollen diese gelöscht werden Löschen?"), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, Trt("Splittings löschen")) = MsgBoxResult.Yes Then
                    Dim str As String = "DELETE FROM [TabSplit] WHERE [ProjektId] = " & iProId & " AND [SplitKZ] = '" & mvarSplitKZ & "'"
                    DB.BPDBEngine.SetUpNonSELECT(cBase.FullDatabaseName, str)
                Else
                    Exit Sub
                End If
            End If

            Dim iCurrent As Integer = 0
            ' Passing 0 as the level makes the builder reset its counters; the root's children
            ' become level 1, and the detail count is the total the progress percentage is
            ' measured against.
            erstelleSplitHierarchieRekursiv(cHeadKostenGrp.TvDetailTree.Nodes(0), iCurrent, cHeadKostenGrp.KoKostenGrpDetailCol.Count, cHeadKostenGrp.Separator)

            frmProg.Hide()
            frmProg.Dispose()
            frmProg = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Runs the same import and split build as StartImport, but with a compact dialog whose first
    ''' group box is hidden and whose description and level inputs are locked.
    ''' </summary>
    Sub StartImportKGOnly()

        Dim frmImp As New frmImport

        With frmImp

            .AufrufRoutine = "StartImportKGOnly"
            ' The gap between the second group box and the buttons is measured before anything
            ' moves, so the same gap is kept below the moved box and under the buttons. Example:
            ' OK at 400 and the box at 200 with height 180 give 20; with the box moved to 10 the
            ' buttons land at 210 and the client height becomes 230 plus the button height.
            Dim fSpace As Integer = .btnOK.Top - (.GroupBox2.Top + .GroupBox2.Height)

            .GroupBox1.Visible = False
            .GroupBox2.Top = .GroupBox1.Top
            .GroupBox2.Left = .GroupBox1.Left

            .btnOK.Top = .GroupBox2.Top + .GroupBox2.Height + fSpace
            .btnAbbruch.Top = .btnOK.Top
            frmImp.ClientSize = New Size(frmImp.ClientSize.Width, .btnOK.Top + .btnOK.Height + fSpace)

            .txtQuellExcelDatei.Text = mvarExcelDatei
            .cobArbeitsblatt.Text = mvarArbeitsblattName
            .nudStartzeile.Value = CDec(mvarExcelStartLine)
            .txtSpaltennameNr.Text = mvarExcelSpalte_Nr
            .txtSpaltennameBez.Text = mvarExcelSpalte_Bez
            .txtSpaltennameMWSt.Text = mvarExcelSpalte_MWSt
            .txtMWSt.Text = mvarFesterMWStSatz.ToString
            .cobKoName.Text = mvarKoName
            ' The description is not filled from mvarKoBez here, so what is copied back into
            ' mvarKoBez is whatever text the disabled control holds.
            .txtKostengruppenBez.Enabled = False
            .nudStufe.Enabled = False
            .txtProNr.Text = mvarProNr
            Decimal.TryParse(mvarSplitKZ, .nudSplittingKZ.Value)

        End With

        frmImp.ShowDialog()

        If frmImp.bOk Then

            With frmImp
                mvarExcelDatei = .txtQuellExcelDatei.Text
                mvarArbeitsblattName = .cobArbeitsblatt.Text
                mvarExcelStartLine = CInt(.nudStartzeile.Value)
                mvarExcelSpalte_Nr = .txtSpaltennameNr.Text
                mvarExcelSpalte_Bez = .txtSpaltennameBez.Text
                mvarExcelSpalte_MWSt = .txtSpaltennameMWSt.Text
                Double.TryParse(.txtMWSt.Text, mvarFesterMWStSatz)
                mvarKoName = .cobKoName.Text
                mvarKoBez = .txtKostengruppenBez.Text
                mvarKoStufe = CInt(.nudStufe.Value)
                mvarSplitKZ = CInt(.nudSplittingKZ.Value).ToString
            End With
            frmImp.Dispose()
            frmImp = Nothing

            ' Each run gets a progress window of its own; the last run disposed of its window.
            frmProg = New frmProgress
            frmProg.Show()

            If mvarExcelDatei <> "" Then
                Dim cHeadImport As New cKoKostenGrpHead
                cHeadImport.Name = mvarKoName
                If cHeadImport.Exist > 0 Then
                    Dim sSql As String
                    cHeadImport.Laden()
                    sSql = "DELETE FROM [KostenGrpDetail] WHERE [HeadID] = " & cHeadImport.ID
                    DB.BPDBEngine.SetUpNonSELECT(cHeadImport.FullDatabaseName, sSql)
                End If

                cHeadImport.StrukTiefe = mvarKoStufe
                cHeadImport.VonKunde = True
                cHeadImport.Bezeichnung = mvarKoBez
                cHeadImport.Speichern()


                Dim xlsApp As Object = Nothing
                Try
                    xlsApp = CreateObject("Excel.Application")

                    Dim xlsBuc As Object = xlsApp.Workbooks.Open(mvarExcelDatei)
                    Dim xlsSht As Object = xlsBuc.Worksheets(mvarArbeitsblattName)
                    ' Cells are read by selecting them, which works only on the active sheet.
                    xlsSht.Select()
                    Dim sRangeV1 As String
                    Dim sRangeV2 As String
                    Dim sRangeMWSt As String
                    Dim sValRange1 As String
                    Dim sValRange2 As String
                    Dim sValRangeMWSt As String
                    Dim newDet As cKoKostenGrpDetail

                    Dim iLine As Integer = mvarExcelStartLine
                    Do
                        sRangeV1 = mvarExcelSpalte_Nr & iLine.ToString & ":" & mvarExcelSpalte_Nr & iLine.ToString
                        sRangeV2 = mvarExcelSpalte_Bez & iLine.ToString & ":" & mvarExcelSpalte_Bez & iLine.ToString
                        sRangeMWSt = ""
                        If mvarExcelSpalte_MWSt <> "" Then sRangeMWSt = mvarExcelSpalte_MWSt & iLine.ToString & ":" & mvarExcelSpalte_MWSt & iLine.ToString

                        sValRange1 = ""
                        sValRange2 = ""
                        sValRangeMWSt = ""
                        xlsSht.Range(sRangeV1).Select()
                        sValRange1 = xlsApp.ActiveCell.FormulaR1C1
                        xlsSht.Range(sRangeV2).Select()
                        sValRange2 = xlsApp.ActiveCell.FormulaR1C1
                        If sRangeMWSt <> "" Then
                            xlsSht.Range(sRangeMWSt).Select()
                            sValRangeMWSt = xlsApp.ActiveCell.FormulaR1C1
                        Else
                            sValRangeMWSt = mvarFesterMWStSatz.ToString
                        End If

                        If sValRange1.Trim = "" Then Exit Do

                        newDet = New cKoKostenGrpDetail
                        newDet.HeadID = cHeadImport.ID
                        newDet.DINNummer = sValRange1
                        newDet.Bezeichnung = sValRange2
                        Double.TryParse(sValRangeMWSt, newDet.MWSt)
                        newDet.Speichern()
                        iLine += 1
                    Loop

                Catch ex As Exception
                    MsgBox(Trt("Fehler beim erstellen des Excelobjektes"), MsgBoxStyle.Critical, "BPSplitImport->StartImport")
                    frmProg.Hide()
                    Exit Sub
                Finally
                    If xlsApp IsNot Nothing Then
                        xlsApp.Quit()
                        If System.Runtime.InteropServices.Marshal.IsComObject(xlsApp) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(xlsApp)
                    End If
                    xlsApp = Nothing
                End Try
            End If
            'Ende Me.mvarExcelDatei <> ""

            Dim cHeadKostenGrp As New cKoKostenGrpHead
            Dim iProId As Integer
            Dim strSQL As String
            Dim cBase As cBaseTabSplit

            cHeadKostenGrp.Name = mvarKoName
            cHeadKostenGrp.Laden()
            If cHeadKostenGrp.ID <= 0 Then
                MsgBox(Trt("Kostengruppe") & " '" & mvarKoName & "' " & Trt("nicht vorhanden"), MsgBoxStyle.Information, Trt("Splitting anlegen aus KGs"))
                Exit Sub
            End If

            iProId = getProIdByProNr(mvarProNr)

            strSQL = "SELECT COUNT(*) AS ANZ FROM [TabSplit] WHERE [ProjektId] = " & iProId & " AND "
            strSQL &= "[SplitKZ] = '" & mvarSplitKZ & "'"

            cBase = New cBaseTabSplit
            If CInt(DB.BPDBEngine.SetUpSELECT(cBase.FullDatabaseName, strSQL)(0)("ANZ")) > 0 Then
                If MsgBox(Trt("Es sind schon Splittigs für dieses Projekt und diese Splittingart vorhanden. ") & Trt("Sollen diese gelöscht werden Löschen?"), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, Trt("Splittings löschen")) = MsgBoxResult.Yes Then
                    Dim str As String = "DELETE FROM [TabSplit] WHERE [ProjektId] = " & iProId & " AND [SplitKZ] = '" & mvarSplitKZ & "'"
                    DB.BPDBEngine.SetUpNonSELECT(cBase.FullDatabaseName, str)
                Else
                    Exit Sub
                End If
            End If

            Dim iCurrent As Integer = 0
            erstelleSplitHierarchieRekursiv(cHeadKostenGrp.TvDetailTree.Nodes(0), iCurrent, cHeadKostenGrp.KoKostenGrpDetailCol.Count, cHeadKostenGrp.Separator)

            frmProg.Hide()
            frmProg.Dispose()
            frmProg = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Walks the detail tree depth first and saves one TabSplit row per node before descending into
    ''' its children, so parents are always written before their children. parLevel is the level of
    ''' parNode, and its children get parLevel + 1. parAnz is the total number of details, used only
    ''' for the progress bar; sSeparator decides how the DIN number is split into hierarchy parts.
    ''' </summary>
    Private Sub erstelleSplitHierarchieRekursiv(parNode As TreeNode, parLevel As Integer, parAnz As Integer, sSeparator As String)

        ' Static locals live per instance and survive across recursion levels. iCount counts
        ' every node saved so far for the progress bar, and iProId is looked up once per run: the
        ' top call of a run (the root, level 0) starts both afresh.
        Static iCount As Integer = 0
        Static iProId As Integer = 0
        If parLevel = 0 Then iCount = 0 : iProId = 0

        Dim iLevel As Integer

        ' While the project is unknown the lookup repeats on every call; with no match the method
        ' writes nothing at any level.
        If iProId = 0 Then iProId = getProIdByProNr(mvarProNr)

        If iProId <> 0 Then

            iLevel = parLevel + 1
            ' Nodes below level 4 are neither written nor visited, whatever structure depth the
            ' header has.
            If iLevel <= 4 Then
                For Each subParNode As TreeNode In parNode.Nodes
                    iCount += 1

                    ' Percentage of nodes handled so far, e.g. the 3rd of 12 details gives 25.
                    Dim fZhsz As Double = CDbl(iCount) / CDbl(parAnz) * 100
                    frmProg.Value = CInt(fZhsz)

                    ' Each tree node's Tag must hold the cost-group detail it shows; its DINNummer
                    ' supplies the hierarchy parts.
                    Dim cDet As cKoKostenGrpDetail = CType(subParNode.Tag, cKoKostenGrpDetail)
                    Dim strH1 As String = ""
                    Dim strH2 As String = ""
                    Dim strH3 As String = ""
                    Dim strH4 As String = ""
                    Dim strHNr As String = ""
                    ' Level n fills parts 1 to n and joins them with dots into strHNr, while
                    ' deeper parts stay empty; with a separator the parts come from
                    ' GetSeparatorTeil, asked for positions 1 up to the level.
                    Select Case iLevel
                        Case 1
                            If sSeparator <> "" Then
                                strH1 = GetSeparatorTeil(cDet.DINNummer, sSeparator, 1, 1, False)
                            Else
                                strH1 = cDet.DINNummer.Substring(0, 1)
                            End If
                            strHNr = strH1
                        Case 2
                            If sSeparator <> "" Then
                                strH1 = GetSeparatorTeil(cDet.DINNummer, sSeparator, 1, 1, False)
                                strH2 = GetSeparatorTeil(cDet.DINNummer, sSeparator, 1, 2, False)
                            Else
                                strH1 = cDet.DINNummer.Substring(0, 1)
                                strH2 = cDet.DINNummer.Substring(1, 1)
                            End If
                            strHNr = strH1 & "." & strH2
                        Case 3
                            If sSeparator <> "" Then
                                strH1 = GetSeparatorTeil(cDet.DINNummer, sSeparator, 1, 1, False)
                                strH2 = GetSeparatorTeil(cDet.DINNummer, sSeparator, 1, 2, False)
                                strH3 = GetSeparatorTeil(cDet.DINNummer, sSeparator, 1, 3, False)
                            Else
                                strH1 = cDet.DINNummer.Substring(0, 1)
                                strH2 = cDet.DINNummer.Substring(1, 1)
                                strH3 = cDet.DINNummer.Substring(2, 1)
                            End If
                            strHNr = strH1 & "." & strH2 & "." & strH3
                        Case 4
                            If sSeparator <> "" Then
                                strH1 = GetSeparatorTeil(cDet.DINNummer, sSeparator, 1, 1, False)
                                strH2 = GetSeparatorTeil(cDet.DINNummer, sSeparator, 1, 2, False)
                                strH3 = GetSeparatorTeil(cDet.DINNummer, sSeparator, 1, 3, False)
                                strH4 = GetSeparatorTeil(cDet.DINNummer, sSeparator, 1, 4, False)
                            Else
                                strH1 = cDet.DINNummer.Substring(0, 1)
                                strH2 = cDet.DINNummer.Substring(1, 1)
                                strH3 = cDet.DINNummer.Substring(2, 1)
                                strH4 = cDet.DINNummer.Substring(3)
                            End If
                            strHNr = strH1 & "." & strH2 & "." & strH3 & "." & strH4
                    End Select

                    'HieNr_1
                    'HieNr_2
                    'HieNr_3
                    'HieNr_4
                    'KatSchl
                    'KatName
                    'SplitKZ
                    'HierNrGes = 1.234.5678
                    'StruktHKZ
                    'Summe (0)
                    'ProjektId

                    Dim cBase As New cBaseTabSplit
                    cBase.Hier1Nr = strH1
                    cBase.Hier2Nr = strH2
                    cBase.Hier3Nr = strH3
                    cBase.Hier4Nr = strH4
                    cBase.KatSchl = cDet.DINNummer
                    cBase.KatName = mvarKoName
                    ' Three catalogue names are mapped to full names, and any other name is stored
                    ' as entered. For "DIN81" the key is the dotted number instead of the raw one,
                    ' e.g. "3.1" in place of "31".
                    Select Case mvarKoName
                        Case "DIN06"
                            cBase.KatName = "DIN27606"
                        Case "DIN81"
                            cBase.KatName = "DIN27681"
                            cBase.KatSchl = strHNr
                        Case "DIN93"
                            cBase.KatName = "DIN27693"
                    End Select
                    cBase.Bezeichnung = cDet.Bezeichnung
                    cBase.SplitKZ = mvarSplitKZ
                    cBase.HierNrGes = strHNr
                    ' The level is stored as text, from "1" to "4".
                    cBase.StrukHKZ = iLevel.ToString
                    cBase.Summe = 0
                    cBase.ProjektId = iProId
                    cBase.Speichern()
                    cBase = Nothing

                    ' The recursion happens after the save, and iCount keeps rising across all
                    ' levels, so the bar grows in visiting order.
                    erstelleSplitHierarchieRekursiv(subParNode, iLevel, parAnz, sSeparator)
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Looks up a project's ID by its number in the project database, whose path is
    ''' ModBpIniNET.WinPfad("PROJEKT", False) followed by the file name. Apostrophes are doubled so
    ''' the number stays inside the quoted literal. With no matching row the result is 0, and with
    ''' several the first row's ID is used.
    ''' </summary>
    Private Function getProIdByProNr(parProNr As String) As Integer

        Dim strSQL As String
        Dim strProjektDB As String
        Dim aHT As List(Of Hashtable)

        strSQL = "SELECT [ID] FROM [Projekt] WHERE [ProNr] = '" & Replace(parProNr, "'", "''") & "'"

        strProjektDB = ModBpIniNET.WinPfad("PROJEKT", False) & "PROJEKT.BP3DB"
        aHT = DB.BPDBEngine.SetUpSELECT(strProjektDB, strSQL)
        If aHT.Count = 0 Then
            Return 0
        Else
            Return CInt(aHT(0)("ID".ToUpper))
        End If

    End Function
End Class
