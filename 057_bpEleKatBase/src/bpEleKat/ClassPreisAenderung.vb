' Adjusts the Preis and PreisDatum of catalog positions in one of three ways: it reloads a price
' column from a position's StammPreise, multiplies by a fixed factor, or scales by the ratio of
' two quarterly index values read from the BKB_IDX table. The public overloads walk either a
' catalog's ElementCache or a list. The private per-element methods recurse through Children until
' they reach ClassInnerPosition items. The instance records the GUID of each position it touches,
' so a position is updated at most once per instance. It also caches index factors by their
' quarter pair.
Imports bpEleKatBase.bpEleKat
Imports BPCoreLib.ErrFunc
Imports Qualevia.BauPlanerBase.bpEleKat
Imports System.Data.Common
Namespace bpEleKat
Public Class ClassPreisAenderung

  ''' <summary>
  ''' Used as the connection argument for every BKB_IDX query.
  ''' </summary>
  Private _BKB_Pfad As String
  ''' <summary>
  ''' Expected as "quarter/year", e.g. "2/2020"; left empty, index lookups find no "/" and return
  ''' factor 1.0.
  ''' </summary>
  Private _GrundBezugsDatum As String = ""


  Public WriteOnly Property GrundBezugsDatum As String
    Set(value As String)
      _GrundBezugsDatum = value
    End Set
  End Property
  ' BezugsDatum in Quartal umwandeln
  Function DateToQuarter(MonthDate As Date) As Integer
    Dim Quarter As Integer
    Dim tMonth As Integer
    If IsDate(MonthDate) Then
      tMonth = Month(MonthDate)
    Else
      tMonth = 0
    End If
    ' Example: August gives (8-1)/3 = 2.33, floored to 2, plus 1 = quarter 3.
    Quarter = Math.Floor((tMonth - 1) / 3) + 1
    Return Quarter
  End Function

  ' Gesamten Preissteigerungswert aus BKB Preisindex holen
  Private _cIdxFaktorCache As Collection = New Collection
  ''' <summary>
  ''' Returns the target quarter's index divided by the base quarter's index, both as "quarter/year"
  ''' strings, falling back to 1.0 on any unusable input, and remembers each result in
  ''' _cIdxFaktorCache.
  ''' </summary>
  Private Function getIdxFaktor(ByVal parGrundBezugsdatum As String, ByVal parBezugsdatum As String) As Double
    Dim DB_IDX_JahrQ As String = "SELECT * FROM BKB_IDX WHERE JAHR = '%PLATZHALTER%'"
    Dim cs As String
    Dim str_SQL As String
    Dim BKBT0 As List(Of Hashtable)
    Dim BKBT1 As List(Of Hashtable)
    Dim faktor As Double = 1.0
    ' The key joins both quarter strings, e.g. "2/2020.4/2022", so each pair is looked up at most
    ' once per instance.
    If _cIdxFaktorCache.Contains(parGrundBezugsdatum & "." & parBezugsdatum) Then
      Return _cIdxFaktorCache(parGrundBezugsdatum & "." & parBezugsdatum)
    End If
    Try
      cs = _BKB_Pfad
      ' Text before "/" is the quarter and text after it is the year.
      If parGrundBezugsdatum.Contains("/") Then
        Dim Bezugsdatum_Jahr As String = parGrundBezugsdatum.Substring(parGrundBezugsdatum.IndexOf("/") + 1)
        Dim Bezugsdatum_Quartal As String = parGrundBezugsdatum.Substring(0, parGrundBezugsdatum.IndexOf("/"))
        ' Doubling quotes keeps the year inside the SQL string literal.
        str_SQL = DB_IDX_JahrQ.Replace("%PLATZHALTER%", Bezugsdatum_Jahr.Replace("'", "''"))
        BKBT0 = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(cs, str_SQL)
        ' Only the first row for a year is read.
        If BKBT0.Count > 0 Then
          Dim PrevPreisindex As Double = 1.0
          Dim lQuartal As Integer = 1
          If Integer.TryParse(Bezugsdatum_Quartal, lQuartal) Then
            Select Case lQuartal
              Case 1
                PrevPreisindex = BKBT0(0)("Q1")
              Case 2
                PrevPreisindex = BKBT0(0)("Q2")
              Case 3
                PrevPreisindex = BKBT0(0)("Q3")
              Case 4
                PrevPreisindex = BKBT0(0)("Q4")
              ' A quarter outside 1–4 ends the lookup with factor 1.0.
              Case Else
                _cIdxFaktorCache.Add(faktor, parGrundBezugsdatum & "." & parBezugsdatum)
                Return faktor
            End Select
            If parBezugsdatum.Contains("/") Then
              Dim Ziel_Jahr As String = parBezugsdatum.Substring(parBezugsdatum.IndexOf("/") + 1)
              Dim Ziel_Quartal As String = parBezugsdatum.Substring(0, parBezugsdatum.IndexOf("/"))
              str_SQL = DB_IDX_JahrQ.Replace("%PLATZHALTER%", Ziel_Jahr.Replace("'", "''"))
              BKBT1 = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(cs, str_SQL)
              If BKBT1.Count > 0 Then
                Dim CurrentPreisindex As Double = 1.0
                Dim lZielQuartal As Integer = 1
                If Integer.TryParse(Ziel_Quartal, lZielQuartal) Then
                  Select Case lZielQuartal
                    Case 1
                      CurrentPreisindex = BKBT1(0)("Q1")
                    Case 2
                      CurrentPreisindex = BKBT1(0)("Q2")
                    Case 3
                      CurrentPreisindex = BKBT1(0)("Q3")
                    Case 4
                      CurrentPreisindex = BKBT1(0)("Q4")
                    Case Else
                      _cIdxFaktorCache.Add(faktor, parGrundBezugsdatum & "." & parBezugsdatum)
                      Return faktor
                  End Select
                  ' Example: base index 100 and target index 125 give faktor 1.25; a zero base
                  ' would divide by zero, so 1.0 is kept.
                  If PrevPreisindex <> 0.0 Then
                    faktor = CurrentPreisindex / PrevPreisindex
                  Else
                    _cIdxFaktorCache.Add(faktor, parGrundBezugsdatum & "." & parBezugsdatum)
                    Return faktor
                  End If
                  ' A zero target index would wipe out prices, so 1.0 is used instead.
                  If faktor = 0.0 Then faktor = 1.0
                End If
              End If
            End If
          End If
        End If
      End If
    Catch ex As Exception
      ' Any failure, such as a database error or a column value that does not convert to Double,
      ' yields 1.0.
      faktor = 1.0
    End Try
    ' Fallback factors are cached too, so a failed lookup is not retried by this instance.
    _cIdxFaktorCache.Add(faktor, parGrundBezugsdatum & "." & parBezugsdatum)
    Return faktor
  End Function

  ''' <summary>
  ''' For a position, reloads its price from StammPreise and optionally indexes it to IndexDatum's
  ''' quarter; for any other item, recurses into its children.
  ''' </summary>
  Private Sub UpdatePreisByStammForElement(ByRef ele As ClassInnerItem, Optional Spalte As Integer = -1, Optional IndexDatum As Date = Nothing)
    Dim cPreise As Collection
    If TypeOf ele Is ClassInnerPosition Then
      If _cUpdatedElements.Contains(ele.GUID) Then Exit Sub
      ' The GUID is recorded before the StammPreise check, so a position without master prices is
      ' skipped permanently by this instance.
      _cUpdatedElements.Add(ele.GUID, ele.GUID)
      cPreise = DirectCast(ele, ClassInnerPosition).StammPreise
      If cPreise Is Nothing Then Exit Sub
      ' Spalte -1 keeps the position's current column and only refreshes its price.
      If Spalte > -1 Then
        If cPreise.Contains(CStr(Spalte)) Then
          ele.Preisspalte = Spalte
          ele.Preis = Convert.ToDouble(DirectCast(cPreise(CStr(Spalte)), bpEleKatDB.ClassElementKatalog_DB_PreisePlusNamen).Preis)
          ele.PreisDatum = DirectCast(cPreise(CStr(Spalte)), bpEleKatDB.ClassElementKatalog_DB_PreisePlusNamen).Datum
        Else
          'Keine Preisänderung: Element hat die gesuchte Spalte nicht
        End If
      Else
        If cPreise.Contains(CStr(ele.Preisspalte)) Then
          ele.Preis = Convert.ToDouble(DirectCast(cPreise(CStr(ele.Preisspalte)), bpEleKatDB.ClassElementKatalog_DB_PreisePlusNamen).Preis)
          ele.PreisDatum = DirectCast(cPreise(CStr(ele.Preisspalte)), bpEleKatDB.ClassElementKatalog_DB_PreisePlusNamen).Datum
        End If
      End If
      ' A Date left at Nothing (its default value) means no indexing.
      If IndexDatum <> Nothing Then
        Dim DatumGrundQuartal As String = _GrundBezugsDatum
        ' The base quarter comes from the price's own date when there is one; otherwise it comes
        ' from GrundBezugsDatum.
        If ele.PreisDatum <> Nothing Then DatumGrundQuartal = DateToQuarter(ele.PreisDatum).ToString & "/" & ele.PreisDatum.Year.ToString
        Dim DatumZielQuartal As String = DateToQuarter(IndexDatum).ToString & "/" & IndexDatum.Year.ToString
        Dim Idxfaktor As Double = getIdxFaktor(DatumGrundQuartal, DatumZielQuartal)
        ' With factor 1.0, the price and its date stay as loaded.
        If Idxfaktor <> 1.0 Then
          ele.Preis = ele.Preis * Idxfaktor
          ele.PreisDatum = IndexDatum
        End If
      End If
    Else
      ' Non-position items are descended through each container's Item.
      For Each chl As ClassContainer In ele.Children
        UpdatePreisByStammForElement(chl.Item, Spalte, IndexDatum)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Multiplies a position's price by faktor and stamps the current time, e.g. 10.00 * 1.05 =
  ''' 10.50.
  ''' </summary>
  Private Sub UpdatePreisByFaktorForElement(ByRef ele As ClassInnerItem, faktor As Double)
    If TypeOf ele Is ClassInnerPosition Then
      If _cUpdatedElements.Contains(ele.GUID) Then Exit Sub
      _cUpdatedElements.Add(ele.GUID, ele.GUID)
      ele.Preis = ele.Preis * faktor
      ele.PreisDatum = Now
    Else
      For Each chl As ClassContainer In ele.Children
        UpdatePreisByFaktorForElement(chl.Item, faktor)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Indexes a position from GrundBezugsDatum's quarter to datum's quarter.
  ''' </summary>
  Private Sub UpdatePreisByIndexDatumForElement(ByRef ele As ClassInnerItem, datum As Date)
    If TypeOf ele Is ClassInnerPosition Then
      If _cUpdatedElements.Contains(ele.GUID) Then Exit Sub
      _cUpdatedElements.Add(ele.GUID, ele.GUID)
      ' Unlike the Stamm path, the position's own PreisDatum is ignored here.
      Dim DatumGrundQuartal As String = _GrundBezugsDatum
      Dim DatumZielQuartal As String = DateToQuarter(datum).ToString & "/" & datum.Year.ToString
      Dim Idxfaktor As Double = getIdxFaktor(DatumGrundQuartal, DatumZielQuartal)
      ' Applied even when the factor is 1.0, so PreisDatum is always set to datum.
      ele.Preis = ele.Preis * Idxfaktor
      ele.PreisDatum = datum
    Else
      For Each chl As ClassContainer In ele.Children
        UpdatePreisByIndexDatumForElement(chl.Item, datum)
      Next
    End If
  End Sub


  ''' <summary>
  ''' Alle Positionen eines Elementkatalogs auf einen Preis nach Stammdaten ändern
  ''' </summary>
  Public Sub UpdatePreisByStamm(ByRef ElementKatalog As ClassElementKatalog, Optional Spalte As Integer = -1, Optional IndexDatum As Date = Nothing)
    ' Only positions in ElementCache are handled; other item types there are not descended into.
    For Each ele As ClassInnerItem In ElementKatalog.ElementCache
      If TypeOf ele Is ClassInnerPosition Then UpdatePreisByStammForElement(ele, Spalte, IndexDatum)
    Next
  End Sub


  ''' <summary>
  ''' Alle Positionen einer Elementliste auf einen Preis nach Stammdaten ändern
  ''' </summary>
  Public Sub UpdatePreisByStamm(ByRef elementlist As List(Of ClassInnerItem), Optional Spalte As Integer = -1, Optional IndexDatum As Date = Nothing)


    ' hier das Bezugsdatum durchreichen
    If elementlist IsNot Nothing Then
      ' A Nothing list is ignored; non-position items in it are recursed into.
      For Each ele As ClassInnerItem In elementlist
        UpdatePreisByStammForElement(ele, Spalte, IndexDatum)
      Next
    End If
  End Sub


  ''' <summary>
  ''' Alle Positionen eines Elementkatalogs mit einen Preis nach einem Faktor ändern
  ''' </summary>
  Public Sub UpdatePreisByFaktor(ByRef ElementKatalog As ClassElementKatalog, faktor As Double)
    For Each ele As ClassInnerItem In ElementKatalog.ElementCache
      If TypeOf ele Is ClassInnerPosition Then UpdatePreisByFaktorForElement(ele, faktor)
    Next
  End Sub

  ''' <summary>
  ''' Alle Positionen einer Elementliste mit einen Preis nach einem Faktor ändern
  ''' </summary>
  Public Sub UpdatePreisByFaktor(ByRef elementlist As List(Of ClassInnerItem), faktor As Double)
    If elementlist IsNot Nothing Then
      For Each ele As ClassInnerItem In elementlist
        UpdatePreisByFaktorForElement(ele, faktor)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Alle Positionen eines Elementkatalogs mit einen Preis nach einem Index-Datum ändern
  ''' </summary>
  Public Sub UpdatePreisByIndexDatum(ByRef ElementKatalog As ClassElementKatalog, datum As Date)
    For Each ele As ClassInnerItem In ElementKatalog.ElementCache
      If TypeOf ele Is ClassInnerPosition Then UpdatePreisByIndexDatumForElement(ele, datum)
    Next
  End Sub

  ''' <summary>
  ''' Alle Positionen einer Elementliste mit einen Preis nach einem Index-Datum ändern
  ''' </summary>
  Public Sub UpdatePreisByIndexDatum(ByRef elementlist As List(Of ClassInnerItem), datum As Date)
    If elementlist IsNot Nothing Then
      For Each ele As ClassInnerItem In elementlist
        UpdatePreisByIndexDatumForElement(ele, datum)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Shared by all update methods and never cleared, so a position changed by one call is skipped
  ''' by later calls on the same instance.
  ''' </summary>
  Private _cUpdatedElements As Collection = New Collection


  ''' <summary>
  ''' The path is kept for the BKB_IDX index lookups.
  ''' </summary>
  Public Sub New(sBkbPfad As String)
    _BKB_Pfad = sBkbPfad
  End Sub

End Class
End Namespace
