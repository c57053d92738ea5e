Namespace IfcGuid

    ''' <summary>
    ''' The compressed form of a GUID that IFC files use: 22 characters of a 64-character alphabet,
    ''' the first carrying the top 2 bits and each further one 6 bits of the 128-bit number.
    ''' </summary>
    Public Class IfcGuid

        Private Const Base64Chars As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz_$"

        ''' <summary>
        ''' The GUID of a 22-character IFC GUID; for example "0000000000000000000001" gives
        ''' 00000000-0000-0000-0000-000000000001. Any other length or character throws a FormatException.
        ''' </summary>
        Public Shared Function FromIfcGUID(ByVal AIfcGuid As String) As Guid
            If AIfcGuid Is Nothing OrElse AIfcGuid.Length <> 22 OrElse Base64Chars.IndexOf(AIfcGuid(0)) > 3 Then
                Throw New FormatException("Not an IFC GUID: " & AIfcGuid)
            End If

            ' The 128-bit number, most significant byte first, takes 6 bits per character.
            Dim lBytes(15) As Byte
            For Each lChar As Char In AIfcGuid
                Dim lCarry As Integer = Base64Chars.IndexOf(lChar)
                If lCarry < 0 Then Throw New FormatException("Not an IFC GUID: " & AIfcGuid)
                For lIndex As Integer = 15 To 0 Step -1
                    Dim lValue As Integer = lBytes(lIndex) * 64 + lCarry
                    lBytes(lIndex) = CByte(lValue And &HFF)
                    lCarry = lValue >> 8
                Next
            Next

            Return New Guid(String.Concat(lBytes.Select(Function(b) b.ToString("x2"))))
        End Function
    End Class
End Namespace
