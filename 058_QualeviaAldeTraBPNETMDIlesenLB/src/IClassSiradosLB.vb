''' <summary>
''' Interface für LB. Behandlung mit dem Programm Sirados
''' </summary>
Public Interface IClassSiradosLB
#Region "Public Properties"
    ''' <summary>
    ''' Typed as String, so any leading zeros and separators in the number stay intact.
    ''' </summary>
    Property Nummer() As String
    Property Kurztext() As String
    Property Hinweistext() As String

    Property Langtext() As String

    ''' <summary>
    ''' SIRADOs vergibt eine PositionsNumerierung, sie setzt sich zusammen aus
    ''' 001.001.0.001 ... und wird von SIRADOs in jedem LB jedes LG und jeder OZ vergeben
    ''' </summary>
    ''' <returns></returns>
    Property PositionsNummer() As String

    ''' <summary>
    ''' SIRADOs vergibt eine durchlaufende OZ-Nummer. 1 - ...
    ''' </summary>
    ''' <returns></returns>
    Property PositionsID() As String

    Property Einheit() As String

    ''' <summary>
    ''' KostenGruppe nach DIN 276
    ''' </summary>
    ''' <returns></returns>
    Property KG276() As String

    Property KG276_2018() As String

    Property Zeit() As Double

    ''' <summary>
    ''' The interface does not check the price range, so implementers cannot rely on vonPreis,
    ''' MittelPreis and BisPreis being ordered.
    ''' </summary>
    Property vonPreis() As Double


    Property MittelPreis() As Double

    Property BisPreis() As Double

    Property Kalkulationspreis() As Double

    Property Material() As Double

    Property Lohn() As Double

    Property Geraet() As Double

    Property Level() As Integer

    Property Stichwort() As String

#End Region

End Interface
