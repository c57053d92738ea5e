' Maps one row of the LVHeader table in the PROJEKT.BP3DB database onto a typed object derived
' from SingleDBObj. A shared constructor resolves a directory once through ModBpIniNET.WinPfad.
' Each instance constructor appends the fixed database file name to that directory, so every new
' instance starts with the same default path. The overridden FullDatabaseName and TabellenName
' supply the location and table name that SingleDBObj declares. The attributed auto-properties
' declare the columns with their keys, text lengths and defaults.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()> Public Class cBaseLVHeader
    Inherits SingleDBObj


    ''' <summary>
    ''' Written only by the shared constructor and then read by every instance constructor; nothing
    ''' in this class reassigns it afterwards.
    ''' </summary>
    Private Shared _WinPfad As String
    ''' <summary>
    ''' Appended to _WinPfad by plain concatenation with no separator inserted, so the directory
    ''' value must already end in its own separator for the result to name a file inside it.
    ''' </summary>
    Private Const databaseName As String = "PROJEKT.BP3DB"
    Private Const tabName As String = "LVHeader"

    ''' <summary>
    ''' Backing field for FullDatabaseName. A directory value D:\Daten\ yields
    ''' D:\Daten\PROJEKT.BP3DB here, and the setter can replace it per instance afterwards.
    ''' </summary>
    Private mvarFullDatabaseName As String

    ''' <summary>
    ''' Runs at most once per application domain, before the first instance is built or a shared
    ''' member is touched, so WinPfad is queried a single time for all instances. An exception here
    ''' surfaces as a TypeInitializationException and leaves the type unusable.
    ''' </summary>
    Shared Sub New()
        _WinPfad = ModBpIniNET.WinPfad("PROJEKT", False)
    End Sub
    Public Sub New()
        mvarFullDatabaseName = _WinPfad & databaseName
    End Sub


    Public Overrides Property FullDatabaseName As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
            ' Assigning the current value returns early. Since the only other step is the
            ' assignment itself, the stored value ends up the same either way.
            If mvarFullDatabaseName = value Then Exit Property

            mvarFullDatabaseName = value

        End Set
    End Property

    ''' <summary>
    ''' Always returns the constant LVHeader; being read-only, the table cannot be redirected per
    ''' instance, unlike FullDatabaseName.
    ''' </summary>
    Public Overrides ReadOnly Property TabellenName As String
        Get
            TabellenName = tabName
        End Get
    End Property

    ''' <summary>
    ''' Marked as the auto-incremented primary key; an object that was never loaded or saved still
    ''' holds Integer's default 0 here.
    ''' </summary>
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> Public Property ID As Integer
    ''' <summary>
    ''' ProjektID and LVNr are the two members marked as secondary key; ProjektID is also declared
    ''' as a foreign key to column ID of table Projekt.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, IsForeignKey:=True, TableNameFK:="Projekt", FieldNameFK:="ID")> Public Property ProjektID As Integer
    ''' <summary>
    ''' LenText states the declared text width, here 30 characters for LVNr.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=30)> Public Property LVNr As String
    <IsDBField(LenText:=60)> Public Property LVBezeichnung As String
    <IsDBField(LenText:=8)> Public Property VersionsNr As String
    <IsDBField(LenText:=64)> Public Property Passwort As String
    <IsDBField()> Public Property BieterLockKZ As Short
    <IsDBField()> Public Property SatzLockKZ As Short
    <IsDBField()> Public Property HierKz As Short
    ''' <summary>
    ''' Hier1 to Hier5 each come as a triple of a Short length, a 14-character label and a
    ''' 40-character GAEB label; level 5 is declared further down, before SperrReadOnly.
    ''' </summary>
    <IsDBField()> Public Property Hier1Len As Short
    <IsDBField(LenText:=14)> Public Property Hier1Bez As String
    <IsDBField(LenText:=40)> Public Property Hier1BezGAEB As String
    <IsDBField()> Public Property Hier2Len As Short
    <IsDBField(LenText:=14)> Public Property Hier2Bez As String
    ''' <summary>
    ''' lenText in lower case is the same attribute argument as LenText, because Visual Basic
    ''' identifiers are case-insensitive.
    ''' </summary>
    <IsDBField(lenText:=40)> Public Property Hier2BezGAEB As String
    <IsDBField()> Public Property Hier3Len As Short
    <IsDBField(LenText:=14)> Public Property Hier3Bez As String
    <IsDBField(LenText:=40)> Public Property Hier3BezGAEB As String
    <IsDBField()> Public Property Hier4Len As Short
    <IsDBField(LenText:=14)> Public Property Hier4Bez As String
    <IsDBField(LenText:=40)> Public Property Hier4BezGAEB As String
    <IsDBField(LenText:=15)> Public Property OZMaske As String
    <IsDBField()> Public Property Nummerierung As Short
    <IsDBField()> Public Property Startwert As Short
    <IsDBField()> Public Property Schrittweite As Short
    <IsDBField()> Public Property Mwst As Double
    <IsDBField(LenText:=6)> Public Property Waehrung As String
    <IsDBField(LenText:=50)> Public Property WaehrungsBez As String
    <IsDBField()> Public Property AuftragnehmerID As Integer
    <IsDBField()> Public Property NeuNumerierungKZ As Short
    ''' <summary>
    ''' Preis1Bez to Preis7Bez all declare 20 characters; numbers 5 and 6 follow further down and
    ''' number 7 near HWM_Faktoren.
    ''' </summary>
    <IsDBField(LenText:=20)> Public Property Preis1Bez As String
    <IsDBField(LenText:=20)> Public Property Preis2Bez As String
    <IsDBField(LenText:=20)> Public Property Preis3Bez As String
    <IsDBField(LenText:=20)> Public Property Preis4Bez As String
    <IsDBField(LenText:=255)> Public Property DeckblattDatei As String
    <IsDBField(LenText:=255)> Public Property EndTextDatei As String
    <IsDBField()> Public Property KopfTextID As Integer
    <IsDBField()> Public Property FussTextID As Integer
    <IsDBField()> Public Property IndexPreis As Short
    ''' <summary>
    ''' Date properties without a DefaultValue start at Date.MinValue (#1/1/0001#) until assigned.
    ''' </summary>
    <IsDBField()> Public Property BezugsDatum As Date
    <IsDBField()> Public Property BerechnungAZ As Short
    <IsDBField()> Public Property BerechnungKZ As Short
    <IsDBField()> Public Property SaetzeKZ As Short
    <IsDBField()> Public Property LohnMatKZ As Short
    <IsDBField()> Public Property RPGP As Double
    <IsDBField()> Public Property AbgabeDatum As Date
    <IsDBField(LenText:=255)> Public Property Hinweis As String
    <IsDBField()> Public Property AuftragsGP As Double
    <IsDBField()> Public Property PFillLen As Short
    <IsDBField()> Public Property bOZFilled As Short
    <IsDBField(LenText:=255)> Public Property Sachbearb As String
    <IsDBField()> Public Property Hier5Len As Short
    <IsDBField(lenText:=14)> Public Property Hier5Bez As String
    <IsDBField(lenText:=40)> Public Property Hier5BezGAEB As String
    <IsDBField()> Public Property SperrReadOnly As Boolean
    <IsDBField(LenText:=255)> Public Property LVBezeichnung2 As String
    <IsDBField()> Public Property nHierLos As Short
    <IsDBField()> Public Property nHierBt As Short
    <IsDBField()> Public Property nHierLb As Short
    <IsDBField()> Public Property nHierUt As Short
    <IsDBField(LenText:=20)> Public Property Preis5Bez As String
    <IsDBField(LenText:=20)> Public Property Preis6Bez As String
    <IsDBField()> Public Property nDeleted As Short
    <IsDBField()> Public Property AuftragsDatum As Date
    <IsDBField(LenText:=60)> Public Property AbgabeOrt As String
    <IsDBField()> Public Property Aktualisierung As Date
    <IsDBField()> Public Property LastUser As Integer
    <IsDBField()> Public Property Initialisierung As Date
    <IsDBField()> Public Property AusfBeginn As Date
    <IsDBField()> Public Property AusfEnde As Date
    <IsDBField()> Public Property Vergabeart As Short
    <IsDBField(LenText:=5)> Public Property AbgabeZeit As String
    <IsDBField(LenText:=20)> Public Property CPV As String
    <IsDBField(LenText:=20)> Public Property BezZeit As String
    <IsDBField()> Public Property ZusEnde As Date
    <IsDBField()> Public Property LVGP As Double
    <IsDBField()> Public Property NachtragGP As Double
    <IsDBField()> Public Property SchaetzGP As Double
    <IsDBField()> Public Property ErstAuftragsGP As Double
    <IsDBField()> Public Property CheckUservw As Boolean
    <IsDBField(LenText:=20)> Public Property Preis7Bez As String
    <IsDBField(LenText:=60)> Public Property HWM_Faktoren As String
    <IsDBField()> Public Property EPAngRund As Integer
    <IsDBField()> Public Property LVStatus As Short
    <IsDBField(LenText:=30)> Public Property HWM_KalkIndex As String
    ''' <summary>
    ''' Declared as Decimal, as are GU_AGFestpreis and GU_AGHauptauftrag, while the other amounts
    ''' such as Mwst, LVGP and AuftragsGP use Double.
    ''' </summary>
    <IsDBField()> Public Property Kupfertagespreis As Decimal
    <IsDBField()> Public Property Sachbearb_AdrId As Integer
    <IsDBField()> Public Property RPMwst As Double
    <IsDBField()> Public Property MasRPRund As Short
    <IsDBField(LenText:=2)> Public Property RVArt As String
    <IsDBField()> Public Property RVIDwennRVLV As Integer
    <IsDBField(LenText:=60)> Public Property Sachbearb2 As String
    <IsDBField()> Public Property Sachbearb_AdrId2 As Integer
    ''' <summary>
    ''' Exportverweis, like LvInfo further down, is a String whose attribute sets no LenText.
    ''' </summary>
    <IsDBField()> Public Property Exportverweis As String
    <IsDBField(LenText:=2)> Public Property GU_Kennung As String
    <IsDBField()> Public Property GU_ID4NU As Integer
    <IsDBField()> Public Property GU_Auftragsdatum As Date
    <IsDBField()> Public Property GU_AGFestpreis As Decimal
    <IsDBField()> Public Property GU_EPVertrag As Boolean
    <IsDBField(LenText:=30)> Public Property EPAnteilWanted As String
    <IsDBField()> Public Property RPGeschaetztNetto As Double
    <IsDBField()> Public Property GU_AGHauptauftrag As Decimal
    <IsDBField()> Public Property ProKosTyp As Short
    <IsDBField(LenText:=11)> Public Property Vers_LVKennung As String
    <IsDBField()> Public Property LVAuftraggeberID As Integer
    <IsDBField(LenText:=255)> Public Property GAEBImport As String
    ''' <summary>
    ''' DefaultValue appears only here, on RP_SZ and, as False, on UseDBDPreisRegion. In each of
    ''' these three cases it matches the value the property already holds before any assignment.
    ''' </summary>
    <IsDBField(DefaultValue:=0)> Public Property LVGPexNa As Double
    <IsDBField(LenText:=40)> Public Property LVHeader_GUID As String
    <IsDBField(LenText:=3)> Public Property LVHeader_Coop As String
    <IsDBField(DefaultValue:=0)> Public Property RP_SZ As Integer
    <IsDBField()> Public Property StatusAufmass As Short
    <IsDBField()> Public Property StatusAufmassDatum As Date
    <IsDBField()> Public Property LvInfo As String
    <IsDBField()> Public Property EPAusgabeKZ As Short
    <IsDBField()> Public Property GU_Angebotsdatum As Date
    <IsDBField(LenText:=50)> Public Property DBDPreisRegion As String
    <IsDBField(DefaultValue:=False)> Public Property UseDBDPreisRegion As Boolean
End Class
