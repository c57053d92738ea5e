' Modal dialog that lists the server's projects of type P in a grid and returns the number of the
' one the user picks. DoDlgProjects creates and shows it, and the Shown event fills the grid,
' storing each row's project data in the row's UserData. After OK the selected row's data supplies
' the project number. The window's position and size are restored on Load and stored on closing.
Imports Qualevia.Allgemein.Base
Imports bp_BimDataServer


Public Class dlgProjects

    Public Sub New(ByVal ASender As Object, ByVal AType As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        _Type = AType
        ' The sender is kept as clsBimDataServerUI, whose BimAppl gives LoadData access to the
        ' project manager.
        _Sender = ASender

    End Sub

    Public Shared Function DoDlgProjects(ByVal ASender As Object, ByVal AType As String, ByRef AValue As String) As Boolean

        ' The Using block disposes the dialog only after its grid selection has been read; AValue
        ' is assigned only when True is returned.
        Using L_Dlg As New dlgProjects(ASender, AType)

        If L_Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Row 0 is the grid's header row, so a selection must be 1 or higher. Cancel, closing
            ' the window or an empty list return False.
            If L_Dlg.C1FgProjects.RowSel > 0 Then
                Dim L_Row As C1.Win.C1FlexGrid.Row = L_Dlg.C1FgProjects.Rows(L_Dlg.C1FgProjects.RowSel)
                Dim L_ProjectData As SrvProjectData = L_Row.UserData
                AValue = L_ProjectData.Project.PjNr
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
        End Using

    End Function

    Private _Type As String
    Private _Sender As clsBimDataServerUI

    Private Sub C1BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C1BtnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub C1BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C1BtnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub dlgProjects_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting_DlgStartLocationSize()
    End Sub

    Private Sub dlgProjects_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadSetting_DlgStartLocationSize()
    End Sub

    ''' <summary>
    ''' Loading on Shown lets the dialog appear before the project query runs.
    ''' </summary>
    Private Sub dlgProjects_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        LoadData()
    End Sub

    Private Sub LoadData()

        Dim L_DataSet As SrvDataSet = Nothing
        Dim L_DataProxy As SrvDataProxy = Nothing
        Dim L_Data As SrvProjectData = Nothing

        If _Sender.BimAppl.ProjectManager.GetProjects((New SrvDataFilter).CreatePjTypFilter("P"), L_DataSet) = 0 Then
            ' Resetting to one row leaves only the header and clears rows from any earlier load.
            ' If the query fails the grid is left as it was.
            Me.C1FgProjects.Rows.Count = 1

            L_DataProxy = L_DataSet.First
            ' The set is walked with First and Next until a proxy is Nothing; empty proxies are
            ' skipped without adding a row.
            Do Until IsNothing(L_DataProxy)
                If Not L_DataProxy.Empty Then
                    L_Data = L_DataProxy.Data
                    Me.C1FgProjects.Rows.Count += 1
                    Me.C1FgProjects(Me.C1FgProjects.Rows.Count - 1, 1) = L_Data.Project.PjNr
                    Me.C1FgProjects(Me.C1FgProjects.Rows.Count - 1, 2) = L_Data.Project.PjBez
                    Me.C1FgProjects(Me.C1FgProjects.Rows.Count - 1, 3) = L_Data.Project.Projektdirectory
                    ' Keeping the whole project data on the row lets DoDlgProjects read the
                    ' project number from the selected row without another query.
                    Me.C1FgProjects.Rows(Me.C1FgProjects.Rows.Count - 1).UserData = L_Data
                End If
                L_DataProxy = L_DataSet.Next
            Loop

            ' Preselects the first project so OK works at once.
            If Me.C1FgProjects.Rows.Count > 1 Then
                Me.C1FgProjects.RowSel = 1
                Me.C1FgProjects.Focus()
            End If
        End If
    End Sub

#Region "Bearbeitungmenüs etc..."

    Private Sub LoadSetting_DlgStartLocationSize()
        Dim L_Value As String
        ' The stored string, empty by default, is applied to the form's position and size.
        L_Value = ModBpIniNET.Calletra_Eintrag("bp_BimDataServerUI", "dlgProjects", "")
        ModBpIniNET.LoadSettingStringToForm(Me, L_Value)
    End Sub

    Private Sub SaveSetting_DlgStartLocationSize()
        ' A minimized window's bounds are not stored, so the next open uses the last normal
        ' position and size.
        If Not Me.WindowState = FormWindowState.Minimized Then
            Dim L_Value As String
            L_Value = ModBpIniNET.BuildSettingsStringOfForm(Me)
            ModBpIniNET.Calletra_Schreiben("bp_BimDataServerUI", "dlgProjects", L_Value)
        End If
    End Sub

#End Region


End Class
