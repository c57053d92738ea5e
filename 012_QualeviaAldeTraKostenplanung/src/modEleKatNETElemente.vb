' Converts a GAEB XML X50 elemental-costing document into a serialized element catalogue, and
' imports such a catalogue into a cost plan. On the way out,
' transForm_GAEBXML_2_SerializedClassElementKatalogXML loads the XML with the GaebToolBox library.
' processGAEBObjektRoot then fills shared ByRef lists through the process* walkers and picks the
' root cost elements. buildClassElementKatalog hangs those roots, with their referenced parts,
' under one catalogue heading before the tree is serialized. On the way in,
' importEleKatNET_Elemente deserializes such XML, and elementToKPL inserts each container and,
' recursively, its children into a cKoBKBNet, placing every row between neighbour IDs. The kind of
' each cost element (FEINELEMENT, GROBELEMENT, MAKROELEMENT or the building kind) is derived from
' its RefGroup structure, and at import that kind decides where a root element may be attached.
Imports System.Text
Imports System.Text.RegularExpressions
Imports bpEleKatBase
Imports GaebToolBoxV330
Imports bpEleKatBase.bpEleKat

''' <summary>
''' The module keeps no fields. All collected state travels through ByRef lists that the process*
''' functions create on first use, so a list that is still Nothing afterwards means the document
''' held no such nodes.
''' </summary>
Module modEleKatNETElemente

    ''' <summary>
    ''' Reads the default font as "name,size,..." through Calletra_Eintrag and returns a name and a
    ''' point size through the ByRef outputs. The Finally block assigns both outputs on every path,
    ''' so a failed read or parse still hands back Arial 9.
    ''' </summary>
    Private Sub GetDefaultFontNameSize(ByRef OutDefaultFontName As String, ByRef OutDefaultFontSize As Integer)
        Dim DefaultFontName As String = "Arial"
        Dim DefaultFontSize As Integer = 9
        Try
            Dim Zeile2 As String = "Arial,36,0,0"
            Dim Zeile3() As String
            ' The fallback string is passed in as the default value, so when no entry is set the
            ' text still parses as name Arial with a raw size of 36.
            Zeile2 = Calletra_Eintrag("HighEdit", "DefaultFont", Zeile2)
            Zeile3 = Zeile2.Split(","c)
            If Zeile3.Length > 0 Then
                DefaultFontName = Zeile3(0).ToString
            End If
            If Zeile3.Length > 1 Then
                If IsNumeric(Zeile3(1)) Then
                    ' The raw size is divided by 20 and rounded by CInt, which uses banker's
                    ' rounding. For example, 180 gives 9, and 190 gives 9.5, which rounds to 10.
                    DefaultFontSize = CInt(CDbl(Zeile3(1)) / 20)
                    'mindestens 5 bleibt
                    If DefaultFontSize < 5 Then
                        ' A value too small for the divide-by-20 scale is read on a divide-by-4
                        ' scale instead. The fallback 36 gives 1.8, rounded to 2, which is below
                        ' 5, so 36 / 4 = 9 is used.
                        DefaultFontSize = CInt(CDbl(Zeile3(1)) / 4)
                    End If
                End If
            End If
        Catch
            ' Any exception during lookup or conversion discards partial results, such as a name
            ' that was already read, and restores Arial 9.
            DefaultFontName = "Arial"
            DefaultFontSize = 9
        Finally
            OutDefaultFontName = DefaultFontName
            OutDefaultFontSize = DefaultFontSize
        End Try
    End Sub

    ''' <summary>
    ''' Creates a GX_GAEB and loads it from an X50 XML string. It returns Nothing when any step
    ''' throws, so callers must test the result for Nothing instead of catching exceptions.
    ''' </summary>
    Private Function getGAEBXMLTOOLBOXfilledX50(parGAEBXML_X50 As String) As GX_GAEB
        Dim retGX_GAEB As GX_GAEB = Nothing
        Try
            retGX_GAEB = New GX_GAEB
            ' The serial number, the flush calls and the converter key are all issued before
            ' gReadFromString, so every option set here is already in place when the string is
            ' read.
            retGX_GAEB.gSetSerialNumber("YOUR-GAEBTOOLBOX-SERIAL-NUMBER")
            retGX_GAEB.gFlush()
            retGX_GAEB.gFlushError()
            retGX_GAEB.gSetOptions("konverterKey:YOUR-KONVERTER-KEY")
            Dim sDefaultFontName As String = "Arial"
            Dim iDefaultFontSize As Integer = 9
            ' The font comes from the configuration helper above, so text converted during the
            ' read uses the configured default font name and size.
            GetDefaultFontNameSize(sDefaultFontName, iDefaultFontSize)
            retGX_GAEB.gSetOptions("xmlKonverterDefaultFontName:" & sDefaultFontName)
            retGX_GAEB.gSetOptions("xmlKonverterDefaultFontSize:" & iDefaultFontSize.ToString)
            retGX_GAEB.gReadFromString(parGAEBXML_X50)
        Catch ex As Exception
            ' The message box appears only when IsDesignNET() is True. Otherwise a failed read is
            ' silent, and only the Nothing result signals it.
            If IsDesignNET() Then
                MsgBox("Fehler beim Einlesen einer GAEB XML X50 Datei in das GaebToolBoxV330.G_Object!!!" & vbCrLf &
                       "Kostenplanung -> modElekatNETElemente.vb -> getGAEBXMLTOOLBOXfilledX50((ByVal parGAEBXML_X50 As String)",
                       MsgBoxStyle.Information, "Kostenplanung")
            End If
            retGX_GAEB = Nothing
        End Try
        Return retGX_GAEB
    End Function

    Private Function getPosNumberFormatByGAEB_BoQInfo(ByRef parListBoQInfoGliederung As List(Of GX_BoQBkdn)) As String
        Dim retPosNumberFormatStr As String = ""
        Return retPosNumberFormatStr
    End Function

    ''' <summary>
    ''' Builds a dotted length pattern from the EC breakdown levels, one number per level in list
    ''' order. For example, lengths 1, 2 and 3 give "1.2.3". A level whose Length is empty or not
    ''' numeric contributes 0, and Nothing input gives an empty string.
    ''' </summary>
    Private Function getELENumberFormatByGAEB_ECInfo(ByRef parListECInfoOutline As List(Of GX_ECBkdn)) As String
        Dim retELENumberFormatStr As String = ""
        If parListECInfoOutline Is Nothing Then
            Return retELENumberFormatStr
        End If
        For Each curECBkdn As GX_ECBkdn In parListECInfoOutline
            Dim curLength As Integer = 0
            If curECBkdn.Length_isEmpty Then

                retELENumberFormatStr = retELENumberFormatStr & curLength.ToString

            ElseIf IsNumeric(curECBkdn.Length) Then

                ' CInt rounds a fractional numeric Length with banker's rounding, so "2.5" becomes
                ' 2.
                curLength = CInt(curECBkdn.Length)
                retELENumberFormatStr = retELENumberFormatStr & curLength.ToString

            Else
                retELENumberFormatStr = retELENumberFormatStr & curLength.ToString
            End If
            ' Every level is followed by a dot, and the trailing dot is removed below. An empty
            ' list leaves the string empty, so nothing is trimmed.
            retELENumberFormatStr = retELENumberFormatStr & "."
        Next
        'letzte Trennung raus
        If retELENumberFormatStr.EndsWith(".") = True Then
            ' For example, "1.2.0." becomes "1.2.0". The 0 level later makes getElementNumber fall
            ' back to the plain element part.
            retELENumberFormatStr = retELENumberFormatStr.Substring(0, retELENumberFormatStr.Length - 1)
        End If
        Return retELENumberFormatStr
    End Function

    ''' <summary>
    ''' Walks the root's children and collects lists from every elemental-costing node. It then
    ''' determines the root cost elements and returns the serialized catalogue XML. The result is an
    ''' empty string when the input is Nothing, no root element exists, collection reported failure
    ''' or an exception occurs.
    ''' </summary>
    Private Function processGAEBObjektRoot(ByRef parGX_GAEB As GX_GAEB) As String
        Dim retSerializedCLassElementKatalogXML As String = ""
        If parGX_GAEB Is Nothing Then
            Return retSerializedCLassElementKatalogXML
        End If

        ' These lists start as Nothing. The process* functions create each one only when they find
        ' a matching node.
        Dim iBoqInfoNumberOfUnitPriceComplements As Integer = 0 'anzahl Preisanteile im GAEB BoQInfo

        Dim listBoQInfoPreisanteile As List(Of GX_LblUpComp) = Nothing
        Dim listBoQInfoGliederung As List(Of GX_BoQBkdn) = Nothing
        Dim listBoQInfokataloge As List(Of GX_Ctlg) = Nothing

        Dim listECInfoGliederung As List(Of GX_ECBkdn) = Nothing
        Dim listECInfokataloge As List(Of GX_Ctlg) = Nothing

        Dim listBoQPositionen As List(Of GX_Item) = Nothing
        Dim listBoQKostenelemente As List(Of GX_CostElement) = Nothing

        Dim IsEverythingOK As Boolean = True

        Dim LNodes As List(Of G_Object) = Nothing
        LNodes = CType(parGX_GAEB, G_Object).Nodes
        ' Info and project nodes are recognised but ignored; only elemental-costing nodes feed the
        ' lists. IsEverythingOK takes the result of the last such node visited.
        For Each curNode As G_Object In LNodes
            If TypeOf curNode Is GX_GAEBInfo Then
            ElseIf TypeOf curNode Is GX_PrjInfo Then
            ElseIf TypeOf curNode Is GX_ElementalCosting Then
                IsEverythingOK = processElementCosting(CType(curNode, GX_ElementalCosting), iBoqInfoNumberOfUnitPriceComplements, listBoQInfoPreisanteile,
                                                       listBoQInfoGliederung, listBoQInfokataloge, listBoQPositionen, listECInfoGliederung, listECInfokataloge,
                                                       listBoQKostenelemente)
            End If
        Next

        If IsEverythingOK = True Then
            ' Both format strings are computed once here and then passed down to every number
            ' built for the catalogue.
            Dim elenumberFormatStr As String = getELENumberFormatByGAEB_ECInfo(listECInfoGliederung)
            Dim posNumberFormatStr As String = getPosNumberFormatByGAEB_BoQInfo(listBoQInfoGliederung)
            Dim listOfROOTelements As List(Of GX_CostElement) = Nothing
            Try
                ' First pass: gather every ID that any RefGroup of any cost element points to
                ' through a GX_CostElementRef. Nothing or blank references are left out, and the
                ' rest are trimmed.
                If Not listBoQKostenelemente Is Nothing AndAlso listBoQKostenelemente.Count > 0 Then
                    Dim listOfELEMENTREFIDs As List(Of String) = Nothing
                    listOfELEMENTREFIDs = New List(Of String)
                    For Each curCostElement As GX_CostElement In listBoQKostenelemente
                        Dim listRefGroup_ChildNodes As List(Of G_Object) = Nothing
                        listRefGroup_ChildNodes = CType(curCostElement, G_Object).Nodes
                        If Not listRefGroup_ChildNodes Is Nothing AndAlso listRefGroup_ChildNodes.Count > 0 Then
                            For Each curChildNode As G_Object In listRefGroup_ChildNodes
                                If TypeOf curChildNode Is GX_RefGroup Then
                                    Dim curRefGroupChildNodes As List(Of G_Object) = Nothing
                                    curRefGroupChildNodes = curChildNode.Nodes
                                    For Each curRefGroupChildNode As G_Object In curRefGroupChildNodes
                                        If TypeOf curRefGroupChildNode Is GX_CostElementRef Then
                                            Dim curCELEMENTRefGX As GX_CostElementRef = CType(curRefGroupChildNode, GX_CostElementRef)
                                            If Not curCELEMENTRefGX Is Nothing Then
                                                If Not curCELEMENTRefGX.att_IDRef Is Nothing Then
                                                    Dim sAttIDRef As String = curCELEMENTRefGX.att_IDRef.Trim
                                                    If sAttIDRef <> "" Then
                                                        listOfELEMENTREFIDs.Add(sAttIDRef)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                    ' Second pass: a cost element whose trimmed att_ID appears in none of the
                    ' gathered references is a root. For example, if A refers to B and B refers to
                    ' C, only A is a root. Elements whose att_ID is Nothing or blank are never
                    ' roots.
                    For Each curCostElement As GX_CostElement In listBoQKostenelemente

                        If Not curCostElement.att_ID Is Nothing Then
                            If Not curCostElement.att_ID.Trim = "" Then
                                Dim attID As String = curCostElement.att_ID.Trim
                                ' Exists scans the whole reference list for each element, so this
                                ' pass grows with cost elements times references. The comparison
                                ' is exact and case-sensitive on trimmed values.
                                If listOfELEMENTREFIDs.Exists(Function(parRefID As String) parRefID = attID) = False Then
                                    If listOfROOTelements Is Nothing Then
                                        listOfROOTelements = New List(Of GX_CostElement)
                                    End If
                                    listOfROOTelements.Add(curCostElement)
                                End If
                            End If
                        End If
                    Next
                End If

                ' listOfROOTelements can still be Nothing here, either because there are no cost
                ' elements or because every one is referenced. In that case the builder returns
                ' Nothing and the result stays empty.
                Dim clsElKat As ClassElementKatalog = Nothing
                clsElKat = buildClassElementKatalog(listOfROOTelements, listBoQKostenelemente, listBoQPositionen, elenumberFormatStr, posNumberFormatStr)
                If clsElKat Is Nothing Then
                Else
                    ' Serialization starts at the StartElement item, under which the builder added
                    ' its heading, so that heading and everything below it are written out.
                    retSerializedCLassElementKatalogXML = clsElKat.SerializeElementToXML(clsElKat.StartElement.Item)
                End If

            Catch ex As Exception
                ' Exceptions from building or serializing are swallowed, and the caller sees only
                ' the empty string.
                IsEverythingOK = False
            End Try
        End If

        Return retSerializedCLassElementKatalogXML
    End Function

    ''' <summary>
    ''' Builds the catalogue tree: one heading of type Katalog under the start element, each root
    ''' cost element as a child of that heading, and each root's parts below it through
    ''' buildSubElementsOfCostElement. It returns Nothing when there are no roots or anything
    ''' throws, so a partially built tree is not handed out.
    ''' </summary>
    Private Function buildClassElementKatalog(ByRef parListOfROOTCostElemente As List(Of GX_CostElement),
                                              ByRef parListOfAllCostElemente As List(Of GX_CostElement),
                                              ByRef parListOfBoQItem As List(Of GX_Item),
                                              parINELENumberFormatStr As String,
                                              parINPosNumberFormatStr As String) As ClassElementKatalog
        Dim retClassElementKatalog As ClassElementKatalog = Nothing
        Try
            If Not parListOfROOTCostElemente Is Nothing AndAlso parListOfROOTCostElemente.Count > 0 Then
                retClassElementKatalog = New ClassElementKatalog(True)
                retClassElementKatalog.StartElement.IsNew = True
                Dim newEleKat As ClassContainer = Nothing
                newEleKat = retClassElementKatalog.AddNewUeberschriftToKatalog(retClassElementKatalog.StartElement.Item, Nothing)
                newEleKat.Kurztext = "SIRADOSLIVE"
                newEleKat.Typ = ClassElementTyp.Katalog
                ' The heading's inner item is the parent for every root, so all roots become
                ' siblings under it in list order.
                Dim parentItemInnerFreeParTOSave As ClassInnerItem = newEleKat.Item

                For Each curCostElement As GX_CostElement In parListOfROOTCostElemente
                    Dim curInnerItem As ClassInnerItem = Nothing
                    ' The converter returns Nothing only for objects that are neither GX_Item nor
                    ' GX_CostElement. The test below guards against that case.
                    curInnerItem = getInnerClassContainerByGX_Object(curCostElement, parListOfAllCostElemente, parINELENumberFormatStr, parINPosNumberFormatStr)

                    If Not curInnerItem Is Nothing Then
                        Dim addedClsCont As ClassContainer = New ClassContainer
                        addedClsCont.Item = curInnerItem
                        ' The container is added before its parts are built, so addedClsCont.Item
                        ' is already in the tree when parts are hung under it.
                        retClassElementKatalog.AddElementToKatalog(addedClsCont, parentItemInnerFreeParTOSave, Nothing)
                        Dim success As Boolean = buildSubElementsOfCostElement(retClassElementKatalog,
                                                                                curCostElement,
                                                                                addedClsCont.Item,
                                                                                parListOfAllCostElemente, parListOfBoQItem, parINELENumberFormatStr, parINPosNumberFormatStr)
                    End If
                Next
            End If

        Catch ex As Exception
            retClassElementKatalog = Nothing
        End Try
        Return retClassElementKatalog
    End Function

    ''' <summary>
    ''' Linear search for the first position whose att_ID equals parRefID exactly, with no trimming
    ''' and case-sensitive. It returns Nothing when nothing matches. The list must not be Nothing,
    ''' because For Each over Nothing throws.
    ''' </summary>
    Private Function getSub_GX_Item(ByRef parListOfBoQItem As List(Of GX_Item), parRefID As String) As GX_Item
        Dim retGX_Item As GX_Item = Nothing

        For Each actGX_Item As GX_Item In parListOfBoQItem
            If actGX_Item.att_ID = parRefID Then
                retGX_Item = actGX_Item
                Exit For
            End If
        Next

        Return retGX_Item
    End Function

    ''' <summary>
    ''' Linear search for the first cost element whose att_ID equals parRefID exactly.
    ''' buildSubElementsOfCostElement passes a reference that is already trimmed, while att_ID is
    ''' compared as stored. It returns Nothing when nothing matches.
    ''' </summary>
    Private Function getSub_GX_CostElement(ByRef parListOfAllElements As List(Of GX_CostElement), parRefID As String) As GX_CostElement
        Dim retGX_CostElement As GX_CostElement = Nothing

        For Each actGX_CostElement As GX_CostElement In parListOfAllElements
            If actGX_CostElement.att_ID = parRefID Then
                retGX_CostElement = actGX_CostElement
                Exit For
            End If
        Next

        Return retGX_CostElement
    End Function

    ''' <summary>
    ''' Converts one toolbox node into a catalogue item. A GX_Item becomes a ClassInnerPosition, a
    ''' GX_CostElement becomes a ClassInnerElement, and any other node gives Nothing. The full cost
    ''' element list is passed because classifying an element may require looking up the elements it
    ''' refers to.
    ''' </summary>
    Private Function getInnerClassContainerByGX_Object(parG_Objekt As G_Object, ByRef parListOFAllCostElements As List(Of GX_CostElement),
                                                       parELENumberFormatStr As String,
                                                       parPosNumberFormatStr As String) As ClassInnerItem
        Dim retClassInnerItem As ClassInnerItem = Nothing
        Dim item_PosItem_GX As GX_Item = Nothing
        Dim item_CostElement_GX As GX_CostElement = Nothing

        If TypeOf parG_Objekt Is GX_Item Then
            item_PosItem_GX = CType(parG_Objekt, GX_Item)
            Dim curClassInnerPosition As ClassInnerPosition = New ClassInnerPosition
            ' A position number combines the catalogue code assigned under "SLB" with att_RNoPart;
            ' see getPositionsNumber.
            curClassInnerPosition.Nummer = getPositionsNumber(item_PosItem_GX, parPosNumberFormatStr)

            Dim sShortText As String = ""
            Dim sRTFText As String = ""

            ' The outline text becomes the short text, and the complete RTF becomes the long text
            ' after the two rewrites below.
            sShortText = item_PosItem_GX.Description.gTextOutlineText
            sRTFText = item_PosItem_GX.Description.gRtfCompleteText
            curClassInnerPosition.Kurztext = sShortText
            ' Order matters here. Runs of two or more dots first become Chr(157), and
            ' bRTFTextWithFieldsOk2 then turns each Chr(157) into a field group. Dot runs in the
            ' long text therefore end up as fields.
            ReplaceDots(sRTFText)
            Dim bErrInField As Boolean = False
            Dim errCode As Integer = 0
            Dim isLeer As Boolean = False
            Dim bChangeFieldColor As Boolean = False
            If IsDesignNET() Then
                InStr(sRTFText, Chr(157))
            End If
            bRTFTextWithFieldsOk2(sRTFText, bErrInField, errCode, isLeer, bChangeFieldColor)
            curClassInnerPosition.Langtext = sRTFText

            ' Factor 1, an empty status and price column 0 are fixed values. The four prices are
            ' copied from the item's unit price values.
            curClassInnerPosition.Faktor = 1.0
            curClassInnerPosition.PosStatus = ""
            curClassInnerPosition.Preis = item_PosItem_GX.UP
            curClassInnerPosition.Preisspalte = 0
            curClassInnerPosition.VonPreis = item_PosItem_GX.UPFrom
            curClassInnerPosition.MittelPreis = item_PosItem_GX.UPAvg
            curClassInnerPosition.BisPreis = item_PosItem_GX.UPTo

            curClassInnerPosition.Typ = ClassElementTyp.Position

            ' Both cost group codes come from catalogue assignments with the literal catalogue
            ' IDs. A missing assignment gives an empty string.
            curClassInnerPosition.KG276 = getCtlgAssign(item_PosItem_GX, "SDIN276-08")
            curClassInnerPosition.KG276_2018 = getCtlgAssign(item_PosItem_GX, "SDIN276-18")

            curClassInnerPosition.Einheit = item_PosItem_GX.QU

            curClassInnerPosition.StammId = ""
            ' Positions fill StammLB from the same "SLB" assignment that is used in their number.
            ' The other master-data fields stay empty.
            curClassInnerPosition.StammLB = getCtlgAssign(item_PosItem_GX, "SLB")

            curClassInnerPosition.StammTextQuelle = ""
            curClassInnerPosition.StammSelektionsNr = ""
            curClassInnerPosition.StammKey = ""
            curClassInnerPosition.ZeitWert = 0

            ' The document's att_ID becomes the GUID. This is the same key that the root search
            ' and the reference lookups compare against.
            curClassInnerPosition.GUID = item_PosItem_GX.att_ID

            retClassInnerItem = curClassInnerPosition

        ElseIf TypeOf parG_Objekt Is GX_CostElement Then
            item_CostElement_GX = CType(parG_Objekt, GX_CostElement)

            Dim currClassInnerElement As ClassInnerElement = New ClassInnerElement
            ' The element number is built from the EC format pattern and from the category chain
            ' above the element; see getElementNumber.
            currClassInnerElement.Nummer = getElementNumber(item_CostElement_GX, parELENumberFormatStr)

            Dim shortText As String = ""
            Dim komplexText As String = ""
            Dim hinweisText As String = ""

            shortText = item_CostElement_GX.Description.gTextOutlineText
            If IsDesignNET() Then
                If shortText.Contains("GR Frostschürze") Then
                    Debugger.Break()
                End If
            End If
            ' Remark is optional in the document. Without it, the note text stays empty.
            komplexText = item_CostElement_GX.Description.gRtfCompleteText
            If Not item_CostElement_GX.Remark Is Nothing Then
                hinweisText = item_CostElement_GX.Remark.gRtf
            End If
            currClassInnerElement.Kurztext = shortText
            currClassInnerElement.KomplexBeschreibung = komplexText
            currClassInnerElement.Hinweistext = hinweisText
            currClassInnerElement.Faktor = 1.0
            currClassInnerElement.PosStatus = ""
            currClassInnerElement.Preis = item_CostElement_GX.UP
            currClassInnerElement.Preisspalte = 0
            currClassInnerElement.VonPreis = item_CostElement_GX.UPFrom
            currClassInnerElement.MittelPreis = item_CostElement_GX.UPAvg
            currClassInnerElement.BisPreis = item_CostElement_GX.UPTo
            ' Typ is first set to the generic element type and is then overwritten below by the
            ' derived sub-type string, so the item ends up carrying the sub-type.
            currClassInnerElement.Typ = ClassElementTyp.Element

            Dim Sub_ElementTyp As String = ""
            ' Classification walks the RefGroups and may look up referenced elements in the full
            ' list, which is why that list is passed through.
            Sub_ElementTyp = getCostElementSubTyp(item_CostElement_GX, parListOFAllCostElements)
            currClassInnerElement.Typ = Sub_ElementTyp

            currClassInnerElement.KG276 = getCtlgAssign(item_CostElement_GX, "SDIN276-08")
            currClassInnerElement.KG276_2018 = getCtlgAssign(item_CostElement_GX, "SDIN276-18")

            currClassInnerElement.Einheit = item_CostElement_GX.QU

            currClassInnerElement.StammId = ""
            currClassInnerElement.StammLB = ""
            currClassInnerElement.StammTextQuelle = ""
            currClassInnerElement.StammSelektionsNr = ""
            currClassInnerElement.StammKey = ""
            currClassInnerElement.ZeitWert = 0

            currClassInnerElement.GUID = item_CostElement_GX.att_ID

            retClassInnerItem = currClassInnerElement
        End If
        Return retClassInnerItem
    End Function

    ''' <summary>
    ''' Normalizes placeholder markers in an RTF text into fields. Several older marker forms are
    ''' first unified to "!&lt;&lt;Bobbel&gt;&gt;", and every marker is then replaced by a field
    ''' group around "[]". parRTFText is changed only when no marker remains afterwards. Returns
    ''' True only for RTF input that, after the rewrite, contains neither "!&lt;&lt;" nor
    ''' "{\field{". Empty or non-RTF text returns False.
    ''' </summary>
    Public Function bRTFTextWithFieldsOk2(ByRef parRTFText As String, ByRef parHasChangedBobbel As Boolean, ByRef parErr As Integer, ByRef parIsLeer As Boolean, parChangeFieldColor As Boolean) As Boolean
        ' funcErr is Static, so an error recorded in one call persists into later calls. While it
        ' is set, every later call that finds a marker stops early and reports that error in
        ' parErr, returning False.
        Static funcErr As Integer
        Dim retHasBobbels As Boolean = False
        Dim i As Integer
        Dim rText As String = ""
        Dim isRTFText As Boolean = False

        ' When IsDesignNET() is False, runtime errors do not raise. Execution continues, and the
        ' Err number is copied into parErr at the end.
        If Not IsDesignNET() Then
            On Error Resume Next
        End If

        ' wenn nicht bpNull, dann 0 setzen
        parErr = 0
        ' wenn nicht bpNull, dann False setzen
        parHasChangedBobbel = False
        ' = True setzen
        parIsLeer = True

        ' parRTFText hat als Eingabeparameter ( ByRef ) bereits den Inhalt der GS
        rText = parRTFText

        ' Empty text keeps parIsLeer True and returns False without touching parRTFText.
        If rText.Length > 0 Then
            parIsLeer = False

            ' Only text that starts with "{\" is treated as RTF. Any other text is left untouched,
            ' and the function returns False.
            If rText.Substring(0, 2) = "{\" Then

                isRTFText = True

                ' The bracketed phrase is turned into a marker only when the text has no \paperw
                ' control word. This also covers the phrase when a line break splits it.
                If InStr(1, rText, "\paperw") = 0 Then
                    rText = rText.Replace("(EIGENE ANGABEN)", "!<<Bobbel>>")
                    rText = rText.Replace("(EIGENE " & vbCrLf & "ANGABEN)", vbCrLf & "!<<Bobbel>>")
                End If

                ' Chr(157), which ReplaceDots writes, is treated as a marker, and so is Chr(143)
                ' below.
                If InStr(rText, Chr(157)) > 0 Then
                    If funcErr <> 0 Then
                        ' Fehler aus aufrufender Proc. hochreichen
                        parErr = funcErr
                        Exit Function
                    End If
                    rText = rText.Replace(Chr(157), "!<<Bobbel>>")
                End If

                If InStr(rText, Chr(143)) > 0 Then
                    If funcErr <> 0 Then
                        ' Fehler aus aufrufender Proc. hochreichen
                        parErr = funcErr
                        Exit Function
                    End If
                    rText = rText.Replace(Chr(143), "!<<Bobbel>>")
                End If

                ' tritt in alten DBs auf, daher hier abfangen
                If InStr(rText, "[]") > 0 Then
                    ' "[]" is converted only in text without txfieldstart. The field groups
                    ' produced below contain "[]" themselves, so they would otherwise be matched
                    ' again.
                    If Not InStr(rText, "txfieldstart") > 0 Then
                        rText = rText.Replace("[]", "!<<Bobbel>>")
                    End If
                End If

                If InStr(rText, "!<<Bobbel>>") > 0 Then
                    If funcErr <> 0 Then
                        ' Fehler aus aufrufender Proc. hochreichen
                        parErr = funcErr
                        Exit Function
                    End If

                    ' A Chr(194) directly before a marker and single quotes around it are removed,
                    ' so that only the marker itself is replaced by the field.
                    rText = rText.Replace(Chr(194) & "!<<Bobbel>>", "!<<Bobbel>>")
                    rText = rText.Replace("'!<<Bobbel>>'", "!<<Bobbel>>")
                    parHasChangedBobbel = True

                    ' The pattern is a regular expression whose characters "!", "<" and ">" are
                    ' literal, so it matches the marker text exactly. A single Replace call swaps
                    ' every match for one field group.
                    Dim sSK As String = "(!<<Bobbel>>)"
                    Dim sRe As String = "{\*\txfieldstart\txfieldtype0\txfieldflags128\txfielddata 000007d1}" _
                            & "\cb3\chshdng0\chcfpat0\chcbpat3 []" _
                            & "{\*\txfieldend}"

                    Dim objRegEx As Regex = New Regex(sSK)
                    Dim rTextNeu As String = objRegEx.Replace(rText, sRe)
                    ' Under On Error Resume Next a failing Replace does not throw, so the Err
                    ' number is checked instead. An empty result also counts as failure, with code
                    ' -999. The error is stored in funcErr, and parRTFText keeps its input.
                    parErr = Err().Number
                    If Not parErr = 0 OrElse rTextNeu = "" Then
                        If parErr = 0 Then
                            parErr = -999
                        End If
                        ' Fehler aus aufrufender Proc. hochreichen
                        funcErr = parErr
                    Else
                        ' Repeats the replacement while a marker is still found, with a limit of
                        ' 80 passes.
                        Do While InStr(rTextNeu, "!<<Bobbel>>") > 0
                            rTextNeu = objRegEx.Replace(rTextNeu, sRe)
                            i = i + 1
                            If i >= 80 Then
                                Exit Do
                            End If
                        Loop

                        ' The rewritten text is handed back only if no "Bobbel" remains anywhere
                        ' in it.
                        If InStr(rTextNeu, "Bobbel") = 0 Then
                            parRTFText = rTextNeu
                            retHasBobbels = isRTFText
                        Else
                            If bIstEntwicklungNET() Then
                                rTextNeu = rText
                                Regex.Replace(rTextNeu, "!<<Bobbel>>", "{\*\txfieldstart\txfieldtype0\txfieldflags128\txfielddata 000007d1}" _
                                              & "\plain$2\cb3\chshdng0\chcfpat0\chcbpat3 []" _
                                              & "{\*\txfieldend}")
                                retHasBobbels = isRTFText
                                parRTFText = rTextNeu
                            End If
                        End If
                    End If
                Else
                    ' RTF without any marker counts as having valid fields and keeps its text.
                    retHasBobbels = isRTFText
                End If
                ' Sagt aus, ob rText '!<<' bzw. {\field{ enthält
                If InStr(parRTFText, "!<<") > 0 OrElse InStr(parRTFText, "{\field{") > 0 Then
                    ' The final test runs on parRTFText, which may already be the rewritten text.
                    ' A leftover "!<<" or a "{\field{" group turns the result to False.
                    retHasBobbels = False
                End If
            End If
        End If

        ' parErr is set from the current Err number again. A -999 set above therefore becomes 0
        ' when no runtime error occurred, while funcErr still keeps -999.
        parErr = Err().Number
        bRTFTextWithFieldsOk2 = retHasBobbels
    End Function

    ''' <summary>
    ''' Replaces every run of two or more dots with a single Chr(157), repeating until no ".." is
    ''' left; single dots stay as they are. For example, "a....b" becomes "a" &amp; Chr(157) &amp;
    ''' "b".
    ''' </summary>
    Private Sub ReplaceDots(ByRef parLangtext As String)
        Do While True
            Dim iPos As Long

            iPos = InStr(parLangtext, "..")
            If iPos > 0 Then
                Dim j As Long
                Dim i As Long
                j = iPos
                ' i stops at the first character after the dot run. When the run ends the text, i
                ' is Length + 1, and Mid then returns an empty tail.
                For i = j To parLangtext.Length
                    If Mid(parLangtext, CInt(i), 1) <> "." Then Exit For
                Next
                ' The iPos - 1 characters before the run are kept through ModBpIniNET.Left. The
                ' next pass searches again from the start of the shortened text.
                parLangtext = ModBpIniNET.Left(parLangtext, CInt(iPos - 1)) & Chr(157).ToString & Mid(parLangtext, CInt(i))
            Else
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Derives the element kind in a fixed order: FEINELEMENT first, then GROBELEMENT, then
    ''' MAKROELEMENT, with ClassElementSubTyp.GebauedeElement as the default. Each higher test
    ''' re-runs the lower tests, so the cost grows with the depth of the referenced elements. An
    ''' exception keeps whatever value was reached before it.
    ''' </summary>
    Private Function getCostElementSubTyp(parGX_CostElement As GX_CostElement, ByRef parListOFAllCostElements As List(Of GX_CostElement)) As String
        Dim retCostElementSubTyp As String = ClassElementSubTyp.GebauedeElement
        Try
            If isFeinelement(parGX_CostElement) Then
                retCostElementSubTyp = ClassElementSubTyp.FeinElement
            ElseIf isGrobelement(parGX_CostElement, parListOFAllCostElements) Then
                retCostElementSubTyp = ClassElementSubTyp.GrobElement
            ElseIf isMakroelement(parGX_CostElement, parListOFAllCostElements) Then
                retCostElementSubTyp = ClassElementSubTyp.MakroElement
            End If
        Catch ex As Exception
            If IsDesignNET() Then
                MsgBox("Kostenplanung -> modElekatNETElemente -> getCostElementSubTyp EXCEPTION occured" & ex.Message)
            End If
        End Try
        Return retCostElementSubTyp
    End Function

    ''' <summary>
    ''' An element is FEINELEMENT when none of its RefGroups holds a GX_CostElementRef or a nested
    ''' GX_CostElement. Positions inside a RefGroup do not count, and an element without RefGroups
    ''' is FEINELEMENT.
    ''' </summary>
    Private Function isFeinelement(parGX_CostElement As GX_CostElement) As Boolean
        Dim retIsFEINELEMENT As Boolean = True
        Dim refGroup_GX As GX_RefGroup = Nothing

        For Each curCostElementChildNode As G_Object In CType(parGX_CostElement, G_Object).Nodes
            If TypeOf curCostElementChildNode Is GX_RefGroup Then
                refGroup_GX = CType(curCostElementChildNode, GX_RefGroup)

                For Each curRefGrpChildNode As G_Object In CType(refGroup_GX, G_Object).Nodes
                    'Ist KEIN FEINELEMENT, wenn die RefGroup auf andere Kostenelemente verweist oder solche direkt enthält
                    If TypeOf curRefGrpChildNode Is GX_CostElementRef OrElse TypeOf curRefGrpChildNode Is GX_CostElement Then
                        retIsFEINELEMENT = False
                        Exit For
                    End If
                Next

                ' The outer loop ends as soon as one RefGroup disqualifies the element.
                If retIsFEINELEMENT = False Then
                    Exit For
                End If
            End If
        Next
        Return retIsFEINELEMENT
    End Function

    ''' <summary>
    ''' GROBELEMENT means the element is not FEINELEMENT and every cost element it refers to or
    ''' nests is FEINELEMENT. For example, if A refers to B and C and neither refers to another cost
    ''' element, A is GROBELEMENT; if C refers to D, A is not.
    ''' </summary>
    Private Function isGrobelement(parGX_CostElement As GX_CostElement, ByRef parListOFAllCostElements As List(Of GX_CostElement)) As Boolean
        Dim retIsGROBELEMENT As Boolean = True
        Dim refGroup_GX As GX_RefGroup = Nothing
        Dim retResult As Boolean = False

        If isFeinelement(parGX_CostElement) Then
            retResult = False
        Else
            For Each curCostElementChildNode As G_Object In CType(parGX_CostElement, G_Object).Nodes
                If TypeOf curCostElementChildNode Is GX_RefGroup Then
                    refGroup_GX = CType(curCostElementChildNode, GX_RefGroup)
                    Dim costelement_GX As GX_CostElement = Nothing
                    For Each curChild As G_Object In CType(refGroup_GX, G_Object).Nodes
                        If TypeOf curChild Is GX_CostElementRef Then
                            'curChild als GX_CostElementRef casten
                            Dim curCostElementREF As String = CType(curChild, GX_CostElementRef).att_IDRef

                            costelement_GX = Nothing
                            ' The reference is resolved by comparing each att_ID exactly with the
                            ' untrimmed att_IDRef. A reference that matches nothing is never
                            ' tested and does not disqualify the element.
                            For Each curheadCostElement As GX_CostElement In parListOFAllCostElements
                                If curheadCostElement.att_ID = curCostElementREF Then
                                    costelement_GX = curheadCostElement
                                End If

                                If Not costelement_GX Is Nothing Then
                                    If isFeinelement(costelement_GX) = False Then
                                        retIsGROBELEMENT = False
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        ' Cost elements nested directly in the RefGroup are held to the same
                        ' FEINELEMENT test as referenced ones.
                        If TypeOf curChild Is GX_CostElement Then
                            costelement_GX = Nothing
                            costelement_GX = CType(curChild, GX_CostElement)
                            If Not isFeinelement(costelement_GX) Then
                                retIsGROBELEMENT = False
                                Exit For
                            End If
                        End If

                        If retIsGROBELEMENT = False Then
                            Exit For
                        End If
                    Next

                    If retIsGROBELEMENT = False Then
                        Exit For
                    End If
                End If
            Next
            retResult = retIsGROBELEMENT
        End If
        Return retResult
    End Function

    ''' <summary>
    ''' MAKROELEMENT means the element is neither FEINELEMENT nor GROBELEMENT, every referenced
    ''' element is FEINELEMENT or GROBELEMENT, and every directly nested element is FEINELEMENT. An
    ''' element that refers to a MAKROELEMENT therefore keeps the default building kind.
    ''' </summary>
    Private Function isMakroelement(parGX_CostElement As GX_CostElement, ByRef parListOFAllCostElements As List(Of GX_CostElement)) As Boolean
        Dim retIsMakroElement As Boolean = True
        Dim refGroup_GX As GX_RefGroup = Nothing
        Dim retResult As Boolean = False

        If isFeinelement(parGX_CostElement) = True Then
            retResult = False
        ElseIf isGrobelement(parGX_CostElement, parListOFAllCostElements) = True Then
            retResult = False
        Else
            For Each curCostElementChildNode As G_Object In CType(parGX_CostElement, G_Object).Nodes
                If TypeOf curCostElementChildNode Is GX_RefGroup Then
                    refGroup_GX = CType(curCostElementChildNode, GX_RefGroup)
                    Dim costelement_GX As GX_CostElement = Nothing
                    For Each curChild As G_Object In CType(refGroup_GX, G_Object).Nodes
                        If TypeOf curChild Is GX_CostElementRef Then
                            'curChild als GX_CostElementRef casten
                            Dim curCostElementREF As String = CType(curChild, GX_CostElementRef).att_IDRef

                            costelement_GX = Nothing
                            For Each curheadCostElement As GX_CostElement In parListOFAllCostElements
                                If curheadCostElement.att_ID = curCostElementREF Then
                                    costelement_GX = curheadCostElement
                                End If

                                If Not costelement_GX Is Nothing Then
                                    ' A referenced part may sit one or two levels lower, so a
                                    ' MAKROELEMENT can refer to a mix of FEINELEMENT and
                                    ' GROBELEMENT parts. Unresolved references are skipped, as in
                                    ' isGrobelement.
                                    If isFeinelement(costelement_GX) = False AndAlso isGrobelement(costelement_GX, parListOFAllCostElements) = False Then
                                        retIsMakroElement = False
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

                        If TypeOf curChild Is GX_CostElement Then
                            costelement_GX = Nothing
                            costelement_GX = CType(curChild, GX_CostElement)
                            ' Nested parts follow the stricter rule: a nested GROBELEMENT already
                            ' disqualifies the element.
                            If isFeinelement(costelement_GX) = False Then
                                retIsMakroElement = False
                                Exit For
                            End If
                        End If

                        If retIsMakroElement = False Then
                            Exit For
                        End If
                    Next

                    If retIsMakroElement = False Then
                        Exit For
                    End If
                End If
            Next
            retResult = retIsMakroElement
        End If
        Return retResult
    End Function

    ''' <summary>
    ''' Returns the CtlgCode of the first GX_CtlgAssign child whose CtlgID equals the given ID
    ''' exactly. It returns an empty string when the ID is blank, the node has no children or no
    ''' assignment matches. It serves cost elements and items alike.
    ''' </summary>
    Private Function getCtlgAssign(parGX_CostElementOrItem As G_Object, parWhatKatalog As String) As String
        Dim retKG276 As String = ""
        If parWhatKatalog.Trim = "" Then
            Return retKG276
        End If
        If Not parGX_CostElementOrItem.Nodes Is Nothing Then
            For Each curChild As G_Object In parGX_CostElementOrItem.Nodes
                If TypeOf curChild Is GX_CtlgAssign Then
                    Dim curGX_CtlgAssign As GX_CtlgAssign = DirectCast(curChild, GX_CtlgAssign)
                    If curGX_CtlgAssign.CtlgID = parWhatKatalog Then
                        retKG276 = curGX_CtlgAssign.CtlgCode
                        Exit For
                    End If
                End If
            Next
        End If
        Return retKG276
    End Function

    Private Function getELEMENTSubType(parGX_CostElement As GX_CostElement) As String
        Return "FEINELEMENT"
    End Function

    ''' <summary>
    ''' Dispatches the children of an elemental-costing node. A BoQ fills price components,
    ''' breakdown, catalogues and positions; an EC info fills the EC breakdown and catalogues; an EC
    ''' body fills the cost elements. retOK holds the result of the last dispatched child, and any
    ''' exception sets it to False.
    ''' </summary>
    Private Function processElementCosting(parGX_ElementCosting As GX_ElementalCosting,
                                           ByRef parBoQInfoNumberOfUnitPriceComplements As Integer,
                                           ByRef parListBoQInfoPreisanteile As List(Of GX_LblUpComp),
                                           ByRef parListBoQInfoGliederung As List(Of GX_BoQBkdn),
                                           ByRef parListBoQInfoKataloge As List(Of GX_Ctlg),
                                           ByRef parListBoQPositionen As List(Of GX_Item),
                                           ByRef parListECInfoOutline As List(Of GX_ECBkdn),
                                           ByRef parListECInfoKataloge As List(Of GX_Ctlg),
                                           ByRef parListBoQKostenelemente As List(Of GX_CostElement)) As Boolean
        Dim retOK As Boolean = True
        Try
            Dim LNodes As List(Of G_Object) = Nothing
            LNodes = CType(parGX_ElementCosting, G_Object).Nodes

            For Each curBoQInfoChildNode As G_Object In LNodes
                If TypeOf curBoQInfoChildNode Is GX_BoQ Then
                    retOK = processBoQ(CType(curBoQInfoChildNode, GX_BoQ), parBoQInfoNumberOfUnitPriceComplements, parListBoQInfoPreisanteile, parListBoQInfoGliederung,
                                              parListBoQInfoKataloge, parListBoQPositionen)
                ElseIf TypeOf curBoQInfoChildNode Is GX_ECInfo Then
                    retOK = processECInfo(CType(curBoQInfoChildNode, GX_ECInfo), parListECInfoOutline, parListECInfoKataloge)
                ElseIf TypeOf curBoQInfoChildNode Is GX_ECBody Then
                    retOK = processECBody(CType(curBoQInfoChildNode, GX_ECBody), parListBoQKostenelemente)
                End If
            Next

        Catch ex As Exception
            retOK = False
        End Try

        Return retOK
    End Function

    ''' <summary>
    ''' Adds the direct GX_Item children of an item list to the position list, creating the list on
    ''' first use. Other child kinds are not visited.
    ''' </summary>
    Private Function processItemlist(parGX_Itemlist As GX_Itemlist,
                                     ByRef parListBoQPositionen As List(Of GX_Item)) As Boolean
        Dim retOK As Boolean = True
        Try
            If Not parGX_Itemlist Is Nothing Then
                If CType(parGX_Itemlist, G_Object).gNodeCount > 0 Then
                    ' Children are read by index through gNode, and Nothing entries are skipped.
                    For curNodeI As Integer = 0 To CType(parGX_Itemlist, G_Object).gNodeCount - 1
                        Dim curG_Object As G_Object = Nothing
                        curG_Object = CType(parGX_Itemlist, G_Object).gNode(curNodeI)
                        If Not curG_Object Is Nothing Then
                            If TypeOf curG_Object Is GX_Item Then
                                If parListBoQPositionen Is Nothing Then
                                    parListBoQPositionen = New List(Of GX_Item)
                                End If
                                Dim currPos As GX_Item = CType(curG_Object, GX_Item)
                                parListBoQPositionen.Add(currPos)
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            retOK = False
        End Try
        Return retOK
    End Function


    ''' <summary>
    ''' Collects the EC breakdown levels and catalogues in document order.
    ''' getELENumberFormatByGAEB_ECInfo turns the level order into the number pattern, so the list
    ''' must stay in this order.
    ''' </summary>
    Private Function processECInfo(parGX_ECInfo As GX_ECInfo,
                                 ByRef parListECInfoOutline As List(Of GX_ECBkdn),
                                 ByRef parListECInfoKataloge As List(Of GX_Ctlg)) As Boolean
        Dim retOK As Boolean = True
        Try
            If Not parGX_ECInfo Is Nothing Then
                Dim LCHILDOBJEKTS As List(Of G_Object) = Nothing
                LCHILDOBJEKTS = CType(parGX_ECInfo, G_Object).Nodes
                For Each curBoQInfoKind As G_Object In LCHILDOBJEKTS
                    If TypeOf curBoQInfoKind Is GX_ECBkdn Then
                        Dim gAEBXML_ECBkdn As GX_ECBkdn = CType(curBoQInfoKind, GX_ECBkdn)
                        If parListECInfoOutline Is Nothing Then
                            parListECInfoOutline = New List(Of GX_ECBkdn)
                        End If
                        parListECInfoOutline.Add(gAEBXML_ECBkdn)
                    ElseIf TypeOf curBoQInfoKind Is GX_Ctlg Then
                        Dim gAEBXML_ECCtlg As GX_Ctlg = CType(curBoQInfoKind, GX_Ctlg)
                        If parListECInfoKataloge Is Nothing Then
                            parListECInfoKataloge = New List(Of GX_Ctlg)
                        End If
                        parListECInfoKataloge.Add(gAEBXML_ECCtlg)
                    End If
                Next
            End If
        Catch ex As Exception
            retOK = False
        End Try
        Return retOK
    End Function

    ''' <summary>
    ''' Collects cost elements from an EC body and, through each category's own body, from all
    ''' nested categories, depth first in document order. The nested call shares the same ByRef
    ''' list, so elements from every level end up in one flat list.
    ''' </summary>
    Private Function processECBody(parGX_ECBody As GX_ECBody,
                                   ByRef parListBoQKostenelemente As List(Of GX_CostElement)) As Boolean
        Dim retOK As Boolean = True

        Try
            If Not parGX_ECBody Is Nothing Then
                If CType(parGX_ECBody, G_Object).gNodeCount > 0 Then
                    Dim LCHILDOBJEKTS As List(Of G_Object) = Nothing
                    LCHILDOBJEKTS = CType(parGX_ECBody, G_Object).Nodes

                    For Each curBoQInfoKind As G_Object In LCHILDOBJEKTS
                        If TypeOf curBoQInfoKind Is GX_CostElement Then
                            Dim gAEBXML_ECCostElement As GX_CostElement = Nothing
                            gAEBXML_ECCostElement = CType(curBoQInfoKind, GX_CostElement)
                            If parListBoQKostenelemente Is Nothing Then
                                parListBoQKostenelemente = New List(Of GX_CostElement)
                            End If
                            parListBoQKostenelemente.Add(gAEBXML_ECCostElement)
                        End If

                        If TypeOf curBoQInfoKind Is GX_ECCtgy Then
                            Dim gAEBXML_ECCtgy As GX_ECCtgy = Nothing
                            gAEBXML_ECCtgy = CType(curBoQInfoKind, GX_ECCtgy)
                            If Not gAEBXML_ECCtgy.ECBody Is Nothing Then
                                processECBody(gAEBXML_ECCtgy.ECBody, parListBoQKostenelemente)
                            End If
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            retOK = False
        End Try
        Return retOK
    End Function

    ''' <summary>
    ''' Builds the element number. It starts as "posnonum" or the element's own att_ElePart. When
    ''' the format pattern is valid, that value is replaced by the parts of the element and its
    ''' ancestors, each cut to its level's length and joined from top to bottom. For example,
    ''' pattern "1.2.3", element part "0045", category "07" and top category "1" give "045", "07"
    ''' and "1", and the number "107045".
    ''' </summary>
    Private Function getElementNumber(parGX_CostElement As GX_CostElement, parINFormatStr As String) As String
        Dim retElementNumber As String = "posnonum"
        '1. Überprüfung, ob gAEB XML x50 ELEMENTNR aufweißt:
        If Not parGX_CostElement.att_ElePart Is Nothing AndAlso Not parGX_CostElement.att_ElePart.Trim = "" Then
            retElementNumber = parGX_CostElement.att_ElePart
        End If
        If Not parINFormatStr Is Nothing AndAlso parINFormatStr.Length > 0 Then
            'welcherPartNumberFormatentspricht

            Dim formatParts() As String = parINFormatStr.Split("."c)
            Dim numProzessCount As Integer = formatParts.GetLength(0)
            'Stellenanzahlen von der untersten Ebene zur obersten
            Dim formatPartsAsLength As New List(Of Integer)
            If formatParts.GetLength(0) > 0 Then
                ' The pattern is read from the last level to the first, because the walk below
                ' starts at the element and moves upward.
                For curAnz As Integer = formatParts.GetUpperBound(0) To formatParts.GetLowerBound(0) Step -1
                    If IsNumeric(formatParts(curAnz)) Then
                        Dim curLength As Integer = CInt(formatParts(curAnz))
                        If curLength > 0 Then
                            formatPartsAsLength.Add(curLength)
                        End If
                    End If
                Next
                ' The pattern is used only when every level has a positive numeric length. A
                ' single 0 level, as in "1.0.3", leaves the plain att_ElePart or "posnonum".
                If numProzessCount = formatPartsAsLength.Count Then
                    'Es hat funktioniert einheitliches ELENRFormat(PARTS) für ELENR
                    'jetzt zusammenbauen

                    Dim listOfCurrECCtgyPartNumbers As List(Of String) = New List(Of String)
                    Dim curElement As G_Object = parGX_CostElement
                    'vom Element aus immer bis zur obersten Ebene
                    For Each curECPartsCtgy As Integer In formatPartsAsLength
                        Dim curParent As G_Object = Nothing
                        Dim curPartNumberStr As String = ""
                        ' Each step returns the part of the nearest cost element or category at or
                        ' above curElement, together with the parent from which to continue.
                        curPartNumberStr = sammelPartNumbersRekursiv(curElement, curECPartsCtgy, curParent)
                        listOfCurrECCtgyPartNumbers.Add(curPartNumberStr)
                        curElement = curParent
                        'Jetzt wenn nothing abbrechen der Baumelement
                        If curElement Is Nothing Then
                            Exit For
                        End If
                    Next
                    Dim buildELEcostelementNumber As String = ""
                    For Each curECPartStr As String In listOfCurrECCtgyPartNumbers
                        ' Prepending puts the topmost part first, because the list was filled from
                        ' the element upward.
                        buildELEcostelementNumber = curECPartStr & buildELEcostelementNumber
                    Next
                    ' When the tree ends before all levels are used, only the parts found are
                    ' joined. A result made only of empty parts keeps the earlier value.
                    If buildELEcostelementNumber.Length > 0 Then
                        If Not retElementNumber = buildELEcostelementNumber Then
                            retElementNumber = buildELEcostelementNumber
                        End If
                    End If
                End If
            End If
        End If
        Return retElementNumber
    End Function

    ''' <summary>
    ''' Returns the att_ElePart of the first GX_CostElement or GX_ECCtgy found at or above
    ''' parINGX_Obj, cut to its last parINPartNoPositionAnz characters; "0045" with length 3 gives
    ''' "045". Other node kinds are skipped by moving to their parent. The out parameter receives
    ''' the parent of the node that supplied the part. At the top, "" is returned and the out
    ''' parameter keeps the caller's value.
    ''' </summary>
    Private Function sammelPartNumbersRekursiv(parINGX_Obj As G_Object, parINPartNoPositionAnz As Integer, ByRef parOutNextParent_GX_Obj As G_Object) As String
        Dim retPartNumber As String = ""
        'Rekursiv abbrechen
        If parINGX_Obj Is Nothing Then
            Return retPartNumber
        End If
        If TypeOf parINGX_Obj Is GX_CostElement Then
            ' A Nothing att_ElePart becomes an empty part, and a part no longer than the level
            ' length is used unchanged.
            Dim currElemPart As String = If(CType(parINGX_Obj, GX_CostElement).att_ElePart, "")
            If currElemPart.Length > parINPartNoPositionAnz Then
                'nur die letzten Stellen verwenden
                currElemPart = currElemPart.Substring(currElemPart.Length - parINPartNoPositionAnz)
            End If
            retPartNumber = currElemPart
            parOutNextParent_GX_Obj = CType(parINGX_Obj, G_Object).gParentObject
        ElseIf TypeOf parINGX_Obj Is GX_ECCtgy Then
            Dim currECCtgyPart As String = If(CType(parINGX_Obj, GX_ECCtgy).att_ElePart, "")
            If currECCtgyPart.Length > parINPartNoPositionAnz Then
                'nur die letzten Stellen verwenden
                currECCtgyPart = currECCtgyPart.Substring(currECCtgyPart.Length - parINPartNoPositionAnz)
            End If
            retPartNumber = currECCtgyPart
            parOutNextParent_GX_Obj = CType(parINGX_Obj, G_Object).gParentObject
        Else
            retPartNumber = sammelPartNumbersRekursiv(CType(parINGX_Obj, G_Object).gParentObject, parINPartNoPositionAnz, parOutNextParent_GX_Obj)
        End If

        Return retPartNumber
    End Function

    ''' <summary>
    ''' Joins the catalogue code assigned under "SLB" with the item's att_RNoPart, so code "012" and
    ''' part "0030" give "0120030". A missing code or part simply adds nothing to the result.
    ''' </summary>
    Private Function getPositionsNumber(parGX_Item As GX_Item, parINFormatStr As String) As String
        'wie lautet der AUSSCHREIBUNGSPOSLB
        Dim retPosNumber As String = getCtlgAssign(parGX_Item, "SLB")
        'wie lautet die Positionsnummer ohne AUSSCHREIBUNGSPOSLB
        Dim posWithoutAusschereibungsPosLB As String = ""
        posWithoutAusschereibungsPosLB = parGX_Item.att_RNoPart
        Return retPosNumber & posWithoutAusschereibungsPosLB
    End Function

    ''' <summary>
    ''' Public entry point for conversion. It loads the XML, returns the producing program name from
    ''' GAEBInfo (empty when none is set) and hands the serialized catalogue out through parOutXML.
    ''' parOutXML is empty when loading or conversion yields nothing.
    ''' </summary>
    Public Function transForm_GAEBXML_2_SerializedClassElementKatalogXML(parInGAEBXML_X50 As String,
                                                 ByRef parOutXML As String) As String

        Dim retSerializedCLassElementKatalogXML As String = ""
        Dim strGaebxmlSource As String = ""
        Dim gxGaeb As GX_GAEB = Nothing

        '1. In GaebToolBoxV330.GX_GAEB
        gxGaeb = getGAEBXMLTOOLBOXfilledX50(parInGAEBXML_X50)
        If Not gxGaeb Is Nothing Then
            Dim gaebInfo As GX_GAEBInfo = Nothing
            gaebInfo = gxGaeb.GAEBInfo
            If Not gaebInfo Is Nothing Then
                If gaebInfo.ProgName_isEmpty = False Then
                    strGaebxmlSource = gaebInfo.ProgName
                End If
            End If
        End If
        '1. ENDE

        If Not gxGaeb Is Nothing Then
            '2. In ClassElementkatalogXML aus GaebToolBoxV330.GX_GAEB
            Try
                ' Finally disposes the toolbox object even when the conversion throws; the
                ' exception then still reaches the caller.
                retSerializedCLassElementKatalogXML = processGAEBObjektRoot(gxGaeb)
            Finally
                CType(gxGaeb, G_Object).Dispose()
                gxGaeb = Nothing
            End Try
        End If

        parOutXML = retSerializedCLassElementKatalogXML
        Return strGaebxmlSource
    End Function

    ''' <summary>
    ''' Imports a serialized catalogue into the current cost plan. Each top-level container goes
    ''' through elementToKPL. Afterwards, the row of the last inserted root element is found by its
    ''' key "D" &amp; ID, receives the quantity or factor and is recalculated. Returns the
    ''' collection of created root rows.
    ''' </summary>
    Public Function importEleKatNET_Elemente(parXML As String,
                                             parStrElementeQuelle As String,
                                             parKoBKBNetDetailParentID As Integer,
                                             parBKBNetDetailPositionedOn As cKoBKBNetDetail,
                                             parBKBNetAktuell As cKoBKBNet,
                                             parImportInSchaetzung As Boolean,
                                             parELEFaktorBzwMenge As Double) As Microsoft.VisualBasic.Collection

        Dim Ret As Integer = 0
        Dim collectionOfCreatedRootElemente As New Collection
        Dim curParentID As Integer = parKoBKBNetDetailParentID

        Dim cteEleKat As ClassElementKatalog = New ClassElementKatalog
        cteEleKat.DeserializeElementeFromXml(parXML)
        ' elementToKPL sets iIstZeileOffset to the ID of the last root row it created. In the
        ' estimate this ID becomes the insertion point for the next container, so successive roots
        ' land one after another.
        Dim iIstZeileOffset As Integer = 0
        If parImportInSchaetzung = True Then
            For Each curEle As ClassContainer In cteEleKat.Elemente

                Dim cBKBNetDetail As cKoBKBNetDetail = parBKBNetDetailPositionedOn

                ' From the second container on, the previous root row is the insertion point. If
                ' that row is not in the collection, the caller's position is used again.
                If iIstZeileOffset > 0 Then
                    Dim strKey As String = "D" & iIstZeileOffset.ToString
                    cBKBNetDetail = CType(parBKBNetAktuell.KoBKBNetDetailCol(strKey), cKoBKBNetDetail)
                    If cBKBNetDetail Is Nothing Then
                        cBKBNetDetail = parBKBNetDetailPositionedOn
                    End If
                End If

                Ret = Ret + elementToKPL(curEle, parStrElementeQuelle, curParentID,
                                        cBKBNetDetail, parBKBNetAktuell, iIstZeileOffset, parImportInSchaetzung, collectionOfCreatedRootElemente)
                Dim strKey2 As String = "D" & iIstZeileOffset.ToString
                Dim curBKBDetail_ELE As cKoBKBNetDetail = Nothing
                curBKBDetail_ELE = CType(parBKBNetAktuell.KoBKBNetDetailCol(strKey2), cKoBKBNetDetail)
                ' In the estimate a non-zero value is a quantity: Menge is set, and GPSchaetz =
                ' Menge × EP, so 2.5 × 40 gives 100. A value of 0 leaves the row as it was
                ' inserted.
                If Not parELEFaktorBzwMenge = 0 Then
                    curBKBDetail_ELE.Menge = CDbl(parELEFaktorBzwMenge)
                    If Not curBKBDetail_ELE.Menge = 0 AndAlso Not curBKBDetail_ELE.EP = 0 Then
                        curBKBDetail_ELE.GPSchaetz = CDec(curBKBDetail_ELE.Menge * CDbl(curBKBDetail_ELE.EP))
                    End If
                    curBKBDetail_ELE.Speichern()
                End If

                ' The element price of the row is recalculated before its estimated total.
                parBKBNetAktuell.NewCalcELE_EP(curBKBDetail_ELE)
                parBKBNetAktuell.NewCalc(curBKBDetail_ELE, "GPSCHAETZ", Nothing, False)
            Next
        Else
            For Each curEle As ClassContainer In cteEleKat.Elemente
                ' Outside the estimate no position is passed, so elementToKPL attaches each root
                ' to an existing element row according to its kind.
                Ret = Ret + elementToKPL(curEle, parStrElementeQuelle, curParentID, Nothing, parBKBNetAktuell, iIstZeileOffset, parImportInSchaetzung, collectionOfCreatedRootElemente)

                ' An ID of 0, which is set when a root element was rejected, skips the update.
                If iIstZeileOffset > 0 Then
                    Dim strKeyELEMENT As String = "D" & iIstZeileOffset.ToString
                    Dim curBKBDetail_ELE As cKoBKBNetDetail = Nothing
                    curBKBDetail_ELE = CType(parBKBNetAktuell.KoBKBNetDetailCol(strKeyELEMENT), cKoBKBNetDetail)
                    If Not parELEFaktorBzwMenge = 0 Then
                        ' Outside the estimate the value is the element factor, not a quantity.
                        curBKBDetail_ELE.ELEFaktor = CDbl(parELEFaktorBzwMenge)
                        curBKBDetail_ELE.Speichern()
                    End If
                    ' The row is replaced by what GetElementEingebunden returns, and both
                    ' recalculations then work on that row.
                    curBKBDetail_ELE = parBKBNetAktuell.GetElementEingebunden(curBKBDetail_ELE)
                    parBKBNetAktuell.NewCalcELE_EP(curBKBDetail_ELE)
                    parBKBNetAktuell.NewCalc(curBKBDetail_ELE, "GPSCHAETZ", Nothing, False)
                End If
            Next
        End If
        Return collectionOfCreatedRootElemente
    End Function

    ''' <summary>
    ''' Inserts one catalogue container and, recursively, all its children into the cost plan,
    ''' choosing the insert routine by kind: root element, root position (estimate only), element,
    ''' element heading or element position. Rows are placed between the IDs vorsorter and
    ''' bissorter, where 0 means no bound. The return value counts inserted root containers. A
    ''' rejected root returns 0 and skips its children.
    ''' </summary>
    Private Function elementToKPL(Element As ClassContainer, parStrElementeQuelle As String, parKoBKBNetDetailParentID As Integer, parBKBNetDetailPositionedOn As cKoBKBNetDetail,
                                  parBKBNetAktuell As cKoBKBNet, ByRef parOUTELEEingebundenID As Integer, parImportInSchaetzung As Boolean, parOUTCollectionOfCreatedRootElemente As Collection) As Integer

        Dim Ret As Integer = 0
        Dim curParentID As Integer = parKoBKBNetDetailParentID

        ' Pumps pending window messages once per container. This keeps the UI responsive during a
        ' long recursive import, but it also lets other event handlers run between inserts.
        Application.DoEvents()
        If IsDesignNET() Then
            If Element.Nummer = "????????" Then
                Debugger.Break()
            End If
            If Element.Nummer = "????????" Then
                Debugger.Break()
            End If
        End If

        Dim bKBNetDetail As cKoBKBNetDetail = Nothing
        Dim vorsorter As Integer = 0
        Dim bissorter As Integer = 0

        Dim strArt As String = ""
        Dim Nummer As String = ""
        Dim Kurztext As String = ""
        Dim KomplexText_RTF As Byte() = Nothing
        Dim Hinweistext_RTF As Byte() = Nothing
        Dim PreisHinweisText_RTF As Byte() = Nothing
        Dim Langtext_RTF As Byte() = Nothing
        Dim KG276 As String = ""
        Dim KG276_2018 As String = ""
        Dim StammLB As String = ""
        Dim EP As Decimal = 0
        Dim ELEFaktor As Double = 0
        Dim IsPOSITIONED As Boolean = False
        Dim pos_PosStatus As String = "" 'NEN, ANN, GNN
        Dim Einheit As String = ""
        Dim Zeitwert As Double = 0
        Dim colTextQuellen As New Collection

        ' Root elements get special placement. Other kinds are appended as the last child of
        ' curParentID.
        If isRootElement(Element) Then

            If parImportInSchaetzung = True Then
                'Das Element ist ein oberes Hauptelement, Import in die Schätzung
                Ret = 1 'damit InsertOK.
                vorsorter = 0
                bissorter = 0

                ' With the cursor on a heading, position or root element, the new row goes between
                ' that row and its next neighbour. With the cursor on the parent itself, it goes
                ' before the parent's first child. Otherwise both bounds stay 0.
                If Not parBKBNetDetailPositionedOn Is Nothing Then
                    If parBKBNetDetailPositionedOn.DetailIsUEBERSCHRIFT = True OrElse
                        parBKBNetDetailPositionedOn.DetailIsPOSITION = True OrElse
                        parBKBNetDetailPositionedOn.DetailIsROOTELEMENT = True Then
                        Dim curBKBDetailVor As cKoBKBNetDetail = parBKBNetDetailPositionedOn
                        Dim curBKBDetailBis As cKoBKBNetDetail = parBKBNetAktuell.GetNachbarNext(curBKBDetailVor)
                        If Not curBKBDetailVor Is Nothing Then
                            vorsorter = curBKBDetailVor.ID
                        End If
                        If Not curBKBDetailBis Is Nothing Then
                            bissorter = curBKBDetailBis.ID
                        End If
                    ElseIf parBKBNetDetailPositionedOn.ID = parKoBKBNetDetailParentID Then
                        'Schachtel ist noch leer
                        Dim curBKBDetailVor As cKoBKBNetDetail = Nothing
                        ' curBKBDetailVor stays Nothing here, so vorsorter remains 0 and only the
                        ' upper bound is set.
                        Dim curBKBDetailBis As cKoBKBNetDetail = parBKBNetAktuell.GetFirstChild(parBKBNetDetailPositionedOn)
                        If Not curBKBDetailVor Is Nothing Then
                            vorsorter = curBKBDetailVor.ID
                        End If
                        If Not curBKBDetailBis Is Nothing Then
                            bissorter = curBKBDetailBis.ID
                        End If
                    End If
                End If

                If Not Element.Typ Is Nothing Then
                    strArt = Element.Typ.ToString
                    ' Element kinds use "Ä" in the catalogue but "AE" in the comparisons below, so
                    ' "GEBÄUDEELEMENT" becomes "GEBAEUDEELEMENT".
                    strArt = strArt.Replace("Ä", "AE")
                End If
                If Not Element.Nummer Is Nothing Then
                    Nummer = Element.Nummer.ToString
                End If
                If Not Element.Kurztext Is Nothing Then
                    Kurztext = Element.Kurztext.ToString
                End If
                If Not Element.KomplexBeschreibung Is Nothing AndAlso Element.KomplexBeschreibung <> "" Then
                    ' Texts are converted to bytes with Encoding.Default. Nothing or empty texts
                    ' stay Nothing rather than becoming an empty array.
                    KomplexText_RTF = Encoding.Default.GetBytes(Element.KomplexBeschreibung)
                End If
                If Not Element.Hinweistext Is Nothing AndAlso Element.Hinweistext <> "" Then
                    Hinweistext_RTF = Encoding.Default.GetBytes(Element.Hinweistext)
                End If
                If Not Element.PreisHinweis Is Nothing AndAlso Element.PreisHinweis <> "" Then
                    PreisHinweisText_RTF = Encoding.Default.GetBytes(Element.PreisHinweis)
                End If
                If Not Element.KG276 Is Nothing Then
                    KG276 = Element.KG276.Trim
                End If
                If Not Element.KG276_2018 Is Nothing Then
                    KG276_2018 = Element.KG276_2018.Trim
                End If
                ' A root in the estimate is positioned with factor 1, whereas a root attached to
                ' an element row below gets factor 0 and is not positioned.
                EP = CDec(Element.Preis)
                ELEFaktor = 1
                IsPOSITIONED = True

                If Not Element.PosStatus Is Nothing Then
                    If Element.PosStatus.Trim <> "" Then
                        Dim str As String = Element.PosStatus.Trim.ToUpper
                        ' The status maps to one of three codes, NEN, ANN or GNN. Any other value
                        ' leaves the status empty.
                        Select Case str
                            Case ClassPosstatus.Eventualposition
                                pos_PosStatus = "NEN"
                            Case ClassPosstatus.Alternativposition
                                pos_PosStatus = "ANN"
                            Case ClassPosstatus.Grundposition
                                pos_PosStatus = "GNN"
                        End Select
                    End If
                End If

                If Not Element.Einheit Is Nothing Then
                    Einheit = Element.Einheit
                End If
                Zeitwert = 0
                colTextQuellen.Clear()

                Dim strSoucreElemnetsText As String = ""
                ' The source tag selects the text source. One tag links the container's GUID and
                ' the other its InnerGUID, each together with the number. Any other tag adds no
                ' source and passes an empty tag.
                If parStrElementeQuelle = "ELEKAT" Then
                    If Not CType(Element, ClassContainerBasis).GUID Is Nothing AndAlso CType(Element, ClassContainerBasis).GUID.Trim <> "" Then
                        Dim TextQuelle As cTextQuelleElKatNeu = New cTextQuelleElKatNeu(CType(Element, ClassContainerBasis).GUID.Trim, Nummer)
                        colTextQuellen.Add(TextQuelle)
                    End If
                    strSoucreElemnetsText = "ELEKAT"
                ElseIf parStrElementeQuelle = "SIRADOSLIVE" Then
                    If Not CType(Element, ClassContainerBasis).InnerGUID Is Nothing AndAlso CType(Element, ClassContainerBasis).InnerGUID.Trim <> "" Then
                        Dim TextQuelle As cTextQuelleElSirADosLIVE = New cTextQuelleElSirADosLIVE(CType(Element, ClassContainerBasis).InnerGUID.Trim, Nummer)
                        colTextQuellen.Add(TextQuelle)
                    End If
                    strSoucreElemnetsText = "SIRADOSLIVE"
                End If

                Dim preis_Faktor As Double = 1

                Dim curELENRTyp As String = ""
                bKBNetDetail = parBKBNetAktuell.insElement(curParentID, vorsorter, bissorter,
                                                        strArt, Nummer, Kurztext, KomplexText_RTF, Hinweistext_RTF, PreisHinweisText_RTF,
                                                        KG276_2018, KG276, EP, ELEFaktor, IsPOSITIONED, pos_PosStatus,
                                                        Einheit,
                                                        Zeitwert,
                                                        colTextQuellen,
                                                        strSoucreElemnetsText, preis_Faktor, curELENRTyp)
                ' The created row is recorded, and its ID is passed back. importEleKatNET_Elemente
                ' uses that ID as the next insertion point and for the factor update.
                parOUTCollectionOfCreatedRootElemente.Add(bKBNetDetail)
                parOUTELEEingebundenID = bKBNetDetail.ID
            Else
                Ret = 1 'damit InsertOK.
                ' Outside the estimate the parent ID must name an existing element row. Its
                ' ELENRTyp decides whether the root goes inside it, after it as a sibling, or is
                ' rejected.
                Dim curBKBNetDetail As cKoBKBNetDetail = CType(parBKBNetAktuell.KoBKBNetDetailCol("D" & curParentID.ToString), cKoBKBNetDetail)
                vorsorter = 0
                bissorter = 0

                If Not Element.Typ Is Nothing Then
                    strArt = Element.Typ.ToString
                    strArt = strArt.Replace("Ä", "AE")
                End If
                If Not Element.Nummer Is Nothing Then
                    Nummer = Element.Nummer.ToString
                End If
                If Not Element.Kurztext Is Nothing Then
                    Kurztext = Element.Kurztext.ToString
                End If
                If Not Element.KomplexBeschreibung Is Nothing AndAlso Element.KomplexBeschreibung <> "" Then
                    KomplexText_RTF = Encoding.Default.GetBytes(Element.KomplexBeschreibung)
                End If
                If Not Element.Hinweistext Is Nothing AndAlso Element.Hinweistext <> "" Then
                    Hinweistext_RTF = Encoding.Default.GetBytes(Element.Hinweistext)
                End If
                If Not Element.PreisHinweis Is Nothing AndAlso Element.PreisHinweis <> "" Then
                    PreisHinweisText_RTF = Encoding.Default.GetBytes(Element.PreisHinweis)
                End If
                If Not Element.KG276 Is Nothing Then
                    KG276 = Element.KG276.Trim
                End If
                If Not Element.KG276_2018 Is Nothing Then
                    KG276_2018 = Element.KG276_2018.Trim
                End If
                EP = CDec(Element.Preis)
                ELEFaktor = 0
                IsPOSITIONED = False

                If Not Element.PosStatus Is Nothing Then
                    If Element.PosStatus.Trim <> "" Then
                        Dim str As String = Element.PosStatus.Trim.ToUpper
                        Select Case str
                            ' Here the status letters E, A and G map directly to the three codes.
                            Case "E"
                                pos_PosStatus = "NEN"
                            Case "A"
                                pos_PosStatus = "ANN"
                            Case "G"
                                pos_PosStatus = "GNN"
                        End Select
                    End If
                End If

                If Not Element.Einheit Is Nothing Then
                    Einheit = Element.Einheit
                End If
                Zeitwert = 0
                colTextQuellen.Clear()

                Dim strSoucreElemnetsText As String = ""
                If parStrElementeQuelle = "ELEKAT" Then
                    If Not CType(Element, ClassContainerBasis).GUID Is Nothing AndAlso CType(Element, ClassContainerBasis).GUID.Trim <> "" Then
                        Dim TextQuelle As cTextQuelleElKatNeu = New cTextQuelleElKatNeu(CType(Element, ClassContainerBasis).GUID.Trim, Nummer)
                        colTextQuellen.Add(TextQuelle)
                    End If
                    strSoucreElemnetsText = "ELEKAT"
                ElseIf parStrElementeQuelle = "SIRADOSLIVE" Then
                    If Not CType(Element, ClassContainerBasis).InnerGUID Is Nothing AndAlso CType(Element, ClassContainerBasis).InnerGUID.Trim <> "" Then
                        Dim TextQuelle As cTextQuelleElSirADosLIVE = New cTextQuelleElSirADosLIVE(CType(Element, ClassContainerBasis).InnerGUID.Trim, Nummer)
                        colTextQuellen.Add(TextQuelle)
                    End If
                    strSoucreElemnetsText = "SIRADOSLIVE"
                End If
                Dim SelElementELENRTyp As Boolean = False
                ' Placement rules by target kind. A lower kind is inserted inside the target with
                ' open bounds. The same kind is inserted right after the target, under the
                ' target's parent, but only when the target is not ELEEingebunden; anything else
                ' is rejected. So a FEINELEMENT on a GROBELEMENT goes inside it, and a GROBELEMENT
                ' on a free GROBELEMENT goes after it.
                Select Case curBKBNetDetail.ELENRTyp
                    Case "FEINELEMENT"
                        If strArt = "FEINELEMENT" AndAlso curBKBNetDetail.ELEEingebunden = False Then
                            SelElementELENRTyp = True
                            vorsorter = curBKBNetDetail.ID
                            Dim curNachfolger As cKoBKBNetDetail = parBKBNetAktuell.GetNachbarNext(curBKBNetDetail)
                            bissorter = 0
                            If Not curNachfolger Is Nothing Then
                                bissorter = curNachfolger.ID
                            End If

                            ' curParentID switches to the target's parent so that the new row
                            ' lands beside the target.
                            curParentID = parBKBNetAktuell.GetParent(curBKBNetDetail).ID
                        End If
                    Case "GROBELEMENT"
                        If strArt = "FEINELEMENT" Then
                            SelElementELENRTyp = True
                            vorsorter = 0
                            bissorter = 0
                        ElseIf strArt = "GROBELEMENT" Then
                            If curBKBNetDetail.ELEEingebunden = False Then
                                SelElementELENRTyp = True
                                vorsorter = curBKBNetDetail.ID
                                Dim curNachfolger As cKoBKBNetDetail = parBKBNetAktuell.GetNachbarNext(curBKBNetDetail)
                                bissorter = 0
                                If Not curNachfolger Is Nothing Then
                                    bissorter = curNachfolger.ID
                                End If
                            End If
                            ' The parent switch also happens when the target is already
                            ' ELEEingebunden. The insert is then rejected, so the switch has no
                            ' effect.
                            curParentID = parBKBNetAktuell.GetParent(curBKBNetDetail).ID
                        End If
                    Case "MAKROELEMENT"
                        If strArt = "FEINELEMENT" Or strArt = "GROBELEMENT" Then
                            SelElementELENRTyp = True
                            vorsorter = 0
                            bissorter = 0
                        ElseIf strArt = "MAKROELEMENT" Then
                            If curBKBNetDetail.ELEEingebunden = False Then
                                SelElementELENRTyp = True
                                vorsorter = curBKBNetDetail.ID
                                Dim curNachfolger As cKoBKBNetDetail = parBKBNetAktuell.GetNachbarNext(curBKBNetDetail)
                                bissorter = 0
                                If Not curNachfolger Is Nothing Then
                                    bissorter = curNachfolger.ID
                                End If
                            End If
                            curParentID = parBKBNetAktuell.GetParent(curBKBNetDetail).ID
                        End If
                    Case "GEBAEUDEELEMENT"
                        If strArt = "FEINELEMENT" Or strArt = "GROBELEMENT" Or strArt = "MAKROELEMENT" Then
                            SelElementELENRTyp = True
                            vorsorter = 0
                            bissorter = 0
                        ElseIf strArt = "GEBAEUDEELEMENT" Then
                            If curBKBNetDetail.ELEEingebunden = False Then
                                SelElementELENRTyp = True
                                vorsorter = curBKBNetDetail.ID
                                Dim curNachfolger As cKoBKBNetDetail = parBKBNetAktuell.GetNachbarNext(curBKBNetDetail)
                                bissorter = 0
                                If Not curNachfolger Is Nothing Then
                                    bissorter = curNachfolger.ID
                                End If
                            End If
                            curParentID = parBKBNetAktuell.GetParent(curBKBNetDetail).ID
                        End If
                End Select
                ' An accepted root is inserted with the source tag and a factor argument of 1 in
                ' its last arguments.
                If SelElementELENRTyp = True Then
                    Dim isParamELENRTyp As String = strSoucreElemnetsText
                    Dim param1ELEFaktor As Double = 1
                    Dim param2ELEFaktor As String = ""
                    bKBNetDetail = parBKBNetAktuell.insElement(curParentID, vorsorter, bissorter,
                                                     strArt, Nummer, Kurztext, KomplexText_RTF, Hinweistext_RTF, PreisHinweisText_RTF,
                                                     KG276_2018, KG276, EP, ELEFaktor, IsPOSITIONED, pos_PosStatus,
                                                     Einheit,
                                                     Zeitwert,
                                                     colTextQuellen,
                                                     isParamELENRTyp, param1ELEFaktor, param2ELEFaktor)
                    parOUTCollectionOfCreatedRootElemente.Add(bKBNetDetail)
                    parOUTELEEingebundenID = bKBNetDetail.ID
                Else
                    ' A rejected root returns 0 and sets the ID to 0. The caller therefore skips
                    ' its factor update, and none of its children are imported.
                    Ret = 0
                    parOUTELEEingebundenID = 0
                    Return Ret
                End If
            End If
        ElseIf isRootPosition(Element) AndAlso parImportInSchaetzung = True Then
            If parImportInSchaetzung = True Then
                Ret = 1 'damit InsertOK.
                vorsorter = 0
                bissorter = 0
                ' Placement follows the same rules as a root element in the estimate.
                If Not parBKBNetDetailPositionedOn Is Nothing Then
                    If parBKBNetDetailPositionedOn.DetailIsUEBERSCHRIFT = True OrElse
                        parBKBNetDetailPositionedOn.DetailIsPOSITION = True OrElse
                        parBKBNetDetailPositionedOn.DetailIsROOTELEMENT = True Then
                        Dim curBKBDetailVor As cKoBKBNetDetail = parBKBNetDetailPositionedOn
                        Dim curBKBDetailBis As cKoBKBNetDetail = parBKBNetAktuell.GetNachbarNext(curBKBDetailVor)
                        If Not curBKBDetailVor Is Nothing Then
                            vorsorter = curBKBDetailVor.ID
                        End If
                        If Not curBKBDetailBis Is Nothing Then
                            bissorter = curBKBDetailBis.ID
                        End If
                    ElseIf parBKBNetDetailPositionedOn.ID = parKoBKBNetDetailParentID Then
                        'Schachtel ist noch leer
                        Dim curBKBDetailVor As cKoBKBNetDetail = Nothing
                        Dim curBKBDetailBis As cKoBKBNetDetail = parBKBNetAktuell.GetFirstChild(parBKBNetDetailPositionedOn)
                        If Not curBKBDetailVor Is Nothing Then
                            vorsorter = curBKBDetailVor.ID
                        End If
                        If Not curBKBDetailBis Is Nothing Then
                            bissorter = curBKBDetailBis.ID
                        End If
                    End If
                End If

                If Not Element.Nummer Is Nothing Then
                    Nummer = Element.Nummer.ToString
                    Nummer = "" 'so funktionieren Einfügen, Kopieren und Ausschneiden
                End If
                If Not Element.Kurztext Is Nothing Then
                    Kurztext = Element.Kurztext.ToString
                End If
                ' Root positions carry a long text instead of the complex and note texts.
                Dim lngtx As String = Element.Langtext
                If Not lngtx Is Nothing AndAlso lngtx <> "" Then
                    Langtext_RTF = Encoding.Default.GetBytes(lngtx)
                End If

                If Not Element.KG276 Is Nothing Then
                    KG276 = Element.KG276.Trim
                End If
                If Not Element.KG276_2018 Is Nothing Then
                    KG276_2018 = Element.KG276_2018.Trim
                End If

                EP = CDec(Element.Preis)
                ELEFaktor = 1
                IsPOSITIONED = True

                If Not Element.PosStatus Is Nothing Then
                    If Element.PosStatus.Trim <> "" Then
                        Dim str As String = Element.PosStatus.Trim.ToUpper
                        Select Case str
                            Case "E"
                                pos_PosStatus = "NEN"
                            Case "A"
                                pos_PosStatus = "ANN"
                            Case "G"
                                pos_PosStatus = "GNN"
                        End Select
                    End If
                End If

                If Not Element.Einheit Is Nothing Then
                    Einheit = Element.Einheit
                End If
                Zeitwert = 0
                colTextQuellen.Clear()

                Dim strSoucreElemnetsText As String = ""
                If parStrElementeQuelle = "ELEKAT" Then
                    If Not CType(Element, ClassContainerBasis).GUID Is Nothing AndAlso CType(Element, ClassContainerBasis).GUID.Trim <> "" Then
                        Dim TextQuelle As cTextQuelleElKatNeu = New cTextQuelleElKatNeu(CType(Element, ClassContainerBasis).GUID.Trim, Nummer)
                        colTextQuellen.Add(TextQuelle)
                    End If

                    ' StammTextQuelleLB
                    If Element.StammTextquelle Is Nothing Then
                    Else
                        ' When a master text source is present, an LB text source is added if
                        ' StammID and StammSelektionsNr are numeric. The code joins StammLB and
                        ' the source with "_", so "012" and "X" give "012_X". StammKey falls back
                        ' to Nummer, which this branch has already cleared.
                        Dim strDBPOSLB As String = Element.StammLB
                        Dim strDBPOSLBCode As String = strDBPOSLB & "_" & Element.StammTextquelle
                        Dim strDOS As String = "LB:" & strDBPOSLBCode
                        Dim strStammID As String = Element.StammID
                        Dim strStammKey As String = Nummer
                        If Element.StammKey <> "" Then
                            strStammKey = Element.StammKey
                        End If
                        Dim dblStammSelektionsNr As String = Element.StammSelektionsNr
                        Dim intPreisspalte As Short = CShort(Element.Preisspalte)
                        If IsNumeric((strStammID)) And IsNumeric((dblStammSelektionsNr)) Then
                            Dim klText As cTextQuelleLB = New cTextQuelleLB(strDBPOSLB, strDBPOSLBCode, Integer.Parse(strStammID), strStammKey, Double.Parse(dblStammSelektionsNr), intPreisspalte, Element.ZeitWert)
                            colTextQuellen.Add(klText)
                        End If
                        StammLB = strDBPOSLB
                    End If

                    strSoucreElemnetsText = "ELEKAT"
                ElseIf parStrElementeQuelle = "SIRADOSLIVE" Then
                    If Not CType(Element, ClassContainerBasis).InnerGUID Is Nothing AndAlso CType(Element, ClassContainerBasis).InnerGUID.Trim <> "" Then
                        Dim TextQuelle As cTextQuelleElSirADosLIVE = New cTextQuelleElSirADosLIVE(CType(Element, ClassContainerBasis).InnerGUID.Trim, Nummer)
                        colTextQuellen.Add(TextQuelle)
                    End If
                    strSoucreElemnetsText = "SIRADOSLIVE"
                End If
                ' StammLB from the element is used only when no master text source has set it.
                If StammLB = "" AndAlso Element.StammLB <> "" Then
                    StammLB = Element.StammLB
                End If

                Dim preis_Faktor As Double = 1

                bKBNetDetail = parBKBNetAktuell.insPosition(curParentID, vorsorter, bissorter,
                                                        Nummer, Kurztext,
                                                        Langtext_RTF,
                                                        StammLB, strSoucreElemnetsText, "",
                                                        "",
                                                        KG276, KG276_2018, "", "", EP,
                                                        Einheit, Zeitwert, pos_PosStatus, colTextQuellen, preis_Faktor, 0)
                parOUTCollectionOfCreatedRootElemente.Add(bKBNetDetail)
                parOUTELEEingebundenID = bKBNetDetail.ID
            End If
        ElseIf isElement(Element) Then
            vorsorter = 0
            bissorter = 0
            Dim curBKBNetDetail As cKoBKBNetDetail = CType(parBKBNetAktuell.KoBKBNetDetailCol("D" & CStr(curParentID)), cKoBKBNetDetail)
            ' vorsorter is the current last child, so children are appended in catalogue order,
            ' and bissorter 0 leaves the upper end open.
            Dim curLast As cKoBKBNetDetail = parBKBNetAktuell.GetLastChild(curBKBNetDetail)
            If Not curLast Is Nothing Then
                vorsorter = curLast.ID
            End If
            'bissorter steht noch auf = 0

            If Not Element.Typ Is Nothing Then
                ' Unlike the root branches, "Ä" is not replaced here; the kind string is passed to
                ' insElement as it is.
                strArt = Element.Typ.ToString
            End If
            If Not Element.Nummer Is Nothing Then
                Nummer = Element.Nummer.ToString
            End If
            If Not Element.Kurztext Is Nothing Then
                Kurztext = Element.Kurztext.ToString
            End If
            If Not Element.KomplexBeschreibung Is Nothing AndAlso Element.KomplexBeschreibung <> "" Then
                KomplexText_RTF = Encoding.Default.GetBytes(Element.KomplexBeschreibung)
            End If
            If Not Element.Hinweistext Is Nothing AndAlso Element.Hinweistext <> "" Then
                Hinweistext_RTF = Encoding.Default.GetBytes(Element.Hinweistext)
            End If
            If Not Element.PreisHinweis Is Nothing AndAlso Element.PreisHinweis <> "" Then
                PreisHinweisText_RTF = Encoding.Default.GetBytes(Element.PreisHinweis)
            End If
            If Not Element.KG276 Is Nothing Then
                KG276 = Element.KG276.Trim
            End If
            If Not Element.KG276_2018 Is Nothing Then
                KG276_2018 = Element.KG276_2018.Trim
            End If

            EP = CDec(Element.Preis)
            ' Non-root elements keep their own factor from the catalogue instead of the fixed 1 or
            ' 0 used for roots.
            ELEFaktor = Element.Faktor
            IsPOSITIONED = False
            If Not Element.PosStatus Is Nothing Then
                If Element.PosStatus.Trim <> "" Then
                    Dim str As String = Element.PosStatus.Trim.ToUpper
                    Select Case str
                        Case "E"
                            pos_PosStatus = "NEN"
                        Case "A"
                            pos_PosStatus = "ANN"
                        Case "G"
                            pos_PosStatus = "GNN"
                    End Select
                End If
            End If

            If Not Element.Einheit Is Nothing Then
                Einheit = Element.Einheit
            End If
            Zeitwert = 0
            colTextQuellen.Clear()

            Dim strSoucreElemnetsText As String = ""
            If parStrElementeQuelle = "ELEKAT" Then
                If Not CType(Element, ClassContainerBasis).GUID Is Nothing AndAlso CType(Element, ClassContainerBasis).GUID.Trim <> "" Then
                    Dim TextQuelle As cTextQuelleElKatNeu = New cTextQuelleElKatNeu(CType(Element, ClassContainerBasis).GUID.Trim, Nummer)
                    colTextQuellen.Add(TextQuelle)
                End If
                strSoucreElemnetsText = "ELEKAT"
            ElseIf parStrElementeQuelle = "SIRADOSLIVE" Then
                If Not CType(Element, ClassContainerBasis).InnerGUID Is Nothing AndAlso CType(Element, ClassContainerBasis).InnerGUID.Trim <> "" Then
                    Dim TextQuelle As cTextQuelleElSirADosLIVE = New cTextQuelleElSirADosLIVE(CType(Element, ClassContainerBasis).InnerGUID.Trim, Nummer)
                    colTextQuellen.Add(TextQuelle)
                End If
                strSoucreElemnetsText = "SIRADOSLIVE"
            End If

            Dim preis_Faktor As Double = 1
            Dim param1ELENRTyp As String = ""

            bKBNetDetail = parBKBNetAktuell.insElement(curParentID, vorsorter, bissorter,
                                                        strArt, Nummer, Kurztext, KomplexText_RTF, Hinweistext_RTF, PreisHinweisText_RTF,
                                                        KG276_2018, KG276, EP, ELEFaktor, IsPOSITIONED, pos_PosStatus, Einheit, Zeitwert,
                                                        colTextQuellen, strSoucreElemnetsText, preis_Faktor, param1ELENRTyp)
        ElseIf isELEUeberschrift(Element) Then

            ' Element headings are appended the same way. They carry only their short text and a
            ' text source that is linked without a number.
            vorsorter = 0
            bissorter = 0
            Dim curBKBNetDetail As cKoBKBNetDetail = CType(parBKBNetAktuell.KoBKBNetDetailCol("D" & CStr(curParentID)), cKoBKBNetDetail)
            Dim curLast As cKoBKBNetDetail = parBKBNetAktuell.GetLastChild(curBKBNetDetail)
            If Not curLast Is Nothing Then
                vorsorter = curLast.ID
            End If
            'bissorter steht noch auf = 0

            If Not Element.Kurztext Is Nothing Then
                Kurztext = Element.Kurztext.ToString
            End If

            EP = 0
            ELEFaktor = 0
            IsPOSITIONED = False
            Zeitwert = 0
            colTextQuellen.Clear()

            If parStrElementeQuelle = "ELEKAT" Then
                If Not CType(Element, ClassContainerBasis).GUID Is Nothing AndAlso CType(Element, ClassContainerBasis).GUID.Trim <> "" Then
                    Dim TextQuelle As cTextQuelleElKatNeu = New cTextQuelleElKatNeu(CType(Element, ClassContainerBasis).GUID.Trim, "")
                    colTextQuellen.Add(TextQuelle)
                End If
            ElseIf parStrElementeQuelle = "SIRADOSLIVE" Then
                If Not CType(Element, ClassContainerBasis).InnerGUID Is Nothing AndAlso CType(Element, ClassContainerBasis).InnerGUID.Trim <> "" Then
                    Dim TextQuelle As cTextQuelleElSirADosLIVE = New cTextQuelleElSirADosLIVE(CType(Element, ClassContainerBasis).InnerGUID.Trim, "")
                    colTextQuellen.Add(TextQuelle)
                End If
            End If

            bKBNetDetail = parBKBNetAktuell.insELEUeberschrift(curParentID, vorsorter, bissorter,
                           Kurztext, colTextQuellen)

        ElseIf isELEPosition(Element) Then

            ' Element positions are appended like elements. They carry the long text as well as
            ' the element texts and follow the same LB source rules as root positions, but they
            ' keep their number and factor.
            vorsorter = 0
            bissorter = 0
            Dim curBKBNetDetail As cKoBKBNetDetail = CType(parBKBNetAktuell.KoBKBNetDetailCol("D" & CStr(curParentID)), cKoBKBNetDetail)
            Dim curLast As cKoBKBNetDetail = parBKBNetAktuell.GetLastChild(curBKBNetDetail)
            If Not curLast Is Nothing Then
                vorsorter = curLast.ID
            End If
            'bissorter steht noch auf = 0

            If Not Element.Nummer Is Nothing Then
                Nummer = Element.Nummer.ToString
            End If
            If Not Element.Kurztext Is Nothing Then
                Kurztext = Element.Kurztext.ToString
            End If

            If Not Element.KomplexBeschreibung Is Nothing AndAlso Element.KomplexBeschreibung <> "" Then
                KomplexText_RTF = Encoding.Default.GetBytes(Element.KomplexBeschreibung)
            End If
            If Not Element.Hinweistext Is Nothing AndAlso Element.Hinweistext <> "" Then
                Hinweistext_RTF = Encoding.Default.GetBytes(Element.Hinweistext)
            End If
            If Not Element.PreisHinweis Is Nothing AndAlso Element.PreisHinweis <> "" Then
                PreisHinweisText_RTF = Encoding.Default.GetBytes(Element.PreisHinweis)
            End If

            Dim lngtx As String = Element.Langtext
            If Not lngtx Is Nothing AndAlso lngtx <> "" Then
                Langtext_RTF = Encoding.Default.GetBytes(lngtx)
            End If

            If Not Element.KG276 Is Nothing Then
                KG276 = Element.KG276.Trim
            End If
            If Not Element.KG276_2018 Is Nothing Then
                KG276_2018 = Element.KG276_2018.Trim
            End If

            EP = CDec(Element.Preis)
            ELEFaktor = Element.Faktor
            If Not Element.PosStatus Is Nothing Then
                If Element.PosStatus.Trim <> "" Then
                    Dim str As String = Element.PosStatus.Trim.ToUpper
                    Select Case str
                        Case "E"
                            pos_PosStatus = "NEN"
                        Case "A"
                            pos_PosStatus = "ANN"
                        Case "G"
                            pos_PosStatus = "GNN"
                    End Select
                End If
            End If

            If Not Element.Einheit Is Nothing Then
                Einheit = Element.Einheit
            End If
            colTextQuellen.Clear()

            Dim strSoucreElemnetsText As String = ""
            If parStrElementeQuelle = "ELEKAT" Then
                If Not CType(Element, ClassContainerBasis).GUID Is Nothing AndAlso CType(Element, ClassContainerBasis).GUID.Trim <> "" Then
                    Dim TextQuelle As cTextQuelleElKatNeu = New cTextQuelleElKatNeu(CType(Element, ClassContainerBasis).GUID.Trim, Nummer)
                    colTextQuellen.Add(TextQuelle)
                End If

                ' StammTextQuelleLB
                If Element.StammTextquelle Is Nothing Then
                Else
                    Dim strDBPOSLB As String = Element.StammLB
                    Dim strDBPOSLBCode As String = strDBPOSLB & "_" & Element.StammTextquelle
                    Dim strDOS As String = "LB:" & strDBPOSLBCode
                    Dim strStammID As String = Element.StammID
                    Dim strStammKey As String = Nummer
                    If Element.StammKey <> "" Then
                        strStammKey = Element.StammKey
                    End If
                    Dim dblStammSelektionsNr As String = Element.StammSelektionsNr
                    Dim intPreisspalte As Short = CShort(Element.Preisspalte)
                    If IsNumeric((strStammID)) And IsNumeric((dblStammSelektionsNr)) Then
                        Dim klText As cTextQuelleLB = New cTextQuelleLB(strDBPOSLB, strDBPOSLBCode, Integer.Parse(strStammID), strStammKey, Double.Parse(dblStammSelektionsNr), intPreisspalte, Element.ZeitWert)
                        colTextQuellen.Add(klText)
                    End If
                    StammLB = strDBPOSLB
                End If

                strSoucreElemnetsText = "ELEKAT"
            ElseIf parStrElementeQuelle = "SIRADOSLIVE" Then
                If Not CType(Element, ClassContainerBasis).InnerGUID Is Nothing AndAlso CType(Element, ClassContainerBasis).InnerGUID.Trim <> "" Then
                    Dim TextQuelle As cTextQuelleElSirADosLIVE = New cTextQuelleElSirADosLIVE(CType(Element, ClassContainerBasis).InnerGUID.Trim, Nummer)
                    colTextQuellen.Add(TextQuelle)
                End If
                strSoucreElemnetsText = "SIRADOSLIVE"
            End If

            If StammLB = "" AndAlso Element.StammLB <> "" Then
                StammLB = Element.StammLB
            End If

            'Insert Block
            bKBNetDetail = parBKBNetAktuell.insELEPosition(curParentID, vorsorter, bissorter,
                                Nummer, Kurztext, Langtext_RTF, KomplexText_RTF, Hinweistext_RTF, PreisHinweisText_RTF, StammLB, KG276_2018, KG276,
                                "", "", "", "", EP, ELEFaktor, pos_PosStatus, Einheit, colTextQuellen, False, strSoucreElemnetsText)
        End If

        ' The created row becomes the parent for this container's children. When nothing was
        ' inserted, the children go under the same parent as this container.
        If Not bKBNetDetail Is Nothing Then
            curParentID = bKBNetDetail.ID
        End If

        Dim child As ClassContainer
        ' Children reuse the caller's insertion point and mode, and their returned counts are
        ' added to Ret. A root found deeper in the tree can overwrite the out ID.
        For Each child In Element.children

            Ret = Ret + elementToKPL(child, parStrElementeQuelle, curParentID, parBKBNetDetailPositionedOn, parBKBNetAktuell, parOUTELEEingebundenID, parImportInSchaetzung, parOUTCollectionOfCreatedRootElemente)

        Next

        elementToKPL = Ret

    End Function

#Region "Neue-AVA NUR IMPORT IN KOSTENPLANUNG"

    ''' <summary>
    ''' Compares the upper-cased kind with the four element kinds, which are written with "Ä". A
    ''' Nothing Typ counts as no element.
    ''' </summary>
    Private Function isElement(parClassContainer As ClassContainer) As Boolean
        Dim retIsElement As Boolean = False
        Dim typ As String = ""
        If parClassContainer.Typ Is Nothing Then
        Else
            typ = parClassContainer.Typ.ToString.ToUpper
        End If

        If typ = "GEBÄUDEELEMENT" OrElse typ = "MAKROELEMENT" OrElse typ = "GROBELEMENT" OrElse typ = "FEINELEMENT" Then
            retIsElement = True
        Else
            retIsElement = False
        End If
        Return retIsElement
    End Function

    ''' <summary>
    ''' A root element is an element with no parent item, or one whose parent item is a grouping
    ''' kind. An element under another element is not a root.
    ''' </summary>
    Private Function isRootElement(parClassContainer As ClassContainer) As Boolean
        Dim retIsRootElement As Boolean = False

        If isElement(parClassContainer) Then

            If parClassContainer.ParentItem Is Nothing Then
                retIsRootElement = True
            ElseIf isGliederung(parClassContainer.ParentItem) = True Then
                retIsRootElement = True
            End If
        End If
        Return retIsRootElement
    End Function

    ''' <summary>
    ''' The same rule as for root elements, applied to positions.
    ''' </summary>
    Private Function isRootPosition(parClassContainer As ClassContainer) As Boolean
        Dim retIsRootElement As Boolean = False

        If isELEPosition(parClassContainer) Then

            If parClassContainer.ParentItem Is Nothing Then
                retIsRootElement = True
            ElseIf isGliederung(parClassContainer.ParentItem) = True Then
                retIsRootElement = True
            End If
        End If
        Return retIsRootElement
    End Function

    ''' <summary>
    ''' Grouping kinds for containers are ELEMENTGRUPPE, ELEMENTUNTERGRUPPE, ELEMENTTITEL and
    ''' UEBERSCHRIFT. KATALOG and GRUPPE count only in the ClassInnerItem overload.
    ''' </summary>
    Private Function isGliederung(parClassContainer As ClassContainer) As Boolean
        Dim retIsGliederung As Boolean = False
        Dim typ As String = ""
        If parClassContainer.Typ Is Nothing Then
        Else
            typ = parClassContainer.Typ.ToString.ToUpper
        End If

        If typ = "ELEMENTGRUPPE" OrElse typ = "ELEMENTUNTERGRUPPE" OrElse typ = "ELEMENTTITEL" OrElse typ = "UEBERSCHRIFT" Then
            retIsGliederung = True
        Else
            retIsGliederung = False
        End If
        Return retIsGliederung
    End Function

    ''' <summary>
    ''' The overload for inner items also accepts KATALOG and GRUPPE as grouping kinds.
    ''' </summary>
    Private Function isGliederung(parClassInnerItem As ClassInnerItem) As Boolean
        Dim retIsGliederung As Boolean = False
        Dim typ As String = ""
        If parClassInnerItem.Typ Is Nothing Then
        Else
            typ = parClassInnerItem.Typ.ToString.ToUpper
        End If

        If typ = "KATALOG" OrElse
            typ = "GRUPPE" OrElse
            typ = "ELEMENTGRUPPE" OrElse
            typ = "ELEMENTUNTERGRUPPE" OrElse
            typ = "ELEMENTTITEL" OrElse
            typ = "UEBERSCHRIFT" Then
            retIsGliederung = True
        Else
            retIsGliederung = False
        End If
        Return retIsGliederung
    End Function

    ''' <summary>
    ''' Matches only the upper-cased kind UEBERSCHRIFT; a Nothing Typ gives False.
    ''' </summary>
    Private Function isELEUeberschrift(parClassContainer As ClassContainer) As Boolean
        Dim retIsELEUeberschrift As Boolean = False
        Dim typ As String = ""
        If parClassContainer.Typ Is Nothing Then
        Else
            typ = parClassContainer.Typ.ToString.ToUpper
        End If

        If typ = "UEBERSCHRIFT" Then
            retIsELEUeberschrift = True
        Else
            retIsELEUeberschrift = False
        End If
        Return retIsELEUeberschrift
    End Function

    ''' <summary>
    ''' Matches only the upper-cased kind POSITION, which isRootPosition builds on.
    ''' </summary>
    Private Function isELEPosition(parClassContainer As ClassContainer) As Boolean
        Dim retIsELEPosition As Boolean = False
        Dim typ As String = ""
        If parClassContainer.Typ Is Nothing Then
        Else
            typ = parClassContainer.Typ.ToString.ToUpper
        End If

        If typ = "POSITION" Then
            retIsELEPosition = True
        Else
            retIsELEPosition = False
        End If
        Return retIsELEPosition
    End Function

#End Region

#Region "Sub-elements and bill of quantities"

    ''' <summary>
    ''' Hangs the parts of a cost element under its catalogue item: the cost elements that its
    ''' RefGroups refer to (by att_ID among all cost elements) or hold, and the positions they hold,
    ''' each with its own parts in turn. A reference that names no cost element is skipped. Returns
    ''' False when building failed.
    ''' </summary>
    Private Function buildSubElementsOfCostElement(parElementKatalog As ClassElementKatalog, parGX_CostElement As GX_CostElement, parParentItem As ClassInnerItem,
                                                   ByRef parListOfAllCostElemente As List(Of GX_CostElement), ByRef parListOfBoQItem As List(Of GX_Item),
                                                   parINELENumberFormatStr As String, parINPosNumberFormatStr As String) As Boolean
        Dim retOK As Boolean = True
        Try
            ' Only RefGroup children are visited. Positions and cost elements outside a RefGroup
            ' do not become parts.
            For Each curChildNode As G_Object In CType(parGX_CostElement, G_Object).Nodes
                If TypeOf curChildNode Is GX_RefGroup Then
                    For Each curRefGroupChildNode As G_Object In curChildNode.Nodes
                        Dim subG_Object As G_Object = Nothing
                        If TypeOf curRefGroupChildNode Is GX_CostElementRef Then
                            ' The reference is trimmed before the lookup, while att_ID is compared
                            ' exactly as stored.
                            Dim sAttIDRef As String = CType(curRefGroupChildNode, GX_CostElementRef).att_IDRef
                            If Not sAttIDRef Is Nothing AndAlso sAttIDRef.Trim <> "" Then
                                subG_Object = getSub_GX_CostElement(parListOfAllCostElemente, sAttIDRef.Trim)
                            End If
                        ElseIf TypeOf curRefGroupChildNode Is GX_CostElement OrElse TypeOf curRefGroupChildNode Is GX_Item Then
                            ' Nested cost elements and positions are taken directly, without a
                            ' lookup.
                            subG_Object = curRefGroupChildNode
                        End If
                        If subG_Object Is Nothing Then Continue For

                        Dim subInnerItem As ClassInnerItem = getInnerClassContainerByGX_Object(subG_Object, parListOfAllCostElemente, parINELENumberFormatStr, parINPosNumberFormatStr)
                        If subInnerItem Is Nothing Then Continue For
                        Dim addedClsCont As New ClassContainer With {.Item = subInnerItem}
                        ' The part is added before its own parts are built, so it already exists
                        ' as their parent.
                        parElementKatalog.AddElementToKatalog(addedClsCont, parParentItem, Nothing)
                        ' Only cost elements recurse, so a position is a leaf. The recursive call
                        ' runs before AndAlso checks retOK, so remaining siblings are still built
                        ' after a failure, but the overall result becomes False.
                        If TypeOf subG_Object Is GX_CostElement Then
                            retOK = buildSubElementsOfCostElement(parElementKatalog, CType(subG_Object, GX_CostElement), addedClsCont.Item,
                                                                  parListOfAllCostElemente, parListOfBoQItem, parINELENumberFormatStr, parINPosNumberFormatStr) AndAlso retOK
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            retOK = False
        End Try
        Return retOK
    End Function

    ''' <summary>
    ''' Collects from a bill of quantities, in document order through its info, body and
    ''' categories: the unit price components (and their number), the breakdown levels, the
    ''' catalogues and the positions of every item list. The lists are created on first use.
    ''' </summary>
    Private Function processBoQ(parGX_BoQ As GX_BoQ,
                                ByRef parBoQInfoNumberOfUnitPriceComplements As Integer,
                                ByRef parListBoQInfoPreisanteile As List(Of GX_LblUpComp),
                                ByRef parListBoQInfoGliederung As List(Of GX_BoQBkdn),
                                ByRef parListBoQInfoKataloge As List(Of GX_Ctlg),
                                ByRef parListBoQPositionen As List(Of GX_Item)) As Boolean
        Dim retOK As Boolean = True
        Try
            ' Nodes still to visit; a node that is none of the collected kinds is replaced by its
            ' children, so the walk keeps the document order.
            Dim pendingNodes As New List(Of G_Object)(CType(parGX_BoQ, G_Object).Nodes)
            Dim i As Integer = 0
            While i < pendingNodes.Count
                Dim curNode As G_Object = pendingNodes(i)
                ' The index moves past the current node before its children are inserted at that
                ' same index.
                i += 1
                If TypeOf curNode Is GX_LblUpComp Then
                    If parListBoQInfoPreisanteile Is Nothing Then parListBoQInfoPreisanteile = New List(Of GX_LblUpComp)
                    parListBoQInfoPreisanteile.Add(CType(curNode, GX_LblUpComp))
                    ' Each price component found anywhere in the BoQ raises the count, which stays
                    ' equal to the list length.
                    parBoQInfoNumberOfUnitPriceComplements = parListBoQInfoPreisanteile.Count
                ElseIf TypeOf curNode Is GX_BoQBkdn Then
                    If parListBoQInfoGliederung Is Nothing Then parListBoQInfoGliederung = New List(Of GX_BoQBkdn)
                    parListBoQInfoGliederung.Add(CType(curNode, GX_BoQBkdn))
                ElseIf TypeOf curNode Is GX_Ctlg Then
                    If parListBoQInfoKataloge Is Nothing Then parListBoQInfoKataloge = New List(Of GX_Ctlg)
                    parListBoQInfoKataloge.Add(CType(curNode, GX_Ctlg))
                ElseIf TypeOf curNode Is GX_Itemlist Then
                    ' Item lists are handed to processItemlist and not expanded here, so their
                    ' items are collected exactly once.
                    retOK = processItemlist(CType(curNode, GX_Itemlist), parListBoQPositionen) AndAlso retOK
                ElseIf Not TypeOf curNode Is GX_Item Then
                    ' Inserting the children at the current index visits them next, before the
                    ' node's following siblings, which gives a depth-first walk in document order.
                    ' For example, [Info, Body] becomes [Info, Bkdn1, Bkdn2, Body] once Info is
                    ' expanded.
                    pendingNodes.InsertRange(i, curNode.Nodes)
                End If
            End While
        Catch ex As Exception
            retOK = False
        End Try
        Return retOK
    End Function

#End Region

End Module
