Imports Qualevia.Allgemein.DB

''' <summary>
''' Same pattern as cBaseEleKalkStrukturDetail: the constructor builds FullDatabaseName from a
''' shared path and a fixed file name.
''' </summary>
<IsSingleDBObj()>
Public Class cBaseEleKalkStrukturHeader
	Inherits SingleDBObj
	''' <summary>
	''' This class keeps its own Shared copy of the path, separate from the one in
	''' cBaseEleKalkStrukturDetail.
	''' </summary>
	Private Shared _WinPfad As String = ModBpIniNET.WinPfad("SYSTEM", False)
	Private Const databaseName As String = "DPOOL.BP3DB"
	Private Const tabName As String = "EleKalkStrukturHeader"

	''' <summary>
	''' The constructor fills this field; the setter only overwrites it when the new value differs
	''' from the stored one.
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
	''' Declared as auto-increment, so a new object holds 0 here until a value is assigned.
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
	Private mvarKurzName As String
	''' <summary>
	''' KurzName alone is the required secondary key and holds at most 50 characters.
	''' </summary>
	<IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=50)>
	Public Property KurzName() As String
		Get
			KurzName = mvarKurzName
		End Get
		Set(Value As String)
			mvarKurzName = Value
		End Set
	End Property
	Private mvarBezeichnung As String
	<IsDBField(LenText:=255)>
	Public Property Bezeichnung() As String
		Get
			Bezeichnung = mvarBezeichnung
		End Get
		Set(Value As String)
			mvarBezeichnung = Value
		End Set
	End Property
	''' <summary>
	''' A new object holds False here until it is assigned.
	''' </summary>
	Private mvarVonKunde As Boolean
	''' <summary>
	''' Boolean with no declared default.
	''' </summary>
	<IsDBField()>
	Public Property VonKunde() As Boolean
		Get
			VonKunde = mvarVonKunde
		End Get
		Set(Value As Boolean)
			mvarVonKunde = Value
		End Set
	End Property
	''' <summary>
	''' Until assigned, LastUser holds 0 and Aktualisierung holds DateTime.MinValue.
	''' </summary>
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
	Public Sub New()
		' _WinPfad is read once, on first use of the class, and then reused for every instance.
		mvarFullDatabaseName = _WinPfad & databaseName
	End Sub
End Class
