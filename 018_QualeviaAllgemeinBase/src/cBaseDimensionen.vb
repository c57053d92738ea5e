' Maps one row of the Dimensionen table in DPOOL.BP3DB, the same file cBaseGAEB uses, onto a
' SingleDBObj subclass whose column settings come from IsDBField attributes. The folder is read
' once from the SYSTEM setting into a shared field and joined to the file name in the constructor.
' Dimension, at most six characters and required, is the secondary key.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()>
Public Class cBaseDimensionen
	Inherits SingleDBObj
	Private Shared _WinPfad As String = ModBpIniNET.WinPfad("SYSTEM", False)
	Private Const databaseName As String = "DPOOL.BP3DB"
	Private Const tabName As String = "Dimensionen"

	Private mvarFullDatabaseName As String
	Public Overrides Property FullDatabaseName() As String
		Get
			FullDatabaseName = mvarFullDatabaseName
		End Get
		Set(Value As String)
			' As in cBaseCadDef, Nothing and "" compare equal here, so switching between them is
			' not stored.
			If mvarFullDatabaseName <> Value Then mvarFullDatabaseName = Value
		End Set
	End Property
	Public Overrides ReadOnly Property TabellenName() As String
		Get
			TabellenName = tabName
		End Get
	End Property
	''' <summary>
	''' ID and LastUser are Int64 here, where the other classes use Int32. ID is also not marked
	''' required.
	''' </summary>
	Private mvarID As Int64
	<IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True)>
	Public Property ID() As Int64
		Get
			ID = mvarID
		End Get
		Set(Value As Int64)
			mvarID = Value
		End Set
	End Property
	Private mvarDimension As String
	<IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=6)>
	Public Property Dimension() As String
		Get
			Dimension = mvarDimension
		End Get
		Set(Value As String)
			mvarDimension = Value
		End Set
	End Property
	Private mvarDimBez As String
	<IsDBField(LenText:=15)>
	Public Property DimBez() As String
		Get
			DimBez = mvarDimBez
		End Get
		Set(Value As String)
			mvarDimBez = Value
		End Set
	End Property
	Private mvarRundung As String
	''' <summary>
	''' Rundung is text with a declared default of "3", so it must be converted before any numeric
	''' use.
	''' </summary>
	<IsDBField(DefaultValue:="3", LenText:=5)>
	Public Property Rundung() As String
		Get
			Rundung = mvarRundung
		End Get
		Set(Value As String)
			mvarRundung = Value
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
	Private mvarLastUser As Int64
	<IsDBField()>
	Public Property LastUser() As Int64
		Get
			LastUser = mvarLastUser
		End Get
		Set(Value As Int64)
			mvarLastUser = Value
		End Set
	End Property
	Private mvarShowInKo As Boolean
	<IsDBField()>
	Public Property ShowInKo() As Boolean
		Get
			ShowInKo = mvarShowInKo
		End Get
		Set(Value As Boolean)
			mvarShowInKo = Value
		End Set
	End Property
	Public Sub New()
		' Plain concatenation, so the folder from WinPfad needs a trailing separator.
		mvarFullDatabaseName = _WinPfad & databaseName
	End Sub
End Class
