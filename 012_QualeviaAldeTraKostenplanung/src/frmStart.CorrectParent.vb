' Decides where a dragged node of a cost-planning net may be re-attached when it is dropped onto
' another node, and returns the node that should become its new parent. Source and target each get
' an effective kind: their Kennung, except that a FRENR whose FRENRTyp is "POSITION" or
' "UEBERSCHRIFT" is treated as that type instead. A two-level Select on source kind and then
' target kind picks one of three outcomes: the target's own parent (the source becomes the
' target's sibling), the target itself (the source becomes its child), or Nothing (the drop is
' refused). Some combinations also require both nodes' nets to report the same NachLBoderDIN
' value. Some also require that the target has no children of certain kinds, which is checked
' through the target's owning cKoBKBNet.
Option Strict Off
Option Explicit On

Imports VB_Hilfsfunktionen
Imports bpConstants
Imports System.Data.SqlClient
Imports Microsoft.Vbe.Interop
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid
Imports BPCoreLib
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Imports VB = Microsoft.VisualBasic
Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm




#Region "Private Hilfsfunktionen"


#Region "KoBKBNetDragDrop"

    ''' <summary>
    ''' Returns the new parent for parKoBKBNetDetailQuelle after it is dropped on
    ''' parKoBKBNetDetailZielDroppedOn, or Nothing when the drop is not allowed. The method does not
    ''' move anything itself, so a caller should re-parent only on a non-Nothing result. The result
    ''' comes either from the target's net through GetParent or is the target node itself. For
    ''' example, a POSITION dropped on an ELENR yields the ELENR's parent, while a POSITION dropped
    ''' on a DINNR yields that DINNR.
    ''' </summary>
    Private Function getCorrectParent(parKoBKBNetDetailZielDroppedOn As cKoBKBNetDetail, parKoBKBNetDetailQuelle As cKoBKBNetDetail) As cKoBKBNetDetail


        Dim strKennungQuelle As String
        Dim strKennungZielDroppedOn As String
        Dim strDinNrNachLB_Quelle As String
        Dim strDinNrNachLB_Ziel As String
        ' Starts as Nothing and is only overwritten by an accepted branch. Any combination that
        ' assigns nothing, leaves through Exit Select, or matches no Case therefore returns
        ' Nothing.
        Dim KoBKBNetDetailNewParent As cKoBKBNetDetail = Nothing

        ' Without a source there is nothing to place, so the method returns Nothing at once,
        ' before any property of the source is read.
        If parKoBKBNetDetailQuelle Is Nothing Then
            Return KoBKBNetDetailNewParent
        End If

        ' The effective source kind drives the outer Select, so every comparison below uses this
        ' refined value and not the raw Kennung.
        strKennungQuelle = parKoBKBNetDetailQuelle.Kennung
        'Typ berücksichtigen
        If strKennungQuelle = "FRENR" AndAlso Not parKoBKBNetDetailQuelle.FRENRTyp Is Nothing Then
            If parKoBKBNetDetailQuelle.FRENRTyp = "POSITION" Then strKennungQuelle = "POSITION"
            If parKoBKBNetDetailQuelle.FRENRTyp = "UEBERSCHRIFT" Then strKennungQuelle = "UEBERSCHRIFT"
        End If
        ' The source's owning net must be set here, because its NachLBoderDIN is read before the
        ' target is checked for Nothing. The value is only compared in the branches for DINNR,
        ' BAUNR and LOSNR sources.
        strDinNrNachLB_Quelle = parKoBKBNetDetailQuelle.KoBKBNetParent.NachLBoderDIN

        ' A drop with no target node returns Nothing. The source's net has already been read at
        ' this point.
        If parKoBKBNetDetailZielDroppedOn Is Nothing Then
            Return KoBKBNetDetailNewParent
        End If

        ' The same FRENRTyp refinement is applied to the target, so a typed FRENR target falls
        ' into the POSITION or UEBERSCHRIFT inner cases rather than the FRENR case.
        strKennungZielDroppedOn = parKoBKBNetDetailZielDroppedOn.Kennung
        'Typ berücksichtigen
        If strKennungZielDroppedOn = "FRENR" AndAlso Not parKoBKBNetDetailZielDroppedOn.FRENRTyp Is Nothing Then
            If parKoBKBNetDetailZielDroppedOn.FRENRTyp = "POSITION" Then strKennungZielDroppedOn = "POSITION"
            If parKoBKBNetDetailZielDroppedOn.FRENRTyp = "UEBERSCHRIFT" Then strKennungZielDroppedOn = "UEBERSCHRIFT"
        End If

        ' These locals hold the target and its owning net. Every bHasChildrenOfKennung query below
        ' runs against this net, and the target's NachLBoderDIN is taken from the same net for the
        ' equality checks.
        Dim _parKoBKBNetDetailZielDroppedOn As cKoBKBNetDetail = parKoBKBNetDetailZielDroppedOn
        Dim _parKoBKBNet As cKoBKBNet = parKoBKBNetDetailZielDroppedOn.KoBKBNetParent
        strDinNrNachLB_Ziel = _parKoBKBNet.NachLBoderDIN

        ' The flag records whether the current source/target pair is accepted. It is only read
        ' inside the chosen inner Case, and the returned value depends solely on whether that Case
        ' reaches its assignment.
        Dim blnIstZulaessig As Boolean = False

        ' The outer Select is keyed on what is being dragged and the inner Select on what it was
        ' dropped onto. Both are plain string matches, so a kind is handled only if it is spelled
        ' exactly as listed.
        Select Case strKennungQuelle

            ' POSITION, UEBERSCHRIFT and ELENR sources share the same rule table. Same-level
            ' targets make the source a sibling, FRENR and DINNR targets always adopt it, and
            ' BAUNR, LOSNR and PRONR targets adopt it only when they have no children of certain
            ' kinds.
            Case "POSITION"

                ' This inner Select has no Case Else, so a target kind not listed here leaves the
                ' result at Nothing.
                Select Case strKennungZielDroppedOn

                    ' Dropping onto another POSITION asks the target's net for the target's
                    ' parent. The source therefore lands beside the target under the same parent,
                    ' not beneath it.
                    Case "POSITION"
                        blnIstZulaessig = True
                        ' Exit Select here leaves only the inner Select, which skips the
                        ' assignment. Control then falls to the end of the outer Case and the
                        ' method returns Nothing.
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn.KoBKBNetParent.GetParent(parKoBKBNetDetailZielDroppedOn)
                    ' An UEBERSCHRIFT target is handled like a POSITION target: the source is
                    ' placed under the UEBERSCHRIFT's parent.
                    Case "UEBERSCHRIFT"
                        blnIstZulaessig = True
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn.KoBKBNetParent.GetParent(parKoBKBNetDetailZielDroppedOn)
                    ' An ELENR target also resolves to its parent through GetParent, so a POSITION
                    ' is never nested inside an ELENR by this rule.
                    Case "ELENR"
                        blnIstZulaessig = True
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn.KoBKBNetParent.GetParent(parKoBKBNetDetailZielDroppedOn)
                    ' A FRENR target with no recognised type is not a sibling level for a
                    ' POSITION. It becomes the new parent directly, with no condition on its
                    ' existing children.
                    Case "FRENR"
                        blnIstZulaessig = True
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        'Übernehmen und auf das selbe Niveau setzen wie Parent
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    ' A DINNR target adopts the POSITION unconditionally, just like an untyped
                    ' FRENR target.
                    Case "DINNR"
                        blnIstZulaessig = True
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        'Übernehmen und auf das selbe Niveau setzen wie Parent
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    ' A BAUNR accepts the POSITION only if it does not already have DINNR or FRENR
                    ' children. Example: a BAUNR that already holds a DINNR sets the flag to False
                    ' at the first check, and the result stays Nothing.
                    Case "BAUNR"
                        'Von Geschwister FRENR Position nur zwischen einem abs. Parent BAU und BAUNR akzeptieren
                        blnIstZulaessig = True
                        If blnIstZulaessig Then
                            ' Each check runs only while the flag is still True, so after the
                            ' first failing condition the later bHasChildrenOfKennung calls are
                            ' skipped. Reordering the checks does not change the outcome, because
                            ' all of them must pass.
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "DINNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            ' The FRENR child check here uses the three-argument overload and
                            ' passes the type argument exactly as written.
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR", "") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    ' A LOSNR target must have no BAUNR, DINNR or FRENR children before it can
                    ' adopt the POSITION directly.
                    Case "LOSNR"
                        'Von Geschwister FRENR Position nur zwischen einem abs. Parent DINNR und LOSNR akzeptieren
                        blnIstZulaessig = True

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "BAUNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "DINNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR", "") Then
                                blnIstZulaessig = False
                            End If
                        End If


                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    ' A PRONR target adds a LOSNR check to the LOSNR list. It adopts the POSITION
                    ' only when none of LOSNR, BAUNR, DINNR or FRENR (three-argument form)
                    ' children exist under it.
                    Case "PRONR"
                        blnIstZulaessig = True

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "LOSNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "BAUNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "DINNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR", "") Then
                                blnIstZulaessig = False
                            End If
                        End If
                        ' If any of the four child checks failed, Exit Select skips the assignment
                        ' and the drop is refused.
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                End Select

            ' An UEBERSCHRIFT source follows exactly the same target table as a POSITION source. A
            ' change to one of these two branches, or to the ELENR branch, usually needs to be
            ' made in all three to keep them consistent.
            Case "UEBERSCHRIFT"

                Select Case strKennungZielDroppedOn

                    Case "POSITION"
                        blnIstZulaessig = True
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        ' Dropping an UEBERSCHRIFT onto a POSITION puts it under the POSITION's
                        ' parent, as a sibling of that POSITION.
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn.KoBKBNetParent.GetParent(parKoBKBNetDetailZielDroppedOn)
                    Case "UEBERSCHRIFT"
                        blnIstZulaessig = True
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn.KoBKBNetParent.GetParent(parKoBKBNetDetailZielDroppedOn)
                    Case "ELENR"
                        blnIstZulaessig = True
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn.KoBKBNetParent.GetParent(parKoBKBNetDetailZielDroppedOn)
                    ' A FRENR or DINNR target adopts the UEBERSCHRIFT directly, with no child
                    ' checks.
                    Case "FRENR"
                        blnIstZulaessig = True
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        'Übernehmen und auf das selbe Niveau setzen wie Parent
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    Case "DINNR"
                        blnIstZulaessig = True
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        'Übernehmen und auf das selbe Niveau setzen wie Parent
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    ' The BAUNR rule is the same as for POSITION sources: it is blocked by
                    ' existing DINNR or FRENR children.
                    Case "BAUNR"
                        'Von Geschwister FRENR Position nur zwischen einem abs. Parent BAU und BAUNR akzeptieren
                        blnIstZulaessig = True


                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "DINNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR", "") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    ' The LOSNR rule is blocked by BAUNR, DINNR or FRENR children. This is the
                    ' same list used for POSITION sources.
                    Case "LOSNR"
                        'Von Geschwister FRENR Position nur zwischen einem abs. Parent DINNR und LOSNR akzeptieren
                        blnIstZulaessig = True

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "BAUNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "DINNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR", "") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    ' The PRONR rule is blocked by LOSNR, BAUNR, DINNR or FRENR children.
                    Case "PRONR"
                        blnIstZulaessig = True

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "LOSNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "BAUNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "DINNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR", "") Then
                                blnIstZulaessig = False
                            End If
                        End If
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                End Select

            ' An ELENR source uses the same rule table as POSITION and UEBERSCHRIFT. Same-level
            ' targets give the target's parent, and higher-level targets adopt it subject to the
            ' child checks below.
            Case "ELENR"


                Select Case strKennungZielDroppedOn

                    Case "POSITION"
                        blnIstZulaessig = True
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        ' An ELENR dropped on a POSITION, an UEBERSCHRIFT or another ELENR is
                        ' placed under that target's parent, so all three kinds end up as
                        ' siblings.
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn.KoBKBNetParent.GetParent(parKoBKBNetDetailZielDroppedOn)
                    Case "UEBERSCHRIFT"
                        blnIstZulaessig = True
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn.KoBKBNetParent.GetParent(parKoBKBNetDetailZielDroppedOn)
                    Case "ELENR"
                        blnIstZulaessig = True
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn.KoBKBNetParent.GetParent(parKoBKBNetDetailZielDroppedOn)
                    ' An untyped FRENR target or a DINNR target takes the ELENR as a direct child.
                    Case "FRENR"
                        blnIstZulaessig = True
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        'Übernehmen und auf das selbe Niveau setzen wie Parent
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    Case "DINNR"
                        blnIstZulaessig = True
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        'Übernehmen und auf das selbe Niveau setzen wie Parent
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    ' A BAUNR target adopts the ELENR unless it already has DINNR or FRENR
                    ' children.
                    Case "BAUNR"
                        'Von Geschwister FRENR Position nur zwischen einem abs. Parent BAU und BAUNR akzeptieren
                        blnIstZulaessig = True


                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "DINNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR", "") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    ' A LOSNR target adopts the ELENR unless it already has BAUNR, DINNR or FRENR
                    ' children.
                    Case "LOSNR"
                        'Von Geschwister FRENR Position nur zwischen einem abs. Parent DINNR und LOSNR akzeptieren
                        blnIstZulaessig = True

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "BAUNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "DINNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR", "") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    ' A PRONR target adopts the ELENR unless it already has LOSNR, BAUNR, DINNR or
                    ' FRENR children.
                    Case "PRONR"
                        blnIstZulaessig = True

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "LOSNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "BAUNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "DINNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR", "") Then
                                blnIstZulaessig = False
                            End If
                        End If
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                End Select
                'end case elenr

            Case "FRENR"

                ' This branch is reached only by a FRENR source that was not refined to POSITION
                ' or UEBERSCHRIFT. Its child checks look for FRENR children of type "POSITION" and
                ' for ELENR children, rather than the DINNR and FRENR checks used above.
                Select Case strKennungZielDroppedOn
                    ' A FRENR cannot be dropped onto a POSITION, an UEBERSCHRIFT or an ELENR.
                    ' These cases set the result to Nothing explicitly, which is the same as
                    ' leaving it unchanged.
                    Case "POSITION"
                        blnIstZulaessig = False

                        KoBKBNetDetailNewParent = Nothing
                    Case "UEBERSCHRIFT"
                        blnIstZulaessig = False

                        KoBKBNetDetailNewParent = Nothing
                    Case "ELENR"
                        blnIstZulaessig = False

                        KoBKBNetDetailNewParent = Nothing
                    ' An untyped FRENR target or a DINNR target adopts the dragged FRENR directly,
                    ' with no child checks.
                    Case "FRENR"
                        blnIstZulaessig = True
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        'Übernehmen und auf das selbe Niveau setzen wie Parent
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    Case "DINNR"
                        blnIstZulaessig = True

                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        'Übernehmen und auf das selbe Niveau setzen wie Parent
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    ' A BAUNR adopts the FRENR only if it has no FRENR children of type "POSITION"
                    ' and no ELENR children. Example: a BAUNR holding one ELENR passes the first
                    ' check, fails the second, and the result is Nothing.
                    Case "BAUNR"
                        'Von Geschwister FRENR Position nur zwischen einem abs. Parent BAU und BAUNR akzeptieren
                        blnIstZulaessig = True

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR", "POSITION") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "ELENR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    ' A LOSNR target uses the BAUNR checks plus a BAUNR-children check, so a LOSNR
                    ' that already contains a BAUNR refuses the FRENR.
                    Case "LOSNR"
                        'Von Geschwister FRENR Position nur zwischen einem abs. Parent DINNR und LOSNR akzeptieren
                        blnIstZulaessig = True


                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR", "POSITION") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "ELENR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "BAUNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    ' A PRONR target adds a LOSNR check to the four conditions. It needs no
                    ' "POSITION"-typed FRENR, no ELENR, no BAUNR and no LOSNR children.
                    Case "PRONR"
                        blnIstZulaessig = True

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR", "POSITION") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "ELENR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "BAUNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If blnIstZulaessig Then
                            If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "LOSNR") Then
                                blnIstZulaessig = False
                            End If
                        End If

                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                End Select


            ' A DINNR source is accepted only by DINNR, BAUNR, LOSNR or PRONR targets. In each of
            ' these, both nets' NachLBoderDIN values must first be equal.
            Case "DINNR"
                Select Case strKennungZielDroppedOn

                    ' Every target kind below DINNR in this table refuses a DINNR source outright,
                    ' regardless of the nets involved.
                    Case "POSITION"
                        blnIstZulaessig = False

                        KoBKBNetDetailNewParent = Nothing
                    Case "UEBERSCHRIFT"
                        blnIstZulaessig = False

                        KoBKBNetDetailNewParent = Nothing
                    Case "ELENR"
                        blnIstZulaessig = False

                        KoBKBNetDetailNewParent = Nothing
                    Case "FRENR"
                        blnIstZulaessig = False

                        KoBKBNetDetailNewParent = Nothing
                    Case "DINNR"
                        blnIstZulaessig = False
                        ' The DINNR-to-DINNR drop depends only on both nets reporting the same
                        ' NachLBoderDIN string. Example: if the source net reports "X" and the
                        ' target net reports "Y", the flag stays False and the result is Nothing.
                        ' Unlike the same-level drops for other kinds, an accepted drop makes the
                        ' target DINNR the new parent, not its parent.
                        If strDinNrNachLB_Quelle = strDinNrNachLB_Ziel Then blnIstZulaessig = True

                        If Not blnIstZulaessig Then
                            Exit Select
                        End If
                        'Übernehmen und auf das selbe Niveau setzen wie Parent
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn

                    Case "BAUNR"


                        'Von Geschwister FRENR Position nur zwischen einem abs. Parent BAU und BAUNR akzeptieren
                        blnIstZulaessig = False
                        ' The child checks are nested inside the equality test, so a mismatched
                        ' NachLBoderDIN refuses the drop without querying the target's children at
                        ' all.
                        If strDinNrNachLB_Quelle = strDinNrNachLB_Ziel Then
                            blnIstZulaessig = True

                            If blnIstZulaessig Then
                                ' For a DINNR source, a BAUNR target is blocked by FRENR children
                                ' of type "POSITION" or by ELENR children. These are the same
                                ' checks used for an untyped FRENR source.
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR", "POSITION") Then
                                    blnIstZulaessig = False
                                End If
                            End If


                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "ELENR") Then
                                    blnIstZulaessig = False
                                End If
                            End If

                        End If

                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    Case "LOSNR"
                        'Von Geschwister FRENR Position nur zwischen einem abs. Parent DINNR und LOSNR akzeptieren
                        blnIstZulaessig = False
                        ' A LOSNR target additionally rejects the DINNR when it already has BAUNR
                        ' children.
                        If strDinNrNachLB_Quelle = strDinNrNachLB_Ziel Then
                            blnIstZulaessig = True

                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR", "POSITION") Then
                                    blnIstZulaessig = False
                                End If
                            End If


                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "ELENR") Then
                                    blnIstZulaessig = False
                                End If
                            End If

                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "BAUNR") Then
                                    blnIstZulaessig = False
                                End If
                            End If

                        End If


                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    Case "PRONR"
                        blnIstZulaessig = False
                        ' A PRONR target requires the equal NachLBoderDIN plus the absence of
                        ' "POSITION"-typed FRENR, ELENR, BAUNR and LOSNR children. Each check is
                        ' skipped once one of them has failed.
                        If strDinNrNachLB_Quelle = strDinNrNachLB_Ziel Then
                            blnIstZulaessig = True

                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR", "POSITION") Then
                                    blnIstZulaessig = False
                                End If
                            End If


                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "ELENR") Then
                                    blnIstZulaessig = False
                                End If
                            End If

                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "BAUNR") Then
                                    blnIstZulaessig = False
                                End If
                            End If

                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "LOSNR") Then
                                    blnIstZulaessig = False
                                End If
                            End If

                        End If

                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                End Select


            ' A BAUNR source may be dropped only onto BAUNR, LOSNR or PRONR targets whose net has
            ' the same NachLBoderDIN. Its FRENR child check uses the two-argument overload.
            Case "BAUNR"
                Select Case strKennungZielDroppedOn

                    ' Targets of kind POSITION, UEBERSCHRIFT, ELENR, FRENR or DINNR always refuse
                    ' a BAUNR.
                    Case "POSITION"
                        blnIstZulaessig = False

                        KoBKBNetDetailNewParent = Nothing
                    Case "UEBERSCHRIFT"
                        blnIstZulaessig = False

                        KoBKBNetDetailNewParent = Nothing
                    Case "ELENR"
                        blnIstZulaessig = False

                        KoBKBNetDetailNewParent = Nothing
                    Case "FRENR"
                        blnIstZulaessig = False

                        KoBKBNetDetailNewParent = Nothing
                    Case "DINNR"
                        blnIstZulaessig = False

                        KoBKBNetDetailNewParent = Nothing
                    Case "BAUNR"
                        'Von Geschwister FRENR Position nur zwischen einem abs. Parent BAU und BAUNR akzeptieren
                        blnIstZulaessig = False
                        ' A BAUNR-to-BAUNR drop needs no child checks, only equal NachLBoderDIN
                        ' values.
                        If strDinNrNachLB_Quelle = strDinNrNachLB_Ziel Then
                            blnIstZulaessig = True
                        End If
                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        ' An accepted BAUNR-to-BAUNR drop uses GetParent, so the dragged BAUNR
                        ' becomes a sibling of the target rather than its child.
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn.KoBKBNetParent.GetParent(parKoBKBNetDetailZielDroppedOn)
                    Case "LOSNR"
                        'Von Geschwister FRENR Position nur zwischen einem abs. Parent DINNR und LOSNR akzeptieren
                        blnIstZulaessig = False
                        ' A LOSNR target adopts the BAUNR only with equal NachLBoderDIN and no
                        ' DINNR, FRENR or ELENR children.
                        If strDinNrNachLB_Quelle = strDinNrNachLB_Ziel Then
                            blnIstZulaessig = True


                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "DINNR") Then
                                    blnIstZulaessig = False
                                End If
                            End If


                            If blnIstZulaessig Then
                                ' This FRENR check passes no type argument, unlike the
                                ' three-argument calls used for the lower-level sources.
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR") Then
                                    blnIstZulaessig = False
                                End If
                            End If

                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "ELENR") Then
                                    blnIstZulaessig = False
                                End If
                            End If

                        End If


                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                    Case "PRONR"
                        blnIstZulaessig = False
                        ' A PRONR target adds a LOSNR-children check to the LOSNR target's
                        ' conditions before it becomes the new parent.
                        If strDinNrNachLB_Quelle = strDinNrNachLB_Ziel Then
                            blnIstZulaessig = True

                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "LOSNR") Then
                                    blnIstZulaessig = False
                                End If
                            End If

                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "DINNR") Then
                                    blnIstZulaessig = False
                                End If
                            End If

                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR") Then
                                    blnIstZulaessig = False
                                End If
                            End If

                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "ELENR") Then
                                    blnIstZulaessig = False
                                End If
                            End If

                        End If


                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn

                End Select

            ' A LOSNR source is accepted only by a LOSNR target (as a sibling) or by a PRONR
            ' target (as a child), and both cases require equal NachLBoderDIN.
            Case "LOSNR"
                Select Case strKennungZielDroppedOn

                    Case "POSITION"
                        blnIstZulaessig = False
                        KoBKBNetDetailNewParent = Nothing
                    Case "UEBERSCHRIFT"
                        blnIstZulaessig = False
                        KoBKBNetDetailNewParent = Nothing
                    Case "ELENR"
                        blnIstZulaessig = False
                        KoBKBNetDetailNewParent = Nothing
                    Case "FRENR"
                        blnIstZulaessig = False
                        KoBKBNetDetailNewParent = Nothing
                    Case "DINNR"
                        blnIstZulaessig = False
                        KoBKBNetDetailNewParent = Nothing
                    ' A BAUNR target never accepts a LOSNR. This case only clears the flag and
                    ' assigns nothing, so the result stays Nothing.
                    Case "BAUNR"
                        'Von Geschwister FRENR Position nur zwischen einem abs. Parent BAU und BAUNR akzeptieren
                        blnIstZulaessig = False
                    Case "LOSNR"
                        'Von Geschwister FRENR Position nur zwischen einem abs. Parent DINNR und LOSNR akzeptieren
                        blnIstZulaessig = False
                        ' For a LOSNR dropped on a LOSNR, equal NachLBoderDIN is the only
                        ' condition.
                        If strDinNrNachLB_Quelle = strDinNrNachLB_Ziel Then
                            blnIstZulaessig = True
                        End If

                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        ' An accepted LOSNR-to-LOSNR drop places the source under the target
                        ' LOSNR's parent.
                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn.KoBKBNetParent.GetParent(parKoBKBNetDetailZielDroppedOn)
                    Case "PRONR"
                        blnIstZulaessig = False
                        ' A PRONR target adopts the LOSNR only if the nets match and it has no
                        ' BAUNR, DINNR, FRENR (two-argument form) or ELENR children.
                        If strDinNrNachLB_Quelle = strDinNrNachLB_Ziel Then
                            blnIstZulaessig = True


                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "BAUNR") Then
                                    blnIstZulaessig = False
                                End If
                            End If


                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "DINNR") Then
                                    blnIstZulaessig = False
                                End If
                            End If

                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "FRENR") Then
                                    blnIstZulaessig = False
                                End If
                            End If

                            If blnIstZulaessig Then
                                If _parKoBKBNet.bHasChildrenOfKennung(_parKoBKBNetDetailZielDroppedOn, "ELENR") Then
                                    blnIstZulaessig = False
                                End If
                            End If

                        End If

                        If Not blnIstZulaessig Then
                            Exit Select
                        End If

                        KoBKBNetDetailNewParent = parKoBKBNetDetailZielDroppedOn
                End Select

            ' A PRONR source is refused for every target kind, including another PRONR, so
            ' dragging a PRONR never yields a new parent.
            Case "PRONR"

                Select Case strKennungZielDroppedOn

                    Case "POSITION"
                        blnIstZulaessig = False
                        KoBKBNetDetailNewParent = Nothing

                    Case "UEBERSCHRIFT"
                        blnIstZulaessig = False
                        KoBKBNetDetailNewParent = Nothing

                    Case "ELENR"
                        blnIstZulaessig = False
                        KoBKBNetDetailNewParent = Nothing

                    Case "FRENR"
                        blnIstZulaessig = False
                        KoBKBNetDetailNewParent = Nothing

                    Case "DINNR"
                        blnIstZulaessig = False
                        KoBKBNetDetailNewParent = Nothing

                    Case "BAUNR"
                        blnIstZulaessig = False
                        KoBKBNetDetailNewParent = Nothing

                    Case "LOSNR"
                        blnIstZulaessig = False
                        KoBKBNetDetailNewParent = Nothing

                    Case "PRONR"
                        blnIstZulaessig = False
                        KoBKBNetDetailNewParent = Nothing

                End Select

            ' Any other source kind, such as a Kennung not listed in the outer Select, falls
            ' through here without assignment and returns Nothing.
            Case Else

        End Select
    ' Returns Nothing for every refused, unmatched or early-exited combination. Otherwise it
    ' returns the target or the target's parent, chosen by the branch that reached its assignment.
    Return KoBKBNetDetailNewParent
    End Function

#End Region

#End Region

End Class
