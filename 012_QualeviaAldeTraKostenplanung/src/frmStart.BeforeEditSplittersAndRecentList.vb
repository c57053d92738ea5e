' Code behind the main form: it gates cell editing in the detail grid and lays out the split
' containers and grids on resize. It also launches the external KostenDIN276 program, starts a new
' cost estimate from a chosen cost group head, and fills the recent-work menu from stored BKBNet
' IDs. The Test… functions time try/catch and single versus block database writes and deletes,
' each bracketed by StartStopWatch1/EndStopWatch1 with the result written through ProgDebugOut.
' Shared form state ties the handlers together: KoProjektAktuell, WarDoppelklick, merkSelectedRows
' and colOfMnuLetzteArbeiten. init_mnuLASTFIVE builds the menu items that Fill_mnuLASTFIVE later
' fills.
Imports C1.Win.C1FlexGrid.Classic
Imports Qualevia.Allgemein.DB
Imports System.Threading
Imports Qualevia.AldeTra.KoBase

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Every check only ever sets e.Cancel to True, so their order does not matter, except for the
    ''' DIMENSION branch. That branch leaves the Sub early, before merkSelectedRows is rebuilt and
    ''' before WarDoppelklick is reset.
    ''' </summary>
    Private Sub C1FlexGridClassicDetail_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles C1FlexGridClassicDetail.BeforeEdit

        With Me.C1FlexGridClassicDetail

            If Not isNothing(KoProjektAktuell) Then
                If Not isNothing(KoProjektAktuell.KoBKBNetAktuell) Then
                    With KoProjektAktuell.KoBKBNetAktuell
                        ' The form's edit setting is handed to the current BKBNet right before its
                        ' IsReadOnly is queried.
                        .nKPL_EDIT_yes1_no2 = Me.nKPL_EDIT_yes1_no2

                        If .IsReadOnly Then
                            e.Cancel = True
                        End If
                    End With
                End If
            End If

            ' Tag keeps the cell text as it was before editing; it is written even when an earlier
            ' check has already cancelled the edit.
            .Tag = .TextMatrix(e.Row, e.Col)

            ' Cell back colours mark cells that must not be edited; the single-cell range
            ' e.Row/e.Col is compared by value against the lock colour.
            If .Cell(CellPropertySettings.flexcpBackColor, e.Row, e.Col, e.Row, e.Col).Equals(sperrFarbeFlex) Then
                e.Cancel = True
            End If

            ' Comparison columns use three colours (normal, alternate, current) and none of them
            ' may be edited.
            If .Cell(CellPropertySettings.flexcpBackColor, e.Row, e.Col, e.Row, e.Col).Equals(Me.vglSpaltenFarbeFlex) Then
                e.Cancel = True
            End If

            If .Cell(CellPropertySettings.flexcpBackColor, e.Row, e.Col, e.Row, e.Col).Equals(Me.vglSpaltenFarbeFlexAlternate) Then
                e.Cancel = True
            End If

            If .Cell(CellPropertySettings.flexcpBackColor, e.Row, e.Col, e.Row, e.Col).Equals(Me.vglSpaltenFarbeFlexAKTUELLE) Then
                e.Cancel = True
            End If

            ' Or evaluates both ColIndex calls; NR and BEZEICHNUNG are never editable.
            If e.Col = .ColIndex("NR") Or _
                e.Col = .ColIndex("BEZEICHNUNG") Then
                e.Cancel = True
            End If

            ' After a double click, a DIMENSION cell that already has text is not edited; an empty
            ' one is. Either way Exit Sub returns at once, so WarDoppelklick stays set; for any
            ' other column the flag is cleared.
            If WarDoppelklick Then
                Select Case .ColKey(e.Col)
                    Case "DIMENSION"
                        If .TextMatrix(e.Row, e.Col).ToString <> "" Then e.Cancel = True
                        Exit Sub
                End Select

                WarDoppelklick = False
            End If

        End With

        ' ReDim to -1 leaves an empty array, which is then filled with the other selected rows
        ' that are visible and not locked in the current column.
        ReDim merkSelectedRows(-1)
        With Me.C1FlexGridClassicDetail
            Dim min_Row As Integer = .Row
            Dim max_Row As Integer = .Row
            ' Worked example: Selection r1=7, r2=3 with current row 5 gives min 3, max 7, so rows
            ' 3, 4, 6 and 7 are checked; if row 6 is hidden, merkSelectedRows becomes {3, 4, 7}.
            ' With no valid selection the range is only the current row, which is skipped, so the
            ' array stays empty.
            If .Selection.IsValid Then
                min_Row = Math.Min(.Selection.r1, .Selection.r2)
                max_Row = Math.Max(.Selection.r1, .Selection.r2)
            End If
            Dim nCount As Integer = 0
            For i_Row As Integer = min_Row To max_Row
                If i_Row <> .Row AndAlso Not .RowHidden(i_Row) Then
                    If Not .Cell(CellPropertySettings.flexcpBackColor, i_Row, .Col).Equals(ModC1FlexNetC.sperrFarbeFlex) Then
                        ' The array grows by one slot per accepted row, keeping earlier entries.
                        ReDim Preserve merkSelectedRows(nCount)
                        merkSelectedRows(nCount) = i_Row
                        nCount = nCount + 1
                    End If
                End If
            Next i_Row
        End With

    End Sub

    ''' <summary>
    ''' Times parIterationen throw/catch rounds. The result is True once the Catch has run at least
    ''' once, and False when parIterationen is 0 or less.
    ''' </summary>
    Private Function TestTRY_MitExceptionAusloesung(ByVal parIterationen As Integer) As Boolean

        Dim ret As Boolean = False

        StartStopWatch1()

        For i As Integer = 1 To parIterationen
            Try
                Throw New System.Exception
            Catch
                ret = True
            End Try
        Next

        Dim msec As Long = EndStopWatch1()
        ProgDebugOut("Ellapsed Time for TestTRY_MitExceptionAusloesung()-Aufruf (" & parIterationen.ToString & "):" & GetStringOfDuration(msec, "msec"), False)

        Return (ret)

    End Function
    ''' <summary>
    ''' Baseline for the throw test: same loop without throwing, so the Catch never runs; it returns
    ''' False only when no iteration happens.
    ''' </summary>
    Private Function TestTRY_OhneExceptionAusloesung(ByVal parIterationen As Integer) As Boolean

        Dim ret As Boolean = False

        StartStopWatch1()

        For i As Integer = 1 To parIterationen
            Try
                ret = True
            Catch
                ret = True
            End Try
        Next

        Dim msec As Long = EndStopWatch1()
        ProgDebugOut("Ellapsed Time for TestTRY_OhneExceptionAusloesung()-Aufruf (" & parIterationen.ToString & "):" & GetStringOfDuration(msec, "msec"), False)

        Return (ret)

    End Function
    ''' <summary>
    ''' Same baseline with an added Finally branch, to time its cost.
    ''' </summary>
    Private Function TestTRY_OhneExceptionAusloesung_MitFinallyAst(ByVal parIterationen As Integer) As Boolean

        Dim ret As Boolean = False

        StartStopWatch1()

        For i As Integer = 1 To parIterationen
            Try
                ret = True
            Catch
                ret = True
            Finally
                ret = True
            End Try
        Next

        Dim msec As Long = EndStopWatch1()
        ProgDebugOut("Ellapsed Time for TestTRY_OhneExceptionAusloesung_MitFinallyAst()-Aufruf (" & parIterationen.ToString & "):" & GetStringOfDuration(msec, "msec"), False)

        Return (ret)

    End Function

    ''' <summary>
    ''' Saves each project on its own. ProNr is "ZZZZ" plus the counter padded to five digits: i=42
    ''' gives "ZZZZ00042", while i=123456 gives "ZZZZ123456" because PadLeft never truncates.
    ''' </summary>
    Private Function Test_Write_cBaseProjekt_Einzeln(ByVal parIterationen As Integer) As Collection

        Dim localColl As New Collection

        StartStopWatch1()

        For i As Integer = 1 To parIterationen
            Dim aProjekt As New cBaseProjekt
            aProjekt.ProNr = "ZZZZ" & i.ToString.PadLeft(5, "0"c)
            aProjekt.ProBez = aProjekt.ProNr
            aProjekt.Speichern()
            ' The key uses the ID held after Speichern, in the "ID" & ID form that
            ' Test_Delete_cBaseProjekt_Einzeln rebuilds to remove each entry.
            localColl.Add(aProjekt, "ID" & aProjekt.ID.ToString)
        Next

        Dim msec As Long = EndStopWatch1()
        ProgDebugOut("Ellapsed Time for Test_Write_cBaseProjekt_Einzeln()-Aufruf (" & parIterationen.ToString & "):" & GetStringOfDuration(msec, "msec"), False)

        Return (localColl)

    End Function

    ''' <summary>
    ''' Builds all projects in memory first and writes them in one InsertSingleDBObjColl call, with
    ''' parNoFillID passed through. The collection is keyed "PRONR" &amp; ProNr, not by ID as in the
    ''' single-save variant.
    ''' </summary>
    Private Function Test_Write_cBaseProjekt_OnBlock(ByVal parIterationen As Integer, ByVal parNoFillID As Boolean) As Collection

        Dim localColl As New Collection

        StartStopWatch1()

        For i As Integer = 1 To parIterationen
            Dim aProjekt As New cBaseProjekt
            aProjekt.ProNr = "ZZZZ" & i.ToString.PadLeft(5, "0"c)
            aProjekt.ProBez = aProjekt.ProNr
            localColl.Add(aProjekt, "PRONR" & aProjekt.ProNr.ToString)
        Next

        BPDBEngine.InsertSingleDBObjColl(localColl, parNoFillID)

        Dim msec As Long = EndStopWatch1()
        ProgDebugOut("Ellapsed Time for Test_Write_cBaseProjekt_OnBlock()-Aufruf (" & parIterationen.ToString & "):" & GetStringOfDuration(msec, "msec"), False)

        Return (localColl)

    End Function
    Private Function Test_Delete_cBaseProjekt_Einzeln(ByVal parCollection As Collection) As Integer

        Dim localColl As New Collection

        ' This assignment makes localColl the caller's collection itself; the New Collection above
        ' is dropped, and entries removed here are gone for the caller too.
        localColl = parCollection

        StartStopWatch1()

        Dim deleteCount As Integer
        deleteCount = 0

        ' Each project is deleted in its own call. deleteCount counts loop passes, and the key is
        ' rebuilt in the "ID" & ID form used by Test_Write_cBaseProjekt_Einzeln.
        For Each aProjekt As cBaseProjekt In localColl
            deleteCount = deleteCount + 1
            Dim key As String = "ID" & aProjekt.ID.ToString
            aProjekt.Loeschen()
            localColl.Remove(key)
        Next

        Dim msec As Long = EndStopWatch1()
        ProgDebugOut("Ellapsed Time for Test_Delete_cBaseProjekt_Einzeln()-Aufruf (" & deleteCount.ToString & "):" & GetStringOfDuration(msec, "msec"), False)

        ' Any entry still left in the collection after the loop is reported as not deleted.
        If localColl.Count > 0 Then
            ProgDebugOut("Es konnten nicht alle erzeugten Projekte gelöscht werden!!!", False)
        End If

        Return (deleteCount)

    End Function

    ''' <summary>
    ''' Block delete through one DeleteSingleDBObjColl call. deleteCount is the count taken before
    ''' that call, and the leftover check reads the same collection afterwards.
    ''' </summary>
    Private Function Test_Delete_cBaseProjekt_OnBlock(ByVal parCollection As Collection, ByVal parPrimKeyFilledStrict As Boolean) As Integer

        Dim localColl As New Collection

        localColl = parCollection

        StartStopWatch1()

        Dim deleteCount As Integer
        deleteCount = parCollection.Count

        BPDBEngine.DeleteSingleDBObjColl(localColl, parPrimKeyFilledStrict, True)

        Dim msec As Long = EndStopWatch1()
        ProgDebugOut("Ellapsed Time for Test_Delete_cBaseProjekt_Einzeln()-Aufruf (" & deleteCount.ToString & "):" & GetStringOfDuration(msec, "msec"), False)

        If localColl.Count > 0 Then
            ProgDebugOut("Es konnten nicht alle erzeugten Projekte gelöscht werden!!!", False)
        End If

        Return (deleteCount)

    End Function

    ''' <summary>
    ''' Returns silently without a current project or with an ID of 0 or less. The missing
    ''' element-calculation message is checked first, so it can appear even when the ID would later
    ''' stop the call.
    ''' </summary>
    Private Sub call_KostenDIN276()
        If isNothing(KoProjektAktuell) Then Exit Sub

        Dim aKoProjekt As cKoProjekt = KoProjektAktuell

        If Not aKoProjekt.HatBKBNetOF(cKoKostenGrpHead.NachElemente) Then
            MsgBox(Trt("Für dieses Projekt existiert keine Elementkalkulation."), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("KostenDIN276"))
            Exit Sub
        End If
        Dim parProID As Integer = aKoProjekt.ID
        If parProID <= 0 Then Exit Sub

        ' The argument string is "ELE" plus the project ID, with "|" and the BKBNet ID appended
        ' only for an element-based estimate that has a positive ID. Example: project 17 with
        ' BKBNet 230 gives "ELE17|230"; otherwise "ELE17".
        Dim strParams As String = "ELE" & parProID.ToString
        If Not isNothing(aKoProjekt.KoBKBNetAktuell) Then
            With aKoProjekt.KoBKBNetAktuell
                If .IsSchaetzungNachELEMENTE Then
                    Dim parBkbNetID As Integer = .ID
                    If parBkbNetID > 0 Then
                        strParams = strParams & "|" & parBkbNetID.ToString
                    End If
                End If

            End With
        End If

        Dim pathWinProgDir As String = WinPfad("PROGRAMM", False)

        ' The exe name is appended straight to the returned program path, with no separator added.
        Dim prog_KostenDIN276 As String = pathWinProgDir & "KostenDIN276.exe"

        Dim si As New ProcessStartInfo(prog_KostenDIN276, strParams)

        ' The process is started through the shell and not waited for; the form carries on at
        ' once.
        si.UseShellExecute = True

        si.WindowStyle = ProcessWindowStyle.Normal
        Process.Start(si)
    End Sub

    ''' <summary>
    ''' Offers the cost group heads with VonKunde = TRUE, sorted by Name, in a single-select dialog
    ''' without edit, delete or new. The picked head is reloaded by ID and its Name is passed to
    ''' neuKostenschaetzung as the estimate text.
    ''' </summary>
    Private Sub neuKostenschaetzungNachEigeneMitWahl()

        Dim condition As String = "[VonKunde] = TRUE"
        Dim order As String = "[Name]"

        Dim dummy_KoKostenGrpHead As New cKoKostenGrpHead

        Dim KoKostenGrpHeads As Collection = BPDBEngine.GetObjectResultColl(dummy_KoKostenGrpHead.FullDatabaseName, dummy_KoKostenGrpHead.GetType, condition, order, Nothing, Nothing)

        Dim AuswahlColl As New Collection

        AuswahlColl.Clear()

        Dim vglName As String = KoProjektAktuell.KGFrei_Name1
        Dim vglID As Integer = 0

        ' Heads with an ID of 0 or less are skipped. Keys are "I" plus the ID.
        For Each aKoKostenGrpHead As cKoKostenGrpHead In KoKostenGrpHeads
            If aKoKostenGrpHead.ID > 0 Then
                AuswahlColl.Add(aKoKostenGrpHead, "I" & CStr(aKoKostenGrpHead.ID))

                ' The head whose Name equals the project's KGFrei_Name1 is preselected; when
                ' several match, the last one wins, and an empty name preselects nothing (vglID
                ' 0).
                If vglName <> "" AndAlso aKoKostenGrpHead.Name = vglName Then
                    vglID = aKoKostenGrpHead.ID
                End If
            End If
        Next

        If AuswahlColl.Count > 0 Then
            Dim AuswahlFrm As New frmAuswahl
            AuswahlFrm.bWithEdit = False
            AuswahlFrm.bWithDelete = False
            AuswahlFrm.bWithNeu = False
            AuswahlFrm.bWithMultilineSelect = False

            AuswahlFrm.lIDToPositionTo = vglID
            AuswahlFrm.typeOfObjects = GetType(cKoKostenGrpHead)
            AuswahlFrm.CollOfSingleDBObjects = AuswahlColl

            AuswahlFrm.ShowDialog()

            ' A RetID of 0 or less means nothing was picked, and nothing happens.
            If AuswahlFrm.RetID > 0 Then
                Dim aKoKostenGrpHead As New cKoKostenGrpHead
                aKoKostenGrpHead.ID = AuswahlFrm.RetID
                aKoKostenGrpHead.Laden()
                ' An ID of 0 or less after Laden is treated as not found and reported.
                If aKoKostenGrpHead.ID > 0 Then
                    Dim txtKSchaetzung As String = aKoKostenGrpHead.Name
                    Dim txtZusage As String = ""
                    Dim txtZust As String = ""
                    ' Fixed arguments for neuKostenschaetzung: only InLeuchteBemasseungUebernehmen
                    ' and InAktuelleKSUebernehmen are True; the texts for Zusage and Zust are
                    ' empty.
                    Dim IstFreigegeben As Boolean = False
                    Dim IstDefinitiveKostenschaetzung As Boolean = False
                    Dim InLeuchteBemasseungUebernehmen As Boolean = True
                    Dim InAktuelleKSUebernehmen As Boolean = True
                    Dim nichtUebernehmen As Boolean = False

                    Dim nichtBeeinflussen As Boolean = False

                    neuKostenschaetzung(txtKSchaetzung, txtZusage, txtZust, IstFreigegeben, IstDefinitiveKostenschaetzung, InLeuchteBemasseungUebernehmen, InAktuelleKSUebernehmen, nichtUebernehmen, nichtBeeinflussen)
                Else
                    MsgBox("neuKostenschaetzungNachEigeneMitWahl: cKoKostenGrpHead nicht gefunden", MsgBoxStyle.Information + MsgBoxStyle.SystemModal, GlobalAppName)
                End If
            End If
        Else
            MsgBox(Trt("Keine eigenen KGs vorhanden!"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt(GlobalAppName))
        End If

    End Sub

    ''' <summary>
    ''' Shows the raw PLZ_ORT rows in the selection dialog as hashtables rather than loaded objects,
    ''' then loads the chosen row by ID and displays ID, PLZ and Ort. An empty result shows nothing.
    ''' </summary>
    Private Sub PLZTest()
        Dim dummyPLZOrt As New cKoPLZ_ORT

        Dim localCollOfHashtable As System.Collections.Generic.List(Of System.Collections.Hashtable)

        Const sqlStatement As String = "SELECT ID, PLZ, Ort FROM PLZ_ORT ORDER BY PLZ"

        localCollOfHashtable = BPDBEngine.SetUpSELECT(dummyPLZOrt.FullDatabaseName, sqlStatement)

        If localCollOfHashtable.Count > 0 Then
            Dim auswahlView As New frmAuswahl

            auswahlView.CollOfHashtable = localCollOfHashtable
            auswahlView.typeOfObjects = dummyPLZOrt.GetType

            auswahlView.ShowDialog()

            Dim ret As Integer = auswahlView.RetID
            If ret > 0 Then
                dummyPLZOrt.ID = ret
                dummyPLZOrt.Laden()
                Dim AktPLZ As String = dummyPLZOrt.PLZ
                Dim AktOrt As String = dummyPLZOrt.Ort
                MsgBox("Auswahl ID: " & ret & " PLZ: " & AktPLZ & " Ort: " & AktOrt)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The detail grid fills Panel1 below its heading label. When comparison columns are shown, 154
    ''' px at the bottom go to the info group box, inset by leftOfs on each side.
    ''' </summary>
    Private Sub SplitConHorzUnten_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitConHorzUnten.Resize

        Try
            Const leftOfs As Integer = 10
            Dim nGrpBoxVglProsHeight As Integer = 0

            If thereAreVglProsEingeblendet() Then
                ' Worked example: Panel1 height 600 with a 20 px label gives a grid of
                ' 600-20-154=426. The box top is 20+426+10=456 and its height 154-20=134, ending
                ' 10 px above the panel's bottom.
                nGrpBoxVglProsHeight = 154
                ' This height is overwritten below with the inset value.
                Me.grpBoxINFOVglPros.Height = nGrpBoxVglProsHeight
            End If

            Me.C1FlexGridClassicDetail.Left = Me.lblUeberschriftGridDetail.Left
            Me.C1FlexGridClassicDetail.Top = Me.lblUeberschriftGridDetail.Height
            Me.C1FlexGridClassicDetail.Height = Me.SplitConHorzUnten.Panel1.Height - Me.lblUeberschriftGridDetail.Height - nGrpBoxVglProsHeight
            Me.C1FlexGridClassicDetail.Width = Me.lblUeberschriftGridDetail.Width

            If nGrpBoxVglProsHeight > 0 Then
                Me.grpBoxINFOVglPros.Left = Me.C1FlexGridClassicDetail.Left + leftOfs
                Me.grpBoxINFOVglPros.Top = Me.C1FlexGridClassicDetail.Top + Me.C1FlexGridClassicDetail.Height + leftOfs
                Me.grpBoxINFOVglPros.Height = nGrpBoxVglProsHeight - 2 * leftOfs
                Me.grpBoxINFOVglPros.Width = Me.C1FlexGridClassicDetail.Width - 2 * leftOfs
                Me.grpBoxINFOVglPros.Visible = True
            Else
                Me.grpBoxINFOVglPros.Visible = False
            End If
        Catch e1 As Exception

        End Try

    End Sub

    ''' <summary>
    ''' True if any non-fixed column key starts with "$GPSCHAETZVGL". Without a current project or
    ''' BKBNet it returns False, whatever columns the grid has.
    ''' </summary>
    Private Function thereAreVglProsEingeblendet() As Boolean
        thereAreVglProsEingeblendet = False

        If isNothing(KoProjektAktuell) Then Exit Function
        If isNothing(KoProjektAktuell.KoBKBNetAktuell) Then Exit Function

        With C1FlexGridClassicDetail
            For i As Integer = .FixedCols To .Cols - 1
                If .ColKey(i).StartsWith("$GPSCHAETZVGL") Then
                    thereAreVglProsEingeblendet = True
                    Exit For
                End If
            Next
        End With
    End Function

    Private Sub SplitConHorzUnten_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitConHorzUnten.SplitterMoved
        ' The resize handler ignores its arguments, so Nothing is passed.
        SplitConHorzUnten_Resize(Nothing, Nothing)
    End Sub

    Private Sub SplitConHorzMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitConHorzMain.Resize

        Try

            ' The DIN-number grid fills the main upper panel below its heading label.
            Me.C1FlexGridClassicNachDINNR.Left = Me.lblUeberschriftGridNachDINNR.Left
            Me.C1FlexGridClassicNachDINNR.Top = Me.lblUeberschriftGridNachDINNR.Height
            Me.C1FlexGridClassicNachDINNR.Height = Me.SplitConHorzMain.Panel1.Height - Me.lblUeberschriftGridNachDINNR.Height
            Me.C1FlexGridClassicNachDINNR.Width = Me.lblUeberschriftGridNachDINNR.Width

            ' Detaching the lower splitter's SplitterMoved handler keeps the SplitterDistance
            ' assignments below from re-entering the lower layout; the Finally re-attaches it even
            ' if an assignment throws.
            RemoveHandler SplitConHorzUnten.SplitterMoved, AddressOf SplitConHorzUnten_SplitterMoved ' wirkt wie ein Lock
            Try

            Dim tempUnterenBereichEinblenden As Integer = 0

            ' When the lower area is enabled, the splitter is placed the height of the budget
            ' label plus budget grid above the container's bottom edge. Example: container height
            ' 500, label 20, grid 80 gives distance 400; otherwise the distance is Height-1.
            If Me.mnuUnterenBereichEinblenden.Checked Then
                tempUnterenBereichEinblenden = Me.lblUeberschriftGridBudgetBuffer.Height + Me.C1FlexBudgetPuffer.Height
                Me.SplitConHorzUnten.SplitterDistance = Me.SplitConHorzUnten.Height - tempUnterenBereichEinblenden
            Else
                tempUnterenBereichEinblenden = 1
                Me.SplitConHorzUnten.SplitterDistance = Me.SplitConHorzUnten.Height - tempUnterenBereichEinblenden
            End If

            Finally
                AddHandler SplitConHorzUnten.SplitterMoved, AddressOf SplitConHorzUnten_SplitterMoved
            End Try
        Catch e1 As Exception

        End Try

    End Sub

    Private Sub SplitConHorzMain_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitConHorzMain.SplitterMoved

        ' For an element-based estimate the upper panel is kept collapsed by forcing the distance
        ' to 1; in every other case the main layout is redone.
        If Not isNothing(KoProjektAktuell) AndAlso Not isNothing(KoProjektAktuell.KoBKBNetAktuell) AndAlso KoProjektAktuell.KoBKBNetAktuell.IsSchaetzungNachELEMENTE Then
            Me.SplitConHorzMain.SplitterDistance = 1
        Else
            SplitConHorzMain_Resize(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' The comparison grid fills PanelKoVgl below its heading label; errors are ignored.
    ''' </summary>
    Private Sub PanelKoVgl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelKoVgl.Resize

        Try
            Me.C1FlexGridClassicVgl.Left = Me.lblUeberschriftGridVgl.Left
            Me.C1FlexGridClassicVgl.Top = Me.lblUeberschriftGridVgl.Height
            Me.C1FlexGridClassicVgl.Height = Me.PanelKoVgl.Height - Me.lblUeberschriftGridVgl.Height
            Me.C1FlexGridClassicVgl.Width = Me.lblUeberschriftGridVgl.Width
        Catch e1 As Exception

        End Try
    End Sub

#Region "Menü und Symbolleisten"

    Private Sub TSBCloseApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBCloseApp.Click
        Me.Close()
    End Sub

    Private Sub TSDDBNeu_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSDDBNeu.DropDownOpening
        ' The drop-down items are rearranged each time the menu opens.
        umhaengenMenu_TSDDBNeu()
    End Sub

    Private Sub mnuProjekt_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuProjekt.DropDownOpening
        umhaengenMenu_mnuProjekt()
        ' The recent-work entries are rebuilt on every opening, so stored changes show up at once.
        Fill_mnuLASTFIVE()
    End Sub

    ''' <summary>
    ''' Builds _maxLetzteArbeiten empty menu items, named "mnuLASTFIVE" plus a two-digit index (i=3
    ''' gives "mnuLASTFIVE03", i=12 gives "mnuLASTFIVE12"). Both lists are cleared first, so
    ''' repeated calls do not pile up items.
    ''' </summary>
    Private Sub init_mnuLASTFIVE()

        mnuLetzteArbeiten.DropDownItems.Clear()
        Me.colOfMnuLetzteArbeiten.Clear()

        For i As Integer = 1 To _maxLetzteArbeiten
            Dim tsButton As New System.Windows.Forms.ToolStripMenuItem
            Dim name As String = "mnuLASTFIVE" & IIf(i < 10, "0", "").ToString

            tsButton.Name = name & i.ToString

            ' The name serves as placeholder text until Fill_mnuLASTFIVE sets the real text.
            tsButton.Text = tsButton.Name

            AddHandler tsButton.Click, AddressOf mnuLASTFIVEX_Click
            AddHandler tsButton.MouseDown, AddressOf mnuLASTFIVEX_MouseDown

            mnuLetzteArbeiten.DropDownItems.Add(tsButton)

            Me.colOfMnuLetzteArbeiten.Add(tsButton)
        Next

    End Sub

    ''' <summary>
    ''' Each slot's setting holds a BKBNet ID, and a leading "-" marks it as pinned. Slot n is read
    ''' under the key "LASTFIVE_" plus n padded to two digits.
    ''' </summary>
    Private Sub Fill_mnuLASTFIVE()

        Dim collToPassOnToFrmRec As New Collection

        For Each aMenuItemLastFive As System.Windows.Forms.ToolStripMenuItem In colOfMnuLetzteArbeiten
            ' Tag 0 means empty; resetting it here keeps slots without a matching record hidden.
            aMenuItemLastFive.Tag = 0
        Next

        Dim maxCount As Integer = Me.colOfMnuLetzteArbeiten.Count

        Dim aBKBNetIDArr() As String
        ' With no menu items the array is empty and both loops do nothing.
        ReDim aBKBNetIDArr(maxCount - 1)

        For i As Integer = 0 To maxCount - 1
            Dim KeyName As String = "LASTFIVE_" & IIf(i + 1 < 10, "0", "").ToString
            aBKBNetIDArr(i) = Bechwin_Eintrag(GlobalAppName, KeyName & (i + 1).ToString, "")
        Next

        Dim sqlWhere_BKBNETID As String = ""
        For lInx As Integer = 0 To maxCount - 1
            ' Empty or non-numeric entries are skipped; "-57" counts as numeric.
            If IsNumeric(aBKBNetIDArr(lInx)) Then
                sqlWhere_BKBNETID = sqlWhere_BKBNETID & aBKBNetIDArr(lInx) & ","
            End If
        Next

        ' The query runs only when at least one numeric ID was collected. The trailing comma is
        ' cut off and all minus signs are removed for the IN list.
        If sqlWhere_BKBNETID.EndsWith(",") Then
            sqlWhere_BKBNETID = sqlWhere_BKBNETID.Substring(0, sqlWhere_BKBNETID.Length - 1)
            sqlWhere_BKBNETID = sqlWhere_BKBNETID.Replace("-", "")

            Dim sqlCompleteStatement As String = "SELECT Projekt.ProNr AS PRONR, BKBNet.ID AS BKBNETID, BKBNet.Bezeichnung AS BKBNETBEZEICHNUNG FROM BKBNet INNER JOIN Projekt ON BKBNet.ProjektID = Projekt.ID WHERE BKBNet.ID IN (" & sqlWhere_BKBNETID & ")"

            Dim thisColl As List(Of Hashtable)
            Dim dummy As New cBaseProjekt
            thisColl = BPDBEngine.SetUpSELECT(dummy.FullDatabaseName, sqlCompleteStatement)

            If thisColl.Count > 0 Then
                For Each aHashTable As Hashtable In thisColl
                    Dim PRONR As String = aHashTable(("PRONR").ToUpper).ToString
                    Dim BKBNETID As Integer = CInt(aHashTable("BKBNETID"))
                    Dim BKBNETID_BEZEICHNUNG As String = aHashTable(("BKBNETBEZEICHNUNG").ToUpper).ToString

                    Dim gepinnt As String = Trt("Rechtsklick zum Fixieren")

                    For lInx As Integer = 0 To maxCount - 1
                        ' Each returned row goes to the first slot whose stored value, sign
                        ' removed, equals its ID. If one ID sits in two slots, the second keeps
                        ' Tag 0 and stays hidden.
                        If aBKBNetIDArr(lInx).Replace("-", "") = BKBNETID.ToString Then
                            Dim akt_ToolItem As System.Windows.Forms.ToolStripMenuItem

                            akt_ToolItem = CType(colOfMnuLetzteArbeiten(lInx + 1), System.Windows.Forms.ToolStripMenuItem)

                            ' Tag gets the ID with the stored sign. Example: slot 2 stored "-57"
                            ' gives Tag -57 and the text "PRONR -> Bezeichnung".
                            akt_ToolItem.Tag = BKBNETID * Integer.Parse(IIf(aBKBNetIDArr(lInx).StartsWith("-"), "-1", "1").ToString)
                            akt_ToolItem.Text = PRONR & " -> " & BKBNETID_BEZEICHNUNG
                            akt_ToolItem.ToolTipText = gepinnt

                            Exit For
                        End If
                    Next lInx

                Next
            End If
        End If

        For Each aMenuItemLastFive As System.Windows.Forms.ToolStripMenuItem In colOfMnuLetzteArbeiten
            If CInt(aMenuItemLastFive.Tag) = 0 Then      ' nicht definiert
                aMenuItemLastFive.Visible = False
                aMenuItemLastFive.Enabled = False
            Else
                ' A positive Tag shows the unpinned image and a negative one the pinned image.
                If CInt(aMenuItemLastFive.Tag) > 0 Then
                    aMenuItemLastFive.Image = My.Resources.ribbonUnpinned
                Else
                    aMenuItemLastFive.Image = My.Resources.ribbonPinned
                End If

                aMenuItemLastFive.Visible = True
                aMenuItemLastFive.Enabled = True
                collToPassOnToFrmRec.Add(aMenuItemLastFive)
            End If
        Next

        ' The visible items are handed to RecentDocumentList together with the ribbon's right-pane
        ' items and the load and pin/unpin callbacks.
        Dim RecentDocumentList As New RecentDocumentList(Me.C1Ribbon1.ApplicationMenu.RightPaneItems, collToPassOnToFrmRec, AddressOf RibbonButtonLoadBKBNetByRibbon, AddressOf RibbonButtonPinUnPinBKBNetByRibbon)

    End Sub
    Private Sub mnuDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDrucken.Click
        ' Printing goes straight to druckeAktSchaetzung.
        druckeAktSchaetzung()
    End Sub
#End Region

End Class
