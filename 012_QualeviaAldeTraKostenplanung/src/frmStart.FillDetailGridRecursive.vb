' Builds the detail grid C1FlexGridClassicDetail from a TreeNode tree whose Tag objects are
' cKoBKBNetDetail items, writing one outline row per node in depth-first pre-order. It can also
' mirror selected nodes into the tvHierarchie tree view. Static locals cache column indices,
' column visibility and a node counter across the recursive calls. The outermost call must pass
' parResetCounter True so these are initialised, and the recursion itself always passes False.
' Progress labels and bars advance every 20 nodes while the grid fills.
Imports C1.Util.Win
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Globalization.CultureInfo
Imports OleDbStandIn
Imports System.Deployment.Application

Imports GaebToolBoxV330
Imports BPControlsNet.cControlChecker
Imports BPControlsNet.cControlCheckerNew
Imports AVA.Appl.Classes
Imports AVAEvents.AVAEvents
Imports Qualevia.AldeTra.Allgemein.BPKoGrpCrea
Imports BPKoGrpCreaVB
Imports BPNet_AVA
Imports bpEleKatBase.cSecModule.cSecModes
Imports bpEleKatBase.cSecModuleBase.cSecActions
Imports BPSearchDialogBase
Imports Qualevia.AldeTra.BPSAPImport
Imports bpSAPClasses
Imports BPSAPImportBase
Imports AVA.Appl.Classes.cSharedClasses
Imports BPCoreLibBase.cBPCoreLibBase
Imports Qualevia.AVAAdminDiag.Modules
Imports Qualevia.AldeTra.Kostenplanung.cPostenbaumFill

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Appends parNode's row and then recurses into its children, so a row always comes before its
    ''' descendants. parParentTreeNodeTreeViewHierarchie is the tree-view node that new hierarchy
    ''' entries are added under, and Nothing means the tree view's top level.
    ''' </summary>
    Private Sub fillFlexRekursiv(ByVal parNode As TreeNode, ByVal parFillTreeViewHierarchie As Boolean, ByVal parParentTreeNodeTreeViewHierarchie As TreeNode, ByVal parResetCounter As Boolean)
        ' Static column indices keep their values between calls, including later top-level fills.
        ' They are only assigned in the reset branch, so a first call with parResetCounter False
        ' would write every value into column 0.
        Static NrCol As Integer
        Static BezeichnungCol As Integer
        Static gstrDimCol As Integer
        Static gstrDimOnlyCol As Integer
        Static gstrDimNurKennwertCol As Integer
        Static gstrMengeCol As Integer
        Static gstrZulKennzeichenCol As Integer
        Static EPCol As Integer
        Static GPBudgetCol As Integer
        Static GPSchaetzCol As Integer
        Static DiffBudgetSchaetzCol As Integer
        Static PrzVGPCol As Integer
        Static PrzVGPSchaetzCol As Integer
        Static MWStTatsaechlichNeuCol As Integer
        Static MWStBetragNeuVerrechnetCol As Integer
        Static MwStCol As Integer
        Static EPproBRICol As Integer
        Static EPproBGFCol As Integer
        Static EPproWFCol As Integer
        Static EPproHNFCol As Integer
        Static BemerkungCol As Integer
        Static DIN06NrCol As Integer
        Static DIN18NrCol As Integer
        Static DINFreiNrCol As Integer
        Static LBNrCol As Integer
        Static PosTypCol As Integer
        Static EPFaktorCol As Integer
        Static EPFaktorKZCol As Integer
        Static EPZuschlagCol As Integer
        Static wingmarkerCol As Integer
        ' Counts visited nodes. It is 0 for the node passed with reset and rises by 1 for each
        ' later node, so nodes 0, 20, 40, and so on update the status display.
        Static glngLfdNr As Long
        ' Visibility of the optional columns is captured once at reset. A column hidden at that
        ' moment stays empty for the whole fill, even if it is shown later.
        Static bFlexPrzVonGP, bFlexPrzVonGPSchaetz, bFlexMWSt, bFlexMWStBetragNeu As Boolean
        Static bFlexEPproBRI, bFlexEPproBGF, bFlexEPproWF, bFlexEPproHNF As Boolean

        Dim cboFlex As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic

        cboFlex = C1FlexGridClassicDetail

        If parResetCounter Then
            glngLfdNr = 0

            bFlexPrzVonGP = cboFlex.ColumnCollection("PRZVONGP").Visible
            bFlexPrzVonGPSchaetz = cboFlex.ColumnCollection("PRZVONGPSCHAETZ").Visible
            bFlexMWSt = cboFlex.ColumnCollection("MWSTTATSAECHLICH").Visible
            bFlexMWStBetragNeu = cboFlex.ColumnCollection("MWSTBETRAGNEU").Visible
            bFlexEPproBRI = cboFlex.ColumnCollection("EPPROBRI").Visible
            bFlexEPproBGF = cboFlex.ColumnCollection("EPPROBGF").Visible
            bFlexEPproWF = cboFlex.ColumnCollection("EPPROWF").Visible
            bFlexEPproHNF = cboFlex.ColumnCollection("EPPROHNF").Visible

            NrCol = cboFlex.ColIndex("NR")
            BezeichnungCol = cboFlex.ColIndex("BEZEICHNUNG")
            gstrDimCol = cboFlex.ColIndex("DIMENSION")
            gstrDimOnlyCol = cboFlex.ColIndex("DIMENSIONONLY")
            gstrDimNurKennwertCol = cboFlex.ColIndex("KENNWERTONLY")
            gstrMengeCol = cboFlex.ColIndex("MENGE")
            gstrZulKennzeichenCol = cboFlex.ColIndex("MENGEKZ")
            EPCol = cboFlex.ColIndex("EP")
            GPBudgetCol = cboFlex.ColIndex("GPBUDGET")
            GPSchaetzCol = cboFlex.ColIndex("GPSCHAETZ")
            DiffBudgetSchaetzCol = cboFlex.ColIndex("DIFFBUDGETSCHAETZ")
            PrzVGPCol = cboFlex.ColIndex("PRZVONGP")
            PrzVGPSchaetzCol = cboFlex.ColIndex("PRZVONGPSCHAETZ")
            MWStTatsaechlichNeuCol = cboFlex.ColIndex("MWSTTATSAECHLICH")
            MWStBetragNeuVerrechnetCol = cboFlex.ColIndex("MWSTBETRAGNEU")
            MwStCol = cboFlex.ColIndex("MWST")
            EPproBRICol = cboFlex.ColIndex("EPPROBRI")
            EPproBGFCol = cboFlex.ColIndex("EPPROBGF")
            EPproWFCol = cboFlex.ColIndex("EPPROWF")
            EPproHNFCol = cboFlex.ColIndex("EPPROHNF")
            BemerkungCol = cboFlex.ColIndex("BEMERKUNG")
            DIN06NrCol = cboFlex.ColIndex("DIN06NR")
            DIN18NrCol = cboFlex.ColIndex("DIN18NR")
            DINFreiNrCol = cboFlex.ColIndex("DINFREINR")
            LBNrCol = cboFlex.ColIndex("LBNR")
            PosTypCol = cboFlex.ColIndex("POSTYP")
            EPFaktorCol = cboFlex.ColIndex("EPFAKTOR")
            EPFaktorKZCol = cboFlex.ColIndex("EPFAKTORKZ")
            EPZuschlagCol = cboFlex.ColIndex("EPZUSCHLAG")
            wingmarkerCol = cboFlex.ColIndex("WINGMARKER")
        Else
            glngLfdNr = glngLfdNr + 1
        End If

        Dim KoBKBDetailTag As cKoBKBNetDetail

        ' Every node in the walked tree is expected to carry a cKoBKBNetDetail in Tag, and Name is
        ' used as that detail's key further down.
        KoBKBDetailTag = parNode.Tag

        ' A position or root element without a running number makes its owner renumber from the
        ' detail's parent before the row is written.
        If KoBKBDetailTag.LfdNr = 0 Then
            If CBool(KoBKBDetailTag.DetailIsPOSITION OrElse KoBKBDetailTag.DetailIsROOTELEMENT) Then
                'eine eintragung für den parent machen
                If Not KoBKBDetailTag.KoBKBNetParent Is Nothing Then
                    Dim detailParent As cKoBKBNetDetail = KoBKBDetailTag.KoBKBNetParent.GetParent(KoBKBDetailTag)
                    KoBKBDetailTag.KoBKBNetParent.NeuLfdNrDurchzaehlen(detailParent, True)
                End If
            End If
        End If

        Dim bolIsLB As Boolean = False

        If Not KoBKBDetailTag.KoBKBNetParent Is Nothing Then
            ' LB mode is detected by prefix here, so any NachLBoderDIN value beginning with "LB"
            ' counts.
            bolIsLB = KoBKBDetailTag.KoBKBNetParent.NachLBoderDIN.StartsWith("LB")
        End If

        Dim currentNode As TreeNode = Nothing
        ' currentNode is only set in the final Else branch. Children of FRENR, DINNR and ELENR
        ' nodes are therefore passed Nothing as their tree-view parent.
        If parFillTreeViewHierarchie Then
            If KoBKBDetailTag.Kennung = "FRENR" Or KoBKBDetailTag.Kennung = "DINNR" Or KoBKBDetailTag.Kennung = "ELENR" Then
                If Not parParentTreeNodeTreeViewHierarchie Is Nothing Then
                    If bolIsLB Then
                        ' In LB mode a single "Leistungsbereiche" group node is created under the
                        ' parent, keyed by the first such node's Name. Later siblings find
                        ' Nodes.Count above 0 and add nothing.
                        If parParentTreeNodeTreeViewHierarchie.Nodes.Count = 0 Then
                            Dim strLBklein As String = "lb"
                            Dim strLBword As String = Trt("Leistungsbereiche")
                            Dim closedIcon As String = "tree_" & strLBklein & "_closed"
                            Dim openIcon As String = "tree_" & strLBklein & "_open"

                            parParentTreeNodeTreeViewHierarchie.Nodes.Add(parNode.Name, strLBword, closedIcon, openIcon)
                        Else
                            'kein neuer Node nötig
                        End If
                    Else
                        ' Tree-view node names equal detail keys, so the parent detail is looked
                        ' up by name. An entry is added only when that parent is not itself DINNR,
                        ' FRENR or ELENR, and the node is neither ELENR nor a POSITION-type FRENR.
                        Dim parParentDetail As cKoBKBNetDetail = KoBKBDetailTag.KoBKBNetParent.KoBKBNetDetailCol(parParentTreeNodeTreeViewHierarchie.Name)
                        If Not parParentDetail.Kennung = "DINNR" And Not parParentDetail.Kennung = "FRENR" And Not parParentDetail.Kennung = "ELENR" Then
                            If Not CBool(KoBKBDetailTag.Kennung = "ELENR" Or (KoBKBDetailTag.Kennung = "FRENR" AndAlso KoBKBDetailTag.FRENRTyp = "POSITION")) Then
                                Dim elemname = KoBKBDetailTag.Kennung.ToLower
                                Dim knotentext = KoBKBDetailTag.Nr & sTreeTrenner & KoBKBDetailTag.Bezeichnung
                                ' Icon keys are built from the lowercased Kennung, so a DINNR
                                ' gives "tree_dinnr_closed" and "tree_dinnr_open".
                                Dim closedIcon As String = "tree_" & elemname & "_closed"
                                Dim openIcon As String = "tree_" & elemname & "_open"
                                parParentTreeNodeTreeViewHierarchie.Nodes.Add(parNode.Name, knotentext, closedIcon, openIcon)
                            End If
                        End If
                    End If
                Else
                    'das Root Element

                End If
            Else
                ' Other kinds always get a tree-view node, placed at the top level when no parent
                ' is given. It becomes currentNode, so the descendants nest beneath it.
                Dim closedIcon As String = "tree_" & KoBKBDetailTag.Kennung.ToLower & "_closed"
                Dim openIcon As String = "tree_" & KoBKBDetailTag.Kennung.ToLower & "_open"
                If parParentTreeNodeTreeViewHierarchie Is Nothing Then
                    currentNode = tvHierarchie.Nodes.Add(parNode.Name, KoBKBDetailTag.Nr & sTreeTrenner & KoBKBDetailTag.Bezeichnung, closedIcon, openIcon)
                Else
                    currentNode = parParentTreeNodeTreeViewHierarchie.Nodes.Add(parNode.Name, KoBKBDetailTag.Nr & sTreeTrenner & KoBKBDetailTag.Bezeichnung, closedIcon, openIcon)
                End If
            End If
        End If

        ' Updating the UI only every 20th node keeps the cost low. DoEvents lets the form repaint
        ' during a long fill, but it also processes pending user input while the method is still
        ' running.
        If glngLfdNr Mod 20 = 0 Then
            SetStatusBarLabels(KoBKBDetailTag.BezeichnungKennung & ": " & KoBKBDetailTag.Nr & " " & KoBKBDetailTag.Bezeichnung, LBBruttoNetto.Text, LBAktiveSchaetzung.Text, LBPhaseSchaetzung.Text, LBLesestatus.Text, "")
            PBFortschritt.PerformStep()
            RibbonPBFortschritt.PerformStep()
            Application.DoEvents()
        End If

        ' Rows are only appended, so the caller is responsible for clearing the grid before the
        ' first call.
        cboFlex.Rows = cboFlex.Rows + 1

        Dim intRow As Integer = cboFlex.Rows - 1
        ' Every row is a subtotal row whose outline level equals TreeNode.Level: the root is 0 and
        ' its children are 1. This lets the grid collapse along the same hierarchy as the tree.
        ' RowData keeps the node name for finding the detail again.
        cboFlex.IsSubtotal(intRow) = True
        cboFlex.RowOutlineLevel(intRow) = CShort(parNode.Level)
        cboFlex.RowData(intRow) = parNode.Name

        cboFlex.TextMatrix(intRow, NrCol) = KoBKBDetailTag.Nr
        cboFlex.TextMatrix(intRow, BezeichnungCol) = KoBKBDetailTag.Bezeichnung
        cboFlex.TextMatrix(intRow, gstrDimCol) = KoBKBDetailTag.Dimension
        ' The dimension is classified by the owner. Cases 0 and 2 copy it as the unit and clear
        ' the Kennwert column. Case 1 treats it as a Kennwert, showing that parameter's unit plus
        ' the raw name. Case 3 leaves both columns unwritten.
        Select Case KoBKBDetailTag.KoBKBNetParent.WhatIsDimension(KoBKBDetailTag.Dimension)
            Case 0, 2
                cboFlex.TextMatrix(intRow, gstrDimOnlyCol) = KoBKBDetailTag.Dimension
                cboFlex.TextMatrix(intRow, gstrDimNurKennwertCol) = ""
            Case 1
                Dim strHelpDimFromKennwert As String
                strHelpDimFromKennwert = KoBKBDetailTag.KoBKBNetParent.GetDimOfBauParameter(KoBKBDetailTag.Dimension)

                cboFlex.TextMatrix(intRow, gstrDimOnlyCol) = strHelpDimFromKennwert  'Einheit zum Kennwert
                cboFlex.TextMatrix(intRow, gstrDimNurKennwertCol) = KoBKBDetailTag.Dimension
            Case 3
                'nichts da die Dim als konstante eingetragen ist
        End Select
        ' Quantities get three decimals with group separators from the current culture, so under
        ' en-US 1234.5 becomes "1,234.500".
        cboFlex.TextMatrix(intRow, gstrMengeCol) = KoBKBDetailTag.Menge.ToString("#,###,###,##0.000")
        cboFlex.TextMatrix(intRow, gstrZulKennzeichenCol) = KoBKBDetailTag.MengeKZ.ToString
        cboFlex.TextMatrix(intRow, EPCol) = KoBKBDetailTag.EP.ToString(MYNumberFormatEP)
        cboFlex.TextMatrix(intRow, GPBudgetCol) = KoBKBDetailTag.GPBudget.ToString("#,###,###,##0.00")

        cboFlex.TextMatrix(intRow, GPSchaetzCol) = KoBKBDetailTag.GPSchaetz.ToString("#,###,###,##0.00")
        Dim diff As Decimal = KoBKBDetailTag.DiffBudgetSchaetz
        ' The difference is shown with its sign flipped. A DiffBudgetSchaetz of 150 appears as
        ' "-150.00" and one of -20 appears as "20.00".
        cboFlex.TextMatrix(intRow, DiffBudgetSchaetzCol) = (-diff).ToString("#,###,###,##0.00")

        ' The optional columns are written only when they were visible at reset, which saves
        ' formatting work for hidden columns.
        If bFlexPrzVonGP Then cboFlex.TextMatrix(intRow, PrzVGPCol) = KoBKBDetailTag.PrzVonGP.ToString("#,###,###,##0.00")
        If bFlexPrzVonGPSchaetz Then
            ' The form-level flag chooses which percentage goes into the same column: the
            ' root-based PrzVonGPSchaetzRoot or the PrzVonGPSchaetz value.
            If bShowPRZVONGPSCHAETZByRoot Then
                cboFlex.TextMatrix(intRow, PrzVGPSchaetzCol) = KoBKBDetailTag.PrzVonGPSchaetzRoot.ToString("#,###,###,##0.00")
            Else
                cboFlex.TextMatrix(intRow, PrzVGPSchaetzCol) = KoBKBDetailTag.PrzVonGPSchaetz.ToString("#,###,###,##0.00")
            End If
        End If
        ' Both VAT columns read their values through an accessor keyed with "GPSchaetz", so they
        ' are based on the estimate amounts.
        If bFlexMWSt Then cboFlex.TextMatrix(intRow, MWStTatsaechlichNeuCol) = KoBKBDetailTag.MWStTatsaechlichNeu("GPSchaetz").ToString("#,###,###,##0.00")
        If bFlexMWStBetragNeu Then cboFlex.TextMatrix(intRow, MWStBetragNeuVerrechnetCol) = KoBKBDetailTag("GPSchaetz").ToString("#,###,###,##0.00")
        cboFlex.TextMatrix(intRow, MwStCol) = KoBKBDetailTag.MWSt.ToString("#,###,###,##0.00")
        If bFlexEPproBRI Then cboFlex.TextMatrix(intRow, EPproBRICol) = KoBKBDetailTag.EPproBRI.ToString(MYNumberFormatEP)
        If bFlexEPproBGF Then cboFlex.TextMatrix(intRow, EPproBGFCol) = KoBKBDetailTag.EPproBGF.ToString(MYNumberFormatEP)
        If bFlexEPproWF Then cboFlex.TextMatrix(intRow, EPproWFCol) = KoBKBDetailTag.EPproWF.ToString(MYNumberFormatEP)
        If bFlexEPproHNF Then cboFlex.TextMatrix(intRow, EPproHNFCol) = KoBKBDetailTag.EPproHNF.ToString(MYNumberFormatEP)

        cboFlex.TextMatrix(intRow, BemerkungCol) = KoBKBDetailTag.Bemerkung
        cboFlex.TextMatrix(intRow, DIN06NrCol) = KoBKBDetailTag.DIN06Nr
        cboFlex.TextMatrix(intRow, DIN18NrCol) = KoBKBDetailTag.DIN18Nr
        cboFlex.TextMatrix(intRow, DINFreiNrCol) = KoBKBDetailTag.DINFreiNr
        cboFlex.TextMatrix(intRow, LBNrCol) = KoBKBDetailTag.LBNr
        cboFlex.TextMatrix(intRow, PosTypCol) = KoBKBDetailTag.PosTyp

        ' The default icon key is "flex_" plus the lowercased Kennung, for example "flex_dinnr".
        ' FRENR is skipped because its icon depends on its type below.
        If KoBKBDetailTag.Kennung <> "FRENR" Then
            Dim elemname = "flex_" & KoBKBDetailTag.Kennung.ToLower
            cboFlex.SetCellImage(intRow, NrCol, imlFlex.Images.Item(elemname))
        End If
        ' Unlike the prefix test above, this override needs NachLBoderDIN to be exactly "LB"
        ' before a DINNR row gets the "flex_lb" icon.
        If KoBKBDetailTag.Kennung = "DINNR" Then
            If KoBKBDetailTag.KoBKBNetParent.NachLBoderDIN = "LB" Then
                cboFlex.SetCellImage(intRow, NrCol, imlFlex.Images.Item("flex_lb"))
            End If
        End If

        ' FRENR icon choice: positions get "flex_frenrpos", with an empty PosTyp displayed as
        ' "NNN". Otherwise a computed GPSchaetz wins, and after that the LB/DIN mode decides.
        If KoBKBDetailTag.Kennung = "FRENR" Then
            If KoBKBDetailTag.FRENRTyp = "POSITION" Then
                cboFlex.SetCellImage(intRow, NrCol, imlFlex.Images.Item("flex_frenrpos"))
                If KoBKBDetailTag.PosTyp = "" Then cboFlex.TextMatrix(intRow, PosTypCol) = "NNN"
            Else
                If KoBKBDetailTag.GPSchaetzErrechnet Then
                    cboFlex.SetCellImage(intRow, NrCol, imlFlex.Images.Item("flex_kgsumfre"))
                Else
                    If KoBKBDetailTag.KoBKBNetParent.NachLBoderDIN.StartsWith("LB") Then
                        cboFlex.SetCellImage(intRow, NrCol, imlFlex.Images.Item("flex_lbfre"))
                    Else
                        cboFlex.SetCellImage(intRow, NrCol, imlFlex.Images.Item("flex_dinnrfre"))
                    End If
                End If
            End If
        End If

        ' The EP factor and surcharge columns are filled only for positions and the root element.
        ' All other rows leave them empty.
        If KoBKBDetailTag.DetailIsPOSITION OrElse KoBKBDetailTag.DetailIsROOTELEMENT Then
            'ep faktor
            cboFlex.TextMatrix(intRow, EPFaktorCol) = KoBKBDetailTag.EPFaktor.ToString("#,###,###,##0.000")
            cboFlex.TextMatrix(intRow, EPFaktorKZCol) = KoBKBDetailTag.EPFaktorKZ.ToString
            cboFlex.TextMatrix(intRow, EPZuschlagCol) = KoBKBDetailTag.EPZuschlag.ToString(MYNumberFormatEP)

            If KoBKBDetailTag.TextQuelle IsNot Nothing Then
                ' For these text sources, the first collection entry whose exact runtime type is
                ' cTextQuelleSTLBBau is used, so derived types are not picked up. If its
                ' completeness flag reads "false" in any casing, the row is marked "L" in the wing
                ' marker column.
                Select Case KoBKBDetailTag.TextQuelle
                    Case "DBD-KOSELE", "DBD-BIMELE", "STLB-BAU"
                        Dim objCol As Collection = KoBKBDetailTag.GetCollectionOfTextQuellen
                        Dim sQuelleSTLBBau As cTextQuelleSTLBBau = Nothing
                        For Each detailSubTextQuelle As Object In objCol
                            If detailSubTextQuelle.GetType().Equals(GetType(cTextQuelleSTLBBau)) Then
                                sQuelleSTLBBau = detailSubTextQuelle
                                Exit For
                            End If
                        Next
                        If Not sQuelleSTLBBau Is Nothing Then
                            If sQuelleSTLBBau.STLBPosIsComplete.ToUpper = "FALSE" Then
                                cboFlex.TextMatrix(intRow, wingmarkerCol) = "L"
                            End If
                        End If
                End Select
            End If
        End If

        ' Element types are matched case-insensitively. An unrecognised type keeps the
        ' "flex_elenr" icon set earlier.
        If KoBKBDetailTag.Kennung = "ELENR" Then
            Select Case KoBKBDetailTag.ELENRTyp.ToUpper()
                Case "FEINELEMENT"
                    cboFlex.SetCellImage(intRow, NrCol, imlFlex.Images.Item("flex_elenrfein_blau"))
                Case "GROBELEMENT"
                    cboFlex.SetCellImage(intRow, NrCol, imlFlex.Images.Item("flex_elenrgrob_blau"))
                Case "MAKROELEMENT"
                    cboFlex.SetCellImage(intRow, NrCol, imlFlex.Images.Item("flex_elenrmak_blau"))
                Case "GEBAEUDEELEMENT"
                    cboFlex.SetCellImage(intRow, NrCol, imlFlex.Images.Item("flex_elenrgeb_blau"))
            End Select
            If KoBKBDetailTag.PosTyp = "" Then cboFlex.TextMatrix(intRow, PosTypCol) = "NNN"

            ' Returning here means an ELENR node's children are never added. It also means the
            ' blanking for heading and hierarchy rows below does not apply to ELENR rows.
            Exit Sub
        End If

        ' Heading rows are blanked afterwards, overwriting the values written above. Only
        ' BEZEICHNUNG survives, so the fixed columns are untouched.
        If KoBKBDetailTag.DetailIsUEBERSCHRIFT Then
            For iCol = cboFlex.FixedCols To cboFlex.Cols - 1
                If cboFlex.ColKey(iCol) <> "BEZEICHNUNG" Then cboFlex.TextMatrix(intRow, iCol) = Nothing
            Next
        End If
        ' Hierarchy rows keep GPSCHAETZ as well as BEZEICHNUNG. When a detail is flagged both
        ' heading and hierarchy, the heading loop has already cleared GPSCHAETZ.
        If KoBKBDetailTag.DetailIsHIERARCHIE Then
            For iCol = cboFlex.FixedCols To cboFlex.Cols - 1
                If cboFlex.ColKey(iCol) <> "BEZEICHNUNG" AndAlso cboFlex.ColKey(iCol) <> "GPSCHAETZ" Then
                    cboFlex.TextMatrix(intRow, iCol) = Nothing
                End If
            Next
        End If

        ' Children are visited in TreeNode order with reset False, so the counter and cached
        ' columns carry on. currentNode gives each child its tree-view parent.
        For Each myNode As TreeNode In parNode.Nodes

            fillFlexRekursiv(myNode, parFillTreeViewHierarchie, currentNode, False)

        Next

        ' Only the local reference is released here, and the grid and its rows are unaffected.
        cboFlex = Nothing

    End Sub

End Class
