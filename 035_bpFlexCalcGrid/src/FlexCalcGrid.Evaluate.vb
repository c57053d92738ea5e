Imports System.Globalization
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid

Partial Public Class FlexCalcGrid

    ''' <summary>
    ''' Calculates an Excel formula over the grid's cells ("=" in front is optional) and returns a
    ''' Double, a String or a Boolean. Knows + - * /, the comparisons, cell addresses, ranges
    ''' ("B2:B9"), named ranges and IF, AND, OR, SUM, MIN, ROUND, ABS, LEFT and MID. IF calculates
    ''' only the branch it takes. A division by zero throws DivideByZeroException; an unknown name
    ''' or function, a value that is no number, or a syntax error throw ArgumentException; the
    ''' message is the Excel error code.
    ''' </summary>
    Public Function Evaluate(AExpression As String) As Object
        ' A Nothing formula becomes empty text, which Primary rejects with #NAME?. TrimStart drops
        ' every leading "=", so "==1" is read as "1".
        Dim parser As New FormulaParser(Me, If(AExpression, String.Empty).Trim().TrimStart("="c))
        Dim result As Object = parser.Parse()
        ' A named range or "B2:B9" arrives as a list of cell values. A one-cell list becomes its
        ' value, and a larger one throws #VALUE!.
        If TypeOf result Is List(Of Object) Then result = FormulaParser.Scalar(result)
        ' An empty cell read on its own, such as "=A1" with A1 empty, comes back as 0.0, so
        ' callers never see the Blank marker.
        If result Is FormulaParser.Blank Then Return 0.0
        Return result
    End Function

    ''' <summary>The value a formula reads from a cell: Blank, a Double, a Boolean or a String.</summary>
    Private Function CellValue(ARow As Integer, ACol As Integer) As Object
        ' An address outside the grid reads as an empty cell, not as an error.
        If ARow < 0 OrElse ACol < 0 OrElse ARow >= Rows.Count OrElse ACol >= Cols.Count Then Return FormulaParser.Blank
        ' A cell waiting for its calculation is calculated first; when its formula fails, its
        ' value stays and is read.
        Dim cud As clsCellUserData = TryCast(GetUserData(ARow, ACol), clsCellUserData)
        ' Recalculate clears Dirty before it evaluates. In a reference cycle the cell is therefore
        ' met again as clean, and its stored value is read instead of recursing.
        If cud IsNot Nothing AndAlso cud.Dirty Then
            ' A failing formula in a referenced cell does not fail the formula that reads it. That
            ' formula gets the cell's current value instead.
            Try
                Recalculate(ARow, ACol, cud)
            Catch ex As Exception
            End Try
        End If
        Dim v As Object = GetData(ARow, ACol)
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return FormulaParser.Blank
        If TypeOf v Is Boolean Then Return v
        If TypeOf v Is String Then
            Dim s As String = CStr(v).Trim()
            If s = String.Empty Then Return FormulaParser.Blank
            Dim d As Double
            ' Numeric text counts as a number in the current culture. NumberStyles.Number allows a
            ' sign and group separators but no exponent. With a comma as the decimal sign, " 1,5 "
            ' becomes 1.5.
            If Double.TryParse(s, NumberStyles.Number, CultureInfo.CurrentCulture, d) Then Return d
            Return s
        End If
        ' Integral and decimal values are widened to Double. Char and Date values are left out
        ' here and reach the ToString below, so they are read as text.
        If TypeOf v Is IConvertible AndAlso Not TypeOf v Is Char AndAlso Not TypeOf v Is Date Then
            Return Convert.ToDouble(v, CultureInfo.InvariantCulture)
        End If
        Return v.ToString()
    End Function

    ''' <summary>
    ''' Recursive descent over one formula, calculating while it reads. With AEval False a part is
    ''' only read (the branch IF does not take).
    ''' </summary>
    Private Class FormulaParser
        ''' <summary>The value of an empty cell: "" for text, 0 for numbers.</summary>
        Public Shared ReadOnly Blank As New Object

        Private ReadOnly _grid As FlexCalcGrid
        Private ReadOnly _text As String
        ''' <summary>
        ''' Index of the next unread character. Every reader only moves it forward, so the formula
        ''' is read in a single pass.
        ''' </summary>
        Private _pos As Integer

        Public Sub New(AGrid As FlexCalcGrid, AText As String)
            _grid = AGrid
            _text = AText
        End Sub

        Public Function Parse() As Object
            ' Precedence runs from Comparison through Additive, Term and Unary down to Primary,
            ' each level calling the next tighter one.
            Dim result As Object = Comparison(True)
            SkipBlanks()
            ' Text left over after a complete expression is a syntax error. For example, "1 2"
            ' throws #NAME?.
            If _pos < _text.Length Then Throw New ArgumentException("#NAME?")
            Return result
        End Function

#Region "Grammar"

        Private Function Comparison(AEval As Boolean) As Object
            ' Comparisons are left-associative and can be chained. "1<2=TRUE" first gives TRUE,
            ' and then TRUE=TRUE gives TRUE.
            Dim left As Object = Additive(AEval)
            Do
                ' The two-character operators are listed first because ReadOperator takes the
                ' first match. Otherwise "<=" would be read as "<" followed by a stray "=".
                Dim op As String = ReadOperator("<=", ">=", "<>", "=", "<", ">")
                If op Is Nothing Then Return left
                Dim right As Object = Additive(AEval)
                ' When not evaluating, the right side is still read so that _pos moves past it.
                If AEval Then left = Compare(op, left, right)
            Loop
        End Function

        Private Function Additive(AEval As Boolean) As Object
            Dim left As Object = Term(AEval)
            Do
                Dim op As String = ReadOperator("+", "-")
                If op Is Nothing Then Return left
                Dim right As Object = Term(AEval)
                ' ToNumber reads Blank as 0, a Boolean as 1 or 0, and numeric text as its number.
                ' So "TRUE+1" gives 2, and text like "abc" throws #VALUE!.
                If AEval Then left = If(op = "+", ToNumber(left) + ToNumber(right), ToNumber(left) - ToNumber(right))
            Loop
        End Function

        Private Function Term(AEval As Boolean) As Object
            Dim left As Object = Unary(AEval)
            Do
                Dim op As String = ReadOperator("*", "/")
                If op Is Nothing Then Return left
                Dim right As Object = Unary(AEval)
                If AEval Then
                    If op = "*" Then
                        left = ToNumber(left) * ToNumber(right)
                    Else
                        Dim divisor As Double = ToNumber(right)
                        ' The divisor is checked before dividing, because Double division by zero
                        ' would quietly give an infinity or NaN instead of #DIV/0!.
                        If divisor = 0 Then Throw New DivideByZeroException("#DIV/0!")
                        left = ToNumber(left) / divisor
                    End If
                End If
            Loop
        End Function

        Private Function Unary(AEval As Boolean) As Object
            ' Signs recurse and bind tighter than * and /. "--2" gives 2, and "2--3" reads as 2
            ' minus -3, giving 5.
            Dim op As String = ReadOperator("-", "+")
            If op Is Nothing Then Return Primary(AEval)
            Dim value As Object = Unary(AEval)
            If Not AEval Then Return Nothing
            Return If(op = "-", -ToNumber(value), ToNumber(value))
        End Function

        Private Function Primary(AEval As Boolean) As Object
            SkipBlanks()
            ' An operand is missing at the end of the text, as in "1+".
            If _pos >= _text.Length Then Throw New ArgumentException("#NAME?")
            Dim ch As Char = _text(_pos)
            If ch = "("c Then
                _pos += 1
                Dim value As Object = Comparison(AEval)
                Expect(")"c)
                Return value
            End If
            If ch = """"c Then Return ReadString()
            ' A leading digit or point starts a number, so ".5" is read as 0.5.
            If Char.IsDigit(ch) OrElse ch = "."c Then Return ReadNumber()
            Dim name As String = ReadName()
            ' A character that can't start a name or value, such as "#", leaves the name empty.
            If name = String.Empty Then Throw New ArgumentException("#NAME?")
            SkipBlanks()
            ' Function names ignore case, and blanks may stand before the "(", so "sum (1)" calls
            ' SUM.
            If _pos < _text.Length AndAlso _text(_pos) = "("c Then Return CallFunction(name.ToUpperInvariant(), AEval)
            ' For "B2:B9", both ends are joined again and passed to GetRange. A malformed end
            ' yields no ranges, and RangeValues then throws #NAME?.
            If _pos < _text.Length AndAlso _text(_pos) = ":"c Then
                _pos += 1
                Dim toName As String = ReadName()
                ' In an untaken IF branch, the range is read past but its cells are not touched.
                If Not AEval Then Return Nothing
                Return RangeValues(_grid.GetRange(name & ":" & toName), name & ":" & toName)
            End If
            If Not AEval Then Return Nothing
            If String.Equals(name, "TRUE", StringComparison.OrdinalIgnoreCase) Then Return True
            If String.Equals(name, "FALSE", StringComparison.OrdinalIgnoreCase) Then Return False
            Dim row, col As Integer
            ' A plain address gives the cell's value directly rather than a list. Any other name
            ' is looked up as a named range, and an unknown one throws #NAME?.
            If _grid.TryParseAddress(name, row, col) Then Return _grid.CellValue(row, col)
            Return RangeValues(_grid.GetRange(name), name)
        End Function

        Private Function CallFunction(AName As String, AEval As Boolean) As Object
            Expect("("c)
            ' IF is dispatched before any argument is read, so that it alone decides which of its
            ' arguments get evaluated.
            If AName = "IF" Then Return CallIf(AEval)
            Dim args As New List(Of Object)
            SkipBlanks()
            ' An empty argument list is allowed. SUM() and MIN() give 0, while AND() and OR()
            ' throw #VALUE!.
            If _pos < _text.Length AndAlso _text(_pos) = ")"c Then
                _pos += 1
            Else
                Do
                    ' Each argument is a full expression and can be a scalar or a range list.
                    args.Add(Comparison(AEval))
                    SkipBlanks()
                    If _pos < _text.Length AndAlso _text(_pos) = ","c Then
                        _pos += 1
                    Else
                        Expect(")"c)
                        Exit Do
                    End If
                Loop
            End If
            ' Arguments are read even when not evaluating, so the text is consumed up to ")". An
            ' unknown function name inside an untaken IF branch therefore raises no error.
            If Not AEval Then Return Nothing

            Select Case AName
                Case "SUM"
                    ' Range cells count only if they hold numbers. A direct text argument is
                    ' converted, so SUM("3") gives 3, but SUM("abc") throws #VALUE!.
                    Return Numbers(args).Sum()
                Case "MIN"
                    Dim values = Numbers(args)
                    ' With no numbers at all, MIN gives 0 rather than failing.
                    Return If(values.Count = 0, 0.0, values.Min())
                Case "AND"
                    ' Ranges add only their number and Boolean cells here. Direct arguments go
                    ' through ToLogical, so text other than TRUE or FALSE must be numeric.
                    Return Logicals(args).All(Function(b) b)
                Case "OR"
                    Return Logicals(args).Any(Function(b) b)
                Case "ABS"
                    NeedArgs(args, 1, 1)
                    Return Math.Abs(ToNumber(args(0)))
                Case "ROUND"
                    NeedArgs(args, 2, 2)
                    ' Digits are truncated toward zero. ROUND(1234.5,-2.7) uses -2 digits:
                    ' 1234.5/100 = 12.345 rounds to 12, giving 1200.
                    Return RoundAwayFromZero(ToNumber(args(0)), CInt(Math.Truncate(ToNumber(args(1)))))
                Case "LEFT"
                    NeedArgs(args, 1, 2)
                    Dim s As String = ToText(args(0))
                    ' The count defaults to 1 and is capped at the text's length, so LEFT("abc",5)
                    ' gives "abc".
                    Dim n As Integer = If(args.Count > 1, CInt(Math.Truncate(ToNumber(args(1)))), 1)
                    If n < 0 Then Throw New ArgumentException("#VALUE!")
                    Return s.Substring(0, Math.Min(n, s.Length))
                Case "MID"
                    NeedArgs(args, 3, 3)
                    Dim s As String = ToText(args(0))
                    Dim start As Integer = CInt(Math.Truncate(ToNumber(args(1))))
                    Dim n As Integer = CInt(Math.Truncate(ToNumber(args(2))))
                    If start < 1 OrElse n < 0 Then Throw New ArgumentException("#VALUE!")
                    If start > s.Length Then Return String.Empty
                    ' Start counts from 1. MID("abcdef",2,3) takes Substring(1, Min(3, 5)), giving
                    ' "bcd".
                    Return s.Substring(start - 1, Math.Min(n, s.Length - start + 1))
                Case Else
                    Throw New ArgumentException("#NAME?")
            End Select
        End Function

        ''' <summary>IF(condition, then[, else]); only the branch taken is calculated.</summary>
        Private Function CallIf(AEval As Boolean) As Object
            ' The condition is always read. When not evaluating, it is Nothing and bTake stays
            ' False.
            Dim condition As Object = Comparison(AEval)
            ' A one-cell range is accepted as the condition. Text "TRUE" or "FALSE" in any case,
            ' or a nonzero number, decides the branch.
            Dim bTake As Boolean = AEval AndAlso ToLogical(Scalar(condition))
            Expect(","c)
            Dim thenValue As Object = Comparison(AEval AndAlso bTake)
            ' Without an else part the result is False. For example, IF(0,1) gives False.
            Dim elseValue As Object = False
            SkipBlanks()
            If _pos < _text.Length AndAlso _text(_pos) = ","c Then
                _pos += 1
                elseValue = Comparison(AEval AndAlso Not bTake)
            End If
            Expect(")"c)
            If Not AEval Then Return Nothing
            ' The untaken branch was only read, and its Nothing is never returned.
            Return If(bTake, thenValue, elseValue)
        End Function

#End Region

#Region "Values"

        ''' <summary>The values of the cells of some ranges; #NAME? when there are none.</summary>
        Private Function RangeValues(ARanges As CellRange(), AName As String) As List(Of Object)
            ' An unknown name or a malformed range gives no ranges at all.
            If ARanges.Length = 0 Then Throw New ArgumentException("#NAME?")
            Dim values As New List(Of Object)
            For Each rng As CellRange In ARanges
                ' Cells are collected row by row, so "A1:B2" gives A1, B1, A2, B2. Each cell goes
                ' through CellValue, so dirty cells are calculated first.
                For r As Integer = rng.TopRow To rng.BottomRow
                    For c As Integer = rng.LeftCol To rng.RightCol
                        values.Add(_grid.CellValue(r, c))
                    Next
                Next
            Next
            Return values
        End Function

        ''' <summary>A range of one cell stands for its value; a larger one can't.</summary>
        Public Shared Function Scalar(AValue As Object) As Object
            Dim list As List(Of Object) = TryCast(AValue, List(Of Object))
            If list Is Nothing Then Return AValue
            ' A multi-cell range used as one value, as in "A1:A3+1", throws #VALUE!.
            If list.Count <> 1 Then Throw New ArgumentException("#VALUE!")
            Return list(0)
        End Function

        ''' <summary>The numbers among the arguments; empty cells and texts in them don't count.</summary>
        Private Shared Function Numbers(AArgs As List(Of Object)) As List(Of Double)
            Dim result As New List(Of Double)
            For Each arg As Object In AArgs
                Dim list As List(Of Object) = TryCast(arg, List(Of Object))
                If list Is Nothing Then
                    ' An empty cell passed directly, as in SUM(A1), is skipped rather than counted
                    ' as 0.
                    If arg Is Blank Then Continue For
                    result.Add(ToNumber(arg))
                Else
                    For Each v As Object In list
                        ' Text and Boolean cells inside ranges are ignored. Numeric text was
                        ' already turned into a Double by CellValue.
                        If TypeOf v Is Double Then result.Add(CDbl(v))
                    Next
                End If
            Next
            Return result
        End Function

        Private Shared Function Logicals(AArgs As List(Of Object)) As List(Of Boolean)
            Dim result As New List(Of Boolean)
            For Each arg As Object In AArgs
                Dim list As List(Of Object) = TryCast(arg, List(Of Object))
                If list Is Nothing Then
                    ' A directly passed empty cell ends up as 0 in ToNumber, and so counts as
                    ' False.
                    result.Add(ToLogical(arg))
                Else
                    For Each v As Object In list
                        If TypeOf v Is Double OrElse TypeOf v Is Boolean Then result.Add(ToLogical(v))
                    Next
                End If
            Next
            ' AND and OR with nothing logical to look at, such as a range of text only, throw
            ' #VALUE!.
            If result.Count = 0 Then Throw New ArgumentException("#VALUE!")
            Return result
        End Function

        Private Shared Function ToNumber(AValue As Object) As Double
            AValue = Scalar(AValue)
            If AValue Is Blank Then Return 0
            If TypeOf AValue Is Double Then Return CDbl(AValue)
            If TypeOf AValue Is Boolean Then Return If(CBool(AValue), 1, 0)
            Dim d As Double
            ' Text here is parsed with NumberStyles.Float, which allows an exponent but no group
            ' separators. So the text "1e3" gives 1000.
            If Double.TryParse(CStr(AValue), NumberStyles.Float, CultureInfo.CurrentCulture, d) Then Return d
            Throw New ArgumentException("#VALUE!")
        End Function

        Private Shared Function ToLogical(AValue As Object) As Boolean
            AValue = Scalar(AValue)
            If TypeOf AValue Is Boolean Then Return CBool(AValue)
            If TypeOf AValue Is String Then
                If String.Equals(CStr(AValue), "TRUE", StringComparison.OrdinalIgnoreCase) Then Return True
                If String.Equals(CStr(AValue), "FALSE", StringComparison.OrdinalIgnoreCase) Then Return False
            End If
            ' Numeric text such as "2" counts as True. Other text throws #VALUE! through ToNumber.
            Return ToNumber(AValue) <> 0
        End Function

        Private Shared Function ToText(AValue As Object) As String
            AValue = Scalar(AValue)
            If AValue Is Blank Then Return String.Empty
            If TypeOf AValue Is Boolean Then Return If(CBool(AValue), "TRUE", "FALSE")
            ' Numbers become text in the current culture. With a comma as the decimal sign, 1.5
            ' becomes "1,5".
            If TypeOf AValue Is Double Then Return CDbl(AValue).ToString(CultureInfo.CurrentCulture)
            Return CStr(AValue)
        End Function

        ''' <summary>Excel's order: an empty cell is "" to a text and 0 to a number; numbers come
        ''' before texts, texts before logical values; texts compare without case.</summary>
        Private Shared Function Compare(AOperator As String, ALeft As Object, ARight As Object) As Boolean
            ALeft = Scalar(ALeft)
            ARight = Scalar(ARight)
            ' An empty cell takes the type of the other side. So A1="" is True for an empty A1,
            ' and two empty cells compare as 0 = 0.
            If ALeft Is Blank Then ALeft = BlankAs(ARight)
            If ARight Is Blank Then ARight = BlankAs(ALeft)
            Dim n As Integer
            ' Values of different kinds compare by rank alone: numbers 0, text 1, Booleans 2. So
            ' 5<"a" and "z"<FALSE are both True.
            Dim rankLeft As Integer = Rank(ALeft), rankRight As Integer = Rank(ARight)
            If rankLeft <> rankRight Then
                n = rankLeft.CompareTo(rankRight)
            ElseIf TypeOf ALeft Is String Then
                ' The ordinal comparison ignores case but not culture, so text orders by character
                ' code after upper-casing.
                n = String.Compare(CStr(ALeft), CStr(ARight), StringComparison.OrdinalIgnoreCase)
            Else
                n = ToNumber(ALeft).CompareTo(ToNumber(ARight))
            End If
            Select Case AOperator
                Case "=" : Return n = 0
                Case "<>" : Return n <> 0
                Case "<" : Return n < 0
                Case ">" : Return n > 0
                Case "<=" : Return n <= 0
                ' The only operator left here is ">=".
                Case Else : Return n >= 0
            End Select
        End Function

        Private Shared Function BlankAs(AOther As Object) As Object
            If TypeOf AOther Is String Then Return String.Empty
            If TypeOf AOther Is Boolean Then Return False
            Return 0.0
        End Function

        Private Shared Function Rank(AValue As Object) As Integer
            If TypeOf AValue Is String Then Return 1
            If TypeOf AValue Is Boolean Then Return 2
            Return 0
        End Function

        Private Shared Function RoundAwayFromZero(AValue As Double, ADigits As Integer) As Double
            ' Math.Round accepts at most 15 digits, so a larger count is capped there.
            If ADigits >= 0 Then Return Math.Round(AValue, Math.Min(ADigits, 15), MidpointRounding.AwayFromZero)
            ' Negative digits round to tens, hundreds and so on. ROUND(1250,-2): 1250/100 = 12.5
            ' rounds away from zero to 13, giving 1300.
            Dim factor As Double = Math.Pow(10, -ADigits)
            Return Math.Round(AValue / factor, MidpointRounding.AwayFromZero) * factor
        End Function

        Private Shared Sub NeedArgs(AArgs As List(Of Object), AMin As Integer, AMax As Integer)
            If AArgs.Count < AMin OrElse AArgs.Count > AMax Then Throw New ArgumentException("#VALUE!")
        End Sub

#End Region

#Region "Reading"

        Private Sub SkipBlanks()
            Do While _pos < _text.Length AndAlso Char.IsWhiteSpace(_text(_pos))
                _pos += 1
            Loop
        End Sub

        Private Sub Expect(ACh As Char)
            SkipBlanks()
            ' A missing bracket or comma, as in "SUM(1", throws #NAME?.
            If _pos >= _text.Length OrElse _text(_pos) <> ACh Then Throw New ArgumentException("#NAME?")
            _pos += 1
        End Sub

        ''' <summary>The first of the operators that stands next, read; Nothing when none does.</summary>
        Private Function ReadOperator(ParamArray AOperators As String()) As String
            SkipBlanks()
            For Each op As String In AOperators
                ' Only the characters still left are compared, so near the end of the text a
                ' longer operator can't match.
                If String.CompareOrdinal(_text, _pos, op, 0, op.Length) = 0 Then
                    _pos += op.Length
                    Return op
                End If
            Next
            Return Nothing
        End Function

        Private Function ReadString() As String
            Dim sb As New System.Text.StringBuilder
            ' Skips the opening quote, which Primary has already seen.
            _pos += 1
            Do
                ' A string with no closing quote throws #NAME?.
                If _pos >= _text.Length Then Throw New ArgumentException("#NAME?")
                Dim ch As Char = _text(_pos)
                _pos += 1
                If ch = """"c Then
                    ' A doubled quote stands for one quote, so "a""b" gives a"b.
                    If _pos < _text.Length AndAlso _text(_pos) = """"c Then
                        sb.Append(""""c)
                        _pos += 1
                    Else
                        Return sb.ToString()
                    End If
                Else
                    sb.Append(ch)
                End If
            Loop
        End Function

        ''' <summary>A number as Excel writes it in a formula (the point is the decimal sign).</summary>
        Private Function ReadNumber() As Double
            Dim start As Integer = _pos
            ' Points are read without counting them, so "1.2.3" is taken whole and then fails to
            ' parse with #NAME?.
            Do While _pos < _text.Length AndAlso (Char.IsDigit(_text(_pos)) OrElse _text(_pos) = "."c)
                _pos += 1
            Loop
            If _pos < _text.Length AndAlso (_text(_pos) = "E"c OrElse _text(_pos) = "e"c) Then
                _pos += 1
                ' The exponent may carry a sign, so "1.5E+3" gives 1500. An exponent without
                ' digits, such as "1e", fails the parse below.
                If _pos < _text.Length AndAlso (_text(_pos) = "+"c OrElse _text(_pos) = "-"c) Then _pos += 1
                Do While _pos < _text.Length AndAlso Char.IsDigit(_text(_pos))
                    _pos += 1
                Loop
            End If
            Dim d As Double
            If Not Double.TryParse(_text.Substring(start, _pos - start), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Throw New ArgumentException("#NAME?")
            Return d
        End Function

        ''' <summary>A function name, cell address or range name: letters, digits, "_", ".", "$".</summary>
        Private Function ReadName() As String
            SkipBlanks()
            Dim start As Integer = _pos
            ' "$" and "." belong to a name, so "$B$2" is read whole. ":" does not, so a range
            ' stops after its first end. Primary reads numbers first, so a name never starts with
            ' a digit.
            Do While _pos < _text.Length AndAlso (Char.IsLetterOrDigit(_text(_pos)) OrElse _text(_pos) = "_"c OrElse _text(_pos) = "."c OrElse _text(_pos) = "$"c)
                _pos += 1
            Loop
            Return _text.Substring(start, _pos - start)
        End Function

#End Region

    End Class

End Class
