''' <summary>
''' Provides a small on-screen keypad window for a NumericTextBox that turns button clicks and key
''' presses into the public events below. The constructor builds a three-column grid of digit, sign,
''' comma, back and clear buttons. A click raises _ButtonClicked and then a specific event chosen by
''' the button's name, while a key press raises only the specific events. MyParentControl must be
''' assigned before the window gets keys or loses activation, because both paths use it.
''' </summary>
Class frmEingabehilfe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' OnKeyDown focuses this control, and OnDeactivate climbs from its Parent to find the form to
    ''' reactivate.
    ''' </summary>
    Public MyParentControl As NumericTextBox

    Public Event _NumberClicked(ByVal parNumber As String)
    ''' <summary>
    ''' A click on the sign button always passes "-"; only the keyboard path can pass "+".
    ''' </summary>
    Public Event _PlusMinusClicked(ByVal parPlusMinus As String)
    Public Event _KommaClicked(ByVal parKomma As String)
    Public Event _BackClicked()
    Public Event _DeleteClicked()
    ''' <summary>
    ''' Raised with the button text for every button click, before the specific event, but never
    ''' from OnKeyDown.
    ''' </summary>
    Public Event _ButtonClicked(ByVal parButtonText As String)

    ''' <summary>
    ''' Read only by createButtons during construction, so changing these later does not resize or
    ''' move existing buttons.
    ''' </summary>
    Friend iButtonWidth As Integer = 20
    Friend iButtonHeight As Integer = 20
    Private iFontSize As Integer = 8

    ''' <summary>
    ''' Hides the keypad whenever it loses activation, then walks up the Parent chain from
    ''' MyParentControl and activates the first Form it reaches.
    ''' </summary>
    Protected Overrides Sub OnDeactivate(ByVal e As EventArgs)
        MyBase.OnDeactivate(e)
        Me.Hide()
        Dim myControl As Control = MyParentControl.Parent

        While (Not (TypeOf (myControl) Is Form))
            myControl = myControl.Parent
        End While

        Dim f As Form = CType(myControl, Form)
        f.Activate()
    End Sub

    Private Sub createButtons()
        Dim bu As Button = Nothing
        Dim myFont As Font

        Me.StartPosition = FormStartPosition.Manual

        ' With the default 20-pixel buttons this gives five rows and three columns, a 100 by 60
        ' window.
        Me.Height = 5 * iButtonHeight
        Me.Width = 3 * iButtonWidth

        ' The names ButtonNumber0 to ButtonNumber9 matter: ButtonX_Click chooses the event by name
        ' prefix, and the layout code below looks the buttons up by these names.
        For myCount As Integer = 0 To 9
            bu = New NumericTextBoxButton
            myFont = New System.Drawing.Font(bu.Font.FontFamily, iFontSize)
            bu.Name = "ButtonNumber" & myCount
            bu.Text = CStr(myCount)
            bu.FlatStyle = FlatStyle.Standard
            bu.ForeColor = Color.Blue
            bu.BackColor = Color.LightGray
            bu.Font = myFont
            bu.Width = iButtonWidth
            bu.Height = iButtonHeight
            ' Keeps Tab navigation from moving focus into the keypad buttons.
            bu.TabStop = False
            Me.Controls.Add(bu)
            AddHandler bu.Click, AddressOf ButtonX_Click
        Next

        bu = New NumericTextBoxButton
        myFont = New System.Drawing.Font(bu.Font.FontFamily, iFontSize)
        bu.Name = "ButtonVZ"
        bu.Text = "-"
        bu.FlatStyle = FlatStyle.Standard
        bu.ForeColor = Color.Blue
        bu.BackColor = Color.LightGray
        bu.Font = myFont
        bu.Width = iButtonWidth
        bu.Height = iButtonHeight
        bu.TabStop = False
        Me.Controls.Add(bu)
        AddHandler bu.Click, AddressOf ButtonX_Click

        bu = New NumericTextBoxButton
        myFont = New System.Drawing.Font(bu.Font.FontFamily, iFontSize)
        bu.Name = "ButtonKomma"
        bu.Text = ","
        bu.FlatStyle = FlatStyle.Standard
        bu.ForeColor = Color.Blue
        bu.BackColor = Color.LightGray
        bu.Font = myFont
        bu.Width = iButtonWidth
        bu.Height = iButtonHeight
        bu.TabStop = False
        Me.Controls.Add(bu)
        AddHandler bu.Click, AddressOf ButtonX_Click

        bu = New NumericTextBoxButton
        myFont = New System.Drawing.Font(bu.Font.FontFamily, iFontSize)
        bu.Name = "ButtonBack"
        bu.Text = "<-"
        bu.FlatStyle = FlatStyle.Standard
        bu.ForeColor = Color.Red
        bu.BackColor = Color.LightGray
        bu.Font = myFont
        ' With the default width this is 20 + CInt(20 / 2) = 30, so Back and Delete together span
        ' the same 60 pixels as three standard buttons.
        bu.Width = iButtonWidth + CInt(iButtonWidth / 2)
        bu.Height = iButtonHeight
        bu.TabStop = False
        Me.Controls.Add(bu)
        AddHandler bu.Click, AddressOf ButtonX_Click

        bu = New NumericTextBoxButton
        myFont = New System.Drawing.Font(bu.Font.FontFamily, iFontSize)
        bu.Name = "ButtonDelete"
        bu.Text = "C"
        bu.FlatStyle = FlatStyle.Standard
        bu.ForeColor = Color.Red
        bu.BackColor = Color.LightGray
        bu.Font = myFont
        bu.Width = iButtonWidth + CInt(iButtonWidth / 2)
        bu.Height = iButtonHeight
        bu.TabStop = False
        Me.Controls.Add(bu)
        AddHandler bu.Click, AddressOf ButtonX_Click

        'zum Anpassen der Positionen der Buttons

        Dim myArrayList1 As New ArrayList

        Dim myArrayList2 As ArrayList

        ' Rows are listed top to bottom as 7 8 9, then 4 5 6, 1 2 3, 0 - , and finally <- C.
        myArrayList2 = New ArrayList
        myArrayList2.Add(Me.Controls("ButtonNumber7"))
        myArrayList2.Add(Me.Controls("ButtonNumber8"))
        myArrayList2.Add(Me.Controls("ButtonNumber9"))
        myArrayList1.Add(myArrayList2)

        myArrayList2 = New ArrayList
        myArrayList2.Add(Me.Controls("ButtonNumber4"))
        myArrayList2.Add(Me.Controls("ButtonNumber5"))
        myArrayList2.Add(Me.Controls("ButtonNumber6"))
        myArrayList1.Add(myArrayList2)

        myArrayList2 = New ArrayList
        myArrayList2.Add(Me.Controls("ButtonNumber1"))
        myArrayList2.Add(Me.Controls("ButtonNumber2"))
        myArrayList2.Add(Me.Controls("ButtonNumber3"))
        myArrayList1.Add(myArrayList2)

        myArrayList2 = New ArrayList
        myArrayList2.Add(Me.Controls("ButtonNumber0"))
        myArrayList2.Add(Me.Controls("ButtonVZ"))
        myArrayList2.Add(Me.Controls("ButtonKomma"))
        myArrayList1.Add(myArrayList2)

        myArrayList2 = New ArrayList
        myArrayList2.Add(Me.Controls("ButtonBack"))
        myArrayList2.Add(Me.Controls("ButtonDelete"))
        myArrayList1.Add(myArrayList2)


        Dim myIndexReihe As Integer = -1
        Dim myIndexSpalte As Integer = -1
        For Each myReihe As ArrayList In myArrayList1
            myIndexReihe += 1
            myIndexSpalte = -1
            For Each myBu As Button In myReihe
                myIndexSpalte += 1
                ' Position is the row or column index times the button's own size, which lines up
                ' only because all buttons in a row share one width; Delete, column 1 of row 4,
                ' gets Left 1 * 30 = 30 and Top 4 * 20 = 80.
                myBu.Top = myIndexReihe * myBu.Height
                myBu.Left = myIndexSpalte * myBu.Width
            Next
        Next
    End Sub

    Private Sub ButtonX_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not sender Is Nothing Then
            If TypeOf (sender) Is Button Then
                Dim myButton As Button = CType(sender, Button)
                RaiseEvent _ButtonClicked(myButton.Text)
                ' The prefixes checked here do not overlap, so at most one specific event follows
                ' _ButtonClicked.
                If myButton.Name.StartsWith("ButtonNumber") Then
                    RaiseEvent _NumberClicked(myButton.Text)
                End If
                If myButton.Name.StartsWith("ButtonVZ") Then
                    RaiseEvent _PlusMinusClicked(myButton.Text)
                End If
                If myButton.Name.StartsWith("ButtonKomma") Then
                    RaiseEvent _KommaClicked(myButton.Text)
                End If
                If myButton.Name.StartsWith("ButtonDelete") Then
                    RaiseEvent _DeleteClicked()
                End If
                If myButton.Name.StartsWith("ButtonBack") Then
                    RaiseEvent _BackClicked()
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' Focus goes back to the parent control on every key press, before the key is mapped.
        Me.MyParentControl.Focus()
        ' Only top-row digit keys qualify; their KeyValue is the character code, so D7 (55)
        ' becomes Chr(55) = "7". Numeric keypad digits fall outside this range.
        If e.KeyValue >= Keys.D0 And e.KeyValue <= Keys.D9 Then
            RaiseEvent _NumberClicked(Chr(e.KeyValue).ToString)
        End If
        If e.KeyCode = Keys.Add Or e.KeyCode = Keys.Oemplus Then
            RaiseEvent _PlusMinusClicked("+")
        End If
        If e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.OemMinus Then
            RaiseEvent _PlusMinusClicked("-")
        End If
        If e.KeyCode = Keys.Oemcomma Then
            RaiseEvent _KommaClicked(",")
        End If
        If e.KeyCode = Keys.Back Then
            RaiseEvent _BackClicked()
        End If
        If e.KeyCode = Keys.Delete Then
            RaiseEvent _DeleteClicked()
        End If
        ' Every key is marked handled, including keys that raised no event.
        e.Handled = True
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        ' Button size fields must hold their final values by this point, since the grid is built
        ' only here.
        createButtons()


        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

End Class
