Imports Qualevia.Allgemein.XMLKonstanten
Imports Qualevia.Allgemein.Translation

Module modMDIEinlesen

    ''' <summary>
    ''' Starts as Nothing, so any code using it must create it first.
    ''' </summary>
    Private PosCol As Collection = Nothing

End Module
