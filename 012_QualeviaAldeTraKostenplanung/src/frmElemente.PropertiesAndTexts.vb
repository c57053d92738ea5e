' Manages the element root shown in this form, along with its text editors and row highlighting.
' Setting ElementRoot first raises BeforeElementChanged, and the handler for that event saves
' pending text edits through saveTexte while mvarElementRoot and the detail grid still hold the
' old element. The setter then detaches the edit handlers, resets the dirty flags, fills the grid
' and the editors for the new root, and reattaches the handlers. The root's TextQuelle decides
' whether the grid is editable and which DBD button shows, and IsReadOnlyDBD reads the same value.
' The two row-highlight routines share a UserData tag, so the undo routine restores only the
' styles that the highlight routine tagged.
Imports BPBaseClassesNet
Imports Qualevia.AldeTra.Allgemein.BPKoGrpCrea

Imports Qualevia.AldeTra.Kostenplanung.BPNetKPL

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic

Imports System.Windows.Forms.ListView

Imports System.Deployment.Application



Partial Public Class frmElemente

	Inherits System.Windows.Forms.Form





    ''' <summary>
    ''' Only a change from True to False does more than store the flag: it restores the border of
    ''' the grid's current row from _BorderStandard_C1FlexRootElementDetail. Setting True just
    ''' stores the flag, and setting the current value does nothing.
    ''' </summary>
    Public Property AktuelleZeileHervorheben As Boolean
        Get
            Return _AktuelleZeileHervorheben
        End Get
        Set
            If Value <> _AktuelleZeileHervorheben Then
                _AktuelleZeileHervorheben = Value
                If Value = False Then
                    ' A transparent standard border is treated as nothing to restore. When no
                    ' standard border was saved, the else branch runs, but
                    ' zeileHervorhebenRueckgaengig gets Nothing and returns without changes.
                    If _BorderStandard_C1FlexRootElementDetail IsNot Nothing AndAlso _BorderStandard_C1FlexRootElementDetail.Color = Color.Transparent Then
                        'nichts machen
                    Else
                        With C1FlexRootElementDetail
                            ' The query matches at most the one row whose index is the
                            ' current row. Its result is never Nothing, so an empty result just
                            ' skips the loop.
                            Dim row_collection = From locRow In DirectCast(C1FlexRootElementDetail, C1FlexGridBase).Rows Where locRow.Index = .Row Select CType(locRow, Row)
                            If row_collection IsNot Nothing Then
                                Dim locRow As Row
                                'Markierung der akt. Zeile aufheben
                                For Each locRow In row_collection
                                    Call zeileHervorhebenRueckgaengig(C1FlexRootElementDetail, locRow.Index, _BorderStandard_C1FlexRootElementDetail)
                                Next
                            End If
                        End With
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Draws a double horizontal border in parColor on every non-fixed cell of row parRow. It acts
    ''' only when the runtime type of parFlex is exactly C1FlexGridClassic; any other type leaves
    ''' mC1FlexGrid as Nothing and nothing happens. parRow is used here without the range check that
    ''' zeileHervorhebenRueckgaengig applies.
    ''' </summary>
    Private Sub zeileHervorheben(parFlex As Object, parRow As Integer, parColor As Color)
        Dim mC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid = Nothing
        If parFlex.GetType.Equals(GetType(C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)) = True Then
            mC1FlexGrid = parFlex
        ElseIf parFlex.GetType.Equals(GetType(C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)) = True Then
            mC1FlexGrid = parFlex
        End If
        If mC1FlexGrid IsNot Nothing Then
            With mC1FlexGrid
                Dim locRow As Row = .Rows(parRow)
                For c As Integer = .Cols.Fixed To .Cols.Count - 1
                    ' Cells for which GetCellStyle returns Nothing are skipped and keep their
                    ' look.
                    Dim locCellstyle As C1.Win.C1FlexGrid.CellStyle = .GetCellStyle(locRow.Index, c)
                    If locCellstyle IsNot Nothing Then
                        ' The tag is written only when UserData is empty. A style that already
                        ' carries other UserData is recoloured but left untagged, so
                        ' zeileHervorhebenRueckgaengig will not restore it.
                        If locCellstyle.UserData Is Nothing Then
                            locCellstyle.UserData = "USERDEFINED_BORDER"
                        End If
                        locCellstyle.Border.Color = parColor
                        locCellstyle.Border.Direction = BorderDirEnum.Horizontal
                        locCellstyle.Border.Style = BorderStyleEnum.Double
                    End If
                Next

            End With
        End If
    End Sub
    ''' <summary>
    ''' Puts back the colour, direction and style from parBorderProperties on each non-fixed cell of
    ''' parRow whose style carries the USERDEFINED_BORDER tag, then clears the tag so a second call
    ''' leaves the cell alone. It does nothing when parBorderProperties is Nothing or the grid is
    ''' not exactly C1FlexGridClassic.
    ''' </summary>
    Private Sub zeileHervorhebenRueckgaengig(parFlex As Object, parRow As Integer, parBorderProperties As clsBorderProperties)
        If parBorderProperties Is Nothing = False Then
            Dim mC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid = Nothing
            If parFlex.GetType.Equals(GetType(C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)) = True Then
                mC1FlexGrid = parFlex
            ElseIf parFlex.GetType.Equals(GetType(C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)) = True Then
                mC1FlexGrid = parFlex
            End If
            If mC1FlexGrid IsNot Nothing Then
                With mC1FlexGrid
                    ' Only data rows are touched. For example, with Rows.Fixed 1 and Rows.Count
                    ' 10, rows 1 to 9 pass, while row 0 or -1 is skipped.
                    If (parRow >= .Rows.Fixed And parRow <= .Rows.Count - 1) Then
                        Dim locRow As Row = .Rows(parRow)
                        For c As Integer = .Cols.Fixed To .Cols.Count - 1
                            Dim locCellstyle As C1.Win.C1FlexGrid.CellStyle = .GetCellStyle(locRow.Index, c)
                            If locCellstyle IsNot Nothing Then
                                If locCellstyle.UserData Is Nothing = False Then
                                    If locCellstyle.UserData.ToString = "USERDEFINED_BORDER" Then
                                        locCellstyle.Border.Color = parBorderProperties.Color
                                        locCellstyle.Border.Direction = parBorderProperties.BorderDir
                                        locCellstyle.Border.Style = parBorderProperties.BorderStyle
                                        locCellstyle.UserData = Nothing
                                    End If
                                End If
                            End If
                        Next
                    End If
                End With
            End If
        End If
    End Sub

#Region "'' ElementRoot  Eigenschaften, Methoden, ... "

    ''' <summary>
    ''' Get returns True only when the root's TextQuelle, upper-cased, is DBD-KOSELE or DBD-BIMELE;
    ''' no root or no TextQuelle gives False. Setting True never changes the element and only shows
    ''' a message in development. Setting False clears TextQuelle, saves the root, hides both DBD
    ''' buttons and makes the grid editable, undoing what the ElementRoot setter does for DBD
    ''' sources. It saves even if the root was not read-only.
    ''' </summary>
    Public Property IsReadOnlyDBD As Boolean
        Get
            Dim locReadOnly As Boolean = False
            If mvarElementRoot Is Nothing Then
                Return locReadOnly
            ElseIf mvarElementRoot.TextQuelle Is Nothing Then
                Return locReadOnly
            Else
                If mvarElementRoot.TextQuelle Is Nothing = False Then
                    If mvarElementRoot.TextQuelle.ToUpper = "DBD-KOSELE" OrElse mvarElementRoot.TextQuelle.ToUpper = "DBD-BIMELE" Then
                        locReadOnly = True
                    End If
                End If
                Return locReadOnly
            End If
        End Get
        Set(ByVal Value As Boolean)
            If mvarElementRoot Is Nothing = False Then
                If Value = True Then
                    If bIstEntwicklungNET() = True Then
                        MsgBox("frmElemente -> Property IsReadOnlyDBD kann nicht auf True gesetzt werden.", MsgBoxStyle.SystemModal, "bIstEntwicklung")
                        Exit Property
                    End If
                Else
                    mvarElementRoot.TextQuelle = ""
                    mvarElementRoot.Speichern()
                    btnDBDKostenelemente.Visible = False
                    btnDBDBIMElements.Visible = False
                    C1FlexRootElementDetail.Editable = EditableSettings.flexEDKbdMouse
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Get returns the current root. The _InSet guard makes any set that arrives while another set
    ''' is still running return at once instead of nesting, and the Finally clears the guard even if
    ''' filling throws.
    ''' </summary>
    Public Property ElementRoot As cKoBKBNetDetail
        Get
            Return mvarElementRoot
        End Get
        Set(ByVal Value As cKoBKBNetDetail)
            If _InSet = False Then
                _InSet = True
                Try
                    ' Raised before mvarElementRoot is replaced, so
                    ' frmElemente_BeforeElementChanged can still reach the old root and the old
                    ' grid rows through the fields when it saves.
                    RaiseEvent BeforeElementChanged(Me, mvarElementRoot, Value)

                    ' Handlers are detached before the text boxes and grid are refilled, so the
                    ' programmatic changes below do not run them. They are attached again at the
                    ' end.
                    RemoveHandler txtELERootGP.TextChanged, AddressOf txtELERootGP_TextChanged
                    RemoveHandler txtELERootEP.TextChanged, AddressOf txtELERootMengeBzwEP_TextChanged
                    RemoveHandler txtELERootMenge.TextChanged, AddressOf txtELERootMengeBzwEP_TextChanged
                    RemoveHandler C1FlexRootElementDetail.BeforeEdit, AddressOf C1FlexRootElementDetail_BeforeEdit
                    RemoveHandler C1FlexRootElementDetail.AfterEdit, AddressOf C1FlexRootElementDetail_AfterEdit

                    mvarElementRoot = Value
                    txtELERootGP.Text = ""
                    ' Flags are reset only after the event has saved what was pending. Any edit
                    ' still unsaved at this point is discarded for the new element.
                    mvarIsDirty = False
                    _LangtextIsDirty = False
                    _PreishinweisIsDirtyW = False
                    _PreishinweisIsDirtyU = False
                    _HinweistextIsDirtyW = False
                    _HinweistextIsDirtyU = False
                    _KomplexbeschreibungIsDirtyW = False
                    _KomplexbeschreibungIsDirtyU = False

                    ' Both menus are emptied here. They stay empty when the new root is Nothing;
                    ' otherwise fill_TSCBMoveTo and fill_TSDDBCollapseGridDetail refill them
                    ' below.
                    TSDDBCollapseGridDetail.DropDownItems.Clear()
                    TSCBMoveTo.Items.Clear()

                    ' Defaults are both DBD buttons hidden and the grid editable. Only a DBD
                    ' TextQuelle overrides them below, and a Nothing root keeps them.
                    btnDBDKostenelemente.Visible = False
                    btnDBDBIMElements.Visible = False
                    C1FlexRootElementDetail.Editable = EditableSettings.flexEDKbdMouse

                    If mvarElementRoot Is Nothing = False Then
                        With mvarElementRoot
                            ' The comparison is case-insensitive through ToUpper. DBD-KOSELE shows
                            ' the cost element button and DBD-BIMELE the BIM button, and either
                            ' one locks the grid against editing.
                            If mvarElementRoot.TextQuelle Is Nothing = False AndAlso mvarElementRoot.TextQuelle.ToUpper = "DBD-KOSELE" Then
                                btnDBDKostenelemente.Visible = True
                                C1FlexRootElementDetail.Editable = EditableSettings.flexEDNone
                            End If
                            If mvarElementRoot.TextQuelle Is Nothing = False AndAlso mvarElementRoot.TextQuelle.ToUpper = "DBD-BIMELE" Then
                                btnDBDBIMElements.Visible = True
                                C1FlexRootElementDetail.Editable = EditableSettings.flexEDNone
                            End If

                            ' schaetzungAktuell must be set before the currency labels read
                            ' Waehrung from it. saveTexte later also looks up grid rows in its
                            ' KoBKBNetDetailCol. With a Nothing root it keeps the previous
                            ' estimate.
                            schaetzungAktuell = mvarElementRoot.KoBKBNetParent
                            Me.Text = Trt("Elementaufschlüsselung") & " " & Trt(mvarElementRoot.BezeichnungKennung) & ": " & mvarElementRoot.Nr & " " & mvarElementRoot.Bezeichnung
                            lblWaehrungEP.Text = schaetzungAktuell.Waehrung
                            lblWaehrungGP.Text = lblWaehrungEP.Text
                            lblELERootDimension.Text = mvarElementRoot.Dimension

                            ' The grid is set up, filled from the root's details and refreshed
                            ' before fill_Texte loads the editors. The totals below are then
                            ' written while their TextChanged handlers are still detached.
                            Call init_flex()
                            Call fill_flex(mvarElementRoot)
                            Call refresh_flex()
                            Call fill_Texte(mvarElementRoot)

                            If mvarElementRoot Is Nothing = False Then
                                ' Quantity shows three decimals and GP two, both with group
                                ' separators. For example, 1234.5 appears as 1,234.500 under a
                                ' culture using comma grouping and a decimal point. EP uses
                                ' MYNumberFormatEP4Detail.
                                txtELERootMenge.Text = mvarElementRoot.Menge.ToString("#,###,###,##0.000")
                                txtELERootEP.Text = mvarElementRoot.EP.ToString(MYNumberFormatEP4Detail)
                                txtELERootGP.Text = mvarElementRoot.GPSchaetz.ToString("#,###,###,##0.00")
                            ElseIf bIstEntwicklungNET() = True Then
                                MsgBox("frmElemente -> mvarElementRoot is nothing", MsgBoxStyle.SystemModal, "bIstEntwicklungNET()")
                            End If

                            Call fill_TSCBMoveTo()
                            Call fill_TSDDBCollapseGridDetail()
                        End With
                    End If

                    ' Setting Row to -1 first means the following assignment is always a real
                    ' change of the current row, even when FixedRows was already current. Grids
                    ' without data rows are left alone.
                    With C1FlexRootElementDetail
                        If .Rows > .FixedRows Then
                            .Row = -1
                            .Row = .FixedRows
                        End If
                    End With

                    AddHandler C1FlexRootElementDetail.AfterEdit, AddressOf C1FlexRootElementDetail_AfterEdit
                    AddHandler C1FlexRootElementDetail.BeforeEdit, AddressOf C1FlexRootElementDetail_BeforeEdit
                    AddHandler txtELERootMenge.TextChanged, AddressOf txtELERootMengeBzwEP_TextChanged
                    AddHandler txtELERootEP.TextChanged, AddressOf txtELERootMengeBzwEP_TextChanged
                    AddHandler txtELERootGP.TextChanged, AddressOf txtELERootGP_TextChanged
                Finally
                    _InSet = False
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads the texts of an ELENR detail into the editors and chooses which tabs show. POSITION
    ''' shows the position tab with Langtext. UEBERSCHRIFT shows only the root tab. An element with
    ''' ELEEingebunden fills the W editors on the root tab, and any other element uses the
    ''' sub-element tab with the U editors. A detail with another Kennung is not loaded and only
    ''' produces a message in development. Throughout, a text of length 2 or less counts as empty.
    ''' </summary>
    Private Sub fill_Texte(ByVal parELENR_BKBNetDetail As cKoBKBNetDetail)


		If IsDesignNET() = False Then
			' Outside design mode, any runtime error in this method is skipped and execution
			' continues with the next statement, so one failing editor or database call does not
			' stop the remaining steps.
			On Error Resume Next
		End If

		With parELENR_BKBNetDetail
			If .Kennung <> "ELENR" Then
                If bIstEntwicklungNET() = True Then
                    MsgBox("frmElemente -> fillTexte: Kennung von übergebenem Detail ist nicht 'ELENR'", MsgBoxStyle.SystemModal, "bIstEntwicklungNET()")
                End If
            Else
                ' The image list is filled on first use, so the ImageKey values assigned to the
                ' tab pages below can resolve.
                If ImageListTabPagePics.Images.Count <= 0 Then
                    Call init_ImageListTabPagePics()
                End If


                'wegen Texte speichern sonst überschreibt der Fokus von einer zur anderen
                Axbp_HELangtext.nHeBreite = 9000
                ' Langtext and the three U editors are reset to a new document holding the
                ' $NOFOCUS$ text with selection 0..1. Texts of the previously shown element
                ' therefore do not remain when the new element has none.
                Axbp_HELangtext.InitNewDoc()
                Axbp_HELangtext.SelText = "$NOFOCUS$"
                Axbp_HELangtext.SelLength = 1
                Axbp_HELangtext.SelStart = 0

                Axbp_HEPreishinweisU.nHeBreite = 12000
                Axbp_HEPreishinweisU.InitNewDoc()
                Axbp_HEPreishinweisU.SelText = "$NOFOCUS$"
                Axbp_HEPreishinweisU.SelLength = 1
                Axbp_HEPreishinweisU.SelStart = 0

                Axbp_HEHinweistextU.nHeBreite = 12000
                Axbp_HEHinweistextU.InitNewDoc()
                Axbp_HEHinweistextU.SelText = "$NOFOCUS$"
                Axbp_HEHinweistextU.SelLength = 1
                Axbp_HEHinweistextU.SelStart = 0

                Axbp_HEKomplexbeschreibungU.nHeBreite = 12000
                Axbp_HEKomplexbeschreibungU.InitNewDoc()
                Axbp_HEKomplexbeschreibungU.SelText = "$NOFOCUS$"
                Axbp_HEKomplexbeschreibungU.SelLength = 1
                Axbp_HEKomplexbeschreibungU.SelStart = 0


                ' The W editors only receive the marker text here. They are loaded or reset only
                ' in the ELEEingebunden branch below.
                Axbp_HEPreishinweisW.SelText = "$NOFOCUS$"
                Axbp_HEHinweistextW.SelText = "$NOFOCUS$"
                Axbp_HEKomplexbeschreibungW.SelText = "$NOFOCUS$"

                Dim locImageKeyText As String = ""
                ' UEBERSCHRIFT and unlisted types leave the key empty, so their tab shows no
                ' image.
                Select Case .ELENRTyp.ToUpper
                    Case Is = "UEBERSCHRIFT"
                    Case Is = "POSITION"
                        locImageKeyText = "flex_elenrpos"
                    Case Is = "FEINELEMENT"
                        locImageKeyText = "flex_elenrfein_blau"
                    Case Is = "GROBELEMENT"
                        locImageKeyText = "flex_elenrgrob_blau"
                    Case Is = "MAKROELEMENT"
                        locImageKeyText = "flex_elenrmak_blau"
                    Case Is = "GEBAEUDEELEMENT"
                        locImageKeyText = "flex_elenrgeb_blau"
                End Select


                ' For a position, the position tab is added if missing and then selected, and the
                ' sub-element tab is removed.
                If (.ELENRTyp = "POSITION") Then
                    Dim CurrentTab As TabPage = TabControlTexte.SelectedTab
                    panelELEPosition.Enabled = True
                    If TabControlTexte.TabPages.Contains(TabPageELEPosition) = False Then
                        TabControlTexte.TabPages.Add(TabPageELEPosition)
                    End If

                    TabPageELEPosition.ImageKey = locImageKeyText
                    TabPageELEPosition.Text = .Nr

                    panelELETexteU.Enabled = False

                    If TabControlTexte.TabPages.Contains(TabPageUnterELE) Then
                        TabControlTexte.TabPages.Remove(TabPageUnterELE)
                    End If
                    TabPageUnterELE.ImageKey = ""
                    TabPageUnterELE.Text = "Unterelement"

                    Me.TabControlTexte.SelectedTab = Me.TabPageELEPosition

                    ' When the detail has no Langtext longer than 2, one is taken from the first
                    ' cTextQuelleLB source if its database file exists. It is saved on the detail
                    ' before being displayed, so the lookup happens only once.
                    If .Langtext Is Nothing = False AndAlso .Langtext.Length > 2 Then
                        Axbp_HELangtext.MemToDoc(.Langtext)
                    Else
                        Dim locCollection As Collection = .GetCollectionOfTextQuellen
                        For Each locTextquelle As Object In locCollection
                            ' Types are compared by Name only. The loop stops after the first LB
                            ' source whether or not a text was found there.
                            If locTextquelle.GetType.Name = GetType(cTextQuelleLB).Name Then
                                Dim locTextQuelleLB As cTextQuelleLB = locTextquelle
                                ' The database path is the LB folder from WinPfad, then
                                ' LBDBNameOhneExt, then the .BP3LB extension.
                                Dim locDBName As String = WinPfad("LB", False) & locTextQuelleLB.LBDBNameOhneExt & _
                                ".BP3LB"
                                Dim locTextID As Integer = locTextQuelleLB.TexteID
                                If UexistNet(locDBName, False, False) = True Then
                                    Dim locTextLB As New cBaseTEXTE
                                    locTextLB.FullDatabaseName = locDBName
                                    locTextLB.ID = locTextID
                                    locTextLB.Laden()
                                    If locTextLB.Langtext Is Nothing = False Then
                                        If locTextLB.Langtext.Length > 2 Then
                                            .Langtext = locTextLB.Langtext
                                            .Speichern()
                                            Axbp_HELangtext.MemToDoc(.Langtext)
                                        End If
                                    End If
                                End If

                                Exit For
                            End If
                        Next
                    End If

                ' A heading gets neither the position tab nor the sub-element tab; only the root
                ' tab is selected.
                ElseIf .ELENRTyp = "UEBERSCHRIFT" Then
                    Dim CurrentTab As TabPage = TabControlTexte.SelectedTab
                    panelELEPosition.Enabled = False
                    If TabControlTexte.TabPages.Contains(TabPageELEPosition) Then
                        TabControlTexte.TabPages.Remove(TabPageELEPosition)
                    End If
                    TabPageELEPosition.Text = "Position"
                    TabPageELEPosition.ImageKey = ""

                    panelELETexteU.Enabled = False
                    If TabControlTexte.TabPages.Contains(TabPageUnterELE) Then
                        TabControlTexte.TabPages.Remove(TabPageUnterELE)
                    End If
                    TabPageUnterELE.Text = "Unterelement"
                    TabPageUnterELE.ImageKey = ""
                    Me.TabControlTexte.SelectedTab = Me.TabPageWurzelELE
                Else
                    ' The embedded branch shows the element on the root tab and fills the W
                    ' editors. The next branch shows it on the sub-element tab and fills the U
                    ' editors.
                    If .ELEEingebunden = True Then
                        Dim CurrentTab As TabPage = TabControlTexte.SelectedTab
                        panelELEPosition.Enabled = False
                        If TabControlTexte.TabPages.Contains(TabPageELEPosition) Then
                            TabControlTexte.TabPages.Remove(TabPageELEPosition)
                        End If
                        TabPageELEPosition.Text = "Position"
                        TabPageELEPosition.ImageKey = ""
                        panelELETexteU.Enabled = False
                        If TabControlTexte.TabPages.Contains(TabPageUnterELE) Then
                            TabControlTexte.TabPages.Remove(TabPageUnterELE)
                        End If
                        TabPageUnterELE.Text = "Unterelement"
                        TabPageUnterELE.ImageKey = ""
                        ' The embedded element's root tab shows its number and the _rot variant of
                        ' the key. For example, flex_elenrfein_blau becomes flex_elenrfein_rot.
                        locImageKeyText = locImageKeyText.Replace("_blau", "_rot")
                        TabPageWurzelELE.Text = .Nr
                        TabPageWurzelELE.ImageKey = locImageKeyText
                        Me.TabControlTexte.SelectedTab = Me.TabPageWurzelELE

                        ' Each W text is loaded when it is longer than 2. Otherwise its editor is
                        ' reset to an empty new document, so text from an earlier element does not
                        ' remain.
                        If .ELEPreishinweis Is Nothing = False AndAlso .ELEPreishinweis.Length > 2 Then
                            Axbp_HEPreishinweisW.nHeBreite = 12000
                            Axbp_HEPreishinweisW.MemToDoc(.ELEPreishinweis)
                        Else
                            Axbp_HEPreishinweisW.nHeBreite = 12000
                            Axbp_HEPreishinweisW.InitNewDoc()
                            Axbp_HEPreishinweisW.SelText = ""
                            Axbp_HEPreishinweisW.SelLength = 1
                            Axbp_HEPreishinweisW.SelStart = 0
                        End If

                        If .ELEHinweistext Is Nothing = False AndAlso .ELEHinweistext.Length > 2 Then
                            Axbp_HEHinweistextW.nHeBreite = 12000
                            Axbp_HEHinweistextW.MemToDoc(.ELEHinweistext)
                        Else
                            Axbp_HEHinweistextW.InitNewDoc()
                            Axbp_HEHinweistextW.nHeBreite = 0
                            Axbp_HEHinweistextW.SelText = ""
                            Axbp_HEHinweistextW.SelLength = 1
                            Axbp_HEHinweistextW.SelStart = 0
                        End If

                        If .ELEKomplexbeschreibung Is Nothing = False AndAlso .ELEKomplexbeschreibung.Length > 2 Then
                            Axbp_HEKomplexbeschreibungW.nHeBreite = 12000
                            Axbp_HEKomplexbeschreibungW.MemToDoc(.ELEKomplexbeschreibung)
                        Else
                            Axbp_HEKomplexbeschreibungW.InitNewDoc()
                            Axbp_HEKomplexbeschreibungW.nHeBreite = 0
                            Axbp_HEKomplexbeschreibungW.SelText = ""
                            Axbp_HEKomplexbeschreibungW.SelLength = 1
                            Axbp_HEKomplexbeschreibungW.SelStart = 0
                        End If
                    Else

                        Dim CurrentTab As TabPage = TabControlTexte.SelectedTab
                        panelELEPosition.Enabled = False
                        If TabControlTexte.TabPages.Contains(TabPageELEPosition) Then
                            TabControlTexte.TabPages.Remove(TabPageELEPosition)
                        End If
                        TabPageELEPosition.ImageKey = "Position"
                        TabPageELEPosition.Text = ""

                        ' The U editors were already reset above, so a U text of length 2 or less
                        ' simply leaves its editor empty.
                        panelELETexteU.Enabled = True
                        If TabControlTexte.TabPages.Contains(TabPageUnterELE) = False Then
                            TabControlTexte.TabPages.Add(TabPageUnterELE)
                        End If
                        TabPageUnterELE.ImageKey = locImageKeyText
                        TabPageUnterELE.Text = .Nr
                        Me.TabControlTexte.SelectedTab = Me.TabPageUnterELE


                        If .ELEPreishinweis Is Nothing = False Then
                            If .ELEPreishinweis.Length > 2 Then
                                Axbp_HEPreishinweisU.MemToDoc(.ELEPreishinweis)
                            End If
                        End If

                        If .ELEHinweistext Is Nothing = False Then
                            If .ELEHinweistext.Length > 2 Then
                                Axbp_HEHinweistextU.MemToDoc(.ELEHinweistext)
                            End If
                        End If

                        If .ELEKomplexbeschreibung Is Nothing = False Then
                            If .ELEKomplexbeschreibung.Length > 2 Then
                                Axbp_HEKomplexbeschreibungU.MemToDoc(.ELEKomplexbeschreibung)
                            End If
                        End If


                    End If
                End If

            End If

        End With

    End Sub


    ''' <summary>
    ''' Registers the nine tab images under the keys fill_Texte uses: four _rot and four _blau
    ''' element variants plus the position image. Clearing first means a repeated call does not add
    ''' duplicate keys.
    ''' </summary>
    Private Sub init_ImageListTabPagePics()
        ImageListTabPagePics.Images.Clear()
        ImageListTabPagePics.Images.Add("flex_elenrfein_rot", My.Resources.flex_elenrfein_rot)
        ImageListTabPagePics.Images.Add("flex_elenrgrob_rot", My.Resources.flex_elenrgrob_rot)
        ImageListTabPagePics.Images.Add("flex_elenrmak_rot", My.Resources.flex_elenrmak_rot)
        ImageListTabPagePics.Images.Add("flex_elenrgeb_rot", My.Resources.flex_elenrgeb_rot)

        ImageListTabPagePics.Images.Add("flex_elenrfein_blau", My.Resources.flex_elenrfein_blau)
        ImageListTabPagePics.Images.Add("flex_elenrgrob_blau", My.Resources.flex_elenrgrob_blau)
        ImageListTabPagePics.Images.Add("flex_elenrmak_blau", My.Resources.flex_elenrmak_blau)
        ImageListTabPagePics.Images.Add("flex_elenrgeb_blau", My.Resources.flex_elenrgeb_blau)

        ImageListTabPagePics.Images.Add("flex_elenrpos", My.Resources.flex_elenrpos)
    End Sub

    ''' <summary>
    ''' Writes edited texts back from the editors. W texts go to the root. U texts and Langtext go
    ''' to the detail of the current grid row, found in schaetzungAktuell.KoBKBNetDetailCol by that
    ''' row's RowData key. Each text is saved with its own Speichern call only when its dirty flag
    ''' is set, and all flags are cleared afterwards. With no root loaded it does nothing and leaves
    ''' the flags set.
    ''' </summary>
    Private Sub saveTexte()
        If mvarElementRoot Is Nothing = False Then
            If _PreishinweisIsDirtyW = True Then
                Dim locPreishinweis() As Byte = Nothing
                ' DocToMem fills the ByRef byte array with the editor's document, which then
                ' replaces the stored text.
                Axbp_HEPreishinweisW.DocToMem(locPreishinweis)
                mvarElementRoot.ELEPreishinweis = locPreishinweis
                mvarElementRoot.Speichern()
            End If


            If _HinweistextIsDirtyW = True Then
                Dim locHinweistext() As Byte = Nothing
                Axbp_HEHinweistextW.DocToMem(locHinweistext)
                mvarElementRoot.ELEHinweistext = locHinweistext
                mvarElementRoot.Speichern()
            End If


            If _KomplexbeschreibungIsDirtyW = True Then
                Dim locKomplexbeschreibung() As Byte = Nothing
                Axbp_HEKomplexbeschreibungW.DocToMem(locKomplexbeschreibung)
                mvarElementRoot.ELEKomplexbeschreibung = locKomplexbeschreibung
                mvarElementRoot.Speichern()
            End If

            With Me.C1FlexRootElementDetail

                ' U texts and Langtext belong to the detail of the current grid row, not to the
                ' root. They are written only when the row is a data row (FixedRows or below);
                ' otherwise their edits are lost when the flags are cleared at the end.
                If (.Row >= .FixedRows And .Row <= .Rows - 1) Then
                    ' The row's RowData must hold a key of KoBKBNetDetailCol, because the detail
                    ' found under that key receives the U texts and Langtext.
                    Dim locStr As String = .RowData(.Row).ToString
                    Dim locELENR_BKBNetDetail As cKoBKBNetDetail = CType(schaetzungAktuell.KoBKBNetDetailCol.Item(locStr), cKoBKBNetDetail)


                    If _PreishinweisIsDirtyU = True Then
                        Dim locPreishinweis() As Byte = Nothing
                        Axbp_HEPreishinweisU.DocToMem(locPreishinweis)
                        locELENR_BKBNetDetail.ELEPreishinweis = locPreishinweis
                        locELENR_BKBNetDetail.Speichern()
                    End If

                    If _HinweistextIsDirtyU = True Then
                        Dim locHinweistext() As Byte = Nothing
                        Axbp_HEHinweistextU.DocToMem(locHinweistext)
                        locELENR_BKBNetDetail.ELEHinweistext = locHinweistext
                        locELENR_BKBNetDetail.Speichern()
                    End If

                    If _KomplexbeschreibungIsDirtyU = True Then
                        Dim locKomplexbeschreibung() As Byte = Nothing
                        Axbp_HEKomplexbeschreibungU.DocToMem(locKomplexbeschreibung)
                        locELENR_BKBNetDetail.ELEKomplexbeschreibung = locKomplexbeschreibung
                        locELENR_BKBNetDetail.Speichern()
                    End If

                    If _LangtextIsDirty = True Then
                        Dim locLangtext() As Byte = Nothing
                        Axbp_HELangtext.DocToMem(locLangtext)
                        'Langtext umspeichern
                        locELENR_BKBNetDetail.Langtext = locLangtext
                        locELENR_BKBNetDetail.Speichern()
                    End If
                End If
            End With

            ' Flags are cleared even when the U texts were not written because no data row was
            ' current.
            _LangtextIsDirty = False
            _PreishinweisIsDirtyW = False
            _PreishinweisIsDirtyU = False

            _HinweistextIsDirtyW = False
            _HinweistextIsDirtyU = False


            _KomplexbeschreibungIsDirtyW = False
            _KomplexbeschreibungIsDirtyU = False
        End If
    End Sub

    ''' <summary>
    ''' The ElementRoot setter resets this flag for each new root. The getter returns it by
    ''' assigning to the property name.
    ''' </summary>
    Public Property IsDirty() As Boolean
        Get
            IsDirty = mvarIsDirty
        End Get
        Set(ByVal Value As Boolean)
            mvarIsDirty = Value
        End Set
    End Property

    ''' <summary>
    ''' Plain accessor for mvarIsFilling.
    ''' </summary>
    Public Property IsFilling() As Boolean
        Get
            Return mvarIsFilling
        End Get
        Set(ByVal Value As Boolean)
            mvarIsFilling = Value
        End Set
    End Property


    ''' <summary>
    ''' Runs while mvarElementRoot and the grid rows still belong to the outgoing element, so
    ''' saveTexte stores pending edits there rather than on the new element. Neither element
    ''' argument is used.
    ''' </summary>
    Private Sub frmElemente_BeforeElementChanged(sender As Object, parOldElementRoot As cKoBKBNetDetail, parNewElementRoot As cKoBKBNetDetail) Handles Me.BeforeElementChanged
        'Stammtext
        'Stammpreishinweis
        saveTexte()

    End Sub


#End Region


End Class
