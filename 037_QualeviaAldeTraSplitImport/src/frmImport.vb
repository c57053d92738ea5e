' Collects the settings for importing cost groups from an Excel worksheet: a workbook, one of its
' sheets, the columns holding number, description and VAT rate (or a fixed VAT rate), and a
' cost-group name. Choosing a file starts a new Excel instance through late-bound COM to list the
' sheet names, then shuts down only the Excel process it started. OK runs the validation, stores
' the result in mvarbOk and closes the form only on success, so the caller reads bOk and the
' controls afterwards. Cost-group names are loaded from KostenGrpHead when the form loads.
' AufrufRoutine, set by the caller before showing the form, decides whether typing a name fills in
' that group's stored description and depth.
Imports Qualevia.Allgemein.DB

Public Class frmImport

    ''' <summary>
    ''' Set only by btnOK_Click, so it stays False when the form is closed any other way.
    ''' </summary>
    Public mvarbOk As Boolean = False
    ''' <summary>
    ''' Compared case-insensitively with "StartImportKGOnly" in cobKoName_TextChanged; any other
    ''' value turns that lookup off.
    ''' </summary>
    Public AufrufRoutine As String = ""

    Public ReadOnly Property bOk() As Boolean
        Get
            bOk = mvarbOk
        End Get
    End Property


    Private Sub btnOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFile.Click
        ' When the dialog is cancelled, FileName stays empty, so the textbox is cleared and no
        ' sheet listing is attempted.
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.ShowDialog()
        txtQuellExcelDatei.Text = OpenFileDialog1.FileName
        If txtQuellExcelDatei.Text.Trim <> "" Then
            Try
                Call fill_cobArbeitsblatt(txtQuellExcelDatei.Text)
            Catch ex As Exception
                MsgBox(ModAllgTranNet.Trt("Es ist ein Fehler beim lesen der Datei aufgetreten!"), MsgBoxStyle.Critical, ModAllgTranNet.Trt("Excel-Datei Fehler"))
                btnOpenFile.Focus()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the workbook named in txtQuellExcelDatei and fills cobArbeitsblatt with its sheet
    ''' names in workbook order; the Finally block tears Excel down whether or not the listing
    ''' succeeded.
    ''' </summary>
    Private Sub fill_cobArbeitsblatt(ByVal parExcelFileName As String)

        Dim ExcelApplikation As Object = Nothing
        ' The ids of the EXCEL processes that ran before CreateObject and of those it started.
        Dim fremdeExcelIds() As Integer = Process.GetProcessesByName("EXCEL").Select(Function(p) p.Id).ToArray()
        Dim eigeneExcelIds() As Integer = {}

        Try
            'EXCEL-DATEI IN EXCEL ÖFFNEN
            '###########################

            'excel application erstellen
            ExcelApplikation = CreateObject("Excel.Application")
            ' Subtracting the earlier ids leaves only the process started here. For example,
            ' before {100, 200} and after {100, 200, 350} gives {350}, so the user's own Excel
            ' windows are never killed. If no new id appears, the array is empty and cleanup falls
            ' back to Quit.
            eigeneExcelIds = Process.GetProcessesByName("EXCEL").Select(Function(p) p.Id).Except(fremdeExcelIds).ToArray()

            ' The list is cleared only after Excel has started, so if CreateObject fails the
            ' previous sheet names stay.
            cobArbeitsblatt.Items.Clear()

            Dim Arbeitsmappe As Object = ExcelApplikation.Workbooks.Open(txtQuellExcelDatei.Text)

            For Each Arbeitsblatt In Arbeitsmappe.Worksheets
                cobArbeitsblatt.Items.Add(Arbeitsblatt.Name)
            Next

        Catch ex As Exception
            ' Shown for any failure here, including a workbook that cannot be opened; the combo
            ' box may then be left empty.
            MsgBox(ModAllgTranNet.Trt("Fehler beim erstellen des Excelobjektes"), MsgBoxStyle.Critical, "BPSplitImport->fill_cobArbeitsblatt")

        Finally
            ' The Finally block closes the active workbook, if any, then kills the EXCEL process
            ' that CreateObject started; Quit is reached only when none of them is found.
            If 0 = 0 Then
                If ExcelApplikation IsNot Nothing AndAlso ExcelApplikation.ActiveWorkbook IsNot Nothing Then ExcelApplikation.ActiveWorkbook.Close()
                ' Queried again so that only recorded ids that are still running are considered.
                Dim AllexcelProcesses As Process() = Process.GetProcessesByName("EXCEL").Where(Function(p) eigeneExcelIds.Contains(p.Id)).ToArray()
                If AllexcelProcesses.Length >= 1 Then
                    ' Starts from the first entry and keeps whichever process has a later
                    ' StartTime, so of several the newest one is killed.
                    Dim lastStarttime As Process = AllexcelProcesses(0)
                    For Each excelprocess In AllexcelProcesses
                        If excelprocess.StartTime > lastStarttime.StartTime Then
                            lastStarttime = excelprocess
                        End If
                    Next
                    ' Kill ends the process without Excel's own shutdown.
                    lastStarttime.Kill()
                ElseIf ExcelApplikation IsNot Nothing Then
                    ExcelApplikation.Quit()
                End If
            End If

            ' Releasing the runtime callable wrapper drops this form's COM reference, whichever
            ' way Excel was ended.
            If ExcelApplikation IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(ExcelApplikation) Then Runtime.InteropServices.Marshal.ReleaseComObject(ExcelApplikation)

            ExcelApplikation = Nothing
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        '******************
        '** einstellungen prüfen '*****
        mvarbOk = fields_validation()

        If mvarbOk Then
            ' Closed from ShowDialog the form stays, so the entered values remain readable by the caller.
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' With a source file, it requires a sheet, both column names, either a numeric VAT rate
    ''' (checkbox set) or a VAT column name, and a cost-group name. An existing name passes only if
    ''' its record is VonKunde and the user answers Yes; a new name passes. Without a source file,
    ''' only an existing name is accepted. Every failed check shows a message, focuses the control
    ''' and returns False.
    ''' </summary>
    Private Function fields_validation() As Boolean
        fields_validation = False

        '*** Prüfen ob Quelldatei angegeben ***'
        If txtQuellExcelDatei.Text.Trim <> "" Then
            If cobArbeitsblatt.Text.Trim = "" Then
                MsgBox(ModAllgTranNet.Trt("Wählen Sie erst ein Arbeitsblatt, aus dem importiert werden soll."), MsgBoxStyle.Information, ModAllgTranNet.Trt("Arbeitsblatt fehlt"))
                cobArbeitsblatt.Focus()
                Exit Function
            End If

            If txtSpaltennameNr.Text.Trim = "" Then
                MsgBox(ModAllgTranNet.Trt("Geben Sie erst den Excel-Spaltennamen an, in der sich Kostengruppennummer befindet."), MsgBoxStyle.Information, ModAllgTranNet.Trt("Spaltenangabe Kostengruppennummer fehlt"))
                txtSpaltennameNr.Focus()
                Exit Function
            End If

            If txtSpaltennameBez.Text.Trim = "" Then
                MsgBox(ModAllgTranNet.Trt("Geben Sie erst den Excel-Spaltennamen an, in der sich Kostengruppenbezeichnung befindet."), MsgBoxStyle.Information, ModAllgTranNet.Trt("Spaltenangabe Kostengruppenbezeichnung fehlt"))
                txtSpaltennameBez.Focus()
                Exit Function
            End If

            If chkMWSt.Checked Then
                ' "19" passes; an empty or non-numeric text fails.
                If Not IsNumeric(txtMWSt.Text) Then
                    MsgBox(ModAllgTranNet.Trt("Geben Sie erst einen gültigen MWSt-Satz ein."), MsgBoxStyle.Information, ModAllgTranNet.Trt("MWSt-Satz fehlt"))
                    txtMWSt.Focus()
                    Exit Function
                End If
            Else
                If txtSpaltennameMWSt.Text.Trim = "" Then
                    MsgBox(ModAllgTranNet.Trt("Geben Sie erst den Excel-Spaltennamen an, in der sich der MWst-Satz befindet."), MsgBoxStyle.Information, ModAllgTranNet.Trt("Spaltenangabe MWSt-Satz fehlt"))
                    txtSpaltennameMWSt.Focus()
                    Exit Function
                End If
            End If

            If cobKoName.Text.Trim = "" Then
                MsgBox(ModAllgTranNet.Trt("Geben Sie erst einen Namen für die Kostengruppen an."), MsgBoxStyle.Information, ModAllgTranNet.Trt("Kostengruppenname fehlt"))
                cobKoName.Focus()
                Exit Function
            End If

            '*** Prüfen ob DB noch nicht identischen KoNamen enthält ***'
            Dim AcKoHead As cBaseKostenGrpHead = New cKoKostenGrpHead
            AcKoHead.Name = cobKoName.Text
            If AcKoHead.Exist > 0 Then
                'Prüfen ob bestehender DB-Eintrag vom Kunden kommt
                AcKoHead.Laden()
                If AcKoHead.VonKunde Then
                    'Name allerding von Kunde reserviert -> Trotzdem außschreiben???'
                    If MsgBox(ModAllgTranNet.Trt("Kostengruppe existiert bereits. Soll überschrieben werden?"), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, ModAllgTranNet.Trt("Kostengruppe überschreiben?")) = MsgBoxResult.Yes Then


                        ' Jumps past the checks meant for the case without a source file.
                        GoTo excel_import
                    Else
                        cobKoName.Focus()
                        Exit Function
                    End If
                Else
                    ' A record whose VonKunde is False can never be overwritten from this dialog.
                    MsgBox(ModAllgTranNet.Trt("Dieser Kostengruppenname ist reserviert und kann nicht überschrieben werden. ") + _
                           ModAllgTranNet.Trt("Wählen Sie einen anderen Namen"), MsgBoxStyle.Information, ModAllgTranNet.Trt("Kostengruppenname ist reserviert"))
                    cobKoName.Focus()
                    Exit Function
                End If

            Else
                GoTo excel_import
            End If
        End If


        '*************************
        '**** Nach COmboBox suchen, nicht oder falsch angegebenen Name Abfangen'
        If cobKoName.Text.Trim = "" Then
            MsgBox(ModAllgTranNet.Trt("Geben Sie erst einen Namen für die Kostengruppen an."), MsgBoxStyle.Information, ModAllgTranNet.Trt("Kostengruppenname fehlt"))
            cobKoName.Focus()
            Exit Function
        End If

        ' An Exist result of zero or less means the name is not yet in the database.
        If (New cKoKostenGrpHead With {.Name = cobKoName.Text}).Exist <= 0 Then
            MsgBox(ModAllgTranNet.Trt("Wählen Sie erst eine existierende Kostengruppe."), MsgBoxStyle.Information, ModAllgTranNet.Trt("Kostengruppe fehlt?"))
            cobKoName.Focus()
            Exit Function
        End If

excel_import:

        fields_validation = True

        Return fields_validation

    End Function


    Private Sub fill_cobKoName()
        ' Entries are grouped by VonKunde first, then sorted by name within each group.
        Dim sqlstr As String = "SELECT [Name] FROM [KostenGrpHead] ORDER BY [VonKunde], [Name]"
        Dim Ergebnis = BPDBEngine.SetUpSELECT(New cBaseKostenGrpHead().FullDatabaseName, sqlstr)

        cobKoName.Items.Clear()
        For Each row In Ergebnis
            ' The column is looked up with the key "NAME", so the result rows must answer to that
            ' spelling.
            cobKoName.Items.Add(row("Name".ToUpper))
        Next

    End Sub

    Private Sub frmImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The name list is filled only here, so names added while the form is open do not appear.
        Call fill_cobKoName()

    End Sub

    Private Sub chkMWSt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMWSt.CheckedChanged
        If chkMWSt.Checked = True Then
            ' The column name is cleared so that only the fixed rate is left as the VAT source for
            ' validation and for the caller.
            txtSpaltennameMWSt.Text = ""
            txtSpaltennameMWSt.Enabled = False
            txtMWSt.Enabled = True
        Else
            txtSpaltennameMWSt.Enabled = True
            txtMWSt.Enabled = False
        End If
    End Sub

    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        ' mvarbOk is False here, because a successful OK would already have closed the form.
        Me.Close()
    End Sub

    Private Sub btnExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcel.Click
        Dim filename As String = txtQuellExcelDatei.Text.Trim
        If filename = "" Then
            Exit Sub
        Else
            If FunktionenNET.UexistNet(filename, False, True) Then
                'Excel mit Datei öffnen
                Process.Start(filename)
            End If
        End If
    End Sub

    Private Sub txtQuellExcelDatei_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtQuellExcelDatei.TextChanged
        ' The group box title marks whether the dialog imports from a file or only selects
        ' existing cost-group info.
        If txtQuellExcelDatei.Text.Trim <> "" Then
            GroupBox2.Text = "Kostengruppen Info"
        Else
            GroupBox2.Text = "Kostengruppen Import"
        End If
    End Sub


    Private Sub cobKoName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cobKoName.TextChanged
        If AufrufRoutine.Trim.ToUpper = "StartImportKGOnly".ToUpper Then
            Dim KoName As String = cobKoName.Text

            'Objekt und seine Eigenschaften ausfüllen
            Dim Kogruppehead As New cBaseKostenGrpHead
            Kogruppehead.Name = KoName
            Kogruppehead.Laden()
            ' An ID above zero means a stored record was loaded; otherwise the fields reset to an
            ' empty description and depth 1. Assigning nudStufe.Value outside its Minimum to
            ' Maximum range throws, so StrukTiefe must lie within that range.
            If Kogruppehead.ID > 0 Then
                txtKostengruppenBez.Text = Kogruppehead.Bezeichnung
                nudStufe.Value = Kogruppehead.StrukTiefe
            Else
                txtKostengruppenBez.Text = ""
                nudStufe.Value = 1
            End If
        End If
    End Sub
End Class
