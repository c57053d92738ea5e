Imports System
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Writes objects to files and reads them back with BinaryFormatter, optionally through a
''' GZipStream. Only the two overloads taking a compression flag do the work; the others pass False
''' or build the fallback value with New T(). Errors are shown in a message box instead of thrown,
''' so Serialize returns normally and DeSerialize returns the supplied default. A file must be read
''' with the same compression setting it was written with.
''' </summary>
Public Class ClassSerializer

    ''' <summary>
    ''' シリアル化
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="compression"></param>
    ''' <param name="path"></param>
    ''' <param name="instance"></param>
    Public Shared Sub Serialize(Of T)(ByVal compression As Boolean, ByVal path As String, ByVal instance As T)
        Try
            ' FileMode.Create truncates an existing file, so a failed write leaves the old content
            ' gone.
            Dim sw As Stream = New FileStream(path, FileMode.Create)
            Try
                Dim bf As New BinaryFormatter
                ' The GZipStream replaces sw, so the Close in Finally closes the compressor, which
                ' flushes the compressed data and the file stream beneath it.
                If compression Then
                    'GZipStreamで圧縮
                    sw = New GZipStream(sw, CompressionMode.Compress)
                End If

                'ファイルに書き込む
                bf.Serialize(sw, instance)

            Finally
                sw.Close()
            End Try

        Catch ex As Exception
            ' Failures from opening the file or from serialization, such as a type without the
            ' Serializable attribute, end here.
            System.Windows.Forms.MessageBox.Show(ex.Message, _
                Application.ProductName, Windows.Forms.MessageBoxButtons.OK, _
                System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Public Shared Sub Serialize(Of T)(ByVal path As String, ByVal instance As T)
        ' Writes uncompressed.
        Serialize(Of T)(False, path, instance)
    End Sub

    ''' <summary>
    ''' シリアル化を解除する
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="compression"></param>
    ''' <param name="path"></param>
    ''' <param name="defaultInstance"></param>
    ''' <returns></returns>
    Public Shared Function DeSerialize(Of T)(ByVal compression As Boolean, ByVal path As String, ByVal defaultInstance As T) As T
        Try
            ' A missing file gives the default silently, without the message box.
            If System.IO.File.Exists(path) = False Then
                Return defaultInstance
            End If

            'ファイルを開く
            Dim sr As Stream = New FileStream(path, FileMode.OpenOrCreate)
            Dim obj As T
            Try
                Dim bf As New BinaryFormatter
                ' Reading a compressed file with False, or the reverse, makes Deserialize throw,
                ' and the default is returned.
                If compression Then
                    'GZipStreamで解凍
                    sr = New GZipStream(sr, CompressionMode.Decompress)
                End If

                'ファイルから読み込んで復元
                obj = CType(bf.Deserialize(sr), T)

            Finally
                'ファイルを閉じる
                sr.Close()
            End Try

            ' Reached only after Finally has closed the stream.
            Return obj

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, _
                Application.ProductName, Windows.Forms.MessageBoxButtons.OK, _
                System.Windows.Forms.MessageBoxIcon.Error)
            Return defaultInstance
        End Try
    End Function

    Public Shared Function DeSerialize(Of T)(ByVal path As String, ByVal defaultInstance As T) As T
        Return DeSerialize(Of T)(False, path, defaultInstance)
    End Function

    ''' <summary>
    ''' The New constraint lets this overload build the fallback itself; that instance is created
    ''' even when the file exists and is read.
    ''' </summary>
    Public Shared Function DeSerialize(Of T As New)(ByVal path As String) As T
        Return DeSerialize(Of T)(path, New T())
    End Function

    ''' <summary>
    ''' Same as above, but it passes the compression flag through.
    ''' </summary>
    Public Shared Function DeSerialize(Of T As New)(ByVal compression As Boolean, ByVal path As String) As T
        Return DeSerialize(Of T)(compression, path, New T())
    End Function
End Class
