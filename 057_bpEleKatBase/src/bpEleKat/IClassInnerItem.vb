' Declares the settable members that an inner item implementation must provide: source
' identifiers, texts, number, type and unit, three price values plus price and total, two KG276
' codes, quantity, status, file, area, price column and sort number.
Namespace bpEleKat
  Public Interface IClassInnerItem

    Property StammSelektionsNr As String

    Property StammLB As String

    Property StammKey As String

    Property StammId As String

    Property StammTextQuelle As String

    Property ZeitWert As Double

    Property Langtext As String

    Property Hinweistext As String

    Property Nummer As String

    Property Kurztext As String

    Property Typ As String

    Property Faktor As Double

    Property Einheit As String

    ''' <summary>
    ''' The interface enforces no ordering or relation among VonPreis, MittelPreis, BisPreis, Preis
    ''' and GesamtPreis.
    ''' </summary>
    Property VonPreis As Double

    Property MittelPreis As Double

    Property BisPreis As Double

    Property KG276 As String

    Property KG276_2018 As String

    Property KomplexBeschreibung As String

    Property PreisHinweis As String

    Property GesamtPreis As Double

    Property Preis As Double

    Property PreisDatum As DateTime

    Property Menge As Double

    Property PosStatus As String

    Property Datei1 As String

    Property Bereich As String

    Property Preisspalte As Integer

    Property SortNumber As Integer

  End Interface
End Namespace
