''' <summary>
''' Lets the user pick one character to insert. The constructor fills four panels with clickable
''' symbol labels: characters 32 to 255 of the font chosen in the combo box, a default list, the
''' current symbol, and up to eight entries from the last-used list. It also fills the font list.
''' Every label click goes through SelectedSymbol, which moves the highlight, shows the description
''' and mirrors the choice in the current-symbol panel. A double-click or OK sets DialogResult to
''' OK. Arrow and paging keys arrive at one focus box per panel and move the selection inside that
''' panel. After closing, the caller reads GetSelectedSymbol and GetSelectedFontName.
''' </summary>
Friend Class FormInsertSymbol
    Private _LastSymbols As ClassLastSymbols
    Private _SelectedSymbol As ClassSymbolLabel
    Private _DefaultList As List(Of ClassSymbol)

    Public Sub New(ByVal LastSymbols As ClassLastSymbols, ByVal FontName As String, ByVal DefaultList As List(Of ClassSymbol))

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()


        _LastSymbols = LastSymbols
        _DefaultList = DefaultList

        Me.PanelFontSymbol.SuspendLayout()

        ' Codes below 32 are control characters and are skipped. These labels get no font here;
        ' selecting a font at the end of the constructor raises SelectedIndexChanged, which
        ' assigns the font to all of them.
        For i As Integer = 32 To 255
            Me.PanelFontSymbol.Controls.Add(Me.CreateSymbolLabelFontSymbol(Me.toolTip1, Chr(i)))
        Next

        Me.PanelFontSymbol.ResumeLayout()

        Me.PanelAktuell.SuspendLayout()

        ' Only the first entry of the last-used list is shown as the current symbol. An empty list
        ' leaves the panel empty until something is selected.
        If _LastSymbols IsNot Nothing AndAlso _LastSymbols.Symbols.Count > 0 Then
            Dim ActualSymbol = CreateSymbolLabelCurrentSymbol(Me.toolTip1, _LastSymbols.Symbols.First.Character, _LastSymbols.Symbols.First.FontName)
            ActualSymbol.Location = New Point(2, 2)
            Me.PanelAktuell.Controls.Add(ActualSymbol)
        End If
        Me.PanelAktuell.ResumeLayout()

        Me.PanelSymbols.SuspendLayout()

        FillSymbols()

        Me.PanelSymbols.ResumeLayout()


        Me.PanelLastUsed.SuspendLayout()

        If _LastSymbols IsNot Nothing Then
            Dim Counter As Integer = 0
            For Each Symbol As ClassSymbol In _LastSymbols.Symbols
                Me.PanelLastUsed.Controls.Add(Me.CreateSymbolLabelLastUsed(Me.toolTip1, Symbol.Character, Symbol.FontName))
                Counter += 1
                ' The counter is checked after each label is added, so the loop stops once 8
                ' labels exist (Counter = 8 > 7).
                If Counter > 7 Then Exit For
            Next
        End If
        Me.PanelLastUsed.ResumeLayout()


        With Me.ComboBoxFonts.Items
            For Each Family As FontFamily In FontFamily.Families
                .Add(Family.Name)
            Next
        End With

        ' Fallback order is the requested font, then Symbol, then Wingdings, then the first
        ' installed family.
        If Me.ComboBoxFonts.Items.Contains(FontName) Then
            Me.ComboBoxFonts.SelectedItem = FontName
        ElseIf Me.ComboBoxFonts.Items.Contains("Symbol") Then
            Me.ComboBoxFonts.SelectedItem = "Symbol"
        ElseIf Me.ComboBoxFonts.Items.Contains("Wingdings") Then
            Me.ComboBoxFonts.SelectedItem = "Wingdings"
        Else
            Me.ComboBoxFonts.SelectedIndex = 0
        End If

    End Sub

    Private Sub FillSymbols()
        For Each Symbol As ClassSymbol In _DefaultList
            Me.PanelSymbols.Controls.Add(Me.CreateSymbolLabelSymbols(Me.toolTip1, Symbol.Character, Symbol.FontName))
        Next
    End Sub

#Region "CreateSymbolLabels"

    Private Function CreateSymbolLabelFontSymbol(ByVal ToolTip1 As ToolTip, ByVal Character As Char) As ClassSymbolLabel

        Dim TempSymbol = New ClassSymbolLabel(ToolTip1, Character)

        AddHandler TempSymbol.Click, AddressOf LabelFontSymbol_Click
        ' Double-clicking a label raises Click first, so the label is selected before the dialog
        ' is confirmed.
        AddHandler TempSymbol.DoubleClick, AddressOf ButtonInsert_Click

        Return TempSymbol

    End Function

    Private Function CreateSymbolLabelSymbols(ByVal ToolTip1 As ToolTip, ByVal Character As Char, ByVal Fontname As String) As ClassSymbolLabel

        Dim TempSymbol = New ClassSymbolLabel(ToolTip1, Character) With {.Font = New Font(Fontname, 16)}

        AddHandler TempSymbol.Click, AddressOf LabelSymbols_Click
        AddHandler TempSymbol.DoubleClick, AddressOf ButtonInsert_Click

        Return TempSymbol

    End Function

    Private Function CreateSymbolLabelLastUsed(ByVal ToolTip1 As ToolTip, ByVal Character As Char, ByVal Fontname As String) As ClassSymbolLabel

        Dim TempSymbol = New ClassSymbolLabel(ToolTip1, Character) With {.Font = New Font(Fontname, 16)}

        AddHandler TempSymbol.Click, AddressOf LabelLastUsed_Click
        AddHandler TempSymbol.DoubleClick, AddressOf ButtonInsert_Click

        Return TempSymbol

    End Function

    Private Function CreateSymbolLabelCurrentSymbol(ByVal ToolTip1 As ToolTip, ByVal Character As Char, ByVal Fontname As String) As ClassSymbolLabel

        Dim TempSymbol = New ClassSymbolLabel(ToolTip1, Character) With {.Font = New Font(Fontname, 16)}

        ' This label has no Click handler, so it never becomes the selection itself;
        ' double-clicking it only confirms the selection, or the fallback, that already exists.
        AddHandler TempSymbol.DoubleClick, AddressOf ButtonInsert_Click

        Return TempSymbol

    End Function

#End Region

    ''' <summary>
    ''' Reuses the existing current-symbol label by copying font and text onto it, and creates a new
    ''' label only while the panel is still empty.
    ''' </summary>
    Private Sub SetCurrentSymbol(ByVal Symbol As ClassSymbolLabel)
        If Me.PanelAktuell.Controls.Count > 0 Then
            If TypeOf Me.PanelAktuell.Controls(0) Is ClassSymbolLabel Then
                CType(Me.PanelAktuell.Controls(0), ClassSymbolLabel).Font = Symbol.Font
                CType(Me.PanelAktuell.Controls(0), ClassSymbolLabel).Text = Symbol.Text
            End If
        Else
            Dim tempSymbol = CreateSymbolLabelCurrentSymbol(Me.toolTip1, Symbol.Text, Symbol.Font.FontFamily.Name)
            tempSymbol.Location = New Point(2, 2)
            Me.PanelAktuell.Controls.Add(tempSymbol)
        End If
    End Sub

    Public Function GetSelectedFontName() As String
        Return Me.ComboBoxFonts.SelectedItem.ToString
    End Function

    ''' <summary>
    ''' With no selection, the result is the first last-used entry, which is Nothing for an empty
    ''' list. Any exception is swallowed, for example when the last-used list itself is Nothing, and
    ''' the blank ClassSymbol created above is returned instead.
    ''' </summary>
    Public Function GetSelectedSymbol() As ClassSymbol
        Dim TempSymbol As New ClassSymbol
        Try
            If _SelectedSymbol Is Nothing Then
                'nimm das letzte genutzte 
                TempSymbol = _LastSymbols.Symbols.FirstOrDefault
            Else
                TempSymbol.Character = _SelectedSymbol.Text
                TempSymbol.FontName = _SelectedSymbol.Font.Name
            End If
        Catch
        End Try
        Return TempSymbol
    End Function

#Region "Tastatur- und Maussteuerung"

    ''' <summary>
    ''' Get returns -1 when the selected label is not in this panel. Set clamps into range: with 10
    ''' labels, 12 becomes 9 and -2 becomes 0, so Left from index -1 selects the first label.
    ''' </summary>
    Private Property SelectedIndex(ByVal Panel As FlowLayoutPanel) As Integer
        Get
            Return Panel.Controls.IndexOf(Me.SelectedSymbol)
        End Get
        Set(value As Integer)
            ' An empty panel ignores the assignment, keeping the current selection.
            If Panel.Controls.Count = 0 Then Return
            value = Math.Min(Math.Max(value, 0), Panel.Controls.Count - 1)
            Me.SelectedSymbol = Panel.Controls(value)
        End Set
    End Property

    Private Property SelectedSymbol As ClassSymbolLabel
        Get
            Return _SelectedSymbol
        End Get
        Set(value As ClassSymbolLabel)
            ' Colours and description change only when a different label is chosen, but the
            ' current-symbol panel is refreshed on every assignment.
            If _SelectedSymbol IsNot value Then
                If _SelectedSymbol IsNot Nothing Then
                    _SelectedSymbol.BackColor = SystemColors.Window
                    _SelectedSymbol.ForeColor = SystemColors.WindowText
                    Me._lblDescription.Text = String.Empty
                End If

                _SelectedSymbol = value

                If _SelectedSymbol IsNot Nothing Then
                    _SelectedSymbol.BackColor = SystemColors.Highlight
                    _SelectedSymbol.ForeColor = SystemColors.HighlightText
                    Me._lblDescription.Text = _SelectedSymbol.Description
                End If
            End If
            SetCurrentSymbol(_SelectedSymbol)
        End Set
    End Property

    Private Sub LabelFontSymbol_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.SelectedSymbol = TryCast(sender, ClassSymbolLabel)
        ' Moving focus to this panel's focus box makes the following arrow keys navigate the panel
        ' the clicked label belongs to.
        Me.FocusBoxFontSymbol.Focus()
    End Sub

    Private Sub LabelSymbols_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.SelectedSymbol = TryCast(sender, ClassSymbolLabel)
        Me.FocusBoxSymbols.Focus()
    End Sub

    Private Sub LabelLastUsed_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.SelectedSymbol = TryCast(sender, ClassSymbolLabel)
        Me.FocusBoxLastUsed.Focus()
    End Sub

    ''' <summary>
    ''' This handler is shared by the OK button and every label's DoubleClick. Setting DialogResult
    ''' on a modally shown form closes it.
    ''' </summary>
    Private Sub ButtonInsert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOk.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub HandleKeyPress(ByVal e As KeyEventArgs, ByVal Panel As FlowLayoutPanel)

        Select Case e.KeyCode
            Case Keys.Up
                SelectVertical(-1, Panel)
            Case Keys.Down
                SelectVertical(1, Panel)
            Case Keys.PageUp
                ' 0 To 3 runs four times, so a page moves four rows.
                For i As Integer = 0 To 3
                    SelectVertical(-1, Panel)
                Next
            Case Keys.PageDown
                For i As Integer = 0 To 3
                    SelectVertical(1, Panel)
                Next
            Case Keys.Left
                Me.SelectedIndex(Panel) -= 1
            Case Keys.Right
                Me.SelectedIndex(Panel) += 1
            Case Keys.Home
                Me.SelectedIndex(Panel) = 0
            Case Keys.End
                Me.SelectedIndex(Panel) = Panel.Controls.Count - 1
        End Select

        ' Keeps the newly selected label visible after keyboard moves in a scrolling panel.
        Panel.ScrollControlIntoView(Me._SelectedSymbol)


    End Sub

    Private Sub FocusBoxFontSymbol_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles FocusBoxFontSymbol.KeyDown
        HandleKeyPress(e, Me.PanelFontSymbol)
        ' Every key is marked handled, including ones HandleKeyPress ignores, so none reach the
        ' focus box itself.
        e.Handled = True
    End Sub
    Private Sub FocusBoxSymbols_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles FocusBoxSymbols.KeyDown
        HandleKeyPress(e, Me.PanelSymbols)
        e.Handled = True
    End Sub
    Private Sub FocusBoxLastUsed_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles FocusBoxLastUsed.KeyDown
        HandleKeyPress(e, Me.PanelLastUsed)
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Steps one index at a time in the given direction until a label with the same Left is found,
    ''' which in a flowing layout is the same column of the next row. Example: with 10 labels per
    ''' row, moving down from index 13 scans 14, 15 and so on and stops at 23. On the last row no
    ''' match exists and the selection stays.
    ''' </summary>
    Private Sub SelectVertical(ByVal offset As Integer, ByVal Panel As FlowLayoutPanel)
        If Me.SelectedSymbol Is Nothing Then Return
        Dim Pos As Integer = Me.SelectedIndex(Panel) + offset
        While Pos >= 0 AndAlso Pos < Panel.Controls.Count
            If Panel.Controls(Pos).Left = Me.SelectedSymbol.Left Then
                Me.SelectedIndex(Panel) = Pos
                Return
            End If
            Pos += offset
        End While
    End Sub

#End Region

#Region "Symbolwechsel bei Fontwechsel"
    ''' <summary>
    ''' The new font is applied only to the panel of font characters, and all of its labels share
    ''' one Font instance. If the font cannot be created, the exception is swallowed and the labels
    ''' keep their previous font.
    ''' </summary>
    Private Sub ComboBoxFonts_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxFonts.SelectedIndexChanged
        Try
            Dim newFont As New Font(ComboBoxFonts.SelectedItem.ToString, 16)
            For Each label As ClassSymbolLabel In Me.PanelFontSymbol.Controls
                label.Font = newFont
            Next
        Catch
        End Try

    End Sub


#End Region


    Private Sub FormInsertSymbol_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Runs on Load, after the constructor has built every label and chosen the font.
        Qualevia.Allgemein.Base.ModAllgTranNet.TransForm(Me, Nothing)
    End Sub

End Class
