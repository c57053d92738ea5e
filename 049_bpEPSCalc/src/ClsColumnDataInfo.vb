' Adds grid behaviour on top of a FlexCalcGrid, using the column metadata that each column keeps
' as clsColumnDataInfo XML in the user data of row 0. OptimizeColumnsWidth measures the displayed
' texts of selected columns and only ever widens them. CheckEditAllowed combines that metadata
' with the row's clsDText DInfo text to allow or cancel a cell edit. ReadOnly maps directly onto
' the grid's AllowEditing and keeps no state of its own. clsDialogState shows a file dialog on its
' own STA thread and passes the result back to the caller.
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms
Imports System.Drawing
Imports Qualevia.Allgemein.Base
Imports Qualevia.Common

Public Class clsFlexCalcGridProps
    Private _flex As bp_FlexCalcGrid.FlexCalcGrid
    Sub New(ByVal aGrid As bp_FlexCalcGrid.FlexCalcGrid)
        _flex = aGrid
    End Sub

    Public Property [ReadOnly]() As Boolean
        Get
            Return DoGetReadOnly()
        End Get
        Set(ByVal value As Boolean)
            DoSetReadOnly(value)
        End Set
    End Property


    ''' <summary>
    ''' alle Spalten aufbereiten, die datengrid optimieren
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OptimizeColumnsWidth()
        Dim nImg As Integer
        Dim lMax As Single
        Dim sTxtDisplay As String
        Dim sStrData As String
        Dim oGr As Graphics
        Dim oMeter As bp_Runtime.bp_Meter
        Dim oImg As Image
        Dim iCell As CheckEnum
        ' Each cell's measured text width is capped at this many pixels before it is compared.
        Const nMaxColWidth As Integer = 350

        oGr = _flex.CreateGraphics
        oGr.PageUnit = GraphicsUnit.Pixel
        Cursor.Current = Cursors.WaitCursor
        ' The columns keep the widths of the stored layout (LoadColumnWith); a fit to the
        ' texts would undo the widths the user set.


        oMeter = New bp_Runtime.bp_Meter
        oMeter.AllgmeterInit()
        oMeter.AllgmeterStart(_flex.Handle, Trt("Optimiere Spaltenbreite"), Trt("Bitte warten"), 0, _flex.Rows.Count - 1, 0)
        oMeter.Show()
        Try
            ' Column 0 is skipped. Columns without metadata, or whose metadata Col is not 2, or
            ' that are hidden, keep their width unchanged.
            For i As Integer = 1 To _flex.Cols.Count - 1
                Dim col As Integer = i

                lMax = 0
                nImg = 0
                sStrData = _flex.GetUserData(0, col)
                If Not String.IsNullOrEmpty(sStrData) Then
                    Dim cdf As New clsColumnDataInfo(sStrData)
                    '' Col header gefunden
                    If cdf.Col = 2 Then
                        If _flex.Cols(col).Visible Then
                            For j As Integer = 1 To _flex.Rows.Count - 1
                                Dim row As Integer
                                row = j
                                nImg += 1
                                ' A nonzero return from the meter update ends only the row loop
                                ' for this column. The outer loop still goes on, and the width is
                                ' still set from the rows measured so far.
                                If oMeter.AllgMeterUpdateMitLabel(oMeter.lAktwert + 1, String.Format("{0}: {1} von {2}", Trt("Bitte warten"), nImg, _flex.Rows.Count - 1), Trt("Optimiere Spaltenbreite")) <> 0 Then
                                    Exit For
                                End If
                                oImg = Nothing
                                ' The text is trimmed so that leading and trailing spaces do not
                                ' widen the column; an empty result is not measured.
                                sTxtDisplay = Trim(_flex.GetDataDisplay(row, col, oImg, iCell))
                                If Not String.IsNullOrEmpty(sTxtDisplay) Then
                                    Dim ra As CellRange
                                    Dim cs As CellStyle
                                    Dim si As SizeF
                                    ra = _flex.GetCellRange(row, col, row, col)
                                    cs = ra.Style
                                    si = oGr.MeasureString(sTxtDisplay, cs.Font)
                                    ' For example, cells measuring 120 and 400 pixels give lMax
                                    ' 350 after the cap; with a stored width of 200, the column is
                                    ' then shown 350 wide.
                                    si.Width = IIf(si.Width > nMaxColWidth, nMaxColWidth, si.Width)
                                    lMax = IIf(si.Width > lMax, si.Width, lMax)
                                End If

                            Next

                            ' The column only widens to its texts, so a wider stored width
                            ' stays, as does the width when every cell is empty.
                            _flex.Cols(col).WidthDisplay = IIf(lMax > _flex.Cols(col).Width, lMax, _flex.Cols(col).Width)
                        End If
                    End If
                End If
            Next
        Finally
            ' Runs even when measuring fails, so the meter is closed, the COM object released, the
            ' cursor reset and the Graphics disposed.
            oMeter.AllgmeterEnd()
            If Runtime.InteropServices.Marshal.IsComObject(oMeter) Then Runtime.InteropServices.Marshal.ReleaseComObject(oMeter)
            oMeter = Nothing
            Cursor.Current = Cursors.Default
            oGr.Dispose()
        End Try
    End Sub

    Private Sub DoSetReadOnly(ByVal value As Boolean)
        _flex.AllowEditing = Not value
    End Sub

    Private Function DoGetReadOnly() As Boolean
        Return Not _flex.AllowEditing
    End Function

    ''' <summary>
    ''' If row 0 holds no metadata for the column, e.Cancel is left as it came in. Otherwise only
    ''' RealBidder columns stay editable, and among them only the EP, Menge, Qty and Zu kinds, each
    ''' with its own row check; every other kind is cancelled.
    ''' </summary>
    Public Sub CheckEditAllowed(ByVal e As RowColEventArgs)

        Dim sTmp As String

        sTmp = _flex.GetUserData(0, e.Col)
        If Not String.IsNullOrEmpty(sTmp) Then
            Dim cdf As New clsColumnDataInfo(sTmp)
            e.Cancel = Not cdf.BidderKind = TBidderKind.RealBidder
            If Not e.Cancel Then
                If cdf.BidderKind = TBidderKind.RealBidder Then
                    Select Case cdf.ColumnKind
                        ' bidder  columns
                        Case TColumnKind.ColumnEP
                            CheckEditAllowedForEPColumn(e)
                        Case TColumnKind.ColumnMenge
                            CheckEditAllowedForOrigQtyColumn(e)
                        Case TColumnKind.ColumnQty
                            CheckEditAllowedForQtyColumn(e)
                        Case TColumnKind.ColumnZu
                            CheckEditAllowedForZuColumn(e)
                        Case Else
                            e.Cancel = True
                    End Select
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' The edit is allowed only when the row's DInfo contains "P|" and the cell is still empty, so
    ''' a price already entered cannot be typed over. A row without a clsDText skips the "P|" test
    ''' but still needs an empty cell.
    ''' </summary>
    Private Sub CheckEditAllowedForEPColumn(ByVal e As RowColEventArgs)
        Dim dtxt As clsDText
        ' sicherstellen, dass EP Einheitspreise nicht überschrieben werden

        dtxt = Nothing
        dtxt = CType(_flex.Rows(e.Row).UserData, clsDText)
        If Not IsNothing(dtxt) Then
            e.Cancel = InStr(dtxt.DInfo, "P|") <= 0
        End If
        If Not e.Cancel Then
            e.Cancel = Not String.IsNullOrEmpty(_flex.Item(e.Row, e.Col))
        End If

    End Sub

    ''' <summary>
    ''' Allowed only on rows whose DInfo contains "P|" and no "ZU:"; for example "P|1|ZU:2" is
    ''' cancelled. A row without a clsDText keeps e.Cancel False, as set by CheckEditAllowed.
    ''' </summary>
    Private Sub CheckEditAllowedForOrigQtyColumn(ByVal e As RowColEventArgs)
        Dim dtxt As clsDText

        dtxt = Nothing
        dtxt = CType(_flex.Rows(e.Row).UserData, clsDText)
        If Not IsNothing(dtxt) Then
            e.Cancel = InStr(dtxt.DInfo, "P|") <= 0
            e.Cancel = e.Cancel Or InStr(dtxt.DInfo, "ZU:") > 0
        End If

    End Sub

    ''' <summary>
    ''' Applies the same rule as the original-quantity column: "P|" must be present and "ZU:"
    ''' absent.
    ''' </summary>
    Private Sub CheckEditAllowedForQtyColumn(ByVal e As RowColEventArgs)
        Dim dtxt As clsDText

        dtxt = Nothing
        dtxt = CType(_flex.Rows(e.Row).UserData, clsDText)
        If Not IsNothing(dtxt) Then
            e.Cancel = InStr(dtxt.DInfo, "P|") <= 0
            e.Cancel = e.Cancel Or InStr(dtxt.DInfo, "ZU:") > 0
        End If

    End Sub

    ''' <summary>
    ''' Decides on the first two characters of DInfo. "P|" rows are always editable; "H|" rows only
    ''' when DInfo contains "ZU:", as in "H|3|ZU:1"; any other start is cancelled. A row without a
    ''' clsDText stays editable.
    ''' </summary>
    Private Sub CheckEditAllowedForZuColumn(ByVal e As RowColEventArgs)
        Dim dtxt As clsDText
        Dim sB As String

        dtxt = Nothing
        dtxt = CType(_flex.Rows(e.Row).UserData, clsDText)
        If Not IsNothing(dtxt) Then
            sB = Mid(dtxt.DInfo, 1, 2)
            Select Case sB
                Case "P|"
                    e.Cancel = False
                    Exit Sub
                Case "H|"
                    e.Cancel = InStr(dtxt.DInfo, "ZU:") <= 0
                Case Else
                    e.Cancel = True
            End Select
        End If

    End Sub

End Class

''' <summary>
''' Dialog Showdialogproblem resolved, override buggy .Net showdialog functionality
''' </summary>
''' <remarks></remarks>
Public Class clsDialogState
    Implements IDisposable

    ''' <summary>
    ''' Written by the worker thread and read only after Join, so the caller sees the final value.
    ''' </summary>
    Public Result As DialogResult
    Public Dialog As FileDialog

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not IsNothing(Dialog) Then
            Dialog.Dispose()
            Dialog = Nothing
        End If
    End Sub

    Public Sub ThreadProcShowDialog()
        Result = Dialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Creates a new thread set to STA, which the common file dialog needs, and blocks the caller
    ''' with Join until the dialog closes. The state object is not disposed here, so ADialog stays
    ''' with the caller.
    ''' </summary>
    Public Shared Function STAShowDialog(ByVal ADialog As FileDialog) As DialogResult
        Dim state As New clsDialogState
        state.Dialog = ADialog
        Dim t As New System.Threading.Thread(AddressOf state.ThreadProcShowDialog)
        t.SetApartmentState(System.Threading.ApartmentState.STA)
        t.Start()
        t.Join()

        STAShowDialog = state.Result
    End Function

End Class
