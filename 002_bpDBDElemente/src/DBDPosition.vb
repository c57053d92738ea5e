''' <summary>
''' Holds the data of one position as plain string, flag and collection properties, and converts the
''' position's identifier string to and from a list of DBDStlbBauIdent items. setStlbIdent takes a
''' string of the form group ID, "||", then pipe-separated triples, optionally followed by seven
''' more sections split by Chr(157). It stores the group ID in _grpID and fills the caller's
''' collection. getStlbIdent walks the StlbBauIdent collection and builds that same format, prefixed
''' with _grpID. A string produced by getStlbIdent passes setStlbIdent's eight-section check.
''' </summary>
<ComClass()>
Public Class DBDPosition
  Const BP_SEP_ITEM = 158

  Private _qty As String
  Public Property Qty() As String
    Get
      Return _qty
    End Get
    Set(ByVal value As String)
      _qty = value
    End Set
  End Property

  Private _qU As String
  Public Property QU() As String
    Get
      Return _qU
    End Get
    Set(ByVal value As String)
      _qU = value
    End Set
  End Property

  Private _descriptionText As String
  Public Property DescriptionText() As String
    Get
      Return _descriptionText
    End Get
    Set(ByVal value As String)
      _descriptionText = value
    End Set
  End Property

  Private _group As String
  Public Property Group() As String
    Get
      Return _group
    End Get
    Set(ByVal value As String)
      _group = value
    End Set
  End Property

  Private _rNoPart As String
  Public Property RNoPart() As String
    Get
      Return _rNoPart
    End Get
    Set(ByVal value As String)
      _rNoPart = value
    End Set
  End Property

  Private _ctlgID As String
  Public Property CtlgID() As String
    Get
      Return _ctlgID
    End Get
    Set(ByVal value As String)
      _ctlgID = value
    End Set
  End Property

  Private _ctlgCode As String
  Public Property CtlgCode() As String
    Get
      Return _ctlgCode
    End Get
    Set(ByVal value As String)
      _ctlgCode = value
    End Set
  End Property


  Private _wCtg As String
  Public Property WCtg() As String
    Get
      Return _wCtg
    End Get
    Set(ByVal value As String)
      _wCtg = value
    End Set
  End Property

  ''' <summary>
  ''' Set by setStlbIdent from the parsed identifier and written in front of the string getStlbIdent
  ''' returns.
  ''' </summary>
  Private _grpID As String
  Public Property GrpID() As String
    Get
      Return _grpID
    End Get
    Set(ByVal value As String)
      _grpID = value
    End Set
  End Property

  Private _basisPrice As String
  Public Property BasisPrice() As String
    Get
      Return _basisPrice
    End Get
    Set(ByVal value As String)
      _basisPrice = value
    End Set
  End Property

  Private _wCtgCaption As String
  Public Property WCtgCaption() As String
    Get
      Return _wCtgCaption
    End Get
    Set(ByVal value As String)
      _wCtgCaption = value
    End Set
  End Property

  Private _isValid As Boolean
  Public Property IsValid() As Boolean
    Get
      Return _isValid
    End Get
    Set(ByVal value As Boolean)
      _isValid = value
    End Set
  End Property

  ''' <summary>
  ''' Created with the object and exposed read-only, so the reference is never Nothing; callers
  ''' change only its contents.
  ''' </summary>
  Private _catalogs As New Collection
  Public ReadOnly Property Catalogs() As Collection
    Get
      Return _catalogs
    End Get
  End Property

  ''' <summary>
  ''' Read by getStlbIdent, which casts every entry to DBDStlbBauIdent, so only items of that type
  ''' may be added.
  ''' </summary>
  Private _stlbBauIdent As New Collection
  Public ReadOnly Property StlbBauIdent() As Collection
    Get
      Return _stlbBauIdent
    End Get
  End Property

  Private _qtyMathTerm As String
  Public Property QtyMathTerm() As String
    Get
      Return _qtyMathTerm
    End Get
    Set(ByVal value As String)
      _qtyMathTerm = value
    End Set
  End Property

  Private _version As String
  Public Property Version() As String
    Get
      Return _version
    End Get
    Set(ByVal value As String)
      _version = value
    End Set
  End Property

  Private _langtext As String
  Public Property Langtext() As String
    Get
      Return _langtext
    End Get
    Set(ByVal value As String)
      _langtext = value
    End Set
  End Property

  Private _kurztextSTLBBau As String
  Public Property KurztextSTLBBau() As String
    Get
      Return _kurztextSTLBBau
    End Get
    Set(ByVal value As String)
      _kurztextSTLBBau = value
    End Set
  End Property

  Private _preisSTLBBau As String
  Public Property PreisSTLBBau() As String
    Get
      Return _preisSTLBBau
    End Get
    Set(ByVal value As String)
      _preisSTLBBau = value
    End Set
  End Property

  Private _productGUID As String
  Public Property ProductGUID() As String
    Get
      Return _productGUID
    End Get
    Set(ByVal value As String)
      _productGUID = value
    End Set
  End Property


  Private _catalogName As String
  Public Property CatalogName() As String
    Get
      Return _catalogName
    End Get
    Set(ByVal value As String)
      _catalogName = value
    End Set
  End Property

  Private _versionYear As String
  Public Property VersionYear() As String
    Get
      Return _versionYear
    End Get
    Set(ByVal value As String)
      _versionYear = value
    End Set
  End Property

  Private _versionMonth As String
  Public Property VersionMonth() As String
    Get
      Return _versionMonth
    End Get
    Set(ByVal value As String)
      _versionMonth = value
    End Set
  End Property


  Private _isComplete As String
  Public Property IsComplete() As String
    Get
      Return _isComplete
    End Get
    Set(ByVal value As String)
      _isComplete = value
    End Set
  End Property


  Private _Taxonomies As New Collection
  Public ReadOnly Property Taxonomies() As Collection
    Get
      Return _Taxonomies
    End Get
  End Property


  ''' <summary>
  ''' Parses the identifier into DBDStlbBauIdent items and replaces the contents of parSTLBBauIdents
  ''' with them. It returns True only when at least one item was produced. It returns False on an
  ''' empty input, a wrong section count or a bad flag, and leaves the collection untouched in those
  ''' cases.
  ''' </summary>
  Public Function setStlbIdent(ByVal parStlbIdent As String, ByRef parSTLBBauIdents As Collection) As Boolean

    Dim stlbIdent As String = parStlbIdent.Trim
    Dim bopStlbKey As String = ""
    Dim stlbGrpID As String = ""
    Dim identRumpf As String = ""

    Dim artChrIdentLiTextergaenzung As String = ""
    Dim textBeforeTextergaenzungLi As String = ""
    Dim plannerOrBidderLi As String = ""
    Dim startEndPosTextergaenzungLi As String = ""
    Dim stlbTextZeileValueLi As String = ""
    Dim textAfterTextergaenzungLi As String = ""
    Dim textPartItemLi As String = ""

    ' An empty or all-blank identifier yields False before any state changes.
    If stlbIdent Is Nothing OrElse stlbIdent.Length <= 0 Then
      setStlbIdent = False
      Exit Function
    End If

    Dim hasTextergaenzung As Boolean = False
    If stlbIdent.Contains(Chr(157)) Then
      ' With a text supplement the string must split into exactly eight Chr(157) sections, the key
      ' section plus seven parallel lists; any other count rejects the whole identifier.
      Dim bopTextGaenzungsteile() As String = stlbIdent.Split(New Char() {Chr(157)})
      If bopTextGaenzungsteile.Length <> 8 Then
        If System.Diagnostics.Debugger.IsAttached Then
          MsgBox("DBDPosition->setSTLBIdent: Der übergebene IDENTString ist mit Textergänzung hat aber nicht " & 8 _
                                        & " durch BP_BOPPEL" & "getrennte Teilstücke. Der Ident wird daher nicht aufgeschlüsselt und in die DBDStlbBauIdent-Collection zurückgeschrieben.")
        End If
        setStlbIdent = False
        Exit Function
      End If
      hasTextergaenzung = True
      ' Teil1 bis Teiln ohne Textergänzung abspeichern
      bopStlbKey = bopTextGaenzungsteile(0).Trim
      ' A trailing "||" is dropped so the last triple does not produce an empty entry, e.g.
      ' "G1||A|1|X||" becomes "G1||A|1|X", which is the form getStlbIdent emits.
      If bopStlbKey.EndsWith("||") Then
        bopStlbKey = bopStlbKey.Substring(0, bopStlbKey.Length - "||".Length)
      End If
      ' Text before the first "||" is the group ID and the rest is the body of triples; a key with
      ' no "||" is taken as a bare group ID with an empty body.
      Dim ypos As Integer = bopStlbKey.IndexOf("||")
      If ypos < 0 Then
        stlbGrpID = bopStlbKey
      Else
        stlbGrpID = bopStlbKey.Substring(0, ypos)
        identRumpf = bopStlbKey.Substring(ypos + 2)
      End If
      artChrIdentLiTextergaenzung = bopTextGaenzungsteile(1).Trim
      ' Sections 2, 5 and 6 are not trimmed because they carry text whose surrounding spaces are
      ' kept.
      textBeforeTextergaenzungLi = bopTextGaenzungsteile(2)
      plannerOrBidderLi = bopTextGaenzungsteile(3).Trim
      startEndPosTextergaenzungLi = bopTextGaenzungsteile(4).Trim
      stlbTextZeileValueLi = bopTextGaenzungsteile(5)
      textAfterTextergaenzungLi = bopTextGaenzungsteile(6)
      textPartItemLi = bopTextGaenzungsteile(7).Trim

    Else
      bopStlbKey = stlbIdent.Trim
      If bopStlbKey.EndsWith("||") Then
        bopStlbKey = bopStlbKey.Substring(0, bopStlbKey.Length - "||".Length)
      End If
      Dim ypos As Integer = bopStlbKey.IndexOf("||")
      ' Without a supplement the key is expected to contain "||"; "G1||A|1|X" gives group "G1" and
      ' body "A|1|X".
      stlbGrpID = bopStlbKey.Substring(0, ypos)
      identRumpf = bopStlbKey.Substring(ypos + 2)
    End If

    ' A differing earlier group ID only raises a message under the debugger; the stored value is
    ' still replaced below.
    If Not _grpID Is Nothing AndAlso _grpID.Trim <> "" Then
      If _grpID.Trim <> stlbGrpID.Trim Then
        If System.Diagnostics.Debugger.IsAttached Then
          MsgBox("DBDPosition->setSTLBIdent: Der übergebene IDENTString ist mit Textergänzung hat aber nicht " & 8 _
                        & " durch BP_BOPPEL" & "getrennte Teilstücke. Der Ident wird daher nicht aufgeschlüsselt und in die DBDStlbBauIdent-Collection zurückgeschrieben.")
        End If
      End If
    End If
    ' An empty parsed group ID keeps the previous _grpID.
    If Not stlbGrpID.Trim = "" Then
      _grpID = stlbGrpID.Trim
    End If

    Dim stlbIdentsOhneTextergaenzung As Collection = Nothing


    Dim bopTextergaenzungsteilen() As String = Nothing
    Dim artChrIdentsLi() As String = Nothing
    Dim textBeforeTextergaenzungsLi() As String = Nothing
    Dim plannerOrBidderLis() As String = Nothing
    Dim startEndPosTextergaenzungsLi() As String = Nothing
    Dim stlbTextZeileValuesLi() As String = Nothing
    Dim textAfterTextergaenzungsLi() As String = Nothing
    Dim textPartItemsLi() As String = Nothing

    ' Triples are separated by "||" and their fields by "|", so the body is split on "||" first,
    ' e.g. "A|1|X||B|2|Y" gives "A|1|X" and "B|2|Y".
    identRumpf = identRumpf.Replace("||", Chr(157))
    bopTextergaenzungsteilen = identRumpf.Split(New Char() {Chr(157)})

    If hasTextergaenzung Then
      ' Sections 1, 2, 3, 5, 6 and 7 are indexed in parallel, so entry i in each belongs to the
      ' i-th supplement identifier; they are expected to have the same length.
      artChrIdentsLi = artChrIdentLiTextergaenzung.Split(","c)
      For i As Integer = 0 To artChrIdentsLi.Length - 1
        artChrIdentsLi(i) = artChrIdentsLi(i).Trim
      Next
      textBeforeTextergaenzungsLi = textBeforeTextergaenzungLi.Split("|"c)
      plannerOrBidderLis = plannerOrBidderLi.Split("|"c)
      For i As Integer = 0 To plannerOrBidderLis.Length - 1
        plannerOrBidderLis(i) = plannerOrBidderLis(i).Trim
      Next
      ' Start and end positions come as a flat list of pairs, so entry i owns indexes 2i and 2i+1,
      ' e.g. "3,7,10,12" gives entry 1 start "10" and end "12".
      startEndPosTextergaenzungsLi = startEndPosTextergaenzungLi.Split(","c)
      For i As Integer = 0 To startEndPosTextergaenzungsLi.Length - 1
        startEndPosTextergaenzungsLi(i) = startEndPosTextergaenzungsLi(i).Trim
      Next
      stlbTextZeileValuesLi = stlbTextZeileValueLi.Split("|"c)

      ' Values are written wrapped in single quotes by getStlbIdent; one leading and one trailing
      ' quote are removed, e.g. "'abc'" becomes "abc".
      For i As Integer = 0 To stlbTextZeileValuesLi.Length - 1
        If stlbTextZeileValuesLi(i).StartsWith("'") Then
          stlbTextZeileValuesLi(i) = stlbTextZeileValuesLi(i).Substring(1)
        End If
        If stlbTextZeileValuesLi(i).EndsWith("'") Then
          stlbTextZeileValuesLi(i) = stlbTextZeileValuesLi(i).Substring(0, stlbTextZeileValuesLi(i).Length - 1)
        End If
      Next
      textAfterTextergaenzungsLi = textAfterTextergaenzungLi.Split("|"c)

      ' Each flag must be "0" or "-1" after trimming; any other value rejects the whole identifier
      ' and returns False.
      textPartItemsLi = textPartItemLi.Split("|"c)
      For i As Integer = 0 To textPartItemsLi.Length - 1
        textPartItemsLi(i) = textPartItemsLi(i).Trim
        If Not textPartItemsLi(i) = "0" AndAlso Not textPartItemsLi(i) = "-1" Then
          If System.Diagnostics.Debugger.IsAttached Then
            MsgBox("DBDPosition->setSTLBIdent->: Der IDENTString ist mit Textergänzung hat aber im letzten Abschnitt, ob numerisch (-1) oder normal (0) etwas anderes " _
                                           & "als ""0""oder""-1""hinterlegt!!!")
          End If
          setStlbIdent = False
          Exit Function
        End If
      Next
    End If

    ' Each body part becomes one item from its three fields: ArtChrIdent, ArtChIdx and ChVIdent in
    ' that order.
    For Each partItem As String In bopTextergaenzungsteilen
      Dim stlbPartYTeile() As String = partItem.Split("|"c)
      ' A part without exactly three fields is skipped; the rest of the identifier is still
      ' processed.
      If stlbPartYTeile.Length <> 3 Then
        If System.Diagnostics.Debugger.IsAttached Then
          MsgBox("DBDPosition->setStlbIdent(): Es wurde ein kaputter STLB-Bau-Ident-String übergeben!!!", vbMsgBoxSetForeground, "RENROVEL->bpDBDElemente.dll")
        End If
        Continue For
      End If

      ' A part with any empty field is skipped as well.
      Dim hasEmptyPart As Boolean = False
      For Each stlbPartYTeil As String In stlbPartYTeile
        If stlbPartYTeil Is Nothing OrElse stlbPartYTeil = "" Then
          hasEmptyPart = True
          Exit For
        End If
      Next
      If hasEmptyPart Then
        hasEmptyPart = False
        If System.Diagnostics.Debugger.IsAttached Then
          MsgBox("DBDPosition->setStlbIdent(): Es wurde ein kaputter STLB-Bau-Ident-String übergeben!!!", vbMsgBoxSetForeground, "RENROVEL->bpDBDElemente.dll")
        End If
        Continue For
      End If

      Dim artChrIdent As String = ""
      Dim artChIdx As String = ""
      Dim chvIdent As String = ""

      artChrIdent = stlbPartYTeile(0).Trim
      artChIdx = stlbPartYTeile(1).Trim
      chvIdent = stlbPartYTeile(2).Trim
      Dim aStlbBauIdent As New DBDStlbBauIdent

      aStlbBauIdent.ArtChrIdent = artChrIdent
      aStlbBauIdent.ArtChIdx = artChIdx
      aStlbBauIdent.ChVIdent = chvIdent

      ''aber: wenn der in der Teiltabelle stehende Abschnitt ein mit Textergänzung ist,
      ''dann werden hier die Buchstaben und Zahlen hinter dem
      ''Komma in der Liste bopISChrIdent aufgeschlüsselt, wo man dann sehen kann, ob's eine Textergänzung
      ''im ersten, zweiten oder nternen Abschnitt sowie welchen Wert diese Textergänzung hat.
      If hasTextergaenzung Then
        ' The triple is matched to supplement entries by ArtChrIdent; the first equal entry wins.
        Dim liIndex As Integer = -1
        For idx As Integer = 0 To artChrIdentsLi.Length - 1
          If artChrIdent = artChrIdentsLi(idx) Then
            liIndex = idx
            Exit For
          End If
        Next

        If liIndex >= 0 Then
          aStlbBauIdent.TextBeforeTextergaenzung = textBeforeTextergaenzungsLi(liIndex)
          aStlbBauIdent.PLANERorBIDDER = plannerOrBidderLis(liIndex)
          aStlbBauIdent.StartPosTextergaenzung = startEndPosTextergaenzungsLi(liIndex * 2)
          aStlbBauIdent.EndPosTextergaenzung = startEndPosTextergaenzungsLi(liIndex * 2 + 1)
          aStlbBauIdent.STLBTextPartItemValue = stlbTextZeileValuesLi(liIndex)
          aStlbBauIdent.TextAfterTextergaenzung = textAfterTextergaenzungsLi(liIndex)
          aStlbBauIdent.TextPartItemType = textPartItemsLi(liIndex)
        Else
          ' Triples without a matching supplement entry get empty start and end positions.
          aStlbBauIdent.StartPosTextergaenzung = ""
          aStlbBauIdent.EndPosTextergaenzung = ""
        End If
      End If
      If stlbIdentsOhneTextergaenzung Is Nothing Then
        stlbIdentsOhneTextergaenzung = New Collection
      End If
      stlbIdentsOhneTextergaenzung.Add(aStlbBauIdent)
    Next
    ' Entries flagged "0" have no triple in the body, so each becomes an extra item carrying only
    ' supplement data, appended after all triple items. ArtChIdx and ChVIdent stay unset on these
    ' items.
    If hasTextergaenzung Then
      For i As Integer = 0 To textPartItemsLi.Length - 1
        If textPartItemsLi(i) = "0" Then
          Dim aStlbBauIdent As New DBDStlbBauIdent
          aStlbBauIdent.ArtChrIdent = artChrIdentsLi(i)
          aStlbBauIdent.TextBeforeTextergaenzung = textBeforeTextergaenzungsLi(i)
          aStlbBauIdent.PLANERorBIDDER = plannerOrBidderLis(i)
          aStlbBauIdent.StartPosTextergaenzung = startEndPosTextergaenzungsLi(i * 2)
          aStlbBauIdent.EndPosTextergaenzung = startEndPosTextergaenzungsLi(i * 2 + 1)
          aStlbBauIdent.STLBTextPartItemValue = stlbTextZeileValuesLi(i)
          aStlbBauIdent.TextAfterTextergaenzung = textAfterTextergaenzungsLi(i)
          aStlbBauIdent.TextPartItemType = textPartItemsLi(i)
          If stlbIdentsOhneTextergaenzung Is Nothing Then
            stlbIdentsOhneTextergaenzung = New Collection
          End If
          stlbIdentsOhneTextergaenzung.Add(aStlbBauIdent)
        End If
      Next
    ElseIf Not stlbIdentsOhneTextergaenzung Is Nothing Then
      ' Without a supplement, every item's start and end positions are set to empty strings.
      For Each subPart As DBDStlbBauIdent In stlbIdentsOhneTextergaenzung

        subPart.StartPosTextergaenzung = ""
        subPart.EndPosTextergaenzung = ""
      Next
    End If

    ' The caller's collection is cleared and refilled only when something was parsed. Items keep
    ' their order: body triples first, then "0" entries.
    If Not stlbIdentsOhneTextergaenzung Is Nothing Then
      parSTLBBauIdents.Clear()
      For Each parStlbBauIdent As DBDStlbBauIdent In stlbIdentsOhneTextergaenzung
        parSTLBBauIdents.Add(parStlbBauIdent)
      Next
      setStlbIdent = True
    End If

  End Function

  ''' <summary>
  ''' Builds the identifier string from StlbBauIdent; it returns an empty string when the collection
  ''' is empty or no item has type "", "0" or "-1".
  ''' </summary>
  Public Function getStlbIdent() As String

    getStlbIdent = ""
    Dim returnedIdentString As String = ""
    Dim identRumpf As String = ""
    Dim bopISChrIdent As String = ""
    Dim bopISTextBeforeTextergaenzung As String = ""
    Dim bopISPlannerOrBidder As String = ""
    Dim bopISStartEndPosTextergaenzung As String = ""
    Dim bopStlbTextZeilenValue As String = ""
    Dim bopTextAfterTextergaenzung As String = ""
    Dim bopTextPartItem As String = ""
    Dim textPartItemFound As Boolean = False
    Dim textergaenzungGefunden As Boolean = False
    ' Items are sorted by TextPartItemType. "" goes only into the body, "0" only into the
    ' supplement lists, and "-1" into both. Items with any other type are left out.
    For Each item As DBDStlbBauIdent In Me.StlbBauIdent

      ' Set by the first item, so it records only that the collection is not empty.
      If Not textPartItemFound Then
        textPartItemFound = True
      End If

      If item.TextPartItemType = "" Then
        ' Each triple is written as "art|idx|chv||", so the body keeps a trailing "||" that
        ' setStlbIdent later strips.
        identRumpf = identRumpf & item.ArtChrIdent & "|"
        identRumpf = identRumpf & item.ArtChIdx & "|"
        identRumpf = identRumpf & item.ChVIdent & "|"
        identRumpf = identRumpf & "|"
      ElseIf item.TextPartItemType = "0" Then
        ' Supplement lists grow by one entry per item, keeping the parallel order that
        ' setStlbIdent indexes by position.
        textergaenzungGefunden = True
        bopISChrIdent = bopISChrIdent & item.ArtChrIdent & ","
        bopISTextBeforeTextergaenzung = bopISTextBeforeTextergaenzung & item.TextBeforeTextergaenzung & "|"
        bopISPlannerOrBidder = bopISPlannerOrBidder & item.PLANERorBIDDER & "|"
        bopISStartEndPosTextergaenzung = bopISStartEndPosTextergaenzung & item.StartPosTextergaenzung & "," & item.EndPosTextergaenzung & ","
        bopStlbTextZeilenValue = bopStlbTextZeilenValue & "'" & item.STLBTextPartItemValue & "'|"
        bopTextAfterTextergaenzung = bopTextAfterTextergaenzung & item.TextAfterTextergaenzung & "|"
        bopTextPartItem = bopTextPartItem & item.TextPartItemType & "|"
      ElseIf item.TextPartItemType = "-1" Then
        ' A "-1" item appears both as a triple in the body and as a supplement entry, which lets
        ' setStlbIdent match it by ArtChrIdent.
        textergaenzungGefunden = True
        identRumpf = identRumpf & item.ArtChrIdent & "|"
        identRumpf = identRumpf & item.ArtChIdx & "|"
        identRumpf = identRumpf & item.ChVIdent & "|"
        identRumpf = identRumpf & "|"
        bopISChrIdent = bopISChrIdent & item.ArtChrIdent & ","
        bopISTextBeforeTextergaenzung = bopISTextBeforeTextergaenzung & item.TextBeforeTextergaenzung & "|"
        bopISPlannerOrBidder = bopISPlannerOrBidder & item.PLANERorBIDDER & "|"
        bopISStartEndPosTextergaenzung = bopISStartEndPosTextergaenzung & item.StartPosTextergaenzung & "," & item.EndPosTextergaenzung & ","
        bopStlbTextZeilenValue = bopStlbTextZeilenValue & "'" & item.STLBTextPartItemValue & "'|"
        bopTextAfterTextergaenzung = bopTextAfterTextergaenzung & item.TextAfterTextergaenzung & "|"
        bopTextPartItem = bopTextPartItem & item.TextPartItemType & "|"
      End If
    Next
    ' The leading "||" separates the body from the group ID added at the end.
    If Not identRumpf = "" Then
      identRumpf = "||" & identRumpf
    End If
    ' Each list ends with a separator after its last entry; one trailing separator is removed so
    ' that splitting yields no empty final entry.
    If Not bopISChrIdent = "" Then
      If bopISChrIdent.EndsWith(",") Then
        bopISChrIdent = bopISChrIdent.Substring(0, bopISChrIdent.Length - 1)
      End If
    End If

    If Not bopISTextBeforeTextergaenzung = "" Then
      If bopISTextBeforeTextergaenzung.EndsWith("|") Then
        bopISTextBeforeTextergaenzung = bopISTextBeforeTextergaenzung.Substring(0, bopISTextBeforeTextergaenzung.Length - 1)
      End If
    End If
    If Not bopISPlannerOrBidder = "" Then
      If bopISPlannerOrBidder.EndsWith("|") Then
        bopISPlannerOrBidder = bopISPlannerOrBidder.Substring(0, bopISPlannerOrBidder.Length - 1)
      End If
    End If
    ' Pairs were appended as "start,end,", so two items give "s1,e1,s2,e2".
    If Not bopISStartEndPosTextergaenzung = "" Then
      If bopISStartEndPosTextergaenzung.EndsWith(",") Then
        bopISStartEndPosTextergaenzung = bopISStartEndPosTextergaenzung.Substring(0, bopISStartEndPosTextergaenzung.Length - 1)
      End If
    End If
    If Not bopStlbTextZeilenValue = "" Then
      If bopStlbTextZeilenValue.EndsWith("|") Then
        bopStlbTextZeilenValue = bopStlbTextZeilenValue.Substring(0, bopStlbTextZeilenValue.Length - 1)
      End If
    End If
    If Not bopTextAfterTextergaenzung = "" Then
      If bopTextAfterTextergaenzung.EndsWith("|") Then
        bopTextAfterTextergaenzung = bopTextAfterTextergaenzung.Substring(0, bopTextAfterTextergaenzung.Length - 1)
      End If
    End If

    If Not bopTextPartItem = "" Then
      If bopTextPartItem.EndsWith("|") Then
        bopTextPartItem = bopTextPartItem.Substring(0, bopTextPartItem.Length - 1)
      End If
    End If

    ' With a supplement, the body and seven lists are joined by Chr(157) into the eight sections
    ' setStlbIdent requires; otherwise the body alone is returned.
    If textPartItemFound Then
      If textergaenzungGefunden Then
        returnedIdentString = identRumpf & Chr(157) & bopISChrIdent & Chr(157) & bopISTextBeforeTextergaenzung & Chr(157) & bopISPlannerOrBidder & Chr(157) & bopISStartEndPosTextergaenzung
        returnedIdentString = returnedIdentString & Chr(157) & bopStlbTextZeilenValue & Chr(157) & bopTextAfterTextergaenzung & Chr(157) & bopTextPartItem
      Else
        returnedIdentString = identRumpf
      End If
    End If
    ' For example, group "G1" and one plain item A,1,X give "G1||A|1|X||".
    If Not returnedIdentString = "" Then
      getStlbIdent = _grpID & returnedIdentString
    End If
  End Function
End Class
