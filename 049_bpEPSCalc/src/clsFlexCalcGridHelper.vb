' Configures one column of a FlexCalcGrid from a clsSetFlexColParams bundle. SetFlexCol grows the
' grid if needed, then sets the column's header style, width, header height, alignment, border,
' number format, name, caption and editability. It then calls FillCellData, which reads those
' settings back and stores them as serialized column metadata in the header cell's user data.
' Because FillCellData reads the grid rather than the bundle for caption, name, format and style,
' it has to run after those are set. MakeCellBold keeps one "Bold" style per grid.
Imports C1.Win.C1FlexGrid
Imports C1.C1Excel
Imports bp_FlexCalcGrid
Imports bp_EPSCalc.modConstants
Public Class clsFlexCalcGridHelper

	Public LockedBackColor As Color
	Public LockedForeColor As Color

	''' <summary>
	''' One column definition. Some of its fields are rewritten by SetFlexCol: iCelltype,
	''' sCellFormat and sTitel.
	''' </summary>
	Public Class clsSetFlexColParams
		Public Property lCol As Integer
		Public Property sgWidth As Double
		Public Property nEditWidth As Integer
		Public Property sTitel As String
		Public Property sFeld As String
		Public Property iCelltype As Type
		Public Property iAlignRight As Boolean
		Public Property iLock As Boolean
		Public Property nNachkomma As Integer
		Public Property sCellFormat As String
		Public Property ColumnKind As TColumnKind
		Public Property BidderKind As TBidderKind
		Public Property CellCalcDefs As List(Of clsCellCalcDefItem)

		''' <summary>
		''' Copies each argument into its property; the optional ones default to an empty format,
		''' TColumnKind.None, TBidderKind.None and no calc definitions.
		''' </summary>
		Public Sub New(ByVal ACol As Integer, ByVal AWidth As Double, ByVal AEditWidth As Integer, ByVal ATitel As String,
			ByVal AFeld As String, ByVal ACelltype As Type, ByVal AAlignRight As Boolean,
			ByVal ALock As Boolean, ByVal ANachkomma As Integer, Optional ByVal ACellFormat As String = "",
			Optional ByVal AColumnKind As TColumnKind = TColumnKind.None, Optional ByVal ABidderKind As TBidderKind = TBidderKind.None,
			Optional ByVal ACellCalcDefs As List(Of clsCellCalcDefItem) = Nothing)

			lCol = ACol
			sgWidth = AWidth
			nEditWidth = AEditWidth
			sTitel = ATitel
			sFeld = AFeld
			iCelltype = ACelltype
			iAlignRight = AAlignRight
			iLock = ALock
			nNachkomma = ANachkomma
			sCellFormat = ACellFormat
			ColumnKind = AColumnKind
			BidderKind = ABidderKind
			CellCalcDefs = ACellCalcDefs
		End Sub
	End Class

	''' <summary>
	''' Builds a clsColumnDataInfo for each target column and stores its ToString text as user data
	''' on header row 0. On any exception it shows a message box and returns False.
	''' </summary>
	Private Function FillCellData(ByVal AFlex As FlexCalcGrid, ByVal AParams As clsSetFlexColParams) As Boolean

		Dim I As Integer
		Dim lFrom As Long
		Dim lTo As Long
		Dim Result As Boolean = False

		Try
			' A column index of 0 means every column from 1 to the last. With 5 columns, for
			' example, that is 1 through 4, and column 0 itself gets no metadata.
			If (AParams.lCol = 0) Then
				lFrom = 1
				lTo = AFlex.Cols.Count - 1
			Else
				lFrom = AParams.lCol
				lTo = AParams.lCol
			End If

			For I = lFrom To lTo
				Dim ACol As New clsColumnDataInfo

				ACol.Col = I
				ACol.ColCaption = AFlex(0, I)
				' An empty header caption falls back to the column's Name.
				If (Microsoft.VisualBasic.Len(ACol.ColCaption) = 0) Then
					ACol.ColCaption = AFlex.Cols.Item(I).Name
				End If
				ACol.ColDataTyp = AFlex.Cols.Item(I).DataType.FullName
				ACol.ColFormat = AFlex.Cols.Item(I).Format
				' Lock, width, calc definitions and kinds come from the params rather than the
				' grid, so every column in a range of more than one gets the same values.
				ACol.ColIsLocked = AParams.iLock
				ACol.ColIsVisible = CInt(AFlex.Cols.Item(I).IsVisible)
				Dim AStyle As CellStyle = AFlex.Cols.Item(I).Style
				' A column without a style is recorded as LeftTop.
				ACol.ColAlignment = If(Not IsNothing(AStyle), AStyle.TextAlign, TextAlignEnum.LeftTop)
				ACol.Fieldname = AFlex.Cols.Item(I).Name
				ACol.Fieldsize = AParams.sgWidth
				ACol.NotVisible4User = False
				ACol.CellCalcDefs = AParams.CellCalcDefs
				ACol.ColumnKind = AParams.ColumnKind
				ACol.BidderKind = AParams.BidderKind
				AFlex.SetUserData(0, I, ACol.ToString)
			Next

			Result = True
		Catch ex As Exception
			MessageBox.Show(ex.Message, "FillCellData")
			Result = False
		End Try
		Return Result
	End Function

	Public Sub SetFlexCol(ByVal AFlex As FlexCalcGrid, ByVal AParams As clsSetFlexColParams)

		' Grows the column count so that index lCol exists; for example, lCol 3 on a 2-column grid
		' gives 4 columns.
		If (AFlex.Cols.Count < AParams.lCol + 1) Then
			AFlex.Cols.Count = AParams.lCol + 1
		End If

		MakeCellBold(AFlex, 0, AParams.lCol)

		' A width inside the open range from TwipsToPixels(50) to TwipsToPixels(400) is replaced
		' by 1200 twips converted to pixels. Any other sgWidth is itself converted from twips.
		If AParams.sgWidth > C1XLBook.TwipsToPixels(50.0) And AParams.sgWidth < C1XLBook.TwipsToPixels(400.0) Then
			AFlex.Cols.Item(AParams.lCol).Width = C1XLBook.TwipsToPixels(1200.0)
		Else
			AFlex.Cols.Item(AParams.lCol).Width = C1XLBook.TwipsToPixels(AParams.sgWidth)
		End If

		' A caption containing a line feed raises the header row to 500 twips.
		If InStr(AParams.sTitel, vbLf) > 0 Then AFlex.Rows.Item(0).Height = C1XLBook.TwipsToPixels(500)

		' The grid column is always typed String. iCelltype only decides below whether a numeric
		' format is applied.
		If AParams.iCelltype Is GetType(Object) Then AParams.iCelltype = GetType(String)
		AFlex.Cols.Item(AParams.lCol).DataType = GetType(String)

		If (AParams.iAlignRight) Then
			Dim FC As CellStyle = AFlex.Cols.Item(AParams.lCol).StyleNew
			FC.TextAlign = TextAlignEnum.RightTop
			FC.Border.Style = BorderStyleEnum.Inset
			FC.Border.Direction = BorderDirEnum.Vertical
			FC.Border.Color = Color.White
			AFlex.Cols.Item(AParams.lCol).Style = FC

			If AParams.iCelltype Is GetType(Double) Then
				' A format supplied by the caller is kept. Otherwise one zero is added per decimal
				' place; for example, nNachkomma 2 gives "###,###,##0.00". The generated format is
				' written back into the params.
				If AParams.sCellFormat = "" Then
					AParams.sCellFormat = "###,###,##0."
					AParams.sCellFormat = AParams.sCellFormat.PadRight(Microsoft.VisualBasic.Len(AParams.sCellFormat) + AParams.nNachkomma, "0"c)
				End If
				AFlex.Cols.Item(AParams.lCol).Format = AParams.sCellFormat
			End If
		Else
			Dim FC As CellStyle = AFlex.Cols.Item(AParams.lCol).StyleNew
			FC.TextAlign = TextAlignEnum.LeftTop
			FC.Border.Style = BorderStyleEnum.Inset
			FC.Border.Direction = BorderDirEnum.Vertical
			FC.Border.Color = Color.White
			AFlex.Cols.Item(AParams.lCol).Style = FC
		End If

		AFlex.Cols.Item(AParams.lCol).Name = AParams.sFeld
		' Strips the literal "(   )" from the title before it becomes the header text.
		AParams.sTitel = Replace(AParams.sTitel, "(   )", "")
		AFlex.Item(0, AParams.lCol) = AParams.sTitel

		' Gives the header cell the column's alignment and border style.
		AFlex.SetCellStyle(0, AParams.lCol, AFlex.Cols.Item(AParams.lCol).Style)
		AFlex.Cols.Item(AParams.lCol).AllowEditing = Not (AParams.iLock)
		' Runs last so it captures the caption, name, format and style set above. Its Boolean
		' result is ignored.
		Call FillCellData(AFlex, AParams)
	End Sub

	Private Sub MakeCellBold(ByVal AFlex As FlexCalcGrid, ByVal ARow As Integer, ByVal ACol As Integer)

		' Each grid has one shared "Bold" style. Its font is rebuilt from the grid's current font
		' when it no longer matches, which changes every cell using it.
		Dim BoldStyle As CellStyle = AFlex.Styles("Bold")
		' The shared style is created the first time any column of this grid is set up.
		If IsNothing(BoldStyle) Then
			BoldStyle = AFlex.Styles.Add("Bold")
		End If

		If IsNothing(BoldStyle.Font) OrElse Not BoldStyle.Font.Bold OrElse BoldStyle.Font.Name <> AFlex.Font.Name OrElse BoldStyle.Font.Size <> AFlex.Font.Size Then
			BoldStyle.Font = New Font(AFlex.Font.Name, AFlex.Font.Size, FontStyle.Bold)
		End If
		AFlex.SetCellStyle(ARow, ACol, BoldStyle)
	End Sub

End Class
