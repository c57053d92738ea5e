' Refreshes quantity rows in one .BP3LV database file whose CadInfo marks them for BIM updates,
' then carries the new values to estimations that reference them. ActualBimQty walks the master
' rows and builds a clsQtyEstimation for each one from the cached TabMassen and TabMasHead lists.
' It asks clsBimDataServerUI for current data on each eligible row, saves changed rows and the
' recomputed head total, and records each change as a clsQtyReference.
' ActualQtyEstimationsForForeignReferences instead unpacks such references from a string. Both
' paths end in DoActualQtyEstimationsWithReferences, and PrjNr, LvNr and RefKind must be set
' before the first call because the file name and record lists load lazily once.
Imports Qualevia.Allgemein.DB
Imports Qualevia.Allgemein.Base
Imports Microsoft.VisualBasic.Interaction
Imports bp_Runtime
Imports System.Math
Imports bp_BimDataServerUI
Imports System.Windows.Forms

Public Class clsBimQtyUpdater
    Implements IDisposable

    '-- Record Lists --
    Private _MasterRecords As List(Of SingleDBObj)
    ''' <summary>
    ''' Loaded once per instance, filtered by RefKind, and passed to every clsQtyEstimation created
    ''' in this class.
    ''' </summary>
    Private _TabMassenRecords As List(Of SingleDBObj)
    Private _TabMasHeadRecords As List(Of SingleDBObj)

    ''' <summary>
    ''' References changed in the current run; each public operation starts with this list emptied,
    ''' then uses it for head totals and for propagation.
    ''' </summary>
    Private _ModifiedQtyReferences As List(Of clsQtyReference)

    ''' <summary>
    ''' Cached on first access from PrjNr and LvNr; later changes to those properties no longer
    ''' affect the file used.
    ''' </summary>
    Private _DbFileName As String = String.Empty

    '-- BimDataServerUI --
    Private _BimDataServerUI As clsBimDataServerUI

    '-- for reference counting for IDisposable implementation --
    ' Flag: Has Dispose already been called?
    Protected _Disposed As Boolean = False

#Region " Properties "

    Private ReadOnly Property ModifiedQtyReferences As List(Of clsQtyReference)
        Get
            If IsNothing(_ModifiedQtyReferences) Then
                _ModifiedQtyReferences = New List(Of clsQtyReference)
            End If
            Return _ModifiedQtyReferences
        End Get
    End Property

    Private ReadOnly Property BimDataServerUI As clsBimDataServerUI
        Get
            If IsNothing(_BimDataServerUI) Then
                _BimDataServerUI = New clsBimDataServerUI
            End If
            Return _BimDataServerUI
        End Get
    End Property

    Private ReadOnly Property DBFileName() As String
        Get
            If String.IsNullOrEmpty(_DbFileName) Then
                _DbFileName = MakeDBFileName()
            End If
            Return _DbFileName
        End Get
    End Property

    ''' <summary>
    ''' Each record list is loaded on first access and then kept; a missing database file surfaces
    ''' as FileNotFoundException at that first access.
    ''' </summary>
    Private ReadOnly Property MasterRecords As List(Of SingleDBObj)
        Get
            If IsNothing(_MasterRecords) Then
                _MasterRecords = OpenMasterRecords()
            End If
            Return _MasterRecords
        End Get
    End Property

    Private ReadOnly Property TabMassenRecords As List(Of SingleDBObj)
        Get
            If IsNothing(_TabMassenRecords) Then
                _TabMassenRecords = OpenTabMassenRecords()
            End If
            Return _TabMassenRecords
        End Get
    End Property

    Private ReadOnly Property TabMasHeadRecords As List(Of SingleDBObj)
        Get
            If IsNothing(_TabMasHeadRecords) Then
                _TabMasHeadRecords = OpenTabMasHeadRecords()
            End If
            Return _TabMasHeadRecords
        End Get
    End Property

    Private Function OpenMasterRecords() As List(Of SingleDBObj)
        Dim DBFileName As String = String.Empty

        DBFileName = Me.DBFileName
        If System.IO.File.Exists(DBFileName) Then
            OpenMasterRecords = BPDBEngine.GetObjectResultList(DBFileName, GetType(cBaseLV), Me.GetMasterTableWhereCondition, "LfdNr", Nothing, Nothing)
        Else
            Throw New System.IO.FileNotFoundException
        End If
    End Function

    Private Function OpenTabMassenRecords() As List(Of SingleDBObj)
        Dim DBFileName As String = String.Empty

        DBFileName = Me.DBFileName
        If System.IO.File.Exists(DBFileName) Then
            OpenTabMassenRecords = BPDBEngine.GetObjectResultList(DBFileName, GetType(cBaseTabMassen), Me.GetTabMassenWhereCondition, "IdVon, MasZl", Nothing, Nothing)
        Else
            Throw New System.IO.FileNotFoundException
        End If
    End Function

    Private Function OpenTabMasHeadRecords() As List(Of SingleDBObj)
        Dim DBFileName As String = String.Empty

        DBFileName = Me.DBFileName
        If System.IO.File.Exists(DBFileName) Then
            OpenTabMasHeadRecords = BPDBEngine.GetObjectResultList(DBFileName, GetType(cBaseTabMasHead), Me.GetTabMasHeadWhereCondition, "IdVon", Nothing, Nothing)
        Else
            Throw New System.IO.FileNotFoundException
        End If
    End Function

    Private Function MakeDBFileName() As String
        ' For example, PrjNr "P1" and LvNr "7" give the WinPfad folder for "LV" followed by
        ' "P1__7.BP3LV".
        Return (WinPfad("LV", False) & PrjNr & "__" & LvNr & ".BP3LV")
    End Function

    Private Function GetMasterTableWhereCondition() As String
        Dim strRet As String = String.Empty

        ' RefIds is inserted verbatim, so it must already be a complete SQL list such as
        ' "(1,2,3)"; when it is empty, every master row except those with PosKZ 'H' is loaded.
        If RefIds <> "" Then
            strRet = "ID in " & RefIds & " AND "
        End If
        strRet = strRet & "PosKZ <> 'H'"

        GetMasterTableWhereCondition = strRet
    End Function

    Private Function GetTabMassenWhereCondition() As String
        ' Single quotes are doubled for the SQL literal, e.g. RefKind "A'B" gives KennVon =
        ' 'A''B'.
        GetTabMassenWhereCondition = String.Format("KennVon = '{0}'", Replace(RefKind, "'", "''"))
    End Function

    Private Function GetTabMasHeadWhereCondition() As String
        GetTabMasHeadWhereCondition = String.Format("KennVon = '{0}'", Replace(RefKind, "'", "''"))
    End Function

#End Region ' Properties

#Region " Dispose implementation "

    ' Dispose(disposing As Boolean) executes in two distinct scenarios.
    ' If disposing is True, the method has been called directly
    ' Or indirectly by a user's code. Managed and unmanaged resources
    ' can be disposed.
    ' If disposing is False, the method has been called by the runtime
    ' from inside the finalizer and you should not reference other
    ' objects. Only unmanaged resources can be disposed.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        ' Check to see if Dispose has already been called.
        If Not _Disposed Then

            ' If disposing equals True, dispose all managed
            ' and unmanaged resources.
            If disposing Then
                ' Dispose managed resources.
                If Not IsNothing(_BimDataServerUI) Then
                    _BimDataServerUI.Dispose()
                    _BimDataServerUI = Nothing
                End If
            End If

            ' Release unmanaged resources. If disposing is false,
            ' only the following code is executed.
            '
            ' Note that this is not thread safe.
            _MasterRecords = Nothing
            _TabMassenRecords = Nothing
            _TabMasHeadRecords = Nothing
            _ModifiedQtyReferences = Nothing
        End If
        _Disposed = True
    End Sub

#End Region ' Dispose implementation

    ''' <summary>
    ''' These must be set before either public operation; PrjNr and LvNr select the database file,
    ''' and PrjNr is also sent to the BIM server and used to find project constants.
    ''' </summary>
    Public Property PrjNr As String
    Public Property LvNr As String
    Public Property RefKind As String
    Public Property RefIds As String

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Returns True only when at least one row changed and the propagation to referencing
    ''' estimations also succeeded.
    ''' </summary>
    Public Function ActualBimQty() As Boolean
        Return DoActualBimQty()
    End Function

    Public Function ActualQtyEstimationsForForeignReferences(AForeignReferences As String) As Boolean
        Return DoActualQtyEstimationsForForeignReferences(AForeignReferences)
    End Function

    Private Function DoActualBimQty() As Boolean
        Dim bModified As Boolean = False
        Dim QtyEstimation As clsQtyEstimation = Nothing

        ' Emptied first so references from an earlier call are not propagated again.
        ModifiedQtyReferences.Clear()

        ' Reading MasterRecords here triggers the lazy load and can throw FileNotFoundException
        ' before the meter is shown.
        If Not IsNothing(MasterRecords) Then
            Dim Meter As New bp_Meter()
            Meter.AllgmeterInit()
            ' The meter range runs from 0 to MasterRecords.Count - 1, one step per master row.
            Meter.AllgmeterStart(0, Trt("Aktualisierung der BIM Mengen"), Trt("Bitte warten"), 0, MasterRecords.Count - 1, -1)
            Meter.Show()

            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Try
                For Each rec In MasterRecords

                    ' A True result from the update ends the loop early; rows already saved stay
                    ' saved, and the references gathered so far are still propagated below.
                    If Meter.AllgmeterUpdate(Meter.lAktwert + 1) Then
                        Exit For
                    End If

                    If ExistsBimQtyData(rec, QtyEstimation) Then
                        ' Or does not short-circuit, so every row with BIM data is processed even
                        ' after an earlier one reported a change.
                        bModified = bModified Or ActualBimQtyForItem(QtyEstimation)
                    End If
                Next
            Finally
                Meter.AllgmeterEnd()
                If System.Runtime.InteropServices.Marshal.IsComObject(Meter) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(Meter)
                Meter = Nothing
                Cursor.Current = System.Windows.Forms.Cursors.Default
            End Try
        End If
        QtyEstimation = Nothing

        If bModified Then
            ' The result becomes that of propagation, so a propagation failure returns False even
            ' though rows were updated.
            bModified = DoActualQtyEstimationsWithReferences(ModifiedQtyReferences)
        End If

        DoActualBimQty = bModified
    End Function

    Private Function ExistsBimQtyData(
                        ARecord As cBaseLV,
                        ByRef AQtyEstimation As clsQtyEstimation
                    ) As Boolean
        Dim bRet As Boolean

        ' Builds the estimation for the master row ID from the cached lists; it is handed back
        ' only when at least one of its TabMassen rows passes IsValidBimQtyItem, otherwise
        ' AQtyEstimation becomes Nothing.
        Dim QtyEstimation As New clsQtyEstimation(TabMassenRecords, TabMasHeadRecords, ARecord.ID)

        For Each rec In QtyEstimation.TabMassenRecords(Nothing)
            bRet = bRet Or IsValidBimQtyItem(rec)
        Next

        AQtyEstimation = If(bRet, QtyEstimation, Nothing)

        ExistsBimQtyData = Not IsNothing(AQtyEstimation)
    End Function

    Private Function ActualBimQtyForItem(AQtyEstimation As clsQtyEstimation) As Boolean
        Dim bModifiedValue As Boolean = True
        Dim bRet As Boolean = False
        For Each rec As cBaseTabMassen In AQtyEstimation.TabMassenRecords(Nothing)
            If IsValidBimQtyItem(rec) Then
                If DoActualBimQtyItem(rec) Then
                    ' Each saved row is recorded with its IdMas, MasAdr and new ZlSum, so the head
                    ' total and the later propagation see the updated value.
                    ModifiedQtyReferences.Add(New clsQtyReference() With {.ID = rec.IdMas, .MasAdr = rec.MasAdr, .Value = rec.ZlSum})
                    bRet = bRet Or bModifiedValue
                End If
            End If
        Next

        ' Recalculate the estimation total qty
        If bRet Then
            Dim dTotalQty As Double

            ' The head total is recomputed only when some row was saved; a failed head save turns
            ' the result to False, although the rows and their references stay recorded.
            If AQtyEstimation.GetTotalQty(dTotalQty, ModifiedQtyReferences) Then
                AQtyEstimation.TabMasHeadRecord.MasSumme = dTotalQty
                AQtyEstimation.TabMasHeadRecord.MasChanged = True
                AQtyEstimation.TabMasHeadRecord.Aktualisierung = Now
                AQtyEstimation.TabMasHeadRecord.LastUser = 0
                Try
                    AQtyEstimation.TabMasHeadRecord.Speichern()
                Catch ex As Exception
                    bRet = False
                End Try
            End If
        End If

        ActualBimQtyForItem = bRet
    End Function

    ''' <summary>
    ''' Requires the substring "1&lt;/P3&gt;" in CadInfo and rejects rows whose CadInfo holds an
    ''' empty QTY element; a CadInfo of Nothing gives False because InStr then returns 0.
    ''' </summary>
    Private Function IsValidBimQtyItem(ARecord As cBaseTabMassen) As Boolean
        ' Only P3 formulas are taken into consideration
        IsValidBimQtyItem = InStr(ARecord.CadInfo, "1</P3>") > 0 _
                            AndAlso InStr(ARecord.CadInfo, "<QTY></QTY>") = 0
    End Function

    Private Function DoActualBimQtyItem(ARecord As cBaseTabMassen) As Boolean
        Dim bRet As Boolean = False

        Dim sData As String = String.Empty
        Dim lCadState As Integer = 0

        Dim sCadInfo As String = ARecord.CadInfo
        ' The server returns new CadInfo in sData and a state in lCadState; state 2 rewrites the
        ' quantity, states 3 and 4 zero it under a "Lokalität" or "Variable" label, and any other
        ' state or a False call leaves the row unsaved.
        If BimDataServerUI.GetActualQuantityData(PrjNr, sCadInfo, sData, lCadState) Then
            Select Case lCadState
                Case 2
                    bRet = DoActualBimQty_QtyChanged(ARecord, sData)

                Case 3
                    bRet = DoActualBimQty_NotExist(ARecord, sData, Trt("Lokalität"))

                Case 4
                    bRet = DoActualBimQty_NotExist(ARecord, sData, Trt("Variable"))
            End Select
        End If

        ' The row is saved only after a successful branch; an exception while saving yields False,
        ' so the caller records no reference for it.
        If bRet Then
            Try
                ARecord.Speichern()
            Catch ex As Exception
                bRet = False
            End Try
        End If

        DoActualBimQtyItem = bRet
    End Function

    Private Function SetAsElement(AXMLData As String, AElement As String) As String
        Const sELEM_PATTERN As String = "<{0}>{1}</{0}>"

        ' For example, AXMLData "<QTY>5</QTY>" with AElement "CADInfo" gives
        ' "<CADInfo><QTY>5</QTY></CADInfo>"; the data is inserted without escaping.
        SetAsElement = String.Format(sELEM_PATTERN, AElement, AXMLData)
    End Function

    Private Function DoActualBimQty_QtyChanged(
                        ARecord As cBaseTabMassen,
                        AData As String
                        ) As Boolean
        Dim bRet As Boolean = False

        Try
            ' CadInfo is replaced before parsing; if deserialization yields Nothing, the method
            ' returns False and the caller does not save the row.
            ARecord.CadInfo = AData

            Dim sRechenText As String = String.Empty
            Dim oCADInfo As clsCADInfo = clsCADInfo.DeSerialize(SetAsElement(AData, "CADInfo"))

            If Not IsNothing(oCADInfo) Then
                If oCADInfo.VALFORMULA <> "" Then
                    Dim oEval As New bp_Evaluate.clsEvaluate

                    ' Drops the last character of VALFORMULA before evaluating it; e.g. the text
                    ' "2*3" followed by one trailing character evaluates to 6.
                    sRechenText = Mid(oCADInfo.VALFORMULA, 1, Len(oCADInfo.VALFORMULA) - 1)

                    ' Both values are compared after rounding to five decimals; the formula text
                    ' is kept when they agree, otherwise the QTY text replaces it, e.g. formula 6
                    ' against QTY 6.5 stores the text of 6.5.
                    If Math.Round(oEval.EVALUATE(sRechenText), 5, MidpointRounding.AwayFromZero) <> Math.Round(oCADInfo.QTY, 5, MidpointRounding.AwayFromZero) Then
                        sRechenText = oCADInfo.QTY.ToString
                    End If
                Else
                    sRechenText = oCADInfo.QTY.ToString
                End If

                ARecord.RechenText = sRechenText
                ARecord.ZlSum = oCADInfo.QTY
                ARecord.LastUser = 0
                ARecord.Aktualisierung = Now

                bRet = True
            End If

            DoActualBimQty_QtyChanged = bRet
        Catch ex As Exception
            ' Any exception returns False, leaving the fields already set on the in-memory row.
            DoActualBimQty_QtyChanged = bRet
        End Try
    End Function

    Private Function DoActualBimQty_NotExist(
                        ARecord As cBaseTabMassen,
                        AData As String,
                        AKind As Object
                     ) As Boolean
        Dim bRet As Boolean = True

        Try
            ARecord.CadInfo = AData

            ' The row keeps the new CadInfo, RechenText becomes a label text opened with a double
            ' quote, and the quantity is forced to zero via Format, which yields "0.000".
            ARecord.RechenText = """" & AKind & Trt(" nicht vorhanden")
            ARecord.ZlSum = Format(0, "##########0.000")
            ARecord.LastUser = 0
            ARecord.Aktualisierung = Now
        Catch ex As Exception
            bRet = True
        End Try

        ' Always returns True
        DoActualBimQty_NotExist = bRet
    End Function

    Private Function DoActualQtyEstimationsWithReferences(AReferences As List(Of clsQtyReference)) As Boolean
        Dim bRet As Boolean = True
        ' One estimation spans the whole reference list; its refresh call fills ItemAdresses with
        ' the addresses of estimations to recompute, and its result seeds the return value.
        Dim QtyEstimation As New clsQtyEstimation(TabMassenRecords, TabMasHeadRecords, AReferences)

        ' Constants come from clsConstants for PrjNr; an unknown project leaves PrjID at -1, so no
        ' constant values are found.
        QtyEstimation.Constants = New clsConstants(PrjNr)

        Try
            ' Refresh foreign qty references
            Dim ItemAdresses As New List(Of Integer)
            bRet = QtyEstimation.RefreshAllEstimationItemsWithReferencedAdr(ItemAdresses)

            For Each lAdr In ItemAdresses
                Dim itemQtyEstimation As New clsQtyEstimation(TabMassenRecords, TabMasHeadRecords, lAdr)
                Dim dTotalQty As Double

                ' Callers pass ModifiedQtyReferences itself as AReferences, so totals use the same
                ' list; a failed head save sets False, but the loop goes on with the next address.
                If itemQtyEstimation.GetTotalQty(dTotalQty, ModifiedQtyReferences) Then
                    itemQtyEstimation.TabMasHeadRecord.MasSumme = dTotalQty
                    itemQtyEstimation.TabMasHeadRecord.MasChanged = True
                    itemQtyEstimation.TabMasHeadRecord.Aktualisierung = Now
                    itemQtyEstimation.TabMasHeadRecord.LastUser = 0
                    Try
                        itemQtyEstimation.TabMasHeadRecord.Speichern()
                    Catch ex As Exception
                        bRet = False
                    End Try
                End If
            Next
        Catch ex As Exception
            ' Any other exception ends the loop and returns False; heads saved earlier stay saved.
            bRet = False
        Finally
            QtyEstimation = Nothing
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Elements are separated by Chr(158), and empty elements are skipped. For example,
    ''' "12|A1|3.5" &amp; Chr(158) &amp; "14|B2|0" gives two references.
    ''' </summary>
    Private Function DoActualQtyEstimationsForForeignReferences(AForeignReferences As String) As Boolean
        Dim references As New Collection

        ' References are packed and grouped in AForeignReferences.
        ' Each element of the list contains in order the ID, the estimation adress
        ' and the referenced value, separated by a '|'
        For Each reference In Split(AForeignReferences & Chr(BP_SEP_ITEM), Chr(BP_SEP_ITEM))
            If reference <> "" Then
                ' The raw element string is the Collection key, so an identical element given
                ' twice yields one reference.
                If Not references.Contains(reference) Then
                    ' The appended "|" adds a trailing empty piece; for "12|A1|3.5", comps is
                    ' {"12","A1","3.5",""}, and Val gives 12 and 3.5.
                    Dim comps() As String = Split(reference & "|", "|")
                    Dim iID As Integer = Val(comps(0))
                    Dim sMas As String = comps(1)
                    Dim dValue As Double = Val(comps(2))

                    references.Add(New clsQtyReference() With {.ID = iID, .MasAdr = sMas, .Value = dValue}, reference)
                End If
            End If
        Next

        ' The deduplicated references replace the list in first-seen order before propagation.
        ModifiedQtyReferences.Clear()
        For Each reference In references
            ModifiedQtyReferences.Add(reference)
        Next

        Return DoActualQtyEstimationsWithReferences(ModifiedQtyReferences)
    End Function

End Class ' clsBimQtyUpdater
