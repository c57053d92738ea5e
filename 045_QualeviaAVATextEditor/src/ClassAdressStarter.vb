''' <summary>
''' Builds an argument string of six fields joined by the separator Chr(158) and starts
''' AdressManager.exe with it. StartAdressen finds the executable path. If the file is missing, it
''' shows a translated message and stops. Otherwise it passes the result of CreateParams through the
''' shell as a single quoted argument.
''' </summary>
Friend Class ClassAdressStarter
    Public Shared Function CreateParams(
                                        Modulkennung As String,
                                        AdressIDs As String,
                                        DatabasePath As String,
                                        Caption As String) As String

        ' Both codes stay empty, but their fields are still written, so Caption stays the sixth
        ' field.
        Dim AdressCode As String = ""
        Dim AbrechnungsCode As String = ""

        ' Only the first ID is used: the text before the first comma, then the text before the
        ' first Chr(158). For "17,23" this gives "17", and an empty input becomes "0" on the next
        ' line.
        Dim AdressID As String = Split(Split(AdressIDs, ",")(0), Chr(158))(0)
        If AdressID = "" Then AdressID = "0"
        Return Modulkennung + Chr(158) + AdressID + Chr(158) + DatabasePath + Chr(158) + AdressCode + Chr(158) + AbrechnungsCode + Chr(158) + Caption
    End Function

    Public Shared Sub StartAdressen(GUID As String, AdressIDs As String, DatabasePath As String, Caption As String)
        Dim adressManagerFullName As String = Allgemein.Base.FunktionenNET.GetEXEmitPfad("AdressManager.exe")
        ' If the path lookup returns an empty string, nothing is launched and no message appears.
        If adressManagerFullName <> "" Then
            If Not System.IO.File.Exists(adressManagerFullName) Then
                MsgBox(Allgemein.Base.ModAllgTranNet.Trt("Programm nicht verfügbar!") + vbLf + adressManagerFullName, vbSystemModal + MsgBoxStyle.Information, Allgemein.Base.ModAllgTranNet.Trt(Caption))
                Exit Sub
            End If
            ' GUID is passed as the module identifier. The fields go as one quoted argument, so that the
            ' database path keeps its spaces and separators.
            Dim adressManagerStartInfo As New System.Diagnostics.ProcessStartInfo(adressManagerFullName, """" & CreateParams(GUID, AdressIDs, DatabasePath, Caption) & """")
            adressManagerStartInfo.UseShellExecute = True
            System.Diagnostics.Process.Start(adressManagerStartInfo)
        End If
    End Sub
End Class
