' Maps one row of the table named Projekt in the database file PROJEKT.BP3DB onto an object whose
' properties mirror that table's columns. The shared constructor resolves a directory once for the
' whole type through WinPfad. Each instance constructor then joins that directory with the file
' name to seed FullDatabaseName, which a caller may later overwrite on a single instance.
' TabellenName always returns the fixed table name. Every column property is a plain wrapper
' around its own backing field and carries an IsDBField attribute whose arguments declare key,
' required, length, BLOB or default settings; the setters themselves store values unchanged and
' check none of those settings.
Imports Qualevia.Allgemein.DB
Namespace Global.Qualevia.AldeTra.Allgemein.BPKoGrpCrea

''' <summary>
''' The class adds no query or persistence logic of its own. It supplies only the database path, the
''' table name and the attributed field declarations on top of the SingleDBObj base.
''' </summary>
<IsSingleDBObj>
Public Class cBaseProjekt
    Inherits SingleDBObj

    ''' <summary>
    ''' Runs once per type, before the first instance is built or any shared member is used, so
    ''' _WinPfad is already filled when the instance constructor reads it.
    ''' </summary>
    Shared Sub New()
        ' The False argument is passed through unchanged. Whatever WinPfad returns, including
        ' Nothing, becomes the directory prefix for every instance created afterwards.
        _WinPfad = WinPfad("PROJEKT", False)
    End Sub

    ''' <summary>
    ''' Written only by the shared constructor. Each instance builds its own joined string at
    ''' construction, so a later change here would not alter FullDatabaseName on objects that
    ''' already exist.
    ''' </summary>
    Private Shared _WinPfad As String
    ''' <summary>
    ''' No separator is added between directory and file name. If the directory string lacks a
    ''' trailing separator, the file name is appended directly to the last folder name.
    ''' </summary>
    Private Const databaseName As String = "PROJEKT.BP3DB"
    Private Const tabName As String = "Projekt"

    Public Sub New()
        ' Base construction completes first, so the base object is set up before this class writes
        ' its path field.
        MyBase.New()
        ' A directory string D that ends in a separator gives D followed by PROJEKT.BP3DB. If
        ' _WinPfad is Nothing, the & operator treats it as empty and the result is just
        ' PROJEKT.BP3DB.
        mvarFullDatabaseName = _WinPfad & databaseName
    End Sub

    ''' <summary>
    ''' Per-instance path. It starts as the joined default, and only the property setter changes it
    ''' afterwards.
    ''' </summary>
    Private mvarFullDatabaseName As String
    Public Overrides Property FullDatabaseName As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            ' The inequality uses VB string comparison, under which Nothing and an empty string
            ' are equal. Assigning an empty string over Nothing, or the reverse, therefore leaves
            ' the old value in place; otherwise the guard only skips rewriting an identical
            ' string.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Does not depend on FullDatabaseName, so pointing an instance at another file does not change
    ''' the table name it reports.
    ''' </summary>
    Public Overrides ReadOnly Property TabellenName As String
        Get
            Return tabName
        End Get
    End Property

    Private mvarID As Integer
    ''' <summary>
    ''' Declared as primary key with auto-increment. The Integer field is 0 until a value is
    ''' assigned, and the setter accepts any number, including negatives.
    ''' </summary>
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True)>
    Public Property ID() As Integer
        Get
            Return mvarID
        End Get
        Set(ByVal value As Integer)
            mvarID = value
        End Set
    End Property

    Private mvarProNr As String
    ''' <summary>
    ''' Declared as secondary key, required, and limited to 30 characters. None of this is enforced
    ''' here, so a longer string or Nothing is stored as given, and any check is left to code that
    ''' reads the attribute.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=30)>
    Public Property ProNr() As String
        Get
            Return mvarProNr
        End Get
        Set(ByVal value As String)
            mvarProNr = value
        End Set
    End Property

    Private mvarProBez As String
    ''' <summary>
    ''' The required flag and the 60-character limit exist only in the attribute, exactly as with
    ''' ProNr.
    ''' </summary>
    <IsDBField(IsRequired:=True, LenText:=60)>
    Public Property ProBez() As String
        Get
            Return mvarProBez
        End Get
        Set(ByVal value As String)
            mvarProBez = value
        End Set
    End Property

    Private mvarAdrBauHerr As Integer
    <IsDBField()>
    Public Property AdrBauHerr() As Integer
        Get
            Return mvarAdrBauHerr
        End Get
        Set(ByVal value As Integer)
            mvarAdrBauHerr = value
        End Set
    End Property

    Private mvarBauBeginn As Date
    ''' <summary>
    ''' BauBeginn and BauEnde hold Date's default value until set. Nothing here checks that BauEnde
    ''' lies after BauBeginn.
    ''' </summary>
    <IsDBField()>
    Public Property BauBeginn() As Date
        Get
            Return mvarBauBeginn
        End Get
        Set(ByVal value As Date)
            mvarBauBeginn = value
        End Set
    End Property

    Private mvarBauEnde As Date
    <IsDBField()>
    Public Property BauEnde() As Date
        Get
            Return mvarBauEnde
        End Get
        Set(ByVal value As Date)
            mvarBauEnde = value
        End Set
    End Property

    Private mvarKonjunktur As String
    ''' <summary>
    ''' Konjunktur, RegionalKonjunktur, BauStandard and VergabeArt are declared with a length of 1,
    ''' yet the setters accept strings of any length.
    ''' </summary>
    <IsDBField(LenText:=1)>
    Public Property Konjunktur() As String
        Get
            Return mvarKonjunktur
        End Get
        Set(ByVal value As String)
            mvarKonjunktur = value
        End Set
    End Property

    Private mvarRegionalKonjunktur As String
    <IsDBField(LenText:=1)>
    Public Property RegionalKonjunktur() As String
        Get
            Return mvarRegionalKonjunktur
        End Get
        Set(ByVal value As String)
            mvarRegionalKonjunktur = value
        End Set
    End Property

    Private mvarBauStandard As String
    <IsDBField(LenText:=1)>
    Public Property BauStandard() As String
        Get
            Return mvarBauStandard
        End Get
        Set(ByVal value As String)
            mvarBauStandard = value
        End Set
    End Property

    Private mvarLand As String
    <IsDBField(LenText:=3)>
    Public Property Land() As String
        Get
            Return mvarLand
        End Get
        Set(ByVal value As String)
            mvarLand = value
        End Set
    End Property

    Private mvarKreis As String
    <IsDBField(LenText:=20)>
    Public Property Kreis() As String
        Get
            Return mvarKreis
        End Get
        Set(ByVal value As String)
            mvarKreis = value
        End Set
    End Property

    Private mvarVergabeArt As String
    <IsDBField(LenText:=1)>
    Public Property VergabeArt() As String
        Get
            Return mvarVergabeArt
        End Get
        Set(ByVal value As String)
            mvarVergabeArt = value
        End Set
    End Property

    Private mvarHNF As Double
    ''' <summary>
    ''' The measures from HNF through NRI, and WF further down, are stored as Double exactly as
    ''' assigned, with no rounding or conversion applied here.
    ''' </summary>
    <IsDBField()>
    Public Property HNF() As Double
        Get
            Return mvarHNF
        End Get
        Set(ByVal value As Double)
            mvarHNF = value
        End Set
    End Property

    Private mvarNNF As Double
    <IsDBField()>
    Public Property NNF() As Double
        Get
            Return mvarNNF
        End Get
        Set(ByVal value As Double)
            mvarNNF = value
        End Set
    End Property

    Private mvarFF As Double
    <IsDBField()>
    Public Property FF() As Double
        Get
            Return mvarFF
        End Get
        Set(ByVal value As Double)
            mvarFF = value
        End Set
    End Property

    Private mvarVF As Double
    <IsDBField()>
    Public Property VF() As Double
        Get
            Return mvarVF
        End Get
        Set(ByVal value As Double)
            mvarVF = value
        End Set
    End Property

    Private mvarBGF As Double
    <IsDBField()>
    Public Property BGF() As Double
        Get
            Return mvarBGF
        End Get
        Set(ByVal value As Double)
            mvarBGF = value
        End Set
    End Property

    Private mvarBRI As Double
    <IsDBField()>
    Public Property BRI() As Double
        Get
            Return mvarBRI
        End Get
        Set(ByVal value As Double)
            mvarBRI = value
        End Set
    End Property

    Private mvarNRI As Double
    <IsDBField()>
    Public Property NRI() As Double
        Get
            Return mvarNRI
        End Get
        Set(ByVal value As Double)
            mvarNRI = value
        End Set
    End Property

    Private mvarDinTabelleName As String
    <IsDBField(LenText:=15)>
    Public Property DinTabelleName() As String
        Get
            Return mvarDinTabelleName
        End Get
        Set(ByVal value As String)
            mvarDinTabelleName = value
        End Set
    End Property

    Private mvarDinKZ As Short
    ''' <summary>
    ''' DinKZ, SatzLockKZ, Verfahrensart, EasyKalkKZ and Archiviert are Short and so hold only
    ''' -32768 to 32767. An Integer outside that range cannot be converted into them.
    ''' </summary>
    <IsDBField()>
    Public Property DinKZ() As Short
        Get
            Return mvarDinKZ
        End Get
        Set(ByVal value As Short)
            mvarDinKZ = value
        End Set
    End Property

    Private mvarBemerkung() As Byte
    ''' <summary>
    ''' Marked as BLOB. The getter returns the stored array reference itself, so a caller that edits
    ''' the returned bytes also changes this object's value. Nothing is returned when no value was
    ''' set.
    ''' </summary>
    <IsDBField(IsBLOB:=True)>
    Public Property Bemerkung() As Byte()
        Get
            Return mvarBemerkung
        End Get
        Set(ByVal value() As Byte)
            mvarBemerkung = value
        End Set
    End Property

    Private mvarLetzteSicherung As Date
    <IsDBField()>
    Public Property LetzteSicherung() As Date
        Get
            Return mvarLetzteSicherung
        End Get
        Set(ByVal value As Date)
            mvarLetzteSicherung = value
        End Set
    End Property

    Private mvarGesichert As Boolean
    ''' <summary>
    ''' Boolean columns such as Gesichert, Projektstatus, IsRVProj and AuswertungGU read False until
    ''' assigned.
    ''' </summary>
    <IsDBField()>
    Public Property Gesichert() As Boolean
        Get
            Return mvarGesichert
        End Get
        Set(ByVal value As Boolean)
            mvarGesichert = value
        End Set
    End Property

    Private mvarSatzLockKZ As Short
    <IsDBField()>
    Public Property SatzLockKZ() As Short
        Get
            Return mvarSatzLockKZ
        End Get
        Set(ByVal value As Short)
            mvarSatzLockKZ = value
        End Set
    End Property

    Private mvarDummy As String
    <IsDBField(LenText:=50)>
    Public Property Dummy() As String
        Get
            Return mvarDummy
        End Get
        Set(ByVal value As String)
            mvarDummy = value
        End Set
    End Property

    Private mvarProjektstatus As Boolean
    <IsDBField()>
    Public Property Projektstatus() As Boolean
        Get
            Return mvarProjektstatus
        End Get
        Set(ByVal value As Boolean)
            mvarProjektstatus = value
        End Set
    End Property

    Private mvarFlurNr As String
    ''' <summary>
    ''' FlurNr, FlurStueckNr, Gemeinde, Gemarkung, ProStrasse, ProLand and ProOrt are each declared
    ''' with 50 characters. ProPlz is the exception among the address strings at 8.
    ''' </summary>
    <IsDBField(LenText:=50)>
    Public Property FlurNr() As String
        Get
            Return mvarFlurNr
        End Get
        Set(ByVal value As String)
            mvarFlurNr = value
        End Set
    End Property

    Private mvarFlurStueckNr As String
    <IsDBField(LenText:=50)>
    Public Property FlurStueckNr() As String
        Get
            Return mvarFlurStueckNr
        End Get
        Set(ByVal value As String)
            mvarFlurStueckNr = value
        End Set
    End Property

    Private mvarGemeinde As String
    <IsDBField(LenText:=50)>
    Public Property Gemeinde() As String
        Get
            Return mvarGemeinde
        End Get
        Set(ByVal value As String)
            mvarGemeinde = value
        End Set
    End Property

    Private mvarGemarkung As String
    <IsDBField(LenText:=50)>
    Public Property Gemarkung() As String
        Get
            Return mvarGemarkung
        End Get
        Set(ByVal value As String)
            mvarGemarkung = value
        End Set
    End Property

    Private mvarProStrasse As String
    <IsDBField(LenText:=50)>
    Public Property ProStrasse() As String
        Get
            Return mvarProStrasse
        End Get
        Set(ByVal value As String)
            mvarProStrasse = value
        End Set
    End Property

    Private mvarProLand As String
    <IsDBField(LenText:=50)>
    Public Property ProLand() As String
        Get
            Return mvarProLand
        End Get
        Set(ByVal value As String)
            mvarProLand = value
        End Set
    End Property

    Private mvarProPlz As String
    <IsDBField(LenText:=8)>
    Public Property ProPlz() As String
        Get
            Return mvarProPlz
        End Get
        Set(ByVal value As String)
            mvarProPlz = value
        End Set
    End Property

    Private mvarProOrt As String
    <IsDBField(LenText:=50)>
    Public Property ProOrt() As String
        Get
            Return mvarProOrt
        End Get
        Set(ByVal value As String)
            mvarProOrt = value
        End Set
    End Property

    Private mvarVerfahrensart As Short
    <IsDBField()>
    Public Property Verfahrensart() As Short
        Get
            Return mvarVerfahrensart
        End Get
        Set(ByVal value As Short)
            mvarVerfahrensart = value
        End Set
    End Property

    Private mvarWF As Double
    <IsDBField()>
    Public Property WF() As Double
        Get
            Return mvarWF
        End Get
        Set(ByVal value As Double)
            mvarWF = value
        End Set
    End Property

    Private mvarProWaehrung As String
    ''' <summary>
    ''' Declared with 4 characters, like the other length limits only as attribute metadata.
    ''' </summary>
    <IsDBField(LenText:=4)>
    Public Property ProWaehrung() As String
        Get
            Return mvarProWaehrung
        End Get
        Set(ByVal value As String)
            mvarProWaehrung = value
        End Set
    End Property

    Private mvarProBez2 As String
    <IsDBField(LenText:=255)>
    Public Property ProBez2() As String
        Get
            Return mvarProBez2
        End Get
        Set(ByVal value As String)
            mvarProBez2 = value
        End Set
    End Property

    Private mvarGesSchaetzSumme As Decimal
    ''' <summary>
    ''' GesSchaetzSumme is Decimal and keeps exact decimal digits. The budget and estimate figures
    ''' below are Double and can carry binary rounding error, so comparing the two kinds for
    ''' equality may fail on values that look the same.
    ''' </summary>
    <IsDBField()>
    Public Property GesSchaetzSumme() As Decimal
        Get
            Return mvarGesSchaetzSumme
        End Get
        Set(ByVal value As Decimal)
            mvarGesSchaetzSumme = value
        End Set
    End Property

    Private mvarAktualisierung As Date
    <IsDBField()>
    Public Property Aktualisierung() As Date
        Get
            Return mvarAktualisierung
        End Get
        Set(ByVal value As Date)
            mvarAktualisierung = value
        End Set
    End Property

    Private mvarLastUser As Integer
    <IsDBField()>
    Public Property LastUser() As Integer
        Get
            Return mvarLastUser
        End Get
        Set(ByVal value As Integer)
            mvarLastUser = value
        End Set
    End Property

    Private mvarBudgetNetto As Double
    ''' <summary>
    ''' The netto and brutto pairs are independent fields. No property derives one from the other or
    ''' from ProMwst, so nothing here keeps a pair consistent.
    ''' </summary>
    <IsDBField()>
    Public Property BudgetNetto() As Double
        Get
            Return mvarBudgetNetto
        End Get
        Set(ByVal value As Double)
            mvarBudgetNetto = value
        End Set
    End Property

    Private mvarBudgetBrutto As Double
    <IsDBField()>
    Public Property BudgetBrutto() As Double
        Get
            Return mvarBudgetBrutto
        End Get
        Set(ByVal value As Double)
            mvarBudgetBrutto = value
        End Set
    End Property

    Private mvarSchaetzNetto As Double
    <IsDBField()>
    Public Property SchaetzNetto() As Double
        Get
            Return mvarSchaetzNetto
        End Get
        Set(ByVal value As Double)
            mvarSchaetzNetto = value
        End Set
    End Property

    Private mvarSchaetzBrutto As Double
    <IsDBField()>
    Public Property SchaetzBrutto() As Double
        Get
            Return mvarSchaetzBrutto
        End Get
        Set(ByVal value As Double)
            mvarSchaetzBrutto = value
        End Set
    End Property

    Private mvarObjNetto As Double
    <IsDBField()>
    Public Property ObjNetto() As Double
        Get
            Return mvarObjNetto
        End Get
        Set(ByVal value As Double)
            mvarObjNetto = value
        End Set
    End Property

    Private mvarObjBrutto As Double
    <IsDBField()>
    Public Property ObjBrutto() As Double
        Get
            Return mvarObjBrutto
        End Get
        Set(ByVal value As Double)
            mvarObjBrutto = value
        End Set
    End Property

    Private mvarStrukturId As Integer
    ''' <summary>
    ''' StrukturId and AuftraggeberID are plain Integer columns without key flags, and 0 is what an
    ''' unset value reads as.
    ''' </summary>
    <IsDBField()>
    Public Property StrukturId() As Integer
        Get
            Return mvarStrukturId
        End Get
        Set(ByVal value As Integer)
            mvarStrukturId = value
        End Set
    End Property

    Private mvarAuftraggeberID As Integer
    <IsDBField()>
    Public Property AuftraggeberID() As Integer
        Get
            Return mvarAuftraggeberID
        End Get
        Set(ByVal value As Integer)
            mvarAuftraggeberID = value
        End Set
    End Property

    Private mvarEasyKalkKZ As Short
    <IsDBField()>
    Public Property EasyKalkKZ() As Short
        Get
            Return mvarEasyKalkKZ
        End Get
        Set(ByVal value As Short)
            mvarEasyKalkKZ = value
        End Set
    End Property

    Private mvarIsRVProj As Boolean
    <IsDBField()>
    Public Property IsRVProj() As Boolean
        Get
            Return mvarIsRVProj
        End Get
        Set(ByVal value As Boolean)
            mvarIsRVProj = value
        End Set
    End Property

    Private mvarAuswertungGU As Boolean
    <IsDBField()>
    Public Property AuswertungGU() As Boolean
        Get
            Return mvarAuswertungGU
        End Get
        Set(ByVal value As Boolean)
            mvarAuswertungGU = value
        End Set
    End Property

    Private mvarBemerkung_Text As String
    ''' <summary>
    ''' Declared without LenText, as is ProjektDir, unlike the other string columns. It is a
    ''' separate field from the byte-array Bemerkung, and neither is filled from the other.
    ''' </summary>
    <IsDBField()>
    Public Property Bemerkung_Text() As String
        Get
            Return mvarBemerkung_Text
        End Get
        Set(ByVal value As String)
            mvarBemerkung_Text = value
        End Set
    End Property

    Private mvarKGFrei_Name1 As String
    ''' <summary>
    ''' KGFrei_Name1 and KGFrei_Name2 share the same 21-character declaration and are stored
    ''' independently.
    ''' </summary>
    <IsDBField(LenText:=21)>
    Public Property KGFrei_Name1() As String
        Get
            Return mvarKGFrei_Name1
        End Get
        Set(ByVal value As String)
            mvarKGFrei_Name1 = value
        End Set
    End Property

    Private mvarKGFrei_Name2 As String
    <IsDBField(LenText:=21)>
    Public Property KGFrei_Name2() As String
        Get
            Return mvarKGFrei_Name2
        End Get
        Set(ByVal value As String)
            mvarKGFrei_Name2 = value
        End Set
    End Property

    Private mvarProjektDir As String
    <IsDBField()>
    Public Property ProjektDir() As String
        Get
            Return mvarProjektDir
        End Get
        Set(ByVal value As String)
            mvarProjektDir = value
        End Set
    End Property

    Private mvarArchiviert As Short
    ''' <summary>
    ''' DefaultValue 0 matches the Short field's own initial value, so a new object already carries
    ''' 0 before anything is assigned.
    ''' </summary>
    <IsDBField(DefaultValue:=0)>
    Public Property Archiviert() As Short
        Get
            Return mvarArchiviert
        End Get
        Set(ByVal value As Short)
            mvarArchiviert = value
        End Set
    End Property

    Private mvarProjekt_GUID As String
    ''' <summary>
    ''' Stored as plain text capped at 40 characters in the attribute. Nothing here generates a
    ''' value or checks its format.
    ''' </summary>
    <IsDBField(LenText:=40)>
    Public Property Projekt_GUID() As String
        Get
            Return mvarProjekt_GUID
        End Get
        Set(ByVal value As String)
            mvarProjekt_GUID = value
        End Set
    End Property

    Private mvarProjekt_Coop As String
    ''' <summary>
    ''' Declared with 3 characters, the same width as Land, though the two fields are unrelated in
    ''' this code.
    ''' </summary>
    <IsDBField(LenText:=3)>
    Public Property Projekt_Coop() As String
        Get
            Return mvarProjekt_Coop
        End Get
        Set(ByVal value As String)
            mvarProjekt_Coop = value
        End Set
    End Property

    Private mvarProMwst As Double
    ''' <summary>
    ''' Stored as given. No property here applies it to the netto figures to produce a brutto value.
    ''' </summary>
    <IsDBField()>
    Public Property ProMwst() As Double
        Get
            Return mvarProMwst
        End Get
        Set(ByVal value As Double)
            mvarProMwst = value
        End Set
    End Property

    Private mvarAktSumNetto As Double
    ''' <summary>
    ''' Like the other netto figures, AktSumNetto is assigned directly and has no computed brutto
    ''' counterpart in this class.
    ''' </summary>
    <IsDBField()>
    Public Property AktSumNetto() As Double
        Get
            Return mvarAktSumNetto
        End Get
        Set(ByVal value As Double)
            mvarAktSumNetto = value
        End Set
    End Property

End Class
End Namespace
