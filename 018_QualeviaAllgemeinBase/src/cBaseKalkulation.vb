' Maps one row of the Kalkulation table in PROJEKT.BP3DB onto a SingleDBObj subclass described by
' IsDBField attributes. Its folder comes from the PROJEKT setting rather than SYSTEM, looked up
' once per process and joined to the file name in the constructor. Rows carry an auto-increment Id
' as primary key, with both ProjektId and KalkNummer marked as secondary keys.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()>
Public Class cBaseKalkulation
	Inherits SingleDBObj
	''' <summary>
	''' Cached once, so if the PROJEKT setting changes while running, new instances still use the
	''' first folder unless FullDatabaseName is set on them.
	''' </summary>
	Private Shared _WinPfad As String = ModBpIniNET.WinPfad("PROJEKT", False)
	Private Const databaseName As String = "PROJEKT.BP3DB"
	Private Const tabName As String = "Kalkulation"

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
	Private mvarProjektId As Int32
	<IsDBField(IsSecondaryKey:=True)>
	Public Property ProjektId() As Int32
		Get
			ProjektId = mvarProjektId
		End Get
		Set(Value As Int32)
			mvarProjektId = Value
		End Set
	End Property
	Private mvarId As Int32
	<IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
	Public Property Id() As Int32
		Get
			Id = mvarId
		End Get
		Set(Value As Int32)
			mvarId = Value
		End Set
	End Property
	Private mvarBezeichnung As String
	<IsDBField(LenText:=100)>
	Public Property Bezeichnung() As String
		Get
			Bezeichnung = mvarBezeichnung
		End Get
		Set(Value As String)
			mvarBezeichnung = Value
		End Set
	End Property
	''' <summary>
	''' Datum is free text of up to 15 characters, not a DateTime like Aktualisierung, so its type
	''' enforces no date format.
	''' </summary>
	Private mvarDatum As String
	<IsDBField(LenText:=15)>
	Public Property Datum() As String
		Get
			Datum = mvarDatum
		End Get
		Set(Value As String)
			mvarDatum = Value
		End Set
	End Property
	Private mvarKalkNummer As String
	<IsDBField(IsSecondaryKey:=True, LenText:=30)>
	Public Property KalkNummer() As String
		Get
			KalkNummer = mvarKalkNummer
		End Get
		Set(Value As String)
			mvarKalkNummer = Value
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
	''' <summary>
	''' As a Double, a value such as 0.19 is held as the nearest binary fraction rather than
	''' exactly.
	''' </summary>
	Private mvarMwst As Double
	<IsDBField()>
	Public Property Mwst() As Double
		Get
			Mwst = mvarMwst
		End Get
		Set(Value As Double)
			mvarMwst = Value
		End Set
	End Property
	Public Sub New()
		' The path comes from the PROJEKT lookup and is joined without a separator, so the folder
		' must end in one.
		mvarFullDatabaseName = _WinPfad & databaseName
	End Sub
End Class
