''' <summary>
''' Dialog that edits the value of one DBDVar in place. The caller must set MyDBDVar before showing
''' the form, because Shown reads its Caption, Unit, Name and Wert without a null check. OK then
''' writes the parsed value back into that same object, so the caller sees the change through its
''' own reference after the form closes.
''' </summary>
Public Class frmAskForVar

#Region "Member"
    Dim _MyDBDVar As DBDVar = Nothing
#End Region

#Region "Properties"
    Public Property MyDBDVar() As DBDVar
        Set(ByVal value As DBDVar)
            _MyDBDVar = value
        End Set
        Get
            Return _MyDBDVar
        End Get
    End Property

    Public Property FormTitle() As String
        Set(ByVal value As String)
            Me.Text = value
        End Set
        Get
            Return Me.Text
        End Get
    End Property
#End Region

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If _MyDBDVar IsNot Nothing Then
            If txtVariblenWert.Text <> "" Then
                ' Wert is only written back when parsing succeeds, so text such as "abc" keeps
                ' the previous value. Parsing uses the current culture,
                ' matching the ToString in Shown.
                Dim parsedWert As Decimal
                If Decimal.TryParse(txtVariblenWert.Text, parsedWert) Then _MyDBDVar.Wert = parsedWert
            End If
        End If
        Me.Close()
    End Sub

    Private Sub frmAskForVar_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' For Caption "Area" and Unit "m2" the label reads "Fläche in m2".
        lblCaptionUndUnit.Text = TranslateDBDBIM_VariableCaption(_MyDBDVar.Caption) & " in " & _MyDBDVar.Unit
        txtVariblenWert.Tag = _MyDBDVar.Name
        txtVariblenWert.Text = _MyDBDVar.Wert.ToString()
    End Sub

    ''' <summary>
    ''' Upper-cases the trimmed caption and matches it against fixed English names, so " area " and
    ''' "AREA" both become "Fläche"; an unmatched caption is returned exactly as passed, spaces
    ''' included.
    ''' </summary>
    Private Function TranslateDBDBIM_VariableCaption(ByVal parVarCaption As String) As String
        Dim _VarCaption As String = parVarCaption
        Dim ReturnWert As String = _VarCaption
        TranslateDBDBIM_VariableCaption = ReturnWert

        Select Case _VarCaption.Trim.ToUpper
            Case "Area".ToUpper
                ReturnWert = "Fläche"
            Case "Count".ToUpper
                ReturnWert = "Anzahl"
            Case "Length".ToUpper
                ReturnWert = "Länge"
            Case "NetArea".ToUpper
                ReturnWert = "Netto-Fläche"
            Case "NetSideArea".ToUpper
                ReturnWert = "Netto-Wandfläche"
            Case "NetWeight".ToUpper
                ReturnWert = "Netto-Gewicht"
            Case "Volume".ToUpper
                ReturnWert = "Volumen"
        End Select

        ' The function already returns the original text, so only a real translation replaces it.
        If _VarCaption.Trim <> ReturnWert.Trim Then
            TranslateDBDBIM_VariableCaption = ReturnWert
        End If
    End Function

End Class
