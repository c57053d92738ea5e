' A dialog for picking a category for an address: a grid bound to a list from dbLogic, plus a
' number box and a designation box that search the grid by prefix as the user types. Load reads
' KatSelectionMode, which the caller sets beforehand along with AddressID and, for subcategories,
' ParentKAT. Load then wires the matching TextChanged search handlers and chooses the routine that
' copies the selected grid row back into the boxes. Moving the row by arrow keys, mouse, Enter or
' Tab fills the boxes, while a row change caused by typing leaves them alone; the shared flag
' bTakeOverSelection controls this. OK joins the boxes into SelectedKAT, warns if that category is
' already assigned, and closes with DialogResult.OK.
Imports C1.Win.C1FlexGrid

Public Class frmKatSelect

    ''' <summary>
    ''' Values start at 1; the mode decides the window title, the tabs, the data loaded into the
    ''' grid and which existence check OK runs.
    ''' </summary>
    Public Enum KatSelectionModeEnum
        LB_SELECTION = 1
        HAUPTKAT_SELECTION
        UNTERKAT_SELECTION
    End Enum

    Public Property AddressID As Integer
    Public Property KatSelectionMode As KatSelectionModeEnum
    ''' <summary>
    ''' Parent category used in UNTERKAT_SELECTION to load the grid and to check for duplicates; the
    ''' cancel button sets it back to Nothing.
    ''' </summary>
    Public Property ParentKAT As String
    ''' <summary>
    ''' Written only through its backing field _SelectedKAT: OK sets it to the joined text-box
    ''' contents and cancel resets it to Nothing.
    ''' </summary>
    Public ReadOnly Property SelectedKAT As String
    ''' <summary>
    ''' Copies the current grid row into the text boxes; assigned by Load for the two category modes
    ''' and by TabControl1_Selected for each LB tab, and invoked from fg_AfterRowColChange and
    ''' TextBoxes_PreviewKeyDown.
    ''' </summary>
    Private currentGridSelectionToTextBoxCopyFunc As System.Action


    Private Sub frmKatSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Set focus colour to same as highlight
        fg.Styles.Focus.BackColor = fg.Styles.Highlight.BackColor

        AddHandler Me.fg.AfterRowColChange, AddressOf fg_AfterRowColChange

        ' Removes all designer pages so that only the pages for the current mode are added back.
        TabControl1.TabPages.Clear()

        Select Case KatSelectionMode
            Case KatSelectionModeEnum.LB_SELECTION
                Me.Text = "LB-Kategorie zuordnen"
                TabPage1.Text = "LB-Auswahl"
                TabPage2.Text = "LB-Stammtexte"
                TabControl1.TabPages.AddRange({TabPage1, TabPage2})
                ' Resetting to -1 before attaching the handler and then selecting 0 makes the
                ' Selected event fire for the first tab, so its data and handlers are set up
                ' through TabControl1_Selected.
                TabControl1.SelectedIndex = -1
                AddHandler TabControl1.Selected, AddressOf TabControl1_Selected
                TabControl1.SelectedIndex = 0

            Case KatSelectionModeEnum.HAUPTKAT_SELECTION
                Me.Text = "Hauptkategorie zuordnen"
                TabPage1.Text = "Hauptkategorien"
                TabControl1.TabPages.Add(TabPage1)
                ' Category modes have no number, so only the designation box is used and
                ' GetCategoryTextFromTextBoxes returns the designation alone.
                txtBox_LB_Nr.Enabled = False
                AddHandler txtBox_Bez.TextChanged, AddressOf TextBox_Bezeichnung_TextChanged_HAUPTKAT
                currentGridSelectionToTextBoxCopyFunc = AddressOf TakeOverFlexGridSelectionToTextboxes_HAUPTKAT
                fg.DataSource = dbLogic.GetHauptKategorien()

            Case KatSelectionModeEnum.UNTERKAT_SELECTION
                Me.Text = "Unterkategorie zuordnen"
                TabPage1.Text = "Unterkategorien"
                TabControl1.TabPages.Add(TabPage1)
                txtBox_LB_Nr.Enabled = False
                AddHandler txtBox_Bez.TextChanged, AddressOf TextBox_Bezeichnung_TextChanged_UNTERKAT
                currentGridSelectionToTextBoxCopyFunc = AddressOf TakeOverFlexGridSelectionToTextboxes_UNTERKAT
                fg.DataSource = dbLogic.GetUnterKategorien(ParentKAT)
        End Select

        txtBox_LB_Nr.Text = String.Empty
        txtBox_Bez.Text = String.Empty

    End Sub
    Private Sub frmKatSelect_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Only LB mode keeps the number box enabled, so focus starts there; the category modes
        ' start in the designation box.
        If txtBox_LB_Nr.Enabled Then
            txtBox_LB_Nr.Focus()
        Else
            txtBox_Bez.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Handles tab switches in LB mode: the single grid is moved onto the chosen page and rebound,
    ''' and the search handlers are swapped so they read the properties of the new list.
    ''' </summary>
    Private Sub TabControl1_Selected(sender As Object, e As TabControlEventArgs)
        If TabControl1.SelectedIndex = 0 Then 'LB-Auswahl
            ' RemoveHandler on a handler that is not attached does nothing, so removing the other
            ' tab's pair before adding this one keeps each handler attached at most once, however
            ' often the tabs change.
            TabPage2.Controls.Remove(fg)
            TabPage1.Controls.Add(fg)
            RemoveHandler txtBox_LB_Nr.TextChanged, AddressOf TextBox_LB_Nr_TextChanged_LBAuswahl
            RemoveHandler txtBox_Bez.TextChanged, AddressOf TextBox_Bezeichnung_TextChanged_LBAuswahl
            AddHandler txtBox_LB_Nr.TextChanged, AddressOf TextBox_LB_Nr_TextChanged_LBStammtexte
            AddHandler txtBox_Bez.TextChanged, AddressOf TextBox_Bezeichnung_TextChanged_LBStammtext
            currentGridSelectionToTextBoxCopyFunc = AddressOf TakeOverFlexGridSelectionToTextboxes_LBStammtexte
            ' The first tab lists the subcategories stored under parent "LB", whose single text
            ' holds number and designation together and is split by SplitKategorieText.
            fg.DataSource = dbLogic.GetUnterKategorien("LB")
        ElseIf TabControl1.SelectedIndex = 1 Then 'LB-Stammtexte
            TabPage1.Controls.Remove(fg)
            TabPage2.Controls.Add(fg)
            RemoveHandler txtBox_LB_Nr.TextChanged, AddressOf TextBox_LB_Nr_TextChanged_LBStammtexte
            RemoveHandler txtBox_Bez.TextChanged, AddressOf TextBox_Bezeichnung_TextChanged_LBStammtext
            AddHandler txtBox_LB_Nr.TextChanged, AddressOf TextBox_LB_Nr_TextChanged_LBAuswahl
            AddHandler txtBox_Bez.TextChanged, AddressOf TextBox_Bezeichnung_TextChanged_LBAuswahl
            currentGridSelectionToTextBoxCopyFunc = AddressOf TakeOverFlexGridSelectionToTextboxes_LBAuswahl
            ' The second tab lists items exposing LB_Nummer and Bezeichnung as separate
            ' properties.
            fg.DataSource = dbLogic.GetListLB()
        End If
        ' Clears the boxes so that text typed on the previous tab does not carry over.
        txtBox_LB_Nr.Text = String.Empty
        txtBox_Bez.Text = String.Empty
    End Sub

    ''' <summary>
    ''' False suppresses the next copy from grid to boxes; typed characters clear it so the row jump
    ''' caused by the search does not overwrite what is being typed, and fg_AfterRowColChange sets
    ''' it back to True after each row change.
    ''' </summary>
    Private bTakeOverSelection As Boolean = True

    ''' <summary>
    ''' Reads the object bound to the current row and copies its LB_Nummer and Bezeichnung
    ''' properties, found by reflection, into the two boxes.
    ''' </summary>
    Private Sub TakeOverFlexGridSelectionToTextboxes_LBAuswahl()

        Dim selectedkategorieitem As Object = fg.Rows(fg.Row).DataSource
        If selectedkategorieitem IsNot Nothing Then
            txtBox_LB_Nr.Text = selectedkategorieitem.GetType().GetProperty("LB_Nummer").GetValue(selectedkategorieitem, Nothing).ToString
            txtBox_Bez.Text = selectedkategorieitem.GetType().GetProperty("Bezeichnung").GetValue(selectedkategorieitem, Nothing).ToString
        End If

    End Sub
    Private Sub TakeOverFlexGridSelectionToTextboxes_LBStammtexte()
        ' Unless IsDesignNET() is true, errors such as a missing property are skipped and the next
        ' statement runs.
        If Not IsDesignNET() Then On Error Resume Next
        Dim selectedkategorieitem As Object = fg.Rows(fg.Row).DataSource
        If selectedkategorieitem IsNot Nothing Then
            ' Example: "123 - Foo" puts "123" in the number box and "Foo" in the designation box.
            Dim sKategorien() As String = SplitKategorieText(selectedkategorieitem.GetType().GetProperty("Unterkategorie").GetValue(selectedkategorieitem, Nothing).ToString)
            txtBox_LB_Nr.Text = sKategorien(0)
            txtBox_Bez.Text = sKategorien(1)
        End If
    End Sub
    ''' <summary>
    ''' Category modes fill only the designation box, from Hauptkategorie here and from
    ''' Unterkategorie in the next method.
    ''' </summary>
    Private Sub TakeOverFlexGridSelectionToTextboxes_HAUPTKAT()
        Dim selectedkategorieitem As Object = fg.Rows(fg.Row).DataSource
        If selectedkategorieitem IsNot Nothing Then
            txtBox_Bez.Text = selectedkategorieitem.GetType().GetProperty("Hauptkategorie").GetValue(selectedkategorieitem, Nothing).ToString
        End If
    End Sub
    Private Sub TakeOverFlexGridSelectionToTextboxes_UNTERKAT()
        Dim selectedkategorieitem As Object = fg.Rows(fg.Row).DataSource
        If selectedkategorieitem IsNot Nothing Then
            txtBox_Bez.Text = selectedkategorieitem.GetType().GetProperty("Unterkategorie").GetValue(selectedkategorieitem, Nothing).ToString
        End If
    End Sub
    ''' <summary>
    ''' Splits "number - designation" text by finding the longest prefix that Integer.TryParse
    ''' accepts; element 0 holds the number, element 1 the rest, and element 2 is never filled.
    ''' </summary>
    Private Function SplitKategorieText(sKategorieText As String) As String()
        Dim sKAT(2) As String
        Dim iLenCounter As Integer
        ' Text of length 0 or 1 skips the scan and iLenCounter stays 0, so all of it goes to the
        ' designation, even a single digit.
        If sKategorieText.Length > 1 Then
            For i As Integer = 0 To sKategorieText.Length - 1
                ' TryParse also accepts surrounding white space, so the prefix grows past the
                ' space. For "123 - Foo" (length 9), prefixes "1" to "123 " parse and "123 -"
                ' fails at i = 4, so iLenCounter = 4.
                If Not Integer.TryParse(sKategorieText.Substring(0, i + 1), iLenCounter) Then
                    iLenCounter = i
                    Exit For
                ElseIf i = sKategorieText.Length - 1 Then
                    ' All characters are digits: i + 2 makes iLenCounter - 1 equal the full
                    ' length, so "12" gives number "12" and an empty designation. A digit run too
                    ' long for Integer fails TryParse and ends the prefix there.
                    iLenCounter = i + 2
                End If
            Next
        End If
        ' iLenCounter is 0 when the first character is not numeric, so "Foo" gives an empty number
        ' and "Foo" as the designation.
        If iLenCounter > 0 Then
            ' For "123 - Foo": Substring(0, 3) = "123" and Substring(3, 6) = " - Foo", which then
            ' loses its separator and becomes "Foo".
            sKAT(0) = sKategorieText.Substring(0, iLenCounter - 1)
            sKAT(1) = sKategorieText.Substring(iLenCounter - 1, sKategorieText.Length - iLenCounter + 1)
            If sKAT(1).StartsWith(" - ") Then
                sKAT(1) = sKAT(1).Remove(0, 3)
            End If
        Else
            sKAT(0) = String.Empty
            sKAT(1) = sKategorieText
        End If
        Return sKAT
    End Function

    ''' <summary>
    ''' Selects the first grid row whose extracted text starts with sKey, ignoring case;
    ''' StringExtractor picks the field of each list item to compare.
    ''' </summary>
    Private Sub SearchKategorieInFlexGrid(StringExtractor As System.Func(Of Object, String), sKey As String)
        If Not String.IsNullOrEmpty(sKey) Then
            Dim FoundCategoryItem As Object
            ' Every list bound in this form must be an ArrayList; otherwise CType throws.
            Dim vCategoryList As System.Collections.ArrayList = CType(fg.DataSource, System.Collections.ArrayList)
            ' Like with a trailing * is a prefix match; characters such as ?, # or [ in sKey also
            ' act as pattern characters.
            FoundCategoryItem = vCategoryList.Cast(Of Object).Where(Function(i As Object) StringExtractor.Invoke(i).ToUpper Like (sKey.ToUpper & "*")).FirstOrDefault
            If FoundCategoryItem IsNot Nothing Then
                ' Grid row 0 is the header, so list index i maps to grid row i + 1.
                fg.Row = vCategoryList.IndexOf(FoundCategoryItem) + 1
            Else
                ' Row 0 means no match; fg_AfterRowColChange ignores it, so the boxes are left as
                ' typed.
                fg.Row = 0
            End If
        Else
            fg.Row = 0
        End If
    End Sub

    ''' <summary>
    ''' Each TextChanged handler searches the grid with its box's text; the variants differ only in
    ''' which property, or which half of the split Unterkategorie text, they compare.
    ''' </summary>
    Private Sub TextBox_LB_Nr_TextChanged_LBAuswahl(sender As Object, e As EventArgs)
        If Not IsDesignNET() Then On Error Resume Next
        SearchKategorieInFlexGrid(Function(x) x.GetType().GetProperty("LB_Nummer").GetValue(x, Nothing).ToString(), txtBox_LB_Nr.Text)
    End Sub
    Private Sub TextBox_LB_Nr_TextChanged_LBStammtexte(sender As Object, e As EventArgs)
        If Not IsDesignNET() Then On Error Resume Next
        SearchKategorieInFlexGrid(Function(x) SplitKategorieText(x.GetType().GetProperty("Unterkategorie").GetValue(x, Nothing).ToString())(0), txtBox_LB_Nr.Text)
    End Sub
    Private Sub TextBox_Bezeichnung_TextChanged_LBAuswahl(sender As Object, e As EventArgs)
        If Not IsDesignNET() Then On Error Resume Next
        SearchKategorieInFlexGrid(Function(x) x.GetType().GetProperty("Bezeichnung").GetValue(x, Nothing).ToString(), txtBox_Bez.Text)
    End Sub
    Private Sub TextBox_Bezeichnung_TextChanged_LBStammtext(sender As Object, e As EventArgs)
        If Not IsDesignNET() Then On Error Resume Next
        SearchKategorieInFlexGrid(Function(x) SplitKategorieText(x.GetType().GetProperty("Unterkategorie").GetValue(x, Nothing).ToString())(1), txtBox_Bez.Text)
    End Sub
    Private Sub TextBox_Bezeichnung_TextChanged_HAUPTKAT(sender As Object, e As EventArgs)
        If Not IsDesignNET() Then On Error Resume Next
        SearchKategorieInFlexGrid(Function(x) x.GetType().GetProperty("Hauptkategorie").GetValue(x, Nothing).ToString(), txtBox_Bez.Text)
    End Sub
    Private Sub TextBox_Bezeichnung_TextChanged_UNTERKAT(sender As Object, e As EventArgs)
        If Not IsDesignNET() Then On Error Resume Next
        SearchKategorieInFlexGrid(Function(x) x.GetType().GetProperty("Unterkategorie").GetValue(x, Nothing).ToString(), txtBox_Bez.Text)
    End Sub

    ''' <summary>
    ''' Runs after every row change, including those caused by search or arrow keys; it copies only
    ''' a data row and only when not suppressed, then re-arms the flag so just one change is
    ''' skipped.
    ''' </summary>
    Private Sub fg_AfterRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs)
        If (fg.Row > 0) And bTakeOverSelection Then
            currentGridSelectionToTextBoxCopyFunc.Invoke()
        End If
        bTakeOverSelection = True
    End Sub
    Private Sub TextBoxes_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles txtBox_LB_Nr.PreviewKeyDown, txtBox_Bez.PreviewKeyDown
        Dim strEnterCheck As String = ""
        ' Enter with a row selected copies it into the boxes; if the designation was already equal
        ' and not empty, this counts as a second Enter and focus moves to OK.
        If (e.KeyCode = Keys.Enter) And (fg.Row > 0) Then
            strEnterCheck = txtBox_Bez.Text
            currentGridSelectionToTextBoxCopyFunc.Invoke()
            If txtBox_Bez.Text <> "" And strEnterCheck = txtBox_Bez.Text Then
                'double hit @ return => jump to OK-Button
                btn_OK.Focus()
            End If
        ElseIf (e.KeyCode = Keys.Tab) And (sender.ToString <> "") And (fg.Row > 0) Then
            ' Tab takes over the selected row before focus leaves the box.
            currentGridSelectionToTextBoxCopyFunc.Invoke()
        ElseIf (e.KeyCode = Keys.Up) Or (e.KeyCode = Keys.Down) Then
            bTakeOverSelection = True
        Else
            bTakeOverSelection = False
        End If
    End Sub

    Private Sub fg_BeforeMouseDown(sender As Object, e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles fg.BeforeMouseDown
        ' A mouse click on the grid always lets the resulting row change fill the boxes.
        bTakeOverSelection = True
    End Sub

    Private Sub Textbox_LB_Nr_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBox_LB_Nr.KeyPress
        Dim i As Integer
        i = Asc(e.KeyChar)
        ' Keeps characters with codes 48 to 57 (digits), 8 (backspace), 46, 37, 39, and code 1
        ' with Ctrl held (Ctrl+A); Handled = True swallows all others.
        If Not (((i >= 48 And i <= 57) Or i = 8 Or i = 46 Or i = 37 Or i = 39 Or (i = 1 And My.Computer.Keyboard.CtrlKeyDown))) Then
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

    Private Sub frmKatSelect_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Up and Down move the selection within data rows 1 to Rows.Count - 1 and suppress the key
        ' so the caret in the text box stays put.
        If e.KeyCode = Keys.Down Then
            If fg.Row < fg.Rows.Count - 1 Then
                fg.Row += 1
            End If
            e.SuppressKeyPress = True
        ElseIf e.KeyCode = Keys.Up Then
            If fg.Row > 1 Then
                fg.Row -= 1
            End If
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub frmKatSelect_MouseWheel(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' Static: the system's wheel setting is read on the first call only and kept afterwards.
        Static iScrollLinesCount As Integer = My.Computer.Mouse.WheelScrollLines
        ' A positive delta scrolls up; this moves only the visible rows, not the selection.
        If e.Delta > 0 Then
            fg.TopRow -= iScrollLinesCount
        ElseIf e.Delta < 0 Then
            fg.TopRow += iScrollLinesCount
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the format SplitKategorieText takes apart: "12" and "Foo" give "12 - Foo"; if one
    ''' box is empty the other's text is returned alone, and if both are empty the result is
    ''' String.Empty.
    ''' </summary>
    Private Function GetCategoryTextFromTextBoxes() As String
        Dim sLB_Nr As String = String.Empty
        Dim sBez As String = String.Empty
        If Not String.IsNullOrEmpty(txtBox_LB_Nr.Text) Then
            sLB_Nr = txtBox_LB_Nr.Text
        End If
        If Not String.IsNullOrEmpty(txtBox_Bez.Text) Then
            sBez = txtBox_Bez.Text
        End If
        If String.IsNullOrEmpty(sLB_Nr) Then
            If String.IsNullOrEmpty(sBez) Then
                GetCategoryTextFromTextBoxes = String.Empty
            Else
                GetCategoryTextFromTextBoxes = sBez
            End If
        Else
            If String.IsNullOrEmpty(sBez) Then
                GetCategoryTextFromTextBoxes = sLB_Nr
            Else
                GetCategoryTextFromTextBoxes = sLB_Nr & " - " & sBez
            End If
        End If
    End Function

    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        ' Clears both values so the caller reads Nothing after cancel.
        ParentKAT = Nothing
        _SelectedKAT = Nothing
    End Sub
    Private Sub btn_OK_Click(sender As Object, e As EventArgs) Handles btn_OK.Click
        Dim bKategorieExists As Boolean
        'create return string _SelectedKAT
        _SelectedKAT = GetCategoryTextFromTextBoxes()

        ' Checks whether the chosen text is already assigned to AddressID; LB mode checks it as a
        ' subcategory under parent "LB".
        Select Case KatSelectionMode
            Case KatSelectionModeEnum.HAUPTKAT_SELECTION
                bKategorieExists = dbLogic.HauptKatExistiertForAdrID(AddressID, SelectedKAT)
            Case KatSelectionModeEnum.UNTERKAT_SELECTION
                bKategorieExists = dbLogic.UnterKatExistiertForAdrID(AddressID, ParentKAT, SelectedKAT)
            Case KatSelectionModeEnum.LB_SELECTION
                bKategorieExists = dbLogic.UnterKatExistiertForAdrID(AddressID, "LB", SelectedKAT)
        End Select
        ' Both branches close with DialogResult.OK; an existing assignment only adds an
        ' information message, so the caller receives SelectedKAT either way.
        If bKategorieExists Then
            MsgBox(Trt("Kategorie bereits zugeordnet!"), MsgBoxStyle.Information, Trt("Kategorie-Zuordnung"))
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub txtBox_LB_Nr_TextChanged(sender As Object, e As EventArgs) Handles txtBox_LB_Nr.TextChanged

    End Sub
End Class
