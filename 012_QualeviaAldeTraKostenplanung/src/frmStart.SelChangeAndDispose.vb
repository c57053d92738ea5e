' Swaps the picture in the grid's "NR" column so that the selected detail rows show a "_markedrow"
' variant of their icon, and rows that are no longer selected get their plain icon back. The
' selection-change handler keeps the previous selection in the form field
' lastRowsCollectionSelectedLast, so each call can compare old and new rows and touch only those.
' A development-only helper shows information in message boxes, and the designer-pattern Dispose
' releases the form's components.
#Region "Imports"


Imports BPCoreLib
Imports C1.Framework
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports System.Drawing.Imaging

Imports EleKatBase
Imports bpAVA_ProKos

#End Region ' Imports

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Variablen"

#End Region ' Variablen

    ''' <summary>
    ''' Works in three steps: it gathers the rows selected now, restores the plain icon on rows
    ''' selected last time, then puts the marked icon on rows selected now. Because restoring runs
    ''' before marking for each row, a row that stays selected ends up marked.
    ''' </summary>
    Private Sub C1FlexGridClassicDetail_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles C1FlexGridClassicDetail.SelChange
        ' Other code can set this flag to stop icon updates, for example while the grid is being
        ' refilled.
        If Not bDoNootTrigger_C1FlexGridClassicDetail_SelChange Then
            Dim oFlex As C1.Win.C1FlexGrid.C1FlexGrid = Me.C1FlexGridClassicDetail
            Dim CurAktBKBNet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
            Dim lColIndexNR As Integer = Me.C1FlexGridClassicDetail.ColIndex("NR")
            ' A missing "NR" column gives a negative index and the handler does nothing. Column 0
            ' is excluded as well.
            If lColIndexNR > 0 Then
                Dim sel As CellRange = Nothing
                sel = DirectCast(oFlex, C1.Win.C1FlexGrid.C1FlexGridBase).Selection

                Dim lastRowsCollectionSelected As New Dictionary(Of Integer, Integer)()

                ' The range selection counts only if it covers the "NR" column. The keys are row
                ' indices, so a range from row 3 to row 5 adds 3, 4 and 5.
                If sel.IsValid AndAlso lColIndexNR >= sel.c1 AndAlso lColIndexNR <= sel.c2 Then
                    For lRow As Integer = sel.r1 To sel.r2
                        lastRowsCollectionSelected.Add(lRow, lRow)
                    Next lRow
                End If

                ' Explicitly selected rows take precedence, so they replace any rows taken from
                ' the range. If neither source yields a row, the set stays empty and every row
                ' that was marked before is reset.
                If DirectCast(oFlex, C1.Win.C1FlexGrid.C1FlexGridBase).Rows.Selected IsNot Nothing AndAlso DirectCast(oFlex, C1.Win.C1FlexGrid.C1FlexGridBase).Rows.Selected.Count >= 1 Then
                    lastRowsCollectionSelected.Clear()
                    For Each rowLoop As C1.Win.C1FlexGrid.Row In DirectCast(oFlex, C1.Win.C1FlexGrid.C1FlexGridBase).Rows.Selected
                        lastRowsCollectionSelected.Add(rowLoop.Index, rowLoop.Index)
                    Next rowLoop
                End If

                ' Every row is checked, but only rows whose UserData starts with "D" get a
                ' picture. The key looks up the detail object in the current BKBNet's detail
                ' collection.
                For Each loopRowObject As C1.Win.C1FlexGrid.Row In DirectCast(oFlex, C1.Win.C1FlexGrid.C1FlexGridBase).Rows
                    Dim loopRowIndex As Integer = loopRowObject.Index ' Mengen- oder VT-Position-Zeile

                    ' This is the restore step for rows that were in the previous selection.
                    If Me.lastRowsCollectionSelectedLast.ContainsKey(loopRowIndex) AndAlso loopRowObject.UserData IsNot Nothing Then
                        Dim lastValue As String = loopRowObject.UserData.ToString()
                        If lastValue.StartsWith("D") Then ' Detail
                            Dim DetailObj As cKoBKBNetDetail = DirectCast(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Item(lastValue), cKoBKBNetDetail)
                            If DetailObj IsNot Nothing Then
                                ' Only DINNR details and FRENR details whose FRENRTyp is not
                                ' "POSITION" get an icon. Other rows keep their picture.
                                If DetailObj.Kennung = "DINNR" OrElse (DetailObj.Kennung = "FRENR" AndAlso DetailObj.FRENRTyp <> "POSITION") Then
                                    Dim ImageKey As String = "flex_dinnr"
                                    If DetailObj.Kennung = "FRENR" Then
                                        ImageKey = "flex_dinnrfre"
                                    End If

                                    ' An icon is chosen in priority order: a computed estimate
                                    ' (GPSchaetzErrechnet) comes first, then the LB layout
                                    ' (NachLBoderDIN starts with "LB"), then the base key. The
                                    ' FRENR keys carry the "fre" suffix. Example: a FRENR row that
                                    ' is not computed, with NachLBoderDIN "LB…", gets
                                    ' "flex_lbfre".
                                    Dim bSollenEinzelneGPreiseMitLB_UntersetztWerden As Boolean = (CurAktBKBNet.NachLBoderDIN.StartsWith("LB"))  ' Endlos >KostenGruppeColInit>GetImageKeyNET>FunktionenNET.MengenPosSollenEinzelneGPreiseMitLB_UntersetztWerdenNET<GetProgSettingsNET>KostenGruppeColInit
                                    If DetailObj.Kennung = "DINNR" Then
                                        If DetailObj.GPSchaetzErrechnet Then
                                            ImageKey = ("flex_kgsum")
                                        ElseIf bSollenEinzelneGPreiseMitLB_UntersetztWerden Then
                                            ImageKey = ("flex_lb")
                                        End If
                                    End If
                                    If DetailObj.Kennung = "FRENR" Then
                                        If DetailObj.GPSchaetzErrechnet Then
                                            ImageKey = ("flex_kgsumfre")
                                        ElseIf bSollenEinzelneGPreiseMitLB_UntersetztWerden Then
                                            ImageKey = ("flex_lbfre")
                                        End If
                                    End If

                                    ' This sets the picture of the single "NR" cell in this row,
                                    ' using the key looked up in imlFlex.
                                    C1FlexGridClassicDetail.Cell(CellPropertySettings.flexcpPicture, loopRowIndex, lColIndexNR, loopRowIndex, lColIndexNR) = Me.imlFlex.Images(ImageKey)
                                End If
                            End If
                        End If
                    End If

                    ' This is the marking step. It picks the same base key as the restore step, so
                    ' the marked icon always matches the row's plain icon.
                    If lastRowsCollectionSelected.ContainsKey(loopRowIndex) AndAlso loopRowObject.UserData IsNot Nothing Then
                        Dim lCurValue As String = loopRowObject.UserData.ToString()
                        If lCurValue.StartsWith("D") Then ' Detail
                            Dim DetailObj As cKoBKBNetDetail = DirectCast(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol.Item(lCurValue), cKoBKBNetDetail)
                            If DetailObj IsNot Nothing Then
                                If DetailObj.Kennung = "DINNR" OrElse (DetailObj.Kennung = "FRENR" AndAlso DetailObj.FRENRTyp <> "POSITION") Then
                                    Dim ImageKey As String = "flex_dinnr"
                                    If DetailObj.Kennung = "FRENR" Then
                                        ImageKey = "flex_dinnrfre"
                                    End If

                                    Dim bSollenEinzelneGPreiseMitLB_UntersetztWerden As Boolean = (CurAktBKBNet.NachLBoderDIN.StartsWith("LB"))
                                    ' For FRENR rows this sets the DINNR key first. The FRENR
                                    ' block below then overwrites it, so FRENR rows still end up
                                    ' with the "fre" key.
                                    If DetailObj.Kennung = "DINNR" OrElse DetailObj.Kennung = "FRENR" Then
                                        If DetailObj.GPSchaetzErrechnet Then
                                            ImageKey = ("flex_kgsum")
                                        ElseIf bSollenEinzelneGPreiseMitLB_UntersetztWerden Then
                                            ImageKey = ("flex_lb")
                                        End If
                                    End If

                                    If DetailObj.Kennung = "FRENR" Then
                                        If DetailObj.GPSchaetzErrechnet Then
                                            ImageKey = ("flex_kgsumfre")
                                        ElseIf bSollenEinzelneGPreiseMitLB_UntersetztWerden Then
                                            ImageKey = ("flex_lbfre")
                                        End If
                                    End If

                                    ' Example: a computed DINNR row gets "flex_kgsum_markedrow".
                                    ' imlFlex must hold a "_markedrow" variant for every base key.
                                    ImageKey += "_markedrow" ' Für markierte Zeile !!!
                                    C1FlexGridClassicDetail.Cell(CellPropertySettings.flexcpPicture, loopRowIndex, lColIndexNR, loopRowIndex, lColIndexNR) = Me.imlFlex.Images(ImageKey)
                                End If
                            End If
                        End If
                    End If
                Next loopRowObject ' Aller Rows

                ' The current selection becomes the baseline for the next call. That call uses it
                ' to restore these rows.
                Me.lastRowsCollectionSelectedLast = lastRowsCollectionSelected
            End If
        End If
    End Sub

    ''' <summary>
    ''' The dialogs appear only when the development flag or IsDesignNET() is true. In every other
    ''' case the function returns without any visible effect.
    ''' </summary>
    Private Function DUMMY_FUNCTION_4_TESTPURPOSE_ONLY() As Boolean
        Dim cbTestpurposeFunctionReturnValue As Boolean = True
        If FunktionenNET.bIstEntwicklungNET OrElse IsDesignNET() Then
            MsgBox("This Button is just visible 'cause u r working in bIstEntwicklungNET-Mode or in IsDebugNET-Mode!!!" & vbCrLf _
                   & "Its purpose is just to run some TEST-Code and therefore maybe useful for programmers only." & vbCrLf _
                   & "U should place the code u want to trigger by this RibbonButton, u just pressed, into the function:" & vbCrLf _
                   & "'DUMMY_FUNCTION_4_TESTPURPOSE_ONLY()'" & vbCrLf _
                   & "There this text u r just reading is placed in a MsgBox-Command although." & vbCrLf _
                   & "This function Is placed at the very-end of 'frmStart.vb'.",
                   MsgBoxStyle.Information, "Info for the programmer!!!")

            ' The second message appears only in the cost-estimate view and only if the current
            ' project, its BKBNet and its current detail all exist. It shows that detail's
            ' TextQuelle value in quotes.
            If Me.bIsKostenschaetzungView AndAlso KoProjektAktuell IsNot Nothing AndAlso KoProjektAktuell.KoBKBNetAktuell IsNot Nothing AndAlso KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell IsNot Nothing Then
                Dim oKoBKBNetDetailLoop As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                MsgBox("TextQuelle-Feldinhalt: """ & oKoBKBNetDetailLoop.TextQuelle & """")
            End If

        End If
        ' The result is True on every path, whether or not a dialog was shown.
        Return cbTestpurposeFunctionReturnValue
    End Function ' DUMMY_FUNCTION_4_TESTPURPOSE_ONLY

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit dispose. During finalization only the base
        ' class cleanup runs.
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call always runs, so the form's own resources are released even when there are
        ' no components.
        MyBase.Dispose(disposing)
    End Sub

#End Region ' Windows Form Designer generated code 

End Class ' frmStart
