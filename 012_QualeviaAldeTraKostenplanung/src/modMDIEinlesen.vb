Imports Qualevia.Allgemein.XMLKonstanten
Imports Qualevia.Allgemein.Translation

Module modMDIEinlesen

    ''' <summary>
    ''' Starts as Nothing, so any code using it must create it first.
    ''' </summary>
    Private PosCol As Collection = Nothing

    ''' <summary>
    ''' Reads an MDI file into a new estimate of the project and returns the estimate's ID (0 when
    ''' none was made). Declared so that its caller compiles; the jobs of [P012C] write it.
    ''' </summary>
    Public Function doTheMDIImport(ByVal parMDIFileName As String, ByVal parKoProjektZiel As cKoProjekt) As Integer
        Throw New NotImplementedException("[P012C] doTheMDIImport")
    End Function

End Module
