Imports Qualevia.Allgemein.DB

''' <summary>
''' Unlike the first two classes, the constructor at the end fills FullDatabaseName, so a new object
''' already points at a database file.
''' </summary>
<IsSingleDBObj()>
Public Class cBaseEleKalkStrukturDetail
	Inherits SingleDBObj
	''' <summary>
	''' Because the field is Shared and set by its initializer, the path is read once and every
	''' instance reuses it; a later change to that setting is not seen while the class stays loaded.
	''' </summary>
	Private Shared _WinPfad As String = ModBpIniNET.WinPfad("SYSTEM", False)
	''' <summary>
	''' cBaseEleKalkStrukturHeader declares the same file name, so both classes build the same
	''' FullDatabaseName from their own copy of the path.
	''' </summary>
	Private Const databaseName As String = "DPOOL.BP3DB"
	Private Const tabName As String = "EleKalkStrukturDetail"

	''' <summary>
	''' The constructor fills this field, but the setter still lets a caller point one instance at
	''' another database afterwards.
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
	Private mvarDetailGUID As String
	''' <summary>
	''' 50 characters hold a GUID in its 36-character text form, or 38 with braces. DetailGUID is
	''' neither required nor part of a key.
	''' </summary>
	<IsDBField(LenText:=50)>
	Public Property DetailGUID() As String
		Get
			DetailGUID = mvarDetailGUID
		End Get
		Set(Value As String)
			mvarDetailGUID = Value
		End Set
	End Property
	Private mvarParentGUID As String
	''' <summary>
	''' ParentGUID, HeaderID and LfdNr together form the required secondary key.
	''' </summary>
	<IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=50)>
	Public Property ParentGUID() As String
		Get
			ParentGUID = mvarParentGUID
		End Get
		Set(Value As String)
			mvarParentGUID = Value
		End Set
	End Property
	''' <summary>
	''' HeaderID declares no foreign key, so no link to table EleKalkStrukturHeader is stated here.
	''' </summary>
	Private mvarHeaderID As Int32
	<IsDBField(IsSecondaryKey:=True, IsRequired:=True)>
	Public Property HeaderID() As Int32
		Get
			HeaderID = mvarHeaderID
		End Get
		Set(Value As Int32)
			mvarHeaderID = Value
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
	Private mvarLfdNr As Int32
	<IsDBField(IsSecondaryKey:=True, IsRequired:=True)>
	Public Property LfdNr() As Int32
		Get
			LfdNr = mvarLfdNr
		End Get
		Set(Value As Int32)
			mvarLfdNr = Value
		End Set
	End Property
	''' <summary>
	''' LastUser and Aktualisierung hold 0 and DateTime.MinValue until they are assigned.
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
		' _WinPfad is read once per class and no separator is added before the file name.
		mvarFullDatabaseName = _WinPfad & databaseName
	End Sub
End Class
