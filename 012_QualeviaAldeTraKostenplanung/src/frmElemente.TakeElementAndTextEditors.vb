' Inserts element details delivered as XML from the element catalogue under the current row of
' C1FlexRootElementDetail, guards the rich-text editors against edits while an element is flagged
' read-only, and shows or hides the lower text panel of SplitContainerUnten. The replace menu sets
' _ELEMENTErsetzenMode before starting the catalogue, and TakeEleKatNETElementeDetail reads and
' clears that flag, deleting the replaced row when the import matches its type. Every editor
' handler shares IsReadOnlyDBD: once the user agrees to edit, the flag is cleared for all editors,
' and a refusal reloads the stored text and resets that editor's dirty flag. The W editors reload
' from mvarElementRoot, while the U editors reload from the grid's selected row. The text panel's
' height is stored under the key SplitContainerUntenPanel2HeightELE, which the load, save, show
' and toggle routines all read or write.
Partial Public Class frmElemente
    Inherits Form

    ''' <summary>
    ''' Imports the delivered elements under the element at the grid's current row, or under its
    ''' parent for positions and headings. It then refills the grid, restores the selection and
    ''' marks the new rows. It may be called from a non-UI thread and does nothing while the form is
    ''' hidden.
    ''' </summary>
    Public Sub TakeEleKatNETElementeDetail(parXML As String, parStrElementeQuelle As String)
        ' The rest of the method touches controls, so a call from another thread is re-issued on
        ' the UI thread through the delegate with the same two arguments, and the original call
        ' returns.
        If Me.InvokeRequired Then
            Dim args() As Object = {parXML, parStrElementeQuelle}
            Dim d As New TakeEleKatNETElementsDetail(AddressOf TakeEleKatNETElementeDetail)
            Me.Invoke(d, args)
            Exit Sub
        End If

        ' On a hidden form the delivery is dropped entirely: nothing is imported and
        ' _ELEMENTErsetzenMode stays as it was.
        If Me.Visible Then
            Dim lokSchaetzung As cKoBKBNet = schaetzungAktuell
            Dim lokoBKBNetDetailGUID As String = ""

            With C1FlexRootElementDetail
                ' The GUID comes from the current row only when that row is a data row. Otherwise
                ' the first data row is used; for example, with FixedRows = 1 and Row = 0,
                ' RowData(1) is read.
                If .Row >= .FixedRows And .Row <= .Rows - 1 Then
                    lokoBKBNetDetailGUID = .RowData(.Row).ToString
                Else
                    lokoBKBNetDetailGUID = .RowData(.FixedRows).ToString
                End If
            End With

            Dim mvarElement As cKoBKBNetDetail = lokSchaetzung.KoBKBNetDetailCol(lokoBKBNetDetailGUID)
            Dim parent_locElement As cKoBKBNetDetail = mvarElement
            Dim bKennungIsELENR As Boolean = False
            ' Kennung is upper-cased here, so "elenr" also matches. Any other Kennung skips the
            ' import: development builds show a message and return, while other builds carry on
            ' and only refresh the grid.
            Select Case mvarElement.Kennung.ToUpper
                Case "ELENR"
                    ' A POSITION or UEBERSCHRIFT row cannot take children here, so its parent
                    ' becomes the insertion target. Any other ELENR type receives the elements
                    ' itself.
                    If (mvarElement.ELENRTyp = "POSITION" Or mvarElement.ELENRTyp = "UEBERSCHRIFT") Then
                        parent_locElement = lokSchaetzung.GetParent(mvarElement)
                    End If
                    bKennungIsELENR = True
                Case Else
                    If bIstEntwicklungNET() Then
                        MsgBox("frmElemente -> TakeEleKatNETElementeDetail -> Fehler beim einfügen eines Unterelementes!!!", vbSystemModal, "bIstEntwicklung")
                        Exit Sub
                    End If
            End Select

            ' This is the ID of the insertion target, not necessarily of the selected row.
            Dim parentID As Integer = parent_locElement.ID
            Dim locElementsOld As Collection = Nothing
            Dim elementsOld_already_inserted As Boolean = False
            If bKennungIsELENR Then
                Dim anzEle As Integer = 0
                Dim faktor As Double = 1
                ' In replace mode, the import gets the replaced element's ELEFaktor instead of 1,
                ' but only for element rows. Positions and headings keep 1 because they are not
                ' the element being replaced.
                If _ELEMENTErsetzenMode AndAlso (mvarElement.ELENRTyp <> "POSITION" And mvarElement.ELENRTyp <> "UEBERSCHRIFT") Then
                    faktor = mvarElement.ELEFaktor
                End If
                ' The returned Collection holds the inserted elements. It feeds the count, the
                ' replace check and the row marking further down.
                locElementsOld = modEleKatNETElemente.importEleKatNET_Elemente(parXML, parStrElementeQuelle, parentID, Nothing, lokSchaetzung,
                                                                               False, faktor)
                anzEle = locElementsOld.Count

                If bIstEntwicklungNET() Then
                    MsgBox("Es wurden " & anzEle.ToString & " Elemente eingefügt", vbSystemModal, Trt("Elemente Import"))
                End If
                ' This is true only when at least one element came back, so an empty import never
                ' triggers deletion of the old row.
                elementsOld_already_inserted = anzEle > 0
            End If

            ' The refill source is taken before any deletion below and is based on the insertion
            ' target, not on the selected row.
            Dim locDetailAfterInsertion As cKoBKBNetDetail = lokSchaetzung.GetElementEingebunden(parent_locElement)

            If _ELEMENTErsetzenMode Then
                ' The old row is deleted only when something was inserted and the row is one of
                ' the four element types, so positions and headings are never removed here.
                If elementsOld_already_inserted AndAlso (mvarElement.ELENRTyp = "FEINELEMENT" Or mvarElement.ELENRTyp = "GROBELEMENT" Or
                   mvarElement.ELENRTyp = "MAKROELEMENT" Or mvarElement.ELENRTyp = "GEBAEUDEELEMENT") Then
                    'Alles löschen - außer (nochmals) neu eingefügte Elemente
                    If locElementsOld.Count > 0 Then
                        ' Collection indexes start at 1, so this checks the first inserted
                        ' element. For example, replacing a FEINELEMENT with a delivery whose
                        ' first item is a GROBELEMENT inserts the new items but keeps the old
                        ' FEINELEMENT.
                        If DirectCast(locElementsOld(1), cKoBKBNetDetail).ELENRTyp = mvarElement.ELENRTyp Then
                            lokSchaetzung.delElement(mvarElement.ID)
                        End If
                    End If
                End If
                ' Replace mode is cleared after every replace insertion, also when the import
                ' returned no elements or the row is not one of these four types.
                _ELEMENTErsetzenMode = False
            End If

            ' The grid is rebuilt from the refill source and redrawn before the selection is
            ' restored, because the row count may have changed.
            Call fill_flex(locDetailAfterInsertion)
            Call refresh_flex()

            'Alle markieren und off ;-) aber: beim onActivate von C1FlexRootElementDetail wird der Rowvisible gesetzt und damit onACTIVATE()
            With C1FlexRootElementDetail
                ' Setting Row to -1 first makes the restore a real row change, so logic bound to
                ' the selection runs again. If the grid shrank, the old index is clamped; for
                ' example, lastRow 8 with 6 rows gives Row = 5.
                Dim lastRow As Integer = .Row
                .Row = -1
                If lastRow > .Rows - 1 Then
                    .Row = .Rows - 1
                Else
                    .Row = lastRow
                End If
            End With

            ' The root element's EP is shown with grouping separators and two decimals, for
            ' example 1234567.5 as "1,234,567.50", using the current culture's separator
            ' characters.
            txtELERootEP.Text = mvarElementRoot.EP.ToString("#,###,###,##0.00")
            ' locElementsOld is Nothing when no import ran, for example for a non-ELENR row in a
            ' non-development build. In that case no rows are marked.
            If locElementsOld IsNot Nothing Then
                markDeMarkFixedColForDetailsInGrid(C1FlexRootElementDetail, locElementsOld, My.Resources.flex_newdetail, False)
            End If


        End If

    End Sub

#Region "Langtext HE"
    ''' <summary>
    ''' Every Change handler below follows one pattern. It marks its editor dirty, and if the
    ''' element is read-only it asks once. Yes clears IsReadOnlyDBD for all editors and keeps the
    ''' edit; No puts the stored text back into the editor and clears the dirty flag.
    ''' </summary>
    Private Sub Axbp_HELangtext_Change(sender As Object, e As EventArgs) Handles Axbp_HELangtext.Change

        _LangtextIsDirty = True

        If IsReadOnlyDBD Then
            Dim locdeleteDBD As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) & vbCrLf & Trt(MsgDelDBDELEMENT), vbSystemModal + vbQuestion + vbYesNo,
                    Trt("Element direkt ändern")) = vbYes Then
                locdeleteDBD = True
            End If

            If locdeleteDBD Then
                IsReadOnlyDBD = False
            Else
                ' The handler is detached while MemToDoc rewrites the editor, so the Change event
                ' raised by that rewrite does not re-enter and ask again.
                RemoveHandler Axbp_HELangtext.Change, AddressOf Axbp_HELangtext_Change
                Dim mvarElement As cKoBKBNetDetail = Nothing

                mvarElement = getKoBKBNetDetailByRowIdx(C1FlexRootElementDetail.Row)

                ' Stored long text of two characters or fewer is not reloaded, yet the dirty flag
                ' is still cleared below, so the user's edit stays visible but unflagged.
                If (mvarElement IsNot Nothing) AndAlso (mvarElement.Langtext IsNot Nothing) AndAlso (mvarElement.Langtext.Length > 2) Then
                    Try
                        ' A failed reload is swallowed; only design builds report it.
                        Axbp_HELangtext.MemToDoc(mvarElement.Langtext)
                    Catch
                        If IsDesignNET() Then
                            MsgBox("MenToDoc-Fehler - Axbp_HELangtext_Change")
                        End If
                    End Try
                End If

                AddHandler Axbp_HELangtext.Change, AddressOf Axbp_HELangtext_Change
                ' The editor now matches the stored text, so it no longer counts as changed.
                _LangtextIsDirty = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same pattern as the long-text handler. The W editor reloads the complex description from
    ''' mvarElementRoot rather than the selected row, and has no minimum-length check.
    ''' </summary>
    Private Sub Axbp_HEKomplexbeschreibungW_Change(sender As Object, e As EventArgs) Handles Axbp_HEKomplexbeschreibungW.Change
        _KomplexbeschreibungIsDirtyW = True

        If IsReadOnlyDBD Then
            Dim locdeleteDBD As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) & vbCrLf & Trt(MsgDelDBDELEMENT), vbSystemModal + vbQuestion + vbYesNo,
                    Trt("Element direkt ändern")) = vbYes Then
                locdeleteDBD = True
            End If

            If locdeleteDBD Then
                IsReadOnlyDBD = False
            Else
                RemoveHandler Axbp_HEKomplexbeschreibungW.Change, AddressOf Axbp_HEKomplexbeschreibungW_Change
                Dim mvarElement As cKoBKBNetDetail = mvarElementRoot

                If (mvarElement IsNot Nothing) Then
                    Try
                        Axbp_HEKomplexbeschreibungW.MemToDoc(mvarElement.ELEKomplexbeschreibung)
                    Catch
                        If IsDesignNET() Then
                            MsgBox("MenToDoc-Fehler - Axbp_HEKomplexbeschreibungW_Change")
                        End If
                    End Try
                End If

                AddHandler Axbp_HEKomplexbeschreibungW.Change, AddressOf Axbp_HEKomplexbeschreibungW_Change
                _KomplexbeschreibungIsDirtyW = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same pattern. The U editor reloads the complex description of the element at the grid's
    ''' current row, and nothing is reloaded when no element is found there.
    ''' </summary>
    Private Sub Axbp_HEKomplexbeschreibungU_Change(sender As Object, e As EventArgs) Handles Axbp_HEKomplexbeschreibungU.Change
        _KomplexbeschreibungIsDirtyU = True
        If IsReadOnlyDBD Then
            Dim locdeleteDBD As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) & vbCrLf & Trt(MsgDelDBDELEMENT), vbSystemModal + vbQuestion + vbYesNo,
                    Trt("Element direkt ändern")) = vbYes Then
                locdeleteDBD = True
            End If

            If locdeleteDBD Then
                IsReadOnlyDBD = False
            Else
                RemoveHandler Axbp_HEKomplexbeschreibungU.Change, AddressOf Axbp_HEKomplexbeschreibungU_Change
                Dim mvarElement As cKoBKBNetDetail = Nothing

                mvarElement = getKoBKBNetDetailByRowIdx(C1FlexRootElementDetail.Row)

                If (mvarElement IsNot Nothing) Then
                    Try
                        Axbp_HEKomplexbeschreibungU.MemToDoc(mvarElement.ELEKomplexbeschreibung)
                    Catch
                        If IsDesignNET() Then
                            MsgBox("MenToDoc-Fehler -Axbp_HEKomplexbeschreibungU_Change")
                        End If
                    End Try
                End If

                AddHandler Axbp_HEKomplexbeschreibungU.Change, AddressOf Axbp_HEKomplexbeschreibungU_Change
                _KomplexbeschreibungIsDirtyU = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the hint text, reloaded from mvarElementRoot.
    ''' </summary>
    Private Sub Axbp_HEHinweistextW_Change(sender As Object, e As EventArgs) Handles Axbp_HEHinweistextW.Change

        _HinweistextIsDirtyW = True
        If IsReadOnlyDBD Then
            Dim locdeleteDBD As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) & vbCrLf & Trt(MsgDelDBDELEMENT), vbSystemModal + vbQuestion + vbYesNo,
                    Trt("Element direkt ändern")) = vbYes Then
                locdeleteDBD = True
            End If

            If locdeleteDBD Then
                IsReadOnlyDBD = False
            Else
                RemoveHandler Axbp_HEHinweistextW.Change, AddressOf Axbp_HEHinweistextW_Change
                Dim mvarElement As cKoBKBNetDetail = mvarElementRoot

                If (mvarElement IsNot Nothing) Then
                    Try
                        Axbp_HEHinweistextW.MemToDoc(mvarElement.ELEHinweistext)
                    Catch
                        If IsDesignNET() Then
                            MsgBox("MenToDoc-Fehler - Axbp_HEHinweistextW_Change")
                        End If
                    End Try
                End If

                AddHandler Axbp_HEHinweistextW.Change, AddressOf Axbp_HEHinweistextW_Change
                _HinweistextIsDirtyW = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same pattern for the hint text, reloaded from the element at the grid's current row.
    ''' </summary>
    Private Sub Axbp_HEHinweistextU_Change(sender As Object, e As EventArgs) Handles Axbp_HEHinweistextU.Change
        _HinweistextIsDirtyU = True
        If IsReadOnlyDBD Then
            Dim locdeleteDBD As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) & vbCrLf & Trt(MsgDelDBDELEMENT), vbSystemModal + vbQuestion + vbYesNo,
                    Trt("Element direkt ändern")) = vbYes Then
                locdeleteDBD = True
            End If

            If locdeleteDBD Then
                IsReadOnlyDBD = False
            Else
                RemoveHandler Axbp_HEHinweistextU.Change, AddressOf Axbp_HEHinweistextU_Change
                Dim mvarElement As cKoBKBNetDetail = Nothing

                mvarElement = getKoBKBNetDetailByRowIdx(C1FlexRootElementDetail.Row)

                If (mvarElement IsNot Nothing) Then
                    Try
                        Axbp_HEHinweistextU.MemToDoc(mvarElement.ELEHinweistext)
                    Catch
                        If IsDesignNET() Then
                            MsgBox("MenToDoc-Fehler - Axbp_HEHinweistextU_Change")
                        End If
                    End Try
                End If

                AddHandler Axbp_HEHinweistextU.Change, AddressOf Axbp_HEHinweistextU_Change
                _HinweistextIsDirtyU = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same pattern for the price hint, reloaded from mvarElementRoot.
    ''' </summary>
    Private Sub Axbp_PreishinweisW_Change(sender As Object, e As EventArgs) Handles Axbp_HEPreishinweisW.Change
        _PreishinweisIsDirtyW = True
        If IsReadOnlyDBD Then
            Dim locdeleteDBD As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) & vbCrLf & Trt(MsgDelDBDELEMENT), vbSystemModal + vbQuestion + vbYesNo,
                    Trt("Element direkt ändern")) = vbYes Then
                locdeleteDBD = True
            End If

            If locdeleteDBD Then
                IsReadOnlyDBD = False
            Else
                RemoveHandler Axbp_HEPreishinweisW.Change, AddressOf Axbp_PreishinweisW_Change
                Dim mvarElement As cKoBKBNetDetail = mvarElementRoot

                If (mvarElement IsNot Nothing) Then
                    Try
                        Axbp_HEPreishinweisW.MemToDoc(mvarElement.ELEPreishinweis)
                    Catch
                        If IsDesignNET() Then
                            MsgBox("MenToDoc-Fehler - Axbp_PreishinweisW_Change")
                        End If
                    End Try
                End If

                AddHandler Axbp_HEPreishinweisW.Change, AddressOf Axbp_PreishinweisW_Change
                _PreishinweisIsDirtyW = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same pattern for the price hint, reloaded from the element at the grid's current row.
    ''' </summary>
    Private Sub Axbp_PreishinweisU_Change(sender As Object, e As EventArgs) Handles Axbp_HEPreishinweisU.Change
        _PreishinweisIsDirtyU = True
        If IsReadOnlyDBD Then
            Dim locdeleteDBD As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) & vbCrLf & Trt(MsgDelDBDELEMENT), vbSystemModal + vbQuestion + vbYesNo,
                    Trt("Element direkt ändern")) = vbYes Then
                locdeleteDBD = True
            End If

            If locdeleteDBD Then
                IsReadOnlyDBD = False
            Else
                RemoveHandler Axbp_HEPreishinweisU.Change, AddressOf Axbp_PreishinweisU_Change
                Dim mvarElement As cKoBKBNetDetail = Nothing

                mvarElement = getKoBKBNetDetailByRowIdx(C1FlexRootElementDetail.Row)

                If (mvarElement IsNot Nothing) Then
                    Try
                        Axbp_HEPreishinweisU.MemToDoc(mvarElement.ELEPreishinweis)
                    Catch
                        If IsDesignNET() Then
                            MsgBox("MenToDoc-Fehler - Axbp_HELangtext_Change")
                        End If
                    End Try
                End If

                AddHandler Axbp_HEPreishinweisU.Change, AddressOf Axbp_PreishinweisU_Change
                _PreishinweisIsDirtyU = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' This is the extended-edit counterpart of the Change handlers, with the same prompt. On No
    ''' nothing is reloaded; instead e.bAn is set to False on the event object passed back to the
    ''' editor control.
    ''' </summary>
    Private Sub Axbp_HELangtext_ErweiterteBearbeitung(sender As Object, e As AxbpHE.__bp_HE_ErweiterteBearbeitungEvent) Handles Axbp_HELangtext.ErweiterteBearbeitung

        _LangtextIsDirty = True
        If IsReadOnlyDBD Then
            Dim locdeleteDBD As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) & vbCrLf & Trt(MsgDelDBDELEMENT), vbSystemModal + vbQuestion + vbYesNo,
                    Trt("Element direkt ändern")) = vbYes Then
                locdeleteDBD = True
            End If

            If locdeleteDBD Then
                IsReadOnlyDBD = False
            Else
                e.bAn = False
                _LangtextIsDirty = False ' Auswirkung ist, dass IMMER eine Einfügefunktion nötig ist.
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same extended-edit pattern for the W complex description editor.
    ''' </summary>
    Private Sub Axbp_HEKomplexbeschreibungW_ErweiterteBearbeitung(sender As Object, e As AxbpHE.__bp_HE_ErweiterteBearbeitungEvent) Handles Axbp_HEKomplexbeschreibungW.ErweiterteBearbeitung
        _KomplexbeschreibungIsDirtyW = True
        If IsReadOnlyDBD Then
            Dim locdeleteDBD As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) & vbCrLf & Trt(MsgDelDBDELEMENT), vbSystemModal + vbQuestion + vbYesNo,
                    Trt("Element direkt ändern")) = vbYes Then
                locdeleteDBD = True
            End If

            If locdeleteDBD Then
                IsReadOnlyDBD = False
            Else
                e.bAn = False
                _KomplexbeschreibungIsDirtyW = False ' Auswirkung ist, dass IMMER eine Einfügefunktion nötig ist.
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same extended-edit pattern for the U complex description editor.
    ''' </summary>
    Private Sub Axbp_HEKomplexbeschreibungU_ErweiterteBearbeitung(sender As Object, e As AxbpHE.__bp_HE_ErweiterteBearbeitungEvent) Handles Axbp_HEKomplexbeschreibungU.ErweiterteBearbeitung
        _KomplexbeschreibungIsDirtyU = True
        If IsReadOnlyDBD Then
            Dim locdeleteDBD As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) & vbCrLf & Trt(MsgDelDBDELEMENT), vbSystemModal + vbQuestion + vbYesNo,
                    Trt("Element direkt ändern")) = vbYes Then
                locdeleteDBD = True
            End If

            If locdeleteDBD Then
                IsReadOnlyDBD = False
            Else
                e.bAn = False
                _KomplexbeschreibungIsDirtyU = False ' Auswirkung ist, dass IMMER eine Einfügefunktion nötig ist.
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same extended-edit pattern for the W hint text editor.
    ''' </summary>
    Private Sub Axbp_HEHinweistextW_ErweiterteBearbeitung(sender As Object, e As AxbpHE.__bp_HE_ErweiterteBearbeitungEvent) Handles Axbp_HEHinweistextW.ErweiterteBearbeitung
        _HinweistextIsDirtyW = True

        If IsReadOnlyDBD Then
            Dim locdeleteDBD As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) & vbCrLf & Trt(MsgDelDBDELEMENT), vbSystemModal + vbQuestion + vbYesNo,
                    Trt("Element direkt ändern")) = vbYes Then
                locdeleteDBD = True
            End If

            If locdeleteDBD Then
                IsReadOnlyDBD = False
            Else
                e.bAn = False
                _HinweistextIsDirtyW = False ' Auswirkung ist, dass IMMER eine Einfügefunktion nötig ist.
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same extended-edit pattern for the U hint text editor.
    ''' </summary>
    Private Sub Axbp_HEHinweistextU_ErweiterteBearbeitung(sender As Object, e As AxbpHE.__bp_HE_ErweiterteBearbeitungEvent) Handles Axbp_HEHinweistextU.ErweiterteBearbeitung
        _HinweistextIsDirtyU = True
        If IsReadOnlyDBD Then
            Dim locdeleteDBD As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) & vbCrLf & Trt(MsgDelDBDELEMENT), vbSystemModal + vbQuestion + vbYesNo,
                    Trt("Element direkt ändern")) = vbYes Then
                locdeleteDBD = True
            End If

            If locdeleteDBD Then
                IsReadOnlyDBD = False
            Else
                e.bAn = False
                _HinweistextIsDirtyU = False ' Auswirkung ist, dass IMMER eine Einfügefunktion nötig ist.
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same extended-edit pattern for the W price hint editor.
    ''' </summary>
    Private Sub Axbp_PreishinweisW_ErweiterteBearbeitung(sender As Object, e As AxbpHE.__bp_HE_ErweiterteBearbeitungEvent) Handles Axbp_HEPreishinweisW.ErweiterteBearbeitung
        _PreishinweisIsDirtyW = True
        If IsReadOnlyDBD Then
            Dim locdeleteDBD As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) & vbCrLf & Trt(MsgDelDBDELEMENT), vbSystemModal + vbQuestion + vbYesNo,
                    Trt("Element direkt ändern")) = vbYes Then
                locdeleteDBD = True
            End If

            If locdeleteDBD Then
                IsReadOnlyDBD = False
            Else
                e.bAn = False
                _PreishinweisIsDirtyW = False ' Auswirkung ist, dass IMMER eine Einfügefunktion nötig ist.
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same extended-edit pattern for the U price hint editor.
    ''' </summary>
    Private Sub Axbp_PreishinweisU_ErweiterteBearbeitung(sender As Object, e As AxbpHE.__bp_HE_ErweiterteBearbeitungEvent) Handles Axbp_HEPreishinweisU.ErweiterteBearbeitung
        _PreishinweisIsDirtyU = True
        If IsReadOnlyDBD Then
            Dim locdeleteDBD As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) & vbCrLf & Trt(MsgDelDBDELEMENT), vbSystemModal + vbQuestion + vbYesNo,
                    Trt("Element direkt ändern")) = vbYes Then
                locdeleteDBD = True
            End If

            If locdeleteDBD Then
                IsReadOnlyDBD = False
            Else
                e.bAn = False
                _PreishinweisIsDirtyU = False ' Auswirkung ist, dass IMMER eine Einfügefunktion nötig ist.
            End If
        End If

    End Sub


#End Region


    ''' <summary>
    ''' Collapses the text panel to its minimum height. For example, Height 600 with Panel2MinSize
    ''' 25 gives SplitterDistance 575. The Tag "AUS" records the collapsed state that the toggle
    ''' button compares against.
    ''' </summary>
    Private Sub texteTabControlAusbleneden()
        Dim currentSplitterDistance As Integer = SplitContainerUnten.Panel2MinSize
        SplitContainerUnten.SplitterDistance = SplitContainerUnten.Height - currentSplitterDistance
        btnpicTexteEinAusBlenden.Tag = "AUS"
        btnpicTexteEinAusBlenden.Image = ImageListBtnEinAusBlenden.Images("EINBLENDENPNG")
    End Sub
    ''' <summary>
    ''' Restores the text panel to the stored height, or 200 when none is stored. The height is
    ''' applied only if it lies above Panel2MinSize and leaves Panel1 its minimum; otherwise the
    ''' splitter and Tag stay unchanged.
    ''' </summary>
    Private Sub texteTabControlEinbleneden()
        Dim lastPanel2Height As Integer = 200
        ' An unparsable stored value also falls back to 200.
        If Not Integer.TryParse(Bechwin_Eintrag(GlobalAppName, "SplitContainerUntenPanel2HeightELE", 200), lastPanel2Height) Then
            lastPanel2Height = 200
        End If

        ' For example, Height 600, Panel1MinSize 100 and Panel2MinSize 25 accept 200 and give
        ' SplitterDistance 400, while a stored 550 is rejected.
        If lastPanel2Height <= (SplitContainerUnten.Height - SplitContainerUnten.Panel1MinSize) And lastPanel2Height > SplitContainerUnten.Panel2MinSize Then
            SplitContainerUnten.SplitterDistance = SplitContainerUnten.Height - lastPanel2Height
            btnpicTexteEinAusBlenden.Tag = "EIN"
            btnpicTexteEinAusBlenden.Image = ImageListBtnEinAusBlenden.Images("AUSBLENDENPNG")
        End If
    End Sub


    Private Sub SaveSettings_FRMElemente()

        ' Nothing is saved while minimized, so the window and panel sizes of a minimized form are
        ' never written.
        If Me.WindowState <> FormWindowState.Minimized Then
            SaveSetting_FRMElementeLocationSize()
            ' The collapsed height is saved too, so a form closed with the panel hidden loads
            ' hidden again.
            Bechwin_Schreiben(GlobalAppName, "SplitContainerUntenPanel2HeightELE", SplitContainerUnten.Panel2.Height.ToString)
        End If
    End Sub

    ''' <summary>
    ''' The window location and size are restored first, because the height check in
    ''' texteTabControlEinbleneden depends on the splitter's height.
    ''' </summary>
    Private Sub LoadSettings_FRMElemente()
        LoadSetting_FRMElementeLocationSize()
        Dim lastPanel2Height As Integer = 200
        If Not Integer.TryParse(Bechwin_Eintrag(GlobalAppName, "SplitContainerUntenPanel2HeightELE", 200), lastPanel2Height) Then
            lastPanel2Height = 200
        End If
        ' A stored height at or below the minimum means the panel was closed collapsed.
        If lastPanel2Height <= SplitContainerUnten.Panel2MinSize Then
            texteTabControlAusbleneden()
        Else
            'den gespeicherten Wert einstellen - damit der Vorgang wieder umgekehrt werden kann!!!
            texteTabControlEinbleneden()
        End If
    End Sub

    ''' <summary>
    ''' Which way to toggle is decided from the panel's actual height, not from the Tag. The Tag is
    ''' only used afterwards to see whether anything changed.
    ''' </summary>
    Private Sub btnpicTexteEinAusBlenden_Click(sender As Object, e As EventArgs) Handles btnpicTexteEinAusBlenden.Click
        Dim lastTagOf As String = btnpicTexteEinAusBlenden.Tag.ToString
        If SplitContainerUnten.Panel2.Height <= SplitContainerUnten.Panel2MinSize Then
            'einblenden
            texteTabControlEinbleneden()
        Else
            'ausbelenden
            texteTabControlAusbleneden()
        End If
        ' An unchanged Tag means the show step rejected the stored height, for example after a
        ' collapse stored the minimum. Half the splitter height is stored instead and applied, so
        ' Height 600 stores and shows 300.
        If lastTagOf = btnpicTexteEinAusBlenden.Tag.ToString Then
            'Tag wurde nicht geändert (Form ganz ausgeblendet) - deshalb einfach 1/2 der Höhe einstellen
            Bechwin_Schreiben(GlobalAppName, "SplitContainerUntenPanel2HeightELE", CInt(SplitContainerUnten.Height / 2).ToString)
            texteTabControlEinbleneden()
        End If

    End Sub


    ''' <summary>
    ''' Starts the catalogue in replace mode for the selected element. Answering No to the read-only
    ''' prompt returns before _ELEMENTErsetzenMode is set.
    ''' </summary>
    Private Sub mnuElementErsetzenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuElementErsetzenToolStripMenuItem.Click
        If IsReadOnlyDBD Then
            Dim locdeleteDBD As Boolean = False
            If MsgBox(Trt(MsgIsDBDELEMENT) & vbCrLf & Trt(MsgDelDBDELEMENT), vbSystemModal + vbQuestion + vbYesNo,
                    Trt("Element direkt ändern")) = vbYes Then
                locdeleteDBD = True
            End If
            If locdeleteDBD Then
                IsReadOnlyDBD = False
            Else
                Exit Sub
            End If
        End If

        ' TakeEleKatNETElementeDetail reads this flag to decide whether to pass the element's
        ' factor and delete the old row, and it clears the flag there.
        _ELEMENTErsetzenMode = True

        Dim startWithThis_koBKBNetDetail As cKoBKBNetDetail = Nothing
        ' Without a current estimate or a resolvable row, the catalogue starts with Nothing and
        ' the mode stays set.
        If schaetzungAktuell IsNot Nothing Then
            startWithThis_koBKBNetDetail = getKoBKBNetDetailByRowIdx(C1FlexRootElementDetail.Row)
            If startWithThis_koBKBNetDetail IsNot Nothing Then
                'mach aus dem positioned on - element wenn Kennung = ELENR und das setup ist -> ELENRTyp=Position
                If startWithThis_koBKBNetDetail.Kennung = "ELENR" Then
                    ' Types such as FEINELEMENT or GROBELEMENT contain "ELEMENT" and are kept.
                    ' POSITION and UEBERSCHRIFT do not, so their parent element is used instead.
                    If Not startWithThis_koBKBNetDetail.ELENRTyp.ToUpper.Contains("ELEMENT") Then
                        startWithThis_koBKBNetDetail = schaetzungAktuell.GetParent(startWithThis_koBKBNetDetail)
                    End If
                Else
                    If bIstEntwicklungNET() Then
                        MsgBox("mnuElementErsetzenToolStripMenuItem_Click: locBKBNetDetailPositionedOn.Kennung <> 'ELENR'. Solte nicht vorkommen", vbSystemModal, "bIstEntwicklung")
                    End If
                    ' Non-ELENR rows abort in every build, and _ELEMENTErsetzenMode is reset first.
                    _ELEMENTErsetzenMode = False
                    Exit Sub
                End If
            End If
        End If

        ' The chosen element, or Nothing, is handed to the catalogue starter as its starting
        ' point.
        Start_BPEleKatStarter(True, False, False, "", startWithThis_koBKBNetDetail)
    End Sub

End Class
