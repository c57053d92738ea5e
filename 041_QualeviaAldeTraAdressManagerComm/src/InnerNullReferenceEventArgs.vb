''' <summary>
''' Carries only the name of the affected property. The name cannot be changed after
''' construction.
''' </summary>
Public Class InnerNullReferenceEventArgs
	Inherits EventArgs

	Private ReadOnly _PropertyName As String
	''' <summary>
	''' Gets the PropertyName property.
	''' </summary>
	Public ReadOnly Property PropertyName As String
		Get
			Return _PropertyName
		End Get
	End Property

	''' <summary>
	''' Initializes a new instance with the name of the affected property.
	''' </summary>
	Public Sub New(PropertyName As String)
		_PropertyName = PropertyName
	End Sub
End Class
