Imports Qualevia.Allgemein.XMLKonstanten
Imports Qualevia.Allgemein.Translation

Module modMDIEinlesen

    ''' <summary>
    ''' Starts as Nothing, so any code using it must create it first.
    ''' </summary>
    Private PosCol As Collection = Nothing

    ''' <summary>
    ''' Reads a sirAdos MDI file (headings, elements and their positions, priced with the middle
    ''' price) into a new estimate after elements of the project: the elements are taken over as
    ''' from the element catalogue. Returns the estimate's ID, 0 when the file holds nothing or
    ''' none was made.
    ''' </summary>
    Public Function doTheMDIImport(ByVal parMDIFileName As String, ByVal parKoProjektZiel As cKoProjekt) As Integer
        Dim retBKBNetID As Integer = 0
        If Not System.IO.File.Exists(parMDIFileName) Then Return retBKBNetID

        ' The file's objects hang under the start of an empty catalogue; PosCol keeps each one by
        ' its number, so a number that recurs is one object.
        Dim eleKat As New bpEleKatBase.bpEleKat.ClassElementKatalog(True)
        PosCol = New Collection
        Call New bpEleKatBase.bpEleKat.ClassSiradosMDIImport().CreateElementsFromMDIFile(PosCol, eleKat.StartElement.Item, parMDIFileName, 2, "")
        If eleKat.Elemente.Count = 0 Then
            MsgBox(Trt("Die MDI-Datei enthält keine Elemente."), MsgBoxStyle.Information, Trt("MDI-Import"))
            Return retBKBNetID
        End If
        Dim listOfItems As New List(Of bpEleKatBase.bpEleKat.ClassInnerItem)
        For Each cont As bpEleKatBase.bpEleKat.ClassContainer In eleKat.Elemente
            listOfItems.Add(cont.Item)
        Next
        Dim strXML As String = eleKat.SerializeElementsToXML(listOfItems)

        Dim strBKBNetBez As String = parKoProjektZiel.GetStandardBezForBKBNet(Date.Now, False) & " " & Trt("aus") & " MDI"
        parKoProjektZiel.neuKostenschaetzung(cKoKostenGrpHead.NachElemente, strBKBNetBez, False, "EUR", GetMWSTSatz(parKoProjektZiel.ProNr), 0, True)
        Dim newBKBNet As cKoBKBNet = parKoProjektZiel.KoBKBNetAktuell
        newBKBNet.Laden()
        retBKBNetID = newBKBNet.ID

        Dim root As cKoBKBNetDetail = CType(newBKBNet.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
        importEleKatNET_Elemente(strXML, "ELEKAT", root.ID, root, newBKBNet, True, 0)
        newBKBNet.NewCalcAll("GPSCHAETZ")
        Return retBKBNetID
    End Function

End Module
