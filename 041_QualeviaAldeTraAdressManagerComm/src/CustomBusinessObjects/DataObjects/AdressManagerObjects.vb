' Three record classes, ADDRESS, Kategorien and Sachbearbeiter, keep their data in private backing
' fields. They expose those fields through properties that satisfy the matching COM interfaces
' from the Business namespace. All three derive from BindingObjectBase. Wherever a setter
' notifies, it passes the property's name to OnPropertyChanging before the field is overwritten,
' so the base class is called while the old value is still in place. ADDRESS and Sachbearbeiter
' notify on every setter, while Kategorien notifies only when a value is written through its
' IKategorien interface. No state is shared between the classes, and members can be set in any
' order.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Qualevia.AldeTra.AdressManager.COM.Business

Namespace CustomBusinessObjects.DataObjects
	''' <summary>
	''' Each public property implements the IADDRESS member of the same name directly, so callers
	''' using the class and callers using the interface reach the same field and the same
	''' notification. Fields never assigned keep language defaults: Integer 0, Boolean False, String
	''' Nothing and Date the minimum date, and a freshly created record reports those values until
	''' it is filled.
	''' </summary>
	Public Class ADDRESS
		Inherits BindingObjectBase
		Implements COM.Business.IADDRESS

		'Adressdaten
		Public Property ID As Integer Implements IADDRESS.ID
			Get
				Return Me._ID
			End Get
			Set
				' The string must match the property name exactly, because it is the only thing
				' telling the base class which member is changing. Renaming the property without
				' updating the string leaves the notification naming a member that no longer
				' exists, and the same holds for every setter below.
				Me.OnPropertyChanging("ID")
				' No equality check precedes the store, so assigning the current value again still
				' triggers the notification above.
				Me._ID = Value
			End Set
		End Property
		Private _ID As Integer

		''' <summary>
		''' Edit is an Integer, not a Boolean, so any value can be stored here; no range is
		''' enforced.
		''' </summary>
		Public Property Edit As Integer Implements IADDRESS.Edit
			Get
				Return Me._Edit
			End Get
			Set
				Me.OnPropertyChanging("Edit")
				Me._Edit = Value
			End Set
		End Property
		Private _Edit As Integer

		''' <summary>
		''' Code, like most fields, starts as Nothing, so readers must allow for a missing value as
		''' well as an empty string.
		''' </summary>
		Public Property Code As String Implements IADDRESS.Code
			Get
				Return Me._Code
			End Get
			Set
				Me.OnPropertyChanging("Code")
				Me._Code = Value
			End Set
		End Property
		Private _Code As String

		''' <summary>
		''' AdrNr is independent of ID: setting one never changes the other, and both are 0 on a new
		''' object.
		''' </summary>
		Public Property AdrNr As Integer Implements IADDRESS.AdrNr
			Get
				Return Me._AdrNr
			End Get
			Set
				Me.OnPropertyChanging("AdrNr")
				Me._AdrNr = Value
			End Set
		End Property
		Private _AdrNr As Integer

		Public Property Suchname As String Implements IADDRESS.Suchname
			Get
				Return Me._Suchname
			End Get
			Set
				Me.OnPropertyChanging("Suchname")
				Me._Suchname = Value
			End Set
		End Property
		Private _Suchname As String

		Public Property Bezeichnung As String Implements IADDRESS.Bezeichnung
			Get
				Return Me._Bezeichnung
			End Get
			Set
				Me.OnPropertyChanging("Bezeichnung")
				Me._Bezeichnung = Value
			End Set
		End Property
		Private _Bezeichnung As String

		Public Property Name1 As String Implements IADDRESS.Name1
			Get
				Return Me._Name1
			End Get
			Set
				Me.OnPropertyChanging("Name1")
				Me._Name1 = Value
			End Set
		End Property
		Private _Name1 As String

		Public Property Name2 As String Implements IADDRESS.Name2
			Get
				Return Me._Name2
			End Get
			Set
				Me.OnPropertyChanging("Name2")
				Me._Name2 = Value
			End Set
		End Property
		Private _Name2 As String

		Public Property Strasse As String Implements IADDRESS.Strasse
			Get
				Return Me._Strasse
			End Get
			Set
				Me.OnPropertyChanging("Strasse")
				Me._Strasse = Value
			End Set
		End Property
		Private _Strasse As String

		Public Property Postfach As String Implements IADDRESS.Postfach
			Get
				Return Me._Postfach
			End Get
			Set
				Me.OnPropertyChanging("Postfach")
				Me._Postfach = Value
			End Set
		End Property
		Private _Postfach As String

		Public Property Land As String Implements IADDRESS.Land
			Get
				Return Me._Land
			End Get
			Set
				Me.OnPropertyChanging("Land")
				Me._Land = Value
			End Set
		End Property
		Private _Land As String

		''' <summary>
		''' PLZ is held as a String rather than a number, so leading zeros and non-digit characters
		''' are kept exactly as given.
		''' </summary>
		Public Property PLZ As String Implements IADDRESS.PLZ
			Get
				Return Me._PLZ
			End Get
			Set
				Me.OnPropertyChanging("PLZ")
				Me._PLZ = Value
			End Set
		End Property
		Private _PLZ As String

		Public Property Ort As String Implements IADDRESS.Ort
			Get
				Return Me._Ort
			End Get
			Set
				Me.OnPropertyChanging("Ort")
				Me._Ort = Value
			End Set
		End Property
		Private _Ort As String

		Public Property Ansprechpartner As String Implements IADDRESS.Ansprechpartner
			Get
				Return Me._Ansprechpartner
			End Get
			Set
				Me.OnPropertyChanging("Ansprechpartner")
				Me._Ansprechpartner = Value
			End Set
		End Property
		Private _Ansprechpartner As String

		Public Property Telefon1 As String Implements IADDRESS.Telefon1
			Get
				Return Me._Telefon1
			End Get
			Set
				Me.OnPropertyChanging("Telefon1")
				Me._Telefon1 = Value
			End Set
		End Property
		Private _Telefon1 As String

		Public Property Telefon2 As String Implements IADDRESS.Telefon2
			Get
				Return Me._Telefon2
			End Get
			Set
				Me.OnPropertyChanging("Telefon2")
				Me._Telefon2 = Value
			End Set
		End Property
		Private _Telefon2 As String

		Public Property Mobil As String Implements IADDRESS.Mobil
			Get
				Return Me._Mobil
			End Get
			Set
				Me.OnPropertyChanging("Mobil")
				Me._Mobil = Value
			End Set
		End Property
		Private _Mobil As String

		Public Property EMail As String Implements IADDRESS.EMail
			Get
				Return Me._EMail
			End Get
			Set
				Me.OnPropertyChanging("EMail")
				Me._EMail = Value
			End Set
		End Property
		Private _EMail As String

		Public Property Internet As String Implements IADDRESS.Internet
			Get
				Return Me._Internet
			End Get
			Set
				Me.OnPropertyChanging("Internet")
				Me._Internet = Value
			End Set
		End Property
		Private _Internet As String

		''' <summary>
		''' The bank fields BLZ, Bank, Konto, IBAN and BIC are plain strings with no format or
		''' checksum validation in this class; any text, including Nothing, is accepted.
		''' </summary>
		Public Property BLZ As String Implements IADDRESS.BLZ
			Get
				Return Me._BLZ
			End Get
			Set
				Me.OnPropertyChanging("BLZ")
				Me._BLZ = Value
			End Set
		End Property
		Private _BLZ As String

		Public Property Bank As String Implements IADDRESS.Bank
			Get
				Return Me._Bank
			End Get
			Set
				Me.OnPropertyChanging("Bank")
				Me._Bank = Value
			End Set
		End Property
		Private _Bank As String

		Public Property Konto As String Implements IADDRESS.Konto
			Get
				Return Me._Konto
			End Get
			Set
				Me.OnPropertyChanging("Konto")
				Me._Konto = Value
			End Set
		End Property
		Private _Konto As String

		Public Property IBAN As String Implements IADDRESS.IBAN
			Get
				Return Me._IBAN
			End Get
			Set
				Me.OnPropertyChanging("IBAN")
				Me._IBAN = Value
			End Set
		End Property
		Private _IBAN As String

		Public Property BIC As String Implements IADDRESS.BIC
			Get
				Return Me._BIC
			End Get
			Set
				Me.OnPropertyChanging("BIC")
				Me._BIC = Value
			End Set
		End Property
		Private _BIC As String

		''' <summary>
		''' Bankeinzug is the only Boolean in ADDRESS; a new object reports False until it is set.
		''' </summary>
		Public Property Bankeinzug As Boolean Implements IADDRESS.Bankeinzug
			Get
				Return Me._Bankeinzug
			End Get
			Set
				Me.OnPropertyChanging("Bankeinzug")
				Me._Bankeinzug = Value
			End Set
		End Property
		Private _Bankeinzug As Boolean

		Public Property Briefanrede As String Implements IADDRESS.Briefanrede
			Get
				Return Me._Briefanrede
			End Get
			Set
				Me.OnPropertyChanging("Briefanrede")
				Me._Briefanrede = Value
			End Set
		End Property
		Private _Briefanrede As String

		Public Property Hinweis As String Implements IADDRESS.Hinweis
			Get
				Return Me._Hinweis
			End Get
			Set
				Me.OnPropertyChanging("Hinweis")
				Me._Hinweis = Value
			End Set
		End Property
		Private _Hinweis As String

		''' <summary>
		''' GebDat is kept as text instead of a Date, so the setter accepts any string. The getter
		''' returns that string exactly as stored, whether or not it can be read as a date, and
		''' callers that need a Date must convert it themselves.
		''' </summary>
		Public Property GebDat As String Implements IADDRESS.GebDat
			Get
				Dim b As Boolean = IsDate(Me._GebDat)
				Return Me._GebDat
			End Get
			Set
				Me.OnPropertyChanging("GebDat")
				Me._GebDat = Value
			End Set
		End Property
		Private _GebDat As String

		Public Property SKZ1 As String Implements IADDRESS.SKZ1
			Get
				Return Me._SKZ1
			End Get
			Set
				Me.OnPropertyChanging("SKZ1")
				Me._SKZ1 = Value
			End Set
		End Property
		Private _SKZ1 As String

		Public Property SKZ2 As String Implements IADDRESS.SKZ2
			Get
				Return Me._SKZ2
			End Get
			Set
				Me.OnPropertyChanging("SKZ2")
				Me._SKZ2 = Value
			End Set
		End Property
		Private _SKZ2 As String

		Public Property SKZ3 As String Implements IADDRESS.SKZ3
			Get
				Return Me._SKZ3
			End Get
			Set
				Me.OnPropertyChanging("SKZ3")
				Me._SKZ3 = Value
			End Set
		End Property
		Private _SKZ3 As String

		Public Property SKZ4 As String Implements IADDRESS.SKZ4
			Get
				Return Me._SKZ4
			End Get
			Set
				Me.OnPropertyChanging("SKZ4")
				Me._SKZ4 = Value
			End Set
		End Property
		Private _SKZ4 As String

		Public Property dosbem As String Implements IADDRESS.dosbem
			Get
				Return Me._dosbem
			End Get
			Set
				Me.OnPropertyChanging("dosbem")
				Me._dosbem = Value
			End Set
		End Property
		Private _dosbem As String

		''' <summary>
		''' Aktualisierung is a Date value type, so it cannot be Nothing. An object never assigned
		''' here reports the minimum Date, year 1, which readers can check for instead of null.
		''' </summary>
		Public Property Aktualisierung As Date Implements IADDRESS.Aktualisierung
			Get
				Return Me._Aktualisierung
			End Get
			Set
				Me.OnPropertyChanging("Aktualisierung")
				Me._Aktualisierung = Value
			End Set
		End Property
		Private _Aktualisierung As Date

		''' <summary>
		''' Akt_SB_ID is a plain Integer; no object reference is kept and no lookup is made when it
		''' is set.
		''' </summary>
		Public Property Akt_SB_ID As Integer Implements IADDRESS.Akt_SB_ID
			Get
				Return Me._Akt_SB_ID
			End Get
			Set
				Me.OnPropertyChanging("Akt_SB_ID")
				Me._Akt_SB_ID = Value
			End Set
		End Property
		Private _Akt_SB_ID As Integer

		Public Property Farbkennung As String Implements IADDRESS.Farbkennung
			Get
				Return Me._Farbkennung
			End Get
			Set
				Me.OnPropertyChanging("Farbkennung")
				Me._Farbkennung = Value
			End Set
		End Property
		Private _Farbkennung As String

		Public Property ASID As Integer Implements IADDRESS.ASID
			Get
				Return Me._ASID
			End Get
			Set
				Me.OnPropertyChanging("ASID")
				Me._ASID = Value
			End Set
		End Property
		Private _ASID As Integer

		Public Property ASVersion As String Implements IADDRESS.ASVersion
			Get
				Return Me._ASVersion
			End Get
			Set
				Me.OnPropertyChanging("ASVersion")
				Me._ASVersion = Value
			End Set
		End Property
		Private _ASVersion As String

		Public Property ASGewerk As String Implements IADDRESS.ASGewerk
			Get
				Return Me._ASGewerk
			End Get
			Set
				Me.OnPropertyChanging("ASGewerk")
				Me._ASGewerk = Value
			End Set
		End Property
		Private _ASGewerk As String

		''' <summary>
		''' Feld1 to Feld4 are four string slots with identical behaviour, each notifying under its
		''' own distinct name.
		''' </summary>
		Public Property Feld1 As String Implements IADDRESS.Feld1
			Get
				Return Me._Feld1
			End Get
			Set
				Me.OnPropertyChanging("Feld1")
				Me._Feld1 = Value
			End Set
		End Property
		Private _Feld1 As String

		Public Property Feld2 As String Implements IADDRESS.Feld2
			Get
				Return Me._Feld2
			End Get
			Set
				Me.OnPropertyChanging("Feld2")
				Me._Feld2 = Value
			End Set
		End Property
		Private _Feld2 As String

		Public Property Feld3 As String Implements IADDRESS.Feld3
			Get
				Return Me._Feld3
			End Get
			Set
				Me.OnPropertyChanging("Feld3")
				Me._Feld3 = Value
			End Set
		End Property
		Private _Feld3 As String

		Public Property Feld4 As String Implements IADDRESS.Feld4
			Get
				Return Me._Feld4
			End Get
			Set
				Me.OnPropertyChanging("Feld4")
				Me._Feld4 = Value
			End Set
		End Property
		Private _Feld4 As String

		Public Property Telefax As String Implements IADDRESS.Telefax
			Get
				Return Me._Telefax
			End Get
			Set
				Me.OnPropertyChanging("Telefax")
				Me._Telefax = Value
			End Set
		End Property
		Private _Telefax As String

		Public Property Steuernummer As String Implements IADDRESS.Steuernummer
			Get
				Return Me._Steuernummer
			End Get
			Set
				Me.OnPropertyChanging("Steuernummer")
				Me._Steuernummer = Value
			End Set
		End Property
		Private _Steuernummer As String

		''' <summary>
		''' TypAdrID and TypBezeichnung are stored independently, so setting one neither looks up
		''' nor updates the other, and the caller must keep them consistent.
		''' </summary>
		Public Property TypAdrID As Integer Implements IADDRESS.TypAdrID
			Get
				Return Me._TypAdrID
			End Get
			Set
				Me.OnPropertyChanging("TypAdrID")
				Me._TypAdrID = Value
			End Set
		End Property
		Private _TypAdrID As Integer

		Public Property TypBezeichnung As String Implements IADDRESS.TypBezeichnung
			Get
				Return Me._TypBezeichnung
			End Get
			Set
				Me.OnPropertyChanging("TypBezeichnung")
				Me._TypBezeichnung = Value
			End Set
		End Property
		Private _TypBezeichnung As String
	End Class


	''' <summary>
	''' Each value in Kategorien has two entry points sharing one backing field. The public
	''' properties write silently, while the private IKategorien implementations further down call
	''' OnPropertyChanging first. The same object therefore notifies or not, depending on whether
	''' the caller holds it as Kategorien or as IKategorien.
	''' </summary>
	Public Class Kategorien
		Inherits BindingObjectBase
		Implements COM.Business.IKategorien

		Public Property KAT_ID As Integer
			Get
				Return Me._KAT_ID
			End Get
			Set
				' There is no notification here, unlike IKategorien_KAT_ID, which writes this same
				' _KAT_ID field.
				Me._KAT_ID = Value
			End Set
		End Property
		Private _KAT_ID As Integer

		Public Property KAT_AdrID As Integer
			Get
				Return Me._KAT_AdrID
			End Get
			Set
				Me._KAT_AdrID = Value
			End Set
		End Property
		Private _KAT_AdrID As Integer

		Public Property KAT_HauptKat As String
			Get
				Return Me._KAT_HauptKat
			End Get
			Set
				Me._KAT_HauptKat = Value
			End Set
		End Property
		Private _KAT_HauptKat As String

		Public Property KAT_UnterKat As String
			Get
				Return Me._KAT_UnterKat
			End Get
			Set
				Me._KAT_UnterKat = Value
			End Set
		End Property
		Private _KAT_UnterKat As String

		''' <summary>
		''' Aktualisierung is a Date value type, so it defaults to the minimum date, not Nothing.
		''' </summary>
		Public Property Aktualisierung As Date
			Get
				Return Me._Aktualisierung
			End Get
			Set
				Me._Aktualisierung = Value
			End Set
		End Property
		Private _Aktualisierung As Date

		Public Property LastUser As Integer
			Get
				Return Me._LastUser
			End Get
			Set
				Me._LastUser = Value
			End Set
		End Property
		Private _LastUser As Integer

		''' <summary>
		''' This property is private, so it is reachable only through an IKategorien reference. It
		''' implements the interface member _KAT_ID but passes the public name KAT_ID, so the
		''' announced name matches the public property that reads this field.
		''' </summary>
		Private Property IKategorien_KAT_ID As Integer Implements IKategorien._KAT_ID
			Get
				Return Me._KAT_ID
			End Get
			Set
				' OnPropertyChanging runs before the store, so _KAT_ID still holds the old value
				' during the call.
				Me.OnPropertyChanging("KAT_ID")
				Me._KAT_ID = Value
			End Set
		End Property

		Private Property IKategorien_KAT_AdrID As Integer Implements IKategorien._KAT_AdrID
			Get
				Return Me._KAT_AdrID
			End Get
			Set
				Me.OnPropertyChanging("KAT_AdrID")
				Me._KAT_AdrID = Value
			End Set
		End Property

		''' <summary>
		''' Nothing ties KAT_UnterKat to KAT_HauptKat; each string is stored as given through either
		''' path.
		''' </summary>
		Private Property IKategorien_KAT_HauptKat As String Implements IKategorien._KAT_HauptKat
			Get
				Return Me._KAT_HauptKat
			End Get
			Set
				Me.OnPropertyChanging("KAT_HauptKat")
				Me._KAT_HauptKat = Value
			End Set
		End Property

		Private Property IKategorien_KAT_UnterKat As String Implements IKategorien._KAT_UnterKat
			Get
				Return Me._KAT_UnterKat
			End Get
			Set
				Me.OnPropertyChanging("KAT_UnterKat")
				Me._KAT_UnterKat = Value
			End Set
		End Property

		Private Property IKategorien_Aktualisierung As Date Implements IKategorien._Aktualisierung
			Get
				Return Me._Aktualisierung
			End Get
			Set
				Me.OnPropertyChanging("Aktualisierung")
				Me._Aktualisierung = Value
			End Set
		End Property

		''' <summary>
		''' The interface member _LastUser follows the same pattern: it writes _LastUser and
		''' announces the public name LastUser.
		''' </summary>
		Private Property IKategorien_LastUser As Integer Implements IKategorien._LastUser
			Get
				Return Me._LastUser
			End Get
			Set
				Me.OnPropertyChanging("LastUser")
				Me._LastUser = Value
			End Set
		End Property
	End Class

	''' <summary>
	''' Each property here implements its ISachbearbeiter member directly and notifies before
	''' storing, as in ADDRESS, so unlike Kategorien there is no silent write path. Every string
	''' passed to OnPropertyChanging repeats the full SB_ prefixed name.
	''' </summary>
	Public Class Sachbearbeiter
		Inherits BindingObjectBase
		Implements COM.Business.ISachbearbeiter
		Public Property SB_ID As Integer Implements ISachbearbeiter.SB_ID
			Get
				Return Me._SB_ID
			End Get
			Set
				Me.OnPropertyChanging("SB_ID")
				Me._SB_ID = Value
			End Set
		End Property
		Private _SB_ID As Integer
		''' <summary>
		''' SB_AdrID is an Integer only, with no object reference; it starts at 0, and nothing here
		''' checks it against any ADDRESS.ID.
		''' </summary>
		Public Property SB_AdrID As Integer Implements ISachbearbeiter.SB_AdrID
			Get
				Return Me._SB_AdrID
			End Get
			Set
				Me.OnPropertyChanging("SB_AdrID")
				Me._SB_AdrID = Value
			End Set
		End Property
		Private _SB_AdrID As Integer
		Public Property SB_Titel As String Implements ISachbearbeiter.SB_Titel
			Get
				Return Me._SB_Titel
			End Get
			Set
				Me.OnPropertyChanging("SB_Titel")
				Me._SB_Titel = Value
			End Set
		End Property
		Private _SB_Titel As String
		Public Property SB_Name As String Implements ISachbearbeiter.SB_Name
			Get
				Return Me._SB_Name
			End Get
			Set
				Me.OnPropertyChanging("SB_Name")
				Me._SB_Name = Value
			End Set
		End Property
		Private _SB_Name As String
		Public Property SB_Strasse As String Implements ISachbearbeiter.SB_Strasse
			Get
				Return Me._SB_Strasse
			End Get
			Set
				Me.OnPropertyChanging("SB_Strasse")
				Me._SB_Strasse = Value
			End Set
		End Property
		Private _SB_Strasse As String
		Public Property SB_Postfach As String Implements ISachbearbeiter.SB_Postfach
			Get
				Return Me._SB_Postfach
			End Get
			Set
				Me.OnPropertyChanging("SB_Postfach")
				Me._SB_Postfach = Value
			End Set
		End Property
		Private _SB_Postfach As String
		Public Property SB_Land As String Implements ISachbearbeiter.SB_Land
			Get
				Return Me._SB_Land
			End Get
			Set
				Me.OnPropertyChanging("SB_Land")
				Me._SB_Land = Value
			End Set
		End Property
		Private _SB_Land As String
		Public Property SB_PLZ As String Implements ISachbearbeiter.SB_PLZ
			Get
				Return Me._SB_PLZ
			End Get
			Set
				Me.OnPropertyChanging("SB_PLZ")
				Me._SB_PLZ = Value
			End Set
		End Property
		Private _SB_PLZ As String
		Public Property SB_Ort As String Implements ISachbearbeiter.SB_Ort
			Get
				Return Me._SB_Ort
			End Get
			Set
				Me.OnPropertyChanging("SB_Ort")
				Me._SB_Ort = Value
			End Set
		End Property
		Private _SB_Ort As String
		Public Property SB_Telefon1 As String Implements ISachbearbeiter.SB_Telefon1
			Get
				Return Me._SB_Telefon1
			End Get
			Set
				Me.OnPropertyChanging("SB_Telefon1")
				Me._SB_Telefon1 = Value
			End Set
		End Property
		Private _SB_Telefon1 As String
		Public Property SB_Telefon2 As String Implements ISachbearbeiter.SB_Telefon2
			Get
				Return Me._SB_Telefon2
			End Get
			Set
				Me.OnPropertyChanging("SB_Telefon2")
				Me._SB_Telefon2 = Value
			End Set
		End Property
		Private _SB_Telefon2 As String
		Public Property SB_Telefax As String Implements ISachbearbeiter.SB_Telefax
			Get
				Return Me._SB_Telefax
			End Get
			Set
				Me.OnPropertyChanging("SB_Telefax")
				Me._SB_Telefax = Value
			End Set
		End Property
		Private _SB_Telefax As String
		Public Property SB_Mobil As String Implements ISachbearbeiter.SB_Mobil
			Get
				Return Me._SB_Mobil
			End Get
			Set
				Me.OnPropertyChanging("SB_Mobil")
				Me._SB_Mobil = Value
			End Set
		End Property
		Private _SB_Mobil As String
		Public Property SB_Email As String Implements ISachbearbeiter.SB_Email
			Get
				Return Me._SB_Email
			End Get
			Set
				Me.OnPropertyChanging("SB_Email")
				Me._SB_Email = Value
			End Set
		End Property
		Private _SB_Email As String
		Public Property SB_Internet As String Implements ISachbearbeiter.SB_Internet
			Get
				Return Me._SB_Internet
			End Get
			Set
				Me.OnPropertyChanging("SB_Internet")
				Me._SB_Internet = Value
			End Set
		End Property
		Private _SB_Internet As String
		Public Property SB_BriefAnrede As String Implements ISachbearbeiter.SB_BriefAnrede
			Get
				Return Me._SB_BriefAnrede
			End Get
			Set
				Me.OnPropertyChanging("SB_BriefAnrede")
				Me._SB_BriefAnrede = Value
			End Set
		End Property
		Private _SB_BriefAnrede As String
		Public Property SB_Abteilung As String Implements ISachbearbeiter.SB_Abteilung
			Get
				Return Me._SB_Abteilung
			End Get
			Set
				Me.OnPropertyChanging("SB_Abteilung")
				Me._SB_Abteilung = Value
			End Set
		End Property
		Private _SB_Abteilung As String
		''' <summary>
		''' As with ADDRESS.GebDat, the value stays a string and is returned unchanged whatever it
		''' contains.
		''' </summary>
		Public Property SB_GebDat As String Implements ISachbearbeiter.SB_GebDat
			Get
				Dim b As Boolean = IsDate(Me._SB_GebDat)
				Return Me._SB_GebDat
			End Get
			Set
				Me.OnPropertyChanging("SB_GebDat")
				Me._SB_GebDat = Value
			End Set
		End Property
		Private _SB_GebDat As String
		Public Property SB_Hinweis As String Implements ISachbearbeiter.SB_Hinweis
			Get
				Return Me._SB_Hinweis
			End Get
			Set
				Me.OnPropertyChanging("SB_Hinweis")
				Me._SB_Hinweis = Value
			End Set
		End Property
		Private _SB_Hinweis As String
		''' <summary>
		''' SB_BemerkungHoch is an Integer although the neighbouring fields are strings; any Integer
		''' value, negative ones included, is stored without a range check.
		''' </summary>
		Public Property SB_BemerkungHoch As Integer Implements ISachbearbeiter.SB_BemerkungHoch
			Get
				Return Me._SB_BemerkungHoch
			End Get
			Set
				Me.OnPropertyChanging("SB_BemerkungHoch")
				Me._SB_BemerkungHoch = Value
			End Set
		End Property
		Private _SB_BemerkungHoch As Integer
	End Class
End Namespace
