''' <summary>
''' Holds two copy-mode options and converts text to RTF through an editor control. The options
''' start as Shallow copy and Link drag-drop. Laden replaces them from a stored entry, and Speichern
''' writes them back as integers joined by a separator. The converter passes RTF input through
''' unchanged and runs other text through the control it was given in its constructor.
''' </summary>
Public Class ClassSettings
    Public Enum CopyModes
        Link = 1
        Shallow
        Deep
    End Enum
    Public Property DragDropMode As CopyModes
    Public Property CopyMode As CopyModes
    Public Sub Laden()
        Dim res As String = ModBpIniNET.Bechwin_Eintrag("NetELEKat", "Options", "")
        DeserializeFromString(res)
    End Sub
    Public Sub Speichern()
        ModBpIniNET.Bechwin_Schreiben("NetELEKat", "Options", SerializeToString())
    End Sub
    Private Function SerializeToString() As String
        ' With the defaults this yields "2", separator, "1", separator; the trailing separator is
        ' included.
        Return CInt(CopyMode).ToString() & Chr(BP_SEP_ITEM) & CInt(DragDropMode).ToString() & Chr(BP_SEP_ITEM)

    End Function
    Private Sub DeserializeFromString(ser As String)
        Try
            Dim Strings() As String = Split(ser, Chr(BP_SEP_ITEM))
            ' CopyMode is set before DragDropMode, so an entry with only one field updates
            ' CopyMode and then fails on index 1, which the catch swallows. An empty entry fails
            ' at CInt, so both defaults stay.
            CopyMode = CInt(Strings(0))
            DragDropMode = CInt(Strings(1))
        Catch ex As Exception

        End Try
    End Sub
    Public Sub New()
        CopyMode = CopyModes.Shallow
        DragDropMode = CopyModes.Link
    End Sub
End Class
Public Class ClassKonverterHE
    Implements bpEleKatBase.InterfaceKonverterHE
    Private _HE As AxbpHE.Axbp_HE

    Public Function HEtoRtf(o As String) As String Implements bpEleKatBase.InterfaceKonverterHE.HEtoRtf
        ' Input that already starts as RTF skips the control entirely.
        If Left(o, 5) = "{\rtf" Then Return o
        If Len(o) > 0 Then
            _HE.InitNewDoc()
            ' The editor takes the text as bytes in the ANSI code page of a German Windows, 1252.
            Dim _stringtobyte_utf8 As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
            _stringtobyte_utf8.GetBytes(o)
            _HE.MemToDoc(_stringtobyte_utf8.GetBytes(o))
            _HE.sDateiname = ""
            ' A result whose plain text is empty or exactly "e" gives an empty string instead of
            ' the control's RTF.
            If _HE.sPlainText = "" Or _HE.sPlainText = "e" Then
                Return ""
            Else
                Return _HE.sGetRtfText
            End If
        End If
        Return ""
    End Function
    Public Sub New(HE As AxbpHE.Axbp_HE)
        _HE = HE
    End Sub
End Class
