''' <summary>
''' Dieses Objekt enthält alle Export-Optionen zur Übergabe an die AdeApi.
''' </summary>
Public Class AdeExportOptions
    'Request-Parameter-Namen und Werte für String-Enumerations
    Private Const mFormatName As String = "format"
    ''' <summary>
    ''' Each value below is sent as the value of the "format" request parameter, and ToParamList
    ''' maps every handled AdeExportFormat member to exactly one of them.
    ''' </summary>
    Private Const mFormatValueOrcaGaebXml As String = "orca_gaebxml"
    Private Const mFormatValueGaebXml As String = "gaebxml"
    Private Const mFormatValueGaeb2000 As String = "gaeb2000"
    Private Const mFormatValueGaeb90 As String = "gaeb90"
    Private Const mFormatValueDatanorm As String = "datanorm5"
    Private Const mFormatValueONorm As String = "onorm"
    Private Const mFormatValueText As String = "text"
    Private Const mFormatValuePdf As String = "pdf"
    Private Const mFormatValueWord As String = "word"
    Private Const mFormatValueWord97 As String = "word97"
    Private Const mFormatValueExcel As String = "excel"
    <Obsolete("Altes XML-Format. Soll nicht mehr verwendet werden")>
    Private Const mFormatValueXmlDb As String = "xmldb"
    ''' <summary>
    ''' Names of the optional flag parameters; ToParamList adds a flag only when its option is set,
    ''' always with the literal value "true", and never sends "false".
    ''' </summary>
    Private Const mCompanyInfoName As String = "withcompanyinfo"
    Private Const mAttachmentsName As String = "withattachments"
    Private Const mEmbedPicturesName As String = "withembeddedpictures"
    Private Const mStructureLimitationName As String = "structurelimitation"
    ''' <summary>
    ''' The GAEB exchange phase is sent under the parameter name "type", with one of the phase
    ''' numbers below as its value.
    ''' </summary>
    Private Const mExchangePhaseName As String = "type"
    Private Const mExchangePhaseD80 As String = "80"
    Private Const mExchangePhaseD81 As String = "81"
    Private Const mExchangePhaseD82 As String = "82"
    Private Const mExchangePhaseD83 As String = "83"

    ''' <summary>
    ''' Backing field for Format; the setter is private, so the value can only come from the
    ''' constructor.
    ''' </summary>
    Private m_Format As AdeExportFormat


    ''' <summary>
    ''' The format is fixed at construction; all other options keep their type defaults (False, 0,
    ''' the enum's zero value) until the caller sets them.
    ''' </summary>
    Public Sub New(format As AdeExportFormat)
        Me.Format = format
    End Sub


    ''' <summary>
    ''' Das Ausgabeformat
    ''' </summary>
    Public Property Format As AdeExportFormat
        Get
            Return m_Format
        End Get
        Private Set(value As AdeExportFormat)
            m_Format = value
        End Set
    End Property

    ''' <summary>
    ''' Die Leistungsbeschreibungsphase des GAEB-Exports
    ''' </summary>
    Public Property GaebExchangePhase As AdeGaebExchangePhase

    ''' <summary>
    ''' Legt fest, ob das Unternehmerinformationssegment inkludiert werden soll oder nicht.
    ''' </summary>
    Public Property IncludeCompanyInfo As Boolean

    ''' <summary>
    ''' Legt fest, ob Dateianhänge und versteckte Dateianhänge inkludiert werden sollen oder nicht
    ''' </summary>
    Public Property IncludeAttachments As Boolean

    ''' <summary>
    ''' Legt fest, ob Bilder in das Exportformular eingebettet werden sollen oder nicht
    ''' </summary>
    Public Property EmbedPictures As Boolean

    ''' <summary>
    ''' Legt fest, die Ebene bis zu der ein Export bei der Orca-Schnittstelle stattfinden soll. 
    ''' Bei 0 werden Export bis zur Blattgliederungsebene gemacht, bei 7 bis zur Positionsinformationen.
    ''' </summary>
    Public Property StructureLimitation As Integer


    ''' <summary>
    ''' Builds a new, ordered request parameter list on each call: format first, then company info,
    ''' attachments, embedded pictures, exchange phase and structure limitation. Later checks depend
    ''' on the resolved format, and the object itself is not modified.
    ''' </summary>
    Public Function ToParamList(
                               ) As IEnumerable(Of KeyValuePair(Of String, String))
        Dim vRetVal As New List(Of KeyValuePair(Of String, String))
        ' A local copy is used so that the GaebXml fallback below also drives the later format
        ' checks without changing the Format property.
        Dim vCurrentFormat As AdeExportFormat = Me.Format

        'Ausgabeformat erfassen
        Select Case vCurrentFormat
            Case AdeExportFormat.GaebXml
                vRetVal.Add(New KeyValuePair(Of String, String)(mFormatName, mFormatValueGaebXml))

            Case AdeExportFormat.OrcaGaebXml
                vRetVal.Add(New KeyValuePair(Of String, String)(mFormatName, mFormatValueOrcaGaebXml))

            Case AdeExportFormat.ONorm
                vRetVal.Add(New KeyValuePair(Of String, String)(mFormatName, mFormatValueONorm))

            Case AdeExportFormat.Gaeb90
                vRetVal.Add(New KeyValuePair(Of String, String)(mFormatName, mFormatValueGaeb90))

            Case AdeExportFormat.Gaeb2000
                vRetVal.Add(New KeyValuePair(Of String, String)(mFormatName, mFormatValueGaeb2000))

            Case AdeExportFormat.Datanorm
                vRetVal.Add(New KeyValuePair(Of String, String)(mFormatName, mFormatValueDatanorm))

            Case AdeExportFormat.Pdf
                vRetVal.Add(New KeyValuePair(Of String, String)(mFormatName, mFormatValuePdf))

            Case AdeExportFormat.Word
                vRetVal.Add(New KeyValuePair(Of String, String)(mFormatName, mFormatValueWord))

            Case AdeExportFormat.Word97
                vRetVal.Add(New KeyValuePair(Of String, String)(mFormatName, mFormatValueWord97))

            Case AdeExportFormat.Excel
                vRetVal.Add(New KeyValuePair(Of String, String)(mFormatName, mFormatValueExcel))

            Case AdeExportFormat.Text
                vRetVal.Add(New KeyValuePair(Of String, String)(mFormatName, mFormatValueText))

            ' Any format without its own case, such as a value outside the enum, is exported as
            ' GAEB XML, and the later checks treat it as GaebXml. For example, such a format with
            ' the default phase yields format=gaebxml and type=81.
            Case Else
                vCurrentFormat = AdeExportFormat.GaebXml
                vRetVal.Add(New KeyValuePair(Of String, String)(mFormatName, mFormatValueGaebXml))

        End Select

        If Me.IncludeCompanyInfo Then
            vRetVal.Add(New KeyValuePair(Of String, String)(mCompanyInfoName, "true"))
        End If

        If Me.IncludeAttachments Then
            vRetVal.Add(New KeyValuePair(Of String, String)(mAttachmentsName, "true"))
        End If

        ' Embedded pictures are requested only for Gaeb2000, GaebXml, OrcaGaebXml and ONorm. For
        ' example, Pdf with EmbedPictures set to True sends no picture parameter at all.
        If Me.EmbedPictures Then
            If vCurrentFormat = AdeExportFormat.Gaeb2000 OrElse
               vCurrentFormat = AdeExportFormat.GaebXml OrElse
               vCurrentFormat = AdeExportFormat.OrcaGaebXml OrElse
               vCurrentFormat = AdeExportFormat.ONorm Then
                vRetVal.Add(New KeyValuePair(Of String, String)(mEmbedPicturesName, "true"))
            End If
        End If

        'Exchange phase
        If vCurrentFormat = AdeExportFormat.Gaeb90 OrElse
               vCurrentFormat = AdeExportFormat.Gaeb2000 OrElse
               vCurrentFormat = AdeExportFormat.GaebXml OrElse
               vCurrentFormat = AdeExportFormat.OrcaGaebXml Then
            ' The phase parameter is added only for the GAEB formats checked above, so ONorm,
            ' Datanorm and the office and text formats never carry a "type" parameter. Default and
            ' any unrecognized phase value both fall back to 81, so every GAEB export sends
            ' exactly one phase.
            Select Case Me.GaebExchangePhase
                Case AdeGaebExchangePhase.D80
                    vRetVal.Add(New KeyValuePair(Of String, String)(mExchangePhaseName, mExchangePhaseD80))
                Case AdeGaebExchangePhase.D81
                    vRetVal.Add(New KeyValuePair(Of String, String)(mExchangePhaseName, mExchangePhaseD81))
                Case AdeGaebExchangePhase.D82
                    vRetVal.Add(New KeyValuePair(Of String, String)(mExchangePhaseName, mExchangePhaseD82))
                Case AdeGaebExchangePhase.D83
                    vRetVal.Add(New KeyValuePair(Of String, String)(mExchangePhaseName, mExchangePhaseD83))
                Case AdeGaebExchangePhase.Default
                    vRetVal.Add(New KeyValuePair(Of String, String)(mExchangePhaseName, mExchangePhaseD81))
                Case Else
                    vRetVal.Add(New KeyValuePair(Of String, String)(mExchangePhaseName, mExchangePhaseD81))
            End Select
        End If

        'Export-StructureLimitation bei Orca-GaebXml
        If vCurrentFormat = AdeExportFormat.OrcaGaebXml Then
            ' The limitation is clamped to the range 0 to 7 before sending: -3 becomes "0", 12
            ' becomes "7" and 5 stays "5". It is sent only for OrcaGaebXml, so other formats
            ' ignore the property.
            Dim structureLimit As Integer = Me.StructureLimitation
            If structureLimit < 0 Then structureLimit = 0
            If structureLimit > 7 Then structureLimit = 7
            vRetVal.Add(New KeyValuePair(Of String, String)(mStructureLimitationName, structureLimit.ToString))
        End If

        ' The list is typed as IEnumerable, but callers receive the List instance itself.
        Return vRetVal
    End Function
End Class
