''' <summary>
''' Splits one fixed-width text record into string fields by character position, with no trimming or
''' validation, and sets TE and STLBNum to fixed starting values instead of reading them from the
''' record.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)>
Public Class STLKLine
    Public Property STLKText As String
    Public Property Datum As String
    Public Property VersNr As String
    Public Property LB As String
    Public Property GT As String
    Public Property FT As String
    Public Property SA1 As String
    Public Property SA2 As String
    Public Property ZGNr As String
    Public Property ZeilenNr As String
    Public Property LT As String
    Public Property KT As String
    Public Property AE As String
    Public Property STLBNum As String
    Public Property TE As String

    ''' <summary>
    ''' Positions are 1-based. Mid returns a shorter or empty string when the line ends early, so a
    ''' short line gives cut-off or empty fields rather than an error.
    ''' </summary>
    Public Sub New(line As String)
        Me.STLKText = Mid(line, 2, 88)
        Me.Datum = Mid(line, 92, 5)
        Me.VersNr = Mid(line, 98, 2)
        Me.LB = Mid(line, 101, 3)
        Me.GT = Mid(line, 104, 3)
        Me.FT = Mid(line, 107, 3)
        Me.SA1 = Mid(line, 110, 1)
        Me.SA2 = Mid(line, 111, 1)
        Me.ZGNr = Mid(line, 112, 2)
        Me.ZeilenNr = Mid(line, 114, 7)

        ' These fields reread columns 10–90, most of which already lie inside STLKText (columns
        ' 2–89).
        Me.AE = Mid(line, 10, 4)
        Me.LT = Mid(line, 15, 57)
        Me.KT = Mid(line, 73, 18)

        Me.TE = "  "
        Me.STLBNum = ""

    End Sub
End Class
