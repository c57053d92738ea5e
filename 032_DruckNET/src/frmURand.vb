''' <summary>
''' Dialog for editing a bottom and a top margin, kept as strings. The caller sets URand and ORand
''' before showing it, Load copies them into the two text boxes, and OK copies the box texts back
''' and sets URand_OK to -1. Cancel sets the flag to 0 and leaves the stored strings as the caller
''' set them. Shared key and leave handlers limit typing to numeric characters and clamp each box to
''' 0..35 when focus leaves it.
''' </summary>
Friend Class frmURand

	Private m_sUrand As String  'unterer Rand 0..35mm
	Private m_sOrand As String  'oberer Rand 0..35mm
	
	Private m_bOK As Short
	
	Private Sub cmdEnde_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEnde.Click
		
		m_bOK = 0
		Me.DialogResult = DialogResult.Cancel
		
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		m_sUrand = txtWert.Text
        m_sOrand = txtWertOben.Text
        ' -1 means confirmed, 0 cancelled. The dialog ends without being disposed, so the caller can
        ' still read URand, ORand and URand_OK; ending it by its DialogResult (not by hiding it) gives
        ' the preview back its input under Mono too.
        m_bOK = -1
		Me.DialogResult = DialogResult.OK
		
	End Sub
	
	Private Sub frmURand_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		TransForm(Me, Nothing)
		
		' Load runs after the caller has set the properties, so the boxes show the values passed
		' in.
		txtWert.Text = m_sUrand
        txtWertOben.Text = m_sOrand
    End Sub
	
	Private Sub txtWert_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtWert.KeyPress, txtWertOben.KeyPress

		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			
			' Only digits (48 to 57), backspace (8), '.' (46) and ',' (44) pass; any other key
			' becomes Chr(0) and is marked handled, so the box ignores it.
			Case 48 To 57, 8, 46, 44
				'Ok
				
			Case Else
				KeyAscii = 0
		End Select
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
		
	End Sub
	
	
	Private Sub txtWert_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtWert.Leave, txtWertOben.Leave

		If TypeOf eventSender Is TextBox Then
			
			' Val reads the leading number, so "40" is replaced by "35" after the message.
			If Val(CType(eventSender, System.Windows.Forms.TextBox).Text) > 35 Then
                MsgBox(Trt("Max. Eingabe = 35mm"), MsgBoxStyle.Information, Trt("QUALEVIA Listen drucken"))
				CType(eventSender, System.Windows.Forms.TextBox).Text = "35"
			End If
			
			' A minus sign cannot be typed, but a negative text set through URand or ORand is
			' raised to "0" here.
			If Val(CType(eventSender, System.Windows.Forms.TextBox).Text) < 0 Then
				CType(eventSender, System.Windows.Forms.TextBox).Text = "0"
			End If
			
		End If
		
	End Sub

    Public Property ORand As String
        Get
            Return m_sOrand
        End Get
        Set(ByVal Value As String)
            m_sOrand = Value
        End Set
    End Property

    Public Property URand As String
        Get
            Return m_sUrand
        End Get
        Set(ByVal Value As String)
            m_sUrand = Value
        End Set
    End Property

    Public Property URand_OK As Short
        Get
            Return m_bOK
        End Get
        Set(ByVal Value As Short)
            m_bOK = Value
        End Set
    End Property
End Class
