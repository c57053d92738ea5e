Imports Qualevia.Allgemein.DB

''' <summary>
''' Each property below wraps one private field with no check in its setter, so lengths, required
''' flags and keys are declared only through the IsDBField attribute arguments.
''' </summary>
<IsSingleDBObj()>
Public Class cBaseBKBNetKenngroessen
	Inherits SingleDBObj
	''' <summary>
	''' TabellenName returns this constant unchanged, so the table name is fixed for every instance.
	''' </summary>
	Private Const tabName As String = "BKBNetKenngroessen"

	''' <summary>
	''' No constructor fills this field, so FullDatabaseName stays Nothing until a caller assigns
	''' it.
	''' </summary>
	Private mvarFullDatabaseName As String
	Public Overrides Property FullDatabaseName() As String
		Get
			FullDatabaseName = mvarFullDatabaseName
		End Get
		Set(Value As String)
			' VB string comparison treats Nothing and "" as equal, so assigning "" over Nothing,
			' or Nothing over "", leaves the stored value unchanged.
			If mvarFullDatabaseName <> Value Then mvarFullDatabaseName = Value
		End Set
	End Property
	Public Overrides ReadOnly Property TabellenName() As String
		Get
			TabellenName = tabName
		End Get
	End Property
	''' <summary>
	''' A new object holds 0 here until a value is assigned, because the field has no initializer.
	''' </summary>
	Private mvarID As Int32
	<IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True)>
	Public Property ID() As Int32
		Get
			ID = mvarID
		End Get
		Set(Value As Int32)
			mvarID = Value
		End Set
	End Property
	''' <summary>
	''' KoID is the only property in this class that declares a foreign key, through TableNameFK and
	''' FieldNameFK.
	''' </summary>
	Private mvarKoID As Int32
	''' <summary>
	''' KoID and KoKenngroessenKuerzel together form the required secondary key. KoID has to match
	''' an ID in table BKBNet.
	''' </summary>
	<IsDBField(IsSecondaryKey:=True, IsRequired:=True, IsForeignKey:=True, TableNameFK:="BKBNet", FieldNameFK:="ID")>
	Public Property KoID() As Int32
		Get
			KoID = mvarKoID
		End Get
		Set(Value As Int32)
			mvarKoID = Value
		End Set
	End Property
	''' <summary>
	''' The setter does not trim or truncate, so a value longer than the declared 10 characters
	''' still passes through the property unchanged.
	''' </summary>
	Private mvarKoKenngroessenKuerzel As String
	<IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=10)>
	Public Property KoKenngroessenKuerzel() As String
		Get
			KoKenngroessenKuerzel = mvarKoKenngroessenKuerzel
		End Get
		Set(Value As String)
			mvarKoKenngroessenKuerzel = Value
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
	Private mvarDimension As String
	''' <summary>
	''' Same six-character limit as the Dimension column of table Dimensionen.
	''' </summary>
	<IsDBField(LenText:=6)>
	Public Property Dimension() As String
		Get
			Dimension = mvarDimension
		End Get
		Set(Value As String)
			mvarDimension = Value
		End Set
	End Property
	Private mvarSortIndex As Int32
	<IsDBField()>
	Public Property SortIndex() As Int32
		Get
			SortIndex = mvarSortIndex
		End Get
		Set(Value As Int32)
			mvarSortIndex = Value
		End Set
	End Property
	''' <summary>
	''' Menge is a Double, so fractional quantities are held; MengeKZ is a separate Boolean with its
	''' own declared default.
	''' </summary>
	Private mvarMenge As Double
	<IsDBField()>
	Public Property Menge() As Double
		Get
			Menge = mvarMenge
		End Get
		Set(Value As Double)
			mvarMenge = Value
		End Set
	End Property
	''' <summary>
	''' Until assigned, this field holds DateTime.MinValue, the default for a DateTime field.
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
	Private mvarMengeKZ As Boolean
	''' <summary>
	''' Rows written without a value get False.
	''' </summary>
	<IsDBField(defaultValue:=False)>
	Public Property MengeKZ() As Boolean
		Get
			MengeKZ = mvarMengeKZ
		End Get
		Set(Value As Boolean)
			mvarMengeKZ = Value
		End Set
	End Property
	''' <summary>
	''' VID carries no key, required or foreign-key flag, so 0 is accepted like any other value.
	''' </summary>
	Private mvarVID As Int32
	<IsDBField()>
	Public Property VID() As Int32
		Get
			VID = mvarVID
		End Get
		Set(Value As Int32)
			mvarVID = Value
		End Set
	End Property
End Class
