Imports Qualevia.Allgemein.DB

''' <summary>
''' Maps one row of the TEXTE table. Unlike the sibling record classes it has no constructor and no
''' database file constant. FullDatabaseName therefore stays Nothing until the caller assigns it,
''' and the file path comes entirely from outside.
''' </summary>
<IsSingleDBObj()> _
Public Class cBaseTEXTE
    Inherits SingleDBObj

    Private Const tabName As String = "TEXTE"

    'local variable to hold property value
    Private mvarFullDatabaseName As String

    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing and an empty string as equal. Assigning an empty
            ' string to a fresh instance therefore leaves the path at Nothing.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName As String
        Get
            Return tabName
        End Get
    End Property

#Region " Spaltendeklarationen "

    'local variable to hold property value
    Private mvarDimension As String
    ''' <summary>
    ''' LenText declares the column width. No setter in this class checks or shortens its value, so
    ''' longer text reaches the data layer unchanged.
    ''' </summary>
    <IsDBField(LenText:=6)>
    Public Property Dimension() As String
        Get
            Dimension = mvarDimension
        End Get
        Set(ByVal value As String)
            mvarDimension = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarKurztext As String
    <IsDBField(LenText:=255)>
    Public Property Kurztext() As String
        Get
            Kurztext = mvarKurztext
        End Get
        Set(ByVal value As String)
            mvarKurztext = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarDinNr As String
    <IsDBField(LenText:=9)>
    Public Property DinNr() As String
        Get
            DinNr = mvarDinNr
        End Get
        Set(ByVal value As String)
            mvarDinNr = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarDinNrNeu As String
    <IsDBField(LenText:=9)>
    Public Property DinNrNeu() As String
        Get
            DinNrNeu = mvarDinNrNeu
        End Get
        Set(ByVal value As String)
            mvarDinNrNeu = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarAKSNr As String
    <IsDBField(LenText:=9)>
    Public Property AKSNr() As String
        Get
            AKSNr = mvarAKSNr
        End Get
        Set(ByVal value As String)
            mvarAKSNr = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarZeit As Double
    ''' <summary>
    ''' Double columns such as Zeit, Kupferzahl and WG_Wert start at 0 when never assigned. A value
    ''' type cannot hold Nothing, so an unset value and a real zero look the same here.
    ''' </summary>
    <IsDBField()>
    Public Property Zeit() As Double
        Get
            Zeit = mvarZeit
        End Get
        Set(ByVal value As Double)
            mvarZeit = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarZNAB As String
    <IsDBField(LenText:=18)>
    Public Property ZNAB() As String
        Get
            ZNAB = mvarZNAB
        End Get
        Set(ByVal value As String)
            mvarZNAB = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarPosKZ As String
    <IsDBField(LenText:=3)>
    Public Property PosKZ() As String
        Get
            PosKZ = mvarPosKZ
        End Get
        Set(ByVal value As String)
            mvarPosKZ = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarLangtext() As Byte
    ''' <summary>
    ''' The getter returns the stored array itself rather than a copy. Editing its bytes outside
    ''' this class changes the record.
    ''' </summary>
    <IsDBField(IsBLOB:=True)>
    Public Property Langtext() As Byte()
        Get
            Langtext = mvarLangtext
        End Get
        Set(ByVal value() As Byte)
            mvarLangtext = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarLangtextKZ As Short
    ''' <summary>
    ''' Short flag columns here (LangtextKZ, DOSSelNr, SatzLockKZ, Platzhalter, Fortsetzung,
    ''' Geaendert, NoUpdate) all default to 0 on a new instance. They keep that value unless a
    ''' caller sets them.
    ''' </summary>
    <IsDBField()>
    Public Property LangtextKZ() As Short
        Get
            LangtextKZ = mvarLangtextKZ
        End Get
        Set(ByVal value As Short)
            mvarLangtextKZ = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarBildDatei As String
    <IsDBField(LenText:=255)>
    Public Property BildDatei() As String
        Get
            BildDatei = mvarBildDatei
        End Get
        Set(ByVal value As String)
            mvarBildDatei = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarDOSSelNr As Short
    <IsDBField()>
    Public Property DOSSelNr() As Short
        Get
            DOSSelNr = mvarDOSSelNr
        End Get
        Set(ByVal value As Short)
            mvarDOSSelNr = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarSatzLockKZ As Short
    <IsDBField()>
    Public Property SatzLockKZ() As Short
        Get
            SatzLockKZ = mvarSatzLockKZ
        End Get
        Set(ByVal value As Short)
            mvarSatzLockKZ = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarMassenKuerzelID As Integer
    ''' <summary>
    ''' Of all the ID-style columns in this class, only ID carries key flags. MassenKuerzelID,
    ''' SiraDosId, VID, WarengruppenID and ID_DN are plain Integer columns that default to 0.
    ''' </summary>
    <IsDBField()>
    Public Property MassenKuerzelID() As Integer
        Get
            MassenKuerzelID = mvarMassenKuerzelID
        End Get
        Set(ByVal value As Integer)
            mvarMassenKuerzelID = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarPlatzhalter As Short
    <IsDBField()>
    Public Property Platzhalter() As Short
        Get
            Platzhalter = mvarPlatzhalter
        End Get
        Set(ByVal value As Short)
            mvarPlatzhalter = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarFortsetzung As Short
    <IsDBField()>
    Public Property Fortsetzung() As Short
        Get
            Fortsetzung = mvarFortsetzung
        End Get
        Set(ByVal value As Short)
            mvarFortsetzung = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarCADSchluessel As String
    <IsDBField(LenText:=20)>
    Public Property CADSchluessel() As String
        Get
            CADSchluessel = mvarCADSchluessel
        End Get
        Set(ByVal value As String)
            mvarCADSchluessel = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarID As Integer
    ''' <summary>
    ''' Auto-increment primary key. A new instance carries 0 here until a value is assigned, because
    ''' Integer fields start at 0.
    ''' </summary>
    <IsDBField(IsPrimeryKey:=True, IsRequired:=True, IsAutoIncrement:=True)>
    Public Property ID() As Integer
        Get
            ID = mvarID
        End Get
        Set(ByVal value As Integer)
            mvarID = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarSiraDosId As Integer
    <IsDBField()>
    Public Property SiraDosId() As Integer
        Get
            SiraDosId = mvarSiraDosId
        End Get
        Set(ByVal value As Integer)
            mvarSiraDosId = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarGeaendert As Short
    <IsDBField()>
    Public Property Geaendert() As Short
        Get
            Geaendert = mvarGeaendert
        End Get
        Set(ByVal value As Short)
            mvarGeaendert = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarNoUpdate As Short
    <IsDBField()>
    Public Property NoUpdate() As Short
        Get
            NoUpdate = mvarNoUpdate
        End Get
        Set(ByVal value As Short)
            mvarNoUpdate = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarKey As String
    ''' <summary>
    ''' Despite its name this column carries no key flag. The declared secondary key of the table is
    ''' SelNr.
    ''' </summary>
    <IsDBField(LenText:=20)>
    Public Property Key() As String
        Get
            Key = mvarKey
        End Get
        Set(ByVal value As String)
            mvarKey = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarUTNr As String
    <IsDBField(LenText:=4)>
    Public Property UTNr() As String
        Get
            UTNr = mvarUTNr
        End Get
        Set(ByVal value As String)
            mvarUTNr = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarUntergewerk As String
    <IsDBField(LenText:=4)>
    Public Property Untergewerk() As String
        Get
            Untergewerk = mvarUntergewerk
        End Get
        Set(ByVal value As String)
            mvarUntergewerk = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarSelNr As Double
    ''' <summary>
    ''' Required secondary key held as a Double. An instance never assigned a SelNr still reports
    ''' 0.0 rather than an empty value, because a value type cannot be Nothing.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True)>
    Public Property SelNr() As Double
        Get
            SelNr = mvarSelNr
        End Get
        Set(ByVal value As Double)
            mvarSelNr = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarUgUt1 As String
    <IsDBField(LenText:=8)>
    Public Property UgUt1() As String
        Get
            UgUt1 = mvarUgUt1
        End Get
        Set(ByVal value As String)
            mvarUgUt1 = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarLangtextHoch As Integer
    <IsDBField()>
    Public Property LangtextHoch() As Integer
        Get
            LangtextHoch = mvarLangtextHoch
        End Get
        Set(ByVal value As Integer)
            mvarLangtextHoch = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarAktualisierung As Date
    ''' <summary>
    ''' Date fields start at Date.MinValue when not assigned. Nothing in this class stamps
    ''' Aktualisierung or LastUser, so both keep their defaults unless a caller sets them.
    ''' </summary>
    <IsDBField()>
    Public Property Aktualisierung() As Date
        Get
            Aktualisierung = mvarAktualisierung
        End Get
        Set(ByVal value As Date)
            mvarAktualisierung = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarLastUser As Integer
    <IsDBField()>
    Public Property LastUser() As Integer
        Get
            LastUser = mvarLastUser
        End Get
        Set(ByVal value As Integer)
            mvarLastUser = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarVID As Integer
    <IsDBField()>
    Public Property VID() As Integer
        Get
            VID = mvarVID
        End Get
        Set(ByVal value As Integer)
            mvarVID = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarHinweis As String
    <IsDBField(LenText:=255)>
    Public Property Hinweis() As String
        Get
            Hinweis = mvarHinweis
        End Get
        Set(ByVal value As String)
            mvarHinweis = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarKupferzahl As Double
    <IsDBField()>
    Public Property Kupferzahl() As Double
        Get
            Kupferzahl = mvarKupferzahl
        End Get
        Set(ByVal value As Double)
            mvarKupferzahl = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarWarengruppenID As Integer
    <IsDBField()>
    Public Property WarengruppenID() As Integer
        Get
            WarengruppenID = mvarWarengruppenID
        End Get
        Set(ByVal value As Integer)
            mvarWarengruppenID = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarWG_Bezeichnung As String
    <IsDBField(LenText:=50)>
    Public Property WG_Bezeichnung() As String
        Get
            WG_Bezeichnung = mvarWG_Bezeichnung
        End Get
        Set(ByVal value As String)
            mvarWG_Bezeichnung = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarWG_Wert As Double
    <IsDBField()>
    Public Property WG_Wert() As Double
        Get
            WG_Wert = mvarWG_Wert
        End Get
        Set(ByVal value As Double)
            mvarWG_Wert = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarMengeneinheit As Integer
    <IsDBField()>
    Public Property Mengeneinheit() As Integer
        Get
            Mengeneinheit = mvarMengeneinheit
        End Get
        Set(ByVal value As Integer)
            mvarMengeneinheit = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarDinNrNeu06 As String
    <IsDBField(LenText:=9)>
    Public Property DinNrNeu06() As String
        Get
            DinNrNeu06 = mvarDinNrNeu06
        End Get
        Set(ByVal value As String)
            mvarDinNrNeu06 = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarDinNrNeu08 As String
    <IsDBField(LenText:=9)>
    Public Property DinNrNeu08() As String
        Get
            DinNrNeu08 = mvarDinNrNeu08
        End Get
        Set(ByVal value As String)
            mvarDinNrNeu08 = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarEAN_Nr_DN As String
    <IsDBField(LenText:=18)>
    Public Property EAN_Nr_DN() As String
        Get
            EAN_Nr_DN = mvarEAN_Nr_DN
        End Get
        Set(ByVal value As String)
            mvarEAN_Nr_DN = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarDateiname_DN As String
    <IsDBField(LenText:=8)>
    Public Property Dateiname_DN() As String
        Get
            Dateiname_DN = mvarDateiname_DN
        End Get
        Set(ByVal value As String)
            mvarDateiname_DN = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarExtension_DN As String
    <IsDBField(LenText:=5)>
    Public Property Extension_DN() As String
        Get
            Extension_DN = mvarExtension_DN
        End Get
        Set(ByVal value As String)
            mvarExtension_DN = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarID_DN As Integer
    <IsDBField()>
    Public Property ID_DN() As Integer
        Get
            ID_DN = mvarID_DN
        End Get
        Set(ByVal value As Integer)
            mvarID_DN = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarFarbKennzeichen As String
    <IsDBField(LenText:=20)>
    Public Property FarbKennzeichen() As String
        Get
            FarbKennzeichen = mvarFarbKennzeichen
        End Get
        Set(ByVal value As String)
            mvarFarbKennzeichen = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarKG1 As String
    <IsDBField(LenText:=50)>
    Public Property KG1() As String
        Get
            KG1 = mvarKG1
        End Get
        Set(ByVal value As String)
            mvarKG1 = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarArtikelNummerDN As String
    <IsDBField(LenText:=15)>
    Public Property ArtikelNummerDN() As String
        Get
            ArtikelNummerDN = mvarArtikelNummerDN
        End Get
        Set(ByVal value As String)
            mvarArtikelNummerDN = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarStichwort As String
    ''' <summary>
    ''' The only text column in this class declared without LenText, so this class gives no width
    ''' for it.
    ''' </summary>
    <IsDBField>
    Public Property Stichwort() As String
        Get
            Stichwort = mvarStichwort
        End Get
        Set(ByVal value As String)
            mvarStichwort = value
        End Set
    End Property

    'local variable to hold property value
    Private mvarDin18 As String
    <IsDBField(LenText:=9)>
    Public Property Din18() As String
        Get
            Din18 = mvarDin18
        End Get
        Set(ByVal value As String)
            mvarDin18 = value
        End Set
    End Property


#End Region

End Class
