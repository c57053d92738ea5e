''' <summary>
''' Serializable record of where text sits on rendered pages: a start and end page, the text's top,
''' bottom, left and width in millimetres, the page and header heights, a document number and an
''' integer info value. The attribute lets BinaryFormatter, as used by ClassSerializer, write and
''' read instances.
''' </summary>
<Serializable()> _
Public Class ClassRtfSizeInfo
    Property MultiDocNumber As Integer
    Property StartPage As Integer
    Property EndPage As Integer
    Property TextTopMM As Double
    Property TextBottomMM As Double
    Property TextLeftMM As Double
    Property TextWidthMM As Double
    Property PageHeightMM As Double
    Property HeaderHeightMM As Double
    Property DataInfo As Integer

    ''' <summary>
    ''' The document number is the first argument but is assigned last; StartSeite and EndeSeite
    ''' fill StartPage and EndPage.
    ''' </summary>
    Public Sub New(ByVal MultiDocumentNumber As Integer, _
                   ByVal StartSeite As Integer, _
                   ByVal EndeSeite As Integer, _
                   ByVal TextTop As Double, _
                   ByVal TextBottom As Double, _
                   ByVal TextLeft As Double, _
                   ByVal TextWidth As Double, _
                   ByVal PageHeight As Double, _
                   ByVal HeaderHeight As Double, _
                   ByVal Info As Integer)
        StartPage = StartSeite
        EndPage = EndeSeite
        TextTopMM = TextTop
        TextBottomMM = TextBottom
        TextLeftMM = TextLeft
        TextWidthMM = TextWidth
        PageHeightMM = PageHeight
        HeaderHeightMM = HeaderHeight
        DataInfo = Info
        MultiDocNumber = MultiDocumentNumber
    End Sub
End Class
