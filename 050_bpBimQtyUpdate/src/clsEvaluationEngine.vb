' Extends CalcEngine to parse expressions under the current culture, with § and @ allowed in
' identifiers. Parse first removes quoted text, then rewrites the other decimal mark into the
' culture's mark before the base parser runs. GetExternalObject forwards identifiers to the
' OnGetExternalObject delegate and returns Nothing when none is set.
Imports bp_CalcEngine

Public Class clsEvaluationEngine
    Inherits CalcEngine

    Sub New()
        CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        IdentifierChars = "§@"
    End Sub

    Public Delegate Function GetExternalObjectDelegate(ByVal identifier As String) As Object

    Public Function Clone() As clsEvaluationEngine
        ' MemberwiseClone gives a shallow copy, so the clone shares the delegate and culture
        ' objects.
        Clone = DirectCast(MyBase.MemberwiseClone(), clsEvaluationEngine)
    End Function

    Public Overrides Function Parse(ByVal expression As String) As Expression
        Dim s As String = DeleteComments(expression)
        s = ValidateDecSeperator(s)
        Parse = MyBase.Parse(s)
    End Function

    Public Overrides Function GetExternalObject(ByVal identifier As String) As Object
        GetExternalObject = Nothing

        If Not IsNothing(OnGetExternalObject) Then
            GetExternalObject = OnGetExternalObject(identifier)
        End If
    End Function

    Private _OnGetExternalObject As GetExternalObjectDelegate = Nothing
    Public Property OnGetExternalObject As GetExternalObjectDelegate
        Get
            OnGetExternalObject = _OnGetExternalObject
        End Get
        Set(value As GetExternalObjectDelegate)
            _OnGetExternalObject = value
        End Set
    End Property

    Private Function DeleteComments(AExpression As String) As String
        DeleteComments = String.Empty

        Dim bInString As Boolean = False
        ' Each double quote toggles in-string mode; quotes and everything between a pair are
        ' dropped, e.g. 2*3"area"+1 becomes 2*3+1, and an unpaired quote drops the rest.
        For Each ch In AExpression
            If ch = """" Then
                If bInString Then
                    bInString = False
                Else
                    bInString = True
                End If
            Else
                If Not bInString Then
                    DeleteComments = DeleteComments & ch
                End If
            End If
        Next

    End Function

    Private Function ValidateDecSeperator(AExpression As String) As String
        Dim sRet As String = String.Empty

        Dim ch1 As Char
        ' Only the first character of the culture's separator is used; under a comma culture
        ' "1.5+2" becomes "1,5+2", and under a period culture commas become periods.
        Select Case CultureInfo.NumberFormat.NumberDecimalSeparator(0)
            Case ","
                ch1 = "."
            Case "."
                ch1 = ","
        End Select
        ValidateDecSeperator = Replace(AExpression, ch1, CultureInfo.NumberFormat.NumberDecimalSeparator(0))
    End Function

End Class ' clsEvaluationEngine
