' Inserts element rows (ELENR nodes of an element type, POSITION or UEBERSCHRIFT) under a parent
' detail of a cKoBKBNet cost structure, and renumbers positions. Each insert method looks up the
' parent in KoBKBNetDetailCol by the key "D" plus its ID and checks that the parent's Kennung and
' type accept the new row. It then computes a fractional LfdNr sort key from the predecessor and
' successor, derives a Nr that is unique among the direct children, and fills a new
' cKoBKBNetDetail with prices derived from MWSt, BruttoFlag and the rounding digits. The new
' detail is registered with AddBKBNetDetail before any recalculation runs. A refused insert
' returns the parent itself, and a missing parent returns Nothing. Private helpers check for
' duplicate LOSNR/BAUNR numbers and propose the next position or heading number, and
' NeuNummerierenPositionen rewrites Nr and LfdNr recursively in two passes that save as they go.
Option Strict Off
Option Explicit On


Imports BPCoreLib
Imports DbDElemente
Imports BPControlsNet
Imports Qualevia.Allgemein.BPSearchDialogNET

Imports BPStrukturIdReturn.modStrukturIdReturnOld

Imports System.Windows.Forms
Imports Qualevia.AldeTra.BPSAPImport
Imports BPSAPImport.modKoBKBNet
Imports Bausoft.Baudatenbank

Partial Public Class cKoBKBNet
	Inherits cBaseBKBNet
	

    ''' <summary>
    ''' Adds an ELENR element node under the parent, placed between the given predecessor and
    ''' successor, and returns it. An absent parent key returns Nothing, and a refused insert
    ''' returns the parent unchanged, so callers must compare the result with the parent to tell
    ''' whether anything was added. parELEEingebunde switches on embedded handling for both the sort
    ''' key and EPFaktor.
    ''' </summary>
    Public Function insElement(ByVal parParentBKBNetDetailID As Integer, ByVal parPrecessorBKBNetDetailID As Long, ByVal parSuccessorBKBNetDetailID As Long, ByVal parELENRTyp As String, ByVal parEleNr As String, ByVal parEleBez As String, ByVal parELEKomplexbeschreibung As Byte(), ByVal parELEHinweistext As Byte(), ByVal parELEPreishinweis As Byte(), ByVal parELEDIN18Nr As String, ByVal parELEDIN06Nr As String, ByVal parELEPreis As Decimal, ByVal parELEFaktor As Double, ByVal parELEEingebunde As Boolean, ByVal parPosTyp As String, ByVal parDimension As String, ByVal parMenge As Double,
                                    ByVal parCollOfTextQuellen As Collection, ByVal parTextQuelle As String, ByVal parEPFaktor As Double, ByVal parBemerkung As String) As cKoBKBNetDetail
        Dim objBKBNetDetail As cKoBKBNetDetail = Nothing


        If KoBKBNetDetailCol.ContainsKey("D" & parParentBKBNetDetailID) Then
            Dim doRun As Boolean = False
            Dim objParentBKBNetDetail As cKoBKBNetDetail = KoBKBNetDetailCol("D" & parParentBKBNetDetailID)

            ' A FRENR parent of type POSITION never accepts an element, because the empty branch
            ' leaves doRun False. A FRENR parent of any other type falls through to the final
            ' Else.
            If objParentBKBNetDetail.Kennung = "FRENR" And objParentBKBNetDetail.FRENRTyp = "POSITION" Then
            ElseIf objParentBKBNetDetail.Kennung = "ELENR" Then
                ' locParentELENRTyp holds the new element's type from parELENRTyp, and locELENRTyp
                ' holds the parent's type. Both are uppercased with Ä spelled AE, so
                ' "Gebäudeelement" and "GEBAEUDEELEMENT" compare equal.
                Dim locParentELENRTyp As String = parELENRTyp.ToUpper
                locParentELENRTyp = locParentELENRTyp.Replace("Ä", "AE")
                Dim locELENRTyp As String = objParentBKBNetDetail.ELENRTyp.ToUpper
                locELENRTyp = locELENRTyp.Replace("Ä", "AE")

                ' A new element may only sit under a parent of higher rank: Feinelement under
                ' Grob-, Makro- or Gebäudeelement, Grobelement under Makro- or Gebäudeelement, and
                ' Makroelement only under Gebäudeelement. A new Gebäudeelement, any other type, or
                ' a parent such as a position or heading is refused.
                If locParentELENRTyp = "FEINELEMENT" Then
                    If locELENRTyp = "GROBELEMENT" Or
                      locELENRTyp = "MAKROELEMENT" Or
                      locELENRTyp = "GEBAEUDEELEMENT" Then
                        doRun = True
                    End If
                ElseIf locParentELENRTyp = "GROBELEMENT" Then
                    If locELENRTyp = "MAKROELEMENT" Or
                      locELENRTyp = "GEBAEUDEELEMENT" Then
                        doRun = True
                    End If
                ElseIf locParentELENRTyp = "MAKROELEMENT" Then
                    If locELENRTyp = "GEBAEUDEELEMENT" Then
                        doRun = True
                    End If
                ElseIf locParentELENRTyp = "GEBAEUDEELEMENT" Then

                End If
            Else
                ' For every other parent kind, the insert is allowed when bHasChildren is False,
                ' or when bHasChildrenOfKennung is True for DINNR, FRENR or ELENR. A parent whose
                ' children are all of other kinds refuses.
                If Not bHasChildren(objParentBKBNetDetail) Then
                    doRun = True
                Else
                    If bHasChildrenOfKennung(objParentBKBNetDetail, "DINNR") Or
                        bHasChildrenOfKennung(objParentBKBNetDetail, "FRENR") Or
                        bHasChildrenOfKennung(objParentBKBNetDetail, "ELENR") Then
                        doRun = True
                    End If
                End If
            End If

            ' Set only when the new element gets a nonzero estimated total, so newCalc runs once,
            ' after the detail is registered.
            Dim doNewCalc As Boolean = False

            If doRun Then
                Dim locLfdNr As Double = 0

                ' When both neighbour IDs are negative, the sort key stays 0. Any ID of 0 or below
                ' means no neighbour, so -1 together with 0 still yields 1.
                If Not (parPrecessorBKBNetDetailID < 0 And parSuccessorBKBNetDetailID < 0) Then
                    Dim objPrecessorBKBNetDetail As cKoBKBNetDetail = Nothing
                    If parPrecessorBKBNetDetailID > 0 Then
                        objPrecessorBKBNetDetail = KoBKBNetDetailCol("D" & parPrecessorBKBNetDetailID)
                    End If

                    Dim objSuccessorBKBNetDetail As cKoBKBNetDetail = Nothing
                    If parSuccessorBKBNetDetailID > 0 Then
                        objSuccessorBKBNetDetail = KoBKBNetDetailCol("D" & parSuccessorBKBNetDetailID)
                    End If

                    ' LfdNr is a Double, so an insert can fall between neighbours without
                    ' renumbering. A predecessor of 4 alone gives 5, a successor of 3 alone gives
                    ' 1.5, neighbours of 2 and 3 give 2.5, and no neighbour gives 1.
                    If objPrecessorBKBNetDetail Is Nothing And objSuccessorBKBNetDetail Is Nothing Then
                        locLfdNr = 1
                    ElseIf Not objPrecessorBKBNetDetail Is Nothing And objSuccessorBKBNetDetail Is Nothing Then
                        locLfdNr = objPrecessorBKBNetDetail.LfdNr + 1
                    ElseIf (objPrecessorBKBNetDetail Is Nothing And Not objSuccessorBKBNetDetail Is Nothing) Then
                        locLfdNr = objSuccessorBKBNetDetail.LfdNr / 2
                    ElseIf (Not objPrecessorBKBNetDetail Is Nothing And Not objSuccessorBKBNetDetail Is Nothing) Then
                        locLfdNr = (objPrecessorBKBNetDetail.LfdNr + objSuccessorBKBNetDetail.LfdNr) / 2
                    End If

                    ' For an embedded element the key is recomputed, and a neighbour with LfdNr 0
                    ' is not used as an anchor. Instead GetMINDetailLfdNrOfParentNot0 is called
                    ' for the parent and its result is halved, or 1 is used when it returns 0; a
                    ' result of 6 gives 3. Nonzero neighbours keep the plain rules.
                    If parELEEingebunde Then
                        If objPrecessorBKBNetDetail Is Nothing And objSuccessorBKBNetDetail Is Nothing Then
                            locLfdNr = 1
                        ElseIf Not objPrecessorBKBNetDetail Is Nothing And objSuccessorBKBNetDetail Is Nothing Then
                            If objPrecessorBKBNetDetail.LfdNr = 0 Then
                                Dim MINLfdNrOfElementNot0 As Double = GetMINDetailLfdNrOfParentNot0(objParentBKBNetDetail)
                                If MINLfdNrOfElementNot0 = 0 Then
                                    locLfdNr = 1
                                Else
                                    locLfdNr = MINLfdNrOfElementNot0 / 2
                                End If
                            Else
                                locLfdNr = objPrecessorBKBNetDetail.LfdNr + 1
                            End If
                        ElseIf (objPrecessorBKBNetDetail Is Nothing And Not objSuccessorBKBNetDetail Is Nothing) Then
                            If objSuccessorBKBNetDetail.LfdNr = 0 Then
                                Dim MINLfdNrOfElementNot0 As Double = GetMINDetailLfdNrOfParentNot0(objParentBKBNetDetail)
                                If MINLfdNrOfElementNot0 = 0 Then
                                    locLfdNr = 1
                                Else
                                    locLfdNr = MINLfdNrOfElementNot0 / 2
                                End If
                            Else
                                locLfdNr = objSuccessorBKBNetDetail.LfdNr / 2
                            End If
                        ElseIf (Not objPrecessorBKBNetDetail Is Nothing And Not objSuccessorBKBNetDetail Is Nothing) Then
                            ' When the successor is a KG/LB or free KG/LB node, the element goes
                            ' directly after the predecessor at predecessor + 1 instead of
                            ' halfway: a predecessor of 3 gives 4 whatever the successor's key.
                            If objSuccessorBKBNetDetail.DetailIsKGorLB Or objSuccessorBKBNetDetail.DetailIsFREIEKGorLB Then
                                locLfdNr = objPrecessorBKBNetDetail.LfdNr + 1
                            Else
                                If objPrecessorBKBNetDetail.LfdNr = 0 Or objSuccessorBKBNetDetail.LfdNr = 0 Then
                                    Dim MINLfdNrOfElementNot0 As Double = GetMINDetailLfdNrOfParentNot0(objParentBKBNetDetail)
                                    If MINLfdNrOfElementNot0 = 0 Then
                                        locLfdNr = 1
                                    Else
                                        locLfdNr = MINLfdNrOfElementNot0 / 2
                                    End If
                                Else
                                    locLfdNr = (objPrecessorBKBNetDetail.LfdNr + objSuccessorBKBNetDetail.LfdNr) / 2
                                End If
                            End If
                        End If
                    End If
                End If

                ' If a direct ELENR child already has this Nr or Nr_n, the new number becomes
                ' Nr_(highest n + 1). Existing 331 and 331_2 give 331_3, and a lone 331 gives
                ' 331_1. Only the text after Nr and its underscore is read as suffix; a non-numeric
                ' suffix counts as 0.
                Dim locIntActualEleNr As Integer = -1
                Dim locEleNrNew As String = parEleNr

                Dim collOfBKBNetDetailChilds As Collection
                Dim objBKBNetDetailChild As cKoBKBNetDetail

                collOfBKBNetDetailChilds = Me.getAllDirectChildsBKBNetDetail(objParentBKBNetDetail)
                ' locIntActualEleNr stays -1 when no ELENR child matches, and then parEleNr is
                ' used unchanged. Children of other Kennung never block a number.
                For Each objBKBNetDetailChild In collOfBKBNetDetailChilds
                    If objBKBNetDetailChild.Kennung = "ELENR" Then
                        If objBKBNetDetailChild.Nr = locEleNrNew Or
                           objBKBNetDetailChild.Nr.StartsWith(locEleNrNew & "_") Then
                            Dim locINTExistingEleNr As Integer = 0
                            If Not objBKBNetDetailChild.Nr = locEleNrNew Then
                                Dim locIntPosOfUnterstrich = locEleNrNew.Length
                                ' The substring starts one character past the Nr length, which
                                ' skips the underscore. A nested suffix such as 331_2_1 fails to
                                ' parse and counts as 0.
                                Integer.TryParse(objBKBNetDetailChild.Nr.Substring(locIntPosOfUnterstrich + 1), locINTExistingEleNr)
                            End If

                            locIntActualEleNr = Math.Max(locIntActualEleNr, locINTExistingEleNr)
                        End If
                    End If
                Next

                If locIntActualEleNr >= 0 Then
                    ' In VB, + binds tighter than &, so the suffix is added before concatenation:
                    ' a highest value of 2 gives _3, not _21.
                    locEleNrNew = locEleNrNew & "_" & locIntActualEleNr + 1
                End If

                ' The new node sits one level below its parent and is tied to this cKoBKBNet
                ' through KoID and KoBKBNetParent. The LB, AKS, DIN81 and DIN93 numbers are
                ' cleared for elements.
                objBKBNetDetail = New cKoBKBNetDetail
                objBKBNetDetail.FullDatabaseName = Me.DBNameOfDetail
                objBKBNetDetail.KoID = ID
                objBKBNetDetail.KoBKBNetParent = Me
                objBKBNetDetail.Kennung = "ELENR"
                ' Only Ä is replaced here, not the case, so the stored type keeps the caller's
                ' capitalisation, while the checks above compared uppercase text.
                objBKBNetDetail.ELENRTyp = parELENRTyp.Replace("Ä", "AE")
                objBKBNetDetail.ParentID = parParentBKBNetDetailID
                objBKBNetDetail.HierStufe = objParentBKBNetDetail.HierStufe + 1
                objBKBNetDetail.Nr = locEleNrNew
                objBKBNetDetail.Bezeichnung = parEleBez
                objBKBNetDetail.MWSt = Me.MWStLosBauFre
                objBKBNetDetail.FRENRTyp = ""
                objBKBNetDetail.ELEKomplexbeschreibung = parELEKomplexbeschreibung
                objBKBNetDetail.ELEHinweistext = parELEHinweistext
                objBKBNetDetail.ELEPreishinweis = parELEPreishinweis
                objBKBNetDetail.ELEFaktor = parELEFaktor
                objBKBNetDetail.LBNr = ""
                objBKBNetDetail.AKSNr = ""
                objBKBNetDetail.DIN81Nr = ""
                objBKBNetDetail.DIN93Nr = ""
                objBKBNetDetail.DIN06Nr = parELEDIN06Nr
                objBKBNetDetail.DIN18Nr = parELEDIN18Nr
                objBKBNetDetail.ELEPreis = parELEPreis
                ' In gross mode, VAT is added to the net price: 100 with MWSt 19 gives 119. This
                ' gross price is not rounded itself; rounding happens when EP is formed.
                If BruttoFlag Then
                    objBKBNetDetail.ELEPreis = CDbl(parELEPreis) + (CDbl(parELEPreis) * objBKBNetDetail.MWSt / 100)
                End If


                ' Gross mode uses MYDigitsBruttoEle only when it lies between 2 and 5; any other
                ' value falls back to MYDigitsEP.
                Dim runden_DigitsEP As Integer = MYDigitsEP

                If BruttoFlag And (MYDigitsBruttoEle >= 2 And MYDigitsBruttoEle <= 5) Then
                    runden_DigitsEP = MYDigitsBruttoEle
                End If

                ' EP is price times factor, rounded half away from zero: 119 × 1.5 gives 178.5,
                ' and 10.005 at 2 digits gives 10.01.
                objBKBNetDetail.EP = Math.Round(CDec(objBKBNetDetail.ELEPreis * objBKBNetDetail.ELEFaktor), runden_DigitsEP, MidpointRounding.AwayFromZero)
                objBKBNetDetail.EPFaktor = 1
                ' EPFaktor comes from the caller only for embedded elements. Otherwise it is 1, so
                ' EPZuschlag equals EP.
                If parELEEingebunde Then
                    objBKBNetDetail.EPFaktor = parEPFaktor
                End If
                objBKBNetDetail.EPZuschlag = Math.Round(CDec(objBKBNetDetail.EPFaktor * objBKBNetDetail.EP), runden_DigitsEP, MidpointRounding.AwayFromZero)
                objBKBNetDetail.TextQuelle = ""
                objBKBNetDetail.LfdNr = locLfdNr
                objBKBNetDetail.Dimension = parDimension
                objBKBNetDetail.Menge = parMenge

                ' A total is estimated only when both quantity and surcharged price are nonzero.
                ' These Math.Round calls without a mode round half to even, unlike EP. Menge 3
                ' with an EPZuschlag of 178.5 gives 535.50.
                If objBKBNetDetail.Menge <> 0 And objBKBNetDetail.EPZuschlag <> 0 Then
                    objBKBNetDetail.GPSchaetz = CDec(objBKBNetDetail.Menge * CDbl(Math.Round(objBKBNetDetail.EPZuschlag, MYDigitsEP)))
                    objBKBNetDetail.GPSchaetz = Math.Round(CDec(objBKBNetDetail.Menge * CDbl(Math.Round(objBKBNetDetail.EPZuschlag, MYDigitsEP))), 2)
                    objBKBNetDetail.WertChanged = True
                    doNewCalc = True
                End If

                Dim strXML As String = ""

                If Not parCollOfTextQuellen Is Nothing Then
                    strXML = cKoBKBNetDetail.GetXMLStringOfCollectionOfTextquellen(parCollOfTextQuellen)
                End If
                objBKBNetDetail.TextQuelleHistory = strXML
                objBKBNetDetail.PosTyp = parPosTyp ' LB oder KG
                objBKBNetDetail.ELEEingebunden = parELEEingebunde
                objBKBNetDetail.TextQuelle = parTextQuelle

                ' Bemerkung is assigned only when non-empty, so an empty or Nothing argument
                ' leaves the new detail's own value in place.
                If Not (parBemerkung Is Nothing OrElse parBemerkung.Length = 0) Then
                    objBKBNetDetail.Bemerkung = parBemerkung
                End If

                Me.AddBKBNetDetail(objBKBNetDetail)
            Else
                ' On refusal the parent is returned and no recalculation runs, because doNewCalc
                ' is still False.
                objBKBNetDetail = objParentBKBNetDetail
            End If

            If doNewCalc Then
                Call newCalc(objBKBNetDetail, "GPSCHAETZ", Nothing, False)
            End If
        End If

        Return objBKBNetDetail
    End Function
    ''' <summary>
    ''' Adds a POSITION row (Kennung ELENR, ELENRTyp POSITION) under an element and returns it, the
    ''' parent when refused, or Nothing when the parent key is absent. Unlike insElement, it carries
    ''' long text and all classification numbers, starts with quantity 0, and may recalculate the
    ''' owning element's unit price when parDoNewCalcEP is set.
    ''' </summary>
    Public Function insELEPosition(ByVal parParentBKBNetDetailID As Integer, ByVal parPrecessorBKBNetDetailID As Long, ByVal parSuccessorBKBNetDetailID As Long, ByVal parElePosNr As String, ByVal parElePosBez As String, ByVal parLangtext As Byte(), ByVal parELEKomplexbeschreibung As Byte(), ByVal parELEHinweistext As Byte(), ByVal parELEPreishinweis As Byte(), ByVal parELELBNr As String, ByVal parELEDIN18Nr As String, ByVal parELEDIN06Nr As String, ByVal parELEDIN93Nr As String, ByVal parELEDIN81Nr As String, ByVal parELEAKSNr As String, ByVal parELEKGFREINr As String, ByVal parELEPreis As Decimal, ByVal parELEFaktor As Double, ByVal parPosTyp As String, ByVal parDimension As String, ByVal parCollOfTextQuellen As Collection,
                                   ByVal parDoNewCalcEP As Boolean, ByVal parTextQuelle As String) As cKoBKBNetDetail
        Dim objBKBNetDetail As cKoBKBNetDetail = Nothing

        If KoBKBNetDetailCol.ContainsKey("D" & parParentBKBNetDetailID) Then
            Dim doRun As Boolean = False
            Dim objParentBKBNetDetail As cKoBKBNetDetail = KoBKBNetDetailCol("D" & parParentBKBNetDetailID)

            ' Only an ELENR parent of one of the four element ranks accepts a position. Its type
            ' is uppercased and Ä becomes AE first; any other parent refuses.
            If objParentBKBNetDetail.Kennung = "ELENR" Then
                Dim locELENRTyp As String = objParentBKBNetDetail.ELENRTyp.ToUpper
                locELENRTyp = locELENRTyp.Replace("Ä", "AE")


                If locELENRTyp = "FEINELEMENT" Or
                  locELENRTyp = "GROBELEMENT" Or
                  locELENRTyp = "MAKROELEMENT" Or
                  locELENRTyp = "GEBAEUDEELEMENT" Then
                    doRun = True
                End If
            End If

            Dim doNewCalc As Boolean = False
            Dim doNewCalcAGK As Boolean = False

            If doRun Then
                Dim locLfdNr As Double = 0
                Dim objPrecessorBKBNetDetail As cKoBKBNetDetail = Nothing

                ' There is no special case for two negative IDs here. Any ID of 0 or below means
                ' no neighbour, so two negative IDs give 1 and one neighbour follows the halfway
                ' rules of insElement.
                If parPrecessorBKBNetDetailID > 0 Then
                    objPrecessorBKBNetDetail = KoBKBNetDetailCol("D" & parPrecessorBKBNetDetailID)
                End If

                Dim objSuccessorBKBNetDetail As cKoBKBNetDetail = Nothing

                If parSuccessorBKBNetDetailID > 0 Then
                    objSuccessorBKBNetDetail = KoBKBNetDetailCol("D" & parSuccessorBKBNetDetailID)
                End If

                If objPrecessorBKBNetDetail Is Nothing And objSuccessorBKBNetDetail Is Nothing Then
                    locLfdNr = 1
                ElseIf Not objPrecessorBKBNetDetail Is Nothing And objSuccessorBKBNetDetail Is Nothing Then
                    locLfdNr = objPrecessorBKBNetDetail.LfdNr + 1
                ElseIf (objPrecessorBKBNetDetail Is Nothing And Not objSuccessorBKBNetDetail Is Nothing) Then
                    locLfdNr = objSuccessorBKBNetDetail.LfdNr / 2
                ElseIf (Not objPrecessorBKBNetDetail Is Nothing And Not objSuccessorBKBNetDetail Is Nothing) Then
                    locLfdNr = (objPrecessorBKBNetDetail.LfdNr + objSuccessorBKBNetDetail.LfdNr) / 2
                End If

                Dim locIntActualElePosNr As Integer = -1
                Dim locElePosNrNew As String = parElePosNr

                Dim collOfBKBNetDetailChilds As Collection
                Dim objBKBNetDetailChild As cKoBKBNetDetail

                ' The scan covers all ELENR children, which include existing positions, elements
                ' and headings, and uses the same suffix rule as insElement: existing 0010 and
                ' 0010_1 give 0010_2.
                collOfBKBNetDetailChilds = Me.getAllDirectChildsBKBNetDetail(objParentBKBNetDetail)
                For Each objBKBNetDetailChild In collOfBKBNetDetailChilds
                    If objBKBNetDetailChild.Kennung = "ELENR" Then
                        If objBKBNetDetailChild.Nr = locElePosNrNew Or
                           objBKBNetDetailChild.Nr.StartsWith(locElePosNrNew & "_") Then
                            Dim locINTExistingElePosNr As Integer = 0
                            If Not objBKBNetDetailChild.Nr = locElePosNrNew Then
                                Dim locIntPosOfUnterstrich = locElePosNrNew.Length
                                Integer.TryParse(objBKBNetDetailChild.Nr.Substring(locIntPosOfUnterstrich + 1), locINTExistingElePosNr)
                            Else
                                locINTExistingElePosNr = 0
                            End If

                            locIntActualElePosNr = Math.Max(locIntActualElePosNr, locINTExistingElePosNr)
                        End If
                    End If
                Next

                If locIntActualElePosNr >= 0 Then
                    locElePosNrNew = locElePosNrNew & "_" & locIntActualElePosNr + 1
                End If

                objBKBNetDetail = New cKoBKBNetDetail
                objBKBNetDetail.FullDatabaseName = Me.DBNameOfDetail
                objBKBNetDetail.KoID = ID
                objBKBNetDetail.KoBKBNetParent = Me
                objBKBNetDetail.Kennung = "ELENR"
                objBKBNetDetail.ELENRTyp = "POSITION"
                objBKBNetDetail.ParentID = parParentBKBNetDetailID
                objBKBNetDetail.HierStufe = objParentBKBNetDetail.HierStufe + 1
                objBKBNetDetail.Nr = locElePosNrNew
                objBKBNetDetail.Bezeichnung = parElePosBez
                objBKBNetDetail.MWSt = Me.MWStLosBauFre
                objBKBNetDetail.FRENRTyp = ""
                objBKBNetDetail.ELEKomplexbeschreibung = parELEKomplexbeschreibung
                objBKBNetDetail.ELEHinweistext = parELEHinweistext
                objBKBNetDetail.ELEPreishinweis = parELEPreishinweis
                objBKBNetDetail.ELEFaktor = parELEFaktor
                objBKBNetDetail.Langtext = parLangtext
                objBKBNetDetail.LBNr = parELELBNr
                objBKBNetDetail.AKSNr = parELEAKSNr
                objBKBNetDetail.DIN81Nr = parELEDIN81Nr
                objBKBNetDetail.DIN93Nr = parELEDIN93Nr
                objBKBNetDetail.DIN06Nr = parELEDIN06Nr
                objBKBNetDetail.DIN18Nr = parELEDIN18Nr
                objBKBNetDetail.DINFreiNr = parELEKGFREINr
                objBKBNetDetail.ELEPreis = parELEPreis
                Dim runden_DigitsEP As Integer = MYDigitsEP
                ' In gross mode the gross price itself is rounded with the chosen digits before EP
                ' is formed: 10.00 net at MWSt 19 gives 11.90.
                If BruttoFlag Then
                    If (MYDigitsBruttoEle >= 2 And MYDigitsBruttoEle <= 5) Then
                        runden_DigitsEP = MYDigitsBruttoEle
                    End If
                    objBKBNetDetail.ELEPreis = Math.Round(CDec(CDbl(parELEPreis) + (CDbl(parELEPreis) * objBKBNetDetail.MWSt / 100)), runden_DigitsEP, MidpointRounding.AwayFromZero)
                End If

                objBKBNetDetail.EP = Math.Round(CDec(objBKBNetDetail.ELEPreis * objBKBNetDetail.ELEFaktor), runden_DigitsEP, MidpointRounding.AwayFromZero)
                objBKBNetDetail.EPFaktor = 1
                objBKBNetDetail.EPZuschlag = objBKBNetDetail.EP
                objBKBNetDetail.TextQuelle = ""
                objBKBNetDetail.LfdNr = locLfdNr
                objBKBNetDetail.Dimension = parDimension
                objBKBNetDetail.Menge = 0

                ' A nonzero EP marks the owning element for unit-price recalculation after the
                ' insert.
                If objBKBNetDetail.EP <> 0 Then
                    doNewCalc = True
                End If

                If objBKBNetDetail.Menge <> 0 And objBKBNetDetail.EP <> 0 Then
                    objBKBNetDetail.GPSchaetz = CDec(objBKBNetDetail.Menge * objBKBNetDetail.EP)
                    objBKBNetDetail.WertChanged = True
                    doNewCalcAGK = True
                End If

                Dim strXML As String = ""

                If Not parCollOfTextQuellen Is Nothing Then
                    strXML = cKoBKBNetDetail.GetXMLStringOfCollectionOfTextquellen(parCollOfTextQuellen)
                End If
                objBKBNetDetail.TextQuelleHistory = strXML
                objBKBNetDetail.PosTyp = parPosTyp
                objBKBNetDetail.ELEEingebunden = False
                objBKBNetDetail.TextQuelle = parTextQuelle

                Me.AddBKBNetDetail(objBKBNetDetail)
            Else
                objBKBNetDetail = objParentBKBNetDetail
            End If

            ' Recalculation needs both a nonzero EP and the caller's consent. The detail that
            ' GetElementEingebunden returns for the new position is passed to NewCalcELE_EP. A
            ' refused insert leaves doNewCalc False, so nothing runs.
            If doNewCalc And parDoNewCalcEP Then
                Dim objELEEingebunden As cKoBKBNetDetail = GetElementEingebunden(objBKBNetDetail)

                Call NewCalcELE_EP(objELEEingebunden)
            End If

            If doNewCalcAGK Then
                Call newCalc(objBKBNetDetail, "GPSCHAETZ", Nothing, False)
            End If
        End If

        Return objBKBNetDetail

    End Function
    ''' <summary>
    ''' Adds a heading row under an element, with an automatic Nr of the form ELEUE_n and zeroed
    ''' prices. It uses the same parent rule, sort-key rule and return conventions as
    ''' insELEPosition.
    ''' </summary>
    Public Function insELEUeberschrift(ByVal parParentBKBNetDetailID As Integer, ByVal parPrecessorBKBNetDetailID As Long, ByVal parSuccessorBKBNetDetailID As Long, ByVal parUEBERSCHRIFTBez As String, ByVal parCollOfTextQuellen As Collection) As cKoBKBNetDetail

        Dim objBKBNetDetail As cKoBKBNetDetail = Nothing

        If KoBKBNetDetailCol.ContainsKey("D" & parParentBKBNetDetailID) Then
            Dim doRun As Boolean = False
            Dim objParentBKBNetDetail As cKoBKBNetDetail = KoBKBNetDetailCol("D" & parParentBKBNetDetailID)

            If objParentBKBNetDetail.Kennung = "ELENR" Then
                Dim locELENRTyp As String = objParentBKBNetDetail.ELENRTyp.ToUpper
                locELENRTyp = locELENRTyp.Replace("Ä", "AE")

                If locELENRTyp = "FEINELEMENT" Or
                  locELENRTyp = "GROBELEMENT" Or
                  locELENRTyp = "MAKROELEMENT" Or
                  locELENRTyp = "GEBAEUDEELEMENT" Then
                    doRun = True
                End If
            End If

            Dim doNewCalc As Boolean = False

            If doRun Then
                Dim locLfdNr As Double = 0
                Dim objPrecessorBKBNetDetail As cKoBKBNetDetail = Nothing
                If parPrecessorBKBNetDetailID > 0 Then
                    objPrecessorBKBNetDetail = KoBKBNetDetailCol("D" & parPrecessorBKBNetDetailID)
                End If
                Dim objSuccessorBKBNetDetail As cKoBKBNetDetail = Nothing
                If parSuccessorBKBNetDetailID > 0 Then
                    objSuccessorBKBNetDetail = KoBKBNetDetailCol("D" & parSuccessorBKBNetDetailID)
                End If

                If objPrecessorBKBNetDetail Is Nothing And objSuccessorBKBNetDetail Is Nothing Then
                    locLfdNr = 1
                ElseIf Not objPrecessorBKBNetDetail Is Nothing And objSuccessorBKBNetDetail Is Nothing Then
                    locLfdNr = objPrecessorBKBNetDetail.LfdNr + 1
                ElseIf (objPrecessorBKBNetDetail Is Nothing And Not objSuccessorBKBNetDetail Is Nothing) Then
                    locLfdNr = objSuccessorBKBNetDetail.LfdNr / 2
                ElseIf (Not objPrecessorBKBNetDetail Is Nothing And Not objSuccessorBKBNetDetail Is Nothing) Then
                    locLfdNr = (objPrecessorBKBNetDetail.LfdNr + objSuccessorBKBNetDetail.LfdNr) / 2
                End If

                ' Starting from 0, the first heading becomes ELEUE_1. An existing ELEUE without an
                ' underscore counts as 1, so the next is ELEUE_2; with ELEUE_3 present the next is
                ' ELEUE_4.
                Dim locIntActualUEBERSchriftNr As Integer = 0
                Dim locUEBERSCHRIFTNrNew As String = "ELEUE"
                Dim collOfBKBNetDetailChilds As Collection
                Dim objBKBNetDetailChild As cKoBKBNetDetail

                collOfBKBNetDetailChilds = Me.getAllDirectChildsBKBNetDetail(objParentBKBNetDetail)
                For Each objBKBNetDetailChild In collOfBKBNetDetailChilds
                    ' The child's type is compared as stored, without the uppercasing and Ä
                    ' replacement applied to the parent's type.
                    If objBKBNetDetailChild.Kennung = "ELENR" AndAlso objBKBNetDetailChild.ELENRTyp = "UEBERSCHRIFT" AndAlso objBKBNetDetailChild.Nr.StartsWith("ELEUE") Then
                        Dim locINTExistingUEBERSCHRIFTNr As Integer = 1
                        If objBKBNetDetailChild.Nr.Contains("_") Then
                            Dim locIntPosOfUnterstrich = objBKBNetDetailChild.Nr.IndexOf("_"c)
                            ' CInt converts the text after the first underscore, so non-numeric
                            ' text such as ELEUE_x raises an exception here instead of counting as
                            ' 0 as in insElement.
                            locINTExistingUEBERSCHRIFTNr = CInt(objBKBNetDetailChild.Nr.Substring(locIntPosOfUnterstrich + 1))
                        End If

                        locIntActualUEBERSchriftNr = Math.Max(locIntActualUEBERSchriftNr, locINTExistingUEBERSCHRIFTNr)
                    End If
                Next

                locUEBERSCHRIFTNrNew = locUEBERSCHRIFTNrNew & "_" & locIntActualUEBERSchriftNr + 1

                objBKBNetDetail = New cKoBKBNetDetail
                objBKBNetDetail.FullDatabaseName = Me.DBNameOfDetail
                objBKBNetDetail.KoID = ID
                objBKBNetDetail.KoBKBNetParent = Me
                objBKBNetDetail.Kennung = "ELENR"
                objBKBNetDetail.ELENRTyp = "UEBERSCHRIFT"
                objBKBNetDetail.ParentID = parParentBKBNetDetailID
                objBKBNetDetail.HierStufe = objParentBKBNetDetail.HierStufe + 1
                objBKBNetDetail.Nr = locUEBERSCHRIFTNrNew
                objBKBNetDetail.Bezeichnung = parUEBERSCHRIFTBez
                ' A heading carries no price: MWSt, factor, prices and quantity are 0, and
                ' EPFaktor is 1.
                objBKBNetDetail.MWSt = 0
                objBKBNetDetail.FRENRTyp = ""
                objBKBNetDetail.ELEFaktor = 0
                objBKBNetDetail.LBNr = ""
                objBKBNetDetail.AKSNr = ""
                objBKBNetDetail.DIN81Nr = ""
                objBKBNetDetail.DIN93Nr = ""
                objBKBNetDetail.DIN06Nr = ""
                objBKBNetDetail.DIN18Nr = ""
                objBKBNetDetail.ELEPreis = 0
                objBKBNetDetail.EP = 0
                objBKBNetDetail.EPFaktor = 1
                objBKBNetDetail.EPZuschlag = 0
                objBKBNetDetail.TextQuelle = ""
                objBKBNetDetail.LfdNr = locLfdNr
                objBKBNetDetail.Dimension = ""
                objBKBNetDetail.Menge = 0

                If objBKBNetDetail.Menge <> 0 And objBKBNetDetail.EPZuschlag <> 0 Then
                    objBKBNetDetail.GPSchaetz = CDec(objBKBNetDetail.Menge * objBKBNetDetail.EPZuschlag)
                    objBKBNetDetail.WertChanged = True
                    doNewCalc = True
                End If

                Dim strXML As String = ""

                If Not parCollOfTextQuellen Is Nothing Then
                    strXML = cKoBKBNetDetail.GetXMLStringOfCollectionOfTextquellen(parCollOfTextQuellen)
                End If
                objBKBNetDetail.TextQuelleHistory = strXML
                objBKBNetDetail.PosTyp = ""
                objBKBNetDetail.ELEEingebunden = False

                Me.AddBKBNetDetail(objBKBNetDetail)
            Else
                objBKBNetDetail = objParentBKBNetDetail
            End If

            If doNewCalc Then
                Call newCalc(objBKBNetDetail, "GPSCHAETZ", Nothing, False)
            End If
        End If

        Return objBKBNetDetail
    End Function

    ''' <summary>
    ''' Returns True when a direct child of parParent already has the given Kennung and Nr. Only
    ''' LOSNR and BAUNR are checked; any other Kennung returns False at once.
    ''' </summary>
    Private Function IsLOSbzwBTNrSchonVorhanden(ByVal parKennung As String, ByVal parLOSbzwBTNr As String, ByVal parParent As cKoBKBNetDetail) As Boolean
        Dim t_ret As Boolean = False
        Dim locKoBKBNet As cKoBKBNet = Me

        Dim locBKBNetDetailCol As Collection
        Dim objBKBNetDetail As cKoBKBNetDetail

        If parKennung <> "LOSNR" And parKennung <> "BAUNR" Then
            Return t_ret
        Else
            ' When the parent belongs to a cKoBKBNet with a different ID, the children are read
            ' through that owner instead of Me.
            If Not parParent Is Nothing Then
                If Not parParent.KoBKBNetParent Is Nothing Then
                    If Me.ID <> parParent.KoBKBNetParent.ID Then
                        locKoBKBNet = parParent.KoBKBNetParent
                    End If
                End If
            End If
            locBKBNetDetailCol = locKoBKBNet.getAllDirectChildsBKBNetDetail(parParent)

            For Each objBKBNetDetail In locBKBNetDetailCol
                If objBKBNetDetail.Kennung = parKennung AndAlso objBKBNetDetail.Nr = parLOSbzwBTNr Then
                    Return True
                End If
            Next objBKBNetDetail

            Return t_ret
        End If
    End Function
    ''' <summary>
    ''' Proposes the next four-digit position number among FRENR POSITION children: children 0001
    ''' and 0005 give 0006, and no valid children give 0001. Nr values that are not exactly four
    ''' digits, such as 12 or 00A1, are ignored.
    ''' </summary>
    Private Function getHighestPosNrOfParent(ByVal parParent As cKoBKBNetDetail) As String
        Dim locHighesNrAsString As String = "0001"

        ' The Try has only an empty Finally, so any exception from the lookup or parsing reaches
        ' the caller unchanged.
        Try
            Dim locCol As Collection = getAllDirectChildsBKBNetDetail(parParent)
            For Each objBKBNetDetail As cKoBKBNetDetail In locCol
                If objBKBNetDetail.Kennung = "FRENR" And objBKBNetDetail.FRENRTyp = "POSITION" Then
                    Dim locIsValidNumber As Boolean = True
                    If objBKBNetDetail.Nr.Length = 4 Then
                        For Each loccharOdDigit As Char In objBKBNetDetail.Nr.ToCharArray
                            If Not Char.IsDigit(loccharOdDigit) Then
                                locIsValidNumber = False
                                Exit For
                            End If
                        Next
                        If locIsValidNumber Then
                            Dim locIntOfPos As Integer = Int32.Parse(objBKBNetDetail.Nr) + 1
                            ' Only the maximum of Nr + 1 is kept, so gaps are never reused. After
                            ' 9999 the result is 10000, because PadLeft never shortens.
                            If locIntOfPos > Int32.Parse(locHighesNrAsString) Then
                                locHighesNrAsString = locIntOfPos.ToString.PadLeft(4, "0"c)
                            End If
                        End If
                    Else
                        locIsValidNumber = False
                    End If
                End If
            Next objBKBNetDetail
            Return locHighesNrAsString
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Proposes the next heading Nr of the form UEBER_n among children for which
    ''' DetailIsUEBERSCHRIFT is True: none gives UEBER_1, a bare UEBER counts as 1, and UEBER_4
    ''' gives UEBER_5. Non-numeric text after the first underscore makes CInt throw.
    ''' </summary>
    Private Function getHighestUeberschriftNrOfParent(ByVal parParent As cKoBKBNetDetail) As String
        Dim locHighesNrAsString As String = "UEBER"

        Try
            Dim locCol As Collection = getAllDirectChildsBKBNetDetail(parParent)
            Dim locIntActualUNr As Integer = 0
            For Each objBKBNetDetail As cKoBKBNetDetail In locCol
                If objBKBNetDetail.DetailIsUEBERSCHRIFT AndAlso objBKBNetDetail.Nr.StartsWith("UEBER") Then
                    Dim locINTExistingUNr As Integer = 1
                    If objBKBNetDetail.Nr.Contains("_") Then
                        Dim locIntPosOfUnterstrich = objBKBNetDetail.Nr.IndexOf("_"c)
                        locINTExistingUNr = CInt(objBKBNetDetail.Nr.Substring(locIntPosOfUnterstrich + 1))
                    End If

                    locIntActualUNr = Math.Max(locIntActualUNr, locINTExistingUNr)
                End If
            Next objBKBNetDetail
            locHighesNrAsString = locHighesNrAsString & "_" & locIntActualUNr + 1
            Return locHighesNrAsString
        Finally

        End Try
    End Function


    ''' <summary>
    ''' Positions become 0001, 0002 and so on, and every listed child gets LfdNr 1, 2, 3 in the
    ''' order the collection returns them. Each change is saved immediately with Speichern.
    ''' </summary>
    Public Sub NeuNummerierenPositionen(ByVal locParentBKBNetDetail As cKoBKBNetDetail)
        ' alle child Positionen holen
        ' Liste beider Objekte durchlaufen
        Dim collOfPosAndEle As Collection = getAllDirectChildsBKBNetDetailPositionenUeberschriftELEEingebundenByTree(locParentBKBNetDetail)

        ' In the first pass each position's Nr becomes this prefix plus the current tick count
        ' plus the old Nr, and is saved. As a result, while the second pass saves new numbers one
        ' by one, no position still holds an old number that is being reassigned.
        Dim locPositionsDummyStringNew As String = "RABI_F_N_N_"
        ' deshalb hier Nummer temporär auf ungültigen Value setzten RABI_F_N_N_... WeilsZeit
        For Each objPosOrEleDummy As cKoBKBNetDetail In collOfPosAndEle
            If objPosOrEleDummy.DetailIsPOSITION Then
                objPosOrEleDummy.Nr = locPositionsDummyStringNew & CDate(Date.Now).Ticks.ToString & "_" & objPosOrEleDummy.Nr
                objPosOrEleDummy.Speichern()
            End If
        Next

        ' Positions und Leistungverzeichniszeilen durchnummerieren
        Dim lfdPosNrGlobal As Integer = 0
        Dim lfdLfdGlobal As Integer = 0
        ' Headings and embedded elements keep their Nr but share the LfdNr counter: a heading
        ' between two positions gives LfdNr 1, 2, 3, while the positions become 0001 and 0002.
        For Each objPosOrEle As cKoBKBNetDetail In collOfPosAndEle
            ' hier kann jetz richtig nummeriert werden
            If objPosOrEle.DetailIsPOSITION Then    ' Positionen, Ele in Eingebunden zählen
                lfdPosNrGlobal = lfdPosNrGlobal + 1
                Dim locNewPosNr As String = lfdPosNrGlobal.ToString.PadLeft(4, "0"c)
                objPosOrEle.Nr = locNewPosNr
            End If
            lfdLfdGlobal = lfdLfdGlobal + 1
            objPosOrEle.LfdNr = lfdLfdGlobal
            objPosOrEle.Speichern()
        Next


        Dim collParentChilds As Collection = Me.getAllDirectChildsBKBNetDetail(locParentBKBNetDetail)

        ' Recursion covers children that are LOS, BAUTEIL, HIERARCHIE, or plain or free KG/LB
        ' nodes. Each such subtree restarts position numbering at 0001.
        For Each objParentChild As cKoBKBNetDetail In collParentChilds
            If objParentChild.DetailIsLOS OrElse objParentChild.DetailIsBAUTEIL OrElse objParentChild.DetailIsHIERARCHIE OrElse objParentChild.DetailIsKGorLB OrElse objParentChild.DetailIsFREIEKGorLB Then
                NeuNummerierenPositionen(objParentChild)
            End If
        Next
    End Sub
End Class
