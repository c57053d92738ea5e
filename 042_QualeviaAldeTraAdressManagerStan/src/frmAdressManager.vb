Imports Qualevia.AldeTra.AdressManager.Common
Imports Qualevia.AldeTra.AdressManager.Components.AdrFilt
Imports Qualevia.AldeTra.AdressManager.Components.KatView
Imports Qualevia.AldeTra.bp_AdrKatWahl
Imports Qualevia.Allgemein.DB
Imports OleDbStandIn

''' <summary>
''' The main window of AdressManager: the filter tree (004) beside the address list, the categories of
''' the selected address (008) and the category chooser (048) from the tool bar.
''' </summary>
Public Class frmAdressManager

    ''' <summary>The address columns of the list; ADR's own names, unique beside SB_ and KAT_ fields.</summary>
    Private Shared ReadOnly ListFields As String() = {"ID", "Suchname", "Name1", "PLZ", "Ort"}

    Private _wantedAddressID As Integer

    Private ReadOnly Property AddressDB As String
        Get
            Return DbPath.GetDbPath(DbPath.DatabaseEnum.DB_ADRESSEN)
        End Get
    End Property

    ''' <summary>The address shown first, once the list is loaded.</summary>
    Public Sub SelectAddress(id As Integer)
        _wantedAddressID = id
        If IsHandleCreated Then ShowAddress(id)
    End Sub

    ''' <summary>The filter tree reads its filters here, so that a database it cannot read stops the start.</summary>
    Public Sub New()
        InitializeComponent()
        KatView1.InterfaceDB = DatabaseWrapper.Instance
        FilterTree1.InterfaceDB = DatabaseWrapper.Instance
        btnUebernehmen.Visible = ApplicationStartup.ModulKennung <> ""
    End Sub

    Private Sub frmAdressManager_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ShowAllAddresses()
        ShowAddress(_wantedAddressID)
    End Sub

    Private Sub ShowAllAddresses()
        lblFilter.Text = ""
        FillList(DatabaseWrapper.Instance.ExecuteSelectSQL(AddressDB, "SELECT " & String.Join(",", ListFields) & " FROM ADR ORDER BY Suchname"))
    End Sub

    Private Sub FillList(rows As List(Of Hashtable))
        Dim table As New DataTable
        For Each field As String In ListFields
            table.Columns.Add(field, If(field = "ID", GetType(Integer), GetType(String)))
        Next
        For Each row As Hashtable In rows
            table.Rows.Add(ListFields.Select(Function(f) If(IsDBNull(row(f.ToUpper)), Nothing, row(f.ToUpper))).ToArray)
        Next
        dgvAdressen.DataSource = table
        dgvAdressen.Columns("ID").Visible = False
        ShowCategories()
    End Sub

    Private Sub ShowAddress(id As Integer)
        For Each row As DataGridViewRow In dgvAdressen.Rows
            If CInt(row.Cells("ID").Value) = id Then
                dgvAdressen.CurrentCell = row.Cells("Suchname")
                Exit For
            End If
        Next
        ShowCategories()
    End Sub

    Private ReadOnly Property SelectedAddressID As Integer
        Get
            If dgvAdressen.CurrentRow Is Nothing Then Return 0
            Return CInt(dgvAdressen.CurrentRow.Cells("ID").Value)
        End Get
    End Property

    Private Sub ShowCategories()
        If KatView1.InterfaceDB IsNot Nothing Then KatView1.AddressID = SelectedAddressID
    End Sub

    Private Sub dgvAdressen_SelectionChanged(sender As Object, e As EventArgs) Handles dgvAdressen.SelectionChanged
        ShowCategories()
    End Sub

#Region "Choice for the caller"
    Private Sub dgvAdressen_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvAdressen.CellDoubleClick
        If e.RowIndex >= 0 Then TakeAddresses()
    End Sub

    Private Sub btnUebernehmen_Click(sender As Object, e As EventArgs) Handles btnUebernehmen.Click
        TakeAddresses()
    End Sub

    ''' <summary>
    ''' Started by a program with a module id (the text editor gives its document's GUID), the window
    ''' hands the selected addresses (a serial letter takes several) back to it through the post: to
    ''' bp_AddressWrapper, with the module id as source, the address database as tag and the IDs
    ''' separated by Chr(158).
    ''' </summary>
    Private Sub TakeAddresses()
        If ApplicationStartup.ModulKennung = "" Then Exit Sub
        Dim ids As String = String.Join(Chr(158), dgvAdressen.SelectedRows.Cast(Of DataGridViewRow).OrderBy(Function(r) r.Index).Select(Function(r) r.Cells("ID").Value))
        If ids = "" Then Exit Sub
        Dim post As bp_Runtime.bp_Post = New bp_Runtime.bp_Post
        post.PostSend(bp_Runtime.enumPOST_SenderType.ClassPost, "ADRESSEN", 0, bp_Runtime.enumPOST_ReceiverType.Client, "bp_AddressWrapper", 0,
                      bp_Runtime.enumPOST_MessageType.Request, 0, False, ApplicationStartup.ModulKennung, ids, AddressDB, bp_Runtime.enumCLIP_StorageArea.Status, False, False)
    End Sub
#End Region

#Region "Filter tree"
    Private Sub FilterTree1_FilterApply(sender As Object, e As FilterEventArgs) Handles FilterTree1.FilterApply
        If e.AppliedFilter Is Nothing Then Exit Sub
        FillList(DatabaseWrapper.Instance.ExecuteSelectSQL(AddressDB, e.AppliedFilter.CreateSelectSQL(ListFields)))
        lblFilter.Text = Trt("Filter") & ": " & e.AppliedFilter.Name
    End Sub

    Private Sub FilterTree1_DeactivateFilter(sDum As String) Handles FilterTree1.DeactivateFilter
        ShowAllAddresses()
    End Sub

    ''' <summary>
    ''' A search word filters the addresses whose note (Hinweis) holds it. Without one ("add" in the
    ''' menu) the user is asked for a word, which is kept under the tree's root Suchwort.
    ''' </summary>
    Private Sub FilterTree1_FilterApplyLangtext(SuchWort As String) Handles FilterTree1.FilterApplyLangtext
        If SuchWort = "" Then
            SuchWort = InputBox(Trt("Suchwort"), Trt("Filtern im Langtext")).Trim
            If SuchWort = "" Then Exit Sub
            Dim root As List(Of Hashtable) = DatabaseWrapper.Instance.ExecuteSelectSQL(AddressDB, "SELECT [ID] FROM [Tree_Filter] WHERE [Key]='Suchwort'")
            If root.Count = 0 Then Exit Sub
            Execute("INSERT INTO [Tree_Filter] ([ParentID],[Key],[Text],[Tag]) VALUES (?,?,?,?)", CInt(root(0)("ID")), "tFilter_" & SuchWort, SuchWort, "")
            FilterTree1.LangText_Filter_Update("tFilter_" & SuchWort)
        End If
        FillList(Query("SELECT " & String.Join(",", ListFields) & " FROM ADR WHERE Hinweis LIKE ? ORDER BY Suchname", "%" & SuchWort & "%"))
        lblFilter.Text = Trt("Filtern im Langtext") & ": " & SuchWort
    End Sub

    ''' <summary>A statement with "?" values on the address database.</summary>
    Private Function Query(sql As String, ParamArray values() As Object) As List(Of Hashtable)
        Dim rows As New List(Of Hashtable)
        Dim vid As Integer
        Using connection As OleDbConnection = BPDBEngine.getConnection(AddressDB, vid), command As New OleDbCommand(sql, connection)
            For Each value As Object In values
                command.Parameters.Add(New OleDbParameter With {.Value = value})
            Next
            connection.Open()
            Using reader As OleDbDataReader = command.ExecuteReader()
                While reader.Read()
                    Dim row As New Hashtable
                    For i As Integer = 0 To reader.FieldCount - 1
                        row(reader.GetName(i).ToUpper) = reader(i)
                    Next
                    rows.Add(row)
                End While
            End Using
        End Using
        Return rows
    End Function

    Private Sub Execute(sql As String, ParamArray values() As Object)
        Dim vid As Integer
        Using connection As OleDbConnection = BPDBEngine.getConnection(AddressDB, vid), command As New OleDbCommand(sql, connection)
            For Each value As Object In values
                command.Parameters.Add(New OleDbParameter With {.Value = value})
            Next
            connection.Open()
            command.ExecuteNonQuery()
        End Using
    End Sub
#End Region

#Region "Categories"
    Private Sub KatView1_SavedNewCategory(HauptKat As String, UnterKat As String) Handles KatView1.SavedNewCategory
        FilterTree1.KAT_Filter_Update()
    End Sub

    ''' <summary>
    ''' The chooser keeps the catalogue (AdrVorgabe); the category chosen with OK is given to the
    ''' selected address. Deleting with address links changes the addresses' categories too.
    ''' </summary>
    Private Sub btnKategorien_Click(sender As Object, e As EventArgs) Handles btnKategorien.Click
        Dim chooser As New clsKatTree With {.IN_FulldatabaseName = AddressDB, .MitLBs = True}
        Dim id As Integer = SelectedAddressID
        If chooser.Show() AndAlso id > 0 AndAlso chooser.Hauptkategorie <> "" Then
            If chooser.Unterkategorie <> "" Then
                If Not cDbLogic.dbLogic.UnterKatExistiertForAdrID(id, chooser.Hauptkategorie, chooser.Unterkategorie) Then
                    cDbLogic.dbLogic.SetUnterKatForAdrID(id, chooser.Hauptkategorie, chooser.Unterkategorie)
                End If
            ElseIf Not cDbLogic.dbLogic.HauptKatExistiertForAdrID(id, chooser.Hauptkategorie) Then
                cDbLogic.dbLogic.SetHauptKatForAdrID(id, chooser.Hauptkategorie)
            End If
        End If
        ShowCategories()
        FilterTree1.KAT_Filter_Update()
    End Sub
#End Region

End Class
