' Maps one row of the "BKBNetDruck" table to an object, with one attributed property per column.
' The project, BKBNet header, detail position, cost-figure and Mas values sit side by side in a
' single flat row, so the table is denormalised. Three blocks of totals repeat one column layout
' under the suffixes Normal, Fett and Unter, and single-character flags control each row's layout.
' The FullDatabaseName and TabellenName overrides give the inherited SingleDBObj machinery the
' database and table to work on. The IsDBField attributes describe key, length and BLOB handling
' for each column.
Imports Qualevia.Allgemein.DB
Imports System.ComponentModel

''' <summary>
''' The marker attribute and the SingleDBObj base class together register this type with the
''' Qualevia DB layer, so both must stay in place.
''' </summary>
<IsSingleDBObj()>
Public Class cBaseBKBNetDruck
    Inherits SingleDBObj

    ''' <summary>
    ''' Namen der zugehörigen Datenbanktabelle
    ''' </summary>
    Const tabName As String = "BKBNetDruck"

#Region "DB-Mapping"
    ''' <summary>
    ''' Member für DBProperty FullDatabaseName (Name der DB in der sich diese Tabelle befindet)
    ''' </summary>
    '''<remarks>Sollte intern (privat - Diese Tabelle nicht Vorversion) sein!</remarks>
    Private mvarFullDatabaseName As String
    ''' <summary>
    ''' Aktueller Name der Datenbank, in der diese Tabelle geführt wird.
    ''' </summary>
    Public Overrides Property FullDatabaseName() As String
        Get
            ' Holds no default, so it returns Nothing until a caller or the DB layer assigns a
            ' name.
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
            ' VB string equality treats Nothing and "" as equal, so assigning "" while the field
            ' is still Nothing leaves it Nothing.
            If mvarFullDatabaseName = value Then Exit Property
            mvarFullDatabaseName = value
        End Set
    End Property

    ''' <summary>
    ''' Name der zugehörigen Datenbanktabelle
    ''' </summary>
    Public Overrides ReadOnly Property TabellenName() As String
        Get
            ' Always returns the class constant, so every instance points at the same table;
            ' renaming the table only requires changing the constant.
            TabellenName = tabName
        End Get
    End Property
    '''<remarks>Sollte intern Protected sein</remarks>
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property ID() As Integer
    ''' <summary>
    ''' Integer and Decimal columns have no LenText, because the length argument only applies to
    ''' text columns.
    ''' </summary>
    <IsDBField()>
    Public Property ProjektID() As Integer
    ''' <summary>
    ''' LenText sets the declared text length of the column, here 30 characters; longer project
    ''' numbers must fit that limit.
    ''' </summary>
    <IsDBField(LenText:=30)>
    Public Property ProjektProNr() As String
    <IsDBField(LenText:=255)>
    Public Property ProjektProBez() As String
    <IsDBField()>
    Public Property BKBNetID() As Integer
    <IsDBField(LenText:=20)>
    Public Property BKBNetNachLBoderDIN() As String
    <IsDBField(LenText:=255)>
    Public Property NachLBoderDINBez() As String
    <IsDBField()>
    Public Property BKBNetbVergl() As Integer
    ''' <summary>
    ''' Unlike the Integer IDs, this running number is a Double, so fractional sequence values can
    ''' be stored and sorted.
    ''' </summary>
    <IsDBField()>
    Public Property BKBNetLfdNr() As Double
    <IsDBField(LenText:=255)>
    Public Property BKBNetBez() As String
    <IsDBField()>
    Public Property BKBNetCreaDat() As Date
    <IsDBField()>
    Public Property DetailID() As Integer
    <IsDBField(LenText:=5)>
    Public Property DetailKennung() As String
    <IsDBField(LenText:=255)>
    Public Property DetailNr() As String
    <IsDBField(LenText:=255)>
    Public Property DetailHier1Nr() As String
    <IsDBField(LenText:=255)>
    Public Property DetailHier2Nr() As String
    <IsDBField(LenText:=255)>
    Public Property DetailHier3Nr() As String
    <IsDBField(LenText:=255)>
    Public Property DetailHier4Nr() As String
    <IsDBField(LenText:=255)>
    Public Property DetailHierXNr() As String
    <IsDBField(LenText:=255)>
    Public Property DetailBez() As String
    <IsDBField(LenText:=6)>
    Public Property DetailDim() As String
    <IsDBField()>
    Public Property DetailMenge() As Double
    ''' <summary>
    ''' Money amounts use Decimal, while quantities, factors and percentages elsewhere in this class
    ''' use Double; keep that split when adding columns.
    ''' </summary>
    <IsDBField()>
    Public Property DetailEP() As Decimal
    <IsDBField()>
    Public Property DetailGPErrechnet() As Decimal
    <IsDBField()>
    Public Property DetailGPGeschaetzt() As Decimal
    <IsDBField(LenText:=255)>
    Public Property DetailBemerkung() As String
    <IsDBField()>
    Public Property DetailMWSt() As Double
    <IsDBField()>
    Public Property GPDetailNetto() As Decimal
    <IsDBField()>
    Public Property GPDetailBrutto() As Decimal
    <IsDBField()>
    Public Property MWStTatsaechlich() As Double
    <IsDBField()>
    Public Property MWStBetrag() As Decimal
    <IsDBField()>
    Public Property PRZvonGPProjGeschaetzt() As Double
    <IsDBField()>
    Public Property GPProjGeschaetzt() As Decimal
    <IsDBField(LenText:=15)>
    Public Property StrBruttoNetto() As String
    <IsDBField()>
    Public Property PRZProj() As Double
    <IsDBField(LenText:=255)>
    Public Property DetailNrForm() As String
    <IsDBField(LenText:=255)>
    Public Property Ueberschrift() As String
    <IsDBField()>
    Public Property GPProjErrechnet() As Decimal
    <IsDBField()>
    Public Property DetailGPSchaetz() As Decimal
    <IsDBField()>
    Public Property GPSchaetzNetto() As Decimal
    <IsDBField()>
    Public Property GPSchaetzBrutto() As Decimal
    <IsDBField()>
    Public Property DetailGPBudget() As Decimal
    <IsDBField()>
    Public Property GPBudgetNetto() As Decimal
    <IsDBField()>
    Public Property GPBudgetBrutto() As Decimal
    ''' <summary>
    ''' Like ZeileFett, ZeileNichtFett, ZeileAbstand and IsNotELESubObj, this flag is a
    ''' one-character String rather than a Boolean, so readers must compare text values.
    ''' </summary>
    <IsDBField(LenText:=1)>
    Public Property Hervorheben() As String
    <IsDBField(LenText:=255)>
    Public Property SumBezNormal() As String
    ''' <summary>
    ''' Each suffix group (Normal, Fett, Unter) has one Bez text of 255 characters and six Decimal
    ''' totals covering Bud/Sch in Net, Brut and BrutNet form. A new total must be added to all
    ''' three groups.
    ''' </summary>
    <IsDBField()>
    Public Property SumBudNetNormal() As Decimal
    <IsDBField()>
    Public Property SumSchNetNormal() As Decimal
    <IsDBField()>
    Public Property SumBudBrutNormal() As Decimal
    <IsDBField()>
    Public Property SumSchBrutNormal() As Decimal
    <IsDBField()>
    Public Property SumBudBrutNetNormal() As Decimal
    <IsDBField()>
    Public Property SumSchBrutNetNormal() As Decimal
    <IsDBField(LenText:=255)>
    Public Property SumBezFett() As String
    <IsDBField()>
    Public Property SumBudNetFett() As Decimal
    <IsDBField()>
    Public Property SumSchNetFett() As Decimal
    <IsDBField()>
    Public Property SumBudBrutFett() As Decimal
    <IsDBField()>
    Public Property SumSchBrutFett() As Decimal
    <IsDBField()>
    Public Property SumBudBrutNetFett() As Decimal
    <IsDBField()>
    Public Property SumSchBrutNetFett() As Decimal
    <IsDBField(LenText:=255)>
    Public Property SumBezUnter() As String
    <IsDBField()>
    Public Property SumBudNetUnter() As Decimal
    <IsDBField()>
    Public Property SumSchNetUnter() As Decimal
    <IsDBField()>
    Public Property SumBudBrutUnter() As Decimal
    <IsDBField()>
    Public Property SumSchBrutUnter() As Decimal
    <IsDBField()>
    Public Property SumBudBrutNetUnter() As Decimal
    <IsDBField()>
    Public Property SumSchBrutNetUnter() As Decimal
    ''' <summary>
    ''' The Red and Green difference totals repeat across the same three suffixes. DetailDiffRed and
    ''' DetailDiffGreen hold the matching values for a single detail row.
    ''' </summary>
    <IsDBField()>
    Public Property SumDiffRedUnter() As Decimal
    <IsDBField()>
    Public Property SumDiffRedFett() As Decimal
    <IsDBField()>
    Public Property SumDiffRedNormal() As Decimal
    <IsDBField()>
    Public Property SumDiffGreenUnter() As Decimal
    <IsDBField()>
    Public Property SumDiffGreenFett() As Decimal
    <IsDBField()>
    Public Property SumDiffGreenNormal() As Decimal
    <IsDBField()>
    Public Property DetailDiffRed() As Decimal
    <IsDBField()>
    Public Property DetailDiffGreen() As Decimal
    <IsDBField(LenText:=10)>
    Public Property KoKennKuerzel() As String
    <IsDBField(LenText:=255)>
    Public Property KoKennBezeichnung() As String
    <IsDBField(LenText:=50)>
    Public Property KoKennDimension() As String
    <IsDBField()>
    Public Property KoKennMenge() As Double
    <IsDBField(LenText:=255)>
    Public Property KoKennFormel() As String
    <IsDBField()>
    Public Property KoEPProKenn() As Decimal
    ''' <summary>
    ''' The MWSt percent (Double), MWSt amount (Decimal) and PrzAnteil (Double) trio is also
    ''' repeated for Normal, Fett and Unter.
    ''' </summary>
    <IsDBField()>
    Public Property SumMWSTPrzNormal() As Double
    <IsDBField()>
    Public Property SumMWSTBetrNormal() As Decimal
    <IsDBField()>
    Public Property SumPrzAnteilNormal() As Double
    <IsDBField()>
    Public Property SumMWSTPrzFett() As Double
    <IsDBField()>
    Public Property SumMWSTBetrFett() As Decimal
    <IsDBField()>
    Public Property SumPrzAnteilFett() As Double
    <IsDBField()>
    Public Property SumMWSTPrzUnter() As Double
    <IsDBField()>
    Public Property SumMWSTBetrUnter() As Decimal
    <IsDBField()>
    Public Property SumPrzAnteilUnter() As Double
    ''' <summary>
    ''' IsBLOB makes this a binary column stored as a raw byte array with no length limit.
    ''' </summary>
    <IsDBField(IsBLOB:=True)>
    Public Property DetailLangtext() As Byte()
    <IsDBField(LenText:=20)>
    Public Property DetailELENRTyp() As String
    <IsDBField(LenText:=20)>
    Public Property DetailFRENRTyp() As String
    ''' <summary>
    ''' This Boolean column is stored natively, unlike the one-character text flags used for layout.
    ''' </summary>
    <IsDBField()>
    Public Property DetailGPSchaetzErrechnet() As Boolean
    <IsDBField()>
    Public Property DetailFaktor() As Double
    <IsDBField()>
    Public Property DetailEleMenge() As Double
    <IsDBField(LenText:=10)>
    Public Property DetailPosTypRek() As String
    <IsDBField()>
    Public Property DetailELEEingebunden() As Boolean
    <IsDBField()>
    Public Property DetailELePreis() As Decimal
    ''' <summary>
    ''' ZeileFett and ZeileNichtFett are separate columns, so a row may set both, one, or neither.
    ''' </summary>
    <IsDBField(LenText:=1)>
    Public Property ZeileFett() As String
    <IsDBField(LenText:=1)>
    Public Property ZeileNichtFett() As String
    <IsDBField(LenText:=1)>
    Public Property ZeileAbstand() As String
    ''' <summary>
    ''' Unlike the other text columns, this one has no LenText, so its length is left to the mapping
    ''' layer's default.
    ''' </summary>
    <IsDBField()>
    Public Property MasRechenText() As String
    ''' <summary>
    ''' The Mas columns store a factor and a row sum as Double, next to the text and MasKZ marker
    ''' they belong to.
    ''' </summary>
    <IsDBField()>
    Public Property MasFaktor() As Double
    <IsDBField()>
    Public Property MasZeilenSumme() As Double
    <IsDBField(LenText:=255)>
    Public Property MasKZ() As String
    ''' <summary>
    ''' Like the other layout flags, this marker is a one-character String.
    ''' </summary>
    <IsDBField(LenText:=1)>
    Public Property IsNotELESubObj() As String

#End Region

#Region "Zusatzfunktionen"
#End Region

#Region "Standardfunktionen"
#End Region

End Class
