' Chooses the drop effect shown while something is dragged over the detail grid. It first
' hit-tests the pointer to find a target row, then classifies the dragged data. Text holding a
' serialized clsKPLDragAndDrop descriptor is checked against the project and KoBKBNet now shown.
' Same-project drags test the first dragged detail against the target row's tree position; other
' drags go through a source-kind by target-kind matrix with child checks. Both kinds then pick
' Move, Copy or None from the Ctrl key and the allowed effects. Other text first goes to
' CheckDragCache; anything it does not recognise, and all non-text data, ends at a check of the
' bp_Clip system area, and apart from e.Effect the only field assigned is clsClip, created on
' first use.
Imports System.Xml
Imports System.Xml.Serialization
Imports C1.Win.C1FlexGrid

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Drag"

    ''' <summary>
    ''' Runs on every DragOver event, so each decision sets e.Effect and returns at once, and the
    ''' first rule that fails ends with None. The row under the pointer is the drop target
    ''' throughout; a row of -1 means the pointer is over the grid but not on any row, and later
    ''' sections treat that case separately.
    ''' </summary>
    Private Sub C1FlexGridClassicDetail_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles C1FlexGridClassicDetail.DragOver

        ' e.X and e.Y are screen coordinates, so they are mapped into the grid's client space
        ' before hit-testing; otherwise the row would be computed from the wrong position.
        Dim Point As Point = C1FlexGridClassicDetail.PointToClient(New Point(e.X, e.Y))
        Dim holeInfo As HitTestInfo = Me.C1FlexGridClassicDetail.HitTest(Point.X, Point.Y)

        Dim row = holeInfo.Row
        Dim bIsDragFromFlex = False

        ' Only rows 1 to Rows-1, or -1 for no row, are accepted; row 0 and any other value give
        ' None. Example: with Rows = 10, rows 1 to 9 and -1 pass, while row 0 is refused.
        If (Not ((row >= 1 And row <= (Me.C1FlexGridClassicDetail.Rows - 1))) And row <> -1) Then
            e.Effect = DragDropEffects.None
            Exit Sub
        Else
            ' bIsDragFromFlex is True exactly when no row is under the pointer. Descriptor drags
            ' are later refused in that case, while clipboard drags are accepted only if the
            ' grid's last row is shown.
            bIsDragFromFlex = (row = -1)
        End If

        ' afv becomes True when the data is not a descriptor drag. It then skips both descriptor
        ' branches and the move/copy decision, so only the clipboard check at the end can set the
        ' effect.
        Dim afv As Boolean = False
        ' bAppIsSource and bSamePrjL are set only from a descriptor. They tell whether the drag
        ' came from this running instance, and whether it names the project and KoBKBNet now
        ' shown.
        Dim bAppIsSource As Boolean = False
        Dim bSamePrjL As Boolean = False
        ' Holds the dragged detail keys, prefixed with "D" to match KoBKBNetDetailCol; it is
        ' filled only in the same-project branch.
        Dim vFutureKoBKBNetDetailIDSet As Collection = Nothing
        Dim KoProjektFutureSelect As cKoProjekt = Nothing
        Dim oKPLDragAndDropCache As clsKPLDragAndDrop = Nothing
        Dim oKPLDragAndDrop As cKPLDragAndDrop = Nothing

        ' Only text data is inspected here; anything else sets afv at the Else below and goes
        ' straight to the clipboard check.
        If e.Data.GetDataPresent(DataFormats.StringFormat) Then
            Dim astr As String = ""
            astr = TryCast(e.Data.GetData(DataFormats.StringFormat), String)
            ' The tag separates a serialized clsKPLDragAndDrop descriptor from any other text,
            ' which is handed to CheckDragCache instead.
            If astr.Contains("<KPLDragAndDrop>") Then
                ' The text is parsed as one whole XML document. The XmlTextReader's XmlResolver is
                ' set to Nothing, so the reader resolves no external resources named in the text.
                Dim xs1 As New XmlSerializer(GetType(clsKPLDragAndDrop))
                Dim xpc1 As New XmlParserContext(Nothing, Nothing, Nothing, XmlSpace.None)
                Dim xtr1 As New XmlTextReader(astr, XmlNodeType.Document, xpc1)
                xtr1.XmlResolver = Nothing

                Try
                    ' Text that contains the tag but cannot be deserialized into clsKPLDragAndDrop
                    ' throws here, and the drop is refused.
                    oKPLDragAndDropCache = CType(xs1.Deserialize(xtr1), clsKPLDragAndDrop)
                Catch ex As Exception
                    e.Effect = DragDropEffects.None
                    Exit Sub
                End Try
                ' A deserializer result of Nothing is refused at the Else further down.
                If Not oKPLDragAndDropCache Is Nothing Then
                    Try
                        ' Only the first entry of Items is used. If reading or casting that entry
                        ' throws, the drop is refused.
                        oKPLDragAndDrop = CType(oKPLDragAndDropCache.Items(0), cKPLDragAndDrop)
                    Catch ex As Exception
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End Try
                    ' A first item of Nothing is also refused at the Else below.
                    If Not oKPLDragAndDrop Is Nothing Then
                        'AVA: Drag vom selben Programm:

                        If oKPLDragAndDrop.AppGUID = GlobalAppGUID.ToString Then

                            ' A drag counts as coming from this instance only if its AppGUID
                            ' string equals GlobalAppGUID.ToString. A drag from another running
                            ' instance is foreign even when it names the current project.
                            bAppIsSource = True
                        Else
                            bAppIsSource = False

                        End If
                        'AVA: derselbe Prj und KT wie aktuell?
                        Dim BpkoprjID = oKPLDragAndDrop.ProID
                        Dim BpKoID = oKPLDragAndDrop.KoID

                        ' bSamePrjL needs both IDs to match. If the project matches but the
                        ' KoBKBNet ID differs, the drag is handled as foreign by the matrix
                        ' further down.
                        If BpkoprjID = KoProjektAktuell.ID And BpKoID = KoProjektAktuell.KoBKBNetAktuell.ID Then
                            bSamePrjL = True
                        Else
                            bSamePrjL = False

                        End If

                    Else
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If
                Else
                    e.Effect = DragDropEffects.None
                    Exit Sub

                End If
            Else
                ' Text without the tag is classified by CheckDragCache. "MDI" and "GAEBX50" give
                ' Copy, "GAEB_NOT_SUPPORTED_YET" gives None, and any other result sets afv so that
                ' only the clipboard check decides.
                Dim sNoCache As String = CheckDragCache(astr.ToString)
                If sNoCache = "MDI" Then
                    e.Effect = DragDropEffects.Copy
                    Exit Sub
                ElseIf sNoCache = "GAEBX50" Then
                    e.Effect = DragDropEffects.Copy
                    Exit Sub
                ElseIf sNoCache = "GAEB_NOT_SUPPORTED_YET" Then
                    e.Effect = DragDropEffects.None
                    Exit Sub
                Else
                    ' Setting afv here skips both descriptor branches and the move/copy block
                    ' below.
                    afv = True
                End If
            End If

            ' Reached only with a valid descriptor. Every path through this block and the
            ' move/copy block below ends the handler, so descriptor drags never reach the
            ' clipboard check.
            If Not afv Then
                ' Both halves of the condition reduce to bSamePrjL. A descriptor naming the
                ' current project and KoBKBNet therefore takes this branch whether it came from
                ' this instance or from another one.
                If (bAppIsSource And bSamePrjL) Or (Not bAppIsSource And bSamePrjL) Then
                    KoProjektFutureSelect = KoProjektAktuell

                    ' These defaults describe a POSITION-type FRENR source. They are overwritten
                    ' by the first dragged detail's values below, because Split always returns at
                    ' least one element.
                    Dim srct As String = "FRENR" : Dim scolt As String = "POSITION" : Dim iLevelSrct As Integer = 0 : Dim Fullpath As String = ""
                    Dim tprontr As Long = 0
                    'Nur 1.Objekt verwenden!
                    For Each vKoBKBNetDetailID In oKPLDragAndDrop.DetailIDList.Split(","c)
                        If vFutureKoBKBNetDetailIDSet Is Nothing Then
                            vFutureKoBKBNetDetailIDSet = New Collection
                        End If
                        ' The "D" prefix matches the key scheme of KoBKBNetDetailCol and
                        ' TvDetailTreeNodeCache, which the Frompath key for the target row also
                        ' uses. Example: a DetailIDList of "17,42" gives the keys "D17" and "D42".
                        vFutureKoBKBNetDetailIDSet.Add("D" & vKoBKBNetDetailID)
                    Next
                    If Not vFutureKoBKBNetDetailIDSet Is Nothing AndAlso vFutureKoBKBNetDetailIDSet.Count > 0 Then
                        ' A VB Collection is 1-based, so index 1 is the first dragged ID; any
                        ' further IDs do not affect the checks.
                        Dim sKey As String = vFutureKoBKBNetDetailIDSet(1).ToString

                        ' The source detail is looked up in the current KoBKBNet. bSamePrjL has
                        ' already matched that KoBKBNet to the descriptor's IDs.
                        Dim oKoBKBNetDetail As cKoBKBNetDetail = CType(KoProjektFutureSelect.KoBKBNetAktuell.KoBKBNetDetailCol(sKey), cKoBKBNetDetail)
                        'DragPfad
                        srct = oKoBKBNetDetail.Kennung

                        ' A FRENRTyp of Nothing becomes "", so the "Generic FRENR" branch below
                        ' can match it with a plain string comparison.
                        scolt = oKoBKBNetDetail.FRENRTyp
                        If scolt Is Nothing Then scolt = ""

                        ' The source's Pfad and ParentID are kept for the DINNR rules: the path
                        ' suffix test and the refusal to drop onto the current parent.
                        Fullpath = oKoBKBNetDetail.Pfad
                        tprontr = oKoBKBNetDetail.ParentID

                        If srct = "DINNR" Then
                            Try

                                ' For a DINNR source, the depth of its TreeNode is compared with
                                ' the target's depth later. If the cache lookup or the cast to
                                ' TreeNode throws, the drop is refused.
                                iLevelSrct = CType(KoProjektFutureSelect.KoBKBNetAktuell.TvDetailTreeNodeCache(sKey), TreeNode).Level
                            Catch ex As Exception
                                e.Effect = DragDropEffects.None
                                Exit Sub
                            End Try

                        End If

                    End If

                    ' Inside the same project a drop must land on a row; row -1 is refused by the
                    ' Else further down.
                    If row > 0 Then


                        Dim tRow As cKoBKBNetDetail
                        ' The row's RowData is the key into KoBKBNetDetailCol, so tRow is the
                        ' detail shown in the target row.
                        tRow = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(Me.C1FlexGridClassicDetail.get_RowData(row))

                        ' Sources of these first three kinds have no extra same-project
                        ' restrictions and go on to the move/copy decision. The same is true for
                        ' any Kennung that matches none of the branches. PRONR sources, by
                        ' contrast, are always refused.
                        If srct = "FRENR" AndAlso scolt = "POSITION" Then

                        ElseIf srct = "FRENR" AndAlso scolt = "UEBERSCHRIFT" Then

                        ElseIf srct = "ELENR" Then

                        ElseIf srct = "FRENR" AndAlso scolt = "" Then  'Generic FRENR
                            ' A generic FRENR may land on a PRONR row only if HasLos and
                            ' HasBauteil of its KoBKBNetParent are both False. Target rows of
                            ' other kinds than PRONR and LOSNR pass without checks.
                            If tRow.Kennung = "PRONR" Then

                                Dim parent As cKoBKBNet = tRow.KoBKBNetParent

                                If parent.HasLos Then
                                    e.Effect = DragDropEffects.None
                                    Exit Sub
                                ElseIf parent.HasBauteil Then
                                    e.Effect = DragDropEffects.None
                                    Exit Sub
                                End If

                            End If
                            If tRow.Kennung = "LOSNR" Then
                                ' On a LOSNR row, the drop is refused when bHasChildrenfromPosNeu
                                ' reports True for that row.
                                If tRow.KoBKBNetParent.bHasChildrenfromPosNeu(tRow) Then
                                    e.Effect = DragDropEffects.None
                                    Exit Sub
                                End If
                            End If

                        ElseIf srct = "LOSNR" Then
                            ' A LOSNR source is accepted only on a PRONR row.
                            If tRow.Kennung <> "PRONR" Then
                                e.Effect = DragDropEffects.None
                                Exit Sub
                            End If
                        ElseIf srct = "BAUNR" Then
                            ' A BAUNR source is accepted only on PRONR or LOSNR rows; the two
                            ' checks below then test the children of that row.
                            If tRow.Kennung = "PRONR" Or tRow.Kennung = "LOSNR" Then
                            Else
                                e.Effect = DragDropEffects.None
                                Exit Sub
                            End If
                            ' A PRONR target must have no LOSNR children for a BAUNR source.
                            If tRow.Kennung = "PRONR" Then
                                'Haben wir LosNr?
                                If tRow.KoBKBNetParent.bHasChildrenOfKennung(tRow, "LOSNR") Then
                                    e.Effect = DragDropEffects.None
                                    Exit Sub
                                End If
                            End If
                            ' A LOSNR target must have neither DINNR nor FRENR children for a
                            ' BAUNR source.
                            If tRow.Kennung = "LOSNR" Then
                                If tRow.KoBKBNetParent.bHasChildrenOfKennung(tRow, "DINNR") Or tRow.KoBKBNetParent.bHasChildrenOfKennung(tRow, "FRENR") Then
                                    e.Effect = DragDropEffects.None
                                    Exit Sub
                                End If
                            End If
                        ElseIf srct = "DINNR" Then 'Nebeneinander Quelle DIN

                            ' For a DINNR source, the target must sit exactly one tree level above
                            ' it. Example: a source at Level 3 may land on a Level 2 row (3 - 2 =
                            ' 1), but not on a Level 3 sibling (0) or a Level 1 row (2).
                            Dim iLevelTgtct As Integer = 0
                            Dim Frompath As String = "D" & tRow.ID

                            Try

                                ' The target's TreeNode uses the same "D" plus ID key. A target
                                ' without a cache entry, or one that fails the TreeNode cast,
                                ' refuses the drop.
                                iLevelTgtct = CType(KoProjektAktuell.KoBKBNetAktuell.TvDetailTreeNodeCache(Frompath), TreeNode).Level
                            Catch ex As Exception
                                e.Effect = DragDropEffects.None
                                Exit Sub
                            End Try

                            If iLevelSrct - iLevelTgtct <> 1 Then
                                e.Effect = DragDropEffects.None
                                Exit Sub
                            End If

                            ' Dropping onto the source's current parent (its ParentID) is refused,
                            ' so only a different parent at the right depth passes.
                            If tRow.ID = tprontr Then
                                e.Effect = DragDropEffects.None
                                Exit Sub

                            End If
                            ' When the target itself is DINNR, the source's Pfad must end with
                            ' "DINNR__" plus the target's Nr. Example: a target with Nr "31"
                            ' requires a Pfad ending in "DINNR__31"; this is a plain string suffix
                            ' test.
                            If tRow.Kennung = "DINNR" Then
                                Dim sTgtNR As String = tRow.Nr

                                sTgtNR = "DINNR" & "__" & sTgtNR

                                If Not Fullpath.EndsWith(sTgtNR) Then
                                    e.Effect = DragDropEffects.None
                                    Exit Sub
                                End If

                            End If
                        ElseIf srct = "PRONR" Then

                            ' A PRONR source is never accepted within the same project.
                            e.Effect = DragDropEffects.None
                            Exit Sub

                        End If
                    Else
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If
                End If
                ' This condition equals Not bSamePrjL, so exactly one of the two descriptor
                ' branches runs for a given drag. Because the descriptor's KoBKBNet is not the
                ' current one, this branch judges the source only from the descriptor's First*
                ' fields and NachLBoderDIN.
                If (Not bAppIsSource And Not bSamePrjL) Or (bAppIsSource And Not bSamePrjL) Then
                    'kann nne neue KSP werden.
                    Dim oKTNeuDrag1 As cKoBKBNet = KoProjektAktuell.KoBKBNetAktuell

                    Dim zielAppGUID As String = oKPLDragAndDrop.AppGUID
                    Dim zielPrjID As Long = oKPLDragAndDrop.ProID
                    Dim zielKoID As Long = oKPLDragAndDrop.KoID
                    Dim zielKoKTXT1 As String = oKPLDragAndDrop.NachLBoderDIN

                    Dim srcObTyp As String = oKPLDragAndDrop.FirstDetailKennung
                    Dim srcFrenrTyp As String = oKPLDragAndDrop.FirstDetailFRENRTyp
                    Dim srcelenrTyp As String = oKPLDragAndDrop.FirstDetailELENRTyp

                    Dim srcDetaiID As String = oKPLDragAndDrop.DetailIDList


                    ' A drop from another project or instance onto the area below the rows is
                    ' refused, because a target row is needed for the matrix.
                    If bIsDragFromFlex Then
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If
                    ' The target detail is the row's RowData entry. Its KoBKBNetParent supplies
                    ' KTXT1Tgt, which is compared with the descriptor's NachLBoderDIN for DINNR,
                    ' BAUNR and LOSNR sources.
                    Dim oKoBKBNetDetailCache As cKoBKBNetDetail = CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol(Me.C1FlexGridClassicDetail.get_RowData(row)), cKoBKBNetDetail)
                    Dim appGUIDKoA = GlobalAppGUID.ToString

                    Dim prjIDTgt As Long = oKoBKBNetDetailCache.KoBKBNetParent.ProjektID
                    Dim idKTZiel As Long = oKoBKBNetDetailCache.KoBKBNetParent.ID
                    Dim KTXT1Tgt As String = oKoBKBNetDetailCache.KoBKBNetParent.NachLBoderDIN
                    Dim Kennung As String = oKoBKBNetDetailCache.Kennung

                    Dim FrenrTyp As String = oKoBKBNetDetailCache.FRENRTyp
                    Dim ElenrTyp As String = oKoBKBNetDetailCache.ELENRTyp

                    ' scol is the source kind used by the matrix. It is FirstDetailKennung, except
                    ' that a FRENR whose FRENRTyp is "POSITION" or "UEBERSCHRIFT" takes that type.
                    ' Example: FRENR with "POSITION" gives "POSITION"; FRENR with Nothing or any
                    ' other type stays "FRENR".
                    Dim scol As String = srcObTyp
                    If scol = "FRENR" Then
                        If Not srcFrenrTyp Is Nothing Then
                            If srcFrenrTyp = "POSITION" Then
                                scol = "POSITION"
                            End If
                            If srcFrenrTyp = "UEBERSCHRIFT" Then
                                scol = "UEBERSCHRIFT"
                            End If

                        End If
                    End If

                    ' tcol classifies the target row the same way, so both sides are matched
                    ' against the same eight case labels.
                    Dim tcol As String = oKoBKBNetDetailCache.Kennung
                    If tcol = "FRENR" Then
                        If Not oKoBKBNetDetailCache.FRENRTyp Is Nothing Then
                            If oKoBKBNetDetailCache.FRENRTyp = "POSITION" Then
                                tcol = "POSITION"
                            End If
                            If oKoBKBNetDetailCache.FRENRTyp = "UEBERSCHRIFT" Then
                                tcol = "UEBERSCHRIFT"
                            End If

                        End If

                    End If

                    ' allow starts False. Any source or target kind not listed in the cases below,
                    ' and every PRONR source, therefore ends in None.
                    Dim allow As Boolean = False

                    ' The outer cases are source kinds and the inner cases are target kinds.
                    ' Within a case the child checks run in order, and once allow is False no
                    ' further bHasChildrenOfKennung call is made.
                    Select Case scol
                        ' A POSITION source is accepted on POSITION, UEBERSCHRIFT, ELENR, FRENR
                        ' and DINNR rows without checks. On BAUNR, LOSNR and PRONR rows it is
                        ' accepted only if those rows lack the child kinds tested below.
                        Case "POSITION"
                            Select Case tcol
                                Case "POSITION"
                                    allow = True

                                Case "UEBERSCHRIFT"
                                    allow = True

                                Case "ELENR"
                                    allow = True

                                Case "FRENR"
                                    allow = True

                                Case "DINNR"
                                    allow = True

                                ' A BAUNR target is refused when bHasChildrenOfKennung finds DINNR
                                ' children, or FRENR children when called with "" as the third
                                ' argument.
                                Case "BAUNR"
                                    allow = True
                                    'Haben wir Itm drunter?
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "DINNR") Then
                                            allow = False
                                        End If
                                    End If
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR", "") Then
                                            allow = False
                                        End If
                                    End If

                                ' A LOSNR target additionally refuses BAUNR children. The PRONR
                                ' target below refuses LOSNR, BAUNR, DINNR and FRENR children, the
                                ' last again with "" as the third argument.
                                Case "LOSNR"
                                    allow = True

                                    'Haben wir Item / BT drunter?
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "BAUNR") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "DINNR") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR", "") Then
                                            allow = False
                                        End If
                                    End If
                                Case "PRONR"
                                    allow = True
                                    'Haben wir Los drunter?
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "LOSNR") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "BAUNR") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "DINNR") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR", "") Then
                                            allow = False
                                        End If
                                    End If
                            End Select

                        ' UEBERSCHRIFT sources follow exactly the same target table and child
                        ' checks as POSITION sources.
                        Case "UEBERSCHRIFT"
                            Select Case tcol
                                Case "POSITION"
                                    allow = True
                                Case "UEBERSCHRIFT"
                                    allow = True
                                Case "ELENR"
                                    allow = True
                                Case "FRENR"
                                    allow = True

                                Case "DINNR"
                                    allow = True
                                Case "BAUNR"
                                    allow = True
                                    'Haben wir Itm drunter?
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "DINNR") Then
                                            allow = False
                                        End If
                                    End If
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR", "") Then
                                            allow = False
                                        End If
                                    End If
                                Case "LOSNR"
                                    allow = True

                                    'Haben wir Item / BT drunter?
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "BAUNR") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "DINNR") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR", "") Then
                                            allow = False
                                        End If
                                    End If
                                Case "PRONR"
                                    allow = True
                                    'Haben wir Los drunter?
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "LOSNR") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "BAUNR") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "DINNR") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR", "") Then
                                            allow = False
                                        End If
                                    End If
                            End Select
                        ' ELENR sources also follow the same target table and child checks as
                        ' POSITION sources.
                        Case "ELENR"
                            Select Case tcol
                                Case "POSITION"
                                    allow = True
                                Case "UEBERSCHRIFT"
                                    allow = True
                                Case "ELENR"
                                    allow = True
                                Case "FRENR"
                                    allow = True

                                Case "DINNR"
                                    allow = True
                                Case "BAUNR"
                                    allow = True
                                    'Haben wir Itm drunter?
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "DINNR") Then
                                            allow = False
                                        End If
                                    End If
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR", "") Then
                                            allow = False
                                        End If
                                    End If
                                Case "LOSNR"
                                    allow = True

                                    'Haben wir Item / BT drunter?
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "BAUNR") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "DINNR") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR", "") Then
                                            allow = False
                                        End If
                                    End If

                                Case "PRONR"
                                    allow = True
                                    'Haben wir Los drunter?
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "LOSNR") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "BAUNR") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "DINNR") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR", "") Then
                                            allow = False
                                        End If
                                    End If
                            End Select
                        ' This case covers FRENR sources whose FRENRTyp is neither "POSITION" nor
                        ' "UEBERSCHRIFT". They are refused on POSITION, UEBERSCHRIFT and ELENR
                        ' rows, accepted on FRENR and DINNR rows, and accepted on BAUNR, LOSNR and
                        ' PRONR rows only without certain children.
                        Case "FRENR"
                            Select Case tcol
                                Case "POSITION"
                                    allow = False
                                Case "UEBERSCHRIFT"
                                    allow = False
                                Case "ELENR"
                                    allow = False
                                Case "FRENR"
                                    allow = True
                                Case "DINNR"
                                    allow = True

                                Case "BAUNR"
                                    allow = True

                                    If allow = True Then
                                        ' Here FRENR children are tested with "POSITION" as the
                                        ' third argument, along with ELENR children. A LOSNR
                                        ' target also refuses BAUNR children, and a PRONR target
                                        ' also refuses LOSNR children.
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR", "POSITION") Then
                                            allow = False
                                        End If
                                    End If

                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "ELENR") Then
                                            allow = False
                                        End If
                                    End If

                                Case "LOSNR"
                                    allow = True
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR", "POSITION") Then
                                            allow = False
                                        End If
                                    End If
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "ELENR") Then
                                            allow = False
                                        End If
                                    End If
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "BAUNR") Then
                                            allow = False
                                        End If
                                    End If
                                Case "PRONR"
                                    allow = True
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR", "POSITION") Then
                                            allow = False
                                        End If
                                    End If
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "ELENR") Then
                                            allow = False
                                        End If
                                    End If
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "BAUNR") Then
                                            allow = False
                                        End If
                                    End If
                                    If allow = True Then
                                        If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "LOSNR") Then
                                            allow = False
                                        End If
                                    End If
                            End Select

                        ' DINNR sources are accepted only on DINNR, BAUNR, LOSNR or PRONR rows.
                        ' Even there, the descriptor's NachLBoderDIN must equal that of the
                        ' target's KoBKBNet, and the child checks run only after that match.
                        Case "DINNR"
                            Select Case tcol
                                Case "POSITION"
                                    allow = False
                                Case "UEBERSCHRIFT"
                                    allow = False

                                Case "ELENR"
                                    allow = False
                                Case "FRENR"
                                    allow = False
                                Case "DINNR"
                                    allow = False

                                    ' Example: when the descriptor's NachLBoderDIN equals
                                    ' KTXT1Tgt, a DINNR target becomes allowed with no child
                                    ' checks; any difference leaves allow False.
                                    If zielKoKTXT1 = KTXT1Tgt Then allow = True
                                Case "BAUNR"
                                    allow = False

                                    ' After the NachLBoderDIN match, a BAUNR target must have
                                    ' neither FRENR children tested with "POSITION" nor ELENR
                                    ' children. The LOSNR and PRONR targets below add BAUNR, and
                                    ' then LOSNR, to these checks.
                                    If zielKoKTXT1 = KTXT1Tgt Then
                                        allow = True

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR", "POSITION") Then
                                                allow = False
                                            End If
                                        End If

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "ELENR") Then
                                                allow = False
                                            End If
                                        End If

                                    End If
                                Case "LOSNR"
                                    allow = False
                                    If zielKoKTXT1 = KTXT1Tgt Then

                                        allow = True

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR", "POSITION") Then
                                                allow = False
                                            End If
                                        End If

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "ELENR") Then
                                                allow = False
                                            End If
                                        End If

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "BAUNR") Then
                                                allow = False
                                            End If
                                        End If
                                    End If
                                Case "PRONR"
                                    allow = False
                                    If zielKoKTXT1 = KTXT1Tgt Then

                                        allow = True

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR", "POSITION") Then
                                                allow = False
                                            End If
                                        End If

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "ELENR") Then
                                                allow = False
                                            End If
                                        End If

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "BAUNR") Then
                                                allow = False
                                            End If
                                        End If

                                        'Haben wir Los drunter?
                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "LOSNR") Then
                                                allow = False
                                            End If
                                        End If
                                    End If
                            End Select

                        ' BAUNR sources need the same NachLBoderDIN match and are accepted only on
                        ' BAUNR, LOSNR or PRONR rows. In this case FRENR children are tested by
                        ' calling bHasChildrenOfKennung with "FRENR" alone.
                        Case "BAUNR"
                            Select Case tcol
                                Case "POSITION"
                                    allow = False
                                Case "UEBERSCHRIFT"
                                    allow = False
                                Case "ELENR"
                                    allow = False
                                Case "FRENR"
                                    allow = False
                                Case "DINNR"
                                    allow = False
                                Case "BAUNR"
                                    allow = False
                                    ' A BAUNR target needs only the NachLBoderDIN match. A LOSNR
                                    ' target must also lack DINNR, FRENR and ELENR children, and a
                                    ' PRONR target must additionally lack LOSNR children.
                                    If zielKoKTXT1 = KTXT1Tgt Then allow = True
                                Case "LOSNR"
                                    allow = False
                                    If zielKoKTXT1 = KTXT1Tgt Then

                                        allow = True

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "DINNR") Then
                                                allow = False
                                            End If
                                        End If

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR") Then
                                                allow = False
                                            End If
                                        End If

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "ELENR") Then
                                                allow = False
                                            End If
                                        End If
                                    End If
                                Case "PRONR"
                                    allow = False

                                    If zielKoKTXT1 = KTXT1Tgt Then

                                        allow = True
                                        'Haben wir Los drunter?
                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "LOSNR") Then
                                                allow = False
                                            End If
                                        End If

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "DINNR") Then
                                                allow = False
                                            End If
                                        End If

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR") Then
                                                allow = False
                                            End If
                                        End If

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "ELENR") Then
                                                allow = False
                                            End If
                                        End If
                                    End If
                            End Select

                        ' LOSNR sources need the NachLBoderDIN match. They are accepted on LOSNR
                        ' rows as they are, and on PRONR rows only without BAUNR, DINNR, FRENR or
                        ' ELENR children.
                        Case "LOSNR"
                            Select Case tcol
                                Case "POSITION"
                                    allow = False
                                Case "UEBERSCHRIFT"
                                    allow = False
                                Case "ELENR"
                                    allow = False
                                Case "FRENR"
                                    allow = False
                                Case "DINNR"
                                    allow = False
                                Case "BAUNR"
                                    allow = False
                                Case "LOSNR"
                                    allow = False
                                    If zielKoKTXT1 = KTXT1Tgt Then allow = True
                                Case "PRONR"
                                    allow = False

                                    If zielKoKTXT1 = KTXT1Tgt Then

                                        allow = True
                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "BAUNR") Then
                                                allow = False
                                            End If
                                        End If

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "DINNR") Then
                                                allow = False
                                            End If
                                        End If

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "FRENR") Then
                                                allow = False
                                            End If
                                        End If

                                        If allow = True Then
                                            If oKTNeuDrag1.bHasChildrenOfKennung(oKoBKBNetDetailCache, "ELENR") Then
                                                allow = False
                                            End If
                                        End If
                                    End If
                            End Select
                        ' PRONR sources are refused on every target kind; all cases leave allow
                        ' False.
                        Case "PRONR"
                            Select Case tcol
                                Case "POSITION"
                                    allow = False
                                Case "UEBERSCHRIFT"
                                    allow = False
                                Case "ELENR"
                                    allow = False
                                Case "FRENR"
                                    allow = False
                                Case "DINNR"
                                    allow = False
                                Case "BAUNR"
                                    allow = False
                                Case "LOSNR"
                                    allow = False
                                Case "PRONR"
                                    allow = False


                            End Select
                    End Select

                    ' A False result from the matrix ends with None. A True result continues to
                    ' the same move/copy decision as same-project drags.
                    If Not allow Then
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If
                End If


            End If
        Else
            ' Non-text data skips the descriptor logic, so only the clipboard check below can
            ' accept it.
            afv = True
        End If

        'gridbasiertes Dragandrop
        If Not afv Then
            ' Descriptor drags are never accepted when no row is under the pointer.
            If bIsDragFromFlex Then
                e.Effect = DragDropEffects.None
                Exit Sub
            Else
                ' In KeyState, bit 8 is the Ctrl key, so holding Ctrl gives Copy whenever the
                ' source allows Copy. Example: left button plus Ctrl gives a KeyState of 9, and 9
                ' And 8 = 8.
                If ((e.KeyState And 8) = 8) And ((e.AllowedEffect And DragDropEffects.Copy) = DragDropEffects.Copy) Then
                    e.Effect = DragDropEffects.Copy
                    Exit Sub
                Else
                    ' Without Ctrl, Move is shown only for a drag from this instance onto the
                    ' current project and KoBKBNet; every other descriptor drag shows Copy. Both
                    ' outcomes require the source to allow Move, otherwise the result is None even
                    ' if Copy is allowed.
                    If (e.AllowedEffect And DragDropEffects.Move) = DragDropEffects.Move Then
                        If bAppIsSource And bSamePrjL Then
                            e.Effect = DragDropEffects.Move
                            Exit Sub
                        Else
                            e.Effect = DragDropEffects.Copy
                            Exit Sub
                        End If

                    Else
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If
                End If
            End If
        End If

        'AVA-Items, Artikel etc.
        If clsClip Is Nothing Then
            ' clsClip is created on first use and kept in the form field for later DragOver
            ' events.
            clsClip = New bp_Runtime.bp_Clip
        End If
        If Not clsClip Is Nothing Then

            ' The marker stored in the CLIP_SYS area decides the result. Only "LBS", "AVA" and
            ' "ELEMENTENET" lead to an effect; for any other value the handler returns without
            ' assigning e.Effect here.
            Dim sClipData As String = clsClip.GetData(bp_Runtime.enumCLIP_StorageArea.CLIP_SYS)
            If sClipData = "LBS" Or sClipData = "AVA" Or sClipData = "ELEMENTENET" Then
                ' When no row is under the pointer, the result depends on whether the grid's last
                ' row is shown. Over any data row, the result is always Copy.
                If bIsDragFromFlex Then
                    '(4.3.4.9.0) Es kann passieren, dass RowData =Nothing ist.. Es gibt eine Routine, die einfach RowStart zurückgibt.
                    'Zusätzlich prüfen, ob die letzte Zeile markiert ist
                    Dim lastRow As Integer = Me.C1FlexGridClassicDetail.Rows - 1
                    ' tmpret is only passed to Flex_RowIsHiddenByCollapsed; it is not read
                    ' afterwards.
                    Dim tmpret As Integer = 0

                    ' The last row must not be hidden, must lie in the visible area according to
                    ' RowIsVisible, and must not be hidden under a collapsed row according to
                    ' Flex_RowIsHiddenByCollapsed. Example: a last row scrolled out of view gives
                    ' None.
                    If Not C1FlexGridClassicDetail.RowHidden(lastRow) AndAlso C1FlexGridClassicDetail.RowIsVisible(lastRow) AndAlso Not ModC1FlexNetC.Flex_RowIsHiddenByCollapsed(C1FlexGridClassicDetail, lastRow, tmpret, False) Then
                        e.Effect = DragDropEffects.Copy
                        Exit Sub
                    Else
                        e.Effect = DragDropEffects.None
                        Exit Sub
                    End If

                Else
                    ' Over a data row these clipboard markers always give Copy, with no check of
                    ' the row's Kennung.
                    e.Effect = DragDropEffects.Copy
                    Exit Sub
                End If
            End If
        End If

    End Sub
#End Region


End Class
