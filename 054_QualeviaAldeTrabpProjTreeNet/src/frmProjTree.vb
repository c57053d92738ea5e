' Partial ribbon form that declares the toolbar buttons, panels, label, button and checkbox of a
' project tree window, and holds its call and filter settings. Several defaults are read from ini
' entries when the instance is created, before the constructor body runs. The constructor builds
' the controls through InitializeComponent, and Dispose releases the component container before
' base cleanup.
Option Strict On
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmProjTree
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The controls are declared WithEvents so that Handles clauses can attach event handlers to
    ''' them.
    ''' </summary>
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonTakeOk As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents ÖffnenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SpeichernToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DruckenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AusschneidenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents KopierenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents EinfügenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HilfeToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonSearch As System.Windows.Forms.ToolStripButton
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblHutStrukturBez As System.Windows.Forms.Label
    Friend WithEvents btnDelStrukturfilter As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonNeueHierarchie As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonNeueUnterhierarchie As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLoescheHierarchie As System.Windows.Forms.ToolStripButton
    Friend WithEvents chkShowStruktur As System.Windows.Forms.CheckBox

#Region "Declarations"

    Private mvarStartmenueKonstante As Integer = 0

    ' ##### frmMain7 = 0
    ' ##### frmStudium = -1
    ' ##### Treeaufruf = -2
    ' ##### frmMainPolydor = -4
    ' #####frmStyleBuch = -5
    ' #####frmPresseBuch = -6
    ' #####PresseBuchAufruf = -7

    Private mvarOutAufrufparameter As String = ""
    'aufrufformnummer + ProId
    Private mvarInShowUnassignedProjekts As Boolean = CBool(ModBpIniNET.Bechwin_Eintrag("Projektverwaltung", "ShowUnassignedProjects", -1))
    Private mvarInIsStudent As Boolean = False
    ''' <summary>
    ''' The default ini value of 0 gives CBool(0) = False, which is negated to True, so closed
    ''' projects are shown unless NurAktivStatus holds a nonzero value.
    ''' </summary>
    Private mvarInShowGeschlosseneProjekte As Boolean = Not CBool(ModBpIniNET.Bechwin_Eintrag("Projektfilter", "NurAktivStatus", 0))
    Private mvarInProNrFilter As String = ""
    Private mvarInStrukturIDFilter As Int32 = -1
    Private mvarInProjektIdToPositionTo As Int32 = 0				'-1 = FirstProject TreeNode
    ''' <summary>
    ''' The default of -1 converts to True, so the structure display is on unless the ini entry is
    ''' set to 0.
    ''' </summary>
    Private mvarShowStruktur As Boolean = CBool(ModBpIniNET.Bechwin_Eintrag("ProjektTree", "ShowStruktur", -1))
    ''' <summary>
    ''' Starts False on every new instance, before any load has run.
    ''' </summary>
    Private comeFromLoad As Boolean = False
    Private mvarInMaxAnzProjs As Int32 = 0
    Private treeColumnInGrid As Int32 = 0								'Spalte, in der der Treeknoten ist
    Private archivID As Int32 = 0
    Private whatKindOfTree As Int32 = 0
    ''' <summary>
    ''' Seven distinct tree-kind codes, spaced 100 apart from 100 to 700; whatKindOfTree starts at
    ''' 0, which matches none of them.
    ''' </summary>
    Private Const TREE_STRUKTUREN_MIT_PROJEKTEN As Int32 = 100
    Private Const TREE_PROJEKTE_ONLY As Int32 = 200
    Private Const TREE_PROJEKTE_MIT_KPL As Int32 = 300
    Private Const TREE_PROJEKTE_MIT_RB As Int32 = 400
    Private Const TREE_PROJEKTE_MIT_LV As Int32 = 500
    Private Const TREE_PROJEKTE_MIT_AUFTRAG As Int32 = 600
    Private Const TREE_PROJEKTE_MIT_AUFTRAG_ZAHLUNG As Int32 = 700
    ''' <summary>
    ''' Starts as Nothing, so no search dialog events arrive until an instance is assigned to this
    ''' WithEvents field.
    ''' </summary>
    Private WithEvents _SearchDialog As Qualevia.Allgemein.BPSearchDialogNET.clsBPSearch = Nothing

    '###############################################################
    'PARAMETER für Drucktool
    '###############################################################
    Private mvarInFormPosX As Int32 = 0
    ''' <summary>
    ''' Position and size start at 0 and keep that value until they are set.
    ''' </summary>
    Private mvarInFormPosY As Int32 = 0
    Private mvarInFormHeight As Int32 = 0
    Private mvarInFormWidth As Int32 = 0
    ''' <summary>
    ''' The regular row display height defaults to 17, and the second value, with the ZA suffix,
    ''' defaults to 15.
    ''' </summary>
    Private _RowDisplayHeight As Int32 = 17
    Private _RowDisplayHeightZA As Int32 = 15

#End Region  ' Declarations

    ''' <summary>
    ''' The controls exist only after InitializeComponent has run, so code that touches them must
    ''' come after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is disposed even if disposing the container throws.
        Try
            ' When disposing is False, the component container is left alone and only the base
            ' cleanup runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
