''' <summary>
''' What a FlexCalcGrid keeps per cell, as the cell's UserData: the formula, its locked state, the
''' caller's own data and whether the formula must be calculated again.
''' </summary>
Public Class clsCellUserData
    Public Formula As String = String.Empty
    Public Locked As Boolean
    Public Data As Object
    Public Dirty As Boolean
End Class
