''' <summary>Ereignisdaten mit dem angewendeten Filter</summary>
Public Class FilterEventArgs
	Inherits EventArgs

	Private _AppliedFilter As cFilterBase

	Public ReadOnly Property AppliedFilter As cFilterBase
		Get
			Return _AppliedFilter
		End Get
	End Property

	''' <summary>
	''' Stores the given filter as is, and AppliedFilter returns that same object, which may be
	''' Nothing.
	''' </summary>
	Public Sub New(ByVal AppliedFilter As cFilterBase)
		_AppliedFilter = AppliedFilter
	End Sub
End Class
