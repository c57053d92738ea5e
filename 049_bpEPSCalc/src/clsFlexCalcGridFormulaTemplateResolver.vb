Imports bp_FlexCalcGrid

''' <summary>
''' Finishes the formulas once every row is filled. A template parameter "$F..." leaves a function
''' call in brackets in the formula ("[CheckValuesOfRange;GB_;...]"); it reads the named ranges of
''' the whole grid, so it is resolved here, through clsFormelTemplateResolver.ResolveFunction. Then
''' every formula of the grid is calculated again, now that all the cells it reads are filled.
''' </summary>
Public Class clsFlexCalcGridFormulaTemplateResolver
    Implements IDisposable

    Private _Sender As clsEPSCalc
    Private _TemplateResolver As clsFormelTemplateResolver

    Sub New(ByVal ASender As clsEPSCalc)
        _Sender = ASender
    End Sub

    Public Function Execute(ByVal AFlexCalcGrid As FlexCalcGrid) As Boolean
        _TemplateResolver = New clsFormelTemplateResolver(AFlexCalcGrid, _Sender.EPSCalcParam)

        For lRow As Integer = 0 To AFlexCalcGrid.Rows.Count - 1
            For lCol As Integer = 0 To AFlexCalcGrid.Cols.Count - 1
                Dim sFormula As String = AFlexCalcGrid.Formula(lRow, lCol)
                If Not String.IsNullOrEmpty(sFormula) Then
                    AFlexCalcGrid.Formula(lRow, lCol) = ResolveFunctions(sFormula, lRow, lCol)
                    CType(AFlexCalcGrid.GetUserData(lRow, lCol), clsCellUserData).Dirty = True
                End If
            Next
        Next

        ' A formula that reads a cell still waiting for its calculation has the grid calculate
        ' that cell first. As in FillData, a formula that fails leaves the cell as it is.
        For lRow As Integer = 0 To AFlexCalcGrid.Rows.Count - 1
            For lCol As Integer = 0 To AFlexCalcGrid.Cols.Count - 1
                Dim oCellUserData As clsCellUserData = TryCast(AFlexCalcGrid.GetUserData(lRow, lCol), clsCellUserData)
                If Not IsNothing(oCellUserData) AndAlso oCellUserData.Dirty Then
                    oCellUserData.Dirty = False
                    Try
                        AFlexCalcGrid(lRow, lCol) = AFlexCalcGrid.Evaluate(oCellUserData.Formula)
                    Catch ex As Exception
                    End Try
                End If
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Puts the result of each bracketed function call in its place; a bracketed plain name
    ''' ("[GB_5]") stands for that named range. Empty brackets stay, and the formula fails.
    ''' </summary>
    Private Function ResolveFunctions(ByVal AFormula As String, ByVal lRow As Integer, ByVal lCol As Integer) As String
        Dim nStart As Integer = AFormula.IndexOf("["c)
        Do While nStart > -1
            Dim nEnd As Integer = AFormula.IndexOf("]"c, nStart)
            If nEnd < 0 Then Exit Do
            Dim sCall As String = AFormula.Substring(nStart + 1, nEnd - nStart - 1)
            Dim sResult As String = If(sCall.Contains(";"), _TemplateResolver.ResolveFunction(sCall, lRow, lCol), sCall)
            If sResult = String.Empty Then sResult = "[" & sCall & "]"
            AFormula = AFormula.Substring(0, nStart) & sResult & AFormula.Substring(nEnd + 1)
            nStart = AFormula.IndexOf("["c, nStart + sResult.Length)
        Loop
        Return AFormula
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _TemplateResolver = Nothing
        _Sender = Nothing
    End Sub

End Class
