Friend Class ClassAdressStarter
    Public Shared Function CreateParams(
                                        Modulkennung As String,
                                        AdressIDs As String,
                                        DatabasePath As String,
                                        Caption As String) As String

        Dim AdressCode As String = ""
        Dim AbrechnungsCode As String = ""

        ' Only the first ID is passed, cut at a comma or Chr(158), e.g. "12,15" gives "12"; an
        ' empty result becomes "0".
        Dim AdressID As String = Split(Split(AdressIDs, ",")(0), Chr(158))(0)
        If AdressID = "" Then AdressID = "0"
        ' Six fields joined by Chr(158) in fixed order; address and billing codes are always
        ' empty.
        Return Modulkennung + Chr(158) + AdressID + Chr(158) + DatabasePath + Chr(158) + AdressCode + Chr(158) + AbrechnungsCode + Chr(158) + Caption
    End Function

    Public Shared Sub StartAdressen(GUID As String, AdressIDs As String, DatabasePath As String, Caption As String)
        Dim devExpFullName As String = Allgemein.Base.FunktionenNET.GetEXEmitPfad("AdressManager.exe")
        ' An empty path starts nothing and shows no message; a missing file shows one.
        If devExpFullName <> "" Then
            If Not System.IO.File.Exists(devExpFullName) Then
                MsgBox(Allgemein.Base.ModAllgTranNet.Trt("Programm nicht verfügbar!") + vbLf + devExpFullName, vbSystemModal + MsgBoxStyle.Information, Allgemein.Base.ModAllgTranNet.Trt(Caption))
                Exit Sub
            End If
            ' GUID is passed as the module identifier. The fields go as one quoted argument, so that the
            ' database path keeps its spaces and separators.
            Dim devExpStartInfo As New System.Diagnostics.ProcessStartInfo(devExpFullName, """" & CreateParams(GUID, AdressIDs, DatabasePath, Caption) & """")
            devExpStartInfo.UseShellExecute = True
            System.Diagnostics.Process.Start(devExpStartInfo)
        End If
    End Sub
End Class
