' Maps one row of the Elkat_Elemente table in ELKAT.BP3DB to a typed object for the SingleDBObj
' base class, the same file that the Ele_Inhalte and Elkat_Header classes point to. Construction
' fixes the database path from the shared WinPfad prefix, and the overridden properties hand the
' path and table name to the base class. The attributed auto-properties describe the columns. Text
' columns carry a maximum length in their attribute, and four long-text columns are byte arrays
' marked as BLOBs.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()> _
Public Class cBaseElkat_Elemente
    Inherits Qualevia.Allgemein.DB.SingleDBObj
    '           ========== Datenbankbezogende Programmteile

    '           Datenbankbezogene Konstanten
    Private Shared _WinPfad As String = WinPfad("ELEMENTE", False)

    Private Const databaseName As String = "ELKAT.BP3DB"
    Private Const tabName As String = "Elkat_Elemente"

    '           Datenbankbezogene Variablen
    Private mvarFullDatabaseName As String

    '           Konstruktor der Klasse
    '           ----------------------
    Public Sub New()
        ' Runs per instance but reads the shared prefix computed once at type initialisation;
        ' without a trailing separator in that prefix, the file name would be joined directly onto
        ' the last folder name.
        mvarFullDatabaseName = _WinPfad + databaseName
    End Sub


    '           Abstrakte Eigenschaften, die implementiert werden müssen!
    '           ---------------------------------------------------------
    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            ' Assigning a new path affects only this instance; the shared prefix and other
            ' instances keep the default.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            ' The table name is a constant and cannot be changed per instance, unlike the database
            ' path.
            TabellenName = tabName
        End Get
    End Property

    '           Eigenschaften
    '           =============
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> _
    Public Property ID() As Integer

    <IsDBField(LenText:=12)> _
    Public Property Nummer() As String

    <IsDBField(LenText:=250)> _
    Public Property Kurztext() As String

    ''' <summary>
    ''' Komplexbeschreibung, PreisHinweis, HinweisText and Langtext are the four byte-array columns
    ''' flagged as BLOBs, and each has a like-named integer column ending in Hoch further down.
    ''' </summary>
    <IsDBField(IsBLOB:=True)> _
    Public Property Komplexbeschreibung() As Byte()

    <IsDBField(IsBLOB:=True)> _
    Public Property PreisHinweis() As Byte()

    ''' <summary>
    ''' Prices are held as Decimal here and in GesamtPreis, VonPreis, MittelPreis and BisPreis,
    ''' while Faktor and PosMenge use Double.
    ''' </summary>
    <IsDBField()> _
    Public Property Preis() As Decimal

    <IsDBField()> _
    Public Property ElkatID() As Integer

    <IsDBField(LenText:=6)> _
    Public Property Einheit() As String

    <IsDBField(LenText:=5)> _
    Public Property VKema() As String

    <IsDBField()> _
    Public Property Faktor() As Double

    ''' <summary>
    ''' The five file columns Datei1 to Datei5 share the same 255-character limit.
    ''' </summary>
    <IsDBField(LenText:=255)> _
    Public Property Datei1() As String

    <IsDBField(LenText:=255)> _
    Public Property Datei2() As String

    <IsDBField(LenText:=255)> _
    Public Property Datei3() As String

    <IsDBField(LenText:=255)> _
    Public Property Datei4() As String

    <IsDBField(LenText:=255)> _
    Public Property Datei5() As String

    ''' <summary>
    ''' Declared Short, like HauptMengenFeld, Updatesperre and the SatzLockKZ column of
    ''' Elkat_Header.
    ''' </summary>
    <IsDBField()> _
    Public Property SatzLockKZ() As Short

    <IsDBField()> _
    Public Property HauptMengenFeld() As Short

    <IsDBField(LenText:=20)> _
    Public Property CADschluessel() As String

    ''' <summary>
    ''' Unlike the other string columns, this one has no LenText in its attribute.
    ''' </summary>
    <IsDBField()> _
    Public Property CAD_TEXTUR() As String

    <IsDBField(LenText:=50)> _
    Public Property Bereich() As String

    <IsDBField(LenText:=50)> _
    Public Property BechKZ() As String

    <IsDBField(LenText:=50)> _
    Public Property HierKey() As String

    <IsDBField(LenText:=50)> _
    Public Property HierParentKey() As String

    <IsDBField(LenText:=50)> _
    Public Property EleTyp() As String

    <IsDBField()> _
    Public Property GesamtPreis() As Decimal

    <IsDBField(IsBLOB:=True)> _
    Public Property HinweisText() As Byte()

    <IsDBField(IsBLOB:=True)> _
    Public Property Langtext() As Byte()

    <IsDBField(LenText:=3)> _
    Public Property StmLBNr() As String

    <IsDBField(LenText:=8)> _
    Public Property StmTextQuelle() As String

    <IsDBField()> _
    Public Property StmSelektion() As Double

    <IsDBField(LenText:=12)> _
    Public Property StmKey() As String

    <IsDBField()> _
    Public Property StmPosID() As Integer

    <IsDBField(LenText:=9)> _
    Public Property StmPosDIN() As String

    ''' <summary>
    ''' StmPosDINNeu06 near the end repeats this column's 9-character limit, as KG276_06 repeats the
    ''' 10-character limit of KG276.
    ''' </summary>
    <IsDBField(LenText:=9)> _
    Public Property StmPosDINNeu() As String

    <IsDBField(LenText:=9)> _
    Public Property StmPosAKS() As String

    <IsDBField()> _
    Public Property VonPreis() As Decimal

    <IsDBField()> _
    Public Property MittelPreis() As Decimal

    <IsDBField()> _
    Public Property BisPreis() As Decimal

    <IsDBField(LenText:=10)> _
    Public Property KG276() As String

    <IsDBField(LenText:=10)> _
    Public Property KG276alt() As String

    <IsDBField()> _
    Public Property AusfuehrungsBes() As Integer

    <IsDBField()> _
    Public Property AusfuehrungsID() As Integer

    <IsDBField(LenText:=10)> _
    Public Property AusfuehrungsNr() As String

    ''' <summary>
    ''' The only Single column in the table, so Zeitwert carries less precision than the Double
    ''' columns.
    ''' </summary>
    <IsDBField()> _
    Public Property Zeitwert() As Single

    <IsDBField(LenText:=3)> _
    Public Property PosStatus() As String

    <IsDBField(LenText:=10)> _
    Public Property FormelNr() As String

    <IsDBField(LenText:=50)> _
    Public Property Formeltext() As String

    <IsDBField()> _
    Public Property PositionsID() As Integer

    <IsDBField(LenText:=250)> _
    Public Property Stichwort() As String

    <IsDBField()> _
    Public Property DosSelNr() As Short

    ''' <summary>
    ''' One of the two Date columns; the other is Aktualisierung.
    ''' </summary>
    <IsDBField()> _
    Public Property PreisDatum() As Date

    <IsDBField()> _
    Public Property PreisSpalte() As Short

    <IsDBField()> _
    Public Property Preisrundung() As Short

    <IsDBField()> _
    Public Property IndexPreis() As Short

    <IsDBField()> _
    Public Property MassenKuerzelID() As Integer

    <IsDBField(LenText:=7)> _
    Public Property Feldkurz() As String

    <IsDBField()> _
    Public Property PosMenge() As Double

    <IsDBField(LenText:=50)> _
    Public Property sElementNr() As String

    <IsDBField(LenText:=5)> _
    Public Property TextKZ() As String

    <IsDBField(LenText:=20)> _
    Public Property ElementIDSirados() As String

    <IsDBField()> _
    Public Property Sortnumber() As Integer

    <IsDBField()> _
    Public Property CADMenge() As Double

    <IsDBField(LenText:=25)> _
    Public Property ElementTyp() As String

    <IsDBField()> _
    Public Property Updatesperre() As Short

    <IsDBField()> _
    Public Property lOLDID() As Integer

    <IsDBField()> _
    Public Property KomplexbeschreibungHoch() As Integer

    <IsDBField()> _
    Public Property PreisHinweisHoch() As Integer

    <IsDBField()> _
    Public Property HinweisTextHoch() As Integer

    <IsDBField()> _
    Public Property LangtextHoch() As Integer

    ''' <summary>
    ''' Aktualisierung, LastUser and VID also close the Ele_Inhalte and Elkat_Header tables, while
    ''' the cache table has only Aktualisierung.
    ''' </summary>
    <IsDBField()> _
    Public Property Aktualisierung() As Date

    <IsDBField()> _
    Public Property LastUser() As Integer

    <IsDBField()> _
    Public Property VID() As Integer

    <IsDBField(LenText:=9)> _
    Public Property StmPosDINNeu06() As String

    <IsDBField(LenText:=10)> _
    Public Property KG276_06() As String
End Class
