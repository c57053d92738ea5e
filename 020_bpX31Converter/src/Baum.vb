''' <summary>
''' The root of the bill-of-quantities tree: it holds the writer that every node below reaches through
''' GAEBWriter, and files each DA11 line under its BoQ levels and item.
''' </summary>
Class Baum
    Inherits Knoten

    Private ReadOnly _GAEBWriter As GAEBCreator

    Public Sub New(Writer As GAEBCreator)
        _GAEBWriter = Writer
    End Sub

    Public Overrides ReadOnly Property GAEBWriter As GAEBCreator
        Get
            Return _GAEBWriter
        End Get
    End Property

    ''' <summary>Blank lines are skipped; a malformed line throws.</summary>
    Public Sub CreateHier(sLine As String, sHeaderline As String)
        If String.IsNullOrWhiteSpace(sLine) Then Return
        Dim Da11Info As New DA11Infos(sLine, sHeaderline)
        CreateHierarchy(Da11Info.HierNrs, Da11Info.PosNr, Da11Info)
    End Sub
End Class
