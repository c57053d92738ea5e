' Hosts a spreadsheet-style calculation grid (_Flex) in a ribbon window and mirrors the current
' cell in the formula bar: its formula or value in the text box, and its named range or address in
' the combo. All ribbon clicks pass through HandleItemEvent, which dispatches by item ID to
' export, load, search, colouring and edit-mode actions. While DoUpdateRibbon rewrites ribbon
' state, the _UpdateGUI flag makes that dispatch ignore clicks. A committed edit sets the cell
' user data dirty for the edited row and for rows whose row user data carries certain markers. The
' Shown handler must run before searching or selection tracking works, and the window bounds are
' restored on Load and saved on FormClosing.
Imports System
Imports c1win=C1.Win
Imports c1glob = C1.Win.C1Ribbon
Imports System.Windows.Forms

Imports C1.C1Excel
Imports C1.Win.C1FlexGrid

Imports bp_FlexCalcGrid
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.DB
Imports Qualevia.Allgemein.Base

Partial Friend Class frmMain
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Set only by the constructors; export, colouring and Excel launch read its members, so they
    ''' need the instance built from a clsEPSCalc.
    ''' </summary>
    Private _EPSCalcParam As clsEPSCalcParam

    ''' <summary>
    ''' Created in the Shown handler; quick search and both search buttons use it, so they rely on
    ''' Shown having run.
    ''' </summary>
    Private _Searcher As clsSearcher

    Private _disposed As Boolean = False

    ''' <summary>
    ''' Set by ChangeEdit and cleared by AfterEdit, so dirty marking runs only when the editor text
    ''' actually changed, not when an edit is just opened and closed.
    ''' </summary>
    Dim _EditChanged As Boolean = False

    ''' <summary>
    ''' True only inside DoUpdateRibbon; any ribbon click raised while it holds is ignored by
    ''' HandleItemEvent.
    ''' </summary>
    Dim _UpdateGUI As Boolean = False

    Public ReadOnly Property Flex As FlexCalcGrid
        Get
            Return _Flex
        End Get
    End Property

    Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        _EPSCalcParam = Nothing
    End Sub

    ''' <summary>
    ''' Keeps only the parameter object of the caller, not the caller itself.
    ''' </summary>
    Sub New(ByVal ASender As clsEPSCalc)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        _EPSCalcParam = ASender.EPSCalcParam
    End Sub

    ''' <summary>
    ''' Wiring happens here rather than in Load, so selection tracking, the range list and the
    ''' searcher all start only once the form is visible.
    ''' </summary>
    Private Sub frmMain_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        AddHandler _Flex.SelChange, AddressOf _Flex_SelChange
        FillComboNamedRanges(_Flex.XLBook.NamedRanges)

        _Searcher = New clsSearcher(_Flex)
    End Sub

    ''' <summary>
    ''' Items are the XLNamedRange objects themselves, and the Formatting handler supplies their
    ''' text. An empty collection leaves the combo empty with no selection.
    ''' </summary>
    Private Sub FillComboNamedRanges(ANamedRangeCollection As XLNamedRangeCollection)
        Me.C1ComboBoxRanges.Items.Clear()
        For Each item As XLNamedRange In ANamedRangeCollection
            Me.C1ComboBoxRanges.Items.Add(item)
        Next
        If Me.C1ComboBoxRanges.Items.Count > 0 Then
            Me.C1ComboBoxRanges.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The combo shows either a range object or a plain address string written by ShowCellContent,
    ''' so both cases are turned into text here.
    ''' </summary>
    Private Sub C1ComboBoxRanges_Formatting(sender As Object, e As C1.Win.C1Input.FormatEventArgs) Handles C1ComboBoxRanges.Formatting
        Dim tmp As XLNamedRange
        tmp = TryCast(e.Value, XLNamedRange)
        If Not IsNothing(tmp) Then
            e.Text = tmp.Name
        Else
            e.Text = CType(e.Value, String)
        End If
    End Sub

    Private Sub _Flex_SelChange(sender As Object, e As System.EventArgs)
        ShowCellContent()
    End Sub

    ''' <summary>
    ''' With no current cell (row or col of -1), the text box is cleared and the combo text receives
    ''' Nothing.
    ''' </summary>
    Private Sub ShowCellContent()
        Dim sAdresse As String = Nothing
        Dim sFormula As String = String.Empty
        Dim Rng As XLNamedRange = Nothing
        Dim CS As CellStyle = Nothing

        Dim row As Integer = _Flex.Row
        Dim col As Integer = _Flex.Col
        If (row > -1 AndAlso col > -1) Then
            sFormula = _Flex.Formula(row, col)
            ' Cells without a formula fall back to their stored value converted by CType, so a
            ' numeric cell shows its number as text.
            If (String.IsNullOrEmpty(sFormula)) Then
                If (Not IsNothing(_Flex(row, col))) Then
                    sFormula = CType(_Flex(row, col), String)
                End If
            End If

            sAdresse = _Flex.GetAddress(row, col)
            ' Unlike the neighbouring calls, this lookup is given row and column shifted by one,
            ' so grid cell (0,0) is queried as (1,1).
            Rng = _Flex.GetNamedRange(row + 1, col + 1)
            CS = _Flex.GetCellStyle(row, col)
        End If

        'Show address and formula
        Try
            Dim msg As String = If(Not IsNothing(CS), CS.Name, String.Empty)

            Me.C1TextBoxCellValue.Text = sFormula
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        If (Not IsNothing(Rng)) Then
            ' Clearing first makes the assignment register as a change even when Rng is already
            ' the selected item.
            Me.C1ComboBoxRanges.SelectedItem = Nothing
            Me.C1ComboBoxRanges.SelectedItem = Rng
        Else
            Me.C1ComboBoxRanges.Text = sAdresse
        End If
    End Sub

    Private Sub frmMain_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        LoadSetting_FRMStartLocationSize()
    End Sub

    ''' <summary>
    ''' The key is the first module name of the assembly plus the form type name, and SaveSetting
    ''' uses the same pair. The stored string is applied to the form as its start location and size.
    ''' </summary>
    Private Sub LoadSetting_FRMStartLocationSize()
        Dim WP As String
        Dim sModulname As String = Me.GetType.Assembly.GetModules()(0).Name
        Dim sFenster As String = Me.GetType.Name

        WP = ModBpIniNET.Bechwin_Eintrag(sModulname, sFenster, "")
        Call ModBpIniNET.LoadSettingStringToForm(Me, WP)
    End Sub

    Private Sub SaveSetting_FRMStartLocationSize()
        ' A minimized window is not saved, so the next start does not reuse minimized bounds.
        If Me.WindowState <> FormWindowState.Minimized Then
            Dim WP As String = ModBpIniNET.BuildSettingsStringOfForm(Me)
            Dim sModulname As String = Me.GetType.Assembly.GetModules()(0).Name
            Dim sFenster As String = Me.GetType.Name
            ModBpIniNET.Bechwin_Schreiben(sModulname, sFenster, WP)
        End If
    End Sub

    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting_FRMStartLocationSize()
    End Sub

    Private Sub CleanUp()
        _EPSCalcParam = Nothing
        _Searcher = Nothing
        _Flex = Nothing
    End Sub

    Private Sub C1TextBoxCellValue_Leave(sender As Object, e As System.EventArgs) Handles C1TextBoxCellValue.Leave

    End Sub

    Private Sub _Flex_ChangeEdit(sender As Object, e As System.EventArgs) Handles _Flex.ChangeEdit
        _EditChanged = True
    End Sub

    Private Sub _Flex_BeforeEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _Flex.BeforeEdit
        ' Locked cells cancel the edit before the editor opens, so switching on edit mode never
        ' unlocks them.
        e.Cancel = _Flex.CellLocked(e.Row, e.Col)
    End Sub

    Private Sub RibbonButtonInfoEPSCalc_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonInfoEPSCalc.Click
        ' The file version is read from the exe named after the assembly in the application
        ' folder, while the assembly version is built from its four parts.
        Dim info As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".exe")
        Dim sFileversion As String = "{0}"
        sFileversion = String.Format(sFileversion, info.FileVersion)

        Dim sAssemblyversion As String = "{0}.{1}.{2}.{3}"
        sAssemblyversion = String.Format(sAssemblyversion, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)

        Dim AvaVersion As String = ModBpIniNET.Bechwin_Eintrag("Programm Version", "Version", "")

        Dim aAssemblies As String = ""
        For Each oAssembly As System.Reflection.Assembly In My.Application.Info.LoadedAssemblies
            Dim Fileversion As String = ""
            Try
                ' Assemblies without an AssemblyFileVersionAttribute fail at index (0), which is
                ' caught and leaves the version empty.
                Fileversion = CType(oAssembly.GetCustomAttributes(GetType(System.Reflection.AssemblyFileVersionAttribute), False)(0), System.Reflection.AssemblyFileVersionAttribute).[Version]
            Catch ex As Exception
                Fileversion = ""
            End Try
            aAssemblies = aAssemblies & oAssembly.FullName & IIf(oAssembly.GlobalAssemblyCache, " aus GAC", "").ToString() & " Fileversion: " & Fileversion & vbCrLf
        Next

        MsgBox("Qualevia Preisspiegel" & vbCrLf _
               & Trt("Dateiversion") & ": " & sFileversion & vbCrLf _
               & Trt("Assemblyversion") & ": " & sAssemblyversion & vbCrLf _
               & Trt("QUALEVIA AVA - Version") & ": " & AvaVersion & vbCrLf _
               & vbCrLf _
               & Trt("Geladene Assemblies") & ": " & vbCrLf & aAssemblies _
               , MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Trt("Info zum Preisspiegel (EPSCalcStarter)"))
    End Sub

    ''' <summary>
    ''' The typed text becomes the template before searching. On a hit, the box takes the searcher's
    ''' template back and the ribbon refresh enables search-again.
    ''' </summary>
    Private Sub RibbonQuickSearch_ChangeCommitted(sender As Object, e As EventArgs) Handles RibbonQuickSearch.ChangeCommitted
        _Searcher.Options.Template = RibbonQuickSearch.Text
        If (_Searcher.Search(RibbonQuickSearch.Text)) Then
            RibbonQuickSearch.Text = _Searcher.Options.Template
            DoUpdateRibbon()
        End If
    End Sub

    Private Sub _Flex_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _Flex.AfterEdit
        If (_EditChanged) Then
            _EditChanged = False

            AfterEditCell(e.Row, e.Col)
        End If
    End Sub

    ''' <summary>
    ''' Example: editing row 5 while rows 10 and 20 carry "ZU:" marks rows 5, 10 and 20. A row
    ''' matching several markers is simply marked again.
    ''' </summary>
    Private Sub AfterEditCell(ARow As Integer, ACol As Integer)
        'Alle Zellen der Zeile setzen
        SetCellsDirtyForRow(ARow)

        'Alle Zellen von Summen setzen
        Dim aRows As List(Of Integer) = GetRows("ZU:")
        For Each iRow As Integer In aRows
            SetCellsDirtyForRow(iRow)
        Next

        'Alle Zellen einer problematischen Hierarchie setzen
        aRows = GetRows("H|")
        For Each iRow As Integer In aRows
            SetCellsDirtyForRow(iRow)
        Next

        'Alle Zellen eines EPs setzen
        aRows = GetRows("E|")
        For Each iRow As Integer In aRows
            SetCellsDirtyForRow(iRow)
        Next
    End Sub

    ''' <summary>
    ''' Only cells whose user data is a clsCellUserData get flagged; column 0 is included.
    ''' </summary>
    Private Sub SetCellsDirtyForRow(ARow As Integer)
        For iCol As Integer = 0 To _Flex.Cols.Count - 1
            Dim objCellUserData As clsCellUserData = TryCast(_Flex.GetUserData(ARow, iCol), clsCellUserData)
            If (Not IsNothing(objCellUserData)) Then
                objCellUserData.Dirty = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Scans from row 1, so row 0 is never returned. InStr is 1-based, so a result above 0 means
    ''' AType occurs anywhere in DInfo. A row whose UserData is not a clsDText makes CType throw.
    ''' </summary>
    Private Function GetRows(AType As String) As List(Of Integer)
        Dim res As New List(Of Integer)

        'Alle Zeilen suchen
        For iRow As Integer = 1 To _Flex.Rows.Count - 1
            Dim objDText As clsDText = CType(_Flex.Rows(iRow).UserData, clsDText)

            If (Not IsNothing(objDText)) Then
                If (InStr(objDText.DInfo, AType) > 0) Then
                    res.Add(iRow)
                End If
            End If
        Next

        Return res
    End Function

    ''' <summary>
    ''' A DefaultAction on an item that is not a RibbonItem returns focus to the grid. Exceptions
    ''' thrown by any dispatched action end up in a message box.
    ''' </summary>
    Private Sub HandleItemEvent(ByVal sender As Object, ByVal e As c1glob.RibbonEventArgs) Handles C1Ribbon1.RibbonEvent
        If TypeOf e.Item Is c1glob.RibbonItem Then
            If Not _UpdateGUI Then
                If e.EventType = c1glob.RibbonEventType.Click Then
                    Try
                        Dim itm As c1glob.RibbonItem = CType(e.Item, c1glob.RibbonItem)
                        Select Case itm.ID
                            Case RibbonExit.Name, RibbonFileMenuExit.Name
                                Me.Close()
                            Case RibbonExportExcelAs.Name, RibbonFileMenuExportExcelAs.Name
                                ExportAs()
                            ' The refresh after the toggle makes the check box and formula bar
                            ' controls follow the new read-only state.
                            Case RibbonCheckEdit.Name
                                ToggleEditModus()
                                DoUpdateRibbon()
                            Case RibbonButtonBackgroundCheapest.Name
                                SetBackgroundColorCheapestPrice()
                            Case RibbonButtonBackgroundHighest.Name
                                SetBackgroundColorHighestPrice()
                            Case RibbonButtonBackgroundBkdn.Name
                                SetBackgroundColorBkdn()
                            Case RibbonButtonTableProps.Name
                                EditGridProperties()
                            Case RibbonButtonCaptions.Name
                                EditGridColumnProperties()
                            Case RibbonFileMenuOpen.Name
                                OpenFile()
                            Case RibbonSearch.Name
                                SearchItem()
                            Case RibbonSearchAgain.Name
                                SearchItemAgain()
                        End Select
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try
                End If
            End If
        ElseIf e.EventType = c1glob.RibbonEventType.DefaultAction Then
            If Not IsNothing(_Flex) Then
                _Flex.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The dialog starts in the folder of the default file name, or in the common application data
    ''' path when that name is empty. Filter index 1 writes OpenXml and index 2 writes Biff8, both
    ''' with the sheet lock flag from the parameters.
    ''' </summary>
    Sub ExportAs()
        Dim saveDialog As New SaveFileDialog()
        saveDialog.Filter = "Excel Files (*.xlsx)|*.xlsx|Excel Files (*.xls)|*.xls"

        Try
            saveDialog.FileName = _EPSCalcParam.DefaultFileName
            saveDialog.InitialDirectory = If(_EPSCalcParam.DefaultFileName <> String.Empty, System.IO.Path.GetDirectoryName(_EPSCalcParam.DefaultFileName), Application.CommonAppDataPath)

            If clsDialogState.STAShowDialog(saveDialog) = DialogResult.OK Then
                Select Case saveDialog.FilterIndex
                    Case 1
                        _Flex.SaveToExcel(saveDialog.FileName, FileFormat.OpenXml, _EPSCalcParam.bLockExcelSheet)
                    Case 2
                        _Flex.SaveToExcel(saveDialog.FileName, FileFormat.Biff8, _EPSCalcParam.bLockExcelSheet)
                    Case 3
                        _Flex.SaveToExcel(saveDialog.FileName, FileFormat.Csv, _EPSCalcParam.bLockExcelSheet)
                    Case Else
                        MessageBox.Show("bad format")
                End Select

                ' Called once the dialog returns OK, after the format switch; it first checks that
                ' the file exists.
                DoOpenFileWithExcel(saveDialog.FileName)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub ToggleEditModus()
        ' The wrapper is built fresh on each call and reads and writes the grid's read-only state
        ' directly.
        Dim iFlexProps As New clsFlexCalcGridProps(_Flex)

        iFlexProps.ReadOnly = Not iFlexProps.ReadOnly
    End Sub

    Sub DoUpdateRibbon()
        ' The flag is reset in Finally, so an exception cannot leave ribbon clicks suppressed.
        _UpdateGUI = True

        Try
            Dim iFlexProps As New clsFlexCalcGridProps(_Flex)

            RibbonCheckEdit.Checked = Not iFlexProps.ReadOnly

            C1ComboBoxRanges.Enabled = Not iFlexProps.ReadOnly
            C1TextBoxCellValue.Enabled = Not iFlexProps.ReadOnly
            C1LabelFormulas.Enabled = Not iFlexProps.ReadOnly

            ' Search-again is enabled only while the quick-search box holds text.
            RibbonSearchAgain.Enabled = (RibbonQuickSearch.Text <> String.Empty)

        Finally
            _UpdateGUI = False
        End Try
    End Sub

    Private Sub SetBackgroundColorCheapestPrice()
        SetBackgroundColor("*CheapPrice*", _EPSCalcParam.lColorBill)

    End Sub

    Private Sub SetBackgroundColorHighestPrice()
        SetBackgroundColor("*HighPrice*", _EPSCalcParam.lColorTeu)
    End Sub

    Private Sub SetBackgroundColorBkdn()
        SetBackgroundColor("*Bkdn*", _EPSCalcParam.lColorHier)
    End Sub

    ''' <summary>
    ''' AColor is ByRef, so the chosen colour is written back into the parameter member passed by
    ''' the caller. Colours are kept in OLE form and converted both ways. Every grid style whose
    ''' name matches the Like pattern is recoloured; for example, "*CheapPrice*" matches any style
    ''' name containing CheapPrice.
    ''' </summary>
    Private Sub SetBackgroundColor(APattern As String, ByRef AColor As Long)
        ColorDialog1.Color = System.Drawing.ColorTranslator.FromOle(CInt(AColor))
        If ColorDialog1.ShowDialog = DialogResult.OK Then
            AColor = System.Drawing.ColorTranslator.ToOle(ColorDialog1.Color)

            Dim lst As IEnumerable(Of CellStyle) = _Flex.Styles.Cast(Of CellStyle)()
            Try
                For Each Style In lst.Where(Function(Item) Item.Name Like _
                                                APattern)
                    Style.BackColor = ColorDialog1.Color
                Next

                ' Invalidate plus DoEvents repaints the grid at once with the new style colours.
                _Flex.Invalidate()
                Application.DoEvents()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    Private Sub EditGridProperties()
        _Flex.SolteVikshowCONFIGdialog()
    End Sub

    Private Sub EditGridColumnProperties()
        MessageBox.Show("EditGridColumnProperties")
    End Sub

    Private Sub OpenFile()
        Dim NewFileDlg As New OpenFileDialog

        NewFileDlg.Filter = "Excel Files (*.xlsx)|*.xlsx|Excel Files (*.xls)|*.xls|CSV Files (*.csv)|*.csv"
        ' Every filter index from 1 to 3 loads the file the same way, and the combo is refilled
        ' from the new workbook. ShowCellContent runs even when loading threw.
        If clsDialogState.STAShowDialog(NewFileDlg) = Windows.Forms.DialogResult.OK Then
            Try
                Select Case NewFileDlg.FilterIndex
                    Case 1, 2, 3
                        _Flex.LoadFromExcel(NewFileDlg.FileName)
                        FillComboNamedRanges(_Flex.XLBook.NamedRanges)

                    Case Else
                        MessageBox.Show("ELSE")
                End Select
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

            ShowCellContent()
        End If
    End Sub

    Private Sub SearchItem()
        ' An empty search text is passed here. On success, the quick-search box takes the
        ' searcher's template and the ribbon is refreshed.
        If (_Searcher.Search("")) Then
            RibbonQuickSearch.Text = _Searcher.Options.Template
            DoUpdateRibbon()
        End If
    End Sub

    Private Sub SearchItemAgain()
        If (_Searcher.SearchAgain()) Then
            DoUpdateRibbon()
        End If
    End Sub

    ''' <summary>
    ''' When bDontShowGrid is True, the file is opened without asking; otherwise the user is asked
    ''' first. Process.Start on the path opens it with the application associated with its
    ''' extension.
    ''' </summary>
    Private Sub DoOpenFileWithExcel(AFilename As String)
        If System.IO.File.Exists(AFilename) Then
            Dim bOpenGrid As Boolean = _EPSCalcParam.bDontShowGrid

            If Not bOpenGrid Then
                bOpenGrid = MessageBox.Show(Trt("Möchten Sie, dass Excel mit der eben erzeugten Datei gestartet wird?"), Trt("Excel starten?"), MessageBoxButtons.YesNo) = DialogResult.Yes
            End If
            If bOpenGrid Then
                Process.Start(AFilename)
            End If
        End If
    End Sub

End Class
