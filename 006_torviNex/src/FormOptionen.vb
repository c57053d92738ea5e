''' <summary>
''' Lets the user choose the copy mode and drag-drop mode with radio buttons. The caller assigns
''' Settings before showing the form, because Shown reads it to check the matching buttons. OK then
''' writes the checked buttons back into that same settings object.
''' </summary>
Public Class FormOptionen
  '---------------------------------------------------------------------------------------------------------------------------------
  Private _Settings As ClassSettings


  '---------------------------------------------------------------------------------------------------------------------------------
  Public Property Settings() As ClassSettings
    Get
      Return _Settings
    End Get
    Set(value As ClassSettings)
      _Settings = value
    End Set
  End Property


  '---------------------------------------------------------------------------------------------------------------------------------
  Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
    'Settings 
    If RadioButtonCopyShallow.Checked = True Then
      ' The copy group has only the Shallow and Deep buttons, so anything not Shallow is stored as
      ' Deep.
      _Settings.CopyMode = ClassSettings.CopyModes.Shallow
    Else
      _Settings.CopyMode = ClassSettings.CopyModes.Deep
    End If

    'Settings DragDrop
    If RadioButtonDragDropShallow.Checked = True Then
      _Settings.DragDropMode = ClassSettings.CopyModes.Shallow
    ElseIf RadioButtonDragDropLink.Checked = True Then
      _Settings.DragDropMode = ClassSettings.CopyModes.Link
    Else
      ' If neither the Shallow nor the Link button is checked, Deep is the fallback.
      _Settings.DragDropMode = ClassSettings.CopyModes.Deep
    End If
  End Sub


  '---------------------------------------------------------------------------------------------------------------------------------
  Private Sub FormOptionen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    ' Runs TransForm on the form at load, before Shown sets the radio buttons.
    Call TransForm(Me, Nothing)
  End Sub


  '---------------------------------------------------------------------------------------------------------------------------------
  Private Sub FormOptionen_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
    'Settings 
    Select Case _Settings.CopyMode
      Case ClassSettings.CopyModes.Shallow
        RadioButtonCopyShallow.Checked = True

      ' A CopyMode of Link matches no case here, so both copy buttons keep their designer state.
      Case ClassSettings.CopyModes.Deep
        RadioButtonCopyDeep.Checked = True

    End Select

    'Settings DragDrop
    Select Case _Settings.DragDropMode
      Case ClassSettings.CopyModes.Deep
        RadioButtonDragDropDeep.Checked = True

      Case ClassSettings.CopyModes.Shallow
        RadioButtonDragDropShallow.Checked = True

      Case ClassSettings.CopyModes.Link
        RadioButtonDragDropLink.Checked = True

    End Select
  End Sub


End Class
