' Holds every setting that clsEPSCalc reads, as public fields that XmlSerializer turns into one
' XML string and back. New fills all fields with defaults through InstanceData. ToString and
' Serialize produce the XML, and DeSerialize rebuilds an object from it;
' clsEPSCalc.EPSCalcParamStr uses exactly this pair. Many on/off fields are Integer 0/1, while
' later ones are Boolean, so they appear as numbers or as true/false in the XML.
Imports System.Drawing
Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' XmlSerializer writes each public field as an element, so adding, renaming or retyping a field
''' changes the string format that callers exchange.
''' </summary>
<Serializable(), XmlType("EPSCalcParam")> _
Public Class clsEPSCalcParam

    Public DataDBName As String
    Public sProjekt As String
    ''' <summary>
    ''' The list is created at declaration, so a freshly built object has an empty list rather than
    ''' Nothing.
    ''' </summary>
    Public Bidders As New List(Of clsBidderItem)
    ''' <summary>
    ''' clsEPSCalc.Show returns this value once the window is closed, so whatever the form leaves
    ''' here is the caller's result.
    ''' </summary>
    Public nAction As Integer
    Public sLv As String
    Public bAlle As Integer
    Public sMengenFeld As String
    Public nPreisKZ As Integer
    Public nAnzBieter As Integer
    Public bFuelleFeld1 As Integer
    Public bFuelleFeld2 As Integer
    Public bFuelleFeld3 As Integer
    Public bFuelleFeld4 As Integer
    Public bFuelleProzEP As Integer
    Public bFuelleProzHier As Integer
    Public bFuelleUeber As Integer
    Public bFuelleButtons As Integer
    Public bFuelleStern As Integer
    Public bFuelleSternMax As Integer
    Public bMitProz As Integer
    Public bMitTheo As Integer
    Public bMitMittel As Integer
    Public bMitIdeal As Integer
    Public bMitFestCol As Integer
    Public nAnzBieterPlus As Integer
    Public nMittelBieter As Integer
    Public nIdealBieter As Integer
    Public nAktuelleMaxCols As Integer
    Public bVertikal As Integer
    Public bKompakt As Integer
    Public bRaster As Integer
    Public bZus As Integer
    Public nMaxHier As Integer
    Public bSchnelldruck As Integer
    Public bNotizInEP As Integer
    Public bNotizNr As Integer
    Public bNotizhinweis As Integer
    Public bAusreis As Integer
    Public cyDMAb As Decimal
    Public bMitRowHeaders As Integer
    Public bMitKopf As Integer
    Public sFilter As String
    Public sDruWaehrung As String
    Public nPrintMarginLeft As Integer
    Public sKopf As String
    ''' <summary>
    ''' sFont and sgFontSize go straight into New Font in clsEPSCalc.DoShowForm; a size of zero or
    ''' less makes that constructor throw, which DoShowForm catches and shows as a message box.
    ''' </summary>
    Public sFont As String
    Public sgFontSize As Single
    Public bMitProzInDM As Integer
    Public cyDMAbP As Decimal
    Public lAusreisId As Long
    Public nAusreisBiet As Integer
    Public bSortVertikal As Integer
    Public bNurKomplett As Boolean
    Public sBieterIds As String
    Public sKopf2 As String
    Public sDruDatum As String
    Public lVonHierId As Long
    Public lBisHierId As Long
    Public lColorBill As Long
    Public lColorTeu As Long
    Public lColorHier As Long
    Public bErgaenzungAlsNotiz As Boolean
    ''' <summary>
    ''' clsEPSCalc compares this tag with "LOAD_AGAIN_ORIG" and passes the result as the
    ''' default-layout switch when it builds columns and when it saves their widths.
    ''' </summary>
    Public sEPSTag As String
    Public nNettoSort As Integer
    Public bBieterNrInHeader As Boolean
    Public bBreit4Excel As Boolean
    Public nKalkBieter As Integer
    Public bMitNotAb As Boolean
    Public lBieter100Proz As Long
    Public bMitZus As Boolean
    Public bZusVorweg As Boolean
    Public bColUseQuer As Boolean
    Public sHierIdsWanted As String
    Public nIdealBieter1 As Integer
    Public nIdealBieter2 As Integer
    Public bMitIdealHier As Boolean
    Public bBezugIdeal As Boolean
    Public bIdealVorweg As Boolean
    Public bMitML As Boolean
    Public bBreit As Boolean
    Public bZuProzAusblenden As Boolean
    Public bMitLt As Boolean
    Public bOhneBieterNam As Boolean
    Public nLvDruck As Integer
    Public sAN As String
    Public bStartExport As Boolean
    Public bExcelWithFormula As Boolean
    Public dLvGP As Double
    Public EPDigits As Integer
    ' Export Spalten Sichtbarkeit
    Public DefaultFileName As String
    Public bMakeQty As Boolean
    Public bShowQty As Boolean
    Public bMakeRealQty As Boolean
    Public bShowRealQty As Boolean
    Public bMakeEpInklZu As Boolean
    Public bShowEpInklZu As Boolean
    ''' <summary>
    ''' When True, clsEPSCalc exports without opening the window and skips saving the column
    ''' configuration.
    ''' </summary>
    Public bDontShowGrid As Boolean
    ''' <summary>
    ''' clsEPSCalc inverts this into the grid's ReadOnly property.
    ''' </summary>
    Public bAllowEditing As Boolean
    ' Export Edit protection
    Public bLockExcelSheet As Boolean

    ''' <summary>
    ''' XmlSerializer also calls this parameterless constructor when it deserializes, so any field
    ''' missing from the XML keeps its default from InstanceData.
    ''' </summary>
    Public Sub New()
        InstanceData()
    End Sub

    ''' <summary>
    ''' The writer and the reader share one MemoryStream. Passing Nothing fails at AData.GetType
    ''' with a NullReferenceException.
    ''' </summary>
    Public Shared Function Serialize(ByVal AData As clsEPSCalcParam) As String
        Dim MStr As MemoryStream = New MemoryStream()
        Dim MWriter As StreamWriter = New StreamWriter(MStr)
        Dim MReader As StreamReader = New StreamReader(MStr)

        Try
            Dim MSerial As XmlSerializer = New XmlSerializer(AData.GetType())
            MSerial.Serialize(MWriter, AData)
            ' Writing leaves the position at the end of the stream; without this reset, ReadToEnd
            ' would return an empty string.
            MStr.Position = 0
            Serialize = MReader.ReadToEnd()
        Finally
            ' Closing either wrapper also closes the shared MemoryStream, so both closes happen
            ' only after the text has been read.
            MWriter.Close()
            MReader.Close()
        End Try
    End Function

    ''' <summary>
    ''' The first instance exists only to supply the type to XmlSerializer and is then replaced.
    ''' Malformed XML throws from Deserialize and reaches the caller after the reader has been
    ''' closed in Finally.
    ''' </summary>
    Public Shared Function DeSerialize(ByVal AData As String) As clsEPSCalcParam
        DeSerialize = New clsEPSCalcParam()
        Dim MReader As StringReader = New StringReader(AData)

        Try
            Dim MSerial As XmlSerializer = New XmlSerializer(DeSerialize.GetType())
            ' Deserialize returns Object, which is converted implicitly to clsEPSCalcParam when it
            ' is assigned to the function result.
            DeSerialize = MSerial.Deserialize(MReader)

            ' Validieren und Ergebnis liefern
            DeSerialize = ValidateResult(DeSerialize)

        Finally
            MReader.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returning the full XML lets EPSCalcParamStr round-trip: its getter returns this string, and
    ''' its setter passes it to DeSerialize.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return clsEPSCalcParam.Serialize(Me)
    End Function

#Region "Private Stuff"
    Private Sub InstanceData()
        DataDBName = "empty"
        sProjekt = "empty"
        nAction = 1
        sLv = "empty"
        bAlle = 0
        sMengenFeld = "Menge"
        nPreisKZ = 0
        nAnzBieter = 1
        bFuelleFeld1 = 1
        bFuelleFeld2 = 1
        bFuelleFeld3 = 1
        bFuelleFeld4 = 1
        bFuelleProzEP = 1
        bFuelleProzHier = 1
        bFuelleUeber = 0
        bFuelleButtons = 0
        bFuelleStern = 0
        bFuelleSternMax = 0
        bMitProz = 0
        bMitTheo = 1
        bMitMittel = 0
        bMitIdeal = 0
        bMitFestCol = 1
        nAnzBieterPlus = 1
        nMittelBieter = -1
        nIdealBieter = -1
        nAktuelleMaxCols = 100
        bVertikal = 0
        bKompakt = 0
        bRaster = 0
        bZus = 0
        nMaxHier = 1
        bSchnelldruck = 1
        bNotizInEP = 0
        bNotizNr = 0
        bNotizhinweis = 0
        bAusreis = 1
        cyDMAb = 0D
        bMitRowHeaders = 1
        sFilter = ""
        sDruWaehrung = "EUR"
        nPrintMarginLeft = 0
        sKopf = "das ist der Kopf 1"
        bMitKopf = 1
        sFont = "Calibri"
        sgFontSize = 8
        bMitProzInDM = 1
        cyDMAbP = 1
        lAusreisId = 0
        nAusreisBiet = 1
        bSortVertikal = 0
        bNurKomplett = False
        sBieterIds = "1;2;3"
        sKopf2 = "das ist Kopf 2"
        sDruDatum = "17.03.2016"
        lVonHierId = 1
        lBisHierId = 100
        ' Colors are stored as OLE integers, so code that reads them back needs
        ' ColorTranslator.FromOle to get a Color.
        lColorBill = ColorTranslator.ToOle(Color.Yellow)
        lColorTeu = ColorTranslator.ToOle(Color.Blue)
        lColorHier = ColorTranslator.ToOle(Color.White)
        bErgaenzungAlsNotiz = False
        sEPSTag = ""
        nNettoSort = 2
        bBieterNrInHeader = False
        bBreit4Excel = False
        nKalkBieter = 0
        bMitNotAb = False
        lBieter100Proz = -1
        bMitZus = False
        bZusVorweg = False
        bColUseQuer = False
        sHierIdsWanted = ""
        nIdealBieter1 = 1
        nIdealBieter2 = 2
        bMitIdealHier = False
        bBezugIdeal = False
        bIdealVorweg = False
        bMitML = False
        bBreit = False
        bZuProzAusblenden = False
        bMitLt = False
        bOhneBieterNam = True
        nLvDruck = 2
        sAN = "Müller Testfirma"
        bStartExport = False
        bExcelWithFormula = True
        dLvGP = 0
        EPDigits = 3
        DefaultFileName = "Export"
        bMakeQty = True
        bShowQty = True
        bMakeRealQty = True
        bShowRealQty = False
        bMakeEpInklZu = True
        bShowEpInklZu = False
        bDontShowGrid=False 
        bAllowEditing=False
        bLockExcelSheet = False
    End Sub

    ''' <summary>
    ''' File.WriteAllText creates the file or overwrites an existing one.
    ''' </summary>
    Private Sub WriteToFile(ByVal AFileName As String, ByVal AXMLStr As String)
        File.WriteAllText(AFileName, AXMLStr)
    End Sub

    ''' <summary>
    ''' Returns its argument unchanged, so DeSerialize hands back exactly the object that
    ''' XmlSerializer produced.
    ''' </summary>
    Private Shared Function ValidateResult(ByVal AValue As clsEPSCalcParam) As clsEPSCalcParam
        ValidateResult = AValue
    End Function

#End Region
End Class
