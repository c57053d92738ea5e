''' <summary>
''' Contract for converting HE text into an RTF string.
''' </summary>
Public Interface InterfaceKonverterHE
  Function HEtoRtf(heText As String) As String
End Interface
