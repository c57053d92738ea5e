' Lets a calling program pass values into the project tree form and builds the tree those values
' ask for. The properties store and return the mvar fields, which the form reads: the start menu
' constant, filters, a project limit and the form position and size. buildTree closes any open
' search dialog, then maps mvarStartmenueKonstante to a window title, a tree-kind constant and one
' of two builder methods, and mvarShowStruktur picks between them. The search dialog events move
' the grid cursor to a found cell and drop the dialog reference when the search ends. So the start
' constant and ShowStruktur must be set before buildTree runs.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports Qualevia.Allgemein.BPSearchDialogNET

Partial Public Class frmProjTree
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Parameter aus Fremdprogramm
    Public Property StartmenueKonstante() As Integer
        Get
            Return mvarStartmenueKonstante
        End Get
        Set(ByVal Value As Integer)
            mvarStartmenueKonstante = Value
        End Set
    End Property

    ''' <summary>
    ''' Callers can only read this value, never set it; the form itself writes
    ''' mvarOutAufrufparameter.
    ''' </summary>
    Public ReadOnly Property OutAufrufparameter() As String
        Get
            OutAufrufparameter = mvarOutAufrufparameter
        End Get
    End Property

    'Parameter aus Fremdprogramm
    Private Property InShowUnassignedProjekts() As Boolean
        Get
            Return mvarInShowUnassignedProjekts
        End Get
        Set(ByVal Value As Boolean)
            mvarInShowUnassignedProjekts = Value
        End Set
    End Property

    'Parameter aus Fremdprogramm
    Public Property InIsStudent() As Boolean
        Get
            Return mvarInIsStudent
        End Get
        Set(ByVal Value As Boolean)
            mvarInIsStudent = Value
        End Set
    End Property

    'Parameter aus Fremdprogramm
    Private Property InShowGeschlosseneProjekte() As Boolean
        Get
            Return mvarInShowGeschlosseneProjekte
        End Get
        Set(ByVal Value As Boolean)
            mvarInShowGeschlosseneProjekte = Value
        End Set
    End Property

    'Parameter aus Fremdprogramm
    Public Property InProNrFilter() As String
        Get
            Return mvarInProNrFilter
        End Get
        Set(ByVal Value As String)
            mvarInProNrFilter = Value
        End Set
    End Property

    'Parameter aus Fremdprogramm
    Public Property InStrukturIDFilter() As Integer
        Get
            Return mvarInStrukturIDFilter
        End Get
        Set(ByVal Value As Integer)
            mvarInStrukturIDFilter = Value
        End Set
    End Property

    'Parameter aus Fremdprogramm
    Public Property InProjektIdToPositionTo() As Integer
        Get
            Return mvarInProjektIdToPositionTo
        End Get
        Set(ByVal Value As Integer)
            mvarInProjektIdToPositionTo = Value
        End Set
    End Property

    'Parameter aus Fremdprogramm
    Public ReadOnly Property ShowStruktur() As Boolean
        Get
            Return mvarShowStruktur
        End Get
    End Property

    'Parameter aus Fremdprogramm
    Public Property InMaxAnzProjs() As Integer
        Get
            Return mvarInMaxAnzProjs
        End Get
        Set(ByVal Value As Integer)
            mvarInMaxAnzProjs = Value
        End Set
    End Property

    ' Suchen und Netzknoten/Raumbuch/KPL/LV/Auftrag/Zahlungen

    Private Sub _SearchDialog_EndSearch() Handles _SearchDialog.EndSearch
        ' Clearing the reference matters because buildTree and C1FlexGrid1_GotFocus only act on
        ' the dialog while it is not Nothing.
        _SearchDialog = Nothing
    End Sub

    Private Sub _SearchDialog_PressedSuchen(ByVal parNewRowDataBzwNodeNameBzwRowIdx As FoundInfo, ByVal parNoMsg As Boolean) Handles _SearchDialog.PressedSuchen
        ' A Nothing result means the search found no match; the message repeats the search text in
        ' angle brackets unless parNoMsg suppresses it.
        If parNewRowDataBzwNodeNameBzwRowIdx Is Nothing Then
            If Not parNoMsg Then
                MsgBox(Trt("Suche nicht erfolgreich:") & " <" & _SearchDialog.SuchBuffer & ">", vbInformation Or vbSystemModal, Trt("Suche"))
            End If
        Else
            ' suchen über flexgrid
            Dim flexSearch As C1FlexGrid = _SearchDialog.FlexForSearch
            ' If the dialog has no grid assigned, the found position is ignored and the cursor
            ' stays where it is.
            If flexSearch IsNot Nothing Then
                Dim nIdx As Integer = parNewRowDataBzwNodeNameBzwRowIdx.FlexRowIdx
                Dim nCol As Integer = parNewRowDataBzwNodeNameBzwRowIdx.FlexCol
                Flex_MakeRowVisibleNewGrid(flexSearch, nIdx)   'in neuere Version geändert wg offenem Problem

                ' Row and Col are set after scrolling, so the cursor lands on the found cell in
                ' the visible part of the grid.
                flexSearch.Row = nIdx
                flexSearch.Col = nCol
            End If
        End If
    End Sub

    Private Sub C1FlexGrid1_GotFocus(sender As Object, e As EventArgs) Handles C1FlexGrid1.GotFocus
        If _SearchDialog IsNot Nothing Then    ' um falls Suchdialog offen ist sicherzustellen, dass auf avtives Flexgrid schaltet
            _SearchDialog.ShowSearchDialog(Me, C1FlexGrid1, Trt("Projektbaum durchsuchen"), "", "", True, False, True, True, EnumMatchTyp.TeilDesFeldes, 0, True)
        End If
    End Sub

    Private Sub buildTree()

        ' Suchdialog beenden
        If _SearchDialog IsNot Nothing Then
            _SearchDialog.EndSearchDialog()
            _SearchDialog = Nothing
        End If

        ' Was für ein Baum soll aufgebaut werden
        Select Case mvarStartmenueKonstante
            ' Each group of constants fixes the title, the tree kind and the builder pair; for
            ' example, 3300 gives "LV-Auswahl", TREE_PROJEKTE_MIT_LV and one of the LV builders.
            Case 1100, 1200, 1300, 2100, 3100, 4100, 4500, 5100, 5200, 6100, 6200
                Me.Text = Trt("Projektauswahl")
                Me.whatKindOfTree = TREE_STRUKTUREN_MIT_PROJEKTEN
                If mvarShowStruktur Then
                    buildTree_StrukturenMitProjekten()
                Else
                    buildTree_ProjekteOnly()
                End If


            Case 1400, 1500, 1600
                Me.Text = Trt("Schätzungs-/Kalkulationsauswahl")
                Me.whatKindOfTree = TREE_PROJEKTE_MIT_KPL
                If mvarShowStruktur Then
                    buildTree_ProjekteMitKPLs()
                Else
                    buildTree_ProjekteMitKPLsOnly()
                End If

            Case 2200, 2300, 2400
                Me.Text = Trt("Raumbuchauswahl")
                Me.whatKindOfTree = TREE_PROJEKTE_MIT_RB
                If mvarShowStruktur Then
                    buildTree_ProjekteMitRBs()
                Else
                    buildTree_ProjekteMitRBsOnly()
                End If

            Case 3200, 3300, 3400, 3500, 3600
                Me.Text = Trt("LV-Auswahl")
                Me.whatKindOfTree = TREE_PROJEKTE_MIT_LV
                If mvarShowStruktur Then
                    ' Only the LV builders receive the start constant, so they can behave
                    ' differently for 3200 through 3600.
                    buildTree_ProjekteMitLVs(mvarStartmenueKonstante)
                Else
                    buildTree_ProjekteMitLVsOnly(mvarStartmenueKonstante)
                End If

            Case 4200, 4300
                Me.Text = Trt("Auftragsauswahl")
                Me.whatKindOfTree = TREE_PROJEKTE_MIT_AUFTRAG
                If mvarShowStruktur Then
                    buildTree_ProjekteMitAuftraege()
                Else
                    buildTree_ProjekteMitAuftraegeOnly()
                End If

            Case 4400
                Me.Text = Trt("Zahlungsauswahl")
                Me.whatKindOfTree = TREE_PROJEKTE_MIT_AUFTRAG_ZAHLUNG
                If mvarShowStruktur Then
                    buildTree_ProjekteMitAuftraegeZahlungen()
                Else
                    buildTree_ProjekteMitAuftraegeZahlungenOnly()
                End If


            ' Any unlisted value, such as 9999, is handled exactly like the 1100 group.
            Case Else
                ' Vorsichtshalber
                ' eigentlich nicht erlaubt!
                ' Default-Baum: Projekte und Strukturen
                Me.Text = Trt("Projektauswahl")
                Me.whatKindOfTree = TREE_STRUKTUREN_MIT_PROJEKTEN
                If mvarShowStruktur Then
                    buildTree_StrukturenMitProjekten()
                Else
                    buildTree_ProjekteOnly()
                End If

        End Select

        ' Spaltenbreite richtig einstellen!!!
        C1FlexGrid1.AutoSizeCols(0, 0, 0)

    End Sub

    Private Sub buildTree_StrukturenMitProjekten()

        ' Enabled first and then possibly disabled again, so the button state never keeps a value
        ' from an earlier build.
        NeuToolStripButton.Enabled = True

        Dim nAnzProjekts As Integer = lGetProjektAnzahl()
        ' With a limit of 50 and 50 projects, the button is disabled; at 49 it stays enabled, and
        ' with a limit of 0 it is never disabled.
        If mvarInMaxAnzProjs > 0 Then
            If nAnzProjekts >= mvarInMaxAnzProjs Then
                NeuToolStripButton.Enabled = False
            End If
        End If


        ' The structure buttons and separators are always enabled and shown here, because this
        ' tree contains structure levels.
        ToolStripButtonNeueHierarchie.Enabled = True
        ToolStripButtonNeueUnterhierarchie.Enabled = True
        ToolStripButtonLoescheHierarchie.Enabled = True
        ToolStripSeparator3.Enabled = True
        ToolStripSeparator2.Enabled = True

        NeuToolStripButton.Visible = True
        ToolStripButtonNeueHierarchie.Visible = True
        ToolStripButtonNeueUnterhierarchie.Visible = True
        ToolStripButtonLoescheHierarchie.Visible = True
        ToolStripSeparator3.Visible = True
        ToolStripSeparator2.Visible = True


        ' Structures are filled first, then the projects.
        fill_Struktur(False)
        fill_ProjsUnderStruk()

    End Sub

    Private ReadOnly Property bProFilterIsOn As Boolean
        Get
            ' Only index 0 counts as "filter off"; every other index, including -1 when nothing is
            ' selected, counts as on.
            If cmbProFilter.SelectedIndex = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' InFormPosX, InFormPosY, InFormHeight and InFormWidth only store and return their fields;
    ''' nothing in this part applies them to the form.
    ''' </summary>
    Public Property InFormPosX() As Integer
        Get
            Return mvarInFormPosX
        End Get
        Set(ByVal Value As Integer)
            mvarInFormPosX = Value
        End Set
    End Property

    Public Property InFormPosY() As Integer
        Get
            Return mvarInFormPosY
        End Get
        Set(ByVal Value As Integer)
            mvarInFormPosY = Value
        End Set
    End Property

    Public Property InFormHeight() As Integer
        Get
            Return mvarInFormHeight
        End Get
        Set(ByVal Value As Integer)
            mvarInFormHeight = Value
        End Set
    End Property

    Public Property InFormWidth() As Integer
        Get
            Return mvarInFormWidth
        End Get
        Set(ByVal Value As Integer)
            mvarInFormWidth = Value
        End Set
    End Property
End Class
