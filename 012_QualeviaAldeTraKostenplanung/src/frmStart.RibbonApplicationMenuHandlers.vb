' Routes the start form's ribbon and application-menu commands to the existing menu handlers and
' implements a few commands directly. These are a quick-print flow that picks report views and
' opens a view dialog, insertion of positions through CallSTLB followed by a grid refresh,
' replacing an element through the element catalog starter, and pinning or unpinning recent-work
' entries stored in INI entries. Most handlers pass sender and event args through unchanged, so
' the target menu handler sees the ribbon button as its sender. The commands share state through
' form members: KoProjektAktuell with its current estimate and detail, the detail grid
' C1FlexGridClassicDetail, and the bIsKostenschaetzungView flag, which several commands check
' before they act.
Imports bp_Export7
Imports bp_Runtime

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Schnelldruck Subs"

    ''' <summary>
    ''' Opens the view dialog for a calculation with the chosen groupings. With parMitAuswahlForm
    ''' True, the incoming flags are only defaults and are replaced by what the user picks in the
    ''' selection form. With it False, the flags are used as given and at least one must be True.
    ''' Nothing is shown when the calculation is Nothing, when the selection form is cancelled, or
    ''' when no flag is set and the form is not used.
    ''' </summary>
    Private Sub doSchnelldruckELEnachLB_DIN(ByVal parKoBKBNetKalkulation As cKoBKBNet,
                                            ByVal parMitAuswahlForm As Boolean,
                                            ByVal parNachLB As Boolean,
                                            ByVal parNachDIN18 As Boolean,
                                            ByVal parNachDIN06 As Boolean,
                                            ByVal parNachDIN93 As Boolean,
                                            ByVal parNachDIN81 As Boolean,
                                            ByVal parNachAKS As Boolean,
                                            ByVal parNachFreieKG As Boolean)

        ' A missing calculation ends the call silently, without any message.
        If parKoBKBNetKalkulation Is Nothing Then
            Exit Sub
        End If

        ' Working copies, so the parameters keep their original values while the selection form
        ' may override these.
        Dim locNachLB As Boolean = parNachLB
        Dim locNachDIN18 As Boolean = parNachDIN18
        Dim locNachDIN06 As Boolean = parNachDIN06
        Dim locNachDIN93 As Boolean = parNachDIN93
        Dim locNachDIN81 As Boolean = parNachDIN81
        Dim locNachFreieKG As Boolean = parNachFreieKG
        Dim locNachAKS As Boolean = parNachAKS
        ' Cleared by either abort path below; the report dialog is created only when this stays
        ' True.
        Dim locAufrufBericht As Boolean = True

        If parMitAuswahlForm Then
            Dim locfrmLB_DIN_Auswahl As New frmLB_DIN_Auswahl
            ' The free cost group option is turned off when the project's first free-group name is
            ' Nothing or blank. When the calculation has no parent project, the form's own default
            ' for that option applies.
            If parKoBKBNetKalkulation.KoProjektParent IsNot Nothing Then
                Dim locFrKGName1 As String = parKoBKBNetKalkulation.KoProjektParent.KGFrei_Name1
                If locFrKGName1 Is Nothing OrElse locFrKGName1.Trim = "" Then
                    locfrmLB_DIN_Auswahl.FreieKG_Enabled = False
                End If
            End If
            locfrmLB_DIN_Auswahl.ShowDialog()
            ' On OK, all seven flags are taken from the form, even those the user left untouched,
            ' so the passed values no longer matter.
            If locfrmLB_DIN_Auswahl.OKPressed Then
                locNachLB = locfrmLB_DIN_Auswahl.NachLB
                locNachDIN18 = locfrmLB_DIN_Auswahl.NachDIN18
                locNachDIN06 = locfrmLB_DIN_Auswahl.NachDIN06
                locNachDIN93 = locfrmLB_DIN_Auswahl.NachDIN93
                locNachDIN81 = locfrmLB_DIN_Auswahl.NachDIN81
                locNachFreieKG = locfrmLB_DIN_Auswahl.NachFreieKG
                locNachAKS = locfrmLB_DIN_Auswahl.NachAKS
            Else
                locAufrufBericht = False
            End If
            ' The selection form is disposed in both the OK and the cancel case, before the report
            ' dialog opens.
            locfrmLB_DIN_Auswahl.Dispose()
            locfrmLB_DIN_Auswahl = Nothing
        Else
            ' Example: with parMitAuswahlForm False and all seven flags False, the translated hint
            ' appears and the report is skipped; any single True flag is enough to continue.
            If Not (parNachLB Or parNachDIN18 Or parNachDIN06 Or parNachDIN93 Or parNachDIN81 Or parNachFreieKG Or parNachAKS) Then
                MsgBox(Trt("doSchnelldruckELEnachLB_DIN: Mindestens eine Ansicht muss übergeben werden wenn parMitAuswahlForm = False"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Wähle Ansicht"))
                locAufrufBericht = False
            End If
        End If

        If locAufrufBericht Then 'Bericht aufrufen
            ' The report form takes the flags in the order LB, DIN18, DIN06, DIN93, DIN81,
            ' FreieKG, AKS, which differs from this method's parameter order, where AKS comes
            ' before FreieKG.
            Dim locfrmAnsichtLB_DIN As New frmAnsichtLB_DIN(parKoBKBNetKalkulation, locNachLB, locNachDIN18, locNachDIN06, locNachDIN93, locNachDIN81, locNachFreieKG, locNachAKS)
            ' Shown modally and disposed as soon as it closes.
            locfrmAnsichtLB_DIN.ShowDialog()
            locfrmAnsichtLB_DIN.Dispose()
        End If

    End Sub

#End Region

#Region "Grid Deatil Sub"

    ''' <summary>
    ''' Colours the detail grid's data rows and bolds the visible ones, but only while
    ''' _C1FlexGridClassicDetail_FullFormatted is False; once that flag is set, the call does
    ''' nothing.
    ''' </summary>
    Private Sub formatVisibleGridRegionFlexDetail()

        If Not _C1FlexGridClassicDetail_FullFormatted Then

            ' The colours cover every non-fixed row, hidden ones included; only the bold step
            ' below is limited to visible rows.
            setCellColors(C1FlexGridClassicDetail.FixedRows, C1FlexGridClassicDetail.Rows - 1, True, False)

            ' Comma-separated list of visible row indices, ending with a trailing comma. Example:
            ' FixedRows 1, Rows 5 and row 3 hidden give "1,2,4,".
            Dim locZeilen As String = ""
            For i As Integer = C1FlexGridClassicDetail.FixedRows To C1FlexGridClassicDetail.Rows - 1
                If Not (i < C1FlexGridClassicDetail.FixedRows Or i > C1FlexGridClassicDetail.Rows - 1) Then
                    ' A row counts as hidden either through RowHidden or through a height of zero.
                    If Not (C1FlexGridClassicDetail.RowHidden(i) = True Or C1FlexGridClassicDetail.RowHeight(i) = 0) Then
                        locZeilen &= i.ToString & ","
                    End If
                End If
            Next
            ' The visible rows are handed over as text rather than as a collection.
            setBOLD_GPBudgetOrGPSchaetz(locZeilen, False)

        End If


    End Sub

#Region "Variables for grid visuals"
#End Region


#End Region

#Region "Element Menu Subs"

    ''' <summary>
    ''' Forwards to the catalog backup routine without any checks of its own.
    ''' </summary>
    Private Sub mnuSichernElementkatalog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSichernElementkatalog.Click
        sichernELEMENTKATALOG()
    End Sub

    Private Sub mnuZuruecksichernElementkatalog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuZuruecksichernElementkatalog.Click
        ruecksicherungELEMENTKATALOG()
    End Sub

#End Region

#Region "STLB STLK STLP Sub"

    ''' <summary>
    ''' Inserts new positions through the STLB call and shows the newest one in the grid.
    ''' positionSTLBEinfBearb fills the collection, but its return code is not checked here. An
    ''' empty collection is therefore the only signal that nothing was inserted, and in that case
    ''' the grid is left unchanged.
    ''' </summary>
    Private Sub popmnuSTLBSTLKSTLByPosition_Click(sender As Object, e As EventArgs) Handles popmnuSTLBSTLKSTLByPosition.Click

        ' A VB Collection is 1-based, so Item(Count) below is the last position added.
        Dim locCollKoBKBDetail As New Collection

        positionSTLBEinfBearb(Nothing, locCollKoBKBDetail)
        If locCollKoBKBDetail.Count > 0 Then

            ' Only the last added position decides which tree branch is refilled; the earlier ones
            ' are just marked further down.
            Dim locNewPos As cKoBKBNetDetail = locCollKoBKBDetail.Item(locCollKoBKBDetail.Count)

            ' The node cache is keyed by "D" plus the detail ID; for example, ID 42 gives the key
            ' "D42".
            Dim lovTVELENRNodeNew As TreeNode = locNewPos.KoBKBNetParent.TvDetailTreeNodeCache("D" & locNewPos.ID)

            ' The new position's parent node is refilled so that the position appears under its
            ' branch.
            Dim lovTVBauteil2ExpandNode As TreeNode = lovTVELENRNodeNew.Parent

            ' Removes the highlight from the current row, using this grid's standard border,
            ' before the grid is refilled.
            zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)

            fillFlexNeu(lovTVBauteil2ExpandNode, locNewPos, False)

            RefreshFlex(True)

            ' Marks every new detail in the collection, not just the last one, in the fixed column
            ' with the new-detail image.
            modKoFunc.markDeMarkFixedColForDetailsInGrid(C1FlexGridClassicDetail, locCollKoBKBDetail, My.Resources.flex_newdetail, False)

        End If

    End Sub

    ''' <summary>
    ''' Starts the STLB insertion below the current detail and returns a status code. It returns 1
    ''' outside the estimate view, and 2 when a project and estimate exist but no detail is
    ''' selected. It returns 3 when no start node can be found, including when there is no current
    ''' project or estimate, and 0 once CallSTLB has run. The collection is cleared only on the 0
    ''' path, so an early exit leaves it as the caller passed it.
    ''' </summary>
    Private Function positionSTLBEinfBearb(ByVal parSTLBPosToBearb As cKoBKBNetDetail, ByVal parCollOfNewPositions As Collection) As Integer

        ' Default result, kept when CallSTLB is reached.
        positionSTLBEinfBearb = 0

        If Not Me.bIsKostenschaetzungView Then
            positionSTLBEinfBearb = 1
            Exit Function
        End If

        ' The current detail captured here, not the start node computed below, is what CallSTLB
        ' receives as its parent.
        Dim locKoBKBNetDetailParent As cKoBKBNetDetail = Nothing
        If KoProjektAktuell IsNot Nothing Then
            If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell IsNot Nothing Then
                    locKoBKBNetDetailParent = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                Else
                    positionSTLBEinfBearb = 2
                    Exit Function
                End If

            End If
        End If

        Dim locKoBKBNetDetailStartphaseForSTLB As cKoBKBNetDetail = Nothing
        If KoProjektAktuell IsNot Nothing Then
            If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell IsNot Nothing Then
                    locKoBKBNetDetailStartphaseForSTLB = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell

                    Dim locTempisELENRorFreieEingabe As Boolean = False
                    ' An included element (Kennung ELENR with ELEEingebunden), or a free entry of
                    ' type POSITION or UEBERSCHRIFT, cannot be a start node itself, so its parent
                    ' is used instead; any other node is used as it is.
                    If locKoBKBNetDetailStartphaseForSTLB.Kennung = "ELENR" AndAlso locKoBKBNetDetailStartphaseForSTLB.ELEEingebunden Then 'Das ist das Element selbst
                        locTempisELENRorFreieEingabe = True
                    ElseIf locKoBKBNetDetailStartphaseForSTLB.Kennung = "FRENR" Then 'Die freie Eingabe
                        If locKoBKBNetDetailStartphaseForSTLB.FRENRTyp = "POSITION" Then
                            locTempisELENRorFreieEingabe = True
                        End If
                        If locKoBKBNetDetailStartphaseForSTLB.FRENRTyp = "UEBERSCHRIFT" Then
                            locTempisELENRorFreieEingabe = True
                        End If
                    End If
                    If locTempisELENRorFreieEingabe Then
                        ' GetParent may return Nothing, which leads to code 3 below.
                        locKoBKBNetDetailStartphaseForSTLB = KoProjektAktuell.KoBKBNetAktuell.GetParent(locKoBKBNetDetailStartphaseForSTLB)
                    End If
                End If
            End If
        End If

        ' The walked-up node only acts as a gate here: without it, no STLB call happens.
        If locKoBKBNetDetailStartphaseForSTLB Is Nothing Then
            positionSTLBEinfBearb = 3
            Exit Function
        End If


        ' Cleared right before the call, so the caller's count reflects only the positions from
        ' this call.
        parCollOfNewPositions.Clear()
        ' Passes the form handle, an empty string, and the caller's position to edit, which is
        ' Nothing when called from the popup handler.
        CallSTLB(Me.Handle, parSTLBPosToBearb, locKoBKBNetDetailParent, "", parCollOfNewPositions)

    End Function

#End Region

    ''' <summary>
    ''' Opens the diagram dialog for the current estimate; without a current project or estimate,
    ''' the user gets a hint instead.
    ''' </summary>
    Private Sub mnuGrafischeDarstellung_Click(sender As Object, e As EventArgs) Handles mnuGrafischeDarstellung.Click
        If KoProjektAktuell Is Nothing OrElse KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
            MsgBox(Trt("Positionieren Sie sich erst auf eine Schätzung/Kalkulation."), MsgBoxStyle.SystemModal, Trt("Grafische Darstellung"))
            Exit Sub
        End If
        Dim locFormDiagramme As New frmDiagramme()
        locFormDiagramme.SchaetzungAktuell = KoProjektAktuell.KoBKBNetAktuell
        locFormDiagramme.ShowDialog()
        locFormDiagramme.Dispose()
    End Sub

#Region "Buttons in Kostenplanung Group"

    ''' <summary>
    ''' Opens the element catalog starter to replace the element at the current detail. All four
    ''' guards must pass first. An ELENR detail whose ELENRTyp does not contain "ELEMENT" (in any
    ''' case) is swapped for its parent, so the whole element is targeted. A detail with any other
    ''' Kennung ends the method.
    ''' </summary>
    Private Sub mnuElementErsetzenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuElementErsetzenToolStripMenuItem.Click
        If Not Me.bIsKostenschaetzungView Then Exit Sub
        If KoProjektAktuell Is Nothing Then Exit Sub
        If KoProjektAktuell.KoBKBNetAktuell Is Nothing Then Exit Sub
        If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Is Nothing Then Exit Sub

        ' Set once the guards pass and before the Kennung check; this method never resets it.
        _ELEMENTErsetzenMode = True

        Dim locKoBKBNetEinlesen As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
        Dim locKoBKBNetDetailELEtoReplace As cKoBKBNetDetail = Nothing

        If locKoBKBNetEinlesen IsNot Nothing Then
            locKoBKBNetDetailELEtoReplace = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell

            If locKoBKBNetDetailELEtoReplace IsNot Nothing Then
                If locKoBKBNetDetailELEtoReplace.Kennung = "ELENR" Then 'Dann eine ELeNr updaten
                    ' Example: ELENRTyp "Element" contains "ELEMENT" after upper-casing, so the
                    ' detail is kept; a detail with any other ELENRTyp is swapped for its parent.
                    If Not locKoBKBNetDetailELEtoReplace.ELENRTyp.ToUpper.Contains("ELEMENT") Then 'Wenn das nicht der Fall ist, das Eltern element suchen
                        locKoBKBNetDetailELEtoReplace = locKoBKBNetEinlesen.GetParent(locKoBKBNetDetailELEtoReplace)
                    End If
                Else
                    ' The hint appears only in development builds; users see nothing, and the
                    ' method ends either way.
                    If FunktionenNET.bIstEntwicklungNET Then
                        MsgBox("mnuElementErsetzenToolStripMenuItem_Click: locBKBNetDetailPositionedOn.Kennung <> 'ELENR'. Solte nicht vorkommen", MsgBoxStyle.SystemModal, "bIstEntwicklung")
                    End If
                    Exit Sub 'zZt. nur für Fälle AusloserEle
                End If
            End If
        End If
        ' Reached only with an ELENR target; that detail, or its parent, is passed as the element
        ' to replace.
        modKoFunc.Start_BPEleKatStarter(True, False, False, "", locKoBKBNetDetailELEtoReplace)

    End Sub

    ''' <summary>
    ''' Recomputes the replace item's state every time the insert menu opens. The item is disabled
    ''' first, so each early exit leaves it disabled. It is enabled only for a root element whose
    ''' TextQuelle is not one of the two DBD sources.
    ''' </summary>
    Private Sub popmnuElementeEinfuegen_DropDownOpening(sender As Object, e As EventArgs) Handles popmnuElementeEinfuegen.DropDownOpening
        mnuElementErsetzenToolStripMenuItem.Enabled = False
        If Not Me.bIsKostenschaetzungView Then Exit Sub
        If KoProjektAktuell Is Nothing Then Exit Sub
        If KoProjektAktuell.KoBKBNetAktuell Is Nothing Then Exit Sub
        If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell Is Nothing Then Exit Sub

        Dim locKoBKBNetDetailParent As cKoBKBNetDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
        Dim locIstDBD As Boolean = False
        ' A Nothing TextQuelle counts as not DBD, and the comparison ignores case through ToUpper.
        If locKoBKBNetDetailParent.TextQuelle IsNot Nothing Then
            locIstDBD = locKoBKBNetDetailParent.TextQuelle.ToUpper = "DBD-KOSELE" OrElse locKoBKBNetDetailParent.TextQuelle.ToUpper = "DBD-BIMELE"
        End If

        Dim locisROOTELEMENT As Boolean = locKoBKBNetDetailParent.DetailIsROOTELEMENT
        If locisROOTELEMENT AndAlso Not locIstDBD Then
            mnuElementErsetzenToolStripMenuItem.Enabled = True
        End If

    End Sub


#End Region

    Private Sub mnuCADSchnittstelleDefinieren_Click(sender As Object, e As EventArgs) Handles mnuCADSchnittstelleDefinieren.Click
    End Sub

#Region "Ribbon button handlers wrapper for appmenu and forecolor"

    Private Sub RibbonButtonKlassischeAnsicht_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonKlassischeAnsicht.Click
        bShowClassicStyle = Not bShowClassicStyle
        bShowClassicStyle = True
        changeStyle(False)
    End Sub

    Private Sub RibbonButtonStartProjektProjektNeu_Click(sender As Object, e As EventArgs) Handles RibbonButtonProjektNeuStartProjekt.Click
        mnuProjektNeu_Click(sender, e)
    End Sub

    Private Sub RibbonButtonProjektNeuApplicationMenu_Click(sender As Object, e As EventArgs) Handles RibbonButtonProjektNeuApplicationMenu.Click
        mnuProjektNeu_Click(sender, e)
    End Sub

    Private Sub RibbonButtonProjektSpeichernApplicationMenu_Click(sender As Object, e As EventArgs) Handles RibbonButtonProjektSpeichernApplicationMenu.Click
        mnuProjektSpeichern_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Closes through the form's normal Close path, so its closing events run.
    ''' </summary>
    Private Sub RibbonButtonBeendenApplicationMenu_Click(sender As Object, e As EventArgs) Handles RibbonButtonBeendenApplicationMenu.Click
        Me.Close()
    End Sub

    Private Sub RibbonButtonInfoKostenplanung_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonInfoKostenplanung.Click
        mnuInfoZuKostenplanung_Click(sender, e)
    End Sub

    Private Sub RibbonButtonHelpContents_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonHelpContents.Click
        mnuHelpContents_Click(sender, e)
    End Sub

    Private Sub StyleButton_Click(sender As Object, e As EventArgs) Handles RibbonToggleButtonAnsichtBlue.Click, RibbonToggleButtonAnsichtSilver.Click, RibbonToggleButtonAnsichtBlack.Click

    End Sub
    ''' <summary>
    ''' Syncs the three style toggles to the form's current style each time the menu drops down; any
    ''' other style presses none of them.
    ''' </summary>
    Private Sub rmnuRibbonMenuStyles_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles rmnuRibbonMenuStyles.DropDown
        If Me.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2010Blue Then
            RibbonToggleButtonAnsichtBlue.Pressed = True
        ElseIf Me.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2010Silver Then
            RibbonToggleButtonAnsichtSilver.Pressed = True
        ElseIf Me.VisualStyle = C1.Win.C1Ribbon.VisualStyle.Office2007Black Then
            RibbonToggleButtonAnsichtBlack.Pressed = True
        End If
    End Sub
    ''' <summary>
    ''' Writes every style change to the INI file, whatever triggered it.
    ''' </summary>
    Private Sub frmStart_VisualStyleChanged(sender As Object, e As EventArgs) Handles Me.VisualStyleChanged
        setVisualStyleInINI()
    End Sub


#End Region

#Region "Ribbon button handlers wrapper for mnu... or PerformClick popmnuButton or classic RibbonButtonSchnelldruck (classic)"

    ''' <summary>
    ''' Deletes the project across all modules; the next handler deletes only its cost-planning
    ''' part.
    ''' </summary>
    Private Sub RibbonButtonProjektLoeschenApplicdationMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonProjektLoeschenApplicdationMenu.Click
        mnuProjektLoeschenAlleModule_Click(sender, e)
    End Sub

    Private Sub RibbonButtonProjektLoeschenKPLApplicdationMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonProjektLoeschenKPLApplicdationMenu.Click
        mnuProjektLoeschenKostenplanung_Click(sender, e)
    End Sub

    Private Sub RibbonButtonSchaetzungSpeichernUnterApplicdationMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonSchaetzungSpeichernUnterApplicdationMenu.Click
        mnuKostenschaetzungSpeichernUnter_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Creates a new DIN18 estimate directly through neuKostenschaetzung instead of forwarding to a
    ''' menu handler. Values that neuKostenschaetzung may return through the last arguments, such as
    ''' whether an estimate was created, are not read here.
    ''' </summary>
    Private Sub RibbonButtonNachDIN27618ApplicationMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonNachDIN27618ApplicationMenu.Click

        ' Definition key for neuKostenschaetzung; the custom-definition handler below passes a
        ' button's Tag in this place.
        Dim locDefinition As String = "DIN18"
        Dim locProNrNeu As String = ""
        Dim locSzNameNeu As String = ""
        Dim locSaveOriginal As Boolean = False
        Dim locSaveInContext As Boolean = False
        Dim locForParentWithCloseX As Boolean = True
        Dim locForMDI As Boolean = True
        Dim locOnlySAVE As Boolean = False
        Dim locNewBKBNetCreated As Boolean = False

        neuKostenschaetzung(locDefinition, locProNrNeu, locSzNameNeu, locSaveOriginal, locSaveInContext, locForParentWithCloseX, locForMDI, locOnlySAVE, locNewBKBNetCreated)

    End Sub

    Private Sub RibbonButtonNachDIN27608ApplicationMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonNachDIN27608ApplicationMenu.Click
        mnuNeuKostenschaetzungNachDIN06_Click(sender, e)
    End Sub

    Private Sub RibbonButtonNachDIN27693ApplicationMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonNachDIN27693ApplicationMenu.Click
        NeuKostenschaetzungNachDIN93_Click(sender, e)
    End Sub

    Private Sub RibbonButtonNachDIN27681ApplicationMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonNachDIN27681ApplicationMenu.Click
        NeuKostenschaetzungNachDIN81_Click(sender, e)
    End Sub

    Private Sub RibbonButtonNachLBApplicationMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonNachLBApplicationMenu.Click
        NeuKostenschaetzungNachLB_Click(sender, e)
    End Sub

    Private Sub RibbonButtonNachAKSApplicationMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonNachAKSApplicationMenu.Click
        NeuKostenschaetzungNachAKS_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when attached to a button at run time. The sender
    ''' must be a RibbonButton whose Tag holds the definition name, since CType throws for any other
    ''' sender. Apart from the definition, the arguments match those of the DIN18 handler.
    ''' </summary>
    Private Sub RibbonButtonNachEigeneDefinitionApplicationMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim locEnglishNameDefinition As String = CStr(CType(sender, C1.Win.C1Ribbon.RibbonButton).Tag)
        Dim locProNrNeu As String = ""
        Dim locSzNameNeu As String = ""
        Dim locSaveOriginal As Boolean = False
        Dim locSaveInContext As Boolean = False
        Dim locForParentWithCloseX As Boolean = True
        Dim locForMDI As Boolean = True
        Dim locOnlySAVE As Boolean = False
        Dim locNewBKBNetCreated As Boolean = False

        neuKostenschaetzung(locEnglishNameDefinition, locProNrNeu, locSzNameNeu, locSaveOriginal, locSaveInContext, locForParentWithCloseX, locForMDI, locOnlySAVE, locNewBKBNetCreated)

    End Sub

    ''' <summary>
    ''' Also has no Handles clause; the same target is bound through
    ''' RibbonButtonKGAnlegenSchaetzungBearbeiten_Click.
    ''' </summary>
    Private Sub RibbonButtonKGAnlegenApplicationMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        mnuEigeneKostengruppenBearbeiten_Click(sender, e)
    End Sub

    Private Sub RibbonButtonSchnelldruckApplicationMenu_Click(sender As Object, e As EventArgs) Handles RibbonButtonSchnelldruckApplicationMenu.Click
        mnuSchnelldruck_Click(sender, e)
    End Sub

    Private Sub RibbonButtonSchnelldruckInvestApplicationMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonSchnelldruckInvestApplicationMenu.Click
        mnuSchnelldruckInvestitionsgenehmigung_Click(sender, e)
    End Sub

    Private Sub RibbonButtonDruckenListenApplicationMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RibbonButtonDruckenListenApplicationMenu.Click
        mnuDrucken_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Rebuilds the recent-work list every time the application menu opens, so it always shows the
    ''' current entries.
    ''' </summary>
    Private Sub RibbonApplicationMenu_DropDown(sender As Object, e As EventArgs) Handles RibbonApplicationMenu.DropDown
        Fill_mnuLASTFIVE()
    End Sub

    ''' <summary>
    ''' Loads an estimate from a recent-work menu item by calling that item's click handler with
    ''' Nothing as the event args.
    ''' </summary>
    Private Sub RibbonButtonLoadBKBNetByRibbon(ByVal parMnuLASTFIVE As ToolStripMenuItem)
        mnuLASTFIVEX_Click(parMnuLASTFIVE, Nothing)
    End Sub

    ''' <summary>
    ''' Toggles the pinned state of a recent-work entry. A simulated right-click first goes to the
    ''' item's mouse-down handler. The item's Tag is then read as an estimate ID, where a negative
    ''' value requests pinning and a positive one unpinning. The matching INI entry, numbered from 1
    ''' under the LastWorkFile section, gains a leading "$" when pinned or loses its first character
    ''' when unpinned, and a post message asks the start menu to refresh.
    ''' </summary>
    Private Sub RibbonButtonPinUnPinBKBNetByRibbon(ByVal parMnuLASTFIVE As ToolStripMenuItem)

        ' Synthetic right-button event with zero clicks and zero coordinates.
        mnuLASTFIVEX_MouseDown(parMnuLASTFIVE, New MouseEventArgs(MouseButtons.Right, 0, 0, 0, 0))


        Dim locBKBNetIDForLastFiveByIDinMenuItem As Integer = 0
        ' A Tag that is not an integer, or is 0, ends the method after the mouse-down call,
        ' without any INI change.
        If Integer.TryParse(parMnuLASTFIVE.Tag.ToString, locBKBNetIDForLastFiveByIDinMenuItem) AndAlso locBKBNetIDForLastFiveByIDinMenuItem <> 0 Then
            Dim locPinUnPin As Boolean = False
            ' Example: Tag "-17" means pin estimate 17; Tag "17" means unpin it.
            If locBKBNetIDForLastFiveByIDinMenuItem < 0 Then
                locPinUnPin = True
                locBKBNetIDForLastFiveByIDinMenuItem = locBKBNetIDForLastFiveByIDinMenuItem * -1
            End If

            Dim locKoBKBNetPinung As New cBaseBKBNet
            locKoBKBNetPinung.ID = locBKBNetIDForLastFiveByIDinMenuItem
            ' Laden fills the object from its ID; an ID above 0 afterwards is taken as a
            ' successful load.
            locKoBKBNetPinung.Laden()

            If locKoBKBNetPinung.ID > 0 Then

                Dim locProNr As String = ""
                Dim locProBez As String = ""
                FunktionenNET.GetProNrBezFromProId(locKoBKBNetPinung.ProjektID, locProNr, locProBez)

                Dim locBKBNetName As String = ""
                locBKBNetName = locKoBKBNetPinung.Bezeichnung

                ' Search text built from the project number and the quoted name; for example,
                ' project P100 and estimate Halle give P100 - "Halle".
                Dim locBKBNetString As String = ""
                locBKBNetString = locProNr
                locBKBNetString &= " - """ & locBKBNetName & """"

                Dim locIniEintrag As String = ""
                Dim locIniBechwinIdentifier As String = "App\33\LastWorkFile"
                Dim locIniBechAppIdentifier As String
                Dim locloop As Integer = 1
                Dim locLastWorkFileExists As Boolean = False
                ' Reads entries 1, 2, 3 and so on with an empty default; the first missing or
                ' empty entry ends the loop, so entries after a gap are never reached.
                Do
                    locIniBechAppIdentifier = locloop.ToString
                    locIniEintrag = ModBpIniNET.Bechwin_Eintrag(locIniBechwinIdentifier, locIniBechAppIdentifier, "")
                    ' This is a substring match: any entry containing the search text counts.
                    If locIniEintrag.Contains(locBKBNetString) Then
                        ' A leading "$" marks an entry as pinned.
                        If locIniEintrag.StartsWith("$") Then
                            If locPinUnPin Then
                                'Do nothing, BKBNet is already pinned
                            Else
                                locIniBechAppIdentifier = locloop.ToString
                                ' Unpins by writing the entry back without its first character,
                                ' the "$".
                                ModBpIniNET.Bechwin_Schreiben(locIniBechwinIdentifier, locIniBechAppIdentifier, locIniEintrag.Substring(1))
                                locLastWorkFileExists = True
                                Exit Do
                            End If
                        Else
                            If locPinUnPin Then
                                locIniBechAppIdentifier = locloop.ToString
                                ' Pins by prefixing "$"; only the first entry that needs a change
                                ' is written, and then the loop stops.
                                ModBpIniNET.Bechwin_Schreiben(locIniBechwinIdentifier, locIniBechAppIdentifier, "$" & locIniEintrag)
                                locLastWorkFileExists = True
                                Exit Do
                            Else
                                'Do nothing, BKBNet is already unpinned
                            End If

                        End If
                    End If
                    locloop = locloop + 1
                Loop Until locIniEintrag = ""

                ' The refresh message is sent only when an entry was written; if every match was
                ' already in the requested state, nothing is sent.
                If locLastWorkFileExists Then
                    Dim loc_KPL_RefreshMenu As Boolean = False 'Falls Ribbon, dann False
                    clsPost_PostSend(enumPOST_SenderType.KOSTENPLANUNG, "kostenplanung", 0, enumPOST_ReceiverType.KOPLANUNG_START, "STARTMENUE", 0, enumPOST_MessageType.DATEN_AKTUALISIEREN, 0, False, "", "", "STARTMENUE_LASTWORKFILE",
                                loc_KPL_RefreshMenu)
                End If
            End If
        End If

    End Sub

#End Region

#Region "Ribbon button handlers wrapper for mnu... or PerformClick popmnuButton"

    Private Sub RibbonButtonProjektNrAendernStartProjekt_Click(sender As Object, e As EventArgs) Handles RibbonButtonProjektNrAendernStartProjekt.Click
        mnuProjektAendern_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Serves both the popup item and the ribbon button; both reach NeuKostenschaetzungNachLB_Click
    ''' through the application-menu handler.
    ''' </summary>
    Private Sub RibbonButtonNeuLBSchaetzungStartSchaetzung_Click(sender As Object, e As EventArgs) Handles popmnuNeuNachLB.Click, RibbonButtonNeuLBSchaetzungStartBearbeiten.Click
        RibbonButtonNachLBApplicationMenu_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Both sources create a DIN18 estimate through the application-menu handler above.
    ''' </summary>
    Private Sub RibbonButtonNeuDIN276SchaetzungStartSchaetzung_Click(sender As Object, e As EventArgs) Handles popmnuNeuNachDIN276.Click, RibbonSplitButtonNeuDIN276SchaetzungStartBearbeiten.Click
        RibbonButtonNachDIN27618ApplicationMenu_Click(sender, e)
    End Sub

    Private Sub RibbonButtonKopierenSchaetzungProIntStartSchaetzung_Click(sender As Object, e As EventArgs) Handles RibbonButtonSchaetzungCopyProIntSchaetzungBearbeiten.Click
        mnuKopiereAktSchaetzung_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Copying to another project uses the same "save as" handler as the application-menu button.
    ''' </summary>
    Private Sub RibbonButtonKopierenSchaetzungProExtStartSchaetzung_Click(sender As Object, e As EventArgs) Handles RibbonButtonSchaetzungCopyProExtSchaetzungBearbeiten.Click
        mnuKostenschaetzungSpeichernUnter_Click(sender, e)
    End Sub

    Private Sub RibbonButtonSchaetzungDeleteStartSchaetzung_Click(sender As Object, e As EventArgs) Handles RibbonButtonSchaetzungDeleteSchaetzungBearbeiten.Click
        mnuKostenschaetzungLoeschen_Click(sender, e)
    End Sub

    Private Sub RibbonButtonSchaetzungRenameSchaetzungBearbeiten_Click(sender As Object, e As EventArgs) Handles RibbonButtonSchaetzungRenameSchaetzungBearbeiten.Click
        mnuSchaetzungUmbenennen_Click(sender, e)
    End Sub

    ''' <summary>
    ''' A chain of forwards that ends in mnuSchnelldruck_Click.
    ''' </summary>
    Private Sub RibbonButtonSchnelldruckGridStartReports_Click(sender As Object, e As EventArgs) Handles RibbonButtonSchnelldruckGridStartReports.Click
        RibbonButtonSchnelldruckApplicationMenu_Click(sender, e)
    End Sub

    Private Sub RibbonButtonSchnelldruckInvestStartReports_Click(sender As Object, e As EventArgs) Handles RibbonButtonSchnelldruckInvestStartReports.Click
        RibbonButtonSchnelldruckInvestApplicationMenu_Click(sender, e)
    End Sub

    Private Sub RibbonButtonDruckenKPLStartReports_Click(sender As Object, e As EventArgs) Handles RibbonButtonDruckenKPLStartReports.Click
        RibbonButtonDruckenListenApplicationMenu_Click(sender, e)
    End Sub

    Private Sub RibbonButtonKGAnlegenSchaetzungBearbeiten_Click(sender As Object, e As EventArgs) Handles RibbonButtonKGAnlegenSchaetzungBearbeiten.Click
        mnuEigeneKostengruppenBearbeiten_Click(sender, e)
    End Sub

    Private Sub RibbonButtonKostenfortStartReports_Click(sender As Object, e As EventArgs) Handles RibbonButtonKostenfortStartReports.Click
        mnuProjektkostenauswertung_Click(sender, e)
    End Sub

    Private Sub RibbonButtonAllgemeineOptsDatenDienste_Click(sender As Object, e As EventArgs) Handles RibbonButtonAllgemeineOptsDatenDienste.Click
        mnuOptAllgOpt_Click(sender, e)
    End Sub

    Private Sub RibbonButtonDatenfelderEinstellenDatenDienste_Click(sender As Object, e As EventArgs) Handles RibbonButtonDatenfelderEinstellenDatenDienste.Click
        mnuOptDatenfelderEinstellen_Click(sender, e)
    End Sub

    Private Sub RibbonButtonAufStandardZurueckDatenDienste_Click(sender As Object, e As EventArgs) Handles RibbonButtonAufStandardZurueckDatenDienste.Click
        mnuAufStandardZuruecksetzen_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Same target as the options button in the data services group.
    ''' </summary>
    Private Sub RibbonButtonAllgemeineOptsApplicationMenu_Click(sender As Object, e As EventArgs) Handles RibbonButtonAllgemeineOptsApplicationMenu.Click
        mnuOptAllgOpt_Click(sender, e)
    End Sub

    Private Sub RibbonButtonKostenkennwerteEingebSchaetzungBearb_Click(sender As Object, e As EventArgs) Handles RibbonButtonKostenkennwerteEingebSchaetzungBearb.Click
        mnuSchaetzungsparameterEingeben_Click(sender, e)
    End Sub

#End Region

#Region "Ribbon button handlers wrapper for mnu... or PerformClick popmnuButton"

    ''' <summary>
    ''' Each structure button below forwards unchanged to the matching insert menu handler, so the
    ''' ribbon and the menu behave the same.
    ''' </summary>
    Private Sub RibbonButtonLosEinfSchaetzungStruktur_Click(sender As Object, e As EventArgs) Handles RibbonButtonLosEinfSchaetzungStruktur.Click
        mnuLosEinfuegen_Click(sender, e)
    End Sub

    Private Sub RibbonButtonBTEinfSchaetzungStruktur_Click(sender As Object, e As EventArgs) Handles RibbonButtonBTEinfSchaetzungStruktur.Click
        mnuBauteilEinfuegen_Click(sender, e)
    End Sub

    Private Sub RibbonButtonKG_LBEinfSchaetzungStruktur_Click(sender As Object, e As EventArgs) Handles RibbonButtonKG_LBEinfSchaetzungStruktur.Click
        mnuKostengruppenEinfuegen_Click(sender, e)
    End Sub

    Private Sub RibbonButtonFreieEingabeEinfSchaetzungStruktur_Click(sender As Object, e As EventArgs) Handles RibbonButtonFreieEingabeEinfSchaetzungStruktur.Click
        mnuFreieEingabeEinfuegen_Click(sender, e)
    End Sub

    Private Sub RibbonButtonElementeEinfSchaetzungStruktur_Click(sender As Object, e As EventArgs) Handles RibbonButtonElementeEinfSchaetzungStruktur.Click
        mnuElementeEinfuegenElementkatalog_Click(sender, e)
    End Sub

    Private Sub RibbonButtonPosEinfFreieEingabeSchaetzungStruktur_Click(sender As Object, e As EventArgs) Handles RibbonButtonPosEinfFreieEingabeSchaetzungStruktur.Click
        mnuFreieEingabePosition_Click(sender, e)
    End Sub

    Private Sub RibbonButtonPosEinfStammSchaetzungStruktur_Click(sender As Object, e As EventArgs) Handles RibbonButtonPosEinfStammSchaetzungStruktur.Click
        mnuStammtextePosition_Click(sender, e)
    End Sub

    Private Sub RibbonButtonPosEinfLVSchaetzungStruktur_Click(sender As Object, e As EventArgs) Handles RibbonButtonPosEinfLVSchaetzungStruktur.Click
        mnuLeistungsverzeichnisPosition_Click(sender, e)
    End Sub

#End Region

#Region "Ribbon button handlers wrapper for mnu... or PerformClick popmnuButton"


    ''' <summary>
    ''' The action buttons below reuse the menu handlers, so cut, copy, paste and delete share one
    ''' implementation with the menu.
    ''' </summary>
    Private Sub RibbonButtonCutSchaetzungAktionen_Click(sender As Object, e As EventArgs) Handles RibbonButtonCutSchaetzungAktionen.Click
        mnuAusschneiden_Click(sender, e)
    End Sub

    Private Sub RibbonButtonCopySchaetzungAktionen_Click(sender As Object, e As EventArgs) Handles RibbonButtonCopySchaetzungAktionen.Click
        mnuKopieren_Click(sender, e)
    End Sub

    Private Sub RibbonButtonPasteSchaetzungAktionen_Click(sender As Object, e As EventArgs) Handles RibbonButtonPasteSchaetzungAktionen.Click
        mnuEinfuegen_Click(sender, e)
    End Sub

    Private Sub RibbonButtonDelZeilenSchaetzungAktion_Click(sender As Object, e As EventArgs) Handles RibbonButtonDelZeilenSchaetzungAktion.Click
        mnuLoescheAktPos_Click(sender, e)
    End Sub

    Private Sub RibbonButtonSetZeileZurueckSchaetzungAktionen_Click(sender As Object, e As EventArgs) Handles RibbonButtonSetZeileZurueckSchaetzungAktionen.Click
        mnuSetNullAktPos_Click(sender, e)
    End Sub

    Private Sub RibbonButtonSchaetzpreisanpassungDatenWerte_Click(sender As Object, e As EventArgs) Handles RibbonButtonSchaetzpreisanpassungDatenWerte.Click
        mnuSchaetzpreisanpassung_Click(sender, e)
    End Sub

    Private Sub RibbonButtonBudgetwertNeuDatenWerte_Click(sender As Object, e As EventArgs) Handles RibbonButtonBudgetwertNeuDatenWerte.Click
        mnuBudgetspalteNeuBerechnen_Click(sender, e)
    End Sub

    Private Sub RibbonButtonBudgetwertNULLDatenWerte_Click(sender As Object, e As EventArgs) Handles RibbonButtonBudgetwertNULLDatenWerte.Click
        mnuBudgetspalteAuf0Setzen_Click(sender, e)
    End Sub

    Private Sub RibbonButtonBudgetNachSchaetzwertDatenWerte_Click(sender As Object, e As EventArgs) Handles RibbonButtonBudgetNachSchaetzwertDatenWerte.Click
        mnuBudgetAlsSchaetzwertUebernehmen_Click(sender, e)
    End Sub

    Private Sub RibbonButtonSchaetzwertNachBudgetDatenWerte_Click(sender As Object, e As EventArgs) Handles RibbonButtonSchaetzwertNachBudgetDatenWerte.Click
        mnuSchaetzwertAlsBudgetUebernehemen_Click(sender, e)
    End Sub

    ''' <summary>
    ''' The check box click is forwarded as it is; its checked state is not read here.
    ''' </summary>
    Private Sub RibbonCheckBoxBudgetspalteSperrenDatenWerte_Click(sender As Object, e As EventArgs) Handles RibbonCheckBoxBudgetspalteSperrenDatenWerte.Click
        mnuGesamtschaetzsummeSperren_Click(sender, e)
    End Sub

#End Region

#Region "Ribbon button handlers wrapper for mnu... or PerformClick popmnuButton"


    ''' <summary>
    ''' The comparison-project buttons forward to the menu handlers without checks of their own.
    ''' </summary>
    Private Sub RibbonButtonVglProHinzuDatenVergleichsprojekte_Click(sender As Object, e As EventArgs) Handles RibbonButtonVglProHinzuDatenVergleichsprojekte.Click
        mnuVergleichsprojekteHinzufuegen_Click(sender, e)
    End Sub

    Private Sub RibbonButtonVglProEntfDatenVergleichsprojekte_Click(sender As Object, e As EventArgs) Handles RibbonButtonVglProEntfDatenVergleichsprojekte.Click
        mnuVergleichsprojekteEntfernen_Click(sender, e)
    End Sub

    Private Sub RibbonButtonVglProNeuDatenVergleichsprojekte_Click(sender As Object, e As EventArgs) Handles RibbonButtonVglProNeuDatenVergleichsprojekte.Click
        mnuErstelleVergleichsprojekt_Click(sender, e)
    End Sub

#End Region

#Region "Ribbon button handlers wrapper for mnu... or PerformClick popmnuButton"

    ''' <summary>
    ''' The data service buttons forward unchanged to their menu handlers.
    ''' </summary>
    Private Sub RibbonButtonDelNULLWertZeilenDatenDienste_Click(sender As Object, e As EventArgs) Handles RibbonButtonDelNULLWertZeilenDatenDienste.Click
        mnuLoescheNULLWertZeilen_Click(sender, e)
    End Sub

    Private Sub RibbonButtonDINBezReorgDatenDienste_Click(sender As Object, e As EventArgs) Handles RibbonButtonDINBezReorgDatenDienste.Click
        mnuDinLBBezeichnungenReorganisieren_Click(sender, e)
    End Sub

    Private Sub RibbonButtonDimBearbDatenDienste_Click(sender As Object, e As EventArgs) Handles RibbonButtonDimBearbDatenDienste.Click
        mnuDimensionenBearbeiten_Click(sender, e)
    End Sub

#End Region

#Region "Ribbon button handlers wrapper for mnu... or PerformClick popmnuButton"

    Private Sub RibbonButtonZurueckSichKPLImportSicherung_Click(sender As Object, e As EventArgs) Handles RibbonButtonZurueckSichKPLImportSicherung.Click
        mnuZuruecksichernKostenschaetzung_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Despite its name, this handler serves the partial-restore button and forwards to the partial
    ''' restore of the cost planning.
    ''' </summary>
    Private Sub RibbonButton2_Click(sender As Object, e As EventArgs) Handles RibbonButtonZurueckSichKPLTeilImportSicherung.Click
        mnuTeilruecksicherungKostenplanung_Click(sender, e)
    End Sub

    Private Sub RibbonButtonZurueckSichProImportSicherung_Click(sender As Object, e As EventArgs) Handles RibbonButtonZurueckSichProImportSicherung.Click
        mnuZuruecksichernProjekte_Click(sender, e)
    End Sub

#End Region

End Class
