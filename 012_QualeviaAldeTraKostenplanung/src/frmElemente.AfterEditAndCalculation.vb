' Writes a cell edited in the grid C1FlexRootElementDetail back into the matching detail object of
' the current estimate schaetzungAktuell, checking numbers and dimensions and keeping factor,
' price and unit price consistent. Edits that affect values trigger doNewCalc. It recalculates the
' edited detail, then rolls child prices up through each parent marked "ELENR" and saves each one.
' The root unit price is formatted on the calling thread and handed to a new thread, which
' marshals it back to the UI thread for txtELERootEP. A mouse-enter handler builds a tooltip that
' counts the descendants of the selected row by element type.
Imports System.Math
Imports System.Threading
Imports System.Threading.Thread
Imports VB = Microsoft.VisualBasic


Partial Public Class frmElemente
    Inherits System.Windows.Forms.Form

#Region "Deklarationen"

#End Region

#Region "Eigenschaften"

#End Region

#Region "Funktionen / Methoden"
    ''' <summary>
    ''' Returns True only when a duplicate number is rejected, and that early return skips saving,
    ''' recalculation and refresh; every other path returns False. parComeFromFaktorSave suppresses
    ''' the question about deleting the stored factor approach when the factor changes, and
    ''' parNoRefresh skips refresh_flex at the end.
    ''' </summary>
    Public Function flexDetailAfterEdit(ByVal parEditRow As Integer, ByVal parEditCol As Integer, ByVal parComeFromFaktorSave As Boolean, ByVal parNoRefresh As Boolean) As Boolean

        Dim returnedValue As Boolean = False

        Dim changedSchaetzung As cKoBKBNet
        Dim changedBKBNetDetail As cKoBKBNetDetail
        Dim newDimension As String
        Dim neuesPosTyp As String
        ' Set by the value-bearing columns: clearing a dimension, factor, element price, EP, and a
        ' position type whose OhneGP flag changes. When True, the parent chain is recalculated
        ' after the detail is saved.
        Dim recalc As Boolean = False

        With Me.C1FlexRootElementDetail
            '-> Key in Variable eintragen name steht oben in Row
            Dim schaetzungsDetailElementID As String = .RowData(parEditRow)

            changedSchaetzung = Me.schaetzungAktuell

            changedBKBNetDetail = changedSchaetzung.KoBKBNetDetailCol.Item(schaetzungsDetailElementID)

            Dim colname As String = .ColKey(parEditCol)

            ' If the key from RowData yields no detail, nothing is changed, saved or refreshed and
            ' False is returned.
            If Not changedBKBNetDetail Is Nothing Then

                Select Case colname

                    ' Numbers must be unique among the direct children of the same parent; both
                    ' sides are trimmed and the edited detail itself is skipped by ID. Example:
                    ' siblings "1.1" and "1.2"; typing " 1.2 " on a third sibling trims to "1.2",
                    ' matches, shows the message and puts the old number back into the cell.
                    Case "NR"
                        Dim newNr As String = .TextMatrix(parEditRow, parEditCol).Trim
                        Dim parentDetail As cKoBKBNetDetail = changedSchaetzung.GetParent(changedBKBNetDetail)
                        Dim sameLevelArr As Collection = changedSchaetzung.getAllDirectChildsBKBNetDetail(parentDetail)
                        Dim found As Boolean = False
                        Dim checkNet As cKoBKBNetDetail
                        For Each checkNet In sameLevelArr
                            If checkNet.ID <> changedBKBNetDetail.ID Then
                                If checkNet.Nr.Trim = newNr Then
                                    found = True
                                    Exit For
                                End If
                            End If
                        Next
                        If found = True Then
                            MsgBox(ModAllgTranNet.Trt("Nummer schon vorhanden!") & vbNewLine & _
                                   ModAllgTranNet.Trt("Abändern nicht möglich."), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, ModAllgTranNet.Trt("Nummer ändern"))
                            .TextMatrix(parEditRow, parEditCol) = changedBKBNetDetail.Nr
                            returnedValue = True
                            Return returnedValue
                        End If
                        changedBKBNetDetail.Nr = .TextMatrix(parEditRow, parEditCol).Trim
                        ' Number, label, LB and DIN number edits mark the form dirty through
                        ' mvarIsDirty only when the edited detail is the root element.
                        If changedBKBNetDetail.DetailIsROOTELEMENT Then
                            Me.mvarIsDirty = True
                        End If

                    Case "BEZEICHNUNG"
                        changedBKBNetDetail.Bezeichnung = .TextMatrix(parEditRow, parEditCol)
                        If changedBKBNetDetail.DetailIsROOTELEMENT Then
                            Me.mvarIsDirty = True
                        End If

                    Case "DIMENSION"
                        newDimension = .TextMatrix(parEditRow, parEditCol)
                        ' WhatIsDimension maps the typed text to a code: -1, 0 and 3 are accepted,
                        ' while 1 and 2 are rejected with a message about a Kennwert or a percent
                        ' sign and the old dimension is restored in the cell.
                        Dim iTestKWGP As Integer = changedSchaetzung.WhatIsDimension(newDimension)
                        Select Case iTestKWGP
                            Case -1, 0, 3
                                If iTestKWGP = -1 Then
                                    ' Values are emptied only for code -1 combined with the clear
                                    ' marker "<WERTE LÖSCHEN>" as returned by Trt. If a stored
                                    ' factor approach exists (ELEFaktorKZ), the user must confirm
                                    ' first, and declining restores the previous dimension text.
                                    If newDimension = ModAllgTranNet.Trt("<WERTE LÖSCHEN>") Then
                                        If changedBKBNetDetail.ELEFaktorKZ Then
                                            ' The BeforeEdit handler is detached while the dialog
                                            ' is open and the cell is rewritten, so those steps
                                            ' cannot run C1FlexRootElementDetail_BeforeEdit; it is
                                            ' attached again after either answer.
                                            RemoveHandler Me.C1FlexRootElementDetail.BeforeEdit, AddressOf C1FlexRootElementDetail_BeforeEdit
                                            If MsgBox(ModAllgTranNet.Trt("Soll der hinterlegte Faktoransatz gelöscht werden? Fortfahren und Massen löschen?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, ModAllgTranNet.Trt("Faktoransatz löschen")) = MsgBoxResult.Yes Then
                                                ' Clearing removes the stored factor calculation and
                                                ' zeroes quantity, element price, factor, EP and
                                                ' both totals. It then requests a recalculation so
                                                ' that parents lose this detail's share of their
                                                ' price.
                                                Me.ELEFaktorMassenLoeschen(changedBKBNetDetail)
                                                changedBKBNetDetail.EP = 0
                                                changedBKBNetDetail.Menge = 0
                                                changedBKBNetDetail.ELEPreis = 0
                                                changedBKBNetDetail.ELEFaktor = 0
                                                changedBKBNetDetail.GPSchaetz = 0
                                                changedBKBNetDetail.GPBudget = 0
                                                recalc = True
                                            Else
                                                .TextMatrix(parEditRow, parEditCol) = changedBKBNetDetail.Dimension
                                                newDimension = changedBKBNetDetail.Dimension
                                            End If
                                            AddHandler Me.C1FlexRootElementDetail.BeforeEdit, AddressOf C1FlexRootElementDetail_BeforeEdit
                                        Else
                                            ' Without a stored factor approach the same values are
                                            ' zeroed without asking.
                                            changedBKBNetDetail.EP = 0
                                            changedBKBNetDetail.Menge = 0
                                            changedBKBNetDetail.ELEPreis = 0
                                            changedBKBNetDetail.ELEFaktor = 0
                                            changedBKBNetDetail.GPSchaetz = 0
                                            changedBKBNetDetail.GPBudget = 0
                                            recalc = True
                                        End If
                                    End If
                                End If
                                ' The grid shows an empty dimension for codes -1 and 3 and the
                                ' typed text for code 0.
                                If iTestKWGP = -1 Or iTestKWGP = 3 Then '3 = KG
                                    .TextMatrix(parEditRow, .ColIndex("DIMENSION")) = ""
                                Else
                                    .TextMatrix(parEditRow, .ColIndex("DIMENSION")) = newDimension
                                End If

                            Case 1
                                MsgBox(ModAllgTranNet.Trt("Hier kann als Dimension kein Kennwert eingegeben werden!"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, ModAllgTranNet.Trt("Dimensionseingabe"))
                                RemoveHandler Me.C1FlexRootElementDetail.BeforeEdit, AddressOf C1FlexRootElementDetail_BeforeEdit
                                .TextMatrix(parEditRow, parEditCol) = changedBKBNetDetail.Dimension
                                newDimension = changedBKBNetDetail.Dimension
                                AddHandler Me.C1FlexRootElementDetail.BeforeEdit, AddressOf C1FlexRootElementDetail_BeforeEdit

                            Case 2
                                MsgBox(ModAllgTranNet.Trt("Hier kann als Dimension kein Prozentzeichen eingegeben werden!"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, ModAllgTranNet.Trt("Dimensionseingabe"))
                                RemoveHandler Me.C1FlexRootElementDetail.BeforeEdit, AddressOf C1FlexRootElementDetail_BeforeEdit
                                .TextMatrix(parEditRow, parEditCol) = changedBKBNetDetail.Dimension
                                newDimension = changedBKBNetDetail.Dimension
                                AddHandler Me.C1FlexRootElementDetail.BeforeEdit, AddressOf C1FlexRootElementDetail_BeforeEdit


                        End Select

                        ' The stored dimension becomes empty when newDimension still holds the
                        ' clear marker, otherwise it is the trimmed text. For rejected codes
                        ' newDimension already holds the old value, so the stored dimension stays
                        ' the same.
                        changedBKBNetDetail.Dimension = IIf(newDimension = ModAllgTranNet.Trt("<WERTE LÖSCHEN>"), "", newDimension.Trim).ToString

                    Case "ELEFAKTOR"
                        ' The confirmation appears only when a stored factor approach exists, the
                        ' grid value differs from the current factor and the call does not come
                        ' from saving the factor approach. Declining keeps the old factor and
                        ' skips the recalculation, but WertChanged is still set.
                        If (changedBKBNetDetail.ELEFaktorKZ And Not changedBKBNetDetail.ELEFaktor = .ValueMatrix(parEditRow, parEditCol)) And parComeFromFaktorSave = False Then
                            RemoveHandler Me.C1FlexRootElementDetail.BeforeEdit, AddressOf C1FlexRootElementDetail_BeforeEdit
                            If MsgBox(ModAllgTranNet.Trt("Soll der hinterlegte Faktoransatz gelöscht werden? Fortfahren und Ansatz löschen?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, ModAllgTranNet.Trt("Faktoransatz löschen")) = MsgBoxResult.Yes Then
                                Me.ELEFaktorMassenLoeschen(changedBKBNetDetail)
                                ' The factor is rounded to three decimals away from zero and EP is
                                ' derived from it before doNewCalc runs. Example: input 0.0625
                                ' becomes 0.063, and with ELEPreis 80 the EP becomes 5.04.
                                changedBKBNetDetail.ELEFaktor = Math.Round(CType(.ValueMatrix(parEditRow, parEditCol).ToString, Double), 3, MidpointRounding.AwayFromZero)
                                changedBKBNetDetail.EP = changedBKBNetDetail.ELEFaktor * changedBKBNetDetail.ELEPreis
                                recalc = True
                                changedBKBNetDetail.WertChanged = True
                            Else
                                changedBKBNetDetail.WertChanged = True
                            End If
                            AddHandler Me.C1FlexRootElementDetail.BeforeEdit, AddressOf C1FlexRootElementDetail_BeforeEdit
                        Else
                            changedBKBNetDetail.ELEFaktor = Math.Round(CType(.ValueMatrix(parEditRow, parEditCol).ToString, Double), 3, MidpointRounding.AwayFromZero)
                            changedBKBNetDetail.EP = changedBKBNetDetail.ELEFaktor * changedBKBNetDetail.ELEPreis
                            recalc = True
                            changedBKBNetDetail.WertChanged = True
                        End If


                    Case "ELEFAKTORKZ"
                        ' The cell text goes through VB's Boolean conversion, so "True"/"False"
                        ' and numeric text are accepted, while other text throws.
                        changedBKBNetDetail.ELEFaktorKZ = CType(.TextMatrix(parEditRow, parEditCol).ToString, Boolean)

                    Case "ELEPREIS"
                        ' The element price is rounded away from zero to MYDigitsEP4Detail
                        ' decimals. EP = factor × price is rounded with Math.Round's default
                        ' to-even rule to MYDigitsEP decimals. Example if MYDigitsEP were 2:
                        ' factor 0.5 and price 0.25 give 0.125, stored as 0.12.
                        Dim newPreis As Decimal = Math.Round(CType(.ValueMatrix(parEditRow, parEditCol).ToString, Decimal), MYDigitsEP4Detail, MidpointRounding.AwayFromZero)
                        changedBKBNetDetail.ELEPreis = newPreis
                        changedBKBNetDetail.EP = Math.Round(CType((changedBKBNetDetail.ELEFaktor * changedBKBNetDetail.ELEPreis), Decimal), modKoFunc.MYDigitsEP)
                        recalc = True
                        changedBKBNetDetail.WertChanged = True

                    ' EP is entered directly and rounded to even at MYDigitsEP decimals. When both
                    ' ELEPreis and EP are non-zero, the factor is back-derived, unrounded, as EP /
                    ' ELEPreis. Example: EP 50 and ELEPreis 20 set the factor to 2.5; if either
                    ' value is zero the factor is kept.
                    Case "EP"
                        recalc = True
                        changedBKBNetDetail.EP = CType(Math.Round(CType(.ValueMatrix(parEditRow, parEditCol).ToString, Decimal), modKoFunc.MYDigitsEP), Decimal)
                        If changedBKBNetDetail.ELEPreis <> 0 And changedBKBNetDetail.EP <> 0 Then
                            changedBKBNetDetail.ELEFaktor = CType(changedBKBNetDetail.EP / changedBKBNetDetail.ELEPreis, Double)
                        End If
                    Case "BEMERKUNG"
                        changedBKBNetDetail.Bemerkung = .TextMatrix(parEditRow, parEditCol)

                    Case "LBNR"
                        changedBKBNetDetail.LBNr = .TextMatrix(parEditRow, parEditCol)
                        If changedBKBNetDetail.DetailIsROOTELEMENT Then
                            Me.mvarIsDirty = True
                        End If

                    Case "DIN06NR"
                        changedBKBNetDetail.DIN06Nr = .TextMatrix(parEditRow, parEditCol)
                        If changedBKBNetDetail.DetailIsROOTELEMENT Then
                            Me.mvarIsDirty = True
                        End If

                    Case "DIN18NR"
                        changedBKBNetDetail.DIN18Nr = .TextMatrix(parEditRow, parEditCol)
                        If changedBKBNetDetail.DetailIsROOTELEMENT Then
                            Me.mvarIsDirty = True
                        End If

                    Case "DINFREINR"
                        changedBKBNetDetail.DINFreiNr = .TextMatrix(parEditRow, parEditCol)
                        If changedBKBNetDetail.DetailIsROOTELEMENT Then
                            Me.mvarIsDirty = True
                        End If

                    Case "POSTYP"
                        ' Position types apply only to details with Kennung "ELENR"; other rows
                        ' keep their PosTyp but are still saved below.
                        If changedBKBNetDetail.Kennung = "ELENR" Then
                            Dim altesPosTyp As String = IIf(changedBKBNetDetail.PosTyp Is Nothing, "", changedBKBNetDetail.PosTyp).ToString.ToUpper
                            neuesPosTyp = .TextMatrix(parEditRow, parEditCol).ToUpper
                            ' Combo entries may carry a description after
                            ' sPosTypComboBoxEintragTrenner, and only the text before it is kept;
                            ' a separator at position 0 is ignored. Unknown old or new codes fall
                            ' back to the "NNN" entry, and that entry's PosTyp is what gets
                            ' stored.
                            Dim iDoppelPunkt As Integer = neuesPosTyp.IndexOf(sPosTypComboBoxEintragTrenner)
                            If iDoppelPunkt > 0 Then
                                neuesPosTyp = neuesPosTyp.Substring(0, iDoppelPunkt)
                            End If

                            Dim altPosTyp As clsPosTyp = Nothing
                            Dim neuPosTyp As clsPosTyp = Nothing
                            If clsKoPosTypen.Liste.ContainsKey(altesPosTyp) Then
                                altPosTyp = clsKoPosTypen.Liste.Item(altesPosTyp)
                            Else
                                altPosTyp = clsKoPosTypen.Liste.Item("NNN")
                            End If
                            If clsKoPosTypen.Liste.ContainsKey(neuesPosTyp) Then
                                neuPosTyp = clsKoPosTypen.Liste.Item(neuesPosTyp)
                            Else
                                neuPosTyp = clsKoPosTypen.Liste.Item("NNN")
                            End If
                            ' A recalculation is needed only when the OhneGP flag changes, because
                            ' doNewCalc leaves OhneGP children out of the parent price sum.
                            If neuPosTyp.OhneGP <> altPosTyp.OhneGP Then
                                recalc = True
                            End If
                            changedBKBNetDetail.PosTyp = neuPosTyp.PosTyp
                            changedBKBNetDetail.WertChanged = True
                        End If

                End Select

                'Sichern
                changedBKBNetDetail.Speichern()
                ' The recalculation runs only after the edited detail's Speichern; doNewCalc saves
                ' each parent it changes itself.
                If recalc = True Then
                    doNewCalc(changedBKBNetDetail)
                End If

                If Not parNoRefresh Then
                    refresh_flex()
                End If
            End If
        End With

        Return returnedValue
    End Function

    ''' <summary>
    ''' Used by both the dimension and factor paths: it removes the stored factor calculation and
    ''' sets WertChanged.
    ''' </summary>
    Private Sub ELEFaktorMassenLoeschen(ByVal parKoBKBNetDetail As cKoBKBNetDetail)
        With parKoBKBNetDetail
            .ELEFaktorBerechnungLoeschen()
            .WertChanged = True
        End With
    End Sub

    ''' <summary>
    ''' Recalculates the edited detail through NewCalcELE_EP, then climbs the tree. Each parent with
    ''' Kennung "ELENR" gets ELEPreis = sum of its direct children's EP, skipping children whose
    ''' position type has OhneGP, and an unrounded EP = ELEPreis × ELEFaktor. The climb stops at the
    ''' first parent with another Kennung.
    ''' </summary>
    Private Sub doNewCalc(ByVal parChangedBKBNetDetail As cKoBKBNetDetail)
        Dim changedSchaetzung As cKoBKBNet = Me.schaetzungAktuell
        Dim changedBKBNetDetail As cKoBKBNetDetail = parChangedBKBNetDetail
        Dim changedBKBEPvorher As Double = changedBKBNetDetail.EP  'Für Debug vorher-Nachher-Check
        changedSchaetzung.NewCalcELE_EP(changedBKBNetDetail)

        'Vor zum roten Element 
        Dim parentDetail As cKoBKBNetDetail = changedSchaetzung.GetParent(changedBKBNetDetail)
        ' Setting Nothing here, and again at the end of each pass, is what ends the climb.
        If parentDetail.Kennung <> "ELENR" Then parentDetail = Nothing

        While parentDetail IsNot Nothing
            Dim sameLevelArr As Collection = changedSchaetzung.getAllDirectChildsBKBNetDetail(parentDetail)
            Dim elep As Decimal = 0
            Dim posTyp As String = ""
            Dim posTypOhneGP As Boolean = False

            ' Children without a position type are looked up under "", and a type missing from
            ' clsKoPosTypen.Liste counts toward the sum. Example: children with EP 100, 40
            ' (OhneGP) and 60 give ELEPreis 160, and with factor 1.5 the parent EP is 240.
            For Each bkn As cKoBKBNetDetail In sameLevelArr
                posTyp = ""
                posTypOhneGP = False
                If bkn.PosTyp IsNot Nothing Then
                    posTyp = bkn.PosTyp
                End If
                If clsKoPosTypen.Liste.ContainsKey(posTyp) Then
                    posTypOhneGP = clsKoPosTypen.Liste.Item(posTyp).OhneGP
                End If
                '5.9.2013: Position ist NUR_MENGE -> nicht in Preisberechnung 
                If posTypOhneGP = False Then
                    elep = elep + bkn.EP
                End If
            Next
            parentDetail.ELEPreis = elep
            parentDetail.EP = CType((parentDetail.ELEPreis * parentDetail.ELEFaktor), Decimal)
            'Markieren
            parentDetail.WertChanged = True

            'Und sichern
            parentDetail.Speichern()

            'Übergeordnetes holen 
            parentDetail = changedSchaetzung.GetParent(parentDetail)
            If parentDetail.Kennung <> "ELENR" Then parentDetail = Nothing
        End While

        ' The root price is read only after the whole chain is updated. It is formatted with
        ' MYNumberFormatEP and passed in a Collection to a new thread, which sets the text box
        ' through SettxtELERootEPText.
        Dim txtELERootEPText As String = mvarElementRoot.EP.ToString(modKoFunc.MYNumberFormatEP)

        With New System.Threading.Thread(AddressOf SettxtELERootEPText2)
            Dim newObjArray As Collection = New Collection
            newObjArray.Add(txtELERootEPText)
            .Start(newObjArray)
        End With
    End Sub


    Private Sub SettxtELERootEPText2(ByVal obj As Object)
        Dim parObjArray As Collection = CType(obj, Collection)
        ' Collection indexes start at 1, so item 1 is the formatted text added in doNewCalc.
        Dim parELERootEPText As String = parObjArray.Item(1)
        SettxtELERootEPText(parELERootEPText)
    End Sub

    Private Sub SettxtELERootEPText(ByVal parELERootEPText As String)
        ' From the worker thread InvokeRequired is True, so the method re-enters itself on the UI
        ' thread through Invoke, which blocks the worker until the text is set. The assignment to
        ' txtELERootEP therefore runs only on the UI thread.
        If Me.InvokeRequired Then
            Dim d As New SettxtELERootEPTextDelegate(AddressOf SettxtELERootEPText)
            Me.Invoke(d, New Object() {parELERootEPText})
        Else
            Dim inELERootEPText As String = parELERootEPText
            Me.txtELERootEP.Text = inELERootEPText
        End If
    End Sub

    Private Sub doNewCalcAll()
        ' Starts the recalculation at the root element mvarElementRoot instead of at an edited
        ' detail.
        doNewCalc(Me.mvarElementRoot)
    End Sub

    ''' <summary>
    ''' Builds the tooltip for the current grid row from counts of its descendants by ELENRTyp. Any
    ''' exception is caught and ignored, which leaves the tooltip as it was.
    ''' </summary>
    Private Sub LBAktDetailAnzeige_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBAktDetailAnzeige.MouseEnter
        Try
            With Me.C1FlexRootElementDetail
                Dim eText As String = ""
                ' Fixed header rows and positions past the last row carry no detail key.
                If .Row < .FixedRows Or .Row > .Rows - 1 Then Exit Sub
                Dim keyDetail As String = .RowData(.Row).ToString
                ' The detail is found through the tree node whose key equals the row key,
                ' searching all levels and taking the first match.
                Dim tnDetail As TreeNode = Me.schaetzungAktuell.TvDetailTree.Nodes.Find(keyDetail, True)(0)
                Dim bkn As cKoBKBNetDetail = CType(tnDetail.Tag, cKoBKBNetDetail)
                ' Headings and positions get an empty tooltip.
                If bkn.ELENRTyp = "UEBERSCHRIFT" Or bkn.ELENRTyp = "POSITION" Then
                    Me.LBAktDetailAnzeige.ToolTipText = ""
                    Exit Sub
                End If
                Dim hshAllChilds As New Hashtable 'Alle Kind-Details
                Me.schaetzungAktuell.getAllChildsBKBNetDetailRekursiv(tnDetail, hshAllChilds)
                Dim anzUeber As Integer = 0
                Dim anzPosi As Integer = 0
                Dim anzFEle As Integer = 0
                Dim anzGEle As Integer = 0
                Dim anzMEle As Integer = 0
                Dim anzGbdElem As Integer = 0
                Dim childExists As Boolean = False
                ' Only descendants with Kennung "ELENR" are counted. One with an unlisted ELENRTyp
                ' still sets childExists, so the heading can appear without any count line.
                For Each dtail As cKoBKBNetDetail In hshAllChilds.Values
                    If dtail.Kennung = "ELENR" Then
                        childExists = True
                        Select Case dtail.ELENRTyp
                            Case "UEBERSCHRIFT"
                                anzUeber = anzUeber + 1
                            Case "POSITION"
                                anzPosi = anzPosi + 1
                            Case "FEINELEMENT"
                                anzFEle = anzFEle + 1
                            Case "GROBELEMENT"
                                anzGEle = anzGEle + 1
                            Case "MAKROELEMENT"
                                anzMEle = anzMEle + 1
                            Case "GEBAEUDEELEMENT"
                                anzGbdElem = anzGbdElem + 1
                        End Select
                    End If
                Next
                ' Count lines appear only for non-zero counts, from GEBAEUDEELEMENT down to
                ' UEBERSCHRIFT. Example: two GROBELEMENT and five POSITION descendants give
                ' "Enthält:", "2   Grobelement(e)" and "5   Position(en)" on separate lines, each
                ' text as returned by Trt.
                If childExists = True Then
                    eText = Trt("Enthält") & ":" & vbNewLine
                    If anzGbdElem > 0 Then
                        eText = eText & anzGbdElem.ToString & "   " & Trt("Gebäudeelement(e)") & vbNewLine
                    End If
                    If anzMEle > 0 Then
                        eText = eText & anzMEle.ToString & "   " & Trt("Makroelement(e)") & vbNewLine
                    End If
                    If anzGEle > 0 Then
                        eText = eText & anzGEle.ToString & "   " & Trt("Grobelement(e)") & vbNewLine
                    End If
                    If anzFEle > 0 Then
                        eText = eText & anzFEle.ToString & "   " & Trt("Feinelement(e)") & vbNewLine
                    End If
                    If anzPosi > 0 Then
                        eText = eText & anzPosi.ToString & "   " & Trt("Position(en)") & vbNewLine
                    End If
                    If anzUeber > 0 Then
                        eText = eText & anzUeber.ToString & "   " & Trt("Überschrift(en)") & vbNewLine
                    End If
                    Me.LBAktDetailAnzeige.ToolTipText = eText
                Else
                    Me.LBAktDetailAnzeige.ToolTipText = ""
                End If


            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LBAktDetailAnzeige_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBAktDetailAnzeige.MouseLeave
    End Sub

    Private Sub mnuUebernehemenUndFensterSchliessenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUebernehemenUndFensterSchliessenToolStripMenuItem.Click
    End Sub

    Private Sub mnuUebernehmenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUebernehmenToolStripMenuItem.Click
    End Sub

#End Region

End Class
