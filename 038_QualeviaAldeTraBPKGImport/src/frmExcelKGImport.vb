' Collects the settings for importing cost groups from an Excel sheet: the source file, the
' worksheet, the columns for number, description and VAT rate, and the target cost group name.
' Picking a file starts Excel through COM only to list the workbook's sheets, then ends the Excel
' instance it started. On OK, fields_validation checks the entries for the mode in use, with or
' without a source file, and bOk becomes True only when they pass. The caller sets AufrufRoutine
' before showing the dialog, which switches on prefilling of cost group details, and reads bOk and
' the controls after it closes.
Imports System.Windows.Forms
Imports Qualevia.Allgemein
Imports Qualevia.AldeTra.Allgemein.BPKoGrpCrea

Public Class frmExcelKGImport
    ''' <summary>
    ''' True only after OK was pressed and validation passed; closing through btnAbbruch or the
    ''' window frame leaves it False.
    ''' </summary>
    Public ReadOnly Property bOk() As Boolean
        Get
            Return mvarbOk
        End Get
    End Property
    Public mvarbOk As Boolean = False
    Public AufrufRoutine As String = "" 'Für die Routine StartImportKGOnly
    Private Sub btnOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFile.Click
        OpenFileDialog1.FileName = ""
        ' The dialog result is ignored; because FileName was cleared first, cancelling empties the
        ' text box and the sheet list is not refilled.
        OpenFileDialog1.ShowDialog()
        txtQuellExcelDatei.Text = OpenFileDialog1.FileName

        If txtQuellExcelDatei.Text.Trim <> "" Then
            Try
                ' Most Excel errors are already caught inside fill_cobArbeitsblatt, so this
                ' handler only sees errors that escape it.
                fill_cobArbeitsblatt(txtQuellExcelDatei.Text)
            Catch ex As Exception
                MsgBox(Trt("Es ist ein Fehler beim lesen der Datei aufgetreten!"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Trt("Excel-Datei Fehler"))
                btnOpenFile.Focus()
            End Try
        End If
    End Sub
    Private Sub fill_cobArbeitsblatt(ByVal parExcelFileName As String)
        Dim oExcelStart As Object = Nothing
        Dim oExcelWorkBook As Object
        Dim EachSheet As Object
        ' The ids of the EXCEL processes that ran before CreateObject and of those it started.
        Dim fremdeExcelIds() As Integer = System.Diagnostics.Process.GetProcessesByName("EXCEL").Select(Function(p) p.Id).ToArray()
        Dim eigeneExcelIds() As Integer = {}

        Try
            oExcelStart = CreateObject("Excel.Application")
            ' If CreateObject throws, this stays empty, and the Finally block kills no process.
            eigeneExcelIds = System.Diagnostics.Process.GetProcessesByName("EXCEL").Select(Function(p) p.Id).Except(fremdeExcelIds).ToArray()
            cobArbeitsblatt.Items.Clear()

            Dim oBooks As Object = oExcelStart.Workbooks
            Dim b As Object = oBooks.Open(txtQuellExcelDatei.Text)

            oExcelWorkBook = b

            ' The list was cleared just above, so a second file replaces the sheet names instead
            ' of appending; items keep workbook order.
            For Each EachSheet In oExcelWorkBook.Worksheets
                cobArbeitsblatt.Items.Add(EachSheet.Name)
            Next
        Catch ex As Exception
            MsgBox(Trt("Fehler beim Erstellen des Excelobjektes"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "BPSplitImport->fill_cobArbeitsblatt")
        Finally
            ' The workbook is closed before the Excel process is ended.
            If oExcelStart IsNot Nothing AndAlso oExcelStart.ActiveWorkbook IsNot Nothing Then oExcelStart.ActiveWorkbook.Close()
            'End Excel

            Dim myProcesses() As System.Diagnostics.Process
            ' Kills the EXCEL process that CreateObject started (of several, the one with the latest
            ' StartTime); Quit is only called when none of them is found.
            myProcesses = System.Diagnostics.Process.GetProcessesByName("EXCEL").Where(Function(p) eigeneExcelIds.Contains(p.Id)).ToArray()

            ' Example: if two own ids are found, one started 1 s and one 3 s after the snapshot,
            ' the loop keeps the later one and only that process is killed.
            If myProcesses.Length >= 1 Then
                Dim hitProcess As System.Diagnostics.Process = myProcesses(0)

                For Each myProcess As System.Diagnostics.Process In myProcesses
                    If myProcess.StartTime > hitProcess.StartTime Then hitProcess = myProcess
                Next

                hitProcess.Kill()
            ElseIf oExcelStart IsNot Nothing Then
                oExcelStart.Quit()
            End If

            ' Preselecting the first sheet lets the sheet check in fields_validation pass without
            ' a manual choice.
            If cobArbeitsblatt.Items.Count > 0 Then
                cobArbeitsblatt.SelectedItem = cobArbeitsblatt.Items(0)
            End If
            ' The COM reference is released even when the process was already killed.
            If oExcelStart IsNot Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oExcelStart) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(oExcelStart)
            oExcelStart = Nothing
        End Try
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Closed from ShowDialog the form stays, so its fields remain readable by the caller; an
        ' invalid entry keeps the dialog open.
        mvarbOk = fields_validation()
        If mvarbOk = True Then Close()
    End Sub
    Private Function fields_validation() As Boolean
        ' Each failed check shows a message, focuses the offending control and leaves through Exit
        ' Function, which returns the function's default value, False.
        Dim bOk As Boolean = False

        ' With a source file all import settings are required; without one, only the name of an
        ' existing cost group is checked (Else branch).
        If txtQuellExcelDatei.Text.Trim <> "" Then
            If cobArbeitsblatt.Text.Trim = "" Then
                MsgBox(Trt("Wählen Sie erst ein Arbeitsblatt, aus dem importiert werden soll."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Trt("Arbeitsblatt fehlt"))
                cobArbeitsblatt.Focus()
                Exit Function
            End If

            If txtSpaltennameNr.Text.Trim = "" Then
                MsgBox(Trt("Geben Sie erst den Excel-Spaltennamen an, in der sich Kostengruppennummer befindet."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Trt("Spaltenangabe Kostengruppennummer fehlt"))
                txtSpaltennameNr.Focus()
                Exit Function
            End If

            If txtSpaltennameBez.Text.Trim = "" Then
                MsgBox(Trt("Geben Sie erst den Excel-Spaltennamen an, in der sich Kostengruppenbezeichnung befindet."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Trt("Spaltenangabe Kostengruppenbezeichnung fehlt"))
                txtSpaltennameBez.Focus()
                Exit Function
            End If

            ' Either a fixed rate or a rate column is needed. IsNumeric accepts "19" but rejects
            ' "" or "abc".
            If chkMWSt.Checked = True Then
                If IsNumeric(txtMWSt.Text) = False Then
                    MsgBox(Trt("Geben Sie erst einen gültigen MWSt-Satz ein."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Trt("MWSt-Satz fehlt"))
                    txtMWSt.Focus()
                    Exit Function
                End If
            Else
                If txtSpaltennameMWSt.Text.Trim = "" Then
                    MsgBox(Trt("Geben Sie erst den Excel-Spaltennamen an, in der sich der MWst-Satz befindet."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Trt("Spaltenangabe MWSt-Satz fehlt"))
                    txtSpaltennameMWSt.Focus()
                    Exit Function
                End If
            End If

            If cobKoName.Text.Trim = "" Then
                MsgBox(Trt("Geben Sie erst einen Namen für die Kostengruppen an."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Trt("Kostengruppenname fehlt"))
                cobKoName.Focus()
                Exit Function
            Else
                ' Gibt es diese KG schon?
                Dim _Kg As cBaseKostenGrpHead = New cKoKostenGrpHead
                ' The combo shows display names, so the stored name is derived before the lookup.
                _Kg.Name = cKoKostenGrpHead.GetNameFromAnzeigeName(cobKoName.Text)

                ' A positive Exist result counts as found; Laden then fills VonKunde for the check
                ' below.
                If _Kg.Exist > 0 Then
                    _Kg.Laden()

                    ' Only groups flagged VonKunde may be overwritten; every other existing name
                    ' is refused as reserved.
                    If _Kg.VonKunde Then
                        ' Any answer other than Yes keeps the dialog open with the focus on the
                        ' name.
                        If MsgBox(Trt("Kostengruppe existiert bereits. Soll überschrieben werden?"), MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, Trt("Kostengruppe überschreiben?")) <> MsgBoxResult.Yes Then
                            cobKoName.Focus()
                            Exit Function
                        End If
                    Else
                        MsgBox(Trt("Dieser Kostengruppenname ist reserviert und kann nicht überschrieben werden. ") &
                               Trt("Wählen Sie einen anderen Namen."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Trt("Kostengruppenname ist reserviert"))
                        cobKoName.Focus()
                        Exit Function
                    End If
                End If
            End If
        Else
            If cobKoName.Text.Trim = "" Then
                MsgBox(Trt("Geben Sie erst einen Namen für die Kostengruppen an."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Trt("Kostengruppenname fehlt"))
                cobKoName.Focus()
                Exit Function
            End If

            ' Without a source file there is nothing to import, so the name must refer to a group
            ' that already exists.
            Dim _Kg As New cKoKostenGrpHead With {.Name = cKoKostenGrpHead.GetNameFromAnzeigeName(cobKoName.Text)}

            If _Kg.Exist <= 0 Then
                MsgBox(Trt("Wählen Sie erst eine existierende Kostengruppe."), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Trt("Kostengruppenname fehlt"))
                cobKoName.Focus()
                Exit Function
            End If
        End If

        bOk = True

        Return bOk
    End Function
    ''' <summary>
    ''' Füllt die Kostengruppen-Combobox mit den Anzeigenamen der vorhandenen Kostengruppen.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub fill_cobKoName()
        ' Sorting by VonKunde first groups names that share the same VonKunde value, each group
        ' alphabetical.
        Dim strSQLSelect As String = "SELECT [Name] FROM [KostenGrpHead] ORDER BY [VonKunde], [Name]"
        Dim oListRes As List(Of Hashtable) = DB.BPDBEngine.SetUpSELECT(New cBaseKostenGrpHead().FullDatabaseName, strSQLSelect)


        cobKoName.Items.Clear()
        For Each _row As Hashtable In oListRes
            ' The result rows are keyed by upper-case column names, hence "NAME".
            Dim strKoName As String = _row("Name".ToUpper).ToString

            strKoName = cKoKostenGrpHead.GetAnzeigeNameFromName(strKoName)
            cobKoName.Items.Add(strKoName)
        Next

        TransForm(Me, Nothing)

        ' The separator controls are visible only when bIstEntwicklungNET returns True.
        lblSeparator.Visible = bIstEntwicklungNET()
        txtSeparator.Visible = bIstEntwicklungNET()

    End Sub
    Private Sub frmImport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts in fixed-rate mode; when this changes the value, chkMWSt_CheckedChanged disables
        ' the rate column field.
        chkMWSt.Checked = True
        fill_cobKoName()
    End Sub
    Private Sub chkMWSt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMWSt.CheckedChanged
        If chkMWSt.Checked = True Then
            ' The column name is cleared and is not restored when the box is unchecked again;
            ' txtMWSt keeps its value in both modes.
            txtSpaltennameMWSt.Text = ""
            txtSpaltennameMWSt.Enabled = False
            txtMWSt.Enabled = True
        Else
            txtSpaltennameMWSt.Enabled = True
            txtMWSt.Enabled = False
        End If
    End Sub
    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        Me.Close()
    End Sub

    Private Sub btnExcel_Click(sender As Object, e As EventArgs) Handles btnExcel.Click
        Dim strExcel As String = txtQuellExcelDatei.Text.Trim

        If strExcel <> "" AndAlso FunktionenNET.UexistNet(strExcel, False, True) Then
            ' Opens the file with its associated program, only when UexistNet returns True.
            System.Diagnostics.Process.Start(strExcel)
        End If
    End Sub

    Private Sub txtQuellExcelDatei_TextChanged(sender As Object, e As EventArgs) Handles txtQuellExcelDatei.TextChanged
        If txtQuellExcelDatei.Text.Trim = "" Then
            ' The caption follows whether a source file is set, matching the two validation modes.
            GroupBox2.Text = "Kostengruppen Import"
        Else
            GroupBox2.Text = "Kostengruppen Info"
        End If
    End Sub

    Private Sub cobKoName_TextChanged(sender As Object, e As EventArgs) Handles cobKoName.TextChanged
        ' Prefilling runs only when the caller set AufrufRoutine to StartImportKGOnly, compared
        ' trimmed and case-insensitively, so " startimportkgonly" matches.
        If AufrufRoutine.Trim.ToUpper = "StartImportKGOnly".ToUpper Then
            Dim strkgName As String = cKoKostenGrpHead.GetNameFromAnzeigeName(cobKoName.Text)
            Dim _Kg As New cBaseKostenGrpHead With {.Name = strkgName}

            _Kg.Laden()

            ' This runs on every text change, so partial names usually find no group and reset the
            ' fields, with depth set back to 1.
            If _Kg.ID > 0 Then
                txtKostengruppenBez.Text = _Kg.Bezeichnung
                nudStufe.Value = _Kg.StrukTiefe
                txtSeparator.Text = _Kg.Separator
            Else
                txtKostengruppenBez.Text = ""
                txtSeparator.Text = ""
                nudStufe.Value = 1
            End If
        End If
    End Sub
End Class
