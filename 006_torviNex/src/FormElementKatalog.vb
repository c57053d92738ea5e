' Declares the fields of a ribbon-based catalog form, split across a partial class. Runtime
' helpers and a stammtext component are declared WithEvents so the form can handle their events
' with Handles clauses. The catalog object, copy list, target grid and progress overlay hold
' working state. Three data objects are each paired with a combo box, and a fourth combo for
' prices stands alone. The designer-managed ribbon, menu and dialog controls are listed last.
Imports System.ComponentModel
Imports C1.Win.C1Ribbon
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports BPCoreLib
Imports C1.Win.C1List
Imports bpEleKatBase.bpEleKat
Imports bpEleKatDB
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormElementKatalog
    Inherits C1.Win.C1Ribbon.C1RibbonForm
    ''' <summary>
    ''' A Const is fixed at compile time, so every use of this key shares one spelling and no code
    ''' can change it at run time.
    ''' </summary>
    Private Const STR_ELEMENTENET As String = "ELEMENTENET"


    ''' <summary>
    ''' WithEvents moves event handlers to any new object assigned here and detaches them from the
    ''' old one, so replacing the instance needs no manual AddHandler.
    ''' </summary>
    Dim WithEvents bppost As bp_Runtime.bp_Post
    ''' <summary>
    ''' Declared without WithEvents, so this clip helper's events cannot be handled with Handles
    ''' clauses on this form.
    ''' </summary>
    Dim clsClip As bp_Runtime.bp_Clip

    Dim WithEvents bpstamm As bpClsStammtext.clsBpStamm32
    
    ''' <summary>
    ''' The declaration creates no instance, so members used before assignment find it Nothing.
    ''' </summary>
    Dim EleKat As bpEleKatBase.bpEleKat.ClassElementKatalog

    Private _CopyElementsList As ClassCopyList

    ''' <summary>
    ''' Declared without WithEvents, so any grid events this form needs must be wired with
    ''' AddHandler.
    ''' </summary>
    Dim TargetGrid As ElementKatalogGrid

#Region "Property"
    Private _ProgressBar As ProgressBarOverlay

    Dim _ReceiverName As String

    ''' <summary>
    ''' Boolean fields start as False, so the long-text details begin hidden until code sets this.
    ''' </summary>
    Dim _DetailsLangtextShown As Boolean

    Dim _CopyWindow As FormCopyWindow

    ''' <summary>
    ''' Each of these data objects sits next to a combo field; both are plain fields, so neither is
    ''' created or bound by this declaration.
    ''' </summary>
    Dim _Dimensionen As ClassElementKatalog_DB_Dimensionen
    Dim _C1ComboDimension As C1.Win.C1List.C1Combo

    Dim _Din276_06 As ClassElementKatalog_DB_D276_06
    Dim _C1ComboDin276_06 As C1.Win.C1List.C1Combo

    Dim _Din276_18 As ClassElementKatalog_DB_D276_18
    Dim _C1ComboDin276_18 As C1.Win.C1List.C1Combo

    ''' <summary>
    ''' Unlike the three combos above, this price combo has no paired data field here.
    ''' </summary>
    Dim _C1ComboPreise As C1.Win.C1List.C1Combo


#End Region

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets code in the same assembly reach these controls and lets the form bind
    ''' their events with Handles clauses.
    ''' </summary>
    Friend WithEvents RibbonButtonOldImport As C1.Win.C1Ribbon.RibbonButton
    ''' <summary>
    ''' This menu item and the next differ only by a trailing 1 and are separate instances, so each
    ''' needs its own handler.
    ''' </summary>
    Friend WithEvents EinfügenAlsNeuesElementToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EinfügenAlsNeuesElementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonTabAnsicht As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroup5 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonComboBoxFilter As C1.Win.C1Ribbon.RibbonComboBox
    Friend WithEvents RibbonButton1 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButton2 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButton10 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButton11 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButton12 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonTextBoxSearchText As C1.Win.C1Ribbon.RibbonTextBox
    Friend WithEvents RibbonToggleButtonFilter As C1.Win.C1Ribbon.RibbonToggleButton
    Friend WithEvents RibbonGroup4 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonButtonSkizze As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButtonLangtext As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup7 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonButtonPasteNew As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButtonFlexHierarchie As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButtonFlexDetail As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButtonExit As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents LöschenToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonButtonEinstellungen As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroupSave As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonButtonSaveNewElement As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonGroup8 As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonButtonCopyWindow As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents NeuesUnterelementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElementErfassenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelStamm As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabelStammSelektion As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBoxSkizzenPfad As System.Windows.Forms.TextBox
    Friend WithEvents ButtonSkizzenPfad As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents RibbonTab2 As C1.Win.C1Ribbon.RibbonTab
    Friend WithEvents RibbonGroupPreise As C1.Win.C1Ribbon.RibbonGroup
    Friend WithEvents RibbonButtonPreise As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents C1ThemeController1 As C1.Win.C1Themes.C1ThemeController
    Friend WithEvents RibbonBottomToolBar1 As C1.Win.C1Ribbon.RibbonBottomToolBar
    Friend WithEvents RibbonTopToolBar1 As C1.Win.C1Ribbon.RibbonTopToolBar
End Class
