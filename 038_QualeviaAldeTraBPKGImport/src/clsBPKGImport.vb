' Imports a cost-group structure from an Excel worksheet into the database. StartExcelKGImport
' first shows a dialog prefilled from the properties and copies the confirmed values back, so the
' settings persist between calls. It then loads or creates the cost-group head by name, asks
' whether to delete its existing detail rows, and saves the head. Next it automates Excel through
' late-bound COM and reads the number, description and tax-rate cells row by row until the number
' cell is empty. Existing details are updated in place, and new ones are inserted in one batch at
' the end, while a progress form shows the row position.
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports Qualevia.Allgemein.DB


Public Class clsBPKGImport
    Private mvarExcelDatei As String = ""
    Private mvarArbeitsblattName As String = ""
    Private mvarExcelStartLine As Integer = 1
    Private mvarExcelSpalte_Nr As String = "A"
    Private mvarExcelSpalte_Bez As String = "B"
    ''' <summary>
    ''' An empty column name here makes the import use FesterMWStSatz for every row instead of
    ''' reading a tax-rate cell.
    ''' </summary>
    Private mvarExcelSpalte_MWSt As String = "C"
    Private mvarFesterMWStSatz As Double = 19.0
    Private mvarKoName As String = ""
    Private mvarKoBez As String = ""
    Private mvarKoStufe As Integer = 4
    Private mvarSperrKoInfoPanel As Boolean = False
    ''' <summary>
    ''' Created with the instance, disposed and set to Nothing at the end of each import, and
    ''' recreated by StartExcelKGImport if needed.
    ''' </summary>
    Private frmProg As New frmProgress
    Private mvarSeparator As String = ""

    Public Property ExcelDatei As String
        Get
            Return mvarExcelDatei
        End Get
        Set(Value As String)
            mvarExcelDatei = Value
        End Set
    End Property
    Public Property ArbeitsblattName As String
        Get
            Return mvarArbeitsblattName
        End Get
        Set(Value As String)
            mvarArbeitsblattName = Value
        End Set
    End Property
    Public Property ExcelStartLine As Integer
        Get
            Return mvarExcelStartLine
        End Get
        Set(Value As Integer)
            mvarExcelStartLine = Value
        End Set
    End Property
    Public Property ExcelSpalte_Nr As String
        Get
            Return mvarExcelSpalte_Nr
        End Get
        Set(Value As String)
            mvarExcelSpalte_Nr = Value
        End Set
    End Property
    Public Property ExcelSpalte_Bez As String
        Get
            Return mvarExcelSpalte_Bez
        End Get
        Set(Value As String)
            mvarExcelSpalte_Bez = Value
        End Set
    End Property
    Public Property ExcelSpalte_MWSt As String
        Get
            Return mvarExcelSpalte_MWSt
        End Get
        Set(Value As String)
            mvarExcelSpalte_MWSt = Value
        End Set
    End Property
    Public Property FesterMWStSatz As Double
        Get
            Return mvarFesterMWStSatz
        End Get
        Set(Value As Double)
            mvarFesterMWStSatz = Value
        End Set
    End Property
    Public Property KoName As String
        Get
            Return mvarKoName
        End Get
        Set(Value As String)
            mvarKoName = Value
        End Set
    End Property
    Public Property KoBez As String
        Get
            Return mvarKoBez
        End Get
        Set(Value As String)
            mvarKoBez = Value
        End Set
    End Property
    Public Property Separator As String
        Get
            Return mvarSeparator
        End Get
        Set(Value As String)
            mvarSeparator = Value
        End Set
    End Property
    Public Property KoStufe As Integer
        Get
            Return mvarKoStufe
        End Get
        Set(Value As Integer)
            mvarKoStufe = Value
        End Set
    End Property
    Public Property SperrKoInfoPanel As Boolean
        Get
            Return mvarSperrKoInfoPanel
        End Get
        Set(Value As Boolean)
            mvarSperrKoInfoPanel = Value
        End Set
    End Property


    Public Sub StartExcelKGImport()
        Dim frmImprt As New frmExcelKGImport
        Dim bNoClear As Boolean

        frmImprt.AufrufRoutine = "StartImportKGOnly"
        With frmImprt
            .txtQuellExcelDatei.Text = mvarExcelDatei
            .cobArbeitsblatt.Text = mvarArbeitsblattName
            .nudStartzeile.Value = mvarExcelStartLine
            .txtSpaltennameNr.Text = mvarExcelSpalte_Nr
            .txtSpaltennameBez.Text = mvarExcelSpalte_Bez
            .txtSpaltennameMWSt.Text = mvarExcelSpalte_MWSt
            .txtMWSt.Text = mvarFesterMWStSatz.ToString
            ' The stored value is an internal name, but the combo shows a display name; the
            ' reverse conversion happens when the values are copied back.
            .cobKoName.Text = cKoKostenGrpHead.GetAnzeigeNameFromName(mvarKoName)
            .txtKostengruppenBez.Text = mvarKoBez
            .nudStufe.Value = mvarKoStufe
            .txtSeparator.Text = mvarSeparator
            If mvarSperrKoInfoPanel Then
                frmImprt.GroupBox2.Enabled = False
            End If
            frmImprt.ShowDialog()
            ' When the dialog is cancelled, no field is copied back and nothing is imported, so
            ' the earlier settings stay as they were.
            If Not frmImprt.bOk Then
                frmImprt.Dispose()
                Exit Sub
            End If

            mvarExcelDatei = .txtQuellExcelDatei.Text
            mvarArbeitsblattName = .cobArbeitsblatt.Text
            mvarExcelStartLine = .nudStartzeile.Value
            mvarExcelSpalte_Nr = .txtSpaltennameNr.Text
            mvarExcelSpalte_Bez = .txtSpaltennameBez.Text
            mvarExcelSpalte_MWSt = .txtSpaltennameMWSt.Text
            ' If the text does not parse, TryParse sets the rate to 0 rather than keeping the
            ' previous value.
            Double.TryParse(.txtMWSt.Text, mvarFesterMWStSatz)
            mvarKoName = cKoKostenGrpHead.GetNameFromAnzeigeName(.cobKoName.Text)
            mvarKoBez = .txtKostengruppenBez.Text
            mvarKoStufe = .nudStufe.Value
            mvarSeparator = .txtSeparator.Text
        End With
        frmImprt.Dispose()
        frmImprt = Nothing

        If frmProg Is Nothing Then frmProg = New frmProgress
        frmProg.Show()

        bNoClear = False
        ' An empty file path skips the whole import but still closes the progress form below.
        If mvarExcelDatei <> "" Then
            Dim curKoHead As New cKoKostenGrpHead
            curKoHead.Name = mvarKoName
            If curKoHead.Exist > 0 Then
                curKoHead.Laden()
                If curKoHead.KoKostenGrpDetailCol.Count > 0 Then
                    ' Yes deletes every detail row of this head, and the new rows are then
                    ' inserted. No keeps the rows and sets bNoClear, so matching numbers are
                    ' updated instead of duplicated. Cancel stops before anything changes.
                    Dim resMsg As MsgBoxResult = MsgBox(Trt("Es bestehen bereits Kostengruppen für die Kostengruppenart: ") & "'" & curKoHead.Name & "' " & vbNewLine & Trt("Sollen diese vor dem Excelimport gelöscht werden ?"), MsgBoxStyle.Question Or vbYesNoCancel, Trt("KG-EXCELImport"))
                    Select Case resMsg
                        Case MsgBoxResult.Cancel
                            frmProg.Hide()
                            Exit Sub
                        Case MsgBoxResult.Yes
                            Dim setUpClearStr As String = "DELETE FROM [KostenGrpDetail] WHERE [HeadID] = " & curKoHead.ID
                            BPDBEngine.SetUpNonSELECT(curKoHead.FullDatabaseName, setUpClearStr)
                        Case MsgBoxResult.No
                            bNoClear = True
                        Case Else : bNoClear = True
                    End Select
                End If
            End If
            ' The head is saved whether or not it already existed, so a new name gets a head and
            ' an ID before any detail refers to it.
            curKoHead.StrukTiefe = mvarKoStufe
            curKoHead.VonKunde = True
            ' With no description given, the head falls back to its name as its description.
            If mvarKoBez = "" Then mvarKoBez = mvarKoName
            curKoHead.Bezeichnung = mvarKoBez
            curKoHead.Separator = mvarSeparator
            Try
                curKoHead.Speichern()
            Catch
                MsgBox(Trt("Speichern") & " " & Trt("nicht gelungen") & "!", MsgBoxStyle.OkOnly, Trt("Kostengruppe") & " " & Trt("Import"))
                frmProg.Hide()
                Exit Sub
            End Try

            Dim xlApp As Object = Nothing
            Try
                xlApp = CreateObject("Excel.Application")

                '* *  Excel Objekt XL_Tab_Buch erzeugen und Datei sowie Blattname vergeben
                Dim xlSheet As Object = xlApp.Workbooks.Open(mvarExcelDatei).Worksheets(mvarArbeitsblattName)
                ' Cells are read by selecting them, which works only on the active sheet.
                xlSheet.Select()

                Dim endZeileErr As Integer = mvarExcelStartLine
                Dim iProzentAnzeige As Integer = 0
                ' The used-range row count only scales the progress bar; the loop itself ends at
                ' the first empty number cell.
                Dim endZeile As Integer = xlSheet.UsedRange.Rows.Count
                Dim curErrDetCol As New Collection
                Do  ' bis Datei Ende oder erste leere Zelle
                    ' For example, at row 5 of 50 used rows the bar shows 10. Rows past the used
                    ' range give values above 100, which are skipped, so the bar is never set out
                    ' of range.
                    iProzentAnzeige = CType(((endZeileErr) / endZeile) * 100, Integer)
                    If iProzentAnzeige >= 1 And iProzentAnzeige <= 100 Then
                        frmProg.Value = iProzentAnzeige
                        Application.DoEvents()
                    End If

                    ' Builds a one-cell range address from the column letter and row, such as
                    ' "A5:A5" for column A, row 5.
                    Dim strNr As String = mvarExcelSpalte_Nr & endZeileErr.ToString & ":" & mvarExcelSpalte_Nr & endZeileErr.ToString
                    Dim strBez As String = mvarExcelSpalte_Bez & endZeileErr.ToString & ":" & mvarExcelSpalte_Bez & endZeileErr.ToString
                    Dim strMWSt As String = ""
                    If mvarExcelSpalte_MWSt <> "" Then
                        strMWSt = mvarExcelSpalte_MWSt & endZeileErr.ToString & ":" & mvarExcelSpalte_MWSt & endZeileErr.ToString
                    End If
                    Dim KgNr As String = ""
                    Dim KgBez As String = ""
                    Dim KgMW As String = ""

                    xlSheet.Range(strNr).Select()
                    ' FormulaR1C1 returns the cell's formula in R1C1 notation, or for a constant
                    ' cell its value as entered.
                    KgNr = Trim(xlApp.ActiveCell.FormulaR1C1)

                    ' Only absolute sheet rows 1 to 3 are checked, so this warning appears only
                    ' when the start line is 3 or lower, and it can appear once per dotted number
                    ' in those rows.
                    If endZeileErr <= 3 And mvarSeparator = "" Then
                        If InStr(KgNr, ".") > 0 Then
                            Dim resT As MsgBoxResult = MsgBox(Trt("Es wurde kein Trennzeichen definiert") & vbLf & Trt("Trotzdem weiter") & "?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, Trt("KG") & " " & Trt("Import"))
                            If resT = MsgBoxResult.Cancel Then Exit Do
                        End If
                    End If

                    xlSheet.Range(strBez).Select()
                    KgBez = Trim(xlApp.ActiveCell.FormulaR1C1)

                    If strMWSt <> "" Then
                        xlSheet.Range(strMWSt).Select()
                        ' The rate cell is not trimmed here; it is parsed later with TryParse, and
                        ' text that does not parse becomes 0.
                        KgMW = xlApp.ActiveCell.FormulaR1C1
                    Else
                        KgMW = mvarFesterMWStSatz.ToString
                    End If

                    ' The description and rate are read before this check, but for an empty number
                    ' they are discarded and the loop ends.
                    If KgNr.Trim = "" Then
                        Exit Do
                    End If

                    Dim bCreateNeu As Boolean = True
                    If bNoClear Then
                        ' Matching uses the exact trimmed number text, and only the first match is
                        ' considered; it is saved only if its description or rate differs.
                        For Each curKoDet As cKoKostenGrpDetail In curKoHead.KoKostenGrpDetailCol
                            If curKoDet.DINNummer = KgNr Then
                                bCreateNeu = False
                                Dim dMW As Double = 0
                                Double.TryParse(KgMW, dMW)
                                If curKoDet.Bezeichnung <> KgBez Or curKoDet.MWSt <> dMW Then
                                    curKoDet.Bezeichnung = KgBez
                                    curKoDet.MWSt = dMW
                                    curKoDet.Speichern()
                                End If
                                Exit For
                            End If
                        Next
                    End If

                    If bCreateNeu Then
                        Dim curKoDet As New cKoKostenGrpDetail
                        curKoDet.HeadID = curKoHead.ID
                        curKoDet.DINNummer = KgNr
                        curKoDet.Bezeichnung = KgBez
                        Double.TryParse(KgMW, curKoDet.MWSt)
                        ' New details are collected rather than saved one by one, so an exception
                        ' in the loop inserts none of them, while updates saved above remain.
                        curErrDetCol.Add(curKoDet)
                    End If

                    endZeileErr = endZeileErr + 1  ' eine Zeile weiter
                Loop

                If curErrDetCol.Count > 0 Then
                    BPDBEngine.InsertSingleDBObjColl(curErrDetCol, True)
                End If

            Catch ex As Exception
                ' Any failure while opening the workbook, reading cells or inserting the batch
                ' ends up here with the same message.
                MsgBox(Trt("Fehler beim erstellen des Excelobjektes bzw. falsches Exceldateiformat!!!"), vbCritical, "BPSplitImport->StartExcelKGImport")
            Finally
                ' Running in Finally closes the Excel process and releases the COM reference even
                ' after an error.
                If xlApp IsNot Nothing Then
                    xlApp.Quit()
                    If IsComObject(xlApp) Then ReleaseComObject(xlApp)
                End If
                xlApp = Nothing
            End Try

        End If

        frmProg.Hide()
        frmProg.Dispose()
        frmProg = Nothing

    End Sub
    ''' <summary>
    ''' Quotes in the number are doubled for the SQL literal, and the function returns 0 when no
    ''' project has that number.
    ''' </summary>
    Private Function getProIdByProNr(parProNr As String) As Integer
        Dim setUpPro As String = "SELECT [ID] FROM [Projekt] WHERE [ProNr] = '" & Replace(parProNr, "'", "''") & "'"
        Dim proIDColl As List(Of Hashtable) = BPDBEngine.SetUpSELECT(WinPfad("PROJEKT", False) & "PROJEKT.BP3DB", setUpPro)
        If proIDColl.Count = 0 Then
            getProIdByProNr = 0
        Else
            getProIdByProNr = proIDColl(0)("ID".ToUpper)
        End If
    End Function

End Class
