' Connects a messaging bus to a local Revit instance over TCP. Posts arriving through bppost can
' set the drawing path, launch the application registered for .rvt files in viewer mode, or ask it
' to highlight elements. Highlight requests are built as an XML command, prefixed with a ten-digit
' length and written to localhost port 3000. The connection opens lazily and is released when a
' write fails, so the next call reconnects. DrawingPath is shared state that is embedded in every
' command, so it should be set before highlighting.
Imports Microsoft.Win32
Imports System.Xml.Linq
Imports System.Net.Sockets

Public Class CadRevitConnect
    Private CadClient As TcpClient
    Private Const LocalIp As String = "127.0.0.1"
    Private Const RevitPort As Integer = 3000
    Private CadStream As NetworkStream
    Private DrawingPath As String
    Dim WithEvents bppost As New bp_Runtime.bp_Post
    Public Sub ConnectToRevit()
        Try
            Dim add As Net.IPAddress = Net.IPAddress.Parse(LocalIp)
            ' Connection failures are swallowed and leave CadStream Nothing, so HighLight sends
            ' nothing and the caller gets no error.
            CadClient = New TcpClient(LocalIp, RevitPort)
            CadStream = CadClient.GetStream
        Catch ex As Exception

        End Try

    End Sub

    Public Sub HighLight(ByVal Ids As String)
        If CadStream Is Nothing Then
            ' Connects lazily on first use, or again after StopTCP has cleared the stream.
            ConnectToRevit()
        End If
        If CadStream IsNot Nothing Then
            Dim xml As New XDocument

            'Das xml File wird wie folgt erzeugt
            Dim ShowElements As XElement =
        <RevitCommand Text="SHOW_ELEMENTS" FilePath=<%= DrawingPath %>>
            <%= "" %>
        </RevitCommand>

            ' Each semicolon-separated piece becomes one child element, so "12;34" yields two. A
            ' trailing ";" still adds an element with an empty ID.
            Dim strings() As String = Ids.Split(";"c)
            For Each s As String In strings
                Dim add As XElement =
                    <RevitElementToBeChangedOrShown ID=<%= s %>/>
                ShowElements.Add(add)
            Next
            Dim header As String = "<?xml version=""1.0"" encoding=""utf-8""?>"

            Dim WriteStr As String = header + ShowElements.ToString

            ' verschicken
            ' Filesize wird mit 10 Stellen vor den Text gehangen
            ' und gesendet
            WriteStr = Format(WriteStr.Length, "0000000000") + WriteStr
            ' The prefix counts the characters of header plus XML and not itself, so 150
            ' characters give "0000000150".
            Dim data = Text.Encoding.UTF8.GetBytes(WriteStr)
            Try
                CadStream.Write(data, 0, data.Length)
            Catch ex As Exception
                ' Connection lost: release it so the next call connects again.
                StopTCP()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Looks up the ProgID in the default value of HKCR\.ext, then reads the default value of
    ''' ProgID\shell\open\command. A missing key or value throws, and the method returns "".
    ''' </summary>
    Public Function GetRegisteredApplication(ByVal FileExtension As String) As String
        Try

            Dim FileType As String = "." & FileExtension
            Dim Res1, Res2 As String
            Dim RegKey As RegistryKey
            RegKey = Registry.ClassesRoot
            Try

                Dim RegKeyFileType As RegistryKey
                RegKeyFileType = RegKey.OpenSubKey(FileType)
                Res1 = RegKeyFileType.GetValue(vbNullString).ToString
                RegKeyFileType.Close()
            Catch
                Return ""
            End Try
            Try
                Dim RegKeyApp As RegistryKey
                RegKeyApp = RegKey.OpenSubKey(Res1 & "\shell\open\command")


                Res2 = RegKeyApp.GetValue(vbNullString).ToString()
                RegKeyApp.Close()
                Return Res2
            Catch
                Return ""
            End Try
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Sub StartRevit(ByVal ZeichnungPath As String)
        Dim RevitPath As String = GetRegisteredApplication("rvt")
        ' Keeps the text before the first "/" so switches are dropped, e.g. "app.exe /x" becomes
        ' "app.exe".
        RevitPath = RevitPath.Split("/"c).First().Trim()
        DrawingPath = ZeichnungPath
        ' Launches only when no "Revit" process exists. Otherwise the path is stored but nothing
        ' is opened.
        If CheckIfRunning("Revit") = False Then
            System.Diagnostics.Process.Start(RevitPath, "/viewer """ & ZeichnungPath & """")
        End If

    End Sub

    Private Function CheckIfRunning(ByVal sProcessName As String) As Boolean

        Try

            If Process.GetProcessesByName(sProcessName).Length > 0 Then
                Return True

            Else
                Return False

            End If
        Catch ex As Exception

            Return False

        End Try

    End Function

    Private Sub clsPost_PostReceive(ByRef eSenderType As bp_Runtime.enumPOST_SenderType, ByRef sSenderSubType As String, ByRef lSenderID As Integer, ByRef eReceiverType As bp_Runtime.enumPOST_ReceiverType, ByRef sReceiverSubType As String, ByRef lReceiverID As Integer, ByRef eMessageType As bp_Runtime.enumPOST_MessageType, ByRef lMessageID As Integer, ByRef bMessageToNetwork As Boolean, ByRef sDB_Source As String, ByRef sDB_IDList As String, ByRef vTag As Object, ByRef eCLIP_StorageArea As bp_Runtime.enumCLIP_StorageArea, ByRef bSendBack As Boolean) Handles bppost.PostReceive

        Try
            ' The tag is split on character 158. Item 0 selects the action and item 1 carries its
            ' argument. A missing item 1 throws, and the outer Catch ignores it.
            Dim TagString() As String = Split(vTag.ToString, Chr(BP_SEP_ITEM))
            ' The receiver subtype is compared case-insensitively.
            If sReceiverSubType.ToUpper = "bpCadZENNOMEXConnect".ToUpper Then
                Select Case TagString(0)
                    Case "StartRevit"
                        ' Uses the stored DrawingPath, so a "Drawing" post must arrive first or
                        ' Nothing is passed.
                        StartRevit(DrawingPath)


                    Case "Drawing"
                        Dim temp As String = TagString(1)
                        DrawingPath = temp
                    Case "Highlight"
                        Dim Temp As String = TagString(1)
                        HighLight(Temp)

                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub StopTCP()
        Try
            ' Each Close is wrapped so a Nothing or already-closed object does not stop the rest.
            CadStream.Close()
        Catch ex As Exception

        End Try
        ' Cleared regardless of the Close result, because HighLight reconnects whenever CadStream
        ' is Nothing.
        CadStream = Nothing

        Try
            CadClient.Close()
            ' Reset only when Close succeeds.
            CadClient = Nothing
        Catch ex As Exception

        End Try


    End Sub

    Const BP_SEP_ITEM As Short = 158
    Const SepChar As Char = ";"c
End Class
