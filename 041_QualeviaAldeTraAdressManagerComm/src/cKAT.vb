''' <summary>
''' Klasse für die Kategoriebezeichnungen im Adressframe
''' </summary>
Public Class cKAT

	''' <summary>
	''' Kategoriehauptbezeichnung
	''' </summary>
	Private _HauptKategorie As String

	''' <summary>
	''' Kategoriehauptbezeichnung
	''' </summary>
	Public Property HauptKategorie() As String
		Get
			Return _HauptKategorie
		End Get
		Set(value As String)
			_HauptKategorie = value
		End Set
	End Property

	''' <summary>
	''' Kategorieunterbezeichnung
	''' </summary>
	Private _UnterKategorie As String

	''' <summary>
	''' Kategorieunterbezeichnung
	''' </summary>
	Public Property UnterKategorie() As String
		Get
			Return _UnterKategorie
		End Get
		Set(value As String)
			_UnterKategorie = value
		End Set
	End Property

	''' <summary>
	''' Standardkonstruktor
	''' </summary>
	Public Sub New()
	End Sub

	''' <summary>
	''' Konstruktor mit Initialisierung
	''' </summary>
	''' <param name="HauptKategorie">HauptKategorie</param>
	''' <param name="UnterKategorie">UnterKategorie</param>
	Public Sub New(HauptKategorie As String, UnterKategorie As String)
		' This class has no change notification, so values set here and later through the
		' properties go unannounced.
		Me.HauptKategorie = HauptKategorie
		Me.UnterKategorie = UnterKategorie
	End Sub

End Class
