' Maps one row of the GAEB table in DPOOL.BP3DB, the file also used by cBaseDimensionen, onto a
' SingleDBObj subclass described by IsDBField attributes. Posart, three characters and required,
' is the secondary key and ID the auto-increment primary key. Unlike its sibling classes it keeps
' no shared path field, so the constructor looks up the SYSTEM folder anew for every instance.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()>
Public Class cBaseGAEB
	Inherits SingleDBObj
	Private Const databaseName As String = "DPOOL.BP3DB"
	Private Const tabName As String = "GAEB"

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
	Private mvarPosart As String
	<IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=3)>
	Public Property Posart() As String
		Get
			Posart = mvarPosart
		End Get
		Set(Value As String)
			mvarPosart = Value
		End Set
	End Property
	Private mvarBezeichnung As String
	<IsDBField(LenText:=120)>
	Public Property Bezeichnung() As String
		Get
			Bezeichnung = mvarBezeichnung
		End Get
		Set(Value As String)
			mvarBezeichnung = Value
		End Set
	End Property
	Private mvarohneGP As Int16
	''' <summary>
	''' VB named arguments ignore case, so defaultValue is the same parameter as DefaultValue in
	''' cBaseDimensionen. Here it gets the number 0 rather than a string.
	''' </summary>
	<IsDBField(defaultValue:=0)>
	Public Property ohneGP() As Int16
		Get
			ohneGP = mvarohneGP
		End Get
		Set(Value As Int16)
			mvarohneGP = Value
		End Set
	End Property
	Private mvarDruckBez As String
	<IsDBField(LenText:=50)>
	Public Property DruckBez() As String
		Get
			DruckBez = mvarDruckBez
		End Get
		Set(Value As String)
			mvarDruckBez = Value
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
	Public Sub New()

		' Calling WinPfad on each construction means every instance reflects the SYSTEM setting
		' current at that moment. The result is joined directly to the file name, so it needs a
		' trailing separator.
		mvarFullDatabaseName = ModBpIniNET.WinPfad("SYSTEM", False) & databaseName
	End Sub
End Class
