''' <summary>
''' The window of the data fields (not modal): the catalogue Print_Felder of the document's
''' ClassTextFelder as a tree of its areas (Bereich) and their fields. A double click or "Einfügen"
''' hands the chosen field to the editor through TakeDataField; the window stays open for more.
''' </summary>
Friend Class FormDatenFelder
    Inherits Form

    Public Event TakeDataField(ByVal PrintData As cBasePrint_Felder)

    Friend WithEvents TreeViewFelder As New TreeView
    Friend WithEvents ButtonEinfuegen As New Button
    Friend WithEvents ButtonSchliessen As New Button

    Public Sub New(ByVal TextFelder As ClassTextFelder)
        Text = "Datenfelder"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Size = New Size(320, 480)
        TreeViewFelder.Dock = DockStyle.Fill
        TreeViewFelder.HideSelection = False
        ButtonEinfuegen.Text = "Einfügen"
        ButtonSchliessen.Text = "Schließen"
        Dim Leiste As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
        Leiste.Controls.Add(ButtonSchliessen)
        Leiste.Controls.Add(ButtonEinfuegen)
        Controls.Add(TreeViewFelder)
        Controls.Add(Leiste)

        For Each Bereich As cBaseBereich In TextFelder.PrintFelderBereich
            Dim BereichNode As TreeNode = TreeViewFelder.Nodes.Add(If(Bereich.Titel <> "", Bereich.Titel, Bereich.Kategorie))
            For Each PrintFeld As cBasePrint_Felder In TextFelder.PrintFelder
                If PrintFeld.bereich_id = Bereich.id Then BereichNode.Nodes.Add(PrintFeld.Feld).Tag = PrintFeld
            Next
        Next
        TreeViewFelder.ExpandAll()
        Translate()
    End Sub

    Private Sub Translate()
        ModAllgTranNet.TransForm(Me)
    End Sub

    Private Sub TakeSelected()
        If TreeViewFelder.SelectedNode IsNot Nothing AndAlso TypeOf TreeViewFelder.SelectedNode.Tag Is cBasePrint_Felder Then
            RaiseEvent TakeDataField(CType(TreeViewFelder.SelectedNode.Tag, cBasePrint_Felder))
        End If
    End Sub

    Private Sub ButtonEinfuegen_Click(sender As Object, e As EventArgs) Handles ButtonEinfuegen.Click
        TakeSelected()
    End Sub

    Private Sub TreeViewFelder_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeViewFelder.NodeMouseDoubleClick
        TakeSelected()
    End Sub

    Private Sub ButtonSchliessen_Click(sender As Object, e As EventArgs) Handles ButtonSchliessen.Click
        Close()
    End Sub
End Class
