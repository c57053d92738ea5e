' Maps one row of the ElementKatalog_Elemente table in ELKAT_Net.BP3DB onto an object. It derives
' from SingleDBObj, overrides FullDatabaseName and TabellenName for the path and table name, and
' marks each column property with IsDBFieldAttribute carrying its key flags, text length or BLOB
' flag. The path lives in a Shared field, so one assignment through any instance changes where
' every instance of this class points. Unset properties keep their .NET defaults: Nothing for
' strings and byte arrays, 0 for numbers, #1/1/0001# for dates.
Imports Qualevia.Allgemein.DB

<IsSingleDBObjAttribute()> _
Public Class cBaseElementKatalog_Elemente
    Inherits SingleDBObj
    Const databaseName as String = "ELKAT_Net.BP3DB"
    Const tabName as String = "ElementKatalog_Elemente"
    ''' <summary>
    ''' Initialised once per type. Because it is Shared, a Set through any instance redirects all
    ''' existing and future instances. cBaseElementKatalog_Struktur defaults to the same file name
    ''' but keeps its own field, so it is not affected.
    ''' </summary>
    Shared mvarFullDatabaseName as String = WinPfad("ELEMENTE", False) & databaseName
   
    ''' <summary>
    ''' Empty body; the only work is the implicit call to SingleDBObj's parameterless constructor.
    ''' </summary>
    Public Sub New()
        
    End Sub
    
    Public Overrides Property FullDatabaseName As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            ' The inequality test only skips rewriting an identical value, so the outcome equals a
            ' plain assignment.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property
    
    Public Overrides ReadOnly Property TabellenName As String
        Get
            TabellenName = tabName
        End Get
    End Property
    
    ''' <summary>
    ''' The only property flagged as primary key, auto-increment and required; GUID below is the
    ''' only one flagged as secondary key.
    ''' </summary>
    <IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> _
    Public Property ID As Integer
    
    <IsDBFieldAttribute(IsSecondaryKey:=True, LenText:=50)> _
    Public Property GUID As String
    
    <IsDBFieldAttribute(LenText:=20)> _
    Public Property Nummer As String
    
    <IsDBFieldAttribute(LenText:=250)> _
    Public Property Kurztext As String
    
    ''' <summary>
    ''' Komplexbeschreibung, PreisHinweis, HinweisText and Langtext are the four Byte() columns and
    ''' the only ones with IsBLOB. Each has an Integer property with the same name plus "Hoch"
    ''' further down.
    ''' </summary>
    <IsDBFieldAttribute(IsBLOB:=True)> _
    Public Property Komplexbeschreibung As Byte()
    
    <IsDBFieldAttribute(IsBLOB:=True)> _
    Public Property PreisHinweis As Byte()
    
    <IsDBFieldAttribute()> _
    Public Property Preis As Decimal
    
    <IsDBFieldAttribute()> _
    Public Property ElkatID As Integer
    
    <IsDBFieldAttribute(LenText:=6)> _
    Public Property Einheit As String
    
    <IsDBFieldAttribute(LenText:=5)> _
    Public Property VKema As String
    
    <IsDBFieldAttribute()> _
    Public Property Faktor As Double
    
    <IsDBFieldAttribute(LenText:=255)> _
    Public Property Datei1 As String
    
    <IsDBFieldAttribute(LenText:=255)> _
    Public Property Datei2 As String
    
    <IsDBFieldAttribute(LenText:=255)> _
    Public Property Datei3 As String
    
    <IsDBFieldAttribute(LenText:=255)> _
    Public Property Datei4 As String
    
    <IsDBFieldAttribute(LenText:=255)> _
    Public Property Datei5 As String
    
    <IsDBFieldAttribute()> _
    Public Property SatzLockKZ As Short
    
    <IsDBFieldAttribute()> _
    Public Property HauptMengenFeld As Short
    
    <IsDBFieldAttribute(LenText:=20)> _
    Public Property CADschluessel As String
    
    ''' <summary>
    ''' The only String property in this class declared without a LenText argument.
    ''' </summary>
    <IsDBFieldAttribute()> _
    Public Property CAD_TEXTUR As String
    
    <IsDBFieldAttribute(LenText:=50)> _
    Public Property Bereich As String
    
    <IsDBFieldAttribute(LenText:=50)> _
    Public Property BechKZ As String
    
    ''' <summary>
    ''' HierKey and HierParentKey both take 50 characters, the same length as GUID.
    ''' </summary>
    <IsDBFieldAttribute(LenText:=50)> _
    Public Property HierKey As String
    
    <IsDBFieldAttribute(LenText:=50)> _
    Public Property HierParentKey As String
    
    <IsDBFieldAttribute(LenText:=50)> _
    Public Property EleTyp As String
    
    <IsDBFieldAttribute()> _
    Public Property GesamtPreis As Decimal
    
    <IsDBFieldAttribute(IsBLOB:=True)> _
    Public Property HinweisText As Byte()
    
    <IsDBFieldAttribute(IsBLOB:=True)> _
    Public Property Langtext As Byte()
    
    <IsDBFieldAttribute(LenText:=3)> _
    Public Property StmLBNr As String
    
    <IsDBFieldAttribute(LenText:=8)> _
    Public Property StmTextQuelle As String
    
    <IsDBFieldAttribute()> _
    Public Property StmSelektion As Double
    
    <IsDBFieldAttribute(LenText:=12)> _
    Public Property StmKey As String
    
    <IsDBFieldAttribute()> _
    Public Property StmPosID As Integer
    
    ''' <summary>
    ''' StmPosDIN, StmPosDINNeu and StmPosAKS share a length of 9, as does StmPosDINNeu06 at the end
    ''' of the class.
    ''' </summary>
    <IsDBFieldAttribute(LenText:=9)> _
    Public Property StmPosDIN As String
    
    <IsDBFieldAttribute(LenText:=9)> _
    Public Property StmPosDINNeu As String
    
    <IsDBFieldAttribute(LenText:=9)> _
    Public Property StmPosAKS As String
    
    <IsDBFieldAttribute()> _
    Public Property VonPreis As Decimal
    
    <IsDBFieldAttribute()> _
    Public Property MittelPreis As Decimal
    
    <IsDBFieldAttribute()> _
    Public Property BisPreis As Decimal
    
    ''' <summary>
    ''' KG276, KG276alt, KG276_06 and KG276_18 are all declared with 10 characters, matching Inh_KG,
    ''' Inh_KG06 and Inh_KG18 in cBaseElementKatalog_Struktur.
    ''' </summary>
    <IsDBFieldAttribute(LenText:=10)> _
    Public Property KG276 As String
    
    <IsDBFieldAttribute(LenText:=10)> _
    Public Property KG276alt As String
    
    <IsDBFieldAttribute()> _
    Public Property AusfuehrungsBes As Integer
    
    <IsDBFieldAttribute()> _
    Public Property AusfuehrungsID As Integer
    
    <IsDBFieldAttribute(LenText:=10)> _
    Public Property AusfuehrungsNr As String
    
    <IsDBFieldAttribute()> _
    Public Property Zeitwert As Single
    
    <IsDBFieldAttribute(LenText:=3)> _
    Public Property PosStatus As String
    
    <IsDBFieldAttribute(LenText:=10)> _
    Public Property FormelNr As String
    
    <IsDBFieldAttribute(LenText:=50)> _
    Public Property Formeltext As String
    
    <IsDBFieldAttribute()> _
    Public Property PositionsID As Integer
    
    <IsDBFieldAttribute(LenText:=250)> _
    Public Property Stichwort As String
    
    <IsDBFieldAttribute()> _
    Public Property DosSelNr As Short
    
    <IsDBFieldAttribute()> _
    Public Property PreisDatum As Date
    
    <IsDBFieldAttribute()> _
    Public Property PreisSpalte As Short
    
    <IsDBFieldAttribute()> _
    Public Property Preisrundung As Short
    
    <IsDBFieldAttribute()> _
    Public Property IndexPreis As Short
    
    <IsDBFieldAttribute()> _
    Public Property MassenKuerzelID As Integer
    
    <IsDBFieldAttribute(LenText:=7)> _
    Public Property Feldkurz As String
    
    <IsDBFieldAttribute()> _
    Public Property PosMenge As Double
    
    <IsDBFieldAttribute(LenText:=50)> _
    Public Property sElementNr As String
    
    <IsDBFieldAttribute(LenText:=5)> _
    Public Property TextKZ As String
    
    <IsDBFieldAttribute(LenText:=20)> _
    Public Property ElementIDSirados As String
    
    <IsDBFieldAttribute()> _
    Public Property Sortnumber As Integer
    
    <IsDBFieldAttribute()> _
    Public Property CADMenge As Double
    
    <IsDBFieldAttribute(LenText:=25)> _
    Public Property ElementTyp As String
    
    <IsDBFieldAttribute()> _
    Public Property Updatesperre As Short
    
    ''' <summary>
    ''' These four Integer columns are named after the four BLOB properties above, one each.
    ''' </summary>
    <IsDBFieldAttribute()> _
    Public Property KomplexbeschreibungHoch As Integer
    
    <IsDBFieldAttribute()> _
    Public Property PreisHinweisHoch As Integer
    
    <IsDBFieldAttribute()> _
    Public Property HinweisTextHoch As Integer
    
    <IsDBFieldAttribute()> _
    Public Property LangtextHoch As Integer
    
    ''' <summary>
    ''' Aktualisierung, LastUser and VID appear with these same types in all three classes.
    ''' </summary>
    <IsDBFieldAttribute()> _
    Public Property Aktualisierung As Date
    
    <IsDBFieldAttribute()> _
    Public Property LastUser As Integer
    
    <IsDBFieldAttribute()> _
    Public Property VID As Integer
    
    <IsDBFieldAttribute(LenText:=9)> _
    Public Property StmPosDINNeu06 As String
    
    <IsDBFieldAttribute(LenText:=10)> _
    Public Property KG276_06 As String
    
    <IsDBFieldAttribute(LenText:=10)> _
    Public Property KG276_18 As String
    
End Class
