' Checks, for one project and optionally a list of LV header IDs, whether every matching LVHeader
' row has a non-zero nHierLos and a non-zero nHierBT. Each flag comes from a COUNT of the rows
' where that column is 0 or NULL, and a count of 0 sets it True.
Imports Qualevia.AldeTra.Kostenplanung.BPLib

Imports Qualevia.Allgemein.DB

Public Module ModLVTools
    ' solange aus bspro1 nicht weggekapselt ist
    '09.02.2011
    Public Sub isLosBtVorhanden(parInProjID As Integer, parInLVHeaderIDsSepByKomma As String, ByRef parOutLosInAllenLVs As Boolean, ByRef parOutBtInAllenLVs As Boolean)

        Dim strSQL As String = ""
        Dim AnzOfLVsOhneLos As Integer
        ' Errors are skipped only while no debugger is attached.
        If Not IsDesignNET() Then
            On Error Resume Next
        End If

        parOutLosInAllenLVs = False
        parOutBtInAllenLVs = False

        Dim db As New cBaseProjekt
        strSQL = "SELECT COUNT(ID) AS AnzOfLVsOhneLos FROM LVHeader WHERE ProjektID = " & parInProjID & " AND (nHierLos = 0 or nHierLos IS NULL) "
        ' 17.07.2020
        If parInLVHeaderIDsSepByKomma <> "" Then
            ' Only whole-number entries from NurGanzzahlen reach the IN clause.
            strSQL = strSQL & " AND ID IN (" & NurGanzzahlen(parInLVHeaderIDsSepByKomma) & ") "
        End If
        Dim lst As List(Of Hashtable) = BPDBEngine.SetUpSELECT(db.FullDatabaseName, strSQL)
        If lst.Count > 0 Then
            AnzOfLVsOhneLos = CInt(lst(0)("AnzOfLVsOhneLos".ToUpper))
            If AnzOfLVsOhneLos = 0 Then
                parOutLosInAllenLVs = True   'Die Anzahl der LVs ohne Los muß 0 sein, dann gibt es Lose in allen LVs
            End If
        Else
            ' An empty result list also sets the flag True.
            parOutLosInAllenLVs = True
        End If

        strSQL = "SELECT COUNT(ID) AS AnzOfLVsOhneBT FROM LVHeader WHERE ProjektID = " & parInProjID & " AND (nHierBT = 0 or nHierBT IS NULL) "
        ' 17.07.2020
        If parInLVHeaderIDsSepByKomma <> "" Then
            strSQL = strSQL & " AND ID IN (" & NurGanzzahlen(parInLVHeaderIDsSepByKomma) & ") "
        End If

        lst = BPDBEngine.SetUpSELECT(db.FullDatabaseName, strSQL)
        If lst.Count > 0 Then
            Dim AnzOfLVsOhneBT As Integer = CInt(lst(0)("AnzOfLVsOhneBT".ToUpper))
            If AnzOfLVsOhneBT = 0 Then parOutBtInAllenLVs = True 'Die Anzahl der LVs ohne BT muß 0 sein, dann gibt es BT in allen LVs
        Else
            parOutBtInAllenLVs = True

        End If
    End Sub

    ' nur ganzzahlige IDs in die Abfrage übernehmen
    Private Function NurGanzzahlen(parIDsSepByKomma As String) As String
        ' " 12, x,7" becomes "12,7", and a list without any numbers becomes "-1", so the IN clause
        ' is never empty.
        Dim lstIDs As New List(Of String)
        For Each strID As String In parIDsSepByKomma.Split(","c)
            Dim lID As Long
            If Long.TryParse(strID.Trim(), lID) Then lstIDs.Add(lID.ToString())
        Next
        If lstIDs.Count = 0 Then Return "-1"
        Return String.Join(",", lstIDs)
    End Function

End Module
