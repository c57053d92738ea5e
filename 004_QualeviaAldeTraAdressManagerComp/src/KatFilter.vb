''' <summary>Filter der Kategorienknoten: Adressen mit der Hauptkategorie, bei einer Unterkategorie mit genau diesem Paar</summary>
''' <remarks>Eine Adresse kann unter einer Hauptkategorie mehrere KAT-Zeilen haben, daher SELECT DISTINCT</remarks>
Friend Class KatFilter
	Inherits cFilterBase

	Private _HauptKat As String
	Private _UnterKat As String

	''' <summary>Text des Knotens: die Unterkategorie, sonst die Hauptkategorie</summary>
	Public Overrides ReadOnly Property Name As String
		Get
			If String.IsNullOrEmpty(_UnterKat) Then Return _HauptKat
			Return _UnterKat
		End Get
	End Property

	Public Overrides ReadOnly Property SqlFromExpression As String
		Get
			Return "ADR INNER JOIN KAT ON ADR.ID = KAT.KAT_AdrID"
		End Get
	End Property

	Public Overrides ReadOnly Property SqlWhereExpression As String
		Get
			Dim sql As String = "KAT.KAT_HauptKat='" & _HauptKat.Replace("'", "''") & "'"
			If Not String.IsNullOrEmpty(_UnterKat) Then
				sql &= " AND KAT.KAT_UnterKat='" & _UnterKat.Replace("'", "''") & "'"
			End If
			Return sql
		End Get
	End Property

	Protected Overrides ReadOnly Property SelectDistinct As Boolean
		Get
			Return True
		End Get
	End Property

	Public Sub New(ByVal HauptKat As String)
		Me.New(HauptKat, String.Empty)
	End Sub

	Public Sub New(ByVal HauptKat As String, ByVal UnterKat As String)
		_HauptKat = HauptKat
		_UnterKat = UnterKat
	End Sub
End Class
