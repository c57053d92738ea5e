Option Explicit On
Option Strict On

''' <summary>
''' GAEB-Element: an item with unit, prices and texts. The MDI import keeps one of them per element
''' number in its cache; the tree holds it through a ClassEleStruktur for each place it is used.
''' </summary>
Public Class ClassElement
    Inherits ClassEleItem
    Implements IClassElement

    Public Property Faktor As Double Implements IClassElement.Faktor
    Public Property Menge As Double Implements IClassElement.Menge
    Public Property Einheit As String Implements IClassElement.Einheit
    Public Property VonPreis As Double Implements IClassElement.VonPreis
    Public Property MittelPreis As Double Implements IClassElement.MittelPreis
    Public Property BisPreis As Double Implements IClassElement.BisPreis
    Public Property KG276 As String Implements IClassElement.KG276
    Public Property KomplexBeschreibung As String Implements IClassElement.KomplexBeschreibung
    Public Property PreisHinweis As String Implements IClassElement.PreisHinweis
    Public Property GesamtPreis As Double Implements IClassElement.GesamtPreis
    Public Property Preis As Double Implements IClassElement.Preis
    Public Property Langtext As String Implements IClassElement.Langtext
End Class
