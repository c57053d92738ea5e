' Drives a modeless find-and-replace dialog (frmSearch) over either a TreeView or a C1FlexGrid,
' keeping the dialog options in private fields that mirror the dialog's controls. ShowSearchDialog
' picks the target, copies its arguments into the fields and pushes them into the form. Each
' button press on the form pulls the controls back into the fields, runs searchNext once or in a
' loop, and raises a matching event carrying FoundInfo results. The class never selects, marks or
' replaces anything in the tree or grid itself: hosts do that in their event handlers, and the
' next search starts from wherever the selection then stands.
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid

Public Class clsBPSearch
    ''' <summary>
    ''' Owner passed to Show; ShowSearchDialog overwrites it on every call, even with Nothing.
    ''' </summary>
    Private _ParentForm As System.Windows.Forms.Form = Nothing
    ''' <summary>
    ''' The property setters keep at most one of _TreeForSearch and _FlexForSearch set, and
    ''' searchKind picks the search branch from whichever is non-Nothing.
    ''' </summary>
    Private WithEvents _TreeForSearch As TreeView = Nothing
    Private WithEvents _FlexForSearch As C1FlexGrid = Nothing
    ''' <summary>
    ''' The option fields below are the class-side copy of the dialog controls.
    ''' fill_MainSearchFormControlsFromClassOptions writes them into the form, and searchNext reads
    ''' the form back first, so a value set through a property while the dialog is open is replaced
    ''' by the control's value unless the form was refilled in between.
    ''' </summary>
    Private _SucheInText As String = ""
    Private _SuchBuffer As String = ""
    Private _ErsetzBuffer As String = ""
    Private _SuchenOnly As Boolean = True
    Private _VorwaertsSuche As Boolean = True
    ''' <summary>
    ''' When False, a search starts at the first data row or listed node (or the last, going
    ''' backward); searchNext sets it to True after every hit so later presses continue from the
    ''' selection.
    ''' </summary>
    Private _AbCursorPosSuche As Boolean = True
    Private _MatchTyp As EnumMatchTyp = EnumMatchTyp.mtAnfang
    ''' <summary>
    ''' Tolerance for numeric grid searches; only its absolute value is used, so -0.5 and 0.5 behave
    ''' alike.
    ''' </summary>
    Private _NumWertAbweichung As Double = 0
    Private _CaseSensitiv As Boolean = True
    Private _AllesMarkierenEnabled As Boolean = False

    ''' <summary>
    ''' Created on first fill and released by EndSearchDialog; because it is WithEvents, the Handles
    ''' clauses below attach to whichever instance it holds, and setting it to Nothing detaches
    ''' them.
    ''' </summary>
    Private WithEvents _MainSearchForm As frmSearch = Nothing
    Private _MainSearchFormText As String = Trt("Suchen")

    ''' <summary>
    ''' PressedSuchen carries one hit or Nothing when none was found; parNoMsg is False for a user's
    ''' Suchen press and True for each hit reported from inside the Alle loops. The array events
    ''' carry every hit in search order, or Nothing when the first search found nothing.
    ''' </summary>
    Public Event PressedSuchen(ByVal parNewRowDataBzwNodeNameBzwRowIdx As FoundInfo, ByVal parNoMsg As Boolean)
    Public Event PressedErsetzen(ByVal parNewRowDataBzwNodeNameBzwRowIdx As FoundInfo)
    Public Event PressedAlleErsetzen(ByVal parNewRowDataBzwNodeNameBzwRowIdx() As FoundInfo)
    Public Event PressedAlleMarkieren(ByVal parNewRowDataBzwNodeNameBzwRowIdx() As FoundInfo)
    Public Event EndSearch()

    Property ParentForm() As System.Windows.Forms.Form
        Get
            Return _ParentForm
        End Get
        Set(value As System.Windows.Forms.Form)
            _ParentForm = value
        End Set
    End Property
    Property TreeForSearch() As TreeView
        Get
            Return _TreeForSearch
        End Get
        Set(value As TreeView)
            ' Dropping the grid keeps searchKind unambiguous and, through WithEvents, stops grid
            ' AfterRowColChange events from refilling the dialog.
            _FlexForSearch = Nothing
            _TreeForSearch = value
        End Set
    End Property
    Property FlexForSearch() As C1FlexGrid
        Get
            Return _FlexForSearch
        End Get
        Set(value As C1FlexGrid)
            ' Dropping the tree makes searchKind report the grid.
            _TreeForSearch = Nothing
            _FlexForSearch = value
        End Set
    End Property

    Property SucheInText As String
        Get
            Return _SucheInText
        End Get
        Set(value As String)
            _SucheInText = value
        End Set
    End Property
    Property SuchBuffer As String
        Get
            Return _SuchBuffer
        End Get
        Set(value As String)
            _SuchBuffer = value
        End Set
    End Property

    Property ErsetzBuffer() As String
        Get
            Return _ErsetzBuffer
        End Get
        Set(value As String)
            _ErsetzBuffer = value
        End Set
    End Property

    Property MatchTyp() As EnumMatchTyp
        Get
            Return _MatchTyp
        End Get
        Set(value As EnumMatchTyp)
            _MatchTyp = value
        End Set
    End Property
    Property NumWertAbweichung() As Double
        Get
            Return _NumWertAbweichung
        End Get
        Set(value As Double)
            _NumWertAbweichung = value
        End Set
    End Property
    Property SuchenOnly() As Boolean
        Get
            Return _SuchenOnly
        End Get
        Set(value As Boolean)
            _SuchenOnly = value
        End Set
    End Property

    Property VorwaertsSuche() As Boolean
        Get
            Return _VorwaertsSuche
        End Get
        Set(value As Boolean)
            _VorwaertsSuche = value
        End Set
    End Property

    Property AbCursorPosSuche() As Boolean
        Get
            Return _AbCursorPosSuche
        End Get
        Set(value As Boolean)
            _AbCursorPosSuche = value
        End Set
    End Property

    Property MainSearchFormText() As String
        Get
            Return _MainSearchFormText
        End Get
        Set(value As String)
            _MainSearchFormText = value
        End Set
    End Property

    Property CaseSensitiv() As Boolean
        Get
            Return _CaseSensitiv
        End Get
        Set(value As Boolean)
            _CaseSensitiv = value
        End Set
    End Property

    Property AllesMarkierenEnabled() As Boolean
        Get
            Return _AllesMarkierenEnabled
        End Get
        Set(value As Boolean)
            _AllesMarkierenEnabled = value
        End Set
    End Property

    Private Enum enumSearchKind
        skUndefined = -1
        skTree = 0
        skFlex = 1
    End Enum


    ''' <summary>
    ''' Every option is overwritten from the arguments, so values set earlier through the properties
    ''' are lost unless passed again; omitted arguments fall back to the defaults in the signature.
    ''' Returns False without showing anything when no tree or grid is known, otherwise True once
    ''' the form is filled and shown.
    ''' </summary>
    Public Function ShowSearchDialog(Optional ByVal parParentForm As Form = Nothing, Optional ByVal parTreeOrFlex As Object = Nothing, Optional ByVal parSearchInText As String = "", Optional ByVal parSuchBuffer As String = "", Optional ByVal parErsetzBuffer As String = "", Optional ByVal parSuchenOnly As Boolean = True, Optional ByVal parAllesMarkierenEnabled As Boolean = False, Optional ByVal parVorwaertsSuche As Boolean = True, Optional ByVal parAbCursorPos As Boolean = True, Optional ByVal parMatchTyp As EnumMatchTyp = EnumMatchTyp.mtAnfang, Optional ByVal parNumWertAbweichung As Double = 0, Optional ByVal parCaseSensitiv As Boolean = True) As Boolean

        ' Types are compared exactly, so only TreeView, C1FlexGrid and C1FlexGridClassic
        ' themselves are recognized; any other object, or Nothing, keeps the target assigned
        ' earlier through the properties.
        If Not parTreeOrFlex Is Nothing Then
            Select Case parTreeOrFlex.GetType()
                Case GetType(TreeView)
                    Me.TreeForSearch = CType(parTreeOrFlex, TreeView)
                Case GetType(C1FlexGrid), GetType(C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)
                    Me.FlexForSearch = CType(parTreeOrFlex, C1FlexGrid)
            End Select
        End If

        ' Checked after the assignment, so a target set earlier through TreeForSearch or
        ' FlexForSearch also counts.
        If Me.searchKind = enumSearchKind.skUndefined Then
            MsgBox(Trt("Such kann nicht gestartet werden. Undefinierter Suchbereich."), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Trt("Suchen"))
            Return False
        End If

        _ParentForm = parParentForm
        _SucheInText = parSearchInText
        _SuchBuffer = parSuchBuffer
        _ErsetzBuffer = parErsetzBuffer
        _SuchenOnly = parSuchenOnly
        _VorwaertsSuche = parVorwaertsSuche
        _AbCursorPosSuche = parAbCursorPos
        _MatchTyp = parMatchTyp
        _NumWertAbweichung = parNumWertAbweichung
        _CaseSensitiv = parCaseSensitiv
        _AllesMarkierenEnabled = parAllesMarkierenEnabled

        Me.fill_MainSearchFormControlsFromClassOptions()

        _MainSearchForm.TopLevel = True 'als nicht TopLevel geht eh nicht mit minimieren 
        ' An already open dialog is only refilled, not shown again, so repeated calls just update
        ' its controls.
        If _MainSearchForm.Visible = False Then
            _MainSearchForm.Show(_ParentForm)
        End If
        Return True

    End Function


    ''' <summary>
    ''' Closes and drops the form; the next ShowSearchDialog creates a new frmSearch instance.
    ''' </summary>
    Public Function EndSearchDialog() As Boolean

        If Not _MainSearchForm Is Nothing Then
            If _MainSearchForm.Visible Then _MainSearchForm.Close()
            _MainSearchForm = Nothing
        End If

    End Function


    Private Sub fill_MainSearchFormControlsFromClassOptions()

        If _MainSearchForm Is Nothing Then
            _MainSearchForm = New frmSearch
        End If

        With _MainSearchForm
            ' An explicit SucheInText wins. Otherwise a grid shows the caption from the last fixed
            ' row of its current column, e.g. with Rows.Fixed = 1 the text of row 0; a tree has no
            ' fallback, and outside the development check the label keeps its previous text.
            If _SucheInText <> "" Then
                .lblSucheInColText.Text = _SucheInText
            Else
                Select Case Me.searchKind
                    Case enumSearchKind.skTree
                        If bIstEntwicklungNET() = True Then MsgBox("Kein Text für 'Suche in' vorhanden!!!", MsgBoxStyle.SystemModal, "bIstEntwicklungNET")
                    Case enumSearchKind.skFlex
                        .lblSucheInColText.Text = _FlexForSearch.Item(_FlexForSearch.Rows.Fixed - 1, _FlexForSearch.Col).ToString
                End Select
            End If
            ' Overwrites the combo with the stored search text. This runs when the dialog is
            ' shown, on every grid cell change and after every hit, so text typed but not yet
            ' searched is replaced at those points.
            .cboSucheNach.Text = _SuchBuffer

            ' In search-only mode the replace text is cleared in the form, so the next read-back
            ' leaves _ErsetzBuffer empty as well.
            If _SuchenOnly Then
                .lblErsetzenMit.Enabled = False
                .cboErsetzenMit.Enabled = False
                .btnErsetzen.Enabled = False
                .btnAlleErsetzen.Enabled = False
                .cboErsetzenMit.Text = ""
            Else
                .lblErsetzenMit.Enabled = True
                .cboErsetzenMit.Enabled = True
                .btnErsetzen.Enabled = True
                .btnAlleErsetzen.Enabled = True
                .cboErsetzenMit.Text = _ErsetzBuffer
            End If
            If _VorwaertsSuche Then
                .radVorwaerts.Checked = True
            Else
                .radRueckwaerts.Checked = True
            End If

            If _AbCursorPosSuche Then
                .chkSucheAbCursorPos.Checked = True
            Else
                .chkSucheAbCursorPos.Checked = False
            End If

            ' Filled once per form instance. SelectedIndex is set from, and later read back as,
            ' the integer value of EnumMatchTyp, so item n must be the option whose enum value is
            ' n.
            If .cboMatchType.Items.Count = 0 Then
                .cboMatchType.Items.Add(Trt("Teil des Feldes")) ' mtTeil 
                .cboMatchType.Items.Add(Trt("Ganzes Feld")) ' Whole
                .cboMatchType.Items.Add(Trt("Anfang des Feldes")) ' mtAnfang
            End If
            If .cboMatchType.Items.Count >= 1 And .cboMatchType.Items.Count <= 3 Then
                .cboMatchType.SelectedIndex = CInt(_MatchTyp)
            End If
            ' Re-enabled on every fill because the numeric-column branch below disables it again
            ' for Double or Decimal columns.
            .chkCaseSensitiv.Enabled = True

            If _CaseSensitiv Then
                .chkCaseSensitiv.Checked = True
            Else
                .chkCaseSensitiv.Checked = False
            End If

            If _AllesMarkierenEnabled Then
                .btnAlleMarkieren.Enabled = True
            Else
                .btnAlleMarkieren.Enabled = False
            End If

            ' Only grid columns typed Double or Decimal enable the tolerance field; a column with
            ' no DataType, and every tree, keep it disabled. The tolerance is shown with two to
            ' five decimals, e.g. 0 as 0.00 and 1234.5 as 1,234.50 under an English culture.
            Select Case searchKind
                Case enumSearchKind.skFlex
                    Dim typDataType As System.Type = Me._FlexForSearch.Cols(Me._FlexForSearch.Col).DataType
                    If Not typDataType Is Nothing Then
                        If typDataType.Equals(GetType(Double)) Or typDataType.Equals(GetType(Decimal)) Then
                            .lblZulAbweichungNumWert.Enabled = True
                            .txtZulAbwNumWert.Enabled = True
                            .txtZulAbwNumWert.Text = _NumWertAbweichung.ToString("#,###,###,##0.00###")
                            .chkCaseSensitiv.Enabled = False
                        Else
                            .lblZulAbweichungNumWert.Enabled = False
                            .txtZulAbwNumWert.Enabled = False
                        End If
                    Else
                        .lblZulAbweichungNumWert.Enabled = False
                        .txtZulAbwNumWert.Enabled = False
                    End If
                Case Else
                    .lblZulAbweichungNumWert.Enabled = False
                    .txtZulAbwNumWert.Enabled = False
            End Select

        End With

    End Sub

    ''' <summary>
    ''' Runs at the start of every searchNext, so each search uses what the dialog currently shows
    ''' rather than the values last written into the form.
    ''' </summary>
    Private Sub fill_ClassOptionsFromMainSearchFormControls()

        With _MainSearchForm

            _SuchBuffer = .cboSucheNach.Text
            _ErsetzBuffer = .cboErsetzenMit.Text
            _VorwaertsSuche = .radVorwaerts.Checked
            _AbCursorPosSuche = .chkSucheAbCursorPos.Checked

            ' The combo index is taken as the enum value, matching the item order set up in the
            ' fill method.
            _MatchTyp = CType(.cboMatchType.SelectedIndex, EnumMatchTyp)

            ' Double.TryParse leaves 0 on failure too, so an empty or unparsable tolerance field
            ' means an exact numeric match.
            _NumWertAbweichung = 0
            Double.TryParse(.txtZulAbwNumWert.Text, _NumWertAbweichung)

            _CaseSensitiv = .chkCaseSensitiv.Checked


        End With
    End Sub

    ''' <summary>
    ''' If both targets were somehow set, the tree takes precedence.
    ''' </summary>
    Private ReadOnly Property searchKind() As enumSearchKind
        Get
            If Not Me._TreeForSearch Is Nothing Then
                Return enumSearchKind.skTree
            ElseIf Not Me._FlexForSearch Is Nothing Then
                Return enumSearchKind.skFlex
            Else
                Return enumSearchKind.skUndefined
            End If

        End Get
    End Property

    ''' <summary>
    ''' Refills the dialog whenever the grid's current cell moves, so the search-in label and
    ''' tolerance controls follow the new column; this also happens when a host handler moves the
    ''' row to a hit.
    ''' </summary>
    Private Sub _FlexForSearch_AfterRowColChange(sender As Object, e As RangeEventArgs) Handles _FlexForSearch.AfterRowColChange
        If Not Me._MainSearchForm Is Nothing Then
            With _MainSearchForm
                Me.fill_MainSearchFormControlsFromClassOptions()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Only raises EndSearch; this handler neither closes nor releases the form, which
    ''' EndSearchDialog does.
    ''' </summary>
    Private Sub _MainSearchForm_PressedAbbrechen() Handles _MainSearchForm.PressedAbbrechen
        RaiseEvent EndSearch()
    End Sub

    ''' <summary>
    ''' Collects every hit through repeated searchNext calls and reports each through PressedSuchen
    ''' before the next search, then raises PressedAlleErsetzen with the whole array. searchNext
    ''' never moves the selection, so the loop advances only through the PressedSuchen handler
    ''' moving the grid row or selected node to each hit.
    ''' </summary>
    Private Sub _MainSearchForm_PressedAlleErsetzen() Handles _MainSearchForm.PressedAlleErsetzen
        Dim arrayOfFoundInfos() As FoundInfo = Nothing

        Dim foundInfoInstance As FoundInfo = Nothing
        foundInfoInstance = searchNext()
        Do While Not foundInfoInstance Is Nothing
            If arrayOfFoundInfos Is Nothing Then
                ReDim arrayOfFoundInfos(0)
            Else
                ' Redimensioning to the old Length adds one slot: with 2 hits the upper bound
                ' becomes 2, giving length 3, and the new hit goes into the last slot.
                ReDim Preserve arrayOfFoundInfos(arrayOfFoundInfos.Length)
            End If
            arrayOfFoundInfos(arrayOfFoundInfos.Length - 1) = foundInfoInstance
            RaiseEvent PressedSuchen(foundInfoInstance, True)

            Select Case searchKind
                Case enumSearchKind.skTree
                    If _VorwaertsSuche Then
                        ' Forward stops once the selected node is the last searchable node in list
                        ' order, and backward once it is the first.
                        If isTreeListEnd(Me._TreeForSearch.SelectedNode, True) Then Exit Do
                    Else
                        If isTreeListEnd(Me._TreeForSearch.SelectedNode, False) Then Exit Do
                    End If

                ' Checked against the current row after the handler has run: the last row ends a
                ' forward run and Rows.Fixed a backward one, e.g. with Rows.Count = 10 a forward
                ' run stops once Row is 9.
                Case enumSearchKind.skFlex
                    With Me._FlexForSearch
                        If _VorwaertsSuche Then
                            If .Row = .Rows.Count - 1 Then Exit Do
                        Else
                            If .Row = .Rows.Fixed Then Exit Do
                        End If
                    End With

                ' No target means nothing more can be searched, so the loop ends with the hits
                ' collected so far.
                Case Else
                    Exit Do
            End Select
            foundInfoInstance = searchNext()
        Loop
        RaiseEvent PressedAlleErsetzen(arrayOfFoundInfos)
    End Sub

    ''' <summary>
    ''' Same loop as for Alle ersetzen; only the final event differs, so changes to the stop rules
    ''' belong in both handlers.
    ''' </summary>
    Private Sub _MainSearchForm_PressedAlleMarkieren() Handles _MainSearchForm.PressedAlleMarkieren
        Dim arrayOfFoundInfos() As FoundInfo = Nothing

        Dim foundInfoInstance As FoundInfo = Nothing
        foundInfoInstance = searchNext()
        Do While Not foundInfoInstance Is Nothing
            If arrayOfFoundInfos Is Nothing Then
                ReDim arrayOfFoundInfos(0)
            Else
                ReDim Preserve arrayOfFoundInfos(arrayOfFoundInfos.Length)
            End If
            arrayOfFoundInfos(arrayOfFoundInfos.Length - 1) = foundInfoInstance
            RaiseEvent PressedSuchen(foundInfoInstance, True)

            Select Case searchKind
                Case enumSearchKind.skTree
                    If _VorwaertsSuche Then
                        If isTreeListEnd(Me._TreeForSearch.SelectedNode, True) Then Exit Do
                    Else
                        If isTreeListEnd(Me._TreeForSearch.SelectedNode, False) Then Exit Do
                    End If

                Case enumSearchKind.skFlex
                    With Me._FlexForSearch
                        If _VorwaertsSuche Then
                            If .Row = .Rows.Count - 1 Then Exit Do
                        Else
                            If .Row = .Rows.Fixed Then Exit Do
                        End If
                    End With

                Case Else
                    Exit Do
            End Select
            foundInfoInstance = searchNext()
        Loop

        RaiseEvent PressedAlleMarkieren(arrayOfFoundInfos)
    End Sub

    ''' <summary>
    ''' One search step; the hit or Nothing goes to PressedErsetzen, and the replacement is left to
    ''' its handler, which receives SearchBuffer, ErsetzBuffer and OriginalText in the FoundInfo.
    ''' </summary>
    Private Sub _MainSearchForm_PressedErsetzen() Handles _MainSearchForm.PressedErsetzen
        Dim foundInfoInstance As FoundInfo = Nothing
        foundInfoInstance = searchNext()
        RaiseEvent PressedErsetzen(foundInfoInstance)
    End Sub

    ''' <summary>
    ''' A single user search; parNoMsg False marks it as not coming from an Alle loop.
    ''' </summary>
    Private Sub _MainSearchForm_PressedSuchen() Handles _MainSearchForm.PressedSuchen
        Dim foundInfoInstance As FoundInfo = Nothing
        foundInfoInstance = searchNext()
        RaiseEvent PressedSuchen(foundInfoInstance, False)
    End Sub

    ''' <summary>
    ''' Returns the next match after the current tree selection or grid row in the chosen direction,
    ''' or Nothing when there is none, the search text is empty, or no target is set.
    ''' </summary>
    Private Function searchNext() As FoundInfo
        Dim foundInfoInstance As FoundInfo = Nothing

        fill_ClassOptionsFromMainSearchFormControls()

        ' An empty search text returns Nothing without scanning.
        If _SuchBuffer = "" Then Exit Function
        Select Case searchKind
            Case enumSearchKind.skTree

                With Me._TreeForSearch
                    ' The tree is flattened again on every call, so nodes added or renamed since
                    ' the last search are included; the search walks this list's order, not the
                    ' visual tree.
                    Dim sortedTree As New System.Collections.Specialized.OrderedDictionary
                    Dim treeNameFound As String = ""

                    Dim treeParentNameFound As String = ""

                    Dim treeNodeTextFound As String = ""

                    For Each knotenInstance As TreeNode In .Nodes
                        fillCollectionWithTree(knotenInstance, sortedTree)
                    Next

                    Dim treeNodeSelected As TreeNode = .SelectedNode
                    Dim treeNodeCurrent As TreeNode = Nothing

                    Dim treeNodeIdx As Integer = 0
                    ' Without a selected node the search starts from the top, or from the end
                    ' when going backward.
                    Dim treeNodeName As String = ""
                    ' Nodes are identified by Name plus parent Name rather than by reference, so
                    ' where two listed nodes share both, the first listed one is taken.
                    If Not treeNodeSelected Is Nothing Then treeNodeName = treeNodeSelected.Name
                    Dim treeNodeParentName As String = ""
                    If Not treeNodeSelected Is Nothing AndAlso Not treeNodeSelected.Parent Is Nothing Then treeNodeParentName = treeNodeSelected.Parent.Name

                    For treeNodeIdx = 0 To sortedTree.Count - 1
                        Dim treeNodeKey As String = sortedTree.Keys(treeNodeIdx).ToString
                        treeNodeCurrent = CType(sortedTree.Values(treeNodeIdx), TreeNode)

                        Dim treeNodecurrentParentName As String = ""
                        Dim treeNodecurrentName As String = treeNodeCurrent.Name
                        If Not treeNodeCurrent.Parent Is Nothing Then treeNodecurrentParentName = treeNodeCurrent.Parent.Name

                        ' Moves the start one entry past the selected node in the search
                        ' direction, so the selection itself is not matched again. When the
                        ' selection is already last (forward) or first (backward), or is not in
                        ' the list at all, it stays the start.
                        If treeNodeName = treeNodecurrentName Then 'selectedNode
                            If treeNodeParentName = treeNodecurrentParentName Then 'selectedNode
                                If _VorwaertsSuche Then
                                    If treeNodeIdx >= sortedTree.Count - 1 Then Exit For
                                    treeNodeSelected = CType(sortedTree.Values(treeNodeIdx + 1), TreeNode)
                                Else
                                    If treeNodeIdx <= 0 Then Exit For
                                    treeNodeSelected = CType(sortedTree.Values(treeNodeIdx - 1), TreeNode)
                                End If
                                Exit For
                            End If
                        End If

                    Next

                    ' When not searching from the cursor, or when nothing is selected, the scan
                    ' starts at the first listed node (forward) or the last (backward), and that
                    ' node itself is checked. With an empty list and no selection nothing is
                    ' searched.
                    If Not _AbCursorPosSuche OrElse (treeNodeSelected Is Nothing AndAlso sortedTree.Count > 0) Then 'sucht im Knoten Baum von erstem bis letztem beginnt immer kommend von oben in forms Such und Ersetz
                        If _VorwaertsSuche Then
                            treeNodeSelected = CType(sortedTree.Values(0), TreeNode)
                        Else
                            treeNodeSelected = CType(sortedTree.Values(sortedTree.Count - 1), TreeNode)
                        End If
                    End If


                    If Not treeNodeSelected Is Nothing Then
                        Dim treeNodeSelectedName As String = treeNodeSelected.Name
                        Dim treeNodeSelectedParentName As String = ""
                        If Not treeNodeSelected.Parent Is Nothing Then treeNodeSelectedParentName = treeNodeSelected.Parent.Name

                        ' Finds the start node's index. If it is not in the list, the loop ends
                        ' with treeNodeIdx equal to Count, so the forward scan runs zero times,
                        ' while the backward scan is clamped below to start at the last entry.
                        For treeNodeIdx = 0 To sortedTree.Count - 1
                            Dim treeNodeKey As String = sortedTree.Keys(treeNodeIdx).ToString
                            treeNodeCurrent = CType(sortedTree.Values(treeNodeIdx), TreeNode)

                            Dim treeNodecurrentParentName As String = ""
                            Dim treeNodecurrentName As String = treeNodeCurrent.Name
                            If Not treeNodeCurrent.Parent Is Nothing Then treeNodecurrentParentName = treeNodeCurrent.Parent.Name

                            If treeNodeSelectedName = treeNodecurrentName Then 'selectedNode
                                If treeNodeSelectedParentName = treeNodecurrentParentName Then 'selectedNode
                                    Exit For
                                End If
                            End If
                        Next

                        If _VorwaertsSuche Then
                            For treeNodeIdx = treeNodeIdx To sortedTree.Count - 1
                                Dim treeNodeKey As String = sortedTree.Keys(treeNodeIdx).ToString
                                Dim suchKey As String = ""
                                ' Only X nodes are keyed as parent|name, so suchKey, and with it
                                ' TreeNodeParentName, is the parent name for X nodes and empty for
                                ' P and K nodes; e.g. key P1|X3 gives P1.
                                If treeNodeKey.Contains("|") Then
                                    suchKey = treeNodeKey.Split("|"c)(0)
                                End If

                                treeNodeCurrent = CType(sortedTree.Values(treeNodeIdx), TreeNode)

                                Dim treeNodeCurrentText As String = treeNodeCurrent.Text.ToString
                                Dim suchBuffer As String = _SuchBuffer
                                If Not _CaseSensitiv Then
                                    treeNodeCurrentText = treeNodeCurrentText.ToUpper
                                    suchBuffer = _SuchBuffer.ToUpper
                                End If
                                ' mtAnfang needs the search text at the start of the node text,
                                ' Whole the entire text, and mtTeil anywhere in it; e.g. for node
                                ' text Mainz and search text ain only mtTeil matches. Both sides
                                ' were upper-cased above when the search is not case-sensitive.
                                Select Case _MatchTyp
                                    Case EnumMatchTyp.mtAnfang
                                        If treeNodeCurrentText.StartsWith(suchBuffer) Then
                                            treeNameFound = treeNodeCurrent.Name
                                        End If
                                    Case EnumMatchTyp.Whole
                                        If treeNodeCurrentText = suchBuffer Then
                                            treeNameFound = treeNodeCurrent.Name
                                        End If
                                    Case EnumMatchTyp.mtTeil
                                        If treeNodeCurrentText.Contains(suchBuffer) Then
                                            treeNameFound = treeNodeCurrent.Name
                                        End If
                                End Select
                                If treeNameFound <> "" Then
                                    treeParentNameFound = suchKey
                                    treeNodeTextFound = treeNodeCurrent.Text
                                    Exit For
                                End If
                            Next

                        Else
                            ' Clamps the index that the lookup loop leaves at Count when the start
                            ' node was not found, so the backward scan covers the whole list.
                            If treeNodeIdx > sortedTree.Count - 1 Then treeNodeIdx = sortedTree.Count - 1
                            For treeNodeIdx = treeNodeIdx To 0 Step -1
                                Dim treeNodeKey As String = sortedTree.Keys(treeNodeIdx).ToString
                                Dim suchKey As String = ""
                                If treeNodeKey.Contains("|") Then
                                    suchKey = treeNodeKey.Split("|"c)(0)
                                End If

                                treeNodeCurrent = CType(sortedTree.Item(treeNodeIdx), TreeNode)
                                Dim treeNodeCurrentText As String = treeNodeCurrent.Text.ToString
                                Dim suchBuffer As String = _SuchBuffer
                                If Not _CaseSensitiv Then
                                    treeNodeCurrentText = treeNodeCurrentText.ToUpper
                                    suchBuffer = _SuchBuffer.ToUpper
                                End If
                                Select Case _MatchTyp
                                    Case EnumMatchTyp.mtAnfang
                                        If treeNodeCurrentText.StartsWith(suchBuffer) Then
                                            treeNameFound = treeNodeCurrent.Name
                                        End If
                                    Case EnumMatchTyp.Whole
                                        If treeNodeCurrentText = suchBuffer Then
                                            treeNameFound = treeNodeCurrent.Name
                                        End If
                                    Case EnumMatchTyp.mtTeil
                                        If treeNodeCurrentText.Contains(suchBuffer) Then
                                            treeNameFound = treeNodeCurrent.Name
                                        End If
                                End Select
                                If treeNameFound <> "" Then
                                    treeParentNameFound = suchKey
                                    treeNodeTextFound = treeNodeCurrent.Text
                                    Exit For
                                End If
                            Next
                        End If
                    End If 'treeNodeSelected not nothing

                    ' TreeNodeName and TreeNodeParentName are what a handler has to locate the
                    ' node with, since FoundInfo gets names rather than the node.
                    If treeNameFound <> "" Then
                        foundInfoInstance = New FoundInfo
                        foundInfoInstance.TreeNodeName = treeNameFound
                        foundInfoInstance.TreeNodeParentName = treeParentNameFound
                        foundInfoInstance.SearchBuffer = Me._SuchBuffer

                        foundInfoInstance.ErsetzBuffer = Me._ErsetzBuffer

                        foundInfoInstance.MatchTyp = Me._MatchTyp
                        foundInfoInstance.CaseSensitiv = Me._CaseSensitiv
                        foundInfoInstance.OriginalText = treeNodeTextFound

                        ' After a hit the search switches to cursor mode and the form is refilled,
                        ' so the next press continues after the hit once the handler has selected
                        ' it, instead of restarting at the top.
                        _AbCursorPosSuche = True
                        Me.fill_MainSearchFormControlsFromClassOptions() 'damit das Form dazu passt 
                    End If


                End With


            Case enumSearchKind.skFlex
                With Me._FlexForSearch

                    ' Start row, e.g. with Rows.Fixed = 1, Rows.Count = 10 and Row = 4: cursor
                    ' mode scans rows 5 to 9 forward or 3 down to 1 backward; otherwise 1 to 9 or
                    ' 9 down to 1. From Row = 9 forward the loop runs zero times.
                    Dim rowIdxStart As Integer = .Rows.Fixed
                    If Not _VorwaertsSuche Then rowIdxStart = .Rows.Count - 1
                    If _AbCursorPosSuche Then
                        If _VorwaertsSuche Then
                            rowIdxStart = .Row + 1
                        Else
                            rowIdxStart = .Row - 1
                        End If
                    End If

                    Dim rowIdxFound As Integer = -1
                    Dim nummerischSearch As Boolean = False
                    Dim nummerischValueSearch As Double = 0
                    ' Numeric matching applies only when the current column is typed Double or
                    ' Decimal and the search text parses as a Double; otherwise the cell text is
                    ' compared as a string. Only the grid's current column is searched.
                    Dim typDataType As System.Type = Me._FlexForSearch.Cols(Me._FlexForSearch.Col).DataType
                    If Not typDataType Is Nothing Then
                        If typDataType.Equals(GetType(Double)) Or typDataType.Equals(GetType(Decimal)) Then
                            If Double.TryParse(_SuchBuffer, nummerischValueSearch) Then nummerischSearch = True
                        End If
                    End If


                    Dim originalText As String = ""

                    If _VorwaertsSuche Then
                        For rowIdx As Integer = rowIdxStart To .Rows.Count - 1
                            ' Empty cells are skipped and never match.
                            If Not .Item(rowIdx, .Col) Is Nothing Then
                                originalText = .Item(rowIdx, .Col).ToString
                                If nummerischSearch Then
                                    Dim numFound As Double = 0
                                    If Double.TryParse(originalText, numFound) Then
                                        ' Inclusive range around the search value, e.g. search 100
                                        ' with tolerance 0.5 matches 99.5 through 100.5 but not
                                        ' 100.6; cell text that does not parse as a Double is
                                        ' skipped.
                                        If numFound >= nummerischValueSearch - Math.Abs(_NumWertAbweichung) And numFound <= nummerischValueSearch + Math.Abs(_NumWertAbweichung) Then
                                            rowIdxFound = rowIdx
                                        End If
                                    End If
                                Else
                                    Dim origTextGleichstand As String = originalText 'kein ToUpper liegt an CaseSensitiv
                                    Dim suchTextGleichstand As String = _SuchBuffer 'kein ToUpper liegt an CaseSensitiv 
                                    If Not _CaseSensitiv Then 'beide Werte aufToUpper setzen
                                        origTextGleichstand = origTextGleichstand.ToUpper
                                        suchTextGleichstand = _SuchBuffer.ToUpper
                                    End If

                                    Select Case _MatchTyp
                                        Case EnumMatchTyp.mtAnfang
                                            If origTextGleichstand.StartsWith(suchTextGleichstand) Then
                                                rowIdxFound = rowIdx
                                            End If
                                        Case EnumMatchTyp.Whole
                                            If origTextGleichstand = suchTextGleichstand Then
                                                rowIdxFound = rowIdx
                                            End If
                                        Case EnumMatchTyp.mtTeil
                                            If origTextGleichstand.Contains(suchTextGleichstand) Then
                                                rowIdxFound = rowIdx
                                            End If
                                    End Select
                                End If
                                ' The first matching row ends the scan.
                                If rowIdxFound >= 0 Then Exit For
                            End If
                        Next
                    Else '_VorwaertsSuche = False --> Rückwärtssuche
                        ' The loop stops at Rows.Fixed, so fixed header rows are never searched in
                        ' either direction.
                        For rowIdx As Integer = rowIdxStart To .Rows.Fixed Step -1
                            If Not .Item(rowIdx, .Col) Is Nothing Then
                                originalText = .Item(rowIdx, .Col).ToString
                                If nummerischSearch Then
                                    Dim numFound As Double = 0
                                    If Double.TryParse(originalText, numFound) Then
                                        If numFound >= nummerischValueSearch - Math.Abs(_NumWertAbweichung) And numFound <= nummerischValueSearch + Math.Abs(_NumWertAbweichung) Then
                                            rowIdxFound = rowIdx
                                        End If
                                    End If
                                Else
                                    Dim origTextGleichstand As String = originalText 'kein ToUpper liegt an CaseSensitiv
                                    Dim suchTextGleichstand As String = _SuchBuffer 'kein ToUpper liegt an CaseSensitiv
                                    If Not _CaseSensitiv Then 'beide Werte aufToUpper setzen
                                        origTextGleichstand = origTextGleichstand.ToUpper
                                        suchTextGleichstand = _SuchBuffer.ToUpper
                                    End If

                                    Select Case _MatchTyp
                                        Case EnumMatchTyp.mtAnfang
                                            If origTextGleichstand.StartsWith(suchTextGleichstand) Then
                                                rowIdxFound = rowIdx
                                            End If
                                        Case EnumMatchTyp.Whole
                                            If origTextGleichstand = suchTextGleichstand Then
                                                rowIdxFound = rowIdx
                                            End If
                                        Case EnumMatchTyp.mtTeil
                                            If origTextGleichstand.Contains(suchTextGleichstand) Then
                                                rowIdxFound = rowIdx
                                            End If
                                    End Select
                                End If
                                If rowIdxFound >= 0 Then Exit For
                            End If
                        Next
                    End If

                    If rowIdxFound >= 0 Then
                        foundInfoInstance = New FoundInfo
                        ' The row's UserData is converted with ToString, so every row that can be
                        ' found needs UserData set.
                        foundInfoInstance.FlexRowData = .Rows.Item(rowIdxFound).UserData.ToString
                        foundInfoInstance.FlexRowIdx = rowIdxFound
                        foundInfoInstance.FlexCol = .Col
                        foundInfoInstance.SearchBuffer = Me._SuchBuffer
                        foundInfoInstance.ErsetzBuffer = Me._ErsetzBuffer
                        foundInfoInstance.MatchTyp = Me._MatchTyp
                        foundInfoInstance.CaseSensitiv = Me._CaseSensitiv
                        ' At a hit this holds the found cell's text, as the scan stops right after
                        ' reading it.
                        foundInfoInstance.OriginalText = originalText

                        _AbCursorPosSuche = True
                        Me.fill_MainSearchFormControlsFromClassOptions() 'damit das Form dazu passt 
                    End If

                End With 'With FlexForm

        End Select 'treeview oder flex Suche 

        Return foundInfoInstance

    End Function

    ''' <summary>
    ''' Appends searchable nodes in depth-first order, a node before its children and siblings in
    ''' Nodes order, which is the order searchNext walks. Names starting with P or K are keyed by
    ''' name (a node named exactly K is left out but its children are still visited), names starting
    ''' with X by parent name, |, own name. OrderedDictionary.Add throws on a duplicate key, so
    ''' these keys must be unique across the tree.
    ''' </summary>
    Public Sub fillCollectionWithTree(ByVal parNode As TreeNode, ByVal parCollection As System.Collections.Specialized.OrderedDictionary)


        If parNode.Name.StartsWith("P") Or parNode.Name.StartsWith("K") Then
            If parNode.Name <> "K" Then parCollection.Add(parNode.Name, parNode)
        End If
        If parNode.Name.StartsWith("X") Then
            parCollection.Add(parNode.Parent.Name & "|" & parNode.Name, parNode)
        End If

        For Each knotenInstance As TreeNode In parNode.Nodes
            fillCollectionWithTree(knotenInstance, parCollection)
        Next

    End Sub

    ''' <summary>
    ''' Compares by reference against the first or last listed node of a freshly built list; no node
    ''' or an empty list counts as the end, which stops the Alle loops.
    ''' </summary>
    Private Function isTreeListEnd(ByVal parNode As TreeNode, ByVal parLast As Boolean) As Boolean
        If parNode Is Nothing Then Return True
        Dim sortedTree As New System.Collections.Specialized.OrderedDictionary
        For Each knotenInstance As TreeNode In Me._TreeForSearch.Nodes
            fillCollectionWithTree(knotenInstance, sortedTree)
        Next
        If sortedTree.Count = 0 Then Return True
        If parLast Then Return sortedTree.Item(sortedTree.Count - 1) Is parNode
        Return sortedTree.Item(0) Is parNode
    End Function

    ''' <summary>
    ''' Clears only the drop-down items; the text currently in the box stays.
    ''' </summary>
    Private Sub ClearTextCombo(ByVal parComboBox As ComboBox)
        If parComboBox Is Nothing Then Exit Sub
        parComboBox.Items.Clear()
    End Sub
    ''' <summary>
    ''' Does nothing before the form has been created or after EndSearchDialog released it.
    ''' </summary>
    Public Sub ClearSearchTextCombo()
        If _MainSearchForm Is Nothing Then Exit Sub
        ClearTextCombo(_MainSearchForm.cboSucheNach)
    End Sub
    Public Sub ClearReplaceTextCombo()
        If _MainSearchForm Is Nothing Then Exit Sub
        ClearTextCombo(_MainSearchForm.cboErsetzenMit)
    End Sub
    Public Sub ClearSearchAndReplaceTextCombo()
        ClearSearchTextCombo()
        ClearReplaceTextCombo()
    End Sub

End Class 'Such-Klasse 
