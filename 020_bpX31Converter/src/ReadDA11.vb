' Exposes a COM-callable converter that reads a fixed-width text file in code page 1252 and writes
' a GAEB XML file. The first line is the header that defines the breakdown. Each later line is
' passed, together with that header, to the tree, which adds categories, positions and take-off
' rows through the shared writer.
Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices
Imports GXMLTBV32
<Guid("1F8C1958-F079-31AF-8035-0B352CE0944E"), ClassInterface(ClassInterfaceType.AutoDispatch)> _
Public Class ReadDA11
    Private GAEBWriter As New GAEBCreator()
    Private GAEBHierachie As Baum

    <DispId(1)> _
    Public Function Convert(sFilenameIn As String, sFilenameOut As String) As Boolean
        Try
            Dim sReader As New StreamReader(sFilenameIn, Encoding.GetEncoding(1252))
            Dim sLine As String = Nothing
            GAEBHierachie = New Baum(GAEBWriter)
            '======GAEB versions_und Projektinformationen erzeugen=====
            If GAEBWriter.InitToolbox() Then

                GAEBWriter.CreateGaebInfo()

                '======4.2.2 Zuweisung der Mengenermittlung nach DP =====
                GAEBWriter.CreateQtyDetermination()

                ' The header must exist and be long enough for WriteHeader's column reads.
                ' Otherwise the exception makes Convert return False, as does any other exception
                ' or a failed toolbox start.
                Dim sHeaderline As String = sReader.ReadLine()
                '======Angebotsinformation erzeugen=====
                GAEBHierachie.GAEBNode = GAEBWriter.WriteHeader(sHeaderline)

                While sReader.Peek <> -1

                    sLine = sReader.ReadLine()
                    GAEBHierachie.CreateHier(sLine, sHeaderline)

                End While

                GAEBWriter.gWrite(sFilenameOut)

                sReader.Close()

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
