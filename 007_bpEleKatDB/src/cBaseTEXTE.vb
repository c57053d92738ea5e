Option Explicit On
Imports Qualevia.Allgemein.DB
''' <summary>
''' The class and property attributes drive the SingleDBObj mapping for this record. A property
''' without IsDBFieldAttribute is not one of the table's fields.
''' </summary>
<IsSingleDBObjAttribute()>
Public Class cBaseTEXTE
  Inherits SingleDBObj

  ''' <summary>
  ''' Every instance maps to the same table. TabellenName returns this constant and offers no
  ''' setter.
  ''' </summary>
  Const tabName As String = "TEXTE"

  ''' <summary>
  ''' Fields hold whatever the setters receive, with no trimming or checks. String fields start as
  ''' Nothing, not "", and number fields start at 0, until assigned.
  ''' </summary>
  Private mvarFullDatabaseName As String
  Private mvarDimension As String
  Private mvarKurztext As String
  Private mvarDinNr As String
  Private mvarDinNrNeu As String
  Private mvarAKSNr As String
  Private mvarZeit As Double
  Private mvarZNAB As String
  Private mvarPosKZ As String
  Private mvarLangtext As Byte()
  Private mvarLangtextKZ As Short
  Private mvarBildDatei As String
  Private mvarDOSSelNr As Short
  Private mvarSatzLockKZ As Short
  Private mvarMassenKuerzelID As Integer
  Private mvarPlatzhalter As Short
  Private mvarFortsetzung As Short
  Private mvarCADSchluessel As String
  Private mvarID As Integer
  Private mvarSiraDosId As Integer
  Private mvarGeaendert As Short
  Private mvarNoUpdate As Short
  Private mvarKey As String
  Private mvarUTNr As String
  Private mvarUntergewerk As String
  Private mvarSelNr As Double
  Private mvarUgUt1 As String
  Private mvarLangtextHoch As Integer
  Private mvarAktualisierung As Date
  Private mvarLastUser As Integer
  Private mvarVID As Integer
  Private mvarHinweis As String
  Private mvarKupferzahl As Double
  Private mvarWarengruppenID As Integer
  Private mvarWG_Bezeichnung As String
  Private mvarWG_Wert As Double
  Private mvarMengeneinheit As Integer
  Private mvarDinNrNeu06 As String
  Private mvarDinNrNeu08 As String
  Private mvarEAN_Nr_DN As String
  Private mvarDateiname_DN As String
  Private mvarExtension_DN As String
  Private mvarID_DN As Integer
  Private mvarFarbKennzeichen As String
  Private mvarKG1 As String
  Private mvarArtikelNummerDN As String
  Private mvarStichwort As String
  Private mvarDin18 As String

  ''' <summary>
  ''' Exposes the overridable database name so each record can say which database file it belongs
  ''' to.
  ''' </summary>
  Public Overrides Property FullDatabaseName() As String
    Get
      Return Me.mvarFullDatabaseName
    End Get
    Set(value As String)
      ' VB's string <> treats Nothing and "" as equal. Assigning "" while the field is Nothing
      ' therefore leaves it Nothing.
      If Me.mvarFullDatabaseName <> value Then
        Me.mvarFullDatabaseName = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Read-only, so the mapped table cannot be switched per instance.
  ''' </summary>
  Public Overrides ReadOnly Property TabellenName As String
    Get
      Return tabName
    End Get
  End Property

  ''' <summary>
  ''' LenText declares the field length, here 6 characters. The setter does not cut longer input, so
  ''' a too-long value reaches the mapping layer unchanged.
  ''' </summary>
  <IsDBFieldAttribute(LenText:=6)>
  Public Property Dimension As String
    Get
      Return Me.mvarDimension
    End Get
    Set(value As String)
      Me.mvarDimension = value
    End Set
  End Property

  ''' <summary>
  ''' Declared with 255 characters, the widest text length used in this record, shared with
  ''' BildDatei and Hinweis.
  ''' </summary>
  <IsDBFieldAttribute(LenText:=255)>
  Public Property Kurztext As String
    Get
      Return Me.mvarKurztext
    End Get
    Set(value As String)
      Me.mvarKurztext = value
    End Set
  End Property

  <IsDBFieldAttribute(LenText:=9)>
  Public Property DinNr As String
    Get
      Return Me.mvarDinNr
    End Get
    Set(value As String)
      Me.mvarDinNr = value
    End Set
  End Property

  ''' <summary>
  ''' DinNrNeu, DinNrNeu06, DinNrNeu08 and Din18 all share DinNr's 9-character length. Keep them
  ''' aligned if one changes.
  ''' </summary>
  <IsDBFieldAttribute(LenText:=9)>
  Public Property DinNrNeu As String
    Get
      Return Me.mvarDinNrNeu
    End Get
    Set(value As String)
      Me.mvarDinNrNeu = value
    End Set
  End Property

  <IsDBFieldAttribute(LenText:=9)>
  Public Property AKSNr As String
    Get
      Return Me.mvarAKSNr
    End Get
    Set(value As String)
      Me.mvarAKSNr = value
    End Set
  End Property

  ''' <summary>
  ''' Numeric field, so no LenText is given.
  ''' </summary>
  <IsDBFieldAttribute()>
  Public Property Zeit As Double
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarZeit
    End Get
    Set(value As Double)
      Me.mvarZeit = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  ''' <summary>
  ''' ZNAB and EAN_Nr_DN are both declared with 18 characters.
  ''' </summary>
  <IsDBFieldAttribute(LenText:=18)>
  Public Property ZNAB As String
    Get
      Return Me.mvarZNAB
    End Get
    Set(value As String)
      Me.mvarZNAB = value
    End Set
  End Property

  <IsDBFieldAttribute(LenText:=3)>
  Public Property PosKZ As String
    Get
      Return Me.mvarPosKZ
    End Get
    Set(value As String)
      Me.mvarPosKZ = value
    End Set
  End Property

  ''' <summary>
  ''' Mapped as a BLOB, not as text. The getter returns the stored array itself and the setter keeps
  ''' the caller's array. Changing the array's contents afterwards therefore changes the record
  ''' without going through the setter.
  ''' </summary>
  <IsDBFieldAttribute(IsBLOB:=True)>
  Public Property Langtext() As Byte()
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarLangtext
    End Get
    Set(ByVal value() As Byte)
      Me.mvarLangtext = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  ''' <summary>
  ''' Short-typed flag. An instance that is never set reports 0.
  ''' </summary>
  <IsDBFieldAttribute()>
  Public Property LangtextKZ As Short
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarLangtextKZ
    End Get
    Set(value As Short)
      Me.mvarLangtextKZ = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  <IsDBFieldAttribute(LenText:=255)>
  Public Property BildDatei As String
    Get
      Return Me.mvarBildDatei
    End Get
    Set(value As String)
      Me.mvarBildDatei = value
    End Set
  End Property

  ''' <summary>
  ''' Short-typed like LangtextKZ and the other flag fields. Values above 32767 cannot be assigned
  ''' without an overflow.
  ''' </summary>
  <IsDBFieldAttribute()>
  Public Property DOSSelNr As Short
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarDOSSelNr
    End Get
    Set(value As Short)
      Me.mvarDOSSelNr = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  <IsDBFieldAttribute()>
  Public Property SatzLockKZ As Short
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarSatzLockKZ
    End Get
    Set(value As Short)
      Me.mvarSatzLockKZ = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  ''' <summary>
  ''' Integer field. An instance that is never set holds 0.
  ''' </summary>
  <IsDBFieldAttribute()>
  Public Property MassenKuerzelID As Integer
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarMassenKuerzelID
    End Get
    Set(value As Integer)
      Me.mvarMassenKuerzelID = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  <IsDBFieldAttribute()>
  Public Property Platzhalter As Short
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarPlatzhalter
    End Get
    Set(value As Short)
      Me.mvarPlatzhalter = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  <IsDBFieldAttribute()>
  Public Property Fortsetzung As Short
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarFortsetzung
    End Get
    Set(value As Short)
      Me.mvarFortsetzung = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  <IsDBFieldAttribute(LenText:=20)>
  Public Property CADSchluessel As String
    Get
      Return Me.mvarCADSchluessel
    End Get
    Set(value As String)
      Me.mvarCADSchluessel = value
    End Set
  End Property


  ''' <summary>
  ''' The only field flagged as primary key, auto-increment and required. A new instance holds 0
  ''' until an ID is assigned.
  ''' </summary>
  <IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
  Public Property ID As Integer
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarID
    End Get
    Set(value As Integer)
      Me.mvarID = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  ''' <summary>
  ''' Integer field. An instance that is never set holds 0.
  ''' </summary>
  <IsDBFieldAttribute()>
  Public Property SiraDosId As Integer
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarSiraDosId
    End Get
    Set(value As Integer)
      Me.mvarSiraDosId = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  ''' <summary>
  ''' Short-typed. An instance that is never set reports 0.
  ''' </summary>
  <IsDBFieldAttribute()>
  Public Property Geaendert As Short
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarGeaendert
    End Get
    Set(value As Short)
      Me.mvarGeaendert = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  ''' <summary>
  ''' Short-typed flag. An instance that is never set reports 0.
  ''' </summary>
  <IsDBFieldAttribute()>
  Public Property NoUpdate As Short
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarNoUpdate
    End Get
    Set(value As Short)
      Me.mvarNoUpdate = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  ''' <summary>
  ''' Declared with 20 characters, the same as CADSchluessel and FarbKennzeichen.
  ''' </summary>
  <IsDBFieldAttribute(LenText:=20)>
  Public Property Key As String
    Get
      Return Me.mvarKey
    End Get
    Set(value As String)
      Me.mvarKey = value
    End Set
  End Property

  ''' <summary>
  ''' UTNr and Untergewerk both take 4 characters.
  ''' </summary>
  <IsDBFieldAttribute(LenText:=4)>
  Public Property UTNr As String
    Get
      Return Me.mvarUTNr
    End Get
    Set(value As String)
      Me.mvarUTNr = value
    End Set
  End Property

  <IsDBFieldAttribute(LenText:=4)>
  Public Property Untergewerk As String
    Get
      Return Me.mvarUntergewerk
    End Get
    Set(value As String)
      Me.mvarUntergewerk = value
    End Set
  End Property

  ''' <summary>
  ''' Secondary key and required, but typed Double. A key value produced by arithmetic can differ in
  ''' its last bits from the stored one and then fail an equality match.
  ''' </summary>
  <IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True)>
  Public Property SelNr() As Double
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarSelNr
    End Get
    Set(ByVal value As Double)
      Me.mvarSelNr = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  ''' <summary>
  ''' Declared with 8 characters, double the length of UTNr and Untergewerk.
  ''' </summary>
  <IsDBFieldAttribute(LenText:=8)>
  Public Property UgUt1 As String
    Get
      Return Me.mvarUgUt1
    End Get
    Set(value As String)
      Me.mvarUgUt1 = value
    End Set
  End Property

  ''' <summary>
  ''' Integer field. An instance that is never set holds 0.
  ''' </summary>
  <IsDBFieldAttribute()>
  Public Property LangtextHoch As Integer
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarLangtextHoch
    End Get
    Set(value As Integer)
      Me.mvarLangtextHoch = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  ''' <summary>
  ''' A Date can never be Nothing. An instance that is never assigned holds Date's default value,
  ''' which the record cannot tell apart from a real one.
  ''' </summary>
  <IsDBFieldAttribute()>
  Public Property Aktualisierung As Date
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarAktualisierung
    End Get
    Set(value As Date)
      Me.mvarAktualisierung = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  ''' <summary>
  ''' Integer field. An instance that is never set holds 0.
  ''' </summary>
  <IsDBFieldAttribute()>
  Public Property LastUser As Integer
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarLastUser
    End Get
    Set(value As Integer)
      Me.mvarLastUser = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  <IsDBFieldAttribute()>
  Public Property VID As Integer
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarVID
    End Get
    Set(value As Integer)
      Me.mvarVID = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  <IsDBFieldAttribute(LenText:=255)>
  Public Property Hinweis() As String
    Get
      Return Me.mvarHinweis
    End Get
    Set(ByVal value As String)
      Me.mvarHinweis = value
    End Set
  End Property

  ''' <summary>
  ''' Double field. An instance that is never set holds 0.
  ''' </summary>
  <IsDBFieldAttribute()>
  Public Property Kupferzahl() As Double
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarKupferzahl
    End Get
    Set(ByVal value As Double)
      Me.mvarKupferzahl = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  ''' <summary>
  ''' Integer field. An instance that is never set holds 0.
  ''' </summary>
  <IsDBFieldAttribute()>
  Public Property WarengruppenID() As Integer
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarWarengruppenID
    End Get
    Set(ByVal value As Integer)
      Me.mvarWarengruppenID = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  ''' <summary>
  ''' Declared with 50 characters, the same as KG1.
  ''' </summary>
  <IsDBFieldAttribute(LenText:=50)>
  Public Property WG_Bezeichnung() As String
    Get
      Return Me.mvarWG_Bezeichnung
    End Get
    Set(ByVal value As String)
      Me.mvarWG_Bezeichnung = value
    End Set
  End Property

  <IsDBFieldAttribute()>
  Public Property WG_Wert() As Double
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarWG_Wert
    End Get
    Set(ByVal value As Double)
      Me.mvarWG_Wert = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  ''' <summary>
  ''' Mengeneinheit is an Integer field here. Any text for the unit is not stored in this record.
  ''' </summary>
  <IsDBFieldAttribute()>
  Public Property Mengeneinheit() As Integer
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarMengeneinheit
    End Get
    Set(ByVal value As Integer)
      Me.mvarMengeneinheit = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  <IsDBFieldAttribute(LenText:=9)>
  Public Property DinNrNeu06() As String
    Get
      Return Me.mvarDinNrNeu06
    End Get
    Set(ByVal value As String)
      Me.mvarDinNrNeu06 = value
    End Set
  End Property

  <IsDBFieldAttribute(LenText:=9)>
  Public Property DinNrNeu08() As String
    Get
      Return Me.mvarDinNrNeu08
    End Get
    Set(ByVal value As String)
      Me.mvarDinNrNeu08 = value
    End Set
  End Property

  <IsDBFieldAttribute(LenText:=18)>
  Public Property EAN_Nr_DN() As String
    Get
      Return Me.mvarEAN_Nr_DN
    End Get
    Set(ByVal value As String)
      Me.mvarEAN_Nr_DN = value
    End Set
  End Property

  ''' <summary>
  ''' File name and extension are stored in two fields with separate limits of 8 and 5 characters.
  ''' </summary>
  <IsDBFieldAttribute(LenText:=8)>
  Public Property Dateiname_DN() As String
    Get
      Return Me.mvarDateiname_DN
    End Get
    Set(ByVal value As String)
      Me.mvarDateiname_DN = value
    End Set
  End Property

  <IsDBFieldAttribute(LenText:=5)>
  Public Property Extension_DN() As String
    Get
      Return Me.mvarExtension_DN
    End Get
    Set(ByVal value As String)
      Me.mvarExtension_DN = value
    End Set
  End Property

  ''' <summary>
  ''' Integer field. An instance that is never set holds 0.
  ''' </summary>
  <IsDBFieldAttribute()>
  Public Property ID_DN() As Integer
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarID_DN
    End Get
    Set(ByVal value As Integer)
      Me.mvarID_DN = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property

  <IsDBFieldAttribute(LenText:=20)>
  Public Property FarbKennzeichen() As String
    Get
      Return Me.mvarFarbKennzeichen
    End Get
    Set(ByVal value As String)
      Me.mvarFarbKennzeichen = value
    End Set
  End Property

  <IsDBFieldAttribute(LenText:=50)>
  Public Property KG1() As String
    Get
      Return Me.mvarKG1
    End Get
    Set(ByVal value As String)
      Me.mvarKG1 = value
    End Set
  End Property

  ''' <summary>
  ''' Declared with 15 characters.
  ''' </summary>
  <IsDBFieldAttribute(LenText:=15)>
  Public Property ArtikelNummerDN() As String
    Get
      Return Me.mvarArtikelNummerDN
    End Get
    Set(ByVal value As String)
      Me.mvarArtikelNummerDN = value
    End Set
  End Property

  ''' <summary>
  ''' The only text field declared without LenText, so no length is given for it here.
  ''' </summary>
  <IsDBFieldAttribute()>
  Public Property Stichwort() As String
#Disable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Disable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
    Get
      Return Me.mvarStichwort
    End Get
    Set(ByVal value As String)
      Me.mvarStichwort = value
    End Set
#Enable Warning BC42106 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
#Enable Warning BC42105 ' Die Funktion reicht nicht alle Codepfade für einen Wert durch.
  End Property
  <IsDBFieldAttribute(LenText:=9)>
  Public Property Din18() As String
    Get
      Return Me.mvarDin18
    End Get
    Set(ByVal value As String)
      Me.mvarDin18 = value
    End Set
  End Property

End Class
