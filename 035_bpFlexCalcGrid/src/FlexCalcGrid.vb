Imports System.ComponentModel
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid

''' <summary>
''' A configurable grid that calculates: a cell can carry a formula, written as in Excel
''' ("=ROUND(B2*C2,2)"), whose result is the cell's value. An Excel workbook (XLBook) stands behind
''' the grid: its first sheet mirrors the grid cell for cell, its named ranges name grid cells, and
''' the grid is saved to and loaded from Excel files through it.
''' </summary>
''' <remarks>
''' Addresses count from the grid's first cell (A1 is row 0, column 0), so the sheet and the grid
''' line up. With AutoCoordinates they count from the first scrollable cell, and a sheet loaded
''' into the grid gets the coordinates in the fixed row and column.
''' </remarks>
Partial Public Class FlexCalcGrid
    Inherits Qualevia.AldeTra.Allgemein.SolteVik.SolteVik

    Private _XLBook As New C1XLBook

#Region "Properties"

    <Browsable(False)>
    Public ReadOnly Property XLBook As C1XLBook
        Get
            Return _XLBook
        End Get
    End Property

    ''' <summary>An object whose readable properties are saved with the grid, one named cell each.</summary>
    <Browsable(False)>
    Public Property DataContext As Object

    ''' <summary>The fixed row and column stand outside the sheet and show its coordinates (A, B, ... and 1, 2, ...).</summary>
    Public Property AutoCoordinates As Boolean

    ''' <summary>The cell's formula with its leading "=", or "". Setting one keeps the cell's value.</summary>
    <Browsable(False)>
    Public Property Formula(ARow As Integer, ACol As Integer) As String
        Get
            Dim cud As clsCellUserData = TryCast(GetUserData(ARow, ACol), clsCellUserData)
            Return If(cud Is Nothing, String.Empty, cud.Formula)
        End Get
        Set(value As String)
            CellUserData(ARow, ACol).Formula = If(value, String.Empty)
        End Set
    End Property

    ''' <summary>The cell may not be edited; saved as the cell's lock in Excel.</summary>
    <Browsable(False)>
    Public Property CellLocked(ARow As Integer, ACol As Integer) As Boolean
        Get
            Dim cud As clsCellUserData = TryCast(GetUserData(ARow, ACol), clsCellUserData)
            Return cud IsNot Nothing AndAlso cud.Locked
        End Get
        Set(value As Boolean)
            CellUserData(ARow, ACol).Locked = value
        End Set
    End Property

#End Region

#Region "Addresses and ranges"

    ''' <summary>The Excel address of a cell, e.g. "C5".</summary>
    Public Function GetAddress(ARow As Integer, ACol As Integer) As String
        Return ColumnName(ACol - ColOrigin) & CStr(ARow - RowOrigin + 1)
    End Function

    ''' <summary>The address of a range: its cell, or "first:last".</summary>
    Public Function GetAddress(ARange As CellRange) As String
        Dim sFirst As String = GetAddress(ARange.TopRow, ARange.LeftCol)
        If ARange.TopRow = ARange.BottomRow AndAlso ARange.LeftCol = ARange.RightCol Then Return sFirst
        Return sFirst & ":" & GetAddress(ARange.BottomRow, ARange.RightCol)
    End Function

    ''' <summary>The grid ranges of a named range, or of an address such as "B2" or "B2:D4";
    ''' an empty array when the name is unknown.</summary>
    Public Function GetRange(AAddress As String) As CellRange()
        Dim result As New List(Of CellRange)
        Dim rng As XLNamedRange = _XLBook.NamedRanges(AAddress)
        If rng IsNot Nothing Then
            For Each xlr As XLCellRange In rng.CellRanges
                result.Add(GetCellRange(xlr.RowFrom + RowOrigin, xlr.ColumnFrom + ColOrigin, xlr.RowTo + RowOrigin, xlr.ColumnTo + ColOrigin))
            Next
        Else
            Dim parts() As String = AAddress.Split(":"c)
            Dim r1, c1, r2, c2 As Integer
            If parts.Length <= 2 AndAlso TryParseAddress(parts(0), r1, c1) AndAlso TryParseAddress(parts(parts.Length - 1), r2, c2) Then
                result.Add(GetCellRange(r1, c1, r2, c2))
            End If
        End If
        Return result.ToArray()
    End Function

    ''' <summary>The first named range that holds the cell at the one-based sheet position, or Nothing.</summary>
    Public Function GetNamedRange(ARow As Integer, ACol As Integer) As XLNamedRange
        For Each rng As XLNamedRange In _XLBook.NamedRanges
            For Each xlr As XLCellRange In rng.CellRanges
                If ARow - 1 >= xlr.RowFrom AndAlso ARow - 1 <= xlr.RowTo AndAlso ACol - 1 >= xlr.ColumnFrom AndAlso ACol - 1 <= xlr.ColumnTo Then
                    Return rng
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>Grid row of sheet row 0.</summary>
    Private ReadOnly Property RowOrigin As Integer
        Get
            Return If(AutoCoordinates, Rows.Fixed, 0)
        End Get
    End Property

    ''' <summary>Grid column of sheet column 0.</summary>
    Private ReadOnly Property ColOrigin As Integer
        Get
            Return If(AutoCoordinates, Cols.Fixed, 0)
        End Get
    End Property

    ''' <summary>"A" for 0, "Z" for 25, "AA" for 26.</summary>
    Private Shared Function ColumnName(ACol As Integer) As String
        Dim sName As String = String.Empty
        Dim n As Integer = ACol + 1
        Do While n > 0
            sName = ChrW(AscW("A"c) + (n - 1) Mod 26) & sName
            n = (n - 1) \ 26
        Loop
        Return sName
    End Function

    ''' <summary>The grid cell of an address such as "C5" or "$C$5".</summary>
    Private Function TryParseAddress(AAddress As String, ByRef ARow As Integer, ByRef ACol As Integer) As Boolean
        Dim m = System.Text.RegularExpressions.Regex.Match(AAddress.Trim(), "^\$?([A-Za-z]{1,3})\$?([0-9]+)$")
        If Not m.Success Then Return False
        Dim nCol As Integer = 0
        For Each ch As Char In m.Groups(1).Value.ToUpperInvariant()
            nCol = nCol * 26 + (AscW(ch) - AscW("A"c) + 1)
        Next
        ACol = nCol - 1 + ColOrigin
        ARow = CInt(m.Groups(2).Value) - 1 + RowOrigin
        Return True
    End Function

#End Region

#Region "Excel files"

    ''' <summary>
    ''' Writes the grid with its formulas, styles, locks and named ranges to an Excel file
    ''' (FileFormat 0 .xls, 2 .xlsx, 5 CSV); ALockSheet protects the sheet. A formula that the grid
    ''' can't calculate goes as the cell's value, as the grid shows it.
    ''' </summary>
    Public Sub SaveToExcel(AFileName As String, AFormat As FileFormat, ALockSheet As Boolean)
        Dim writer As New FlexSheetReadWrite(Me)
        writer.SaveToBook(_XLBook, Not AutoCoordinates, ALockSheet)
        Dim sheet As XLSheet = _XLBook.Sheets(0)
        For r As Integer = RowOrigin To Rows.Count - 1
            For c As Integer = ColOrigin To Cols.Count - 1
                Dim sFormula As String = Formula(r, c)
                If sFormula <> String.Empty AndAlso Calculates(sFormula) Then sheet(r - RowOrigin, c - ColOrigin).Formula = sFormula.TrimStart("="c)
            Next
        Next
        _XLBook.Save(AFileName, AFormat)
    End Sub

    ''' <summary>
    ''' Replaces the grid's content by the first sheet of an Excel or CSV file; its formulas become
    ''' the cells' formulas and are calculated.
    ''' </summary>
    Public Sub LoadFromExcel(AFileName As String)
        _XLBook.Load(AFileName)

        Dim nFixedRows As Integer = Rows.Fixed
        Dim nFixedCols As Integer = Cols.Fixed
        ' Without coordinates the sheet's first row and column are the grid's first, fixed ones.
        If Not AutoCoordinates Then
            Rows.Fixed = 0
            Cols.Fixed = 0
        End If
        Rows.Count = Rows.Fixed
        Cols.Count = Cols.Fixed
        Dim reader As New FlexSheetReadWrite(Me)
        reader.LoadFromSheet(_XLBook.Sheets(0), AutoCoordinates)
        If Not AutoCoordinates Then
            Rows.Fixed = Math.Min(nFixedRows, Rows.Count)
            Cols.Fixed = Math.Min(nFixedCols, Cols.Count)
        End If

        ' The reader leaves a formula as its text ("=A1+B1") in the cell.
        For r As Integer = 0 To Rows.Count - 1
            For c As Integer = 0 To Cols.Count - 1
                Dim sText As String = TryCast(GetData(r, c), String)
                If sText IsNot Nothing AndAlso sText.StartsWith("=") Then
                    Formula(r, c) = sText
                    CellUserData(r, c).Dirty = True
                End If
            Next
        Next
        RecalculateDirty()
    End Sub

#End Region

#Region "Calculation"

    Private Function Calculates(AFormula As String) As Boolean
        Try
            Evaluate(AFormula)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>After an edit the cells marked dirty (by the grid's owner) are calculated again.</summary>
    Protected Overrides Sub OnAfterEdit(e As RowColEventArgs)
        MyBase.OnAfterEdit(e)
        RecalculateDirty()
    End Sub

    ''' <summary>Calculates every dirty cell; a cell whose formula fails keeps its value.</summary>
    Private Sub RecalculateDirty()
        For r As Integer = 0 To Rows.Count - 1
            For c As Integer = 0 To Cols.Count - 1
                Dim cud As clsCellUserData = TryCast(GetUserData(r, c), clsCellUserData)
                If cud IsNot Nothing AndAlso cud.Dirty Then
                    Try
                        Recalculate(r, c, cud)
                    Catch ex As Exception
                    End Try
                End If
            Next
        Next
    End Sub

    ''' <summary>Calculates one cell's formula into its value; throws what the formula throws.</summary>
    Private Sub Recalculate(ARow As Integer, ACol As Integer, ACellUserData As clsCellUserData)
        ACellUserData.Dirty = False
        If ACellUserData.Formula = String.Empty Then Return
        SetData(ARow, ACol, Evaluate(ACellUserData.Formula))
    End Sub

    ''' <summary>The cell's user data, made when the cell has none.</summary>
    Private Function CellUserData(ARow As Integer, ACol As Integer) As clsCellUserData
        Dim cud As clsCellUserData = TryCast(GetUserData(ARow, ACol), clsCellUserData)
        If cud Is Nothing Then
            cud = New clsCellUserData
            SetUserData(ARow, ACol, cud)
        End If
        Return cud
    End Function

#End Region

End Class
