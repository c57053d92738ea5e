' Maps one row of the tblZahlung table onto an object whose public properties each wrap a private
' backing field and carry an IsDBField attribute giving column metadata, such as key role,
' required flag or text length. The class inherits SingleDBObj and gives it a fixed table name and
' a writable database name through two overrides. No property checks, converts or recomputes
' anything, so every value holds exactly what a caller last assigned. Until then fields keep .NET
' defaults: Nothing for strings, zero for numbers and Date.MinValue for dates.
Imports Qualevia.Allgemein.DB

''' <summary>
''' Class-level marker with no arguments; per-column details sit on the individual properties rather
''' than here.
''' </summary>
<IsSingleDBObjAttribute()>
Public Class cBasetblZahlung
    Inherits SingleDBObj

#Region "Datenstruktur"

    ''' <summary>
    ''' Const, so every instance reports the same table through TabellenName, unlike
    ''' FullDatabaseName, which can differ per instance.
    ''' </summary>
    Private Const tabName As String = "tblZahlung"

    ''' <summary>
    ''' Backing field for FullDatabaseName; nothing in this class assigns it, so it stays Nothing
    ''' until a caller sets the property.
    ''' </summary>
    Private mvarFullDatabaseName As String
    ''' <summary>
    ''' Writable override, so each instance can name its own database while the table name stays
    ''' fixed.
    ''' </summary>
    Public Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(ByVal Value As String)
            ' Stores only a differing value. VB's String <> treats Nothing and "" as equal, so
            ' assigning "" while the field is still Nothing leaves it Nothing. A differing value,
            ' for example "B" replacing "A", is stored.
            If mvarFullDatabaseName <> Value Then
                mvarFullDatabaseName = Value
                Return
            End If
        End Set
    End Property

    ''' <summary>
    ''' ReadOnly override that returns the Const, so callers cannot change the table name for an
    ''' instance.
    ''' </summary>
    Public Overrides ReadOnly Property TabellenName() As String
        Get
            Return tabName
        End Get
    End Property


    Private mvarIdAufZahl As Integer

    ''' <summary>
    ''' Marked as a required secondary key, but the setter accepts any Integer, including zero, and
    ''' nothing in this class checks the value.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True)>
    Public Property IdAufZahl() As Integer
        Get
            ' Assigning to the property name sets the getter's return value. Every getter in this
            ' class uses this VB form, which behaves like Return mvarIdAufZahl.
            IdAufZahl = mvarIdAufZahl
        End Get
        Set(ByVal Value As Integer)
            mvarIdAufZahl = Value
        End Set
    End Property

    Private mvarlIDZahl As Integer

    ''' <summary>
    ''' The only property flagged as primary key and auto-increment. The setter is public and stores
    ''' any Integer, so a caller can change the key held in memory; the attribute by itself does not
    ''' prevent that.
    ''' </summary>
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property lIDZahl() As Integer
        Get
            lIDZahl = mvarlIDZahl
        End Get
        Set(ByVal Value As Integer)
            mvarlIDZahl = Value
        End Set
    End Property

    Private mvarnAZNr As Short

    ''' <summary>
    ''' The second required secondary key alongside IdAufZahl. Because it is Short, values are
    ''' limited to -32768 through 32767; with Option Strict off, passing an Integer such as 40000
    ''' raises an OverflowException during the implicit conversion to Short.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True)>
    Public Property nAZNr() As Short
        Get
            nAZNr = mvarnAZNr
        End Get
        Set(ByVal Value As Short)
            mvarnAZNr = Value
        End Set
    End Property

    Private mvarsAZBez As String

    ''' <summary>
    ''' LenText:=50 is only attribute data here. The setter stores strings of any length, including
    ''' Nothing, without trimming or cutting them.
    ''' </summary>
    <IsDBField(LenText:=50)>
    Public Property sAZBez() As String
        Get
            sAZBez = mvarsAZBez
        End Get
        Set(ByVal Value As String)
            mvarsAZBez = Value
        End Set
    End Property

    Private mvarsKZAZ As String

    ''' <summary>
    ''' Marked as two characters long, but as with every String property here, a longer value or
    ''' Nothing is stored unchanged.
    ''' </summary>
    <IsDBField(LenText:=2)>
    Public Property sKZAZ() As String
        Get
            sKZAZ = mvarsKZAZ
        End Get
        Set(ByVal Value As String)
            mvarsKZAZ = Value
        End Set
    End Property

    ''' <summary>
    ''' Date is a value type, so a date that was never assigned reads as Date.MinValue rather than
    ''' Nothing, and assigning Nothing also stores Date.MinValue. The same holds for every Date
    ''' property in the class.
    ''' </summary>
    Private mvarDatRech As Date

    <IsDBField()>
    Public Property DatRech() As Date
        Get
            DatRech = mvarDatRech
        End Get
        Set(ByVal Value As Date)
            mvarDatRech = Value
        End Set
    End Property

    Private mvarsRechNr As String

    ''' <summary>
    ''' Stored as String rather than a number, so leading zeros or letters stay as the caller gave
    ''' them; the 20 in LenText is not checked here.
    ''' </summary>
    <IsDBField(LenText:=20)>
    Public Property sRechNr() As String
        Get
            sRechNr = mvarsRechNr
        End Get
        Set(ByVal Value As String)
            mvarsRechNr = Value
        End Set
    End Property

    Private mvardatZahTermin As Date

    <IsDBField()>
    Public Property datZahTermin() As Date
        Get
            datZahTermin = mvardatZahTermin
        End Get
        Set(ByVal Value As Date)
            mvardatZahTermin = Value
        End Set
    End Property

    ''' <summary>
    ''' Decimal holds exact base-10 values, so sums such as 0.10 + 0.20 give exactly 0.30. That
    ''' differs from the Single properties further down.
    ''' </summary>
    Private mvarcyReSum As Decimal

    <IsDBField()>
    Public Property cyReSum() As Decimal
        Get
            cyReSum = mvarcyReSum
        End Get
        Set(ByVal Value As Decimal)
            mvarcyReSum = Value
        End Set
    End Property

    Private mvarDatAZ As Date

    <IsDBField()>
    Public Property DatAZ() As Date
        Get
            DatAZ = mvarDatAZ
        End Get
        Set(ByVal Value As Date)
            mvarDatAZ = Value
        End Set
    End Property

    Private mvarcyZahFord As Decimal

    ''' <summary>
    ''' Like the other Decimal properties, it starts at 0 and is never derived from other fields, so
    ''' a zero cannot be told apart from a value that was never assigned.
    ''' </summary>
    <IsDBField()>
    Public Property cyZahFord() As Decimal
        Get
            cyZahFord = mvarcyZahFord
        End Get
        Set(ByVal Value As Decimal)
            mvarcyZahFord = Value
        End Set
    End Property

    Private mvarsgAbg As Single

    ''' <summary>
    ''' Single is binary floating point with about seven significant digits. Adding 0.1F ten times
    ''' gives 1.0000001F rather than 1.0F, so exact equality tests on this and the other Single
    ''' properties can fail.
    ''' </summary>
    <IsDBField()>
    Public Property sgAbg() As Single
        Get
            sgAbg = mvarsgAbg
        End Get
        Set(ByVal Value As Single)
            mvarsgAbg = Value
        End Set
    End Property

    Private mvarcyAbgDM As Decimal

    ''' <summary>
    ''' Held as Decimal, while sgAbg above is Single. Nothing in this class converts between the
    ''' two, so any Single-to-Decimal arithmetic happens wherever the values are combined.
    ''' </summary>
    <IsDBField()>
    Public Property cyAbgDM() As Decimal
        Get
            cyAbgDM = mvarcyAbgDM
        End Get
        Set(ByVal Value As Decimal)
            mvarcyAbgDM = Value
        End Set
    End Property

    Private mvarsgSko As Single

    <IsDBField()>
    Public Property sgSko() As Single
        Get
            sgSko = mvarsgSko
        End Get
        Set(ByVal Value As Single)
            mvarsgSko = Value
        End Set
    End Property

    Private mvarcySkoDM As Decimal

    <IsDBField()>
    Public Property cySkoDM() As Decimal
        Get
            cySkoDM = mvarcySkoDM
        End Get
        Set(ByVal Value As Decimal)
            mvarcySkoDM = Value
        End Set
    End Property

    Private mvarsgRueck As Single

    ''' <summary>
    ''' Same Single behaviour as sgAbg: the value is approximate, and no range is enforced, so
    ''' negative numbers or values above 100 are accepted.
    ''' </summary>
    <IsDBField()>
    Public Property sgRueck() As Single
        Get
            sgRueck = mvarsgRueck
        End Get
        Set(ByVal Value As Single)
            mvarsgRueck = Value
        End Set
    End Property

    Private mvarcyRueckDM As Decimal

    <IsDBField()>
    Public Property cyRueckDM() As Decimal
        Get
            cyRueckDM = mvarcyRueckDM
        End Get
        Set(ByVal Value As Decimal)
            mvarcyRueckDM = Value
        End Set
    End Property

    Private mvarsgMWST As Single

    <IsDBField()>
    Public Property sgMWST() As Single
        Get
            sgMWST = mvarsgMWST
        End Get
        Set(ByVal Value As Single)
            mvarsgMWST = Value
        End Set
    End Property

    Private mvarcySumBer As Decimal

    ''' <summary>
    ''' Each amount is set on its own and no property recomputes another. Related totals such as
    ''' cyReSum, cySumBer and cySumBez agree only if callers keep them consistent.
    ''' </summary>
    <IsDBField()>
    Public Property cySumBer() As Decimal
        Get
            cySumBer = mvarcySumBer
        End Get
        Set(ByVal Value As Decimal)
            mvarcySumBer = Value
        End Set
    End Property

    Private mvarcyMWSTDM As Decimal

    <IsDBField()>
    Public Property cyMWSTDM() As Decimal
        Get
            cyMWSTDM = mvarcyMWSTDM
        End Get
        Set(ByVal Value As Decimal)
            mvarcyMWSTDM = Value
        End Set
    End Property

    Private mvarcySumBez As Decimal

    <IsDBField()>
    Public Property cySumBez() As Decimal
        Get
            cySumBez = mvarcySumBez
        End Get
        Set(ByVal Value As Decimal)
            mvarcySumBez = Value
        End Set
    End Property

    Private mvarlRegieAdr As Integer

    <IsDBField()>
    Public Property lRegieAdr() As Integer
        Get
            lRegieAdr = mvarlRegieAdr
        End Get
        Set(ByVal Value As Integer)
            mvarlRegieAdr = Value
        End Set
    End Property

    Private mvarnKZForderung As Short

    ''' <summary>
    ''' Short-typed with no range in the attribute. Any Short value is accepted, and the class gives
    ''' no meaning to particular numbers.
    ''' </summary>
    <IsDBField()>
    Public Property nKZForderung() As Short
        Get
            nKZForderung = mvarnKZForderung
        End Get
        Set(ByVal Value As Short)
            mvarnKZForderung = Value
        End Set
    End Property

    Private mvarcyLeistung As Decimal

    <IsDBField()>
    Public Property cyLeistung() As Decimal
        Get
            cyLeistung = mvarcyLeistung
        End Get
        Set(ByVal Value As Decimal)
            mvarcyLeistung = Value
        End Set
    End Property

    Private mvarlIDBemerkung As Integer

    <IsDBField()>
    Public Property lIDBemerkung() As Integer
        Get
            lIDBemerkung = mvarlIDBemerkung
        End Get
        Set(ByVal Value As Integer)
            mvarlIDBemerkung = Value
        End Set
    End Property

    Private mvarbZahFordBrutto As Short

    ''' <summary>
    ''' Although prefixed with b, this property and the similar ones below are Short, not Boolean.
    ''' Converting VB True to Short gives -1, not 1, so code reading these properties should test
    ''' for nonzero rather than compare with 1.
    ''' </summary>
    <IsDBField()>
    Public Property bZahFordBrutto() As Short
        Get
            bZahFordBrutto = mvarbZahFordBrutto
        End Get
        Set(ByVal Value As Short)
            mvarbZahFordBrutto = Value
        End Set
    End Property

    Private mvarbAbgBrutto As Short

    <IsDBField()>
    Public Property bAbgBrutto() As Short
        Get
            bAbgBrutto = mvarbAbgBrutto
        End Get
        Set(ByVal Value As Short)
            mvarbAbgBrutto = Value
        End Set
    End Property

    Private mvarbSkoBrutto As Short

    <IsDBField()>
    Public Property bSkoBrutto() As Short
        Get
            bSkoBrutto = mvarbSkoBrutto
        End Get
        Set(ByVal Value As Short)
            mvarbSkoBrutto = Value
        End Set
    End Property

    Private mvarbRueckBrutto As Short

    <IsDBField()>
    Public Property bRueckBrutto() As Short
        Get
            bRueckBrutto = mvarbRueckBrutto
        End Get
        Set(ByVal Value As Short)
            mvarbRueckBrutto = Value
        End Set
    End Property

    Private mvarbSumBerBrutto As Short

    <IsDBField()>
    Public Property bSumBerBrutto() As Short
        Get
            bSumBerBrutto = mvarbSumBerBrutto
        End Get
        Set(ByVal Value As Short)
            mvarbSumBerBrutto = Value
        End Set
    End Property

    Private mvarbSumBezBrutto As Short

    <IsDBField()>
    Public Property bSumBezBrutto() As Short
        Get
            bSumBezBrutto = mvarbSumBezBrutto
        End Get
        Set(ByVal Value As Short)
            mvarbSumBezBrutto = Value
        End Set
    End Property

    Private mvarbLeistBrutto As Short

    <IsDBField()>
    Public Property bLeistBrutto() As Short
        Get
            bLeistBrutto = mvarbLeistBrutto
        End Get
        Set(ByVal Value As Short)
            mvarbLeistBrutto = Value
        End Set
    End Property

    Private mvarbAbgvonProz As Short

    <IsDBField()>
    Public Property bAbgvonProz() As Short
        Get
            bAbgvonProz = mvarbAbgvonProz
        End Get
        Set(ByVal Value As Short)
            mvarbAbgvonProz = Value
        End Set
    End Property

    Private mvarbSkovonProz As Short

    <IsDBField()>
    Public Property bSkovonProz() As Short
        Get
            bSkovonProz = mvarbSkovonProz
        End Get
        Set(ByVal Value As Short)
            mvarbSkovonProz = Value
        End Set
    End Property

    Private mvarbRueckvonProz As Short

    <IsDBField()>
    Public Property bRueckvonProz() As Short
        Get
            bRueckvonProz = mvarbRueckvonProz
        End Get
        Set(ByVal Value As Short)
            mvarbRueckvonProz = Value
        End Set
    End Property

    Private mvarbLeistung As Short

    <IsDBField()>
    Public Property bLeistung() As Short
        Get
            bLeistung = mvarbLeistung
        End Get
        Set(ByVal Value As Short)
            mvarbLeistung = Value
        End Set
    End Property

    Private mvarlIDBankver As Integer

    ''' <summary>
    ''' Holds an Integer reference number only; this class does not load or check the record it
    ''' points to, and zero is the default when the value is unset.
    ''' </summary>
    <IsDBField()>
    Public Property lIDBankver() As Integer
        Get
            lIDBankver = mvarlIDBankver
        End Get
        Set(ByVal Value As Integer)
            mvarlIDBankver = Value
        End Set
    End Property

    Private mvarbZahbrRech As Short

    <IsDBField()>
    Public Property bZahbrRech() As Short
        Get
            bZahbrRech = mvarbZahbrRech
        End Get
        Set(ByVal Value As Short)
            mvarbZahbrRech = Value
        End Set
    End Property

    Private mvarDatForderung As Date

    <IsDBField()>
    Public Property DatForderung() As Date
        Get
            DatForderung = mvarDatForderung
        End Get
        Set(ByVal Value As Date)
            mvarDatForderung = Value
        End Set
    End Property

    Private mvarsAusbezahlt As String

    ''' <summary>
    ''' LenText:=1 marks a single character, but the setter also accepts longer strings, an empty
    ''' string or Nothing without change.
    ''' </summary>
    <IsDBField(LenText:=1)>
    Public Property sAusbezahlt() As String
        Get
            sAusbezahlt = mvarsAusbezahlt
        End Get
        Set(ByVal Value As String)
            mvarsAusbezahlt = Value
        End Set
    End Property

    Private mvardatRueckgabe As Date

    <IsDBField()>
    Public Property datRueckgabe() As Date
        Get
            datRueckgabe = mvardatRueckgabe
        End Get
        Set(ByVal Value As Date)
            mvardatRueckgabe = Value
        End Set
    End Property

    Private mvarlIDRueck As Integer

    ''' <summary>
    ''' Another plain Integer reference, with no attribute arguments, so unlike lIDZahl it carries
    ''' no key or required marking.
    ''' </summary>
    <IsDBField()>
    Public Property lIDRueck() As Integer
        Get
            lIDRueck = mvarlIDRueck
        End Get
        Set(ByVal Value As Integer)
            mvarlIDRueck = Value
        End Set
    End Property

    Private mvarcyAbzuege As Decimal

    <IsDBField()>
    Public Property cyAbzuege() As Decimal
        Get
            cyAbzuege = mvarcyAbzuege
        End Get
        Set(ByVal Value As Decimal)
            mvarcyAbzuege = Value
        End Set
    End Property

    Private mvarbAbzugBrutto As Short

    <IsDBField()>
    Public Property bAbzugBrutto() As Short
        Get
            bAbzugBrutto = mvarbAbzugBrutto
        End Get
        Set(ByVal Value As Short)
            mvarbAbzugBrutto = Value
        End Set
    End Property

    Private mvarbZahlGliederung As Short

    <IsDBField()>
    Public Property bZahlGliederung() As Short
        Get
            bZahlGliederung = mvarbZahlGliederung
        End Get
        Set(ByVal Value As Short)
            mvarbZahlGliederung = Value
        End Set
    End Property

    Private mvarbLeistAsProz As Short

    <IsDBField()>
    Public Property bLeistAsProz() As Short
        Get
            bLeistAsProz = mvarbLeistAsProz
        End Get
        Set(ByVal Value As Short)
            mvarbLeistAsProz = Value
        End Set
    End Property

    Private mvardLeistProz As Double

    ''' <summary>
    ''' The only Double in the class. It keeps about 15 to 16 significant digits, more than the
    ''' Single properties, but it is still binary floating point and not exact like the Decimal
    ''' ones.
    ''' </summary>
    <IsDBField()>
    Public Property dLeistProz() As Double
        Get
            dLeistProz = mvardLeistProz
        End Get
        Set(ByVal Value As Double)
            mvardLeistProz = Value
        End Set
    End Property

    Private mvarlMaengelID As Integer

    <IsDBField()>
    Public Property lMaengelID() As Integer
        Get
            lMaengelID = mvarlMaengelID
        End Get
        Set(ByVal Value As Integer)
            mvarlMaengelID = Value
        End Set
    End Property

    Private mvarsWaehrung As String

    ''' <summary>
    ''' Three characters per LenText. No case folding or lookup happens here, so "eur" and "EUR" are
    ''' stored as two different values.
    ''' </summary>
    <IsDBField(LenText:=3)>
    Public Property sWaehrung() As String
        Get
            sWaehrung = mvarsWaehrung
        End Get
        Set(ByVal Value As String)
            mvarsWaehrung = Value
        End Set
    End Property

    Private mvarbVonDOS As Short

    ''' <summary>
    ''' Short-typed like the other b-prefixed properties. The class never sets it itself, so its
    ''' value comes only from callers.
    ''' </summary>
    <IsDBField()>
    Public Property bVonDOS() As Short
        Get
            bVonDOS = mvarbVonDOS
        End Get
        Set(ByVal Value As Short)
            mvarbVonDOS = Value
        End Set
    End Property

    Private mvarcySumRueckGes As Decimal

    <IsDBField()>
    Public Property cySumRueckGes() As Decimal
        Get
            cySumRueckGes = mvarcySumRueckGes
        End Get
        Set(ByVal Value As Decimal)
            mvarcySumRueckGes = Value
        End Set
    End Property

    Private mvarsWaehrText As String

    ''' <summary>
    ''' The attribute marks 120 characters, and the setter passes any length through unchanged.
    ''' </summary>
    <IsDBField(LenText:=120)>
    Public Property sWaehrText() As String
        Get
            sWaehrText = mvarsWaehrText
        End Get
        Set(ByVal Value As String)
            mvarsWaehrText = Value
        End Set
    End Property

    Private mvarbOhneRegie As Short

    <IsDBField()>
    Public Property bOhneRegie() As Short
        Get
            bOhneRegie = mvarbOhneRegie
        End Get
        Set(ByVal Value As Short)
            mvarbOhneRegie = Value
        End Set
    End Property

    Private mvarlLfdNr As Integer

    <IsDBField()>
    Public Property lLfdNr() As Integer
        Get
            lLfdNr = mvarlLfdNr
        End Get
        Set(ByVal Value As Integer)
            mvarlLfdNr = Value
        End Set
    End Property

    Private mvarAktualisierung As Date

    ''' <summary>
    ''' Never stamped automatically. Like LastUser and VID below, it changes only when a caller
    ''' assigns it, and otherwise reads as Date.MinValue.
    ''' </summary>
    <IsDBField()>
    Public Property Aktualisierung() As Date
        Get
            Aktualisierung = mvarAktualisierung
        End Get
        Set(ByVal Value As Date)
            mvarAktualisierung = Value
        End Set
    End Property

    Private mvarLastUser As Integer

    ''' <summary>
    ''' An Integer, not a name. The class does not look up or check which user the number refers to.
    ''' </summary>
    <IsDBField()>
    Public Property LastUser() As Integer
        Get
            LastUser = mvarLastUser
        End Get
        Set(ByVal Value As Integer)
            mvarLastUser = Value
        End Set
    End Property

    Private mvarVID As Integer

    <IsDBField()>
    Public Property VID() As Integer
        Get
            VID = mvarVID
        End Get
        Set(ByVal Value As Integer)
            mvarVID = Value
        End Set
    End Property

    Private mvarbInklSkonto As Short

    <IsDBField()>
    Public Property bInklSkonto() As Short
        Get
            bInklSkonto = mvarbInklSkonto
        End Get
        Set(ByVal Value As Short)
            mvarbInklSkonto = Value
        End Set
    End Property

    Private mvarsgBaust As Single

    <IsDBField()>
    Public Property sgBaust() As Single
        Get
            sgBaust = mvarsgBaust
        End Get
        Set(ByVal Value As Single)
            mvarsgBaust = Value
        End Set
    End Property

    Private mvarcyBaust As Decimal

    ''' <summary>
    ''' Decimal counterpart stored next to the Single sgBaust. The two are independent fields, and
    ''' changing one does not update the other.
    ''' </summary>
    <IsDBField()>
    Public Property cyBaust() As Decimal
        Get
            cyBaust = mvarcyBaust
        End Get
        Set(ByVal Value As Decimal)
            mvarcyBaust = Value
        End Set
    End Property

    Private mvarcyBSZahlbetrag As Decimal

    <IsDBField()>
    Public Property cyBSZahlbetrag() As Decimal
        Get
            cyBSZahlbetrag = mvarcyBSZahlbetrag
        End Get
        Set(ByVal Value As Decimal)
            mvarcyBSZahlbetrag = Value
        End Set
    End Property

    Private mvarcyAktAufSum As Decimal

    <IsDBField()>
    Public Property cyAktAufSum() As Decimal
        Get
            cyAktAufSum = mvarcyAktAufSum
        End Get
        Set(ByVal Value As Decimal)
            mvarcyAktAufSum = Value
        End Set
    End Property

    Private mvarbZahlGliedProz As Short

    <IsDBField()>
    Public Property bZahlGliedProz() As Short
        Get
            bZahlGliedProz = mvarbZahlGliedProz
        End Get
        Set(ByVal Value As Short)
            mvarbZahlGliedProz = Value
        End Set
    End Property

    Private mvarcyZahlSortA1 As Decimal

    ''' <summary>
    ''' This is one of four Decimal properties, A1 through B2, with the same plain get and set. The
    ''' class never orders or compares them, so any sorting based on them happens outside these
    ''' accessors.
    ''' </summary>
    <IsDBField()>
    Public Property cyZahlSortA1() As Decimal
        Get
            cyZahlSortA1 = mvarcyZahlSortA1
        End Get
        Set(ByVal Value As Decimal)
            mvarcyZahlSortA1 = Value
        End Set
    End Property

    Private mvarcyZahlSortA2 As Decimal

    <IsDBField()>
    Public Property cyZahlSortA2() As Decimal
        Get
            cyZahlSortA2 = mvarcyZahlSortA2
        End Get
        Set(ByVal Value As Decimal)
            mvarcyZahlSortA2 = Value
        End Set
    End Property

    Private mvarcyZahlSortB1 As Decimal

    <IsDBField()>
    Public Property cyZahlSortB1() As Decimal
        Get
            cyZahlSortB1 = mvarcyZahlSortB1
        End Get
        Set(ByVal Value As Decimal)
            mvarcyZahlSortB1 = Value
        End Set
    End Property

    Private mvarcyZahlSortB2 As Decimal

    <IsDBField()>
    Public Property cyZahlSortB2() As Decimal
        Get
            cyZahlSortB2 = mvarcyZahlSortB2
        End Get
        Set(ByVal Value As Decimal)
            mvarcyZahlSortB2 = Value
        End Set
    End Property

    Private mvarnSTageAkt As Short

    ''' <summary>
    ''' Short, so a day count is limited to 32767, and negative values are also accepted.
    ''' </summary>
    <IsDBField()>
    Public Property nSTageAkt() As Short
        Get
            nSTageAkt = mvarnSTageAkt
        End Get
        Set(ByVal Value As Short)
            mvarnSTageAkt = Value
        End Set
    End Property

    Private mvardatSkontobis As Date

    ''' <summary>
    ''' Never derived from nSTageAkt or any other date here. When it is unassigned it reads as
    ''' Date.MinValue, which a caller has to handle when comparing it with real dates.
    ''' </summary>
    <IsDBField()>
    Public Property datSkontobis() As Date
        Get
            datSkontobis = mvardatSkontobis
        End Get
        Set(ByVal Value As Date)
            mvardatSkontobis = Value
        End Set
    End Property

    Private mvarsSkontoText As String

    ''' <summary>
    ''' The largest LenText in the class at 200, and still not enforced by the setter.
    ''' </summary>
    <IsDBField(LenText:=200)>
    Public Property sSkontoText() As String
        Get
            sSkontoText = mvarsSkontoText
        End Get
        Set(ByVal Value As String)
            mvarsSkontoText = Value
        End Set
    End Property

    Private mvarnSkover As Short

    <IsDBField()>
    Public Property nSkover() As Short
        Get
            nSkover = mvarnSkover
        End Get
        Set(ByVal Value As Short)
            mvarnSkover = Value
        End Set
    End Property

    Private mvarnAZAktiv As Short

    <IsDBField()>
    Public Property nAZAktiv() As Short
        Get
            nAZAktiv = mvarnAZAktiv
        End Get
        Set(ByVal Value As Short)
            mvarnAZAktiv = Value
        End Set
    End Property

    Private mvarCYMWZAHBR As Decimal

    ''' <summary>
    ''' The name appears as written, in capitals. The getter and setter follow the same pass-through
    ''' pattern as every other Decimal property.
    ''' </summary>
    <IsDBField()>
    Public Property CYMWZAHBR() As Decimal
        Get
            CYMWZAHBR = mvarCYMWZAHBR
        End Get
        Set(ByVal Value As Decimal)
            mvarCYMWZAHBR = Value
        End Set
    End Property

    Private mvarBMITKT As Short

    <IsDBField()>
    Public Property BMITKT() As Short
        Get
            BMITKT = mvarBMITKT
        End Get
        Set(ByVal Value As Short)
            mvarBMITKT = Value
        End Set
    End Property

    Private mvarCYMWAnf As Decimal

    <IsDBField()>
    Public Property CYMWAnf() As Decimal
        Get
            CYMWAnf = mvarCYMWAnf
        End Get
        Set(ByVal Value As Decimal)
            mvarCYMWAnf = Value
        End Set
    End Property

    Private mvarsBelegNr As String

    ''' <summary>
    ''' LenText:=25 goes with a String field, so document numbers keep any letters or leading zeros
    ''' a caller supplies.
    ''' </summary>
    <IsDBField(LenText:=25)>
    Public Property sBelegNr() As String
        Get
            sBelegNr = mvarsBelegNr
        End Get
        Set(ByVal Value As String)
            mvarsBelegNr = Value
        End Set
    End Property

    Private mvarBelegDat As Date

    ''' <summary>
    ''' The last mapped property. Like every Date field here, it defaults to Date.MinValue and is
    ''' not checked against any other date in the class.
    ''' </summary>
    <IsDBField()>
    Public Property BelegDat() As Date
        Get
            BelegDat = mvarBelegDat
        End Get
        Set(ByVal Value As Date)
            mvarBelegDat = Value
        End Set
    End Property

#End Region

End Class
