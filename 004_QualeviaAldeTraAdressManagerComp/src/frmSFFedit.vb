''' <summary>Dialog für einen Filter nach Feld (cSFF): Feld, Bedingung, Wert und Bezeichnung</summary>
''' <remarks>Wie frmMFFedit ändert der Dialog einen übergebenen Filter an Ort und Stelle; ohne Filter legt OK einen neuen an.</remarks>
Friend Class frmSFFedit

    ''' <summary>Die Bedingungen, wie der Dialog sie zeigt; WIE steht für LIKE.</summary>
    Private ReadOnly arrBedingungen As String() = {"=", "<>", ">", ">=", "<", "<=", Trt("WIE")}

    ''' <summary>
    ''' A filter that is passed in is changed in place. It stays Nothing until OK creates a new one.
    ''' </summary>
    Private _Filter As cSFF
    Public Property Filter() As cSFF
        Get
            Return _Filter
        End Get
        Set(ByVal value As cSFF)
            _Filter = value
        End Set
    End Property

    ''' <summary>Das vorgewählte Feld ohne Tabellen-Prefix, z.B. Ort</summary>
    Public Property FilterFeld As String = String.Empty

    ''' <summary>
    ''' After OK this is True when a new filter was created or any of field, operator, value or name
    ''' differs from before.
    ''' </summary>
    Private _FilterChanged As Boolean = False
    Public ReadOnly Property FilterChanged() As Boolean
        Get
            Return _FilterChanged
        End Get
    End Property

    ''' <summary>
    ''' The conditions default to WIE. An existing filter then sets every control, with LIKE shown
    ''' as WIE, and without a filter FilterFeld only preselects the field.
    ''' </summary>
    Private Sub frmSFFedit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.cmbFeld.Items.AddRange(cDbFields.DbFields)
        Me.cmbBedingung.Items.AddRange(arrBedingungen)
        Me.cmbBedingung.SelectedItem = Trt("WIE")

        If Me.Filter IsNot Nothing Then
            Me.cmbFeld.SelectedItem = Me.Filter.FilterFeldOhneTblPrefix
            Me.cmbBedingung.SelectedItem = If(Me.Filter.FilterOperator = "LIKE", Trt("WIE"), Me.Filter.FilterOperator)
            Me.cmbWert.Text = Me.Filter.FilterPattern
            Me.txtBox_FilterName.Text = Me.Filter.Name
        ElseIf Not String.IsNullOrEmpty(Me.FilterFeld) Then
            Me.cmbFeld.SelectedItem = Me.FilterFeld
        End If
    End Sub

    ''' <summary>Die Werteliste zeigt die vorhandenen Werte des gewählten Feldes.</summary>
    Private Sub cmbFeld_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFeld.SelectedIndexChanged
        ' The typed value is saved before the list is refilled with the field's values and put
        ' back afterwards, so changing the field keeps it.
        Dim sWert As String = Me.cmbWert.Text
        Me.cmbWert.Items.Clear()
        If Me.cmbFeld.SelectedItem IsNot Nothing Then
            Me.cmbWert.Items.AddRange(cDbLogic.dbLogic.DbGetValues(Me.cmbFeld.SelectedItem.ToString))
        End If
        Me.cmbWert.Text = sWert
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        ' Without a field OK only warns, and the dialog stays open.
        If Me.cmbFeld.SelectedItem Is Nothing Then
            MsgBox(Trt("Wählen Sie ein Feld."), MsgBoxStyle.Exclamation, Trt("Filter nach Feld"))
            Exit Sub
        End If
        Dim sFeld As String = Me.cmbFeld.SelectedItem.ToString
        Dim sOperator As String = If(Me.cmbBedingung.Text = Trt("WIE"), "LIKE", Me.cmbBedingung.Text)
        Dim sWert As String = Me.cmbWert.Text
        Dim sName As String = Me.txtBox_FilterName.Text.Trim
        ' An empty name is built from the shown condition and the value, for example "= Berlin".
        If sName = "" Then sName = Me.cmbBedingung.Text & " " & sWert

        If Me.Filter Is Nothing Then
            Me.Filter = New cSFF
            _FilterChanged = True
        End If
        ' Each property is set only when it differs, so FilterChanged stays False when OK confirms
        ' an unchanged filter.
        If Not Me.Filter.FilterFeldOhneTblPrefix.Equals(sFeld) Then
            Me.Filter.FilterFeldOhneTblPrefix = sFeld
            _FilterChanged = True
        End If
        If Not Me.Filter.FilterOperator.Equals(sOperator) Then
            Me.Filter.FilterOperator = sOperator
            _FilterChanged = True
        End If
        If Not Me.Filter.FilterPattern.Equals(sWert) Then
            Me.Filter.FilterPattern = sWert
            _FilterChanged = True
        End If
        If Not sName.Equals(Me.Filter.Name) Then
            Me.Filter.SetName(sName)
            _FilterChanged = True
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
