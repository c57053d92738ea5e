Imports System.Drawing


	''' <summary>
	''' eine Farbe (Rot, Grün, Blau, Gelb, Orange) als Bitmap
	''' </summary>
	Public Class ColorBitmap

		''' <summary>
		''' Rot
		''' </summary>
		Private Shared _Red As Bitmap
		''' <summary>
		''' Rot
		''' </summary>
		Public Shared ReadOnly Property Red() As Bitmap
			Get
				Return _Red
			End Get
		End Property

		''' <summary>
		''' Grün
		''' </summary>
		Private Shared _Green As Bitmap
		''' <summary>
		''' Grün
		''' </summary>
		Public Shared ReadOnly Property Green() As Bitmap
			Get
				Return _Green
			End Get
		End Property

		''' <summary>
		''' Blau
		''' </summary>
		Private Shared _Blue As Bitmap
		''' <summary>
		''' Blau
		''' </summary>
		Public Shared ReadOnly Property Blue() As Bitmap
			Get
				Return _Blue
			End Get
		End Property

		''' <summary>
		''' Gelb
		''' </summary>
		Private Shared _Yellow As Bitmap
		''' <summary>
		''' Gelb
		''' </summary>
		Public Shared ReadOnly Property Yellow() As Bitmap
			Get
				Return _Yellow
			End Get
		End Property

		''' <summary>
		''' Orange
		''' </summary>
		Private Shared _Orange As Bitmap
		''' <summary>
		''' Orange
		''' </summary>
		Public Shared ReadOnly Property Orange() As Bitmap
			Get
				Return _Orange
			End Get
		End Property

		''' <summary>
		''' Statischer Konstruktor: erzeugt die benötigten Farben (einmal)
		''' </summary>
		Shared Sub New()
			' This runs once per AppDomain. Every caller gets these same Bitmap instances, so a
			' caller that disposes or draws on one changes it for everyone.
			_Red = CreateColorFilledBitmap(Color.Red)
			_Green = CreateColorFilledBitmap(Color.Green)
			_Blue = CreateColorFilledBitmap(Color.Blue)
			_Yellow = CreateColorFilledBitmap(Color.Yellow)
			_Orange = CreateColorFilledBitmap(Color.Orange)
		End Sub

		''' <summary>
		''' erzeugt ein Bitmap der angegebenen Farbe
		''' </summary>
		''' <param name="color">benötigte Farbe</param>
		''' <returns>Bitmap der gewünschten Farbe</returns>
		Private Shared Function CreateColorFilledBitmap(color As Color) As Bitmap
			' Pixels outside the 3..12 range are never set and stay transparent, so the icon is a
			' 10x10 square with a 3-pixel clear border on each side.
			Dim bmp As New Bitmap(16, 16)
			For y As Integer = 3 To 12
				For x As Integer = 3 To 12
					bmp.SetPixel(x, y, color)
				Next
			Next
			Return bmp
		End Function

	End Class
