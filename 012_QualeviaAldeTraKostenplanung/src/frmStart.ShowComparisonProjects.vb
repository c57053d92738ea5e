' Adds comparison-project columns to the detail estimate grid and fills a separate info grid with
' per-key-figure prices for each comparison project and for the current estimate.
' vergleichsProjekteEinblenden parses the stored semicolon list of column keys, loads each
' referenced project, and adds one detail column per usable comparison entry. It then adds one
' current-estimate EP column per key figure and writes unit prices, totals and quantities into the
' info grid. Finally it hands each current-estimate EP column to fill_SpalteEPPROKENNUNG_AKTUELLE,
' which divides each detail row's GPSCHAETZ by the current project's key-figure quantity. The
' current project (KoProjektAktuell) and both grids are form state shared by all three methods,
' and the menu handler clears that state again.
#Region "Imports"
Imports BPCoreNET
Imports C1.Win.C1FlexGrid.Classic

#End Region
Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    ''' <summary>
    ''' Kostenkennwerte wurden aus Projekten genommen und alle Mengen in der Detail befüllt. 
    ''' Der Detail GP Schätzwert wurde aufgeteilt auf die anderen Kostenkennwerte anhand der zum Detailelement gehörenden Vergleichs Kostenkennwert Menge aus parGPSCHAETZVGL_PROID_BKBID
    ''' </summary>
    ''' <param name="parGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon">Enthällt die ProjektID des Projektes aus dem die Detailelementschätzung stammt und die BKBID des Detailelementes</param>
    ''' <param name="parNachLBoderDIN">In dieser Preission wird die Schätzung im Detail berechnet</param>
    ''' <remarks>Der Spaltenname des Grid (C1FlexGridClassicDetail) spiegelt die Vergleichsprojekt und die Vergleichselement ID wieder, da diese in einem im Trvdetail ausgewählten Knoten cBKBNet Eintragungen steht
    ''' In Zeilen wird der EP kalkulatorisch in der Art eingetragen
    ''' EP * Menge des Gewerkes= GP geteilt durch Menge des Gewerkes im Vergleichsprojekt = Daten (EP, Menge, Menge des Gewerkes)
    ''' Jede Kenngröße erhält für EP, GP und Menge der Bezugskenngrösse eine eigene Zeile (so entstehen bei x Kenngrößen 1 + x*3 Zeilen im Grid C1FlexGridClassicVglProINFO). 
    ''' Dann kommen alle Daten aus Vergleichsprojekten aus der Speicherung für die Detail zur Verfügung
    ''' Eine Neuberechnung aller Daten der Vergleiche ist notwendig wenn in der Detailzeile die Daten sich ändern. 
    ''' </remarks>
    Private Function vergleichsProjekteEinblenden(ByRef parGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon As String, ByVal parNachLBoderDIN As String, ByVal parBrutto As Boolean) As cKoProjekt()
        ' Stays Nothing when the input is empty, when an old-format list is discarded, or when an
        ' exception is caught below, so callers must handle a Nothing result.
        Dim retVal As cKoProjekt() = Nothing

        ' Comparison is done on the trimmed text, so a list of only blanks counts as empty. In
        ' that case nothing is shown and the radio-button settings at the end are not applied
        ' either, because they sit in the Case Else branch.
        Select Case parGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon.Trim
            Case ""
            Case Else
                ' Only lists whose keys carry the "_KUERZEL_" part can be parsed below, since
                ' field 6 of each key is the key-figure abbreviation. Older lists without it are
                ' discarded rather than parsed.
                If Not parGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon.Contains("_KUERZEL_") Then
                    If bIstEntwicklungNET() Then
                        MsgBox("Zur Schätzung sind Alte VGLSchaetzSpalten hinterlegt ohne ""_KUERZEL_"". Vergleichsprojekte müssen erneut eingebunden werden!!! Just For INFO intern (MAXI)")
                    End If
                    ' Without a current project or current BKBNet there is nowhere to store the
                    ' cleared list, so the method leaves without changing the parameter.
                    If KoProjektAktuell Is Nothing Then Exit Select
                    If KoProjektAktuell.KoBKBNetAktuell Is Nothing Then Exit Select
                    ' The parameter is ByRef, so the caller also receives the empty list, and the
                    ' stored VGLSchaetzSpalten is cleared and saved so the old entries do not come
                    ' back on the next load.
                    parGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon = ""
                    KoProjektAktuell.KoBKBNetAktuell.VGLSchaetzSpalten = ""
                    KoProjektAktuell.KoBKBNetAktuell.Speichern()

                    Exit Select
                End If
                Try
                    ' Paired with EndCursorAnimation in the Finally block, so the cursor animation
                    ' is stopped even when loading a comparison project throws.
                    StartCursorAnimation(False)

                    ' Each element is one column key. Example:
                    ' "$GPSCHAETZVGL_PROID_12_BKBNETID_34_KUERZEL_BGF" splits on "_" into seven
                    ' fields, of which index 2 (12) is the project ID, index 4 (34) the BKBNet ID
                    ' and index 6 (BGF) the key-figure abbreviation.
                    Dim allParts2 As String() = parGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon.Split(";")
                    ' Holds each distinct key-figure abbreviation once, keyed by itself, so the
                    ' info grid gets one three-row block per key figure even when several
                    ' comparison projects use the same one.
                    Dim iColAllKenngroessen As New Collection
                    ' iaKoProjekt and iaVglKenngroesse are parallel arrays with one slot per list
                    ' element. Later loops use the same running index into both, so every element
                    ' gets a slot, including projects that turn out to be unusable.
                    Dim iaKoProjekt(allParts2.Length - 1) As cKoProjekt
                    Dim iaVglKenngroesse(allParts2.Length - 1) As String
                    Dim iIndex As Integer = 0
                    For Each iKoProProIdKoBKBNetId As String In allParts2
                        Dim allParts As String() = iKoProProIdKoBKBNetId.Split("_")
                        ' CInt throws on a non-numeric field, and Split yields too few fields on a
                        ' malformed key. Either case lands in the Catch below and aborts the whole
                        ' display.
                        Dim iProjektId As Integer = CInt(allParts(2))
                        Dim iBKBNetId As Integer = CInt(allParts(4))
                        Dim iVglKenngroesse As String = CStr(allParts(6))
                        ' Collection.Add with an existing key would throw, so a duplicate
                        ' abbreviation is checked first and only added once.
                        If iColAllKenngroessen.Contains(iVglKenngroesse) = False Then
                            iColAllKenngroessen.Add(iVglKenngroesse, iVglKenngroesse)
                        End If
                        Dim iKoProjekt As New cKoProjekt
                        With iKoProjekt
                            .ID = iProjektId
                            .LadenTyp = "bVergl=-1"
                            .Laden(parNachLBoderDIN)
                            ' Jedes Projekt hat nur ein KoBKBNet und dieses hat nur ein KoBKBNetKenngröße für die Vergleichskenngröße                            
                            If .KoBKBNetCol.Count = 1 Then
                                Dim iKoBKBNet As cKoBKBNet = CType(.KoBKBNetCol(1), cKoBKBNet)
                                If iKoBKBNet.ID = iBKBNetId Then
                                    iKoBKBNet.Laden()
                                    .KoBKBNetAktuell = iKoBKBNet
                                    iKoBKBNet.Fill_Kenngroessen()
                                    Dim iKoBKBNetKenngroesse As cKoBKBNetKenngroessen = Nothing
                                    ' There is no Exit For, so if the abbreviation occurs more
                                    ' than once, the last match wins.
                                    For Each iKenngr As cKoBKBNetKenngroessen In iKoBKBNet.KoBKBNetKenngroessenCol
                                        If iKenngr.KoKenngroessenKuerzel = iVglKenngroesse Then
                                            iKoBKBNetKenngroesse = iKenngr
                                        End If
                                    Next
                                    If iKoBKBNetKenngroesse Is Nothing Then
                                        .KoBKBNetAktuell = Nothing
                                    Else
                                        ' Rejecting zero and negative quantities here keeps the
                                        ' divisions by this quantity further down from dividing by
                                        ' zero.
                                        If iKoBKBNetKenngroesse.Menge <= 0 Then
                                            .KoBKBNetAktuell = Nothing
                                        End If
                                    End If
                                Else
                                    .KoBKBNetAktuell = Nothing
                                End If
                            Else
                                .KoBKBNetAktuell = Nothing
                                If bIstEntwicklungNET() Then
                                    MsgBox("vergleichsProjekteEinblenden: ProjektNr: '" & .ProNr & "' hat mehrere Vergleichsprojekte oder keines für KGTyp: " & parNachLBoderDIN & vbNewLine & "Projekt oder Vergleichsprojektschätzung wurden vermutlich gelöscht! Just for Info", MsgBoxStyle.SystemModal, "Nur bIstEntwicklungNet")

                                End If
                            End If
                        End With
                        ' Stored even when KoBKBNetAktuell is Nothing, so the slot positions still
                        ' match iaVglKenngroesse.
                        iaKoProjekt(iIndex) = iKoProjekt
                        iaVglKenngroesse(iIndex) = iVglKenngroesse
                        iIndex += 1
                    Next ' For Each iKoProProIdKoBKBNetId As String In allParts
                    ' grid für INFO einblenden

                    Dim iRowEP_PROVERGLKENNWERT As Integer = 0
                    ' Offsets inside each three-row block of the info grid. Block a (0-based)
                    ' occupies rows 1+3a (EP), 2+3a (GP) and 3+3a (quantity), below the single
                    ' header row 0.
                    Dim iRowGP_PROVERGLKENNWERT As Integer = 1
                    Dim iRowMENGE_KENNGROESSE As Integer = 2
                    Dim iRowMENGE_GEWERK As Integer = 3

                    With C1FlexGridClassicVglProINFO
                        ' Rows are reset on every call, and Cols is reset to the label column
                        ' only, so project columns from a previous call are discarded. Example:
                        ' two key figures give 1 + 3*2 = 7 rows.
                        .Rows = 1 + 3 * iColAllKenngroessen.Count
                        .FixedRows = 1
                        .Cols = 1
                        .FixedCols = 1

                        .TextMatrix(iRowEP_PROVERGLKENNWERT, 0) = Trt("Projekt")
                        Dim iAnz As Integer = 0
                        For Each iKennGr As String In iColAllKenngroessen
                            ' RowData gets the tags EP_KUERZEL_, GP_KUERZEL_ and
                            ' KENNGROESSE_KUERZEL_. FindRow later searches these tags to map a key
                            ' figure back to its block.
                            .TextMatrix(iRowEP_PROVERGLKENNWERT + 1 + 3 * iAnz, 0) = Trt("EP/") & iKennGr & " in €"
                            .RowData(iRowEP_PROVERGLKENNWERT + 1 + 3 * iAnz) = "EP_KUERZEL_" & iKennGr
                            .TextMatrix(iRowGP_PROVERGLKENNWERT + 1 + 3 * iAnz, 0) = Trt("GB in €")
                            .RowData(iRowGP_PROVERGLKENNWERT + 1 + 3 * iAnz) = "GP_KUERZEL_" & iKennGr
                            ' Loads the key figure by abbreviation only to get its unit for the
                            ' label. ID > 0 is taken as found; otherwise the unit stays empty, so
                            ' the label ends with "in ".
                            Dim iKoKen As New cBaseKoKenngroessen
                            Dim iEinheit As String = ""
                            With iKoKen
                                .Kuerzel = iKennGr
                                .Laden()
                                If .ID > 0 Then
                                    iEinheit = CStr(IIf(.Dimension Is Nothing, "", .Dimension))
                                End If
                            End With
                            ' iRowMENGE_GEWERK + 3a is the same row as iRowMENGE_KENNGROESSE + 1 +
                            ' 3a, which is where the quantity value is written later.
                            .TextMatrix(iRowMENGE_GEWERK + 3 * iAnz, 0) = iKennGr & " in " & iEinheit
                            .RowData(iRowMENGE_GEWERK + 3 * iAnz) = "KENNGROESSE_KUERZEL_" & iKennGr
                            iAnz += 1
                        Next
                    End With ' With C1FlexGridClassicVglProINFO

                    ' Rebuilt from usable entries only and assigned back to the ByRef parameter at
                    ' the end. Example: with three stored keys, one of whose projects no longer
                    ' loads, the caller gets back a list of two keys.
                    Dim iGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon As String = ""
                    Dim iVglProjekteGefunden As Boolean = False

                    Dim iCount As Integer = -1
                    ' schleife für Vorhandene
                    For Each iVglProjekt As cKoProjekt In iaKoProjekt
                        iCount += 1
                        ' Skips slots whose project could not be used (KoBKBNetAktuell set to
                        ' Nothing during loading).
                        If iVglProjekt IsNot Nothing Then ' ist kein altes Projekt
                            If Not iVglProjekt.KoBKBNetAktuell Is Nothing Then
                                Dim iBKBNet As cKoBKBNet = iVglProjekt.KoBKBNetAktuell

                                With C1FlexGridClassicDetail
                                    ' Rebuilt from the loaded IDs in the same format that was
                                    ' parsed above, so it matches both the stored key and the
                                    ' detail column key.
                                    Dim iColKeyVglEl As String = "$GPSCHAETZVGL_PROID_" & iVglProjekt.ID & "_BKBNETID_" & iBKBNet.ID & "_KUERZEL_" & iaVglKenngroesse(iCount)
                                    ' A ";" is appended after every key, and the trailing one is
                                    ' removed after the loop.
                                    iGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon &= iColKeyVglEl & CStr(IIf(iColKeyVglEl = "", "", ";"))

                                    ' detailschätzspalte einfügen, wenn nicht vorhanden
                                    Dim iColIndex As Integer = .ColIndex(iColKeyVglEl)
                                    ' ColIndex returns -1 for an unknown key. Testing <= 0 also
                                    ' treats column 0 as missing, and an existing column is
                                    ' reused, so repeated calls do not duplicate comparison
                                    ' columns.
                                    If iColIndex <= 0 Then
                                        ' Schätzspalte einfügen
                                        .Cols += 1
                                        .ColKey(.Cols - 1) = iColKeyVglEl
                                        ' The new column takes the width of the GPSCHAETZ column
                                        ' so it lines up with the estimate column.
                                        .ColWidth(.Cols - 1) = .ColWidth(.ColIndex("GPSCHAETZ"))
                                        .TextMatrix(0, .Cols - 1) = iaVglKenngroesse(iCount) & " / " & iVglProjekt.ProNr
                                        ' The close-column picture in the header cell marks this
                                        ' as a removable comparison column.
                                        .Cell(CellPropertySettings.flexcpPicture, 0, .Cols - 1, 0, .Cols - 1) = My.Resources.flex_closecol
                                        .Cell(CellPropertySettings.flexcpPictureAlignment, 0, .Cols - 1, 0, .Cols - 1) = PictureAlignmentSettings.flexPicAlignLeftCenter
                                        .Cell(CellPropertySettings.flexcpFontBold, 0, .Cols - 1, 0, .Cols - 1) = True
                                        .ColumnCollection(.Cols - 1).DataType = GetType(Decimal)
                                        .ColumnCollection(.Cols - 1).Format = "#,###,###,##0.00"
                                        ' ColPosition moves the new column to the position
                                        ' currently held by EP, which pushes EP one to the right.
                                        ' iColIndex therefore ends up pointing at the new column,
                                        ' and the zero fill below writes into it.
                                        iColIndex = .ColIndex("EP")
                                        .ColPosition(.Cols - 1) = iColIndex
                                    End If

                                    ' Every data row starts at "0". Rows without a matching detail
                                    ' element of the comparison project keep that value after the
                                    ' price fill below.
                                    .Cell(CellPropertySettings.flexcpText, .FixedRows, iColIndex, .Rows - 1, iColIndex) = "0"

                                    iVglProjekteGefunden = True
                                End With
                            Else
                                ' Vergleichsprojektspalten ausblenden                    
                            End If ' If Not iVglProjekt.KoBKBNetAktuell Is Nothing Then
                        End If ' If  iVglProjekt     IsNot Nothing Then ' ist kein altes Projekt
                    Next '    For Each iVglProjekt As cKoProjekt In iaKoProjekt

                    ' VGLSCHAETZSPALTEN als detailfeld hinzufügen wenn welche in hauptschätzung eingebunden sind

                    If iGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon.EndsWith(";") Then
                        ' Removes the separator left after the last key. Example: "A;B;" becomes
                        ' "A;B".
                        iGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon = iGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon.Substring(0, iGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon.Length - 1)
                    End If
                    ' The current-estimate EP columns are only added when at least one comparison
                    ' project is usable, so a list with only deleted projects adds no columns.
                    If iVglProjekteGefunden = True Then 'nur wenn welche gefunden wurden
                        iCount = -1
                        ' Iterates over all slots, including unusable ones, so a key figure gets
                        ' its current-estimate column even if only another project with the same
                        ' key figure was usable. The ColIndex check prevents duplicates.
                        For Each iVglKenngroessen As String In iaVglKenngroesse
                            ' schleife für Vorhandene
                            With C1FlexGridClassicDetail
                                Dim iColKeyVglElMenge As String = "$EPPROKENNWERT_AKTUELLE_KUERZEL_" & iVglKenngroessen
                                Dim iColEPPROKENNWERT As Integer = .ColIndex(iColKeyVglElMenge)
                                If iColEPPROKENNWERT <= 0 Then ' EP spalte einfügen
                                    .Cols += 1
                                    .ColKey(.Cols - 1) = iColKeyVglElMenge
                                    .ColWidth(.Cols - 1) = .ColWidth(.ColIndex("GPSCHAETZ"))
                                    .TextMatrix(0, .Cols - 1) = iVglKenngroessen & " / " & Trt("Aktuelle Schätzung")
                                    .Cell(CellPropertySettings.flexcpFontBold, 0, .Cols - 1, 0, .Cols - 1) = True
                                    .ColumnCollection(.Cols - 1).DataType = GetType(Decimal)
                                    .ColumnCollection(.Cols - 1).Format = "#,###,###,##0.00"
                                    ' Uses the same EP-position trick as above, so the new column
                                    ' sits just left of EP and iColEPPROKENNWERT points at it.
                                    iColEPPROKENNWERT = .ColIndex("EP")
                                    .ColPosition(.Cols - 1) = iColEPPROKENNWERT
                                End If
                                .Cell(CellPropertySettings.flexcpText, .FixedRows, iColEPPROKENNWERT, .Rows - 1, iColEPPROKENNWERT) = "0"
                            End With
                        Next
                    End If
                    ' Runs over data rows 1 to the last row once all new columns exist, so the
                    ' added columns are included.
                    setCellColors(1, C1FlexGridClassicDetail.Rows - 1, False, False)

                    ' INFO abfüllen für Vergleichsdaten
                    iCount = -1
                    For Each iVglProjekt As cKoProjekt In iaKoProjekt
                        iCount += 1
                        If iVglProjekt IsNot Nothing Then ' ist kein altes Projekt
                            If Not iVglProjekt.KoBKBNetAktuell Is Nothing Then
                                Dim iBKBNet As cKoBKBNet = iVglProjekt.KoBKBNetAktuell

                                ' Sized to the number of slots, but only index iCount is read or
                                ' written for each project.
                                Dim iaMengen(iaVglKenngroesse.Length - 1) As Double
                                For iIndex2 As Integer = 0 To iaMengen.Length - 1
                                    iaMengen(iIndex2) = 0
                                Next
                                For Each iKenngr As cKoBKBNetKenngroessen In iBKBNet.KoBKBNetKenngroessenCol
                                    If iKenngr.KoKenngroessenKuerzel = iaVglKenngroesse(iCount) Then
                                        ' A zero quantity leaves the slot at 0, which skips the
                                        ' project below, so no division by zero occurs.
                                        If iKenngr.Menge = 0 Then
                                            Exit For
                                        End If
                                        iaMengen(iCount) = iKenngr.Menge
                                        Exit For
                                    End If
                                Next

                                ' Erstmal nur die angezeigte Schätzung abfülllen

                                Dim iGPSchaetz As Decimal = 0
                                Dim iEPProVglKenngroesse As Decimal = 0
                                ' Only projects with a nonzero key-figure quantity get a column
                                ' and values in the info grid.
                                If iaMengen(iCount) <> 0 Then

                                    With C1FlexGridClassicVglProINFO
                                        Dim iKenngrKuerzel As String = iaVglKenngroesse(iCount)
                                        ' Info columns are keyed by project number. Two entries
                                        ' from the same project share one column and fill
                                        ' different key-figure blocks.
                                        Dim iColIndex As Integer = .ColIndex(iVglProjekt.ProNr)
                                        If iColIndex <= 0 Then
                                            .Cols += 1
                                            .ColKey(.Cols - 1) = iVglProjekt.ProNr
                                            .TextMatrix(iRowEP_PROVERGLKENNWERT, .Cols - 1) = iVglProjekt.ProNr
                                            .Cell(CellPropertySettings.flexcpAlignment, iRowEP_PROVERGLKENNWERT, .Cols - 1, iRowEP_PROVERGLKENNWERT, .Cols - 1) = AlignmentSettings.flexAlignRightCenter
                                            iColIndex = .Cols - 1
                                        End If

                                        ' The root node's Tag holds the detail element carrying
                                        ' the project's total estimate. parBrutto selects the
                                        ' gross total instead of the net one.
                                        Dim iKoBKBNetDetail As cKoBKBNetDetail = CType(iBKBNet.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
                                        iGPSchaetz = iKoBKBNetDetail.GPSchaetz
                                        If parBrutto = True Then
                                            iGPSchaetz = iKoBKBNetDetail.GPSchaetzBrutto
                                        End If
                                        ' Bezugkenngrössen und EPs auseinanderrechnen (EP / EPVGL_KENGR * iKenngrMenge) * iAddOnMengeDieSchaetzung * iSchaetzElMenge                
                                        iEPProVglKenngroesse = CDec(iGPSchaetz / iaMengen(iCount))
                                        Dim iVglProjektXDetailR As Integer = 0
                                        ' Converts the found row back to the 0-based block number.
                                        ' Example: row 4 with one fixed row gives (4-1)/3 = 1, the
                                        ' second key figure. If the tag is not found, the -1 is
                                        ' left unchanged.
                                        iVglProjektXDetailR = .FindRow("EP_KUERZEL_" & iKenngrKuerzel)
                                        If iVglProjektXDetailR > 0 Then
                                            iVglProjektXDetailR = CInt((iVglProjektXDetailR - .FixedRows) / 3)
                                        End If

                                        ' VGLEP schreiben
                                        .Cell(CellPropertySettings.flexcpAlignment, iRowEP_PROVERGLKENNWERT + 1, iColIndex, iRowEP_PROVERGLKENNWERT + 1, iColIndex) = AlignmentSettings.flexAlignRightCenter
                                        .Cell(CellPropertySettings.flexcpCustomFormat, iRowEP_PROVERGLKENNWERT + 1, iColIndex, iRowEP_PROVERGLKENNWERT + 1, iColIndex) = "#,###,###,##0.00"
                                        ' Writes into the EP row of the block found above.
                                        .TextMatrix(iRowEP_PROVERGLKENNWERT + 1 + 3 * iVglProjektXDetailR, iColIndex) = iEPProVglKenngroesse.ToString("#,###,###,##0.00")

                                        ' vglgebp		        
                                        .Cell(CellPropertySettings.flexcpAlignment, iRowGP_PROVERGLKENNWERT + 1, iColIndex, iRowGP_PROVERGLKENNWERT + 1, iColIndex) = AlignmentSettings.flexAlignRightCenter
                                        .Cell(CellPropertySettings.flexcpCustomFormat, iRowGP_PROVERGLKENNWERT + 1, iColIndex, iRowGP_PROVERGLKENNWERT + 1, iColIndex) = "#,###,###,##0.00"
                                        ' Writes the total in the same block and column as its EP.
                                        .TextMatrix(iRowGP_PROVERGLKENNWERT + 1 + 3 * iVglProjektXDetailR, iColIndex) = iGPSchaetz.ToString("#,###,###,##0.00")

                                        ' vglmengekenngröße
                                        .Cell(CellPropertySettings.flexcpAlignment, iRowMENGE_KENNGROESSE + 1, iColIndex, iRowMENGE_KENNGROESSE + 1, iColIndex) = AlignmentSettings.flexAlignRightCenter
                                        .Cell(CellPropertySettings.flexcpCustomFormat, iRowMENGE_KENNGROESSE + 1, iColIndex, iRowMENGE_KENNGROESSE + 1, iColIndex) = "#,###,###,##0.000"
                                        ' The quantity is shown with three decimals, unlike the
                                        ' two used for prices.
                                        .TextMatrix(iRowMENGE_KENNGROESSE + 1 + 3 * iVglProjektXDetailR, iColIndex) = iaMengen(iCount).ToString("#,###,###,##0.000")

                                        ' VGLMENGEGEWERK / detailMENGEGEWERK_Wert zur ggf. umrechnung von Kenngröße
                                        ' Gewerksmenge wird nicht mit angezeigt weil diese Daten die keine Rechenbasis mehr darstellen verwirren für erläuterung eine neue Kenngröße hinzufügen

                                        Dim iColNr As Integer = C1FlexGridClassicDetail.ColIndex("NR")

                                        Dim iColMwSt As Integer = C1FlexGridClassicDetail.ColIndex("MWST")
                                        Dim iColEPPROKENNUNG_AKTUELLE As String = "$GPSCHAETZVGL_PROID_" & iVglProjekt.ID & "_BKBNETID_" & iBKBNet.ID & "_KUERZEL_" & iaVglKenngroesse(iCount)
                                        ' This is the comparison column created in the first loop.
                                        ' Without it, no detail prices are written for this
                                        ' project.
                                        Dim iColIndexEPPROKENNUNG_AKTUELLE As Integer = C1FlexGridClassicDetail.ColIndex(iColEPPROKENNUNG_AKTUELLE)
                                        If iColIndexEPPROKENNUNG_AKTUELLE > 0 Then

                                            ' brutto netto überprüfen mwst mit dazurechnen netto liefert brutto in dem detail. netto liefert netto (so in Detail EPNettoMitMehrwertsteuer umrechnen)
                                            '' netto liefert netto bei schätzung weil in der lieferung oben 5 bei ep bei eingabe 5 x mwst. Der ep netto beätgt netto ist
                                            '' wir haben EIN feld mit GPSchätzung nicht aber sowohl als auch. Deshalb ist der Vergleich nur entweder netto oder nur brutto möglich und in dem Kopf eine Info darüber wie der Wert verstanden wurde.


                                            ' Laden der Preise hier statt oben                                            
                                            With C1FlexGridClassicDetail
                                                ' Only detail elements marked DINNR or PRONR are
                                                ' transferred. Each one's total is divided by the
                                                ' project's key-figure quantity, giving a per-unit
                                                ' price that matches the EP in the info grid.
                                                For Each iKoBKBNetDetail2 As cKoBKBNetDetail In iBKBNet.KoBKBNetDetailCol.Values
                                                    If iKoBKBNetDetail2.Kennung = "DINNR" Or iKoBKBNetDetail2.Kennung = "PRONR" Then
                                                        Dim iNR As String = iKoBKBNetDetail2.Nr
                                                        ' Starts at the first data row. The MWST value used
                                                        ' for the gross surcharge is also read from that
                                                        ' row, before any row search moves it.
                                                        Dim iColEPPROKENNUNG_MewNr As Integer = .FixedRows
                                                        Dim iEPSchaetz As Decimal = iKoBKBNetDetail2.GPSchaetz ' unabhängig vom MultiplikationsFaktor
                                                        If iEPSchaetz <> 0 Then
                                                            ' Example: a detail total of 1,000.00 over a
                                                            ' quantity of 2,500 gives 0.40.
                                                            iEPSchaetz = CDec(iEPSchaetz / iaMengen(iCount)) ' Das ist eine Gramm Berechnung ist sie aber auch Brutto? V02.5047
                                                        End If
                                                        If iEPSchaetz <> 0 Then
                                                            If parBrutto = True Then
                                                                Dim iAnzahlMwst As Double = .ValueMatrix(iColEPPROKENNUNG_MewNr, iColMwSt)
                                                                ' Adds the VAT percentage. Example: 0.40 with 19
                                                                ' gives 0.40 + 0.004*19 = 0.476.
                                                                iEPSchaetz = CDec(iEPSchaetz + (iEPSchaetz / 100) * iAnzahlMwst)
                                                            End If
                                                            If iKoBKBNetDetail2.Kennung = "DINNR" Then
                                                                ' es ist möglich das es durch cadDvGetan.dxf zum Verlust der eindeutigkeit führt!
                                                                While iColEPPROKENNUNG_MewNr >= .FixedRows And iColEPPROKENNUNG_MewNr <= .Rows - 1
                                                                    iColEPPROKENNUNG_MewNr = .FindRow(iNR, iColEPPROKENNUNG_MewNr, iColNr, True, True)
                                                                    If iColEPPROKENNUNG_MewNr >= .FixedRows And iColEPPROKENNUNG_MewNr <= .Rows - 1 Then
                                                                        .TextMatrix(iColEPPROKENNUNG_MewNr, iColIndexEPPROKENNUNG_AKTUELLE) = iEPSchaetz.ToString
                                                                        iColEPPROKENNUNG_MewNr += 1
                                                                    End If
                                                                End While
                                                            Else ' ISTPRONR
                                                                ' A PRONR element's price goes only into the first
                                                                ' data row.
                                                                .TextMatrix(.FixedRows, iColIndexEPPROKENNUNG_AKTUELLE) = iEPSchaetz.ToString
                                                            End If

                                                        End If ' If iEPSchaetz <> 0 Then
                                                    End If ' If iKoBKBNetDetail2.Kennung = "DINNR" Or iKoBKBNetDetail2.Kennung = "PRONR" Then
                                                Next ' For Each iKoBKBNetDetail2 As cKoBKBNetDetail In iBKBNet.KoBKBNetDetailCol.Values
                                            End With
                                        End If ' If iColIndexEPPROKENNUNG_AKTUELLE > 0 Then
                                    End With ' With C1FlexGridClassicVglProINFO
                                End If
                            End If ' If Not iVglProjekt.KoBKBNetAktuell Is Nothing Then
                        End If ' If  iVglProjekt     IsNot Nothing Then ' ist kein altes Projekt
                    Next '    For Each iVglProjekt As cKoProjekt In iaKoProjekt

                    ' A single "Aktuelle Schätzung" column is added on each call. This does not
                    ' accumulate, because Cols was reset to the label column above.
                    With C1FlexGridClassicVglProINFO
                        ' Bezugskenngröße des Projektes einfüllen (AKTUELLE_SCHAETZUNG)
                        ' als action gedacht um die vergleichbarkeit des gesamten EPs zu kontrollieren
                        .Cols += 1
                        .TextMatrix(iRowEP_PROVERGLKENNWERT, .Cols - 1) = Trt("Aktuelle Schätzung")
                        .ColKey(.Cols - 1) = "AKTUELLE_SCHAETZUNG"
                        .Cell(CellPropertySettings.flexcpAlignment, iRowEP_PROVERGLKENNWERT, .Cols - 1, iRowEP_PROVERGLKENNWERT, .Cols - 1) = AlignmentSettings.flexAlignRightCenter
                        .Cell(CellPropertySettings.flexcpFontBold, iRowEP_PROVERGLKENNWERT, .Cols - 1, iRowEP_PROVERGLKENNWERT, .Cols - 1) = True

                        For Each iKennGr As String In iColAllKenngroessen
                            ' Each key figure divides the same total of the current estimate,
                            ' taken from the root node of its detail tree.
                            Dim iGPSchaetz As Decimal = CType(KoProjektAktuell.KoBKBNetAktuell.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPSchaetz
                            ' Die tatsächliche Menge der schätzung
                            Dim iEPProVglKenngroesse As Decimal = 0
                            ' Defaults to 1, so a key figure with no quantity or zero quantity in
                            ' the current estimate shows the total itself as EP. Example: total
                            ' 80,000.00 with a missing quantity gives EP 80,000.00 and quantity
                            ' 1.000.
                            Dim iKGrMenge As Double = 1
                            For Each iKoKenngr As cKoBKBNetKenngroessen In KoProjektAktuell.KoBKBNetAktuell.KoBKBNetKenngroessenCol
                                If iKoKenngr.KoKenngroessenKuerzel = iKennGr Then
                                    If iKoKenngr.Menge = 0 Then
                                        Exit For
                                    End If
                                    iKGrMenge = iKoKenngr.Menge
                                    Exit For
                                End If
                            Next
                            Dim iVglProjektXDetailR As Integer = 0
                            ' Same tag search and block conversion as for the comparison projects,
                            ' so the current values fill the matching key-figure block.
                            iVglProjektXDetailR = .FindRow("EP_KUERZEL_" & iKennGr)
                            If iVglProjektXDetailR > 0 Then
                                iVglProjektXDetailR = CInt((iVglProjektXDetailR - .FixedRows) / 3)
                            End If
                            ' Bezugkenngrössen und EPs auseinanderrechnen (EP / EPVGL_KENGR * iKenngrMenge) * iAddOnMengeDieSchaetzung * iSchaetzElMenge

                            iEPProVglKenngroesse = CDec(iGPSchaetz / iKGrMenge)

                            ' VGLEP schreiben
                            .Cell(CellPropertySettings.flexcpAlignment, iRowEP_PROVERGLKENNWERT + 1, .Cols - 1, iRowEP_PROVERGLKENNWERT + 1, .Cols - 1) = AlignmentSettings.flexAlignRightCenter
                            .Cell(CellPropertySettings.flexcpCustomFormat, iRowEP_PROVERGLKENNWERT + 1, .Cols - 1, iRowEP_PROVERGLKENNWERT + 1, .Cols - 1) = "#,###,###,##0.00"
                            .TextMatrix(iRowEP_PROVERGLKENNWERT + 1 + 3 * iVglProjektXDetailR, .Cols - 1) = iEPProVglKenngroesse.ToString("#,###,###,##0.00")

                            ' vglgebp		        
                            .Cell(CellPropertySettings.flexcpAlignment, iRowGP_PROVERGLKENNWERT + 1, .Cols - 1, iRowGP_PROVERGLKENNWERT + 1, .Cols - 1) = AlignmentSettings.flexAlignRightCenter
                            .Cell(CellPropertySettings.flexcpCustomFormat, iRowGP_PROVERGLKENNWERT + 1, .Cols - 1, iRowGP_PROVERGLKENNWERT + 1, .Cols - 1) = "#,###,###,##0.00"
                            .TextMatrix(iRowGP_PROVERGLKENNWERT + 1 + 3 * iVglProjektXDetailR, .Cols - 1) = iGPSchaetz.ToString("#,###,###,##0.00")

                            ' vglmengekenngröße
                            .Cell(CellPropertySettings.flexcpAlignment, iRowMENGE_KENNGROESSE + 1, .Cols - 1, iRowMENGE_KENNGROESSE + 1, .Cols - 1) = AlignmentSettings.flexAlignRightCenter
                            .Cell(CellPropertySettings.flexcpCustomFormat, iRowMENGE_KENNGROESSE + 1, .Cols - 1, iRowMENGE_KENNGROESSE + 1, .Cols - 1) = "#,###,###,##0.000"
                            .TextMatrix(iRowMENGE_KENNGROESSE + 1 + 3 * iVglProjektXDetailR, .Cols - 1) = iKGrMenge.ToString("#,###,###,##0.000")
                        Next
                    End With ' With C1FlexGridClassicVglProINFO

                    ' Resizes the info grid's columns, including enlarging them, once all values
                    ' are in.
                    FlexNetSpaltenOptimierenAuchVergroessern(C1FlexGridClassicVglProINFO, 0, 0)

                    ' EPProKennwert  muss wieder befüllt werden (mehrfach neu ausgelöst aber nicht oben rechts passiert) wenn DetailVglEl ein Bezugsevent ist
                    For Each iColIndex As Integer In iColEPPROKENNWERT
                        If iColIndex > 0 Then
                            Dim iColKeyName As String = C1FlexGridClassicDetail.ColKey(iColIndex)
                            Dim iStartLength As Integer = "$EPPROKENNWERT_AKTUELLE_KUERZEL_".Length
                            ' Removes the fixed key prefix to get the abbreviation. Example:
                            ' "$EPPROKENNWERT_AKTUELLE_KUERZEL_BGF" yields "BGF".
                            Dim iKenngroesse As String = iColKeyName.Substring(iStartLength)
                            ' An empty row list tells fill_SpalteEPPROKENNUNG_AKTUELLE to
                            ' recompute all data rows.
                            Dim iParRowsSepByKomma As String = "" ' fill_ mit komma
                            fill_SpalteEPPROKENNUNG_AKTUELLE(iKenngroesse, iParRowsSepByKomma)
                        End If
                    Next

                    ' Hands the cleaned key list back to the caller through the ByRef parameter.
                    parGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon = iGPSCHAETZVGL_PROID_BKBNETIDsepBySemikolon
                    ' Returns every slot, including projects whose KoBKBNetAktuell is Nothing, so
                    ' callers must check each entry.
                    retVal = iaKoProjekt ' vorhandene Projekte

                Catch ex As Exception
                    ' After a failure the parameter keeps its original value and the result stays
                    ' Nothing. Columns already added to the grids remain.
                    MsgBox("Fehler beim einfügen der Vergleichsprojektspalten: " & ex.Message, MsgBoxStyle.Information Or MsgBoxStyle.SystemModal)
                Finally
                    EndCursorAnimation()
                End Try

                ' Runs after the Try block, so the splitter layout is recalculated even when the
                ' display failed.
                SplitConHorzUnten_Resize(Nothing, Nothing)

                ' The stored settings are read with defaults 0 (False) for the average price and
                ' -1 (True) for taking over as EP, and they decide which radio buttons start
                ' checked.
                takeMittelwertDerVergleichsprojekte = Bechwin_Eintrag(GlobalAppName, "takeMittelwertDerVergleichsprojekte", 0)
                takeAlsEPDerVergleichsprojekte = Bechwin_Eintrag(GlobalAppName, "takeAlsEPDerVergleichsprojekte", -1)

                If takeMittelwertDerVergleichsprojekte = True Then
                    rabMittelwertpreis.Checked = True
                Else ' = rab spaltenpreis
                    rabSpaltenpreis.Checked = True
                End If
                If takeAlsEPDerVergleichsprojekte = True Then
                    rabAlsEPUebernehmen.Checked = True
                Else ' = rab Schätzwert
                    rabAlsSchaetzwertUebernehemen.Checked = True
                End If
        End Select

        Return retVal

    End Function

    ''' <summary>
    ''' Fills the current-estimate EP column of one key figure, dividing each selected detail row's
    ''' GPSCHAETZ by that key figure's quantity in the current project's BKBNet. parRowsSepByKomma
    ''' selects rows as a comma list, and an empty string selects every data row. Example: a
    ''' GPSCHAETZ of 12,000.00 and a quantity of 400 give 30. If the quantity is zero or missing,
    ''' the whole column is set to 0.
    ''' </summary>
    Private Sub fill_SpalteEPPROKENNUNG_AKTUELLE(ByVal parKenngroesse As String, ByVal parRowsSepByKomma As String)
        ' Relies on a current project with a loaded BKBNet, because it is dereferenced without a
        ' check.
        Dim iBKBNet As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell

        Dim iColKeyNameEPPROKENNWERT_AKTUELLE As String = "$EPPROKENNWERT_AKTUELLE_KUERZEL_" & parKenngroesse
        Dim iColIndexEPPROKENNWERT_AKTUELLE As Integer = C1FlexGridClassicDetail.ColIndex(iColKeyNameEPPROKENNWERT_AKTUELLE)

        ' ColIndex returns -1 when the column does not exist, and then nothing is written.
        If iColIndexEPPROKENNWERT_AKTUELLE >= 0 Then
            Dim iMenge As Double = 0
            For Each iKGr As cKoBKBNetKenngroessen In iBKBNet.KoBKBNetKenngroessenCol
                If iKGr.KoKenngroessenKuerzel = parKenngroesse Then
                    ' Zero stays as iMenge = 0 and leads to the branch that writes 0 into every
                    ' row, which avoids dividing by zero.
                    If iKGr.Menge = 0 Then
                        Exit For
                    End If
                    iMenge = iKGr.Menge
                    Exit For
                End If
            Next
            With C1FlexGridClassicDetail
                If iMenge <> 0 Then
                    Dim iColIndexNR As Integer = .ColIndex("NR")
                    Dim iColIndexMwSt As Integer = .ColIndex("MWST")
                    If iColIndexEPPROKENNWERT_AKTUELLE > 0 Then
                        ' Für einen Kommaseperierten string mit Rows die gerechnet werden sollen
                        Dim iaDetailRows() As Integer = Nothing
                        If parRowsSepByKomma = "" Then
                            ' alle Detailrows berücksichtigen
                            ReDim iaDetailRows(.Rows - .FixedRows - 1)
                            Dim iCount As Integer = 0
                            For i As Integer = .FixedRows To .Rows - 1
                                iaDetailRows(iCount) = i
                                iCount += 1
                            Next
                        Else
                            ' Entries that are not integers are skipped. Example: "3,x,5"
                            ' recomputes rows 3 and 5.
                            Dim iaRows As String() = parRowsSepByKomma.Split(","c)
                            Dim iCount As Integer = 0
                            For Each iRowNr As String In iaRows
                                Dim iaDetailRowSingle As Integer = 0
                                If Integer.TryParse(iRowNr, iaDetailRowSingle) Then
                                    ' The array grows by one slot for each valid row number, so it
                                    ' holds exactly the parsed rows.
                                    ReDim Preserve iaDetailRows(iCount)
                                    iaDetailRows(iCount) = iaDetailRowSingle
                                    iCount += 1
                                End If
                            Next
                        End If
                        Dim iColIndexGPSchaetz As Integer = .ColIndex("GPSCHAETZ")
                        For Each iDetailR As Integer In iaDetailRows
                            Dim iGPSchaetzVglDT As String = .TextMatrix(iDetailR, iColIndexGPSchaetz)
                            Dim iEPVglDt As Decimal = 0
                            ' GPSCHAETZ text that does not parse as a number gives 0 instead of an
                            ' exception.
                            If Decimal.TryParse(iGPSchaetzVglDT, iEPVglDt) Then
                                iEPVglDt = CDec(iEPVglDt / iMenge)
                            Else
                                iEPVglDt = 0
                            End If

                            .TextMatrix(iDetailR, iColIndexEPPROKENNWERT_AKTUELLE) = iEPVglDt.ToString
                        Next
                    End If ' If iColIndexEPPROKENNWERT_AKTUELLE > 0 Then
                Else
                    If iColIndexEPPROKENNWERT_AKTUELLE > 0 Then
                        ' With no usable quantity, every data row shows 0 rather than a stale
                        ' price.
                        For i As Integer = .FixedRows To .Rows - 1
                            .TextMatrix(i, iColIndexEPPROKENNWERT_AKTUELLE) = (0).ToString
                        Next
                    End If
                End If ' If iMenge <> 0 Then 
            End With ' With C1FlexGridClassicDetail
        End If ' If iColIndexEPPROKENNWERT_AKTUELLE >= 0 Then
    End Sub

    ''' <summary>
    ''' After the user confirms, the comparison columns are removed and the stored VGLSchaetzSpalten
    ''' of the current BKBNet is cleared and saved, so the comparison projects are not loaded again
    ''' next time.
    ''' </summary>
    Private Sub mnuVergleichsprojekteEntfernen_Click(sender As Object, e As System.EventArgs) Handles mnuVergleichsprojekteEntfernen.Click
        If MsgBox(Trt("Sollen alle Vergleichsprojekte aus der Schätzung ausgeblendet werden?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Trt("Vergleichsprojekte ausblenden")) = MsgBoxResult.Yes Then
            vergleichsProjekteAusblenden("")
            ' Without a current project or BKBNet the columns are still removed, but nothing is
            ' saved.
            If Not KoProjektAktuell Is Nothing AndAlso Not KoProjektAktuell.KoBKBNetAktuell Is Nothing Then
                With KoProjektAktuell.KoBKBNetAktuell
                    .VGLSchaetzSpalten = ""
                    .Speichern()
                End With
            End If
        End If
    End Sub


End Class
