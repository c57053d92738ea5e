' Shows the detail view of the element catalogue form, reacts to tab changes and tree
' double-clicks, pastes positions from clipboard data and applies parameters received by post
' message. A double-click in the tree, or switching to the detail tab while the detail grid is
' empty, calls fillDetails with the GUID of the current tree row. fillDetails binds the text boxes
' to the tree's selected element and loads the container into BechFlexDetail. fillSubDetails
' adapts the tabs to the detail grid's selected item, and for positions fillHE loads the long text
' into the editor. The TakeData event hands clipboard IDs to TakeClipPos, which builds positions
' and headings and pastes them into BechFlexDetail. PostReceive sets the Initial* fields, view and
' selection mode, then refills the tree.
Imports System.Threading
Imports AxbpHE
Imports bpEleKatBase
Imports bpEleKatBase.bpEleKat
Imports bpEleKatDB
Imports bp_Runtime

Partial Public Class FormElementKatalog
    Inherits C1.Win.C1Ribbon.C1RibbonForm


#Region "Details ansehen"
    ''' <summary>
    ''' Does nothing unless the long-text flag is set and the long-text tab is present. The editor
    ''' is first reset to an empty read-only document, so an empty Langtext leaves it blank and not
    ''' showing the previous position.
    ''' </summary>
    Private Sub fillHE()
        If _DetailsLangtextShown = True Then
            If TabControlDetail.TabPages.Contains(TabPagePositionLangtext) Then
                Axbp_HE1.InitNewDoc()
                Axbp_HE1.nHeBreite = 0
                Axbp_HE1.SelText = ""
                Axbp_HE1.SelLength = 1
                Axbp_HE1.SelStart = 0
                Axbp_HE1.ReadOnly = True
                Try

                    LabelStamm.Text = ""
                    LabelStammSelektion.Text = ""

                    ' The label shows StammLB and StammTextquelle joined by "_", for example "AB"
                    ' and "CD" give "AB_CD". The same name is given to SetDBName below, so label
                    ' and editor database match.
                    LabelStamm.Text = BechFlexDetail.SelectedElement.StammLB + "_" + BechFlexDetail.SelectedElement.StammTextquelle
                    LabelStammSelektion.Text = BechFlexDetail.SelectedElement.StammSelektionsNr


                    ' MemToDoc receives the text as bytes in the ANSI code page of a German Windows,
                    ' 1252 (Encoding.Default is that code page only there).
                    Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
                    Dim sLangtext As String = BechFlexDetail.SelectedElement.Langtext
                    If Len(sLangtext) > 0 Then
                        '-----------------------------------
                        'Daten anzeigen
                        Axbp_HE1.MemToDoc(enc.GetBytes(sLangtext))
                        Dim Text As New ClassElementKatalog_DB_Texte
                        Text.SetDBName(BechFlexDetail.SelectedElement.StammLB + "_" + BechFlexDetail.SelectedElement.StammTextquelle)
                        ' The editor is given the full database name and the Stamm ID of the shown
                        ' position.
                        Axbp_HE1.sStammTextDatabase = Text.FullDatabaseName
                        Axbp_HE1.sStammID = BechFlexDetail.SelectedElement.StammID
                    End If
                Catch
                End Try

            End If
        End If
    End Sub
    ''' <summary>
    ''' Switches the tabs of TabControlDetail by the type of item selected in the detail grid:
    ''' positions get the long-text tab, elements get the sub-detail tab, and any other item removes
    ''' both.
    ''' </summary>
    Private Sub fillSubDetails()
        Dim selind As Integer = 0
        If Not BechFlexDetail.SelectedElement Is Nothing Then


            ' The position test comes before the element test, so an item that matches both takes
            ' the position branch.
            If TypeOf BechFlexDetail.SelectedElement.Item Is ClassInnerPosition Then
                ' The selected index is saved before tabs are inserted or removed and restored
                ' afterwards, because those changes can move the selection.
                selind = TabControlDetail.SelectedIndex
                If Not TabControlDetail.TabPages.Contains(TabPagePositionLangtext) Then
                    TabControlDetail.TabPages.Insert(1, TabPagePositionLangtext)
                End If
                If TabControlDetail.TabPages.Contains(TabPageSubDetail) Then
                    TabControlDetail.TabPages.Remove(TabPageSubDetail)
                End If
                TabPagePositionLangtext.ImageKey = "POSITION"
                TabPagePositionLangtext.Text = BechFlexDetail.SelectedElement.Nummer
                TabControlDetail.SelectedIndex = selind
                ' The long text is only flagged for loading when the long-text tab, which sits at
                ' index 1, is the selected one.
                If TabControlDetail.SelectedIndex = 1 Then
                    _DetailsLangtextShown = True
                End If
                fillHE()

            ElseIf TypeOf BechFlexDetail.SelectedElement.Item Is ClassInnerElement Then
                selind = TabControlDetail.SelectedIndex
                If Not TabControlDetail.TabPages.Contains(TabPageSubDetail) Then
                    TabControlDetail.TabPages.Insert(1, TabPageSubDetail)
                End If
                If TabControlDetail.TabPages.Contains(TabPagePositionLangtext) Then
                    TabControlDetail.TabPages.Remove(TabPagePositionLangtext)
                End If
                Try
                    TabPageSubDetail.ImageKey = BechFlexDetail.SelectedElement.Typ
                    TabPageSubDetail.Text = BechFlexDetail.SelectedElement.Nummer
                Catch
                End Try
                Try

                    ' Bindings are cleared before each Add because WinForms will not bind the same
                    ' control property twice. GetRtfOrNot picks the Rtf or Text property by the
                    ' current value.
                    TextBoxPreishinweisSub.DataBindings.Clear()
                    TextBoxPreishinweisSub.DataBindings.Add(GetRtfOrNot(BechFlexDetail.SelectedElement.PreisHinweis), BechFlexDetail.SelectedElement, "PreisHinweis")
                    RichTextBoxHinweistextSub.DataBindings.Clear()
                    RichTextBoxHinweistextSub.DataBindings.Add(GetRtfOrNot(BechFlexDetail.SelectedElement.Hinweistext), BechFlexDetail.SelectedElement, "Hinweistext")

                    RichTextBoxKomplexbeschreibungSub.DataBindings.Clear()
                    RichTextBoxKomplexbeschreibungSub.DataBindings.Add(GetRtfOrNot(BechFlexDetail.SelectedElement.KomplexBeschreibung), BechFlexDetail.SelectedElement, "KomplexBeschreibung")
                Catch
                End Try
                TabControlDetail.SelectedIndex = selind

            Else
                If TabControlDetail.TabPages.Contains(TabPagePositionLangtext) Then
                    TabControlDetail.TabPages.Remove(TabPagePositionLangtext)
                End If
                If TabControlDetail.TabPages.Contains(TabPageSubDetail) Then
                    TabControlDetail.TabPages.Remove(TabPageSubDetail)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Takes the container with GUID nr from EleKat. For a position it selects the parent element
    ''' in the tree instead of showing details. Otherwise it rebuilds the detail tabs and bindings
    ''' and fills BechFlexDetail.
    ''' </summary>
    Private Sub fillDetails(ByVal nr As String)
        '*****************************************************************************

        RichTextBoxHinweistext.Rtf = ""
        RichTextBoxKomplexbeschreibung.Rtf = ""
        ' The detail page is added back on demand, so fillDetails also works when it was removed.
        If Not TabControlAnsicht.TabPages.Contains(TabPageDetail) Then
            TabControlAnsicht.TabPages.Add(TabPageDetail)
        End If
        Try
            Cursor = Cursors.WaitCursor

            Dim Ei As ClassContainer = EleKat.GetContainer(nr)
            If Not Ei Is Nothing Then
                ' Positions get no detail view of their own. Selecting the parent element in the
                ' tree shows the element that holds them.
                If Ei.Typ = ClassElementTyp.Position Then
                    BechFlexTree.SelectParentElement()
                    Exit Sub
                Else
                    TabPageDetailElement.ImageKey = Ei.Typ & "selected"
                    TabPageDetailElement.Text = Ei.Nummer

                    If TabControlDetail.TabPages.Contains(TabPagePositionLangtext) Then
                        TabControlDetail.TabPages.Remove(TabPagePositionLangtext)
                    End If
                    If TabControlDetail.TabPages.Contains(TabPageSubDetail) Then
                        TabControlDetail.TabPages.Remove(TabPageSubDetail)
                    End If
                    ' The sketch tab is appended at the end, after the tabs removed above.
                    If Not TabControlDetail.TabPages.Contains(TabPageSkizze) Then
                        TabControlDetail.TabPages.Insert(TabControlDetail.TabPages.Count, TabPageSkizze)
                    End If

                    Try
                        TextBoxPreishinweis.DataBindings.Clear()
                        ' The text bindings use the tree's selected element, while the grid below
                        ' is filled from the container fetched by nr.
                        TextBoxPreishinweis.DataBindings.Add(GetRtfOrNot(BechFlexTree.SelectedElement.PreisHinweis), BechFlexTree.SelectedElement, "PreisHinweis")
                        RichTextBoxHinweistext.DataBindings.Clear()
                        RichTextBoxHinweistext.DataBindings.Add(GetRtfOrNot(BechFlexTree.SelectedElement.Hinweistext), BechFlexTree.SelectedElement, "Hinweistext")

                        RichTextBoxKomplexbeschreibung.DataBindings.Clear()
                        RichTextBoxKomplexbeschreibung.DataBindings.Add(GetRtfOrNot(BechFlexTree.SelectedElement.KomplexBeschreibung), BechFlexTree.SelectedElement, "KomplexBeschreibung")


                        ' The bindings form a chain: element Datei1 goes to the path text box, and
                        ' the text box's Text goes to the picture box's SkizzenDatei. The text box
                        ' is bound first so the picture box binds to a filled path.
                        TextBoxSkizzenPfad.DataBindings.Clear()
                        TextBoxSkizzenPfad.DataBindings.Add("Text", BechFlexTree.SelectedElement, "Datei1")
                        PictureBox1.DataBindings.Clear()
                        PictureBox1.DataBindings.Add("SkizzenDatei", TextBoxSkizzenPfad, "Text")
                    Catch
                    End Try

                    BechFlexDetail.FillElement(Ei)
                    ' More than one row means at least one row beyond row 0. Redraw is switched
                    ' off while row 1 is selected, so the grid repaints once.
                    If BechFlexDetail.Rows.Count > 1 Then
                        BechFlexDetail.Redraw = False
                        BechFlexDetail.Rows(1).Selected = True
                        BechFlexDetail.Redraw = True
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Chooses the property name a binding should use. For example "{\rtf1..." gives "Rtf", while
    ''' plain text or any string shorter than five characters gives "Text".
    ''' </summary>
    Private Function GetRtfOrNot(ByVal text As String) As String
        If Strings.Left(text, 5) = "{\rtf" Then
            Return "Rtf"
        Else
            Return "Text"
        End If
    End Function

#End Region 'Details ansehen

    ''' <summary>
    ''' Moves BechFlexTree between the first tab page and the upper split panel. For SelectedIndex
    ''' 1, 1 - 1 = 0 takes Case 0. Indexes 0 or -1 give 1 or 2 and take Case Else.
    ''' </summary>
    Private Sub TabControlAnsicht_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControlAnsicht.SelectedIndexChanged
        'TreeView verschieben
        Select Case 1 - TabControlAnsicht.SelectedIndex
            Case 0
                TabControlAnsicht.TabPages(0).Controls.Remove(BechFlexTree)
                SplitContainerHorizontal.Panel1.Controls.Add(BechFlexTree)
                BechFlexTree.Top = 0
                ' A detail grid with only row 0 holds no element yet, so details are loaded for
                ' the GUID in the tree's current row.
                If BechFlexDetail.Rows.Count = 1 Then
                    fillDetails(CStr(BechFlexTree.Rows(BechFlexTree.Row)(BechFlexTree.GUIDCol)))

                End If
            Case Else
                SplitContainerHorizontal.Panel1.Controls.Remove(BechFlexTree)
                TabControlAnsicht.TabPages(0).Controls.Add(BechFlexTree)
                BechFlexTree.Top = SplitContainerHorizontal.Top
        End Select
        ' The tree width depends on the view: the wide value for the normal tab, the narrow one
        ' beside the details.
        If TabControlAnsicht.SelectedIndex = 0 Then
            BechFlexTree.Width = 1109
        Else
            BechFlexTree.Width = 430

        End If

    End Sub


    Private Sub BechFlexTree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BechFlexTree.DoubleClick
        'Detailansicht füllen
        If TabControlAnsicht.SelectedIndex = 0 Then
            If Not BechFlexTree.SelectedElement Is Nothing Then
                If TypeOf BechFlexTree.SelectedElement.Item Is ClassInnerElement And Not TypeOf BechFlexTree.SelectedElement.Item Is ClassInnerPosition Then
                    fillDetails(CType(BechFlexTree.Rows(BechFlexTree.Row)(BechFlexTree.GUIDCol), String))
                    TabControlAnsicht.SelectedIndex = 1
                End If
            End If
        End If
        'Neu
        If BechFlexTree.Rows(BechFlexTree.Row).IsNode And BechFlexTree.Rows(BechFlexTree.Row).Visible Then
            BechFlexTree.Rows(BechFlexTree.Row).Node.Collapsed = Not BechFlexTree.Rows(BechFlexTree.Row).Node.Collapsed
        End If

    End Sub

    ''' <summary>
    ''' Replaces the Text of each RibbonButton item with its Trt result. The first pass stores
    ''' translations by item position, and the second writes them back at the same positions.
    ''' </summary>
    Private Sub TranslateComboBoxItems(ByVal parComboBox As C1.Win.C1Ribbon.RibbonComboBox)
        'a)Aufbau
        'Definition
        Dim AryEngl() As String = Nothing
        ' With no items the array stays Nothing, so the second pass is skipped.
        If parComboBox.Items.Count > 0 Then ReDim AryEngl(parComboBox.Items.Count - 1)
        Dim sEngl As String
        'Prefill
        Dim curIndex As Integer = 0
        Dim curObj As Object
        For Each curObj In parComboBox.Items
            ' The exact type is compared, so items of other types, including subclasses of
            ' RibbonButton, keep their text and leave their array slot empty.
            If curObj.GetType.Equals(GetType(C1.Win.C1Ribbon.RibbonButton)) Then
                sEngl = CType(curObj, C1.Win.C1Ribbon.RibbonButton).Text
                AryEngl(curIndex) = Trt(sEngl)
            End If
            curIndex += 1
        Next
        'Übersetzung
        If Not AryEngl Is Nothing Then
            curIndex = 0
            For Each curObj In parComboBox.Items
                If curObj.GetType.Equals(GetType(C1.Win.C1Ribbon.RibbonButton)) Then
                    CType(curObj, C1.Win.C1Ribbon.RibbonButton).Text = AryEngl(curIndex)
                End If
                curIndex += 1
            Next
        End If
    End Sub

''' <summary>
''' Reads the ID list and database file from clsClip. Each ID becomes a position (PosKZ "N") or a
''' heading ("UT" or "UG"), and the list is pasted into BechFlexDetail at targetRow. Other PosKZ
''' values are skipped.
''' </summary>
Private Sub TakeClipPos(Optional ByVal targetRow As Integer = -2)
    ' This can be called off the UI thread. The call then runs on the UI thread with Invoke and
    ' returns once it is pasted, so the caller may clear the clipboard afterwards.
    If BechFlexDetail.InvokeRequired Then
        Dim d As New delegateTakeClipPos(AddressOf TakeClipPos)
        BechFlexDetail.Invoke(d, New Object() {targetRow})
    Else
            ' The IDs are separated by the BP_SEP_ITEM character.
            Dim IDListe As String() = Split(clsClip.sIDList, Chr(BP_SEP_ITEM))
            Dim myElementCopyList As New List(Of ClassContainer)
            Dim myTextContext As New ClassElementKatalog_DB_Texte
            Dim myPreisContext As New ClassElementKatalog_DB_Preise
            Dim myLBInfo As New cBaseLBInfo
            Dim dbPath As String = clsClip.sFile
            myTextContext.FullDatabaseName = dbPath
            myPreisContext.FullDatabaseName = dbPath
            ' Text, price and LB info all read the same clipboard database. LB info record 1
            ' supplies the price column used below.
            myLBInfo.FullDatabaseName = myPreisContext.FullDatabaseName
            myLBInfo.ID = 1
            myLBInfo.Laden()
            ' If the file does not exist no elements are built, and PasteElements still runs with
            ' an empty list.
            If IO.File.Exists(myTextContext.FullDatabaseName) Then
                For Each ID As String In IDListe
                    ' Val returns 0 for non-numeric text, so such entries are skipped along with
                    ' zero and negative IDs.
                    If Val(ID) > 0 Then
                        ' Fields are cleared before each Laden, so values from the previous ID are
                        ' not kept.
                        myTextContext.ClearDBFields()
                        myTextContext.ID = ID
                        myTextContext.Laden()
                        'Neue Elemente befüllen

                        If myTextContext.PosKZ = "N" Then
                            Dim newContainer As New ClassContainer
                            Dim newElement As New ClassInnerPosition

                            ' The file name without its path is split at "_": the first part
                            ' becomes StammLB and the second StammTextQuelle, for example "AB_CD"
                            ' gives "AB" and "CD".
                            Dim dbArr As String() = Split(OhnePfad(myTextContext.FullDatabaseName, True), "_")
                            If myTextContext.ID > 0 Then
                                newElement.StammId = CStr(myTextContext.ID)
                                newElement.StammLB = dbArr(0)
                                newElement.StammTextQuelle = dbArr(1)
                                newElement.StammSelektionsNr = CStr(myTextContext.SelNr)
                                newElement.StammKey = myTextContext.Key
                                newElement.ZeitWert = myTextContext.Zeit
                            End If
                            newElement.Kurztext = myTextContext.Kurztext
                            newElement.Nummer = myTextContext.Key
                            ' With an empty Key the number is StammLB, StammTextQuelle and
                            ' StammSelektionsNr joined, for example "AB", "CD" and "12" give
                            ' "ABCD12".
                            If newElement.Nummer = "" Then newElement.Nummer = newElement.StammLB & newElement.StammTextQuelle & newElement.StammSelektionsNr
                            newElement.Einheit = myTextContext.Dimension
                            newElement.KG276 = myTextContext.DinNrNeu08
                            ' The KG276 value falls back to DinNrNeu06 when DinNrNeu08 is empty.
                            If myTextContext.DinNrNeu08 = "" Then
                                newElement.KG276 = myTextContext.DinNrNeu06
                            End If
                            newElement.KG276_2018 = myTextContext.Din18

                            myPreisContext.ClearDBFields()
                            myPreisContext.POSID = CInt(ID)
                            ' The price column comes from the LB info when it is positive,
                            ' otherwise column 2.
                            If myLBInfo.PreisSpalte > 0 Then
                                myPreisContext.SpaltenNummer = myLBInfo.PreisSpalte
                            Else
                                myPreisContext.SpaltenNummer = 2
                            End If
                            myPreisContext.Laden()
                            newElement.Preis = CDbl(myPreisContext.Preis)

                            newContainer.Item = newElement
                            myElementCopyList.Add(newContainer)


                        Else
                            ' Headings carry number, short text and Stamm references, but no
                            ' price, unit or time value.
                            If myTextContext.PosKZ = "UT" Or myTextContext.PosKZ = "UG" Then
                                'Überschriften
                                Dim newContainer As New ClassContainer
                                Dim newElement As New ClassInnerUeberschrift
                                Dim dbArr As String() = Split(OhnePfad(myTextContext.FullDatabaseName, True), "_")
                                If myTextContext.ID > 0 Then
                                    newElement.StammId = CStr(myTextContext.ID)
                                    newElement.StammLB = dbArr(0)
                                    newElement.StammTextQuelle = dbArr(1)
                                    newElement.StammSelektionsNr = CStr(myTextContext.SelNr)
                                    newElement.StammKey = myTextContext.Key
                                End If
                                newElement.Kurztext = myTextContext.Kurztext
                                newElement.Nummer = myTextContext.Key

                                newContainer.Item = newElement
                                myElementCopyList.Add(newContainer)

                            End If

                        End If

                    End If
                Next
            End If
            BechFlexDetail.PasteElements(New ClassCopyList(myElementCopyList, 0, Nothing), False, targetRow)
        End If
    End Sub

    ''' <summary>
    ''' Acts only on the BothDBs area. clsClip is created on first use.
    ''' </summary>
    Private Sub clsStamm_Takedata(ByRef OLE_Bereich As enumCLIP_StorageArea) Handles bpstamm.TakeData

        Try
            If OLE_Bereich = enumCLIP_StorageArea.BothDBs Then
                If clsClip Is Nothing Then : clsClip = New bp_Runtime.bp_Clip : End If
                '-----------------------------------
                'Laden des Strings von der Zwischenablage
                If clsClip.GetData(enumCLIP_StorageArea.BothDBs) = "LBS" Then
                    TakeClipPos()
                    clsClip.Clear(enumCLIP_DeleteArea.BothDBs)
                End If
            End If
        Catch
        End Try

    End Sub

''' <summary>
''' Handles post messages addressed to this product or to "BPELESTARTER". vTag holds key=value pairs
''' separated by BP_SEP_ITEM, which set the initial selection, filter, view, receiver and selection
''' mode before the tree is refilled.
''' </summary>
Private Sub clsPost_PostReceive(ByRef eSenderType As enumPOST_SenderType, ByRef sSenderSubType As String, ByRef lSenderID As Integer, ByRef eReceiverType As enumPOST_ReceiverType, ByRef sReceiverSubType As String, ByRef lReceiverID As Integer, ByRef eMessageType As enumPOST_MessageType, ByRef lMessageID As Integer, ByRef bMessageToNetwork As Boolean, ByRef sDB_Source As String, ByRef sDB_IDList As String, ByRef vTag As Object, ByRef eCLIP_StorageArea As enumCLIP_StorageArea, ByRef bSendBack As Boolean) Handles bppost.PostReceive


    Dim aParam() As String = Split(vTag, Chr(BP_SEP_ITEM))
    Dim doShow As Boolean = False
    If sReceiverSubType = Application.ProductName OrElse sReceiverSubType = "bpEleStarter".ToUpper Then
      ' The initial values are reset before parsing, so keys missing from this message do not keep
      ' values from an earlier one.
      InitialSelectedNummer = ""
      InitialSelectedGUID = ""
      InitialFilter = 0
      For i = 0 To aParam.Length - 1
        Dim aValue() As String = aParam(i).Split("="c)
        Select Case aValue(0)
          Case "elenr"
            InitialSelectedNummer = aValue(1)
          Case "eleguid"
            InitialSelectedGUID = aValue(1)
          Case "filter"
            ' A numeric filter is used as given. The names map to 1 to 4, for example
            ' "filter=MAKROELEMENT" gives 2, and unknown names give 0.
            If IsNumeric(aValue(1)) Then
              InitialFilter = CInt(aValue(1))
            Else
              Select Case aValue(1).ToUpper
                Case "GEBAEUDEELEMENT"
                  InitialFilter = 1
                Case "MAKROELEMENT"
                  InitialFilter = 2
                Case "GROBELEMENT"
                  InitialFilter = 3
                Case "FEINELEMENT"
                  InitialFilter = 4
                Case Else
                  InitialFilter = 0
              End Select
            End If

          Case "receiver"
            ReceiverName = aValue(1)
          Case "ansicht"
            Select Case aValue(1)
              Case "normal"
                ' Setting the view index raises SelectedIndexChanged, which moves the tree at
                ' once.
                TabControlAnsicht.SelectedIndex = 0
              Case "detail"
                TabControlAnsicht.SelectedIndex = 1
            End Select
          Case "bringtofront"
            If aValue(1) = "true" Then
              doShow = True
            End If
          Case "modus"
            Select Case aValue(1)
              Case "ersetzen"
                ' "ersetzen" gives single-row selection, while "einfuegen" gives ListBox mode for
                ' selecting several rows.
                BechFlexTree.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
              Case "einfuegen"
                BechFlexTree.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
            End Select
          Case "getelements"
            ' ReturnElementsFromGUIDs runs on a new thread and gets a Collection holding the value
            ' and the sender subtype, in that order. The handler then exits, so later pairs,
            ' RefillTree and bring-to-front are skipped.
            Dim th As New Thread(New ParameterizedThreadStart(AddressOf ReturnElementsFromGUIDs))
            Dim col As New Collection
            col.Add(aValue(1))
            col.Add(sSenderSubType)
            th.Start(col)
            bSendBack = True
            Exit Sub
        End Select

      Next
      ' The tree is refilled once, after all pairs are applied, so the new Initial* values take
      ' effect.
      RefillTree(doShow, False)
      bSendBack = True
    End If
    'elenr=1;filter=gebaeudeelement
    If doShow Then
      ' Setting TopMost briefly lifts the window above others, and resetting it keeps the window
      ' from staying on top.
      TopMost = True
      BringToFront()
      TopMost = False

    End If

  End Sub
End Class
