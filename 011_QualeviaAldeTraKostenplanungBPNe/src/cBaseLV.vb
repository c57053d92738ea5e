' Holds one row of the table named "LV" as an in-memory object. Each private field in the column
' region backs one public property of the same name, and that property's IsDBField attribute
' carries the column metadata: key flags, required flag, declared text length and BLOB flag. The
' class inherits SingleDBObj and overrides two of its members, the constant table name and a
' settable full database name. Getters return the stored field and setters store the incoming
' value unchanged, with no validation, conversion or change tracking, so callers may set
' properties in any order. Only the FullDatabaseName setter compares the new value with the old
' one before assigning.
Imports Qualevia.Allgemein.DB

''' <summary>
''' The class also inherits SingleDBObj. The attribute takes no arguments, so the table-specific
''' settings sit in the constant returned by TabellenName and in the per-property IsDBField
''' attributes.
''' </summary>
<IsSingleDBObj()> _
Public Class cBaseLV
    Inherits SingleDBObj

    ''' <summary>
    ''' Compile-time constant that TabellenName returns. Changing it changes the table name for
    ''' every instance at once, because no instance field can override it.
    ''' </summary>
    Const tabName As String = "LV"
    ''' <summary>
    ''' Sits outside the column region and has no IsDBField-marked property, unlike every
    ''' column-backed field. It starts as Nothing until FullDatabaseName is assigned.
    ''' </summary>
    Dim mvarFullDatabaseName As String

#Region "Tabellenspalten"
    ''' <summary>
    ''' Class-level Dim is Private in VB, so these fields are reachable only through the properties
    ''' below. Until a setter runs, each holds its type's default: 0 for numeric types, False for
    ''' Boolean, Nothing for String and Byte(), and Date.MinValue (1/1/0001) for Date.
    ''' </summary>
    Dim mvarID As Integer
    Dim mvarPosNr As String
    Dim mvarPosNrForm As String
    ''' <summary>
    ''' Held as Double, and marked below as a secondary-key column. Fractional values such as 10.5
    ''' are stored as given. Computed values can miss exact equality, for example 0.1 + 0.2 is not
    ''' equal to 0.3, so comparisons on derived LfdNr values need care.
    ''' </summary>
    Dim mvarLfdNr As Double
    ''' <summary>
    ''' Short (Int16) fields like this one hold -32768 to 32767. Assigning an Integer such as 40000
    ''' throws OverflowException during the conversion to Short, before the setter body ever runs.
    ''' </summary>
    Dim mvarSatzLockKZ As Short
    Dim mvarStlbNr As String
    Dim mvarStlbMonatJahr As String
    Dim mvarQuellLB As String
    Dim mvarTextQuelle As String
    ''' <summary>
    ''' Integer ID-style columns default to 0, so 0 is what an unassigned reference reads back as.
    ''' Nothing in this class distinguishes 0 from a real link.
    ''' </summary>
    Dim mvarStammTextID As Integer
    Dim mvarStammTextKey As String
    Dim mvarStammTextSelektion As Double
    Dim mvarHier1ID As Integer
    Dim mvarHier2ID As Integer
    Dim mvarHier3ID As Integer
    Dim mvarHier4ID As Integer
    Dim mvarPosKZ As String
    Dim mvarKurztext As String
    ''' <summary>
    ''' Byte() fields store the array reference they are given. See the Langtext property for what
    ''' that means for callers.
    ''' </summary>
    Dim mvarLangtext() As Byte
    Dim mvarDimension As String
    Dim mvarZeit_Einheit As Double
    Dim mvarDin As String
    Dim mvarDinNeu As String
    Dim mvarAKS As String
    Dim mvarZNAB As String
    Dim mvarSkizze As String
    Dim mvarGAEBPosKZ As String
    ''' <summary>
    ''' Decimal, while other fields whose names end in GP or EP, such as mvarDummyGP and
    ''' mvarGU_AGFestEP, are Double. VB arithmetic that mixes the two widens to Double: a Decimal
    ''' 12.5 times a Double 4 yields the Double 50.
    ''' </summary>
    Dim mvarPreis As Decimal
    Dim mvarPreisRundung As Short
    Dim mvarPreisSpalte As Short
    Dim mvarZuschlag As Double
    Dim mvarZuschlagKZ As Short
    Dim mvarDummyGP As Double
    ''' <summary>
    ''' The quantity-style columns here and below, such as LVMenge, AuftragsMenge and verbauteMenge,
    ''' are all Double. They share the floating-point caveats noted for mvarLfdNr.
    ''' </summary>
    Dim mvarLVMenge As Double
    Dim mvarLohnMatKz As Short
    Dim mvarWiederholungsPos As Integer
    Dim mvarEntfaelltKZ As Short
    Dim mvarSchwerpunktKZ As Short
    Dim mvarMassenKZ As String
    Dim mvarAusfuehrung As String
    Dim mvarTextzuHier As Short
    Dim mvarohneGP As Short
    Dim mvarAuftragsMenge As Double
    Dim mvarverbauteMenge As Double
    Dim mvarNachtragKz As Short
    Dim mvarMengenRundung As Short
    Dim mvarKalkulationsKz As Short
    Dim mvarNachtragID As Integer
    Dim mvarRPGP As Decimal
    Dim mvarMassenVM As Short
    Dim mvarZeigSkizze As Short
    Dim mvarLbKos As String
    Dim mvarLvD1 As String
    Dim mvarGAEBPosKZ1 As String
    Dim mvarGAEBPosKZ2 As String
    Dim mvarohneGP1 As Short
    Dim mvarohneGP2 As Short
    Dim mvarEntfaelltKZ1 As Short
    Dim mvarEntfaelltKZ2 As Short
    Dim mvarStammkennung As String
    Dim mvarPreisD1 As Decimal
    Dim mvarPreisD2 As Decimal
    Dim mvarPreisD3 As Decimal
    Dim mvarPreisD4 As Decimal
    Dim mvarSeitenumKZ As String
    Dim mvarSeitenumKZ1 As String
    Dim mvarZuschlagsPosKZ As String
    Dim mvarZuSumPosId As Integer
    Dim mvarZuSumProz As Double
    Dim mvarStlbBauIdent As String
    Dim mvarHier5ID As Integer
    Dim mvarParentId As Integer
    Dim mvarZZ As Short
    Dim mvarZZAlt As Short
    Dim mvarZZBeauftragtKZ As String
    Dim mvarKurztext2() As Byte
    ''' <summary>
    ''' Boolean fields start as False. So an object that has never been assigned cannot be told
    ''' apart from one explicitly set to False.
    ''' </summary>
    Dim mvarFreieMenge As Boolean
    Dim mvarEPVorgabe As Boolean
    Dim mvarPreisD5 As Decimal
    Dim mvarPreisD6 As Decimal
    ''' <summary>
    ''' Date is a value type, so an unassigned date reads back as Date.MinValue rather than Nothing.
    ''' Code testing for "no date" must compare against that value.
    ''' </summary>
    Dim mvarNachtragDatum As Date
    Dim mvarEP110 As Decimal
    Dim mvarStundenlohnPos As Boolean
    Dim mvarnBezugsPos As Short
    Dim mvarsVariante As String
    Dim mvarHierNr1 As String
    Dim mvarHierNr2 As String
    Dim mvarHierNr3 As String
    Dim mvarHierNr4 As String
    Dim mvarHierNr5 As String
    Dim mvarsHierStufe As String
    Dim mvarZuschlagstitelKZ As String
    Dim mvarZuschlagPausch As Decimal
    Dim mvarGP As Decimal
    Dim mvarGPHierInkl As Decimal
    Dim mvarHinweis As String
    Dim mvarLangtextHoch As Integer
    Dim mvarEleMengen As String
    Dim mvarEPInklZu As Decimal
    Dim mvarlAuftragnehmerId As Integer
    Dim mvarnLosGrNr As Short
    ''' <summary>
    ''' Aktualisierung and LastUser are plain settable fields. Nothing in this class stamps them
    ''' when other values change, so the code that saves the row has to fill them.
    ''' </summary>
    Dim mvarAktualisierung As Date
    Dim mvarLastUser As Integer
    Dim mvarVID As Integer
    Dim mvarTextErgFlag As Short
    Dim mvarAusfNr As Short
    Dim mvarNurKtDruck As Boolean
    Dim mvarverbauteMengeUngepr As Double
    Dim mvarKalkEP As Boolean
    Dim mvarPreisD7 As Decimal
    Dim mvarErstAuftragsMenge As Double
    Dim mvarFilterMenge As Double
    Dim mvarNachtragAenderung As String
    Dim mvarKupferzahl As Double
    Dim mvarWarengruppenID As Integer
    Dim mvarWG_Bezeichnung As String
    Dim mvarWG_Wert As Double
    Dim mvarMengeneinheit As Integer
    Dim mvarDinNeu06 As String
    Dim mvarHerkunftsKZ As String
    Dim mvarGarantiemenge As Boolean
    ''' <summary>
    ''' Double, although Preis, EP110 and EPInklZu are Decimal. Values copied between these fields
    ''' pass through a Double/Decimal conversion.
    ''' </summary>
    Dim mvarGU_AGFestEP As Double
    Dim mvarGU_AGFestGP As Double
    Dim mvarNU_ID4GU As Integer
    Dim mvarNU_PosID4GU As Integer
    Dim mvarSchaetzGP As Double
    Dim mvarTLKNr As String
    Dim mvarVerbauteProz As Double
    Dim mvarTextErgNumbers As String
    Dim mvarMarker As String
    Dim mvarKG_Frei1 As String
    Dim mvarKG_Frei2 As String
    Dim mvarPosMwst As Double
    Dim mvarRekos_ID As Integer
    Dim mvarRekos_EmpfComp As String
    Dim mvarRekos_InDate As Date
    Dim mvarZZV As Short
    Dim mvarZZVAlt As Short
    Dim mvarUbNr As Short
    Dim mvarWingMarker As String
    Dim mvarRPAbgeschlossen As Boolean
    Dim mvarZuschlagMerker As String
    Dim mvarP3Stamm As String
    Dim mvarNAStatusPosInfo As String
    Dim mvarverbauteMengePrognose As Double
    Dim mvarEntfaellt4NaID As Integer
    Dim mvarGU_AGZuschlag As Double
    ''' <summary>
    ''' Kept as text rather than as a System.Guid, so no format is enforced at this level.
    ''' </summary>
    Dim mvarGUIDID As String
    Dim mvarDIN18 As String
#End Region

#Region "Properties"

    ''' <summary>
    ''' Overrides the base member. It reads and writes only mvarFullDatabaseName, and no column
    ''' property depends on it.
    ''' </summary>
    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(Value As String)
            ' Assigns only when the value differs. Reading the property back gives the same result
            ' either way; the comparison just skips a redundant write.
            If mvarFullDatabaseName <> Value Then
                mvarFullDatabaseName = Value
            End If
        End Set

    End Property

    ''' <summary>
    ''' ReadOnly override that returns the tabName constant. Every instance therefore reports "LV"
    ''' regardless of FullDatabaseName or any column value.
    ''' </summary>
    Public Overrides ReadOnly Property TabellenName() As String
        Get
            TabellenName = tabName
        End Get
    End Property


    ''' <summary>
    ''' The only property flagged IsPrimeryKey and IsAutoIncrement. Its setter still accepts any
    ''' Integer, and a freshly created object carries 0 until a value is assigned.
    ''' </summary>
    <IsDBField(IsPrimeryKey:=True, IsRequired:=True, IsAutoIncrement:=True)> _
 Public Property ID() As Integer
        Get
            ID = mvarID
        End Get
        Set(Value As Integer)
            mvarID = Value
        End Set
    End Property

    ''' <summary>
    ''' LenText:=18 is declared metadata only. The setter stores a 25-character string intact, so
    ''' any length limit is applied only by whatever code reads the attribute.
    ''' </summary>
    <IsDBField(LenText:=18)> _
 Public Property PosNr() As String
        Get
            PosNr = mvarPosNr
        End Get
        Set(Value As String)
            mvarPosNr = Value
        End Set
    End Property

    ''' <summary>
    ''' PosNrForm and LfdNr are the two properties flagged IsSecondaryKey, and both are also
    ''' IsRequired. The setter nevertheless accepts Nothing, leaving the required check to code
    ''' outside this class.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, LenText:=20, IsRequired:=True)> _
 Public Property PosNrForm() As String
        Get
            PosNrForm = mvarPosNrForm
        End Get
        Set(Value As String)
            mvarPosNrForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Second member of the secondary-key pair with PosNrForm. As a Double it is never Nothing, so
    ''' "required" is always met at this level, even by the default 0.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True)> _
 Public Property LfdNr() As Double
        Get
            LfdNr = mvarLfdNr
        End Get
        Set(Value As Double)
            mvarLfdNr = Value
        End Set
    End Property

    ''' <summary>
    ''' Attribute with no arguments: not a key, not required and no declared length. Every numeric,
    ''' Boolean and Date column in this class has this shape except ID and LfdNr. No setter in this
    ''' class reads SatzLockKZ before writing.
    ''' </summary>
    <IsDBField()> _
 Public Property SatzLockKZ() As Short
        Get
            SatzLockKZ = mvarSatzLockKZ
        End Get
        Set(Value As Short)
            mvarSatzLockKZ = Value
        End Set
    End Property

    ''' <summary>
    ''' StlbNr, StlbMonatJahr and StlbBauIdent are separate fields. Setting one does not touch the
    ''' others.
    ''' </summary>
    <IsDBField(LenText:=14)> _
 Public Property StlbNr() As String
        Get
            StlbNr = mvarStlbNr
        End Get
        Set(Value As String)
            mvarStlbNr = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared length of 4. As with every LenText here, the setter does not trim or pad, so a
    ''' 6-character value is kept in full.
    ''' </summary>
    <IsDBField(LenText:=4)> _
 Public Property StlbMonatJahr() As String
        Get
            StlbMonatJahr = mvarStlbMonatJahr
        End Get
        Set(Value As String)
            mvarStlbMonatJahr = Value
        End Set
    End Property

    <IsDBField(LenText:=3)> _
 Public Property QuellLB() As String
        Get
            QuellLB = mvarQuellLB
        End Get
        Set(Value As String)
            mvarQuellLB = Value
        End Set
    End Property

    <IsDBField(LenText:=8)> _
 Public Property TextQuelle() As String
        Get
            TextQuelle = mvarTextQuelle
        End Get
        Set(Value As String)
            mvarTextQuelle = Value
        End Set
    End Property

    ''' <summary>
    ''' StammTextID, StammTextKey and StammTextSelektion are independent fields. Assigning the ID
    ''' does not look up or clear the key.
    ''' </summary>
    <IsDBField()> _
 Public Property StammTextID() As Integer
        Get
            StammTextID = mvarStammTextID
        End Get
        Set(Value As Integer)
            mvarStammTextID = Value
        End Set
    End Property

    <IsDBField(LenText:=20)> _
 Public Property StammTextKey() As String
        Get
            StammTextKey = mvarStammTextKey
        End Get
        Set(Value As String)
            mvarStammTextKey = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property StammTextSelektion() As Double
        Get
            StammTextSelektion = mvarStammTextSelektion
        End Get
        Set(Value As Double)
            mvarStammTextSelektion = Value
        End Set
    End Property

    ''' <summary>
    ''' Hier1ID to Hier4ID, and Hier5ID further down, are independent Integer fields. No setter
    ''' keeps them consistent with the HierNr1 to HierNr5 text fields.
    ''' </summary>
    <IsDBField()> _
 Public Property Hier1ID() As Integer
        Get
            Hier1ID = mvarHier1ID
        End Get
        Set(Value As Integer)
            mvarHier1ID = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property Hier2ID() As Integer
        Get
            Hier2ID = mvarHier2ID
        End Get
        Set(Value As Integer)
            mvarHier2ID = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property Hier3ID() As Integer
        Get
            Hier3ID = mvarHier3ID
        End Get
        Set(Value As Integer)
            mvarHier3ID = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property Hier4ID() As Integer
        Get
            Hier4ID = mvarHier4ID
        End Get
        Set(Value As Integer)
            mvarHier4ID = Value
        End Set
    End Property

    <IsDBField(LenText:=3)> _
 Public Property PosKZ() As String
        Get
            PosKZ = mvarPosKZ
        End Get
        Set(Value As String)
            mvarPosKZ = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared length 255, the largest LenText used in this class, shared with Skizze,
    ''' Ausfuehrung, Hinweis, TextErgNumbers and P3Stamm.
    ''' </summary>
    <IsDBField(LenText:=255)> _
 Public Property Kurztext() As String
        Get
            Kurztext = mvarKurztext
        End Get
        Set(Value As String)
            mvarKurztext = Value
        End Set
    End Property

    ''' <summary>
    ''' Flagged IsBLOB. The getter returns the stored array itself rather than a copy, so a caller
    ''' that edits the returned bytes changes this object's Langtext as well. It returns Nothing
    ''' when no array was ever set.
    ''' </summary>
    <IsDBField(IsBLOB:=True)> _
 Public Property Langtext() As Byte()
        Get
            Langtext = mvarLangtext
        End Get
        Set(Value As Byte())
            mvarLangtext = Value
        End Set
    End Property

    ''' <summary>
    ''' Six-character text field. The separate Mengeneinheit property further down is an Integer,
    ''' and no setter links the two.
    ''' </summary>
    <IsDBField(LenText:=6)> _
 Public Property Dimension() As String
        Get
            Dimension = mvarDimension
        End Get
        Set(Value As String)
            mvarDimension = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property Zeit_Einheit() As Double
        Get
            Zeit_Einheit = mvarZeit_Einheit
        End Get
        Set(Value As Double)
            mvarZeit_Einheit = Value
        End Set
    End Property

    ''' <summary>
    ''' Din, DinNeu, DinNeu06 and DIN18 each have declared length 12 and are stored independently.
    ''' Writing one never updates another.
    ''' </summary>
    <IsDBField(LenText:=12)> _
 Public Property Din() As String
        Get
            Din = mvarDin
        End Get
        Set(Value As String)
            mvarDin = Value
        End Set
    End Property

    <IsDBField(LenText:=12)> _
 Public Property DinNeu() As String
        Get
            DinNeu = mvarDinNeu
        End Get
        Set(Value As String)
            mvarDinNeu = Value
        End Set
    End Property

    <IsDBField(LenText:=12)> _
 Public Property AKS() As String
        Get
            AKS = mvarAKS
        End Get
        Set(Value As String)
            mvarAKS = Value
        End Set
    End Property

    <IsDBField(LenText:=18)> _
 Public Property ZNAB() As String
        Get
            ZNAB = mvarZNAB
        End Get
        Set(Value As String)
            mvarZNAB = Value
        End Set
    End Property

    <IsDBField(LenText:=255)> _
 Public Property Skizze() As String
        Get
            Skizze = mvarSkizze
        End Get
        Set(Value As String)
            mvarSkizze = Value
        End Set
    End Property

    <IsDBField(LenText:=3)> _
 Public Property GAEBPosKZ() As String
        Get
            GAEBPosKZ = mvarGAEBPosKZ
        End Get
        Set(Value As String)
            mvarGAEBPosKZ = Value
        End Set
    End Property

    ''' <summary>
    ''' Decimal column. No rounding is applied here, even though PreisRundung exists as a separate
    ''' Short field.
    ''' </summary>
    <IsDBField()> _
 Public Property Preis() As Decimal
        Get
            Preis = mvarPreis
        End Get
        Set(Value As Decimal)
            mvarPreis = Value
        End Set
    End Property

    ''' <summary>
    ''' Short value kept as given. The setter does not round Preis or any other field.
    ''' </summary>
    <IsDBField()> _
 Public Property PreisRundung() As Short
        Get
            PreisRundung = mvarPreisRundung
        End Get
        Set(Value As Short)
            mvarPreisRundung = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property PreisSpalte() As Short
        Get
            PreisSpalte = mvarPreisSpalte
        End Get
        Set(Value As Short)
            mvarPreisSpalte = Value
        End Set
    End Property

    ''' <summary>
    ''' Double, while ZuschlagPausch is Decimal. Combining the two in arithmetic produces a Double,
    ''' as described for mvarPreis.
    ''' </summary>
    <IsDBField()> _
 Public Property Zuschlag() As Double
        Get
            Zuschlag = mvarZuschlag
        End Get
        Set(Value As Double)
            mvarZuschlag = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property ZuschlagKZ() As Short
        Get
            ZuschlagKZ = mvarZuschlagKZ
        End Get
        Set(Value As Short)
            mvarZuschlagKZ = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property DummyGP() As Double
        Get
            DummyGP = mvarDummyGP
        End Get
        Set(Value As Double)
            mvarDummyGP = Value
        End Set
    End Property

    ''' <summary>
    ''' Double quantity with no relation enforced to AuftragsMenge or verbauteMenge. Each is set
    ''' separately.
    ''' </summary>
    <IsDBField()> _
 Public Property LVMenge() As Double
        Get
            LVMenge = mvarLVMenge
        End Get
        Set(Value As Double)
            mvarLVMenge = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property LohnMatKz() As Short
        Get
            LohnMatKz = mvarLohnMatKz
        End Get
        Set(Value As Short)
            mvarLohnMatKz = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property WiederholungsPos() As Integer
        Get
            WiederholungsPos = mvarWiederholungsPos
        End Get
        Set(Value As Integer)
            mvarWiederholungsPos = Value
        End Set
    End Property

    ''' <summary>
    ''' Short flag rather than Boolean, like EntfaelltKZ1 and EntfaelltKZ2. Values other than 0 and
    ''' 1, such as 5 or -1, are stored as given.
    ''' </summary>
    <IsDBField()> _
 Public Property EntfaelltKZ() As Short
        Get
            EntfaelltKZ = mvarEntfaelltKZ
        End Get
        Set(Value As Short)
            mvarEntfaelltKZ = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property SchwerpunktKZ() As Short
        Get
            SchwerpunktKZ = mvarSchwerpunktKZ
        End Get
        Set(Value As Short)
            mvarSchwerpunktKZ = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared length 1. As with the other one-character fields, a longer string is still stored
    ''' whole by the setter.
    ''' </summary>
    <IsDBField(LenText:=1)> _
 Public Property MassenKZ() As String
        Get
            MassenKZ = mvarMassenKZ
        End Get
        Set(Value As String)
            mvarMassenKZ = Value
        End Set
    End Property

    <IsDBField(LenText:=255)> _
 Public Property Ausfuehrung() As String
        Get
            Ausfuehrung = mvarAusfuehrung
        End Get
        Set(Value As String)
            mvarAusfuehrung = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property TextzuHier() As Short
        Get
            TextzuHier = mvarTextzuHier
        End Get
        Set(Value As Short)
            mvarTextzuHier = Value
        End Set
    End Property

    ''' <summary>
    ''' Short, not Boolean, like ohneGP1 and ohneGP2 below. The three are separate fields, and
    ''' setting one leaves the others unchanged.
    ''' </summary>
    <IsDBField()> _
 Public Property ohneGP() As Short
        Get
            ohneGP = mvarohneGP
        End Get
        Set(Value As Short)
            mvarohneGP = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property AuftragsMenge() As Double
        Get
            AuftragsMenge = mvarAuftragsMenge
        End Get
        Set(Value As Double)
            mvarAuftragsMenge = Value
        End Set
    End Property

    ''' <summary>
    ''' Double column that does not feed VerbauteProz or verbauteMengeUngepr. Any percentage or
    ''' comparison between them must be computed by the caller.
    ''' </summary>
    <IsDBField()> _
 Public Property verbauteMenge() As Double
        Get
            verbauteMenge = mvarverbauteMenge
        End Get
        Set(Value As Double)
            mvarverbauteMenge = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property NachtragKz() As Short
        Get
            NachtragKz = mvarNachtragKz
        End Get
        Set(Value As Short)
            mvarNachtragKz = Value
        End Set
    End Property

    ''' <summary>
    ''' Short value stored as given. The setter does not round LVMenge, AuftragsMenge or any other
    ''' quantity field.
    ''' </summary>
    <IsDBField()> _
 Public Property MengenRundung() As Short
        Get
            MengenRundung = mvarMengenRundung
        End Get
        Set(Value As Short)
            mvarMengenRundung = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property KalkulationsKz() As Short
        Get
            KalkulationsKz = mvarKalkulationsKz
        End Get
        Set(Value As Short)
            mvarKalkulationsKz = Value
        End Set
    End Property

    ''' <summary>
    ''' NachtragID, NachtragKz, NachtragDatum and NachtragAenderung are independent fields. Setting
    ''' NachtragID does not set the date or the flag.
    ''' </summary>
    <IsDBField()> _
 Public Property NachtragID() As Integer
        Get
            NachtragID = mvarNachtragID
        End Get
        Set(Value As Integer)
            mvarNachtragID = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property RPGP() As Decimal
        Get
            RPGP = mvarRPGP
        End Get
        Set(Value As Decimal)
            mvarRPGP = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property MassenVM() As Short
        Get
            MassenVM = mvarMassenVM
        End Get
        Set(Value As Short)
            mvarMassenVM = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property ZeigSkizze() As Short
        Get
            ZeigSkizze = mvarZeigSkizze
        End Get
        Set(Value As Short)
            mvarZeigSkizze = Value
        End Set
    End Property

    <IsDBField(LenText:=3)> _
 Public Property LbKos() As String
        Get
            LbKos = mvarLbKos
        End Get
        Set(Value As String)
            mvarLbKos = Value
        End Set
    End Property

    <IsDBField(LenText:=1)> _
 Public Property LvD1() As String
        Get
            LvD1 = mvarLvD1
        End Get
        Set(Value As String)
            mvarLvD1 = Value
        End Set
    End Property

    ''' <summary>
    ''' GAEBPosKZ, GAEBPosKZ1 and GAEBPosKZ2 are separate three-character fields. Assigning one
    ''' leaves the other two untouched.
    ''' </summary>
    <IsDBField(LenText:=3)> _
 Public Property GAEBPosKZ1() As String
        Get
            GAEBPosKZ1 = mvarGAEBPosKZ1
        End Get
        Set(Value As String)
            mvarGAEBPosKZ1 = Value
        End Set
    End Property

    <IsDBField(LenText:=3)> _
 Public Property GAEBPosKZ2() As String
        Get
            GAEBPosKZ2 = mvarGAEBPosKZ2
        End Get
        Set(Value As String)
            mvarGAEBPosKZ2 = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property ohneGP1() As Short
        Get
            ohneGP1 = mvarohneGP1
        End Get
        Set(Value As Short)
            mvarohneGP1 = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property ohneGP2() As Short
        Get
            ohneGP2 = mvarohneGP2
        End Get
        Set(Value As Short)
            mvarohneGP2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Along with EntfaelltKZ and EntfaelltKZ2, stored independently; no setter copies values among
    ''' them. Entfaellt4NaID further down is another separate Integer field.
    ''' </summary>
    <IsDBField()> _
 Public Property EntfaelltKZ1() As Short
        Get
            EntfaelltKZ1 = mvarEntfaelltKZ1
        End Get
        Set(Value As Short)
            mvarEntfaelltKZ1 = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property EntfaelltKZ2() As Short
        Get
            EntfaelltKZ2 = mvarEntfaelltKZ2
        End Get
        Set(Value As Short)
            mvarEntfaelltKZ2 = Value
        End Set
    End Property

    <IsDBField(LenText:=100)> _
 Public Property Stammkennung() As String
        Get
            Stammkennung = mvarStammkennung
        End Get
        Set(Value As String)
            mvarStammkennung = Value
        End Set
    End Property

    ''' <summary>
    ''' PreisD1 to PreisD4 sit here, PreisD5 and PreisD6 further on, and PreisD7 later still. All
    ''' are Decimal fields with no link among them or to Preis.
    ''' </summary>
    <IsDBField()> _
 Public Property PreisD1() As Decimal
        Get
            PreisD1 = mvarPreisD1
        End Get
        Set(Value As Decimal)
            mvarPreisD1 = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property PreisD2() As Decimal
        Get
            PreisD2 = mvarPreisD2
        End Get
        Set(Value As Decimal)
            mvarPreisD2 = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property PreisD3() As Decimal
        Get
            PreisD3 = mvarPreisD3
        End Get
        Set(Value As Decimal)
            mvarPreisD3 = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property PreisD4() As Decimal
        Get
            PreisD4 = mvarPreisD4
        End Get
        Set(Value As Decimal)
            mvarPreisD4 = Value
        End Set
    End Property

    <IsDBField(LenText:=1)> _
 Public Property SeitenumKZ() As String
        Get
            SeitenumKZ = mvarSeitenumKZ
        End Get
        Set(Value As String)
            mvarSeitenumKZ = Value
        End Set
    End Property

    <IsDBField(LenText:=1)> _
 Public Property SeitenumKZ1() As String
        Get
            SeitenumKZ1 = mvarSeitenumKZ1
        End Get
        Set(Value As String)
            mvarSeitenumKZ1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared length 2, shared with ZuschlagstitelKZ. ZuschlagMerker is a text field with no
    ''' declared length at all.
    ''' </summary>
    <IsDBField(LenText:=2)> _
 Public Property ZuschlagsPosKZ() As String
        Get
            ZuschlagsPosKZ = mvarZuschlagsPosKZ
        End Get
        Set(Value As String)
            mvarZuschlagsPosKZ = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer reference read back as 0 when unset. ZuSumProz next to it is a separate Double, and
    ''' neither is computed from the other here.
    ''' </summary>
    <IsDBField()> _
 Public Property ZuSumPosId() As Integer
        Get
            ZuSumPosId = mvarZuSumPosId
        End Get
        Set(Value As Integer)
            mvarZuSumPosId = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property ZuSumProz() As Double
        Get
            ZuSumProz = mvarZuSumProz
        End Get
        Set(Value As Double)
            mvarZuSumProz = Value
        End Set
    End Property

    ''' <summary>
    ''' One of exactly five String columns declared without LenText; the others are EleMengen,
    ''' NachtragAenderung, ZuschlagMerker and NAStatusPosInfo. Code that relies on LenText must
    ''' handle its absence for these five.
    ''' </summary>
    <IsDBField()> _
 Public Property StlbBauIdent() As String
        Get
            StlbBauIdent = mvarStlbBauIdent
        End Get
        Set(Value As String)
            mvarStlbBauIdent = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property Hier5ID() As Integer
        Get
            Hier5ID = mvarHier5ID
        End Get
        Set(Value As Integer)
            mvarHier5ID = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer column with no relation checked here. A row whose ParentId equals its own ID is
    ''' accepted like any other value.
    ''' </summary>
    <IsDBField()> _
 Public Property ParentId() As Integer
        Get
            ParentId = mvarParentId
        End Get
        Set(Value As Integer)
            mvarParentId = Value
        End Set
    End Property

    ''' <summary>
    ''' ZZ and ZZAlt, like ZZV and ZZVAlt later on, are independent Short fields. Assigning ZZ does
    ''' not copy the previous value into ZZAlt, so the caller must take that step if it is needed.
    ''' </summary>
    <IsDBField()> _
 Public Property ZZ() As Short
        Get
            ZZ = mvarZZ
        End Get
        Set(Value As Short)
            mvarZZ = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property ZZAlt() As Short
        Get
            ZZAlt = mvarZZAlt
        End Get
        Set(Value As Short)
            mvarZZAlt = Value
        End Set
    End Property

    <IsDBField(LenText:=1)> _
 Public Property ZZBeauftragtKZ() As String
        Get
            ZZBeauftragtKZ = mvarZZBeauftragtKZ
        End Get
        Set(Value As String)
            mvarZZBeauftragtKZ = Value
        End Set
    End Property

    ''' <summary>
    ''' Second BLOB column, a Byte() even though Kurztext is a String of declared length 255. The
    ''' shared-reference behaviour described for Langtext applies here too.
    ''' </summary>
    <IsDBField(IsBLOB:=True)> _
 Public Property Kurztext2() As Byte()
        Get
            Kurztext2 = mvarKurztext2
        End Get
        Set(Value As Byte())
            mvarKurztext2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Boolean column defaulting to False. It is not consulted by the LVMenge or AuftragsMenge
    ''' setters.
    ''' </summary>
    <IsDBField()> _
 Public Property FreieMenge() As Boolean
        Get
            FreieMenge = mvarFreieMenge
        End Get
        Set(Value As Boolean)
            mvarFreieMenge = Value
        End Set
    End Property

    ''' <summary>
    ''' Boolean column. The Preis and EP setters do not check it, so setting EPVorgabe does not
    ''' freeze any price.
    ''' </summary>
    <IsDBField()> _
 Public Property EPVorgabe() As Boolean
        Get
            EPVorgabe = mvarEPVorgabe
        End Get
        Set(Value As Boolean)
            mvarEPVorgabe = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property PreisD5() As Decimal
        Get
            PreisD5 = mvarPreisD5
        End Get
        Set(Value As Decimal)
            mvarPreisD5 = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property PreisD6() As Decimal
        Get
            PreisD6 = mvarPreisD6
        End Get
        Set(Value As Decimal)
            mvarPreisD6 = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads back as Date.MinValue until assigned. NachtragKz and NachtragID are not checked
    ''' against it.
    ''' </summary>
    <IsDBField()> _
 Public Property NachtragDatum() As Date
        Get
            NachtragDatum = mvarNachtragDatum
        End Get
        Set(Value As Date)
            mvarNachtragDatum = Value
        End Set
    End Property

    ''' <summary>
    ''' Decimal column stored independently of Preis and EPInklZu. Nothing here derives one from
    ''' another.
    ''' </summary>
    <IsDBField()> _
 Public Property EP110() As Decimal
        Get
            EP110 = mvarEP110
        End Get
        Set(Value As Decimal)
            mvarEP110 = Value
        End Set
    End Property

    ''' <summary>
    ''' Boolean column defaulting to False. No other setter reads it.
    ''' </summary>
    <IsDBField()> _
 Public Property StundenlohnPos() As Boolean
        Get
            StundenlohnPos = mvarStundenlohnPos
        End Get
        Set(Value As Boolean)
            mvarStundenlohnPos = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property nBezugsPos() As Short
        Get
            nBezugsPos = mvarnBezugsPos
        End Get
        Set(Value As Short)
            mvarnBezugsPos = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared length 12. The leading letter in sVariante, like in nBezugsPos, nLosGrNr and
    ''' lAuftragnehmerId, is part of the property name, and the database type is set by the VB type.
    ''' </summary>
    <IsDBField(LenText:=12)> _
 Public Property sVariante() As String
        Get
            sVariante = mvarsVariante
        End Get
        Set(Value As String)
            mvarsVariante = Value
        End Set
    End Property

    ''' <summary>
    ''' HierNr1 to HierNr5 each have declared length 14 and are stored separately from the HierXID
    ''' Integer fields.
    ''' </summary>
    <IsDBField(LenText:=14)> _
 Public Property HierNr1() As String
        Get
            HierNr1 = mvarHierNr1
        End Get
        Set(Value As String)
            mvarHierNr1 = Value
        End Set
    End Property

    <IsDBField(LenText:=14)> _
 Public Property HierNr2() As String
        Get
            HierNr2 = mvarHierNr2
        End Get
        Set(Value As String)
            mvarHierNr2 = Value
        End Set
    End Property

    <IsDBField(LenText:=14)> _
 Public Property HierNr3() As String
        Get
            HierNr3 = mvarHierNr3
        End Get
        Set(Value As String)
            mvarHierNr3 = Value
        End Set
    End Property

    <IsDBField(LenText:=14)> _
 Public Property HierNr4() As String
        Get
            HierNr4 = mvarHierNr4
        End Get
        Set(Value As String)
            mvarHierNr4 = Value
        End Set
    End Property

    <IsDBField(LenText:=14)> _
 Public Property HierNr5() As String
        Get
            HierNr5 = mvarHierNr5
        End Get
        Set(Value As String)
            mvarHierNr5 = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared length 1. The value is not checked against which HierNr or HierXID fields are
    ''' filled.
    ''' </summary>
    <IsDBField(LenText:=1)> _
 Public Property sHierStufe() As String
        Get
            sHierStufe = mvarsHierStufe
        End Get
        Set(Value As String)
            mvarsHierStufe = Value
        End Set
    End Property

    <IsDBField(LenText:=2)> _
 Public Property ZuschlagstitelKZ() As String
        Get
            ZuschlagstitelKZ = mvarZuschlagstitelKZ
        End Get
        Set(Value As String)
            mvarZuschlagstitelKZ = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property ZuschlagPausch() As Decimal
        Get
            ZuschlagPausch = mvarZuschlagPausch
        End Get
        Set(Value As Decimal)
            mvarZuschlagPausch = Value
        End Set
    End Property

    ''' <summary>
    ''' GP and GPHierInkl are Decimal fields that are set, not computed. GP is not recalculated from
    ''' Preis and LVMenge when either changes.
    ''' </summary>
    <IsDBField()> _
 Public Property GP() As Decimal
        Get
            GP = mvarGP
        End Get
        Set(Value As Decimal)
            mvarGP = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property GPHierInkl() As Decimal
        Get
            GPHierInkl = mvarGPHierInkl
        End Get
        Set(Value As Decimal)
            mvarGPHierInkl = Value
        End Set
    End Property

    <IsDBField(LenText:=255)> _
 Public Property Hinweis() As String
        Get
            Hinweis = mvarHinweis
        End Get
        Set(Value As String)
            mvarHinweis = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer column, separate from the Langtext BLOB. Replacing Langtext leaves LangtextHoch as
    ''' it was.
    ''' </summary>
    <IsDBField()> _
 Public Property LangtextHoch() As Integer
        Get
            LangtextHoch = mvarLangtextHoch
        End Get
        Set(Value As Integer)
            mvarLangtextHoch = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property EleMengen() As String
        Get
            EleMengen = mvarEleMengen
        End Get
        Set(Value As String)
            mvarEleMengen = Value
        End Set
    End Property

    ''' <summary>
    ''' Decimal column that is stored, not derived. Changing Zuschlag or Preis does not update it.
    ''' </summary>
    <IsDBField()> _
 Public Property EPInklZu() As Decimal
        Get
            EPInklZu = mvarEPInklZu
        End Get
        Set(Value As Decimal)
            mvarEPInklZu = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property lAuftragnehmerId() As Integer
        Get
            lAuftragnehmerId = mvarlAuftragnehmerId
        End Get
        Set(Value As Integer)
            mvarlAuftragnehmerId = Value
        End Set
    End Property

    ''' <summary>
    ''' Short, limited to -32768 to 32767 like the other Short fields.
    ''' </summary>
    <IsDBField()> _
 Public Property nLosGrNr() As Short
        Get
            nLosGrNr = mvarnLosGrNr
        End Get
        Set(Value As Short)
            mvarnLosGrNr = Value
        End Set
    End Property

    ''' <summary>
    ''' Date column reading Date.MinValue until set. Nothing in this class updates it automatically.
    ''' </summary>
    <IsDBField()> _
 Public Property Aktualisierung() As Date
        Get
            Aktualisierung = mvarAktualisierung
        End Get
        Set(Value As Date)
            mvarAktualisierung = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer column. Like Aktualisierung, it is filled only by whichever caller assigns it.
    ''' </summary>
    <IsDBField()> _
 Public Property LastUser() As Integer
        Get
            LastUser = mvarLastUser
        End Get
        Set(Value As Integer)
            mvarLastUser = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer column with no attribute arguments. It is unrelated to the ID primary key in this
    ''' class.
    ''' </summary>
    <IsDBField()> _
 Public Property VID() As Integer
        Get
            VID = mvarVID
        End Get
        Set(Value As Integer)
            mvarVID = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property TextErgFlag() As Short
        Get
            TextErgFlag = mvarTextErgFlag
        End Get
        Set(Value As Short)
            mvarTextErgFlag = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property AusfNr() As Short
        Get
            AusfNr = mvarAusfNr
        End Get
        Set(Value As Short)
            mvarAusfNr = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property NurKtDruck() As Boolean
        Get
            NurKtDruck = mvarNurKtDruck
        End Get
        Set(Value As Boolean)
            mvarNurKtDruck = Value
        End Set
    End Property

    ''' <summary>
    ''' Double quantity kept apart from verbauteMenge and verbauteMengePrognose. None of the three
    ''' setters touches the others.
    ''' </summary>
    <IsDBField()> _
 Public Property verbauteMengeUngepr() As Double
        Get
            verbauteMengeUngepr = mvarverbauteMengeUngepr
        End Get
        Set(Value As Double)
            mvarverbauteMengeUngepr = Value
        End Set
    End Property

    ''' <summary>
    ''' Boolean column. Setting it does not compute or lock any EP field.
    ''' </summary>
    <IsDBField()> _
 Public Property KalkEP() As Boolean
        Get
            KalkEP = mvarKalkEP
        End Get
        Set(Value As Boolean)
            mvarKalkEP = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property PreisD7() As Decimal
        Get
            PreisD7 = mvarPreisD7
        End Get
        Set(Value As Decimal)
            mvarPreisD7 = Value
        End Set
    End Property

    ''' <summary>
    ''' Separate Double from AuftragsMenge. Changing AuftragsMenge later does not alter this stored
    ''' first value.
    ''' </summary>
    <IsDBField()> _
 Public Property ErstAuftragsMenge() As Double
        Get
            ErstAuftragsMenge = mvarErstAuftragsMenge
        End Get
        Set(Value As Double)
            mvarErstAuftragsMenge = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property FilterMenge() As Double
        Get
            FilterMenge = mvarFilterMenge
        End Get
        Set(Value As Double)
            mvarFilterMenge = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property NachtragAenderung() As String
        Get
            NachtragAenderung = mvarNachtragAenderung
        End Get
        Set(Value As String)
            mvarNachtragAenderung = Value
        End Set
    End Property

    ''' <summary>
    ''' Double column. No setter in this class uses it to compute any price.
    ''' </summary>
    <IsDBField()> _
 Public Property Kupferzahl() As Double
        Get
            Kupferzahl = mvarKupferzahl
        End Get
        Set(Value As Double)
            mvarKupferzahl = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property WarengruppenID() As Integer
        Get
            WarengruppenID = mvarWarengruppenID
        End Get
        Set(Value As Integer)
            mvarWarengruppenID = Value
        End Set
    End Property

    ''' <summary>
    ''' WarengruppenID, WG_Bezeichnung and WG_Wert are set independently. Assigning the ID does not
    ''' fill the description or value.
    ''' </summary>
    <IsDBField(LenText:=50)> _
 Public Property WG_Bezeichnung() As String
        Get
            WG_Bezeichnung = mvarWG_Bezeichnung
        End Get
        Set(Value As String)
            mvarWG_Bezeichnung = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property WG_Wert() As Double
        Get
            WG_Wert = mvarWG_Wert
        End Get
        Set(Value As Double)
            mvarWG_Wert = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer, while Dimension is a six-character String. The class does not keep the two in step.
    ''' </summary>
    <IsDBField()> _
 Public Property Mengeneinheit() As Integer
        Get
            Mengeneinheit = mvarMengeneinheit
        End Get
        Set(Value As Integer)
            mvarMengeneinheit = Value
        End Set
    End Property

    <IsDBField(LenText:=12)> _
 Public Property DinNeu06() As String
        Get
            DinNeu06 = mvarDinNeu06
        End Get
        Set(Value As String)
            mvarDinNeu06 = Value
        End Set
    End Property

    <IsDBField(LenText:=1)> _
 Public Property HerkunftsKZ() As String
        Get
            HerkunftsKZ = mvarHerkunftsKZ
        End Get
        Set(Value As String)
            mvarHerkunftsKZ = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property Garantiemenge() As Boolean
        Get
            Garantiemenge = mvarGarantiemenge
        End Get
        Set(Value As Boolean)
            mvarGarantiemenge = Value
        End Set
    End Property

    ''' <summary>
    ''' GU_AGFestEP, GU_AGFestGP and GU_AGZuschlag are Double, unlike the Decimal Preis and GP.
    ''' Mixing them in arithmetic yields a Double.
    ''' </summary>
    <IsDBField()> _
 Public Property GU_AGFestEP() As Double
        Get
            GU_AGFestEP = mvarGU_AGFestEP
        End Get
        Set(Value As Double)
            mvarGU_AGFestEP = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property GU_AGFestGP() As Double
        Get
            GU_AGFestGP = mvarGU_AGFestGP
        End Get
        Set(Value As Double)
            mvarGU_AGFestGP = Value
        End Set
    End Property

    ''' <summary>
    ''' NU_ID4GU and NU_PosID4GU are plain Integer fields that read 0 when unset. No lookup happens
    ''' on assignment.
    ''' </summary>
    <IsDBField()> _
 Public Property NU_ID4GU() As Integer
        Get
            NU_ID4GU = mvarNU_ID4GU
        End Get
        Set(Value As Integer)
            mvarNU_ID4GU = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property NU_PosID4GU() As Integer
        Get
            NU_PosID4GU = mvarNU_PosID4GU
        End Get
        Set(Value As Integer)
            mvarNU_PosID4GU = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property SchaetzGP() As Double
        Get
            SchaetzGP = mvarSchaetzGP
        End Get
        Set(Value As Double)
            mvarSchaetzGP = Value
        End Set
    End Property

    <IsDBField(LenText:=100)> _
 Public Property TLKNr() As String
        Get
            TLKNr = mvarTLKNr
        End Get
        Set(Value As String)
            mvarTLKNr = Value
        End Set
    End Property

    ''' <summary>
    ''' Double stored as given. It is not computed from verbauteMenge and AuftragsMenge, so a caller
    ''' changing either quantity must update it too.
    ''' </summary>
    <IsDBField()> _
 Public Property VerbauteProz() As Double
        Get
            VerbauteProz = mvarVerbauteProz
        End Get
        Set(Value As Double)
            mvarVerbauteProz = Value
        End Set
    End Property

    <IsDBField(LenText:=255)> _
 Public Property TextErgNumbers() As String
        Get
            TextErgNumbers = mvarTextErgNumbers
        End Get
        Set(Value As String)
            mvarTextErgNumbers = Value
        End Set
    End Property

    <IsDBField(LenText:=1)> _
 Public Property Marker() As String
        Get
            Marker = mvarMarker
        End Get
        Set(Value As String)
            mvarMarker = Value
        End Set
    End Property

    <IsDBField(LenText:=50)> _
 Public Property KG_Frei1() As String
        Get
            KG_Frei1 = mvarKG_Frei1
        End Get
        Set(Value As String)
            mvarKG_Frei1 = Value
        End Set
    End Property

    <IsDBField(LenText:=50)> _
 Public Property KG_Frei2() As String
        Get
            KG_Frei2 = mvarKG_Frei2
        End Get
        Set(Value As String)
            mvarKG_Frei2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Double column. Nothing in this class applies it to GP or any Decimal price.
    ''' </summary>
    <IsDBField()> _
 Public Property PosMwst() As Double
        Get
            PosMwst = mvarPosMwst
        End Get
        Set(Value As Double)
            mvarPosMwst = Value
        End Set
    End Property

    ''' <summary>
    ''' Rekos_ID, Rekos_EmpfComp and Rekos_InDate are independent fields. Rekos_EmpfComp has the odd
    ''' declared length 27, which is still not enforced by the setter.
    ''' </summary>
    <IsDBField()> _
 Public Property Rekos_ID() As Integer
        Get
            Rekos_ID = mvarRekos_ID
        End Get
        Set(Value As Integer)
            mvarRekos_ID = Value
        End Set
    End Property

    <IsDBField(LenText:=27)> _
 Public Property Rekos_EmpfComp() As String
        Get
            Rekos_EmpfComp = mvarRekos_EmpfComp
        End Get
        Set(Value As String)
            mvarRekos_EmpfComp = Value
        End Set
    End Property

    ''' <summary>
    ''' Date column reading Date.MinValue until assigned.
    ''' </summary>
    <IsDBField()> _
 Public Property Rekos_InDate() As Date
        Get
            Rekos_InDate = mvarRekos_InDate
        End Get
        Set(Value As Date)
            mvarRekos_InDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Independent of ZZVAlt, ZZ and ZZAlt. Assigning ZZV moves nothing into ZZVAlt.
    ''' </summary>
    <IsDBField()> _
 Public Property ZZV() As Short
        Get
            ZZV = mvarZZV
        End Get
        Set(Value As Short)
            mvarZZV = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property ZZVAlt() As Short
        Get
            ZZVAlt = mvarZZVAlt
        End Get
        Set(Value As Short)
            mvarZZVAlt = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property UbNr() As Short
        Get
            UbNr = mvarUbNr
        End Get
        Set(Value As Short)
            mvarUbNr = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared length 3, separate from the one-character Marker field above.
    ''' </summary>
    <IsDBField(LenText:=3)> _
 Public Property WingMarker() As String
        Get
            WingMarker = mvarWingMarker
        End Get
        Set(Value As String)
            mvarWingMarker = Value
        End Set
    End Property

    ''' <summary>
    ''' Boolean column. Setting it True does not stop the other setters from changing values, since
    ''' none of them checks it.
    ''' </summary>
    <IsDBField()> _
 Public Property RPAbgeschlossen() As Boolean
        Get
            RPAbgeschlossen = mvarRPAbgeschlossen
        End Get
        Set(Value As Boolean)
            mvarRPAbgeschlossen = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property ZuschlagMerker() As String
        Get
            ZuschlagMerker = mvarZuschlagMerker
        End Get
        Set(Value As String)
            mvarZuschlagMerker = Value
        End Set
    End Property

    <IsDBField(LenText:=255)> _
 Public Property P3Stamm() As String
        Get
            P3Stamm = mvarP3Stamm
        End Get
        Set(Value As String)
            mvarP3Stamm = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property NAStatusPosInfo() As String
        Get
            NAStatusPosInfo = mvarNAStatusPosInfo
        End Get
        Set(Value As String)
            mvarNAStatusPosInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Double quantity separate from verbauteMenge. No setter here derives one from the other.
    ''' </summary>
    <IsDBField()> _
 Public Property verbauteMengePrognose() As Double
        Get
            verbauteMengePrognose = mvarverbauteMengePrognose
        End Get
        Set(Value As Double)
            mvarverbauteMengePrognose = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property Entfaellt4NaID() As Integer
        Get
            Entfaellt4NaID = mvarEntfaellt4NaID
        End Get
        Set(Value As Integer)
            mvarEntfaellt4NaID = Value
        End Set
    End Property

    <IsDBField()> _
 Public Property GU_AGZuschlag() As Double
        Get
            GU_AGZuschlag = mvarGU_AGZuschlag
        End Get
        Set(Value As Double)
            mvarGU_AGZuschlag = Value
        End Set
    End Property

    ''' <summary>
    ''' A String with declared length 50, not a Guid. No format check is made, so any text is
    ''' accepted.
    ''' </summary>
    <IsDBField(LenText:=50)> _
 Public Property GUIDID() As String
        Get
            GUIDID = mvarGUIDID
        End Get
        Set(Value As String)
            mvarGUIDID = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter states ByVal explicitly. It behaves the same as the other setters, since ByVal is
    ''' VB's default parameter passing.
    ''' </summary>
    <IsDBField(LenText:=12)> _
 Public Property DIN18() As String
        Get
            DIN18 = mvarDIN18
        End Get
        Set(ByVal Value As String)
            mvarDIN18 = Value
        End Set
    End Property

#End Region

#Region "Methods"
#End Region

#Region "Custom Methods"
#End Region

#Region "Events"
#End Region

End Class
