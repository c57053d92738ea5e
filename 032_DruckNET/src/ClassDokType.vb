''' <summary>
''' Sorts a byte buffer into RTF, plain text or other by its first bytes. GetDocumentType reads
''' bytes 0 to 3 as an integer, and if it equals any of the three control version constants the
''' buffer is other. Otherwise the first two bytes, decoded by ByteArrayToTextString, are matched
''' against known signatures.
''' </summary>
Public Class ClassDokType
    Private Const CONTROL_VERSION_225 As Integer = 20
    Private Const CONTROL_VERSION_230 As Integer = 23
    Private Const CONTROL_VERSION_240 As Integer = 24
    Public Shared Function ByteArrayToTextString(ByRef Barr As Byte()) As String
        ' The two-character keys in GetDocumentType are compared with text produced by
        ' Encoding.Default, so matching depends on that encoding.
        Dim enc As System.Text.Encoding = System.Text.Encoding.Default

        If Barr Is Nothing Then Return ""
        Return enc.GetString(Barr)
    End Function

    Public Enum DokType
        RTF = 1
        PLAINTEXT = 2
        OTHER = 99
    End Enum
    Public Shared Function GetDocumentType(ByVal Data As Byte()) As DokType
        Dim ControlVersion As Integer = 0
        Dim TextString As Object = ""
        If Data.Length >= 2 Then
            Dim ControlBytes(1) As Byte
            Array.Copy(Data, ControlBytes, 2)

            TextString = ByteArrayToTextString(ControlBytes)
        Else
            Return DokType.OTHER
        End If

        ' Classification needs at least four bytes, so a three-byte buffer counts as other even
        ' when it starts with {\ like RTF.
        If Data.Length >= 4 Then
            Dim CVBytes(3) As Byte
            Array.Copy(Data, CVBytes, 4)
            ' BitConverter uses the machine byte order: on a little-endian machine, bytes 20,0,0,0
            ' give 20, which matches CONTROL_VERSION_225.
            ControlVersion = BitConverter.ToInt32(CVBytes, 0)
        Else
            Return DokType.OTHER
        End If

        If ControlVersion <> CONTROL_VERSION_225 And
            ControlVersion <> CONTROL_VERSION_230 And
            ControlVersion <> CONTROL_VERSION_240 Then
            Select Case TextString
                Case "[B"                                       ' Bildausschnitt
                    Return DokType.OTHER
                Case Chr(1) & Chr(192)                          ' Bilder
                    Return DokType.OTHER
                Case "{\"                                       ' RTF-Dokument
                    Return DokType.RTF
                Case "<!",                                      ' HTML-Dokument
                    "<h",
                    "<H"
                    Return DokType.OTHER                        ' Geht nicht als Closed XML so wird PLAINTEXT erkannt.
                Case "ÐÏ"                                       ' Word 2000 Dokument
                    Return DokType.OTHER                        ' Geht nicht als Closed XML so wird PLAINTEXT erkannt.
                ' Any two-byte start not listed above, including arbitrary binary data, is treated
                ' as plain text.
                Case Else
                    Return DokType.PLAINTEXT                    ' Klartext
            End Select
        Else
            Return DokType.OTHER
        End If
    End Function
End Class
