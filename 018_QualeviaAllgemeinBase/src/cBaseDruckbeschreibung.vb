Imports Qualevia.Allgemein.DB

''' <summary>
''' Most numeric flags in this class are Int16 rather than Boolean, so their setters accept any
''' value from -32768 to 32767.
''' </summary>
<IsSingleDBObj()>
Public Class cBaseDruckbeschreibung
	Inherits SingleDBObj
	''' <summary>
	''' TabellenName returns this constant unchanged for every instance.
	''' </summary>
	Private Const tabName As String = "Druckbeschreibung"

	''' <summary>
	''' As in cBaseBKBNetKenngroessen, no constructor fills this field, so FullDatabaseName stays
	''' Nothing until a caller sets it.
	''' </summary>
	Private mvarFullDatabaseName As String
	Public Overrides Property FullDatabaseName() As String
		Get
			FullDatabaseName = mvarFullDatabaseName
		End Get
		Set(Value As String)
			If mvarFullDatabaseName <> Value Then mvarFullDatabaseName = Value
		End Set
	End Property
	Public Overrides ReadOnly Property TabellenName() As String
		Get
			TabellenName = tabName
		End Get
	End Property
	''' <summary>
	''' The setter does not enforce the 64-character limit; the length is declared only through
	''' LenText.
	''' </summary>
	Private mvarListTyp As String
	''' <summary>
	''' ListTyp, SQLString and ListNamenId together form the required secondary key.
	''' </summary>
	<IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=64)>
	Public Property ListTyp() As String
		Get
			ListTyp = mvarListTyp
		End Get
		Set(Value As String)
			mvarListTyp = Value
		End Set
	End Property
	Private mvarSQLString As String
	''' <summary>
	''' SQLString has no LenText, so no length limit is declared here even though it is part of the
	''' key.
	''' </summary>
	<IsDBField(IsSecondaryKey:=True, IsRequired:=True)>
	Public Property SQLString() As String
		Get
			SQLString = mvarSQLString
		End Get
		Set(Value As String)
			mvarSQLString = Value
		End Set
	End Property
	''' <summary>
	''' AnzRecs has no default, so a new object holds 0 until it is assigned.
	''' </summary>
	Private mvarAnzRecs As Int32
	<IsDBField()>
	Public Property AnzRecs() As Int32
		Get
			AnzRecs = mvarAnzRecs
		End Get
		Set(Value As Int32)
			mvarAnzRecs = Value
		End Set
	End Property
	''' <summary>
	''' Held as Int16 rather than Boolean, so the setter accepts any value in the Int16 range.
	''' </summary>
	Private mvarLoeschNachDruck As Int16
	<IsDBField()>
	Public Property LoeschNachDruck() As Int16
		Get
			LoeschNachDruck = mvarLoeschNachDruck
		End Get
		Set(Value As Int16)
			mvarLoeschNachDruck = Value
		End Set
	End Property
	''' <summary>
	''' Unlike the ID of cBaseBKBNetKenngroessen, this primary key is also flagged IsRequired.
	''' </summary>
	Private mvarID As Int32
	<IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
	Public Property ID() As Int32
		Get
			ID = mvarID
		End Get
		Set(Value As Int32)
			mvarID = Value
		End Set
	End Property
	''' <summary>
	''' ProjektID and AdressID are plain Int32 columns with no key or foreign-key flag, so 0 is
	''' stored like any other value.
	''' </summary>
	Private mvarProjektID As Int32
	<IsDBField()>
	Public Property ProjektID() As Int32
		Get
			ProjektID = mvarProjektID
		End Get
		Set(Value As Int32)
			mvarProjektID = Value
		End Set
	End Property
	Private mvarAdressID As Int32
	<IsDBField()>
	Public Property AdressID() As Int32
		Get
			AdressID = mvarAdressID
		End Get
		Set(Value As Int32)
			mvarAdressID = Value
		End Set
	End Property
	Private mvarDeckblatt As String
	''' <summary>
	''' Deckblatt, LetzteSeite and PDFDatei also carry no LenText.
	''' </summary>
	<IsDBField()>
	Public Property Deckblatt() As String
		Get
			Deckblatt = mvarDeckblatt
		End Get
		Set(Value As String)
			mvarDeckblatt = Value
		End Set
	End Property
	Private mvarLetzteSeite As String
	<IsDBField()>
	Public Property LetzteSeite() As String
		Get
			LetzteSeite = mvarLetzteSeite
		End Get
		Set(Value As String)
			mvarLetzteSeite = Value
		End Set
	End Property
	''' <summary>
	''' ListNamenId is the third part of the secondary key, next to ListTyp and SQLString; a new
	''' object holds 0 here until it is set.
	''' </summary>
	Private mvarListNamenId As Int32
	<IsDBField(IsSecondaryKey:=True, IsRequired:=True)>
	Public Property ListNamenId() As Int32
		Get
			ListNamenId = mvarListNamenId
		End Get
		Set(Value As Int32)
			mvarListNamenId = Value
		End Set
	End Property
	''' <summary>
	''' Kopfzeile and Fusszeile are Int32 values, not header or footer text.
	''' </summary>
	Private mvarKopfzeile As Int32
	<IsDBField()>
	Public Property Kopfzeile() As Int32
		Get
			Kopfzeile = mvarKopfzeile
		End Get
		Set(Value As Int32)
			mvarKopfzeile = Value
		End Set
	End Property
	Private mvarFusszeile As Int32
	<IsDBField()>
	Public Property Fusszeile() As Int32
		Get
			Fusszeile = mvarFusszeile
		End Get
		Set(Value As Int32)
			mvarFusszeile = Value
		End Set
	End Property
	Private mvarUeberschrift As String
	''' <summary>
	''' The heading is limited to 80 characters.
	''' </summary>
	<IsDBField(LenText:=80)>
	Public Property Ueberschrift() As String
		Get
			Ueberschrift = mvarUeberschrift
		End Get
		Set(Value As String)
			mvarUeberschrift = Value
		End Set
	End Property
	Private mvarStartSeitenNummer As Int16
	''' <summary>
	''' Page numbers are Int16, so they cannot exceed 32767.
	''' </summary>
	<IsDBField()>
	Public Property StartSeitenNummer() As Int16
		Get
			StartSeitenNummer = mvarStartSeitenNummer
		End Get
		Set(Value As Int16)
			mvarStartSeitenNummer = Value
		End Set
	End Property
	Private mvarVersion As Single
	''' <summary>
	''' Version is a Single, so a value like 1.1 is stored only approximately. Compare it with a
	''' tolerance rather than with =.
	''' </summary>
	<IsDBField()>
	Public Property Version() As Single
		Get
			Version = mvarVersion
		End Get
		Set(Value As Single)
			mvarVersion = Value
		End Set
	End Property
	''' <summary>
	''' NeueSeitenNummer, AlteListeDrucken, NextFormSamePage, IsDemo and IsEasy are all Int16 fields
	''' with no declared default.
	''' </summary>
	Private mvarNeueSeitenNummer As Int16
	<IsDBField()>
	Public Property NeueSeitenNummer() As Int16
		Get
			NeueSeitenNummer = mvarNeueSeitenNummer
		End Get
		Set(Value As Int16)
			mvarNeueSeitenNummer = Value
		End Set
	End Property
	Private mvarAlteListeDrucken As Int16
	<IsDBField()>
	Public Property AlteListeDrucken() As Int16
		Get
			AlteListeDrucken = mvarAlteListeDrucken
		End Get
		Set(Value As Int16)
			mvarAlteListeDrucken = Value
		End Set
	End Property
	''' <summary>
	''' ContainerId has no foreign-key flag, so no link to another table is declared here.
	''' </summary>
	Private mvarContainerId As Int32
	<IsDBField()>
	Public Property ContainerId() As Int32
		Get
			ContainerId = mvarContainerId
		End Get
		Set(Value As Int32)
			mvarContainerId = Value
		End Set
	End Property
	Private mvarNextFormSamePage As Int16
	<IsDBField()>
	Public Property NextFormSamePage() As Int16
		Get
			NextFormSamePage = mvarNextFormSamePage
		End Get
		Set(Value As Int16)
			mvarNextFormSamePage = Value
		End Set
	End Property
	Private mvarIsDemo As Int16
	<IsDBField()>
	Public Property IsDemo() As Int16
		Get
			IsDemo = mvarIsDemo
		End Get
		Set(Value As Int16)
			mvarIsDemo = Value
		End Set
	End Property
	''' <summary>
	''' At most 150 characters, declared through LenText only.
	''' </summary>
	Private mvarAllgMeterText As String
	<IsDBField(LenText:=150)>
	Public Property AllgMeterText() As String
		Get
			AllgMeterText = mvarAllgMeterText
		End Get
		Set(Value As String)
			mvarAllgMeterText = Value
		End Set
	End Property
	Private mvarDruckdatum As String
	''' <summary>
	''' Druckdatum is stored as text of at most 10 characters, not as a DateTime.
	''' </summary>
	<IsDBField(LenText:=10)>
	Public Property Druckdatum() As String
		Get
			Druckdatum = mvarDruckdatum
		End Get
		Set(Value As String)
			mvarDruckdatum = Value
		End Set
	End Property
	Private mvarEinheitWaehrung As String
	''' <summary>
	''' At most three characters.
	''' </summary>
	<IsDBField(LenText:=3)>
	Public Property EinheitWaehrung() As String
		Get
			EinheitWaehrung = mvarEinheitWaehrung
		End Get
		Set(Value As String)
			mvarEinheitWaehrung = Value
		End Set
	End Property
	Private mvarbIsLandscape As Int16
	''' <summary>
	''' bIsLandscape is Int16 despite its b prefix, while bMitInhalt is a real Boolean.
	''' </summary>
	<IsDBField()>
	Public Property bIsLandscape() As Int16
		Get
			bIsLandscape = mvarbIsLandscape
		End Get
		Set(Value As Int16)
			mvarbIsLandscape = Value
		End Set
	End Property
	''' <summary>
	''' Until assigned, this field holds DateTime.MinValue.
	''' </summary>
	Private mvarAktualisierung As DateTime
	<IsDBField()>
	Public Property Aktualisierung() As DateTime
		Get
			Aktualisierung = mvarAktualisierung
		End Get
		Set(Value As DateTime)
			mvarAktualisierung = Value
		End Set
	End Property
	Private mvarLastUser As Int32
	<IsDBField()>
	Public Property LastUser() As Int32
		Get
			LastUser = mvarLastUser
		End Get
		Set(Value As Int32)
			mvarLastUser = Value
		End Set
	End Property
	Private mvarIsEasy As Int16
	<IsDBField()>
	Public Property IsEasy() As Int16
		Get
			IsEasy = mvarIsEasy
		End Get
		Set(Value As Int16)
			mvarIsEasy = Value
		End Set
	End Property
	Private mvarbMitInhalt As Boolean
	<IsDBField()>
	Public Property bMitInhalt() As Boolean
		Get
			bMitInhalt = mvarbMitInhalt
		End Get
		Set(Value As Boolean)
			mvarbMitInhalt = Value
		End Set
	End Property
	''' <summary>
	''' Like Deckblatt and LetzteSeite, PDFDatei declares no LenText.
	''' </summary>
	Private mvarPDFDatei As String
	<IsDBField()>
	Public Property PDFDatei() As String
		Get
			PDFDatei = mvarPDFDatei
		End Get
		Set(Value As String)
			mvarPDFDatei = Value
		End Set
	End Property
	Private mvarStartAktion As Int16
	''' <summary>
	''' Rows written without a value get 0.
	''' </summary>
	<IsDBField(defaultValue:=0)>
	Public Property StartAktion() As Int16
		Get
			StartAktion = mvarStartAktion
		End Get
		Set(Value As Int16)
			mvarStartAktion = Value
		End Set
	End Property
End Class
