' Shows an element tree grid from which the user picks elements to copy into the parent catalog
' form, optionally filtered by element type and search text. The take commands store the grid's
' selection in the parent's CopyElementsList and then call its Paste, while the copy command only
' stores it. ParentWindow must be set before any of these commands runs. While a parent is set,
' closing only hides the window, so the same instance keeps its state for the next use.
Option Strict On
Option Explicit On
Imports C1.Win.C1FlexGrid
Public Class FormCopyWindow

    Private _Parent As FormElementKatalog
    ''' <summary>
    ''' Indexes match the element type combo box items; index 0 means no type filter, and each other
    ''' entry is both an image key and, upper-cased, the type filter (index 2 gives "MAKROELEMENT").
    ''' </summary>
    Private Mapping_Array() As String = {"", "Gebäudeelement", "Makroelement", "Grobelement", "Feinelement"}

    Friend WriteOnly Property ParentWindow As FormElementKatalog
        Set(ByVal value As FormElementKatalog)
            _Parent = value
        End Set
    End Property

    Private Sub C1CommandTake_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1CommandTake.Click
        _Parent.CopyElementsList = EleTreeGrid1.GetElementsForCopy
        _Parent.Paste()
    End Sub

    Private Sub ComboBoxElementtyp_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ComboBoxElementtyp.DrawItem
        ' An index of -1 means there is no item to draw.
        If e.Index = -1 Then Exit Sub
        'Draw the background
        e.DrawBackground()

        'Draw the image
        If Me.ImageList1.Images.ContainsKey(Mapping_Array(e.Index).ToString) = True Then
            e.Graphics.DrawImage(Me.ImageList1.Images(Mapping_Array(e.Index).ToString), e.Bounds.Left, e.Bounds.Top)
        End If
        'Draw the text
        e.Graphics.DrawString(Me.ComboBoxElementtyp.Items(e.Index).ToString(), Me.ComboBoxElementtyp.Font, _
            System.Drawing.Brushes.Black, New System.Drawing.RectangleF(e.Bounds.X + 20, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))


        e.DrawFocusRectangle()
    End Sub


    Private Sub C1CommandExit_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles C1CommandExit.Click
        Me.Hide()
    End Sub

    Private Sub FormCopyWindow_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancelling the close and hiding instead keeps the form alive for the parent.
        If _Parent Is Nothing = False Then
            Me.Hide()
            e.Cancel = True
        End If
    End Sub

    Private Sub FormCopyWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Einstellungen As String
        ' This raises SelectedIndexChanged, which runs SetFilter; with index 0 and an empty search
        ' box, SetFilter falls back to the normal fill and unchecks the toggle again.
        Me.ComboBoxElementtyp.SelectedIndex = 0

        ' Postions- und Filter-Einstellungen wieder herstellen
        Einstellungen = ModBpIniNET.Bechwin_Eintrag("NetELEKat", "CopyWindow", "")
        ModBpIniNET.LoadSettingStringToForm(Me, Einstellungen)

        TranslateComboBoxItems(Me.ComboBoxElementtyp)

        ModAllgTranNet.TransForm(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Items are translated into a separate array first because the collection cannot be changed
    ''' inside its own For Each. The rebuilt list keeps the same order, so indexes still line up
    ''' with Mapping_Array.
    ''' </summary>
    Private Sub TranslateComboBoxItems(ByVal parComboBox As ComboBox)
        Dim tmpItems() As String = Nothing
        If parComboBox.Items.Count > 0 Then ReDim tmpItems(parComboBox.Items.Count - 1)
        Dim tmpCount As Integer = 0

        For Each tmpItem As String In parComboBox.Items
            tmpItems(tmpCount) = ModAllgTranNet.Trt(tmpItem)
            tmpCount += 1
        Next

        ' An empty combo box leaves tmpItems as Nothing, so its items are left untouched.
        If Not tmpItems Is Nothing Then
            parComboBox.Items.Clear()
            For Each tmpItem As String In tmpItems
                parComboBox.Items.Add(tmpItem)
            Next
        End If
    End Sub

    Private Sub c1CommandCopy_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1CommandCopy.Click
        ' Only stores the selection; unlike the take commands, nothing is pasted.
        _Parent.CopyElementsList = EleTreeGrid1.GetElementsForCopy
    End Sub

    Private Sub c1CommandFilterToggle_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles c1CommandFilterToggle.Click
        SetFilter()

    End Sub

    Private Sub SetFilter()
        Dim Filter2Set As String

        If Me.c1CommandFilterToggle.Checked = True Then
            ' Filter werden verwendet
            '
            If Me.ComboBoxElementtyp.SelectedIndex < 1 And Me.TextBoxSearch.Text = "" Then
                ' Kein Filter angegeben, auf normale Ansicht zurückschalten
                Me.EleTreeGrid1.FillNormal()
                Me.c1CommandFilterToggle.Checked = False
            Else
                ' Filter setzen und Daten updaten
                Filter2Set = ""
                ' With index 0 the type filter stays empty, so only the search text filters.
                If Me.ComboBoxElementtyp.SelectedIndex >= 1 Then Filter2Set = UCase(Me.Mapping_Array(Me.ComboBoxElementtyp.SelectedIndex).ToString)
                Me.EleTreeGrid1.FillFilter(Filter2Set, Me.TextBoxSearch.Text)
            End If
        Else
            ' Filter wird nicht verwendet
            Me.EleTreeGrid1.FillNormal()
        End If
    End Sub


    Private Sub ComboBoxElementtyp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxElementtyp.SelectedIndexChanged
        ' Changing the element type or pressing Enter in the search box always turns filtering on
        ' before SetFilter runs.
        Me.c1CommandFilterToggle.Checked = True
        SetFilter()
    End Sub

    Private Sub TextBoxSearch_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxSearch.KeyUp
        If e.KeyCode = Keys.Enter Then
            Me.c1CommandFilterToggle.Checked = True
            SetFilter()
        End If
    End Sub

    Private Sub C1CommandTakeExit_Click(sender As Object, e As C1.Win.C1Command.ClickEventArgs) Handles C1CommandTakeExit.Click
        _Parent.CopyElementsList = EleTreeGrid1.GetElementsForCopy
        _Parent.Paste()
        Me.Hide()
    End Sub

    Private Sub EleTreeGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EleTreeGrid1.DoubleClick
        ' Only visible node rows react; their collapsed state flips on each double-click.
        If Me.EleTreeGrid1.Rows(Me.EleTreeGrid1.Row).IsNode And Me.EleTreeGrid1.Rows(Me.EleTreeGrid1.Row).Visible = True Then
            Me.EleTreeGrid1.Rows(Me.EleTreeGrid1.Row).Node.Collapsed = Not Me.EleTreeGrid1.Rows(Me.EleTreeGrid1.Row).Node.Collapsed
        End If
    End Sub

    Private Sub EleTreeGrid1_DragOver(sender As System.Object, e As System.Windows.Forms.DragEventArgs) Handles EleTreeGrid1.DragOver
        ' Drops onto this grid are always refused.
        e.Effect = System.Windows.Forms.DragDropEffects.None
    End Sub
End Class
