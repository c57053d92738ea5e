''' <summary>
''' Starts Outlook through late-bound COM and checks that its session is available. It then walks
''' the session's folders, recursing into subfolders, and collects the path of every folder whose
''' default item type is 2. Those paths fill the frmMain list with the first one checked and
''' selected, and the dialog's ResultStr is returned, which holds the checked paths, each followed
''' by "|". Any exception is swallowed, so the caller gets "" instead. The Finally block releases
''' the application's COM reference whether or not the search succeeded.
''' </summary>
Public Class clsBPOutlook

    Public Function Get_Outlook_Kontaktordner() As String


        Dim sRueck As String = ""
        Dim objApp As Object = Nothing  'BPVisual74.BPContact
        Dim objNamespace As Object

        Try
            objApp = CreateObject("Outlook.Application")
            If Not objApp Is Nothing Then
                objNamespace = objApp.session
                'MAPI muss angemeldet sein
                If Not objNamespace Is Nothing Then
                    Dim objFolders As Object = objApp.Session.Folders

                    'Ordner gefunden
                    If Not objFolders Is Nothing Then

                        sRueck = LoopFolders_search4Contacts(objApp.Session.Folders, True)

                    End If
                End If
            End If

        Catch
        Finally

            If Not objApp Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(objApp) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(objApp)
                objApp = Nothing
            End If
        End Try

        Return sRueck

    End Function

    Private Function LoopFolders_search4Contacts(ByVal Folders As Object, ByVal Recursive As Boolean) As String

        Dim frm As New frmMain
        Dim myRetStr As String = ""

        Dim myColl As Microsoft.VisualBasic.Collection
        myColl = New Microsoft.VisualBasic.Collection()
        frm.LiView.View = View.Details
        'Rekursiv aufrufen

        WorkRecursivSub(Folders, Recursive, myColl)

        'Spalten erzeugen
        frm.LiView.Columns.Add(ModAllgTranNet.Trt("Pfad"), 900, HorizontalAlignment.Left)

        Dim myFolderPath As String
        For Each myFolderPath In myColl
            frm.LiView.Items.Add(myFolderPath)
        Next

        frm.LiView.Items(0).Checked = True
        frm.LiView.Items(0).Selected = True

        Try
            frm.ShowDialog()
            myRetStr = frm.ResultStr
        Finally
            frm.Dispose()
        End Try

        Return myRetStr

    End Function

    Private Sub WorkRecursivSub(ByVal Folders As Object, ByVal Recursive As Boolean, ByVal myColl As Microsoft.VisualBasic.Collection)

        For Each oFolder As Object In Folders
            If oFolder.DefaultItemType = 2 Then
                myColl.Add(oFolder.FolderPath.ToString)
            End If

            If Recursive Then
                WorkRecursivSub(oFolder.Folders, Recursive, myColl)
            End If
        Next
    End Sub

End Class
