' Drives the print, quick-print, copy, restore and list-editing actions of the main form's
' cost-estimate workspace. The view flags bIsKostenschaetzungView and bIsZusammenfassungView
' choose what gets printed. The estimate view opens a print dialog, the overview view quick-prints
' the comparison grid, and the quick-print menu item first walks down to the focused grid. Every
' quick print builds a title and a file name from the project directory, project number, a list
' label and today's date. A stored setting can drop zero-value rows of the detail grid from the
' print; they are passed as a semicolon-separated list of row indices. Copying creates a new
' estimate with the source's basis, gross/net mode and currency, carries over two flags, copies
' the contents into it and then refills the grid.
Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    Private dd As Boolean

    ''' <summary>
    ''' In the estimate view this shows frmDruck modally with a currency and heading taken from the
    ''' current estimate. In the overview view it quick-prints the comparison grid. In any other
    ''' view it only shows a hint to activate an estimate first.
    ''' </summary>
    Private Sub druckeAktSchaetzung()
        If bIsKostenschaetzungView Then
            Dim frmDruck As New frmDruck
            ' When no project or no estimate is current, the dialog still opens, just without
            ' currency and heading set.
            If Not KoProjektAktuell Is Nothing Then
                If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                    With frmDruck
                        .Waehrung = KoProjektAktuell.KoBKBNetAktuell.Waehrung
                        .Ueberschrift = KoProjektAktuell.KoBKBNetAktuell.Bezeichnung + Trt(" nach ")
                        ' Maps the basis code to a printable suffix. For example, name "Rohbau"
                        ' with code "DIN06" gives "Rohbau" + translated " nach " + "DIN 276:2008
                        ' ". Codes not listed here are appended unchanged, followed by a space.
                        Select Case KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN
                            Case "DIN81"
                                .Ueberschrift = .Ueberschrift + "DIN 276:1981 "
                            Case "DIN93"
                                .Ueberschrift = .Ueberschrift + "DIN 276:1993 "
                            Case "DIN06"
                                .Ueberschrift = .Ueberschrift + "DIN 276:2008 "
                            Case "DIN18"
                                .Ueberschrift = .Ueberschrift + "DIN 276:2018 "
                            Case "AKS"
                                .Ueberschrift = .Ueberschrift + "AKS "
                            Case "LB"
                                .Ueberschrift = .Ueberschrift + "LB "
                            Case cKoKostenGrpHead.NachElemente
                                .Ueberschrift = .Ueberschrift + "ELEMENTE "
                            Case Else
                                .Ueberschrift = .Ueberschrift + KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN + " "
                        End Select
                        ' Over 80 characters, the heading falls back to at most the first 80
                        ' characters of the bare name and loses the basis suffix. A 70-character
                        ' name plus " nach " and "DIN 276:1993 " is 89 characters, so only the
                        ' name is printed.
                        If .Ueberschrift.Length > 80 Then .Ueberschrift = String_Left(KoProjektAktuell.KoBKBNetAktuell.Bezeichnung, 80)
                    End With
                End If
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
            ' explicitly here.
            frmDruck.ShowDialog()
            frmDruck.Dispose()
        Else
            If bIsZusammenfassungView Then
                Call C1FlexGridClassicVgl.Focus()
                Dim sUeberschrift As String = ""
                ' The title has two lines: the selected tree node's text, then the project number
                ' and description joined by sTreeTrenner.
                sUeberschrift = Trt("Schätzungsübersicht von ") + tvProjekte.SelectedNode.Text + vbCrLf + Trt("Projekt: ") + KoProjektAktuell.ProNr + sTreeTrenner + KoProjektAktuell.ProBez
                Dim sFilename As String = ""
                Dim sPfad As String = getProjektDirOfKoProjektAktuell()
                ' If no project directory is found, the file name stays empty and is passed on
                ' that way.
                If Not sPfad = "" Then
                    ' With directory "C:\P", project "4711" and node "Var A", this gives
                    ' "C:\P\4711_KPL-Liste-Uebersicht-Var A_vom_" followed by today's date as
                    ' yyyy-MM-dd. No extension is appended here.
                    sFilename = sPfad + "\" + KoProjektAktuell.ProNr + "_" + Trt("KPL-Liste-Uebersicht") + "-" + tvProjekte.SelectedNode.Text + "_" + Trt("vom") + "_" + Format(Now, "yyyy-MM-dd")
                End If
                ModC1FlexNetC_VsFlex.C1FlexSchnelldruck(Me, CType(C1FlexGridClassicVgl, C1.Win.C1FlexGrid.Classic.C1FlexGridClassic), sUeberschrift, "", sFilename, "", "")
            Else
                MsgBox(Trt("Um eine Schätzung zu drucken, müssen Sie erst die zu druckende Schätzung aktivieren."), CType(MsgBoxStyle.SystemModal + MsgBoxStyle.Information, MsgBoxStyle), Trt("Schätzung drucken"))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Tree node names carry a type prefix; an active estimate is recognised by a leading "K",
    ''' while projects use "P" (see the restore handler). The Finally block resets the cursor and
    ''' the menu state whether or not the copy throws.
    ''' </summary>
    Private Sub mnuKopiereAktSchaetzung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuKopiereAktSchaetzung.Click
        If Not tvProjekte.SelectedNode.Name.Substring(0, 1) = "K" Then
            MsgBox(Trt("Keine Schätzung aktiv!"), CType(MsgBoxStyle.SystemModal + MsgBoxStyle.Information, MsgBoxStyle), Trt("Aktive Schätzung kopieren"))
        Else
            Try
                Call copyKostenschaetzung()
            Catch ex As Exception
                MsgBox("Sub mnuKopiereAktSchaetzung_Click: " + ex.Message, CType(MsgBoxStyle.SystemModal + MsgBoxStyle.Information, MsgBoxStyle), "Kostenschätzung")
            Finally
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Call doMenuConfiguration()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Keeps a reference to the source estimate before neuKostenschaetzung runs, because afterwards
    ''' KoProjektAktuell.KoBKBNetAktuell is used as the newly created target.
    ''' </summary>
    Private Sub copyKostenschaetzung()
        Dim kobkb As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
        If Not kobkb Is Nothing Then
            Dim bIstBrutto As Boolean = kobkb.BruttoFlag
            Dim bisInBRTGesperrt As Boolean = kobkb.BruttoFlag
            Dim bCancel As Boolean = False
            ' Creates the new estimate with the source's basis code, "BRUTTO" or "NETTO" from
            ' BruttoFlag, and its currency. A False result skips all copying.
            If neuKostenschaetzung(kobkb.NachLBoderDIN, IIf(kobkb.BruttoFlag, "BRUTTO", "NETTO").ToString, kobkb.Waehrung, False, True, False, False, True, bCancel) Then
                Dim bDataChanged As Boolean = False
                ' Only a set lock is carried over; an unlocked source leaves the new estimate's
                ' flag as neuKostenschaetzung created it.
                If kobkb.GPBudgetGesperrt AndAlso Not KoProjektAktuell Is Nothing AndAlso Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                    KoProjektAktuell.KoBKBNetAktuell.GPBudgetGesperrt = True
                    bDataChanged = True
                End If
                If kobkb.PSP_Imported AndAlso Not KoProjektAktuell Is Nothing AndAlso Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                    KoProjektAktuell.KoBKBNetAktuell.PSP_Imported = kobkb.PSP_Imported
                    bDataChanged = True
                End If
                ' Saves the new estimate once, and only if at least one of the two flags was
                ' written.
                If bDataChanged Then
                    KoProjektAktuell.KoBKBNetAktuell.Speichern()
                End If
                Call StartCursorAnimation(False)
                Try
                    ' Copies the source's contents into the new estimate and then refills the
                    ' grid. Errors are reported in a message box, and the cursor animation is
                    ' stopped in Finally so it never keeps running.
                    Call KoProjektAktuell.copyKostenschaetzung_MIT_INSERT_INTO_UND_CorrectParentIDsModified(kobkb, KoProjektAktuell.KoBKBNetAktuell, False, True, True, bCancel)
                    Call fillFlex(True, Nothing, False)
                Catch ex As Exception
                    MsgBox("Sub copyKostenschaetzung: " + ex.Message, CType(MsgBoxStyle.SystemModal + MsgBoxStyle.Information, MsgBoxStyle), "Kostenschätzung")
                Finally
                    Call EndCursorAnimation()
                    Call doMenuConfiguration()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads every cKoKoKenngroessen record sorted by Kuerzel and opens a selection dialog that
    ''' allows edit, delete and new. The dialog only appears when at least one record has a positive
    ''' ID.
    ''' </summary>
    Private Sub mnuSchaetzungsparameterBearbeiten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSchaetzungsparameterBearbeiten.Click

        Dim lstOfKenngr As Collection
        Dim obj As New cKoKoKenngroessen
        Dim sWHERE As String = ""
        Dim sORDERBY As String = "[Kuerzel]"
        lstOfKenngr = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(obj.FullDatabaseName, obj.GetType, sWHERE, sORDERBY, Nothing, Nothing)
        Dim colKenngr As New Collection

        colKenngr.Clear()
        For Each kenn As cKoKoKenngroessen In lstOfKenngr
            ' Records with ID 0 or less are left out; the rest are keyed "I" + ID. Collection.Add
            ' throws on a duplicate key.
            If kenn.ID > 0 Then
                colKenngr.Add(kenn, "I" + CStr(kenn.ID))
            End If
        Next

        If Not colKenngr Is Nothing Then
            If colKenngr.Count > 0 Then
                Dim frmAuswahlSingle As New frmAuswahl
                frmAuswahlSingle.bWithEdit = True
                frmAuswahlSingle.bWithDelete = True
                frmAuswahlSingle.bWithNeu = True
                frmAuswahlSingle.typeOfObjects = GetType(cKoKoKenngroessen)
                frmAuswahlSingle.CollOfSingleDBObjects = colKenngr
                frmAuswahlSingle.ShowDialog()
            End If
        End If
        ' The dimension combo of the detail grid is rebuilt even when no dialog was shown.
        C1FlexGridClassicDetail.ColumnCollection("DIMENSION").ComboList = getDimensionComboStr()
    End Sub

    ''' <summary>
    ''' Lets the current estimate reconcile its parameters. The combo list is refreshed only in the
    ''' estimate view, where the detail grid is in use.
    ''' </summary>
    Private Sub schaetzungsparameterAbgleichen()
        'Dimensionen abgleichen
        If Not KoProjektAktuell Is Nothing Then
            If Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                KoProjektAktuell.KoBKBNetAktuell.SchaetzungsparameterAbgleichen()
                If bIsKostenschaetzungView Then
                    C1FlexGridClassicDetail.ColumnCollection("DIMENSION").ComboList = getDimensionComboStr()
                End If
            End If
        End If
    End Sub

    Private Sub PanelNavBar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelNavBar.Resize
    End Sub

    Private Sub mnuEigeneKostengruppenBearbeiten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEigeneKostengruppenBearbeiten.Click
        Call neuKostengruppe()
    End Sub
    ''' <summary>
    ''' Starts the cost-group tool; nothing is read back from it here.
    ''' </summary>
    Private Sub neuKostengruppe()
        Dim BPKoGrpCreaX As New Qualevia.AldeTra.Allgemein.BPKoGrpCrea.clsBPKoGrpCrea
        BPKoGrpCreaX.Start()
    End Sub
    Private Sub mnuTeilsicherungKostenplanung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTeilsicherungKostenplanung.Click
        Call teilsicherungKostenplanung()
    End Sub

    Private Sub mnuSichernKostenschaetzung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSichernKostenschaetzung.Click
        Call sichernKostenschaetzung()
    End Sub

    Private Sub mnuZuruecksichernKostenschaetzung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuZuruecksichernKostenschaetzung.Click
        ' A Nothing result does nothing. An empty string refills the tree with the current filter.
        ' Any other value refills the tree unfiltered.
        Dim sProNrZurueck As String = zuruecksichernKostenschaetzung()
        If Not sProNrZurueck Is Nothing Then
            If Not sProNrZurueck = "" Then
                Call fill_tvProjekte("")
                ' A result ending in ".BP3KS" carries the project number before the suffix. For
                ' example, "4711.BP3KS" gives "4711", which is loaded and whose node "P" + ID is
                ' selected and expanded.
                If sProNrZurueck.EndsWith(".BP3KS") Then
                    Dim sProNr As String = sProNrZurueck.Substring(0, sProNrZurueck.Length - ".BP3KS".Length)
                    Dim objProNr As New cBaseProjekt
                    objProNr.ProNr = sProNr
                    objProNr.Laden()
                    ' Both conditions are evaluated because And does not short-circuit. Nothing is
                    ' selected when the project was not found (ID 0).
                    If tvProjekte.Nodes.Count > 0 And objProNr.ID > 0 Then
                        Dim sKey As String = "P" + CStr(objProNr.ID)
                        Try
                            ' Nodes.Find returns an empty array when no node matches, so index 0
                            ' throws and the Catch falls back to the first node.
                            tvProjekte.SelectedNode = tvProjekte.Nodes.Find(sKey, False)(0)
                            tvProjekte.SelectedNode.Expand()
                        Catch ex As Exception
                            tvProjekte.SelectedNode = tvProjekte.Nodes.Item(0)
                        End Try
                    End If
                Else
                    ' For other restored names, the current selection is kept; the first node is
                    ' selected only if nothing is selected.
                    If tvProjekte.Nodes.Count > 0 AndAlso tvProjekte.SelectedNode Is Nothing Then
                        tvProjekte.SelectedNode = tvProjekte.Nodes.Item(0)
                    End If
                End If
            Else
                Call fill_tvProjekte(cmbProFilter.Text)
                If tvProjekte.Nodes.Count > 0 AndAlso tvProjekte.SelectedNode Is Nothing Then
                    tvProjekte.SelectedNode = tvProjekte.Nodes.Item(0)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows ContainerControl.ActiveControl down from the form and stops at the first control
    ''' whose exact type is C1FlexGridClassic. It also stops at a control with no children, at a
    ''' non-container, or when the active child is Nothing.
    ''' </summary>
    Private Sub mnuSchnelldruck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSchnelldruck.Click
        Dim actControl As Control = Me.ActiveControl
        Dim bIsC1FlexGridClassic As Boolean = False
        Do While Not actControl Is Nothing AndAlso actControl.Controls.Count > 0
            If actControl.GetType Is GetType(C1.Win.C1FlexGrid.Classic.C1FlexGridClassic) Then
                bIsC1FlexGridClassic = True
            End If
            If bIsC1FlexGridClassic Then Exit Do
            If Not TypeOf (actControl) Is ContainerControl Then Exit Do
            actControl = CType(actControl, ContainerControl).ActiveControl
            If actControl Is Nothing Then Exit Do
        Loop

        ' Stored setting, default 0 (False), deciding whether zero-value rows of the detail grid
        ' are left out of the quick print.
        Dim bSchnelldruckNullwertzeilenAusblenden As Boolean = Calletra_Eintrag(GlobalAppName, "SchnelldruckNullwertzeilenAusblenden", 0)

        ' A focused grid is matched by name, ignoring case: detail grid, summary-by-number grid,
        ' or comparison grid. A focused grid with any other name prints nothing.
        If Not actControl Is Nothing AndAlso actControl.GetType Is GetType(C1.Win.C1FlexGrid.Classic.C1FlexGridClassic) Then
            If actControl.Name.ToUpper = ("C1FlexGridClassicDetail").ToUpper Then
                Dim sUeberschrift As String = ""
                ' Title example: "Schätzung: 'Rohbau' nach '<display name of the basis>'  in EUR
                ' netto", with the gross/net word translated.
                sUeberschrift = Trt("Schätzung:") + " '" + KoProjektAktuell.KoBKBNetAktuell.Bezeichnung + "' " + Trt("nach") + " '" + cKoKostenGrpHead.GetAnzeigeNameFromName(KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN) + "'  in " + KoProjektAktuell.KoBKBNetAktuell.Waehrung + " " + IIf(KoProjektAktuell.KoBKBNetAktuell.BruttoFlag, Trt("brutto"), Trt("netto")).ToString
                Dim sIndicesOfRowsToHide As String = ""
                ' Rows are hidden only for the detail grid; the two summary grids always print
                ' every row.
                If bSchnelldruckNullwertzeilenAusblenden Then
                    sIndicesOfRowsToHide = GetC1FlexGridClassicDetailRowsToHide()
                End If
                Dim sFilename As String = ""
                Dim sPfad As String = getProjektDirOfKoProjektAktuell()
                If Not sPfad = "" Then
                    ' Same file-name scheme as the overview print, but with the list label
                    ' "KPL-Liste" and the basis display name instead of the tree node text.
                    sFilename = sPfad + "\" + KoProjektAktuell.ProNr + "_" + Trt("KPL-Liste") + "-" + cKoKostenGrpHead.GetAnzeigeNameFromName(KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN) + "_" + Trt("vom") + "_" + Format(Now, "yyyy-MM-dd")
                End If
                ModC1FlexNetC_VsFlex.C1FlexSchnelldruck(Me, CType(actControl, C1.Win.C1FlexGrid.Classic.C1FlexGridClassic), sUeberschrift, sIndicesOfRowsToHide, sFilename, "", "")

            ElseIf actControl.Name.ToUpper = ("C1FlexGridClassicNachDINNR").ToUpper Then
                Dim sUeberschrift As String = ""
                sUeberschrift = Trt("Schätzungsübersicht:") + " '" + KoProjektAktuell.KoBKBNetAktuell.Bezeichnung + "' " + Trt("nach") + " '" + cKoKostenGrpHead.GetAnzeigeNameFromName(KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN) + "'  in " + KoProjektAktuell.KoBKBNetAktuell.Waehrung + " " + IIf(KoProjektAktuell.KoBKBNetAktuell.BruttoFlag, Trt("brutto"), Trt("netto")).ToString
                Dim sFilename As String = ""
                Dim sPfad As String = getProjektDirOfKoProjektAktuell()
                If Not sPfad = "" Then
                    sFilename = sPfad + "\" + KoProjektAktuell.ProNr + "_" + Trt("KPL-Liste-Zufas") + "-" + cKoKostenGrpHead.GetAnzeigeNameFromName(KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN) + "_" + Trt("vom") + "_" + Format(Now, "yyyy-MM-dd")
                End If
                ModC1FlexNetC_VsFlex.C1FlexSchnelldruck(Me, CType(actControl, C1.Win.C1FlexGrid.Classic.C1FlexGridClassic), sUeberschrift, "", sFilename, "", "")

            ElseIf actControl.Name.ToUpper = ("C1FlexGridClassicVgl").ToUpper Then
                Dim sUeberschrift As String = ""
                sUeberschrift = Trt("Schätzungsübersicht von ") + tvProjekte.SelectedNode.Text + vbCrLf + Trt("Projekt: ") + KoProjektAktuell.ProNr + sTreeTrenner + KoProjektAktuell.ProBez
                Dim sFilename As String = ""
                Dim sPfad As String = getProjektDirOfKoProjektAktuell()
                If Not sPfad = "" Then
                    sFilename = sPfad + "\" + KoProjektAktuell.ProNr + "_" + Trt("KPL-Liste-Uebersicht") + "-" + tvProjekte.SelectedNode.Text + "_" + Trt("vom") + "_" + Format(Now, "yyyy-MM-dd")
                End If
                ModC1FlexNetC_VsFlex.C1FlexSchnelldruck(Me, CType(actControl, C1.Win.C1FlexGrid.Classic.C1FlexGridClassic), sUeberschrift, "", sFilename, "", "")
            End If
        Else
            ' When no grid is focused, the view flags decide. The estimate view prints the detail
            ' grid with the same title and row hiding, the overview view prints the comparison
            ' grid, and any other view prints nothing.
            If bIsKostenschaetzungView Then
                Dim sUeberschrift As String = ""
                sUeberschrift = Trt("Schätzung:") + " '" + KoProjektAktuell.KoBKBNetAktuell.Bezeichnung + "' " + Trt("nach") + " '" + cKoKostenGrpHead.GetAnzeigeNameFromName(KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN) + "' in " + KoProjektAktuell.KoBKBNetAktuell.Waehrung + " " + IIf(KoProjektAktuell.KoBKBNetAktuell.BruttoFlag, Trt("brutto"), Trt("netto")).ToString
                Dim sIndicesOfRowsToHide As String = ""
                If bSchnelldruckNullwertzeilenAusblenden Then
                    sIndicesOfRowsToHide = GetC1FlexGridClassicDetailRowsToHide()
                End If
                Dim sFilename As String = ""
                Dim sPfad As String = getProjektDirOfKoProjektAktuell()
                If Not sPfad = "" Then
                    sFilename = sPfad + "\" + KoProjektAktuell.ProNr + "_" + Trt("KPL-Liste") + "-" + cKoKostenGrpHead.GetAnzeigeNameFromName(KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN) + "_" + Trt("vom") + "_" + Format(Now, "yyyy-MM-dd")
                End If
                ModC1FlexNetC_VsFlex.C1FlexSchnelldruck(Me, C1FlexGridClassicDetail, sUeberschrift, sIndicesOfRowsToHide, sFilename, "", "")
            Else
                If bIsZusammenfassungView Then
                    Dim sUeberschrift As String = ""
                    sUeberschrift = Trt("Schätzungsübersicht von ") + tvProjekte.SelectedNode.Text + vbCrLf + Trt("Projekt: ") + KoProjektAktuell.ProNr + sTreeTrenner + KoProjektAktuell.ProBez
                    Dim sFilename As String = ""
                    Dim sPfad As String = getProjektDirOfKoProjektAktuell()
                    If Not sPfad = "" Then
                        sFilename = sPfad + "\" + KoProjektAktuell.ProNr + "_" + Trt("KPL-Liste-Uebersicht") + "-" + tvProjekte.SelectedNode.Text + "_" + Trt("vom") + "_" + Format(Now, "yyyy-MM-dd")
                    End If
                    ModC1FlexNetC_VsFlex.C1FlexSchnelldruck(Me, C1FlexGridClassicVgl, sUeberschrift, "", sFilename, "", "")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Collects the data rows of the detail grid that the quick print should omit. A row qualifies
    ''' when MENGE or EP is 0 and both GPBUDGET and GPSCHAETZ are 0. Rows already hidden in the grid
    ''' are never listed.
    ''' </summary>
    Private Function GetC1FlexGridClassicDetailRowsToHide() As String
        Dim sIndicesOfRowsToHide As String = ""
        With C1FlexGridClassicDetail
            ' Starts at FixedRows, so the listed indices are absolute grid row numbers that
            ' include the header rows.
            For lngRow As Integer = .FixedRows To .Rows - 1
                Dim bIsZweiterChildOfZero As Boolean = False
                If .RowHidden(lngRow) Then
                ElseIf (.ValueMatrix(lngRow, .ColIndex("MENGE")) = 0 Or .ValueMatrix(lngRow, .ColIndex("EP")) = 0) And
                                .ValueMatrix(lngRow, .ColIndex("GPBUDGET")) = 0 And
                                .ValueMatrix(lngRow, .ColIndex("GPSCHAETZ")) = 0 Then
                    ' Under basis DIN06, a row whose NR ends in "00" (for example "300") is always
                    ' printed, even when all its values are zero.
                    If Not (KoProjektAktuell.KoBKBNetAktuell.NachLBoderDIN = "DIN06" And
                               Microsoft.VisualBasic.Right(.TextMatrix(lngRow, .ColIndex("NR")), 2) = "00") Then
                        ' A zero row with an empty NR stays visible if a later row at the same or
                        ' a shallower outline level has a non-empty NR and a nonzero budget or
                        ' estimate. This must happen before the next empty-NR row is reached.
                        If .TextMatrix(lngRow, .ColIndex("NR")) = "" Then
                            ' An empty-NR row in the last grid row has nothing after it, so it is
                            ' hidden whenever its values are zero.
                            If lngRow < .Rows - 1 Then
                                Dim iOutlineLevelOfFirstChild As Integer = .RowOutlineLevel(lngRow)
                                ' Trace: row 5 has an empty NR at level 1, row 6 at level 2 is
                                ' skipped, and row 7 at level 1 with NR "310" has GPBUDGET 500, so
                                ' row 5 is kept. If row 7 were all zero and row 8 had an empty NR,
                                ' the scan would stop and row 5 would be hidden.
                                For i As Integer = lngRow + 1 To .Rows - 1
                                    If iOutlineLevelOfFirstChild < .RowOutlineLevel(i) Then
                                        'Unterkostengruppen
                                    ElseIf .TextMatrix(i, .ColIndex("NR")) = "" Then
                                        Exit For
                                    Else
                                        If Not .ValueMatrix(i, .ColIndex("GPBUDGET")) = 0 Or
                                                Not .ValueMatrix(i, .ColIndex("GPSCHAETZ")) = 0 Then
                                            bIsZweiterChildOfZero = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        End If
                        If Not bIsZweiterChildOfZero Then
                            ' Indices are appended with a trailing separator, for example
                            ' "3;7;12;".
                            sIndicesOfRowsToHide = sIndicesOfRowsToHide + lngRow.ToString + ";"
                        End If
                    End If
                End If
            Next
        End With
        ' Removes the final ";" so "3;7;12;" becomes "3;7;12". An empty string means no row is
        ' hidden.
        If sIndicesOfRowsToHide.Length > 0 Then
            sIndicesOfRowsToHide = sIndicesOfRowsToHide.Trim
            If sIndicesOfRowsToHide.EndsWith(";") Then
                sIndicesOfRowsToHide = sIndicesOfRowsToHide.Substring(0, sIndicesOfRowsToHide.Length - 1)
            End If
        End If
        Return sIndicesOfRowsToHide
    End Function

    ''' <summary>
    ''' Same descent through ContainerControl.ActiveControl as the quick print, but without stopping
    ''' at a grid. Returns the innermost active control, or Nothing if the form has none.
    ''' </summary>
    Private Function GetAbsolutAktiveControl(ByVal parForm As Form) As Control
        Dim actControl As Control = parForm.ActiveControl
        Do While Not actControl Is Nothing AndAlso actControl.Controls.Count > 0
            If Not TypeOf (actControl) Is ContainerControl Then Exit Do
            actControl = CType(actControl, ContainerControl).ActiveControl
            If actControl Is Nothing Then Exit Do
        Loop
        Return actControl
    End Function

    ''' <summary>
    ''' On Enter in a detail-grid editor, jumps among DIMENSION, MENGE and EP to a visible cell in
    ''' the same row that is still empty. Each column has its own order of preference. Only when
    ''' none applies does it fall back to the standard move to the next editable cell (down, then
    ''' left/right).
    ''' </summary>
    Private Sub C1FlexGridClassicDetail_KeyDownEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles C1FlexGridClassicDetail.KeyDownEdit
        If e.KeyCode = Keys.Enter Then
            Dim intFlex_PositionToNextEditableCell_Weiter As ModC1FlexNetC.FlexCellWeiterschaltung = ModC1FlexNetC.FlexCellWeiterschaltung.DownLeftRight
            Dim bNextDone As Boolean = False
            With C1FlexGridClassicDetail
                If .Col = .ColIndex("DIMENSION") Then
                    ' Example: leaving DIMENSION with MENGE 0 goes to MENGE. With MENGE 5 and EP 0
                    ' it goes to EP. With both filled it uses the standard move. The visibility
                    ' check keeps the cursor off hidden columns.
                    If .ValueMatrix(.Row, .ColIndex("MENGE")) = 0 And .ColIsVisible(.ColIndex("MENGE")) Then
                        bNextDone = True
                        .Col = .ColIndex("MENGE")
                    ElseIf .ValueMatrix(.Row, .ColIndex("EP")) = 0 And .ColIsVisible(.ColIndex("EP")) Then
                        bNextDone = True
                        .Col = .ColIndex("EP")
                    End If
                ElseIf .Col = .ColIndex("MENGE") Then
                    If .ValueMatrix(.Row, .ColIndex("EP")) = 0 And .ColIsVisible(.ColIndex("EP")) Then
                        bNextDone = True
                        .Col = .ColIndex("EP")
                    ElseIf .TextMatrix(.Row, .ColIndex("DIMENSION")) = "" And .ColIsVisible(.ColIndex("DIMENSION")) Then
                        bNextDone = True
                        .Col = .ColIndex("DIMENSION")
                    End If
                ElseIf .Col = .ColIndex("EP") Then
                    If .TextMatrix(.Row, .ColIndex("DIMENSION")) = "" And .ColIsVisible(.ColIndex("DIMENSION")) Then
                        bNextDone = True
                        .Col = .ColIndex("DIMENSION")
                    ElseIf .ValueMatrix(.Row, .ColIndex("MENGE")) = 0 And .ColIsVisible(.ColIndex("MENGE")) Then
                        bNextDone = True
                        .Col = .ColIndex("MENGE")
                    End If
                End If
            End With
            If Not bNextDone Then
                Call Flex_PositionToNextEditableCell(C1FlexGridClassicDetail, intFlex_PositionToNextEditableCell_Weiter, "")
            End If
        End If
    End Sub

    Private Sub SpeichernToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpeichernToolStripButton.Click
        Dim iResult As Integer
        ' The result code returned through iResult is not evaluated here.
        Call projektSpeichern(True, iResult, False, False)
    End Sub
    ''' <summary>
    ''' Acts on the innermost focused control: the project tree deletes the estimate, and the detail
    ''' grid deletes the current position. Any other control does nothing. The menu handlers are
    ''' called with Nothing as sender and arguments.
    ''' </summary>
    Private Sub TSBDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSBDelete.Click
        Dim actControl As Control = GetAbsolutAktiveControl(Me)
        If Not actControl Is Nothing Then
            If actControl.Name.ToUpper = ("tvProjekte").ToUpper Then
                Call mnuKostenschaetzungLoeschen_Click(Nothing, Nothing)
            End If
            If actControl.Name.ToUpper = ("C1FlexGridClassicDetail").ToUpper Then
                Call mnuLoescheAktPos_Click(Nothing, Nothing)
            End If
        End If
    End Sub
    Private Sub TSBDrucken_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSBDrucken.Click
        Call druckeAktSchaetzung()
    End Sub

    Private Sub popmnuGridEinstellungenZuruecksetzen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles popmnuGridEinstellungenZuruecksetzen.Click
        ' Clearing the stored column layout makes init_Flex rebuild the default columns. The
        ' current detail is taken before the rebuild so it can be handed to fillFlex afterwards.
        Calletra_Schreiben(GlobalAppName, "C1FlexGridClassicDetailSpalten", "")
        Dim kobkbd As cKoBKBNetDetail
        kobkbd = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
        Call init_Flex()
        Call fillFlex(False, kobkbd, True)
    End Sub

    Private Sub mnuDimensionenBearbeiten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDimensionenBearbeiten.Click
        ' The selected dimension returned by the dialog is ignored here; only the editing matters.
        dimensionAuswahlLocal("")
    End Sub

    ''' <summary>
    ''' Loads all cKoDimensionen records sorted by Dimension and keys them "I" + ID, skipping IDs of
    ''' 0 or less. It then shows the selection dialog owned by this form and titled parFormText.
    ''' Returns the dimension picked there, or Nothing when the table is empty or nothing was
    ''' picked.
    ''' </summary>
    Private Function dimensionAuswahlLocal(ByVal parFormText As String) As cKoDimensionen
        Dim retDim As cKoDimensionen = Nothing
        Dim lstOfDimens As Collection
        Dim obj As New cKoDimensionen
        Dim sWHERE As String = ""
        Dim sORDERBY As String = "[Dimension]"
        lstOfDimens = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(obj.FullDatabaseName, obj.GetType, sWHERE, sORDERBY, Nothing, Nothing)
        Dim colDimens As New Collection
        colDimens.Clear()
        For Each Dim1 As cKoDimensionen In lstOfDimens
            If Dim1.ID > 0 Then
                colDimens.Add(Dim1, "I" + CStr(Dim1.ID))
            End If
        Next
        If Not colDimens Is Nothing Then
            If Not colDimens.Count = 0 Then
                Dim frmAuswahlSingle As New frmAuswahl
                frmAuswahlSingle.Text = parFormText
                frmAuswahlSingle.bWithEdit = True
                frmAuswahlSingle.bWithDelete = True
                frmAuswahlSingle.bWithNeu = True
                frmAuswahlSingle.typeOfObjects = GetType(cKoDimensionen)
                frmAuswahlSingle.CollOfSingleDBObjects = colDimens
                frmAuswahlSingle.ShowDialog(Me)
                ' If the list was edited in the dialog while the estimate view is active, the
                ' estimate reloads its dimensions and the detail grid's combo list is rebuilt.
                ' This keeps the grid in step with the changed table.
                If bIsKostenschaetzungView Then
                    If frmAuswahlSingle.HatListeBearbeitet Then
                        KoProjektAktuell.KoBKBNetAktuell.Fill_Dimensionen()
                        C1FlexGridClassicDetail.ColumnCollection("DIMENSION").ComboList = getDimensionComboStr()
                    End If
                End If
                ' RetID is looked up with the same "I" + ID key used to fill the collection, so
                ' the returned object is one of the instances loaded before the dialog opened.
                If frmAuswahlSingle.RetID > 0 Then retDim = CType(colDimens.Item("I" + CStr(frmAuswahlSingle.RetID)), cKoDimensionen)
            End If
        End If
        Return retDim
    End Function

End Class
