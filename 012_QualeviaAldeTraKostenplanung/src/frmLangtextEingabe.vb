''' <summary>
''' Edits a byte-stored long text and an LB number: the caller sets both properties before showing,
''' Load puts them into the editor and toolbar box, and OK reads them back and sets bOk.
''' </summary>
Public Class frmLangtextEingabe
	Public bOk As Boolean = False
	Private mvarLangtext() As Byte
	Private mvarLBNr As String
	Private Sub TSBOk_Click(sender As Object, e As EventArgs) Handles TSBOk.Click
		'Alle Attribute abholen
		bOk = True

		Dim bytDummy As Array = Nothing
		Axbp_HE1.DocToMem(bytDummy)
		Me.Langtext = CType(bytDummy, Byte())
		Me.LBNr = ToolStripTextBoxLB.Text
		Close()

	End Sub

	Private Sub frmLangtextEingabe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		' If this returns False, the stored text and number are not loaded.
		If Not ModAllgTranNet.TransForm(Me, Nothing) Then
			Exit Sub
		End If

		If Not mvarLangtext Is Nothing Then
			Me.Axbp_HE1.MemToDoc(CType(mvarLangtext, Array))
		End If

		ToolStripTextBoxLB.Text = mvarLBNr
	End Sub

	''' <summary>
	''' Closes without setting bOk or updating either property.
	''' </summary>
	Private Sub TSBCloseApp_Click(sender As Object, e As EventArgs) Handles TSBCloseApp.Click
		Close()
	End Sub

	Public Property Langtext() As Byte()
		Get
			Langtext = mvarLangtext
		End Get
		Set(value As Byte())
			mvarLangtext = value
		End Set
	End Property

	Public Property LBNr() As String
		Get
			LBNr = mvarLBNr
		End Get
		Set(value As String)
			mvarLBNr = value
		End Set
	End Property

End Class
