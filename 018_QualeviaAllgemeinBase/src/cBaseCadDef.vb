' Maps one row of the CadDef table in the CADCODE.BP3DB file onto a SingleDBObj subclass, with
' each column exposed as a property whose IsDBField attribute carries its key, required,
' auto-increment and text-length settings. The folder is looked up once per process from the
' SYSTEM setting and joined to the file name in the constructor. Callers can then point an
' instance elsewhere through FullDatabaseName. ID is the auto-increment primary key and Programm
' the required secondary key.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()>
Public Class cBaseCadDef
	Inherits SingleDBObj
	''' <summary>
	''' A shared initializer runs once, on first use of the class, so a later change to the SYSTEM
	''' setting does not reach instances created afterwards.
	''' </summary>
	Private Shared _WinPfad As String = ModBpIniNET.WinPfad("SYSTEM", False)
	Private Const databaseName As String = "CADCODE.BP3DB"
	Private Const tabName As String = "CadDef"

	Private mvarFullDatabaseName As String
	Public Overrides Property FullDatabaseName() As String
		Get
			FullDatabaseName = mvarFullDatabaseName
		End Get
		Set(Value As String)
			' VB string comparison treats Nothing and "" as equal, so setting "" on a Nothing
			' path, or Nothing on an empty one, leaves the stored value as it was.
			If mvarFullDatabaseName <> Value Then mvarFullDatabaseName = Value
		End Set
	End Property
	Public Overrides ReadOnly Property TabellenName() As String
		Get
			' Returns the constant, so every instance maps to CadDef whatever database file it
			' points at.
			TabellenName = tabName
		End Get
	End Property
	Private mvarProgramm As String
	<IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=50)>
	Public Property Programm() As String
		Get
			Programm = mvarProgramm
		End Get
		Set(Value As String)
			mvarProgramm = Value
		End Set
	End Property
	Private mvarHersteller As String
	<IsDBField(LenText:=50)>
	Public Property Hersteller() As String
		Get
			Hersteller = mvarHersteller
		End Get
		Set(Value As String)
			mvarHersteller = Value
		End Set
	End Property
	Private mvarCadVerzeichnis As String
	<IsDBField(LenText:=255)>
	Public Property CadVerzeichnis() As String
		Get
			CadVerzeichnis = mvarCadVerzeichnis
		End Get
		Set(Value As String)
			mvarCadVerzeichnis = Value
		End Set
	End Property
	Private mvarMassendatei As String
	<IsDBField(LenText:=12)>
	Public Property Massendatei() As String
		Get
			Massendatei = mvarMassendatei
		End Get
		Set(Value As String)
			mvarMassendatei = Value
		End Set
	End Property
	Private mvarWandelProgramm As String
	<IsDBField(LenText:=50)>
	Public Property WandelProgramm() As String
		Get
			WandelProgramm = mvarWandelProgramm
		End Get
		Set(Value As String)
			mvarWandelProgramm = Value
		End Set
	End Property
	''' <summary>
	''' KeyStart/KeyLen and MasStart/MasLen are Int16 pairs, so each value must lie between -32768
	''' and 32767.
	''' </summary>
	Private mvarKeyStart As Int16
	<IsDBField()>
	Public Property KeyStart() As Int16
		Get
			KeyStart = mvarKeyStart
		End Get
		Set(Value As Int16)
			mvarKeyStart = Value
		End Set
	End Property
	Private mvarKeyLen As Int16
	<IsDBField()>
	Public Property KeyLen() As Int16
		Get
			KeyLen = mvarKeyLen
		End Get
		Set(Value As Int16)
			mvarKeyLen = Value
		End Set
	End Property
	Private mvarMasStart As Int16
	<IsDBField()>
	Public Property MasStart() As Int16
		Get
			MasStart = mvarMasStart
		End Get
		Set(Value As Int16)
			mvarMasStart = Value
		End Set
	End Property
	Private mvarMasLen As Int16
	<IsDBField()>
	Public Property MasLen() As Int16
		Get
			MasLen = mvarMasLen
		End Get
		Set(Value As Int16)
			mvarMasLen = Value
		End Set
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
	''' <summary>
	''' IstSystem and MitTabTrennung are stored as Int16 rather than Boolean, so any value in that
	''' range can be written, not only 0 and 1.
	''' </summary>
	Private mvarIstSystem As Int16
	<IsDBField()>
	Public Property IstSystem() As Int16
		Get
			IstSystem = mvarIstSystem
		End Get
		Set(Value As Int16)
			mvarIstSystem = Value
		End Set
	End Property
	Private mvarMitTabTrennung As Int16
	<IsDBField()>
	Public Property MitTabTrennung() As Int16
		Get
			MitTabTrennung = mvarMitTabTrennung
		End Get
		Set(Value As Int16)
			mvarMitTabTrennung = Value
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
		' Path and file name are joined by plain concatenation, so the WinPfad result must already
		' end with a separator; without one, the last folder name runs straight into
		' CADCODE.BP3DB.
		mvarFullDatabaseName = _WinPfad & databaseName
	End Sub
End Class
