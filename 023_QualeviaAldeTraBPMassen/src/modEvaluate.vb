''' <summary>
''' Evaluates an arithmetic, comparison and logic expression held in a string and returns its value
''' as a Double, by rewriting the string step by step until one number is left. EVALUATE swaps
''' commas for dots, compacts the text, replaces named constants with their digits, then replaces
''' every parenthesised group with its value by calling itself. It then reduces functions,
''' factorials, powers, multiply/divide/MOD, plus/minus, comparisons and AND~/OR~ in that order,
''' each stage jumping onward once its operator is gone. TermBlock and TermBlockR cut the operand
''' text on each side of an operator out of the string, and the stage splices the result back
''' between the untouched left and right parts. On failure the function returns 0 and puts "%" in
''' front of the caller's string, which a recursive caller checks and which makes a later call on
''' that string fail at once.
''' </summary>
Public Module modEvaluate
    ''' <summary>
    ''' Number of rows in the symbol table; stored in SymbolLengths(0) so the constant loop knows
    ''' how many rows to try.
    ''' </summary>
    Const NumConst As Short = 3
    ''' <summary>
    ''' Number of function names; index 0 of the function arrays is unused, so
    ''' UBound(FunctionLengths) equals this count.
    ''' </summary>
    Const NumOps As Short = 29
    Const NumLogic As Short = 2
    ''' <summary>
    ''' Character code of the first character, or 0 for an empty string because the result is then
    ''' never assigned; EVALUATE compares it with 37, the code of "%", to spot a string already
    ''' marked as failed.
    ''' </summary>
    Private Function U_Ascii(ByRef INCOMING As String) As Short
        If INCOMING <> "" Then
            U_Ascii = Asc(Left(INCOMING, 1))
        End If
    End Function

    ''' <summary>
    ''' Works on a copy, so the caller's string is untouched; the copy goes through Ersetz with a
    ''' space and an empty string. DoubleSign calls this after padding sign pairs with blanks.
    ''' </summary>
    Private Function U_Compact(ByRef sOld As String) As String
        Dim s As String

        s = sOld
        Ersetz(s, " ", "")
        U_Compact = s
    End Function

    ''' <summary>
    ''' Returns 0 when Num is above 170 or negative, since the result is then never assigned; 170 is
    ''' the largest n whose factorial fits in a Double. Otherwise multiplies 2 through Num, e.g. 5
    ''' gives 2*3*4*5 = 120.
    ''' </summary>
    Private Function U_Factorial(ByRef Num As Short) As Double
        Dim Work As Double, Count As Short

        If ((Num > 170) Or (Num < 0)) Then
            Exit Function
        ElseIf (Num = 0) Or (Num = 1) Then
            U_Factorial = 1
        Else
            Work = 1
            For Count = 2 To Num
                Work = Work * Count
            Next
            U_Factorial = Work
        End If
    End Function

    ''' <summary>
    ''' On a tie i2 is returned, which equals i1.
    ''' </summary>
    Private Function U_MAXINT(ByRef i1 As Short, ByRef i2 As Short) As Short

        If i1 > i2 Then
            U_MAXINT = i1
        Else
            U_MAXINT = i2
        End If
    End Function

    Private Function U_MININT(ByRef i1 As Short, ByRef i2 As Short) As Short

        If i1 < i2 Then
            U_MININT = i1
        Else
            U_MININT = i2
        End If
    End Function


    ''' <summary>
    ''' Work must start at an opening parenthesis. Counts opens and closes from the left and returns
    ''' the position of the close that brings them level, which is also the length of the group;
    ''' e.g. "(1+(2))*3" gives 7. Returns 0 if they never balance.
    ''' </summary>
    Private Function U_PMatch(ByRef Work As String) As Short
        Dim POS As Short
        Dim n2 As Short
        Dim i As Short
        For i = 1 To Len(Work)
            If Mid(Work, i, 1) = "(" Then
                n2 = n2 + 1
            ElseIf Mid(Work, i, 1) = ")" Then
                POS = POS + 1
                If (n2 - POS) = 0 Then
                    U_PMatch = i
                    Exit For
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' EQUATION is ByRef: its commas become dots and, on failure, it gets a leading "%", and both
    ''' changes reach the caller.
    ''' </summary>
    Public Function EVALUATE(ByRef EQUATION As String) As Double
        Dim PosMM As Short
        Dim PosMP As Short
        Dim PosPP As Short
        Dim bRemove As Short
        Dim QPlenRightSide As Short
        Dim dp As Short
        Dim EX As Short
        Dim LastDigOld As Short
        Dim sign1 As Short
        Dim P1 As Short
        Dim bValid As Short
        Dim LastDig As Short
        Dim EndLeftPosition As Short
        Dim x As Short
        Dim PosMinus As Short
        Dim PosPlus As Short
        Dim Num2 As Short
        Dim Num1 As Short
        Dim PosMod As Short
        Dim PosIntDiv As Short
        Dim LenResult As Short
        Dim Work As Double
        Dim sCheck As String
        Dim Temp As Double
        Dim sNumber As String
        Dim sInner As String
        Dim ParenLen As Short
        Dim Result As String
        ' Any runtime error, such as an overflow inside a math call, jumps to the failure path.
        On Error GoTo Das_War_Nix
        ' These tables and scratch values keep their contents between calls, including the
        ' recursive calls made for parenthesised groups, so each stage clears the scratch values
        ' it used before moving on.
        Static functions(NumOps) As String
        Static FunctionLengths(NumOps) As Object
        Static Logics(NumLogic) As String
        Static SymbolsLogic(NumConst, 2) As String
        Static SymbolLengths(NumConst) As Object
        Static FunctionNum As Short
        Static Initialized As Short
        Static LeftParen As Short
        Static T As String
        Static T1 As String
        Static WertChk As String
        Static dRTerm As Double
        Static Wert As Double
        Static dLTerm As Double
        Static sRightSide As String
        Static sLeftSide As String
        Static PosGreater As Short
        Static PosDiv As Short
        Static ZaehlerChar As Short
        Static FacPos As Short
        Static PosMul As Short
        Static PosEqual As Short
        Static PosLess As Short
        Static sDigit As String
        Static sValid As String
        Static sT As String
        Static T2 As String
        Static ConstNum As Short

        ' Val only accepts "." as the decimal separator, so "1,5" becomes "1.5" before any number
        ' is read.
        EQUATION = Replace(EQUATION, ",", ".", , , CompareMethod.Text)
        Result = U_Compact(EQUATION)
        ' Fills the tables on the first call only; -1 is True for this Short flag.
        If Not Initialized Then
            Initialized = -1
            ' Column 1 holds the text to find, column 2 the digits to splice in, and SymbolLengths
            ' the length of the text. Constants are matched before UCase, so the case written here
            ' must match the input exactly.
            SymbolLengths(0) = NumConst
            SymbolsLogic(1, 1) = "PI"
            SymbolsLogic(1, 2) = "3.14159265358979323846"
            SymbolLengths(1) = 2
            SymbolsLogic(2, 1) = "e~"
            SymbolsLogic(2, 2) = "2.71828182845904523536"
            SymbolLengths(2) = 2
            SymbolsLogic(3, 1) = "@TODAY"
            SymbolLengths(3) = 6

            ' Longer names come first because the loop below replaces names in index order:
            ' "ARCSINH" contains "SINH" and "SIN", so the long forms must be consumed before a
            ' short name could match inside them.
            functions(1) = "ARCSINH"
            FunctionLengths(1) = 7
            functions(2) = "ARCCOSH"
            FunctionLengths(2) = 7
            functions(3) = "ARCTANH"
            FunctionLengths(3) = 7
            functions(4) = "ARCSECH"
            FunctionLengths(4) = 7
            functions(5) = "ARCCSCH"
            FunctionLengths(5) = 7
            functions(6) = "ARCCOTH"
            FunctionLengths(6) = 7
            functions(7) = "ARCSIN"
            FunctionLengths(7) = 6
            functions(8) = "ARCCOS"
            FunctionLengths(8) = 6
            functions(9) = "ARCSEC"
            FunctionLengths(9) = 6
            functions(10) = "ARCCSC"
            FunctionLengths(10) = 6
            functions(11) = "ARCCOT"
            FunctionLengths(11) = 6
            functions(12) = "SINH"
            FunctionLengths(12) = 4
            functions(13) = "TANH"
            FunctionLengths(13) = 4
            functions(14) = "SECH"
            FunctionLengths(14) = 4
            functions(15) = "CSCH"
            FunctionLengths(15) = 4
            functions(16) = "COTH"
            FunctionLengths(16) = 4
            functions(17) = "SEC"
            FunctionLengths(17) = 3
            functions(18) = "CSC"
            FunctionLengths(18) = 3
            functions(19) = "COT"
            FunctionLengths(19) = 3
            functions(20) = "SIN"
            FunctionLengths(20) = 3
            functions(21) = "COS"
            FunctionLengths(21) = 3
            functions(22) = "TAN"
            FunctionLengths(22) = 3
            functions(23) = "ATN"
            FunctionLengths(23) = 3
            functions(24) = "LOG"
            FunctionLengths(24) = 3
            functions(25) = "EXP"
            FunctionLengths(25) = 3
            functions(26) = "SQR"
            FunctionLengths(26) = 3
            functions(27) = "CLG"
            FunctionLengths(27) = 3
            functions(28) = "ABS"
            FunctionLengths(28) = 3
            functions(29) = "NOT~"
            FunctionLengths(29) = 4
            Logics(1) = "AND~"
            Logics(2) = "OR~"
        End If

        For ConstNum = 1 To SymbolLengths(0)
            Do
                LeftParen = InStr(Result, SymbolsLogic(ConstNum, 1), vbBinaryCompare)
                ' An odd count of double quotes up to the match means it sits inside a quoted
                ' string, so it is left as text and the search for this symbol stops there.
                If Zaehle(Left(Result, LeftParen), """") Mod 2 Then LeftParen = 0
                If LeftParen = 0 Then Exit Do
                'Left
                T1 = Left(Result, LeftParen - 1)
                'Right
                T = Mid(Result, LeftParen + SymbolLengths(ConstNum))
                'Mid
                WertChk = SymbolsLogic(ConstNum, 2)

                ' The symbol text is cut out and the stored digit string put in its place.
                Result = T1 & WertChk & T
                T1 = ""
                WertChk = ""
                T = ""
            Loop
        Next
        ' Upper-casing after the constants lets function and operator names match in any case and
        ' makes quoted strings compare without regard to case.
        Result = UCase(Result)
        ' Work only starts if opening and closing brackets are equal in number and the string does
        ' not already carry the "%" failure mark; otherwise control falls through to the failure
        ' path.
        If Zaehle(Result, "(") = Zaehle(Result, ")") AndAlso U_Ascii(Result) <> 37 Then
            Do
                ' x is not reset, so each search starts just after the last handled group; nested
                ' groups were already reduced by the recursive call. E.g. "2*(3+4)" finds x = 3,
                ' U_PMatch gives 5, sInner = "3+4", which evaluates to 7 and leaves "2*7".
                x = InStr(1 + x, Result, "(", vbBinaryCompare)
                If x = 0 Then Exit Do
                ParenLen = U_PMatch(Mid(Result, x))
                sInner = Mid(Result, x + 1, ParenLen - 2)
                ' A group that is already a plain number as Str writes it only loses its brackets;
                ' the "+" form covers an explicit plus sign.
                sNumber = LTrim(Str(Val(sInner)))
                If sInner = sNumber Or sInner = "+" & sNumber Then
                    Result = Left(Result, x - 1) & sNumber & Mid(Result, x + ParenLen)
                Else
                    Temp = EVALUATE(sInner)
                    Result = Left(Result, x - 1) & LTrim(Str(Temp)) & Mid(Result, x + ParenLen)
                    ' The recursive call marks sInner with "%" when it fails, since its argument
                    ' is ByRef; the failure is passed upward here.
                    If U_Ascii(sInner) = 37 Then GoTo Das_War_Nix
                End If
            Loop

            ' If the whole string already reads as a number in Str form, every operator stage is
            ' skipped.
            sCheck = LTrim(Str(Val(Result)))

            If Result = sCheck Or Result = "+" & sCheck Then
            Else
                For FunctionNum = 1 To UBound(FunctionLengths)
                    Do
                        LeftParen = InStr(Result, functions(FunctionNum), vbBinaryCompare)
                        If LeftParen = 0 Then Exit Do

                        'Left
                        T1 = Left(Result, LeftParen - 1)

                        ' LeftParen now points at the last character of the name, so TermBlockR
                        ' reads the argument starting right after it and leaves the rest in T.
                        LeftParen = LeftParen + FunctionLengths(FunctionNum) - 1
                        'Right
                        TermBlockR(sValid, EndLeftPosition, LeftParen, bValid, P1, Result, sign1, T1, dLTerm, T, dRTerm,
                                   LastDig, LastDigOld, EX, dp, QPlenRightSide, sDigit)

                        ' Each case applies the function to dRTerm, in radians for the
                        ' trigonometric ones; the inverse, hyperbolic and reciprocal forms are
                        ' built from Log, Exp, Sqrt, Atan, Sin, Cos and Tan.
                        Select Case FunctionNum

                            Case 1
                                Wert = Math.Log(dRTerm +
                                    Math.Sqrt(dRTerm * dRTerm + 1))
                            Case 2
                                Wert = Math.Log(dRTerm +
                                    Math.Sqrt(dRTerm * dRTerm - 1))
                            Case 3
                                Wert = Math.Log((1 + dRTerm) / (1 - dRTerm)) / 2
                            Case 4
                                Wert = Math.Log((Math.Sqrt(-dRTerm * dRTerm + 1) + 1) / dRTerm)
                            Case 5
                                Wert = Math.Log((Math.Sign(dRTerm) * Math.Sqrt(dRTerm * dRTerm + 1) + 1) / dRTerm)
                            Case 6
                                Wert = Math.Log((dRTerm + 1) / (dRTerm - 1)) / 2
                            Case 7
                                Wert = Math.Atan(dRTerm / Math.Sqrt(-dRTerm * dRTerm + 1))
                            Case 8
                                Wert = -Math.Atan(dRTerm / Math.Sqrt(-dRTerm * dRTerm + 1)) + 1.57079637050629
                            Case 9
                                Wert = Math.Atan(dRTerm / Math.Sqrt(dRTerm * dRTerm - 1)) +
                                       (Math.Sign((Math.Sign(dRTerm) - 1))) * 1.57079637050629
                            Case 10
                                Wert = Math.Atan(dRTerm / Math.Sqrt(dRTerm * dRTerm - 1)) +
                                       ((Math.Sign(dRTerm) - 1)) * 1.57079637050629
                            Case 11
                                Wert = Math.Atan(dRTerm) + (2 * Math.Atan(1))
                            Case 12
                                Wert = (Math.Exp(dRTerm) - Math.Exp(-dRTerm)) / 2
                            Case 13
                                Wert = (Math.Exp(dRTerm) - Math.Exp(-dRTerm)) / (Math.Exp(dRTerm) + Math.Exp(-dRTerm))
                            Case 14
                                Wert = 2 / (Math.Exp(dRTerm) + Math.Exp(-dRTerm))
                            Case 15
                                Wert = 2 / (Math.Exp(dRTerm) - Math.Exp(-dRTerm))
                            Case 16
                                Wert = (Math.Exp(dRTerm) + Math.Exp(-dRTerm)) / (Math.Exp(dRTerm) - Math.Exp(-dRTerm))
                            Case 17
                                Wert = 1 / Math.Cos(dRTerm)
                            Case 18
                                Wert = 1 / Math.Sin(dRTerm)
                            Case 19
                                Wert = 1 / Math.Tan(dRTerm)
                            Case 20
                                Wert = Math.Sin(dRTerm)
                            Case 21
                                Wert = Math.Cos(dRTerm)
                            Case 22
                                Wert = Math.Tan(dRTerm)
                            Case 23
                                Wert = Math.Atan(dRTerm)
                            Case 24
                                ' LOG and CLG send zero and negative arguments, and SQR negative
                                ' ones, to the failure path.
                                If dRTerm <= 0 Then
                                    GoTo Das_War_Nix
                                Else
                                    Wert = Math.Log(dRTerm)
                                End If
                            Case 25
                                Wert = Math.Exp((dRTerm))
                            Case 26
                                If dRTerm < 0 Then
                                    GoTo Das_War_Nix
                                Else
                                    Wert = Math.Sqrt(dRTerm)
                                End If
                            Case 27
                                If dRTerm <= 0 Then
                                    GoTo Das_War_Nix
                                Else
                                    Wert = Math.Log(dRTerm) / Math.Log(10)
                                End If
                            Case 28
                                Wert = Math.Abs(dRTerm)
                            Case 29
                                ' NOT~ is a bitwise complement of the argument rounded to a Long,
                                ' so 0 gives -1 and -1 gives 0, the same -1/0 values the
                                ' comparisons produce.
                                Wert = Not CLng(dRTerm)
                        End Select

                        ' Str puts a blank before positive numbers, so every spliced value goes
                        ' through LTrim first.
                        Result = T1 & LTrim(Str(Wert)) & T

                        T1 = ""
                        T2 = ""
                        T = ""

                        dRTerm = 0
                        Wert = 0
                    Loop
                Next

                Do
                    LeftParen = InStr(Result, "!", vbBinaryCompare)
                    If LeftParen = 0 Then Exit Do
                    T = Mid(Result, LeftParen + 1)
                    ' Walks left from the character before "!" over at most four digits. The loop
                    ' ends at the first non-digit or, when the digits reach the start of the
                    ' string, with FacPos one below 1. A digit five places back fails as too long.
                    For FacPos = LeftParen - 1 To U_MAXINT(LeftParen - 5, 1) Step -1

                        If InStr("12434567890", Mid(Result, FacPos, 1), vbBinaryCompare) = 0 Then
                            Exit For
                        End If

                        If FacPos = LeftParen - 5 Then GoTo Das_War_Nix
                    Next
                    ' Val reads the digits after FacPos and stops at "!". E.g. "3+4!": FacPos
                    ' stops at 2 on "+", Work = 4 and T1 = "3+", giving "3+24".
                    Work = Val(Mid(Result, 1 + FacPos))
                    T1 = Left(Result, FacPos)
                    If Work < 0 Or Work > 170 Then
                        GoTo Das_War_Nix
                    End If
                    Result = T1 & LTrim(Str(U_Factorial(CShort(Work)))) & T
                    T1 = ""
                    Work = 0
                    T = ""
                Loop

                ' Sign pairs left by the splices above are collapsed before any operator is
                ' located.
                DoubleSign(bRemove, PosPP, Result, PosMP, PosMM)

                ' Powers are reduced before any other operator and from the left, so "2^3^2"
                ' becomes "8^2" and then 64. The loop only ends when the whole string is the
                ' single result; otherwise it runs until no "^" is left and then jumps to MulDiv.
                Do
                    LeftParen = InStr(Result, "^", vbBinaryCompare)

                    ' A "^" at the very start has no left operand.
                    If LeftParen = 1 Then
                        GoTo Das_War_Nix
                    End If

                    If LeftParen <= 1 Then GoTo MulDiv

                    TermBlock(sValid, EndLeftPosition, LeftParen, bValid, P1, Result, sign1, T1, dLTerm, T, dRTerm,
                              LastDig, LastDigOld, EX, dp, QPlenRightSide, sDigit)

                    WertChk = LTrim(Str(dLTerm ^ dRTerm))
                    Result = T1 & WertChk & T
                Loop Until WertChk = Result

                T1 = ""
                T = ""
                dLTerm = 0
                dRTerm = 0
                WertChk = ""
                GoTo THEEND

MulDiv:
                ' Missing operators are given the string length, so the smallest position picks
                ' the leftmost of *, /, \ and MOD and evaluates them left to right at one
                ' precedence.
                Do
                    LenResult = Len(Result)
                    PosMul = InStr(Result, "*", vbBinaryCompare)
                    If PosMul = 0 Then PosMul = LenResult
                    PosDiv = InStr(Result, "/", vbBinaryCompare)
                    If PosDiv = 0 Then PosDiv = LenResult
                    PosIntDiv = InStr(Result, "\", vbBinaryCompare)
                    If PosIntDiv = 0 Then PosIntDiv = LenResult
                    PosMod = InStr(Result, "MOD", vbBinaryCompare)
                    If PosMod = 0 Then PosMod = LenResult
                    LeftParen = U_MININT(U_MININT(PosMul, PosMod), U_MININT(PosDiv, PosIntDiv))
                    ' A position equal to the length means none of the four was found.
                    If LeftParen = LenResult Then LeftParen = 0
                    If LeftParen = 1 Then
                        GoTo Das_War_Nix
                    End If

                    If LeftParen <= 1 Then GoTo AddSub

                    TermBlock(sValid, EndLeftPosition, LeftParen, bValid, P1, Result, sign1, T1, dLTerm, T, dRTerm,
                              LastDig, LastDigOld, EX, dp, QPlenRightSide, sDigit)

                    If LeftParen = PosMul Then
                        Wert = dLTerm * dRTerm
                    ElseIf LeftParen = PosDiv Then
                        If dRTerm = 0 Then
                            GoTo Das_War_Nix
                        Else
                            Wert = dLTerm / dRTerm
                        End If
                    ElseIf LeftParen = PosIntDiv Then
                        If dRTerm = 0 Then
                            GoTo Das_War_Nix
                        Else
                            ' Integer division rounds both operands to Long first, e.g. 7.6\2
                            ' becomes 8\2 = 4.
                            Wert = CLng(dLTerm) \ CLng(dRTerm)
                        End If
                    ElseIf LeftParen = PosMod Then

                        ' LeftParen pointed at the "M" of MOD. TermBlock has already read the left
                        ' operand; moving two places to the "D" lets TermBlockR reread the right
                        ' operand after the keyword, so "7MOD3" gives 1.
                        LeftParen = LeftParen + 2
                        TermBlockR(sValid, EndLeftPosition, LeftParen, bValid, P1, Result, sign1, T1, dLTerm, T, dRTerm,
                                   LastDig, LastDigOld, EX, dp, QPlenRightSide, sDigit)

                        If dRTerm = 0 Then
                            GoTo Das_War_Nix
                        Else
                            ' Mod on Doubles keeps fractions, e.g. 7.5 Mod 2 gives 1.5.
                            Wert = dLTerm Mod dRTerm
                        End If

                    End If

                    WertChk = LTrim(Str(Wert))
                    Result = T1 & WertChk & T
                Loop Until WertChk = Result

                T1 = ""
                T = ""
                dLTerm = 0
                dRTerm = 0
                WertChk = ""
                Wert = 0
                GoTo THEEND

AddSub:
                Do
                    Num1 = 2
                    Num2 = 1
                    LenResult = Len(Result)

                    ' Finds the first "+" from position 2 that is not an exponent sign, i.e. not
                    ' right after D or E; a "+" at position 1 is never taken as an operator.
                    Do
                        PosPlus = InStr(Num1, Result, "+", vbBinaryCompare)
                        If PosPlus = 0 Then
                            PosPlus = LenResult
                            Exit Do
                        End If

                        sT = Mid(Result, PosPlus - 1, 1)
                        If Not (sT = "D" Or sT = "E") Then Exit Do
                        Num1 = PosPlus + 1
                    Loop

                    Do
                        ' ZaehlerChar counts passes of the minus search; once it exceeds the
                        ' length the stage hands over to Compare.
                        ZaehlerChar = ZaehlerChar + 1
                        If ZaehlerChar = LenResult + 1 Then GoTo Compare

                        PosMinus = InStr(Num2, Result, "-", vbBinaryCompare)

                        ' A leading "-" is the sign of the first number. If Str of its value is as
                        ' long as the string, the whole string is that negative number and the
                        ' work is done; otherwise searching resumes at position 2.
                        If PosMinus = 1 Then
                            If Len(Str(Val(Result))) = LenResult Then GoTo THEEND
                            Num2 = 2 '(neg)
                        ElseIf PosMinus = 0 Then
                            PosMinus = LenResult
                            Exit Do
                        Else
                            sT = Mid(Result, PosMinus - 1, 1)
                            ' A "-" right after a digit is subtraction; after anything else it
                            ' belongs to the following number, so the search moves past it.
                            If sT >= "0" And sT <= "9" Then Exit Do '(incase it's subtraction)
                            Num2 = PosMinus + 1
                        End If
                    Loop

                    ' E.g. "3-2+1": PosPlus = 4 and PosMinus = 2, so the subtraction runs first
                    ' giving "1+1", then "2".
                    LeftParen = U_MININT(PosPlus, PosMinus)
                    If LeftParen = LenResult Then LeftParen = 0
                    If LeftParen = 0 Then GoTo Compare

                    TermBlock(sValid, EndLeftPosition, LeftParen, bValid, P1, Result, sign1, T1, dLTerm, T, dRTerm,
                              LastDig, LastDigOld, EX, dp, QPlenRightSide, sDigit)

                    If LeftParen = PosPlus Then
                        Wert = dLTerm + dRTerm
                    ElseIf LeftParen = PosMinus Then
                        Wert = dLTerm - dRTerm
                    End If
                    ' The counter is cleared after each applied operation so the next search gets
                    ' a fresh limit.
                    ZaehlerChar = 0

                    WertChk = LTrim(Str(Wert))
                    Result = T1 & WertChk & T
                Loop Until WertChk = Result Or Result = "-1=-1"

                T1 = ""
                T = ""
                dLTerm = 0
                dRTerm = 0
                WertChk = ""
                Wert = 0
                sT = ""
                GoTo THEEND

Compare:
                Do
                    LenResult = Len(Result)
                    PosEqual = InStr(Result, "=", vbBinaryCompare)
                    If PosEqual = 0 Then
                        PosEqual = LenResult
                    End If

                    PosGreater = InStr(Result, ">", vbBinaryCompare)
                    If PosGreater = 0 Then
                        PosGreater = LenResult
                    End If
                    PosLess = InStr(Result, "<", vbBinaryCompare)
                    If PosLess = 0 Then
                        PosLess = LenResult
                    End If
                    LeftParen = U_MININT(PosEqual, U_MININT(PosGreater, PosLess))
                    ' No comparison operator left, so the logic stage follows.
                    If LeftParen = LenResult Then GoTo Haupt_und_10
                    If LeftParen = 1 Then GoTo Das_War_Nix
                    If LeftParen <= 1 Then GoTo Haupt_und_10

                    ' A double quote just before the operator marks a quoted comparison: U_QInstrB
                    ' finds the opening quote of the left string, the right string starts two
                    ' characters after the operator, past its own opening quote, and ends at the
                    ' next quote.
                    If Mid(Result, LeftParen - 1, 1) = """" Then 'String Compare
                        EndLeftPosition = U_QInstrB(LeftParen - 2, Result, """")
                        sLeftSide = Mid(Result, EndLeftPosition + 1, LeftParen - EndLeftPosition - 2)
                        T1 = Left(Result, EndLeftPosition - 1)
                        LastDig = InStr(LeftParen + 2, Result, """", vbBinaryCompare)
                        sRightSide = Mid(Result, LeftParen + 2, LastDig - LeftParen - 2)
                        T = Mid(Result, LastDig + 1)
                        If LeftParen = PosEqual Then
                            ' A Boolean stored in a Double becomes -1 for True and 0 for False, so
                            ' e.g. "2<3" becomes "-1".
                            Wert = (sLeftSide = sRightSide)
                        ElseIf LeftParen = PosGreater Then
                            Wert = (sLeftSide > sRightSide)
                        ElseIf LeftParen = PosLess Then
                            Wert = (sLeftSide < sRightSide)
                        End If
                    Else
                        TermBlock(sValid, EndLeftPosition, LeftParen, bValid, P1, Result, sign1, T1, dLTerm, T, dRTerm,
                                  LastDig, LastDigOld, EX, dp, QPlenRightSide, sDigit)
                        If LeftParen = PosEqual Then
                            Wert = (dLTerm = dRTerm)
                        ElseIf LeftParen = PosGreater Then
                            Wert = (dLTerm > dRTerm)
                        ElseIf LeftParen = PosLess Then
                            Wert = (dLTerm < dRTerm)
                        End If
                    End If
                    WertChk = LTrim(Str(Wert))
                    Result = T1 & WertChk & T
                Loop Until WertChk = Result

                T1 = ""
                T = ""
                dLTerm = 0
                dRTerm = 0
                WertChk = ""
                Wert = 0
                GoTo THEEND

Haupt_und_10:
                ' Every AND~ is reduced before any OR~. TermBlock reads the left operand, then
                ' LeftParen moves to the "~" so TermBlockR reads the right operand; both are
                ' rounded to Long and combined bit by bit, e.g. "-1AND~0" gives 0.
                For FunctionNum = 1 To UBound(Logics)
                    Do
                        LeftParen = InStr(Result, Logics(FunctionNum), vbBinaryCompare)
                        If LeftParen = 0 Then Exit Do
                        Select Case FunctionNum
                            Case 1
                                'And
                                TermBlock(sValid, EndLeftPosition, LeftParen, bValid, P1, Result, sign1, T1, dLTerm, T, dRTerm,
                                          LastDig, LastDigOld, EX, dp, QPlenRightSide, sDigit)
                                LeftParen = LeftParen + Len(Logics(FunctionNum)) - 1
                                TermBlockR(sValid, EndLeftPosition, LeftParen, bValid, P1, Result, sign1, T1, dLTerm, T, dRTerm,
                                           LastDig, LastDigOld, EX, dp, QPlenRightSide, sDigit)
                                Wert = CLng(dLTerm) And CLng(dRTerm)
                            Case 2
                                'Or
                                TermBlock(sValid, EndLeftPosition, LeftParen, bValid, P1, Result, sign1, T1, dLTerm, T, dRTerm,
                                          LastDig, LastDigOld, EX, dp, QPlenRightSide, sDigit)
                                LeftParen = LeftParen + Len(Logics(FunctionNum)) - 1
                                TermBlockR(sValid, EndLeftPosition, LeftParen, bValid, P1, Result, sign1, T1, dLTerm, T, dRTerm,
                                           LastDig, LastDigOld, EX, dp, QPlenRightSide, sDigit)
                                Wert = CLng(dLTerm) Or CLng(dRTerm)
                        End Select

                        Result = T1 & LTrim(Str(Wert)) & T
                        T1 = ""
                        T2 = ""
                        T = ""
                    Loop
                Next
            End If

THEEND:
            ' Val returns the leading number of whatever text remains.
            EVALUATE = Val(Result)
            ' The static counter must start at 0 on the next call.
            ZaehlerChar = 0
            Exit Function
        End If

Das_War_Nix:
        EVALUATE = 0
        ' The mark makes any later call on this string fail at once and lets a recursive caller
        ' detect the failure.
        EQUATION = "%" & EQUATION  'No longer an equation - returns a string
        ZaehlerChar = 0
    End Function

    ''' <summary>
    ''' Finds the number that ends just before the operator at POSITION by walking left over digits,
    ''' the dot, signs and one exponent letter, then hands the text after the operator to
    ''' TermBlockR. On return LeftSide holds everything before the left number and dLTerm its value;
    ''' the other arguments are scratch values shared with TermBlockR, which leaves Sign at 0 for
    ''' the next call.
    ''' </summary>
    Private Sub TermBlock(ByRef Valid As String, ByRef BEGIN As Short, ByRef POSITION As Short, ByRef bValid As Short, ByRef P As Short, ByRef INCOMING As String, ByRef Sign As Short, ByRef LeftSide As String, ByRef dLTerm As Double, ByRef RightSide As String, ByRef dRTerm As Double,
    ByRef LastDig As Short, ByRef LastDigOld As Short, ByRef EX As Short, ByRef dp As Short, ByRef QPlenRightSide As Short, ByRef DIGIT As String)

        ' The position of a character in Valid classifies it: 1 to 10 digits, 11 the dot, 12 and
        ' 13 the signs, 14 and 15 the exponent letters.
        Valid = "1234567890.-+DE"
        BEGIN = POSITION

        Do
            bValid = 1
            BEGIN = BEGIN - 1
            P = InStr(Valid, Mid(INCOMING, BEGIN, 1), vbBinaryCompare)
            If P Then
                ' A sign right after a digit or dot is the operator before this term, so the term
                ' starts one place to its right; a sign after anything else belongs to the number.
                ' E.g. in "1E-5^2" the "-" follows "E", so it is kept and "E" is taken next.
                If ((P = 12) Or (P = 13)) And ((Sign = 0) And (BEGIN > 1)) Then
                    If InStr("1234567890.", Mid(INCOMING, BEGIN - 1, 1), vbBinaryCompare) Then
                        bValid = 0
                        BEGIN = BEGIN + 1
                    End If
                    Sign = -1
                ElseIf ((P = 14) Or (P = 15)) Then
                    Sign = 0
                    Valid = "1234567890.-+"
                ElseIf P > 11 Then 'No Spaces between Terms assumed
                    bValid = 0
                    If Sign Then BEGIN = BEGIN + 1 'term begins sign+1
                End If
            Else
                bValid = 0
                BEGIN = BEGIN + 1
            End If
        Loop While ((bValid = 1) And (BEGIN > 1))

        ' E.g. "2*-3+4" with POSITION 2: BEGIN stops at 1, so LeftSide = "" and dLTerm = 2.
        LeftSide = Left(INCOMING, BEGIN - 1)
        dLTerm = Val(Mid(INCOMING, BEGIN, POSITION - BEGIN))
        TermBlockR(Valid, BEGIN, POSITION, bValid, P, INCOMING, Sign, LeftSide, dLTerm, RightSide, dRTerm,
                   LastDig, LastDigOld, EX, dp, QPlenRightSide, DIGIT)

    End Sub

    ''' <summary>
    ''' Reads the number that starts right after POSITION: dRTerm is Val of the rest, and RightSide
    ''' is cut down to whatever follows that number's text. Ends by zeroing its scratch arguments.
    ''' </summary>
    Private Sub TermBlockR(ByRef Valid As String, ByRef BEGIN As Short, ByRef POSITION As Short, ByRef bValid As Short, ByRef P As Short, ByRef INCOMING As String, ByRef Sign As Short, ByRef LeftSide As String, ByRef dLTerm As Double, ByRef RightSide As String, ByRef dRTerm As Double,
    ByRef LastDig As Short, ByRef LastDigOld As Short, ByRef EX As Short, ByRef dp As Short, ByRef QPlenRightSide As Short, ByRef DIGIT As String)

        RightSide = Mid(INCOMING, POSITION + 1)
        dRTerm = Val(RightSide)
        ' If Str writes the value exactly as the text, the whole rest is the number and nothing is
        ' left over.
        If RightSide = LTrim(Str(dRTerm)) Then
            RightSide = ""
        Else
            ' Otherwise scans for where the number text ends: one leading sign only if it agrees
            ' with the sign of dRTerm, digits, one dot, one exponent letter and a sign right after
            ' that letter.
            LastDig = 1
            LastDigOld = 0
            EX = 0
            dp = 0
            QPlenRightSide = Len(RightSide)

            Do While LastDig <= QPlenRightSide
                DIGIT = Mid(RightSide, LastDig, 1)
                If LastDig = 1 Then
                    If InStr("+-", DIGIT, vbBinaryCompare) Then
                        ' E.g. "-3+4": dRTerm = -3, so the "-" is taken; the scan passes "3",
                        ' stops at "+", and RightSide becomes "+4".
                        If ((Math.Sign(dRTerm) = 1) And (DIGIT = "+")) Then
                            LastDig = LastDig + 1
                        ElseIf ((Math.Sign(dRTerm) = -1) And (DIGIT = "-")) Then
                            LastDig = LastDig + 1
                        Else
                            Exit Do
                        End If
                    End If
                End If


                If InStr("1234567890", DIGIT, vbBinaryCompare) Then
                    LastDig = LastDig + 1
                ElseIf (DIGIT = ".") Then
                    If dp = 0 Then LastDig = LastDig + 1
                    dp = 1
                ElseIf InStr("DE", DIGIT, vbBinaryCompare) Then
                    If EX = 0 Then LastDig = LastDig + 1
                    EX = 1
                ElseIf InStr("+-", DIGIT, vbBinaryCompare) <> 0 And InStr("DE", Mid(RightSide, U_MAXINT(1, LastDig - 1), 1),
                           vbBinaryCompare) <> 0 Then
                    LastDig = LastDig + 1
                End If

                ' A pass that does not move LastDig has met a character outside the number, which
                ' ends the scan.
                If LastDig = LastDigOld Then
                    Exit Do
                End If
                LastDigOld = LastDig
            Loop
            RightSide = Mid(RightSide, LastDig)
        End If

        P = 0
        BEGIN = P
        Sign = P
        LastDig = P
        LastDigOld = P
        QPlenRightSide = P
        EX = P
        dp = P
        Valid = ""
        DIGIT = ""

    End Sub

    ''' <summary>
    ''' Rewrites sign pairs in place: "++" and "--" become "+ " and "-+" becomes "- ", keeping the
    ''' length so positions stay valid while searching. Repeats until none are left; Remove records
    ''' a change, and only then is the string passed through U_Compact and Remove cleared. E.g.
    ''' "3--2" becomes "3+ 2" before compacting.
    ''' </summary>
    Private Sub DoubleSign(ByRef Remove As Short, ByRef PP As Short, ByRef INCOMING As String, ByRef MP As Short,
                           ByRef mm As Short)

        Do
            PP = InStr(INCOMING, "++", vbBinaryCompare)
            If PP Then
                Mid(INCOMING, PP, 2) = "+ "
            Else
                MP = InStr(INCOMING, "-+", vbBinaryCompare)
                If MP Then
                    Mid(INCOMING, MP, 2) = "- "
                Else
                    mm = InStr(INCOMING, "--", vbBinaryCompare)
                    If mm Then
                        Mid(INCOMING, mm, 2) = "+ "
                    Else
                        If Remove = 0 Then Exit Do
                        Remove = 0
                        INCOMING = U_Compact(INCOMING)
                        Exit Sub
                    End If
                End If
            End If
            Remove = -1
        Loop

    End Sub

    Private Sub Evaluate_LadeDum()

    End Sub

    ''' <summary>
    ''' Position of the last Search at or before start, searching backward with a binary compare; 0
    ''' if there is none.
    ''' </summary>
    Private Function U_QInstrB(ByRef start As Integer, ByRef source As String, ByRef Search As String) As Short
        U_QInstrB = CShort(InStrRev(source, Search, start, CompareMethod.Binary))
    End Function

    ''' <summary>
    ''' Counts non-overlapping occurrences by moving past each match by its length, so "aaaa" holds
    ''' "aa" twice; an empty search text or DBNull text gives 0.
    ''' </summary>
    Private Function Zaehle(ByRef VarText As Object, ByRef Suchtext As String) As Integer
        ' Gibt zurück wie oft der Inhalt von Suchtext in Text vorkommt
        Dim Text As String, p As Integer, Haeufigkeit As Integer
        Text = ""
        On Error Resume Next
        If Suchtext = "" Then Exit Function

        If Not IsDBNull(VarText) Then Text = VarText

        p = InStr(1, Text, Suchtext)
        Do While p > 0
            Haeufigkeit = Haeufigkeit + 1
            p = InStr((p + Len(Suchtext)), Text, Suchtext)
        Loop
        Zaehle = Haeufigkeit
    End Function

End Module
