' Reads text modules (Textbausteine) from the database for the editor: one module's long text by
' SHIFT key, by Id or by short key, or the whole list of modules. Each query adds a Modulart
' condition from the run mode, so Brief mode sees only Modulart 1 and other modes everything else.
' The long text is stored as bytes and decoded with the platform's default encoding. With no
' matching row the result is an empty string, and with several rows only the first counts.
Imports System.Text
Imports Qualevia.Allgemein.Base
Imports BPCoreLib
Imports Qualevia.Allgemein.Base.FunktionenNET
Imports Qualevia.Allgemein.DB
Friend Class ClassTextBausteine

    ''' <summary>
    ''' Nothing gives an empty string instead of an exception.
    ''' </summary>
    Private Shared Function ByteArrayToTextString(ByRef Barr As Byte()) As String

        Dim enc As System.Text.Encoding = System.Text.Encoding.Default
        If Barr Is Nothing Then
            Return ""
        End If

        Return enc.GetString(Barr)
    End Function

    ''' <summary>
    ''' Returns a SQL condition that is appended to each WHERE clause and also serves as the filter
    ''' of GetAllTextBausteine.
    ''' </summary>
    Private Shared Function GetFilter(ByVal Runmode As ClassEditorRunMode) As String
        If Runmode.IsBrief = True Then
            Return "Modulart=1"
        Else
            Return "Modulart<>1"
        End If
    End Function

    Public Shared Function GetTextBausteinShiftF(ByVal Key As String, ByVal Runmode As ClassEditorRunMode) As String

        Dim ret As String = ""

        Dim lst As New List(Of Hashtable)
        Dim myTbausteine As New Qualevia.Allgemein.Base.cBaseTextbausteine

        ' Single quotes are doubled so the key stays inside the SQL literal; key "A" searches
        ' Tastenkennung 'SHIFT+A'.
        Dim SqlText As String = "SELECT * FROM Textbausteine WHERE Tastenkennung = 'SHIFT+" & Replace(Key, "'", "''") & "' AND " & GetFilter(Runmode)
        lst = BPDBEngine.SetUpSELECT(myTbausteine.FullDatabaseName, SqlText)

        If lst.Count > 0 Then

            Dim tmpTextballok As Hashtable = lst(0)
            ret = ByteArrayToTextString(tmpTextballok.Item("LANGTEXT"))

        End If


        Return ret

    End Function
    Public Shared Function GetTextBausteinById(ByVal Id As String, ByVal Runmode As ClassEditorRunMode) As String

        Dim ret As String = ""

        Dim lst As New List(Of Hashtable)
        Dim myTbausteine As New Qualevia.Allgemein.Base.cBaseTextbausteine

        Dim numericId As Long
        ' Only numeric ids reach the query; "12a" returns an empty string without touching the
        ' database.
        If Not Long.TryParse(Id, numericId) Then
            Return ret
        End If

        Dim SqlText As String = "SELECT * FROM Textbausteine WHERE Id = " & numericId & " AND " & GetFilter(Runmode)
        lst = BPDBEngine.SetUpSELECT(myTbausteine.FullDatabaseName, SqlText)

        If lst.Count > 0 Then

            Dim tmpTextballok As Hashtable = lst(0)
            ret = ByteArrayToTextString(tmpTextballok.Item("LANGTEXT"))

        End If


        Return ret

    End Function

    Public Shared Function GetTextBausteinF12(ByVal Key As String, ByVal Runmode As ClassEditorRunMode) As String

        Dim ret As String = ""

        Dim lst As New List(Of Hashtable)
        Dim myTbausteine As New Qualevia.Allgemein.Base.cBaseTextbausteine

        ' Short-key lookup for F12, quoted the same way as the SHIFT lookup.
        Dim SqlText As String = "SELECT * FROM Textbausteine WHERE Kurzkennung = '" & Replace(Key, "'", "''") & "' AND " & GetFilter(Runmode)
        lst = BPDBEngine.SetUpSELECT(myTbausteine.FullDatabaseName, SqlText)

        If lst.Count > 0 Then

            Dim tmpTextballok As Hashtable = lst(0)
            ret = ByteArrayToTextString(tmpTextballok.Item("LANGTEXT"))

        End If


        Return ret

    End Function

    Public Shared Function GetAllTextBausteine(ByVal Runmode As ClassEditorRunMode) As IEnumerable(Of SingleDBObj)

        ' Typed cBaseTextbausteine rows under the same run mode filter, with KURZTEXT passed
        ' along.
        Return BPDBEngine.GetTypedResultList(Of cBaseTextbausteine)(New cBaseTextbausteine().FullDatabaseName, GetFilter(Runmode), "KURZTEXT", Nothing, Nothing)

    End Function
End Class
