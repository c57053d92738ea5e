' Lets the user pick a header or footer template and inserts it into the editor as a picture.
' InsertHeaderFooter shows the choice dialog and keeps the picked name as the new default. It then
' has a COM component render the template to a temporary bitmap, inserts that bitmap and deletes
' the file. GetHeaderFooters returns the template names stored under the list header of type
' 'Kopfzeilen'.
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.Base

Friend Class ClassHeaderFooterImage
    Public Shared Sub InsertHeaderFooter(ByVal TextForm As FormTextEditor, ByVal IsFooter As Boolean)

        Dim BechKopfSL As Object = Nothing
        ' The temporary file name gets a .bmp ending in place of .tmp before the renderer writes
        ' to it.
        Dim spath As String = ModBpIniNET.GetTempFileName("").Replace(".tmp", ".bmp")
        Dim strDefaultCellTemplate As String
        Dim iCellId As Integer
        Dim fmKpFsWahl As FormKopfFussWahl
        Dim dblLinks As Integer
        Dim dblRechts As Integer
        Dim dblOben As Integer
        Dim dblUnten As Integer

        strDefaultCellTemplate = TextForm.Document.DocumentInfo.DefaultSettings.ReadKopfFromIni()
        Try
            fmKpFsWahl = New FormKopfFussWahl(strDefaultCellTemplate)
            If fmKpFsWahl.ShowDialog() = DialogResult.OK Then
                iCellId = CInt(fmKpFsWahl.GetSelectedId)
                If fmKpFsWahl.GetSelectedBezeichnung() <> strDefaultCellTemplate Then
                    ' The default is written back only when the user picked a different entry from
                    ' the stored one.
                    TextForm.Document.DocumentInfo.DefaultSettings.SaveKopftoIni(fmKpFsWahl.GetSelectedBezeichnung)
                End If


                ' The renderer is created late-bound by its ProgID, so its methods are resolved at
                ' run time; it gets the chosen ID, the target path and the four margin variables.
                BechKopfSL = CreateObject("bp_Kopf2BMP.cKopf2bmp")
                BechKopfSL.erzeugeBitmap(iCellId, spath, dblLinks, dblRechts, dblOben, dblUnten, 4, IsFooter)

                Dim dblBreite As Integer = dblRechts - dblLinks

                Dim dblHoehe As Integer = dblUnten - dblOben

                TextForm.InsertImage(spath, 25, 25)

                ' The bitmap is deleted once it has been inserted; if an error occurs after it was
                ' written, the Catch block deletes it instead.
                FunktionenNET.UnserKillNET(spath, False, False, False)

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            If IO.File.Exists(spath) Then FunktionenNET.UnserKillNET(spath, False, False, False)
        End Try

        ' This check sits outside the Try, so the COM object is released on both the success path
        ' and the error path.
        If BechKopfSL IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(BechKopfSL) Then
            Runtime.InteropServices.Marshal.ReleaseComObject(BechKopfSL)
            BechKopfSL = Nothing
        End If

        TextForm.TextControl.Focus()

    End Sub

    Public Shared Function GetHeaderFooters() As List(Of cBaseListNamen)
        Dim SqlString As String = "SELECT ID FROM ListHeader where ListTyp ='Kopfzeilen'"
        Dim lstLists As New List(Of Hashtable)
        Dim ListenID As Integer
        lstLists = DB.BPDBEngine.SetUpSELECT(New cBaseListHeader().FullDatabaseName, SqlString)
        If lstLists.Count > 0 Then
            ' Only the first matching header row is used; if there is none, ListenID stays 0 and
            ' the query filters on LISTID=0.
            ListenID = CInt(lstLists(0)("ID"))
        End If

        Return DB.BPDBEngine.GetTypedResultList(Of cBaseListNamen)(New cBaseListNamen().FullDatabaseName, "LISTID=" & ListenID, "LISTNAME", Nothing, Nothing)
    End Function
End Class
