Imports Qualevia.Allgemein.DB

''' <summary>
''' The data references ("Verweise") of a document: for each selection area of table Bereich the ID
''' of the record chosen for it, kept in DocumentInfo.VerweisIds as "area=ID" pairs joined by
''' Chr(158), e.g. "5=12". The fields of an area show the columns of the record chosen for its
''' selection area (auswahl_bereich_id). A selection area's records are the rows of its Tabelle in
''' Datenbank (a file in the folder Pfad of AldeTra.INI); their search value is the text of its
''' DBFelder columns.
''' </summary>
Friend Class ClassDatenVerweise

    ''' <summary>One line of the reference list: the selection area, its title, the chosen ID and its search value.</summary>
    Friend Class ClassVerweis
        Public Property Kategorie As String
        Public Property Bereich As String
        Public Property ID As String
        Public Property Wert As String
    End Class

    ''' <summary>One record of a selection area: its ID and its search value.</summary>
    Friend Class ClassVerweisDatensatz
        Inherits SingleDBObj
        Public Overrides Property FullDatabaseName As String
        Public Overrides ReadOnly Property TabellenName As String
            Get
                Return ""
            End Get
        End Property
        Public Property ID As String
        Public Property Bezeichnung As String
    End Class

    Private ReadOnly _Bereiche As New List(Of cBaseBereich)
    Private ReadOnly _Verweise As New Dictionary(Of Integer, String)

    Public Sub New(ByVal Bereiche As List(Of SingleDBObj))
        If Bereiche IsNot Nothing Then _Bereiche.AddRange(Bereiche.Cast(Of cBaseBereich))
    End Sub

    Public Sub InitVerweise(ByVal VerweisIds As String)
        _Verweise.Clear()
        For Each sPaar As String In Split(VerweisIds, Chr(158))
            Dim sTeile() As String = Split(sPaar, "=")
            Dim lBereich As Integer
            Dim lId As Long
            If sTeile.Length = 2 AndAlso Integer.TryParse(sTeile(0), lBereich) AndAlso Long.TryParse(sTeile(1), lId) Then
                _Verweise(lBereich) = lId.ToString()
            End If
        Next
    End Sub

    Public Function GetVerweisString() As String
        Return String.Join(Chr(158), _Verweise.Select(Function(v) v.Key & "=" & v.Value))
    End Function

    Private Function GetBereich(ByVal BereichName As String) As cBaseBereich
        Return _Bereiche.Find(Function(b) b.Kategorie = BereichName)
    End Function

    Private Function GetAuswahlBereich(ByVal Bereich As cBaseBereich) As cBaseBereich
        If Bereich Is Nothing Then Return Nothing
        Return _Bereiche.Find(Function(b) b.id = Bereich.auswahl_bereich_id)
    End Function

    ''' <summary>The key column of a selection area's records, as FormVerweise returns it: 3 orders, 4 payments.</summary>
    Private Shared Function GetIDFeld(ByVal AuswahlBereich As cBaseBereich) As String
        Select Case AuswahlBereich.id
            Case 3 : Return "IDAUF"
            Case 4 : Return "lIDZahl"
            Case Else : Return "ID"
        End Select
    End Function

    Private Shared Function GetDatenbank(ByVal AuswahlBereich As cBaseBereich) As String
        Return WinPfad(AuswahlBereich.Pfad, False) & AuswahlBereich.Datenbank
    End Function

    ''' <summary>The rows of a selection area, all of them or the one with the ID given.</summary>
    Private Shared Function GetDatensaetze(ByVal AuswahlBereich As cBaseBereich, Optional ByVal Id As String = Nothing) As List(Of Hashtable)
        Dim sSql As String = "SELECT * FROM [" & AuswahlBereich.Tabelle & "]"
        If Id IsNot Nothing Then
            Dim lId As Long
            If Not Long.TryParse(Id, lId) Then Return New List(Of Hashtable)
            sSql &= " WHERE [" & GetIDFeld(AuswahlBereich) & "] = " & lId
        End If
        Return BPDBEngine.SetUpSELECT(GetDatenbank(AuswahlBereich), sSql)
    End Function

    Private Shared Function GetSuchwert(ByVal AuswahlBereich As cBaseBereich, ByVal Datensatz As Hashtable) As String
        Dim Werte As New List(Of String)
        For Each sFeld As String In Split(Replace(AuswahlBereich.DBFelder, ", ", ","), ",")
            If sFeld <> "" AndAlso Datensatz.Contains(UCase(sFeld)) Then Werte.Add(Convert.ToString(Datensatz(UCase(sFeld))))
        Next
        Return String.Join(" ", Werte)
    End Function

    ''' <summary>The value of a field of an area: the column dbFeld of the record chosen for its selection area, in Format.</summary>
    Public Function GetVerweisValue(ByVal Bereich As cBaseBereich, ByVal dbFeld As String, ByVal Format As String) As String
        Dim AuswahlBereich As cBaseBereich = GetAuswahlBereich(Bereich)
        If AuswahlBereich Is Nothing OrElse Not _Verweise.ContainsKey(AuswahlBereich.id) Then Return ""
        Dim Datensaetze As List(Of Hashtable) = GetDatensaetze(AuswahlBereich, _Verweise(AuswahlBereich.id))
        If Datensaetze.Count = 0 OrElse Not Datensaetze(0).Contains(UCase(dbFeld)) Then Return ""
        Dim Wert As Object = Datensaetze(0)(UCase(dbFeld))
        If Format <> "" AndAlso Not IsDBNull(Wert) Then Return Strings.Format(Wert, Format)
        Return Convert.ToString(Wert)
    End Function

    ''' <summary>One line for each selection area that the areas used in the document need.</summary>
    Public Function GetCurrentVerweisList(ByVal UsedBereiche As List(Of cBaseBereich)) As List(Of ClassVerweis)
        Dim Liste As New List(Of ClassVerweis)
        For Each Bereich As cBaseBereich In UsedBereiche
            Dim AuswahlBereich As cBaseBereich = GetAuswahlBereich(Bereich)
            If AuswahlBereich Is Nothing OrElse Liste.Exists(Function(v) v.Kategorie = AuswahlBereich.Kategorie) Then Continue For
            Dim Verweis As New ClassVerweis With {.Kategorie = AuswahlBereich.Kategorie, .Bereich = AuswahlBereich.Titel, .ID = "", .Wert = ""}
            If _Verweise.ContainsKey(AuswahlBereich.id) Then
                Verweis.ID = _Verweise(AuswahlBereich.id)
                Dim Datensaetze As List(Of Hashtable) = GetDatensaetze(AuswahlBereich, Verweis.ID)
                If Datensaetze.Count > 0 Then Verweis.Wert = GetSuchwert(AuswahlBereich, Datensaetze(0))
            End If
            Liste.Add(Verweis)
        Next
        Return Liste
    End Function

    ''' <summary>The selection area as FormVerweisAuswahl reads it: ID, TITEL and the columns of its list (DBFELDER, captions FELDER).</summary>
    Public Function GetBereichHash(ByVal BereichName As String) As Hashtable
        Dim Bereich As cBaseBereich = GetBereich(BereichName)
        Dim Hash As New Hashtable
        If Bereich IsNot Nothing Then
            Hash("ID") = Bereich.id
            Hash("TITEL") = Bereich.Titel
            Hash("DBFELDER") = "ID, Bezeichnung"
            Hash("FELDER") = "ID, " & Bereich.Titel
        End If
        Return Hash
    End Function

    Public Function GetBereichsAuswahlData(ByVal BereichName As String) As IEnumerable(Of SingleDBObj)
        Dim Bereich As cBaseBereich = GetBereich(BereichName)
        If Bereich Is Nothing Then Return Nothing
        Dim Daten As New List(Of ClassVerweisDatensatz)
        For Each Datensatz As Hashtable In GetDatensaetze(Bereich)
            Daten.Add(New ClassVerweisDatensatz With {.ID = Convert.ToString(Datensatz(UCase(GetIDFeld(Bereich)))), .Bezeichnung = GetSuchwert(Bereich, Datensatz)})
        Next
        Return Daten
    End Function

    Public Function GetSearchValue(ByVal BereichName As String, ByVal Datensatz As SingleDBObj) As String
        Return CType(Datensatz, ClassVerweisDatensatz).Bezeichnung
    End Function

    Public Function GetSearchID(ByVal BereichName As String, ByVal Datensatz As SingleDBObj) As String
        If Datensatz Is Nothing Then Return ""
        Return CType(Datensatz, ClassVerweisDatensatz).ID
    End Function

    Public Sub UpdateVerweis(ByVal BereichName As String, ByVal Id As String)
        Dim Bereich As cBaseBereich = GetBereich(BereichName)
        If Bereich Is Nothing Then Return
        If Id = "" Then
            _Verweise.Remove(Bereich.id)
        Else
            _Verweise(Bereich.id) = Id
        End If
    End Sub
End Class
