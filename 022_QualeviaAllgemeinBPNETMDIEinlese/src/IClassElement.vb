Option Explicit On
Option Strict On

''' <summary>
''' GAEB-Element: Hat einen Specifier und eine Liste von Preisvorschlägen
''' </summary>
''' <remarks>
''' Dim Element as ClassElement
''' Element.KomplexBeschreibung="Komplettes Element mit vielen Eigenschaften in einer Textform"
''' </remarks>
Public Interface IClassElement
    Inherits IClassEleItem

#Region " Properties "

    ''' <summary>
    ''' The MDI import fills these from bracketed tags of the same name, parsing numbers with CDbl
    ''' in the current culture. [MITTELPREIS] sets both MittelPreis and Preis.
    ''' </summary>
    Property Faktor() As Double
    Property Menge() As Double
    Property Einheit() As String
    Property VonPreis() As Double
    Property MittelPreis() As Double
    Property BisPreis() As Double
    Property KG276() As String
    Property KomplexBeschreibung() As String
    Property PreisHinweis() As String
    Property GesamtPreis() As Double
    Property Preis() As Double
    Property Langtext() As String

#End Region


End Interface
