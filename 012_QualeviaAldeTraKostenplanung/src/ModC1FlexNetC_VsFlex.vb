' Prints or exports a C1FlexGridClassic by copying it into a temporary ActiveX VSFlexGrid, which
' the COM print and export components take as their input. Both entry points save the C1 grid as
' tab-delimited text, reload that file into a new VSFlex placed off-screen on the given form, and
' then call UebertragePropsC1FlexToVSFlex to copy layout, data types, formats, row state, fonts,
' colours and pictures cell by cell. C1FlexSchnelldruck passes the control to clsSchnelldruck
' together with header, footer and leading text. C1FlexExportieren expands and unhides every data
' row, writes per-column metadata with buildCellDataVSFlex, saves the whole grid to a temp file
' and hands that file name and the list from getSelectedRowsVSFlex to the export object. In both
' paths the VSFlex is removed from the form and disposed, and the COM object is released with
' ReleaseComObject.
Option Strict Off
Option Explicit On

Public Module ModC1FlexNetC_VsFlex

    Public Sub C1FlexSchnelldruck(ByVal parForm As System.Windows.Forms.Form,
                               ByVal C1Flex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic,
                               ByVal parKopfzeile As String, ByVal parRowsToHideSepBySemikolon As String, ByVal parAcrobatFileName As String,
                               Optional ByVal parTextBeforeFlex As String = "",
                               Optional ByVal parFusszeile As String = ""
                               )
        ' When IsDesignNET returns False, errors are skipped and the next line runs; in the design
        ' environment errors are raised so they show up while debugging.
        If IsDesignNET() = False Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        ' myObj starts as Nothing, so the first creation block below always runs.
        Dim myObj As bp_Schnelldruck.clsSchnelldruck = Nothing
        Dim sTempFile = GetTempFileName("")
        ' IncludeFixedCells keeps the header rows and columns in the file, so row and column
        ' indices in the VSFlex match those of the C1 grid and the index-by-index copy in
        ' UebertragePropsC1FlexToVSFlex stays aligned.
        C1.Win.C1FlexGrid.Extensions.SaveGrid(C1Flex, sTempFile, C1.Win.C1FlexGrid.FileFormatEnum.TextTab, C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells, System.Text.Encoding.Default)

        ' The helper grid is 100 by 100 and placed at -200,-200 so it sits on the form without
        ' being visible.
        Dim VSFlex As AxVSFlex7DAO.AxVSFlexGrid = New AxVSFlex7DAO.AxVSFlexGrid()
        parForm.Controls.Add(VSFlex)
        VSFlex.Width = 100
        VSFlex.Height = 100
        VSFlex.Top = -200
        VSFlex.Left = -200
        ' Rows and Cols are set to zero so that LoadGrid builds the grid only from the file
        ' contents.
        VSFlex.Rows = 0
        VSFlex.Cols = 0
        VSFlex.LoadGrid(sTempFile, VSFlex7DAO.SaveLoadSettings.flexFileTabText)
        System.IO.File.Delete(sTempFile)
        ' Selection is not copied (False); the caller's row list decides which rows are hidden for
        ' printing.
        UebertragePropsC1FlexToVSFlex(C1Flex, VSFlex, False, parRowsToHideSepBySemikolon)

        ProgDebugOut("ModC1FlexNetC_VsFlex - C1FlexSchnelldruck - Marke0100")
        If myObj Is Nothing Then
            ProgDebugOut("ModC1FlexNetC_VsFlex - C1FlexSchnelldruck - Marke0200")
            myObj = New bp_Schnelldruck.clsSchnelldruckClass
            ProgDebugOut("ModC1FlexNetC_VsFlex - C1FlexSchnelldruck - Marke0300")
        End If

        ' Assigning sKopfZeile is a probe: if the new object raises an error here, it is released
        ' and a fresh instance is created below.
        Err.Clear()
        On Error Resume Next
        myObj.sKopfZeile = ""
        If Err.Number <> 0 Then
            ProgDebugOut("ModC1FlexNetC_VsFlex - C1FlexSchnelldruck - Marke0400")
            If myObj IsNot Nothing Then
                ProgDebugOut("ModC1FlexNetC_VsFlex - C1FlexSchnelldruck - Marke0500")
                If System.Runtime.InteropServices.Marshal.IsComObject(myObj) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(myObj)
                myObj = Nothing
            End If
        End If
        ProgDebugOut("ModC1FlexNetC_VsFlex - C1FlexSchnelldruck - Marke0700")
        If myObj Is Nothing Then
            ProgDebugOut("ModC1FlexNetC_VsFlex - C1FlexSchnelldruck - Marke0800")
            myObj = New bp_Schnelldruck.clsSchnelldruckClass
        End If

        ' Restores the error mode, because the probe above forced Resume Next even in the design
        ' environment.
        If IsDesignNET() = False Then
            On Error Resume Next
        Else
            On Error GoTo 0
        End If

        ProgDebugOut("ModC1FlexNetC_VsFlex - C1FlexSchnelldruck - Marke0900")
        ' GetOcx hands the underlying ActiveX control to the print object; the VSFlex is then
        ' taken off the form before printing starts.
        myObj.FlexGrid = VSFlex.GetOcx()
        parForm.Controls.Remove(VSFlex)
        myObj.sKopfZeile = parKopfzeile
        myObj.sFusszeile = parFusszeile
        myObj.sTextVorFlex = parTextBeforeFlex
        myObj.bMitDialog = True
        myObj.sAcrobatFileName = parAcrobatFileName

        ' Printing runs with bMitDialog True; the helper grid is disposed only after
        ' StarteSchnelldruck returns.
        myObj.StarteSchnelldruck(True)
        If VSFlex IsNot Nothing Then
            ProgDebugOut("ModC1FlexNetC_VsFlex - C1FlexSchnelldruck - Marke950")
            VSFlex.Dispose()
            VSFlex = Nothing
        End If

        ProgDebugOut("ModC1FlexNetC_VsFlex - C1FlexSchnelldruck - Marke1000")
        ' The COM print object is released explicitly rather than left for garbage collection.
        If myObj IsNot Nothing Then
            If System.Runtime.InteropServices.Marshal.IsComObject(myObj) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(myObj)
            myObj = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Copies display settings from the C1 grid onto a VSFlex that already holds the same cells via
    ''' LoadGrid; rows in the semicolon list are hidden, and selection is copied only when
    ''' parMitSelection is True.
    ''' </summary>
    Public Sub UebertragePropsC1FlexToVSFlex(ByVal parC1Flex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic,
                                              ByVal parVSFlex As AxVSFlex7DAO.AxVSFlexGrid, ByVal parMitSelection As Boolean, ByVal parRowsToHideSepBySemikolon As String)
        Dim myCellRange As C1.Win.C1FlexGrid.CellRange
        Dim j As Integer
        Dim i As Integer
        Dim lWidth As Single

        If IsDesignNET() = False Then
            On Error Resume Next
        End If
        ' Scale factor for widths and heights: a C1 column width of 100 becomes CInt(100 * 14.4) =
        ' 1440 in the VSFlex.
        lWidth = 14.4
        ' Wrapping the list in semicolons makes the Contains test below match whole numbers:
        ' "3;12" becomes ";3;12;", which contains ";12;" but not ";2;", even though "12" contains
        ' "2".
        parRowsToHideSepBySemikolon = ";" & parRowsToHideSepBySemikolon & ";"

        parVSFlex.FixedRows = parC1Flex.FixedRows
        parVSFlex.FixedCols = parC1Flex.FixedCols
        parVSFlex.MergeCells = parC1Flex.MergeCells
        parVSFlex.OutlineBar = parC1Flex.OutlineBar
        parVSFlex.OutlineCol = parC1Flex.OutlineCol
        For i = 0 To parC1Flex.Cols - 1
            parVSFlex.ColKey(i) = parC1Flex.ColKey(i)
            parVSFlex.MergeCol(i) = parC1Flex.MergeCol(i)
            parVSFlex.ColHidden(i) = parC1Flex.ColHidden(i)
            parVSFlex.ColAlignment(i) = parC1Flex.ColAlignment(i)
            parVSFlex.ColWidth(i) = CInt(parC1Flex.ColWidth(i) * lWidth)
            ' Only the first matching Case runs, so a column without a data type (Nothing) becomes
            ' a string column. Decimal columns become currency only for key "EP" or keys starting
            ' with "GP", Double columns become double only for key "MENGE", and types not listed
            ' keep the type set by LoadGrid.
            Select Case parC1Flex.ColDataType(i)
                Case GetType(System.String), Nothing
                    parVSFlex.ColDataType(i) = VSFlex7DAO.DataTypeSettings.flexDTString
                Case GetType(System.Boolean)
                    parVSFlex.ColDataType(i) = VSFlex7DAO.DataTypeSettings.flexDTBoolean
                Case GetType(System.Decimal), Nothing
                    If parC1Flex.ColKey(i) = "EP" Or Left(parC1Flex.ColKey(i), 2) = "GP" Then
                        parVSFlex.ColDataType(i) = VSFlex7DAO.DataTypeSettings.flexDTCurrency
                    End If
                Case GetType(System.Double), Nothing
                    If parC1Flex.ColKey(i) = "MENGE" Then
                        parVSFlex.ColDataType(i) = VSFlex7DAO.DataTypeSettings.flexDTDouble
                    End If
                Case GetType(System.Int16)
                    parVSFlex.ColDataType(i) = VSFlex7DAO.DataTypeSettings.flexDTInteger
                Case GetType(System.Int32)
                    parVSFlex.ColDataType(i) = VSFlex7DAO.DataTypeSettings.flexDTInteger
                Case GetType(System.Int64)
                    parVSFlex.ColDataType(i) = VSFlex7DAO.DataTypeSettings.flexDTInteger
                Case GetType(System.UInt16)
                    parVSFlex.ColDataType(i) = VSFlex7DAO.DataTypeSettings.flexDTInteger
                Case GetType(System.UInt32)
                    parVSFlex.ColDataType(i) = VSFlex7DAO.DataTypeSettings.flexDTInteger
                Case GetType(System.UInt64)
                    parVSFlex.ColDataType(i) = VSFlex7DAO.DataTypeSettings.flexDTInteger
            End Select
            ' Decimal and Double columns get a thousands format by default; a format set on the C1
            ' column replaces it in the next block.
            If parC1Flex.ColDataType(i) Is GetType(System.Decimal) Or parC1Flex.ColDataType(i) Is GetType(System.Double) Then
                parVSFlex.ColFormat(i) = "#,###.##"
            End If
            If parC1Flex.ColFormat(i) <> "" Then
                parVSFlex.ColFormat(i) = parC1Flex.ColFormat(i)
                ' A format starting with "#" forces right alignment, overriding the alignment
                ' copied above.
                If Left(parC1Flex.ColFormat(i), 1) = "#" Then
                    parVSFlex.ColAlignment(i) = VSFlex7DAO.AlignmentSettings.flexAlignRightCenter
                End If
            End If
        Next

        For i = 0 To parC1Flex.Rows - 1
            parVSFlex.RowHidden(i) = parC1Flex.RowHidden(i)
            parVSFlex.RowHeight(i) = CInt(parC1Flex.RowHeight(i) * lWidth)
            parVSFlex.MergeRow(i) = parC1Flex.MergeRow(i)
            parVSFlex.IsSubtotal(i) = parC1Flex.IsSubtotal(i)
            parVSFlex.RowOutlineLevel(i) = CShort(parC1Flex.RowOutlineLevel(i))
            ' Expanded subtotal rows at outline level 0 (IsCollapsed = 0) get double height: a C1
            ' height of 20 gives 576 instead of 288.
            If parVSFlex.IsSubtotal(i) = True Then
                If parVSFlex.RowOutlineLevel(i) = 0 And parVSFlex.IsCollapsed(i) = 0 Then
                    parVSFlex.RowHeight(i) = CInt(2 * parC1Flex.RowHeight(i) * lWidth)
                End If
            End If
            Dim sRowToTest As String = ";" & CStr(i) & ";"
            ' The list can only hide rows; a row hidden in the C1 grid stays hidden even if it is
            ' not in the list.
            If parRowsToHideSepBySemikolon.Contains(sRowToTest) Then
                parVSFlex.RowHidden(i) = True
            End If
            If parMitSelection = True Then
                parVSFlex.IsSelected(i) = parC1Flex.IsSelected(i)
            End If
        Next
        ' Cell-level properties are copied for every cell, fixed cells included, so the cost grows
        ' with rows times columns.
        For i = 0 To parC1Flex.Rows - 1
            For j = 0 To parC1Flex.Cols - 1
                parVSFlex.Cell(VSFlex7DAO.CellPropertySettings.flexcpFontBold, i, j, i, j) = parC1Flex.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpFontBold, i, j, i, j)
                myCellRange = parC1Flex.GetCellRange(i, j)
                If myCellRange.StyleDisplay IsNot Nothing Then
                    If parC1Flex.GetCellRange(i, j).StyleDisplay.Name = "KGLB" Then
                        ' In the design environment, execution halts at cells whose display style
                        ' is named "KGLB".
                        If IsDesignNET() = True Then
                            Stop
                        End If
                    End If
                    If parC1Flex.GetCellRange(i, j).StyleDisplay.Font.Bold = True Then
                    End If
                End If
                Dim myVbColor As Color
                Dim R, G, B As Integer
                Dim myNewRGBColor As Integer

                ' Each colour channel is read from the same cell value; a missing fore colour
                ' becomes Color.Empty, whose R, G and B are 0, so those cells are written as
                ' black. Color.Red, for example, gives RGB(255, 0, 0) = 255.
                If parC1Flex.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpForeColor, i, j, i, j) Is Nothing Then
                    myVbColor = System.Drawing.Color.Empty
                Else
                    myVbColor = CType(parC1Flex.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpForeColor, i, j, i, j), System.Drawing.Color)
                End If
                R = myVbColor.R
                If parC1Flex.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpForeColor, i, j, i, j) Is Nothing Then
                    myVbColor = System.Drawing.Color.Empty
                Else
                    myVbColor = CType(parC1Flex.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpForeColor, i, j, i, j), System.Drawing.Color)
                End If
                G = myVbColor.G
                If parC1Flex.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpForeColor, i, j, i, j) Is Nothing Then
                    myVbColor = System.Drawing.Color.Empty
                Else
                    myVbColor = CType(parC1Flex.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpForeColor, i, j, i, j), System.Drawing.Color)
                End If
                B = myVbColor.B

                myNewRGBColor = RGB(R, G, B)
                parVSFlex.Cell(VSFlex7DAO.CellPropertySettings.flexcpForeColor, i, j, i, j) = myNewRGBColor

                ' Unlike the fore colour, the back colour is written only when the cell has one,
                ' so cells without a back colour keep the VSFlex default.
                If parC1Flex.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, i, j, i, j) Is Nothing Then
                    myVbColor = System.Drawing.Color.Empty
                Else
                    myVbColor = CType(parC1Flex.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, i, j, i, j), System.Drawing.Color)
                End If
                R = myVbColor.R
                If parC1Flex.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, i, j, i, j) Is Nothing Then
                    myVbColor = System.Drawing.Color.Empty
                Else
                    myVbColor = CType(parC1Flex.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, i, j, i, j), System.Drawing.Color)
                End If
                G = myVbColor.G
                If parC1Flex.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, i, j, i, j) Is Nothing Then
                    myVbColor = System.Drawing.Color.Empty
                Else
                    myVbColor = CType(parC1Flex.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpBackColor, i, j, i, j), System.Drawing.Color)
                End If
                B = myVbColor.B

                myNewRGBColor = RGB(R, G, B)
                If Not myVbColor.IsEmpty Then
                    parVSFlex.Cell(VSFlex7DAO.CellPropertySettings.flexcpBackColor, i, j, i, j) = myNewRGBColor
                End If

                ' The picture is converted to a StdPicture for the ActiveX grid, and the C1
                ' picture alignment is passed on as its integer value.
                Dim myImage As System.Drawing.Image = parC1Flex.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPicture, i, j)
                If myImage IsNot Nothing Then
                    Dim myNewPicture As stdole.StdPicture = clsImageToStdPicture.ImageToStdPicture(myImage)
                    Dim nVSPicLayout As Integer

                    nVSPicLayout = parC1Flex.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpPictureAlignment, i, j)

                    parVSFlex.Cell(VSFlex7DAO.CellPropertySettings.flexcpPictureAlignment, i, j, i, j) = nVSPicLayout
                    parVSFlex.Cell(VSFlex7DAO.CellPropertySettings.flexcpPicture, i, j, i, j) = myNewPicture
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' For each column from 1 on (column 0 is skipped), builds a semicolon string and stores it in
    ''' the data of the header cell in row 0. Its fields are header text, data type number, format,
    ''' alignment number, a literal 0, "0" if the column is hidden or "-1" if not, column key,
    ''' literal 255, literal 0, and the column width only when parMitColWidth is True.
    ''' </summary>
    Public Sub buildCellDataVSFlex(ByVal parVSFlex As AxVSFlex7DAO.AxVSFlexGrid, ByVal parMitColWidth As Boolean)
        Dim sText As String
        For j = 1 To parVSFlex.Cols - 1
            sText = ""
            sText =
                   parVSFlex.TextMatrix(0, j) & ";" &
                   CInt(parVSFlex.ColDataType(j)) & ";" &
                   parVSFlex.ColFormat(j) & ";" &
                   CInt(parVSFlex.ColAlignment(j)) & ";" &
                   "0;" &
                   IIf(parVSFlex.ColHidden(j) = True, "0", "-1").ToString & ";" &
                   parVSFlex.ColKey(j) & ";" &
                   "255;" &
                   "0;"
            If parMitColWidth = True Then sText = sText & parVSFlex.ColWidth(j) & ";"
            parVSFlex.Cell(VSFlex7DAO.CellPropertySettings.flexcpData, 0, j, 0, j) = sText
        Next
    End Sub
    ''' <summary>
    ''' Builds a VSFlex copy with selection, shows every row, and opens the export dialog on a temp
    ''' file of that grid; exceptions are caught and shown only in the development design
    ''' environment.
    ''' </summary>
    Public Sub C1FlexExportieren(ByVal parForm As System.Windows.Forms.Form,
                                 ByVal C1Flex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, ByVal parProjektDir As String,
                                 ByVal parSaveAsFileName As String, ByVal parMussFelder As String)
        Dim sTempFile = GetTempFileName("")
        C1.Win.C1FlexGrid.Extensions.SaveGrid(C1Flex, sTempFile, C1.Win.C1FlexGrid.FileFormatEnum.TextTab, C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells, System.Text.Encoding.Default)

        Dim VSFlex As AxVSFlex7DAO.AxVSFlexGrid = New AxVSFlex7DAO.AxVSFlexGrid()
        parForm.Controls.Add(VSFlex)
        VSFlex.Width = 100
        VSFlex.Height = 100
        VSFlex.Top = -200
        VSFlex.Left = -200
        VSFlex.Rows = 0
        VSFlex.Cols = 0
        VSFlex.LoadGrid(sTempFile, VSFlex7DAO.SaveLoadSettings.flexFileTabText)
        System.IO.File.Delete(sTempFile)
        UebertragePropsC1FlexToVSFlex(C1Flex, VSFlex, True, "")

        Dim myObj As bp_Export7.bp_ExportCls = Nothing
        Try
            Dim I As Integer
            ' Rows from FixedRows down are unhidden and collapsed outline rows are expanded, so
            ' the export sees all data rows.
            For I = VSFlex.FixedRows To VSFlex.Rows - 1
                VSFlex.RowHidden(I) = False
                If VSFlex.IsCollapsed(I) = VSFlex7DAO.CollapsedSettings.flexOutlineCollapsed Then
                    VSFlex.IsCollapsed(I) = VSFlex7DAO.CollapsedSettings.flexOutlineExpanded
                End If
            Next
            myObj = New bp_Export7.bp_ExportClsClass

            With myObj
                .sExportFormat = parMussFelder.Trim
                ' The WinPfad "ASCII" folder is the default save path; a non-blank project
                ' directory replaces it.
                .sDefaultSavePath = WinPfad("ASCII", False)
                If parProjektDir.Trim <> "" Then
                    .sDefaultSavePath = parProjektDir.Trim
                End If
                .sSaveAsFilename = parSaveAsFileName
                ' Because all rows were unhidden above, the hidden-row filter in
                ' getSelectedRowsVSFlex excludes none of them here.
                .sSelectedRows = getSelectedRowsVSFlex(VSFlex)
                Dim sFileName = GetTempFileName("")

                ' Column metadata must be in the header cells before SaveGrid so that it is
                ' written into the file.
                buildCellDataVSFlex(VSFlex, False)

                VSFlex.SaveGrid(sFileName, VSFlex7DAO.SaveLoadSettings.flexFileAll, True)
                ' The grid is removed and disposed before ShowExport, so the Finally block
                ' disposes it only when an exception occurred earlier.
                parForm.Controls.Remove(VSFlex)
                VSFlex.Dispose()
                VSFlex = Nothing

                .sFlexTempName = sFileName
                .bExcelExport = True

                .ShowExport(Nothing)

            End With
        Catch ex As Exception
            ' In other environments the exception is swallowed without any message.
            If bIstEntwicklungNET() = True Then
                If IsDesignNET() = True Then
                    MsgBox("C1FlexExportieren: " & ex.Message)
                End If
            End If
        Finally
            If VSFlex IsNot Nothing Then
                parForm.Controls.Remove(VSFlex)
                VSFlex.Dispose()
                VSFlex = Nothing
            End If
            If myObj IsNot Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(myObj) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(myObj)
                myObj = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Returns the indices of selected, visible rows, each followed by ";" (for example "2;5;"), or
    ''' "" when none qualify; fixed rows are included in the scan.
    ''' </summary>
    Public Function getSelectedRowsVSFlex(ByVal VSFlex As AxVSFlex7DAO.AxVSFlexGrid) As String
        Dim I As Integer
        Dim sRows As String = ""
        For I = 0 To VSFlex.Rows - 1
            If VSFlex.IsSelected(I) = True Then
                If VSFlex.RowHidden(I) = True Then
                Else
                    sRows = sRows & CStr(I) & ";"
                End If
            End If
        Next
        getSelectedRowsVSFlex = sRows

    End Function
End Module
