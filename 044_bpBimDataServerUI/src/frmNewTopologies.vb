Imports bp_BimDataServer

''' <summary>
''' Lets the user pick the topology elements (localities) of the current BIM project whose quantities
''' a position takes, and the variable that gives the quantity: one of the variables of the checked
''' elements whose unit is the position's unit (PosQu; all variables when it is empty). The form is
''' kept between calls; it reads the topologies again when it is shown while DataValid is False.
''' </summary>
Public Class frmNewTopologies
    Inherits Form

    Private ReadOnly _Sender As clsBimDataServerUI
    Private ReadOnly _Topologies As New List(Of SrvTopologyData)

    Friend WithEvents LvTopologies As New ListView With {.Name = "LvTopologies", .Dock = DockStyle.Fill, .View = View.Details, .CheckBoxes = True, .FullRowSelect = True, .HideSelection = False}
    Friend WithEvents CboVarName As New ComboBox With {.Name = "CboVarName", .Location = New Drawing.Point(70, 12), .Width = 260}
    Friend WithEvents BtnOK As New Button With {.Name = "BtnOK", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Drawing.Point(350, 10)}
    Friend WithEvents BtnCancel As New Button With {.Name = "BtnCancel", .Text = "Abbruch", .DialogResult = DialogResult.Cancel, .Location = New Drawing.Point(435, 10)}

    Public Property PosQu As String = ""
    Public Property VarName As String = ""
    Public Property CadPort As Integer
    Public Property DataValid As Boolean

    Public Sub New(ByVal ASender As clsBimDataServerUI)
        _Sender = ASender

        Text = "Topologien"
        Size = New Drawing.Size(640, 480)
        StartPosition = FormStartPosition.CenterParent
        AcceptButton = BtnOK
        CancelButton = BtnCancel
        LvTopologies.Columns.Add("Code", 150)
        LvTopologies.Columns.Add("Bezeichnung", 420)
        Dim lBottom As New Panel With {.Dock = DockStyle.Bottom, .Height = 45}
        lBottom.Controls.AddRange({New Label With {.Text = "Variable", .Location = New Drawing.Point(10, 15), .AutoSize = True}, CboVarName, BtnOK, BtnCancel})
        Controls.Add(LvTopologies)
        Controls.Add(lBottom)
    End Sub

    ''' <summary>
    ''' The topology ids of the checked elements, separated by ";".
    ''' </summary>
    Public ReadOnly Property SelectedTopologyIs As String
        Get
            Return String.Join(";", LvTopologies.CheckedItems.Cast(Of ListViewItem).Select(Function(lItem) _Topologies(lItem.Index).Topology.ID.ToString))
        End Get
    End Property

    Private Sub frmNewTopologies_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Return
        If Not DataValid Then LoadTopologies()
        CboVarName.Text = VarName
        LoadVariables()
    End Sub

    Private Sub LoadTopologies()
        _Topologies.Clear()
        LvTopologies.Items.Clear()
        If Not IsNothing(_Sender.BimTopologies) Then
            Dim lProxy As SrvDataProxy = _Sender.BimTopologies.First
            Do While Not IsNothing(lProxy)
                If Not lProxy.Empty Then
                    Dim lData As SrvTopologyData = lProxy.Data
                    _Topologies.Add(lData)
                    LvTopologies.Items.Add(lData.Topology.Code).SubItems.Add(lData.Texte.Text)
                End If
                lProxy = _Sender.BimTopologies.Next
            Loop
        End If
        DataValid = True
    End Sub

    ''' <summary>
    ''' Offers the names of the checked elements' variables in the position's unit; ² and ³ count as 2
    ''' and 3, as in PosQu.
    ''' </summary>
    Private Sub LoadVariables()
        Dim lNames As New SortedSet(Of String)
        For Each lItem As ListViewItem In LvTopologies.CheckedItems
            Dim lVariables As SrvDataSet = Nothing
            If _Topologies(lItem.Index).Variables(lVariables) = 0 Then
                Dim lProxy As SrvDataProxy = lVariables.First
                Do While Not IsNothing(lProxy)
                    If Not lProxy.Empty Then
                        Dim lVariable As SrvVariable = DirectCast(lProxy.Data, SrvVariableData).Variable
                        If PosQu = "" OrElse Replace(Replace(lVariable.Einheit, "²", "2"), "³", "3") = PosQu Then lNames.Add(lVariable.Name)
                    End If
                    lProxy = lVariables.Next
                Loop
            End If
        Next
        Dim lText As String = CboVarName.Text
        CboVarName.Items.Clear()
        CboVarName.Items.AddRange(lNames.ToArray)
        CboVarName.Text = lText
    End Sub

    Private Sub LvTopologies_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles LvTopologies.ItemChecked
        If Visible Then LoadVariables()
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        VarName = CboVarName.Text
    End Sub
End Class
