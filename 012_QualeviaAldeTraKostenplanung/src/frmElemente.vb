' Declares a Windows Forms form's controls as event-capable fields (a label, image lists, a
' picture box, a button, a text box, a check box, a status label and context-menu items with
' separators) plus class-level state fields that begin unset until assigned.
Imports C1.Win.C1FlexGrid

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmElemente
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Each control field is declared WithEvents, so methods whose Handles clauses name it stay
    ''' bound to whatever object the field holds; assigning a new instance moves those handlers to
    ''' it.
    ''' </summary>
    Friend WithEvents Axbp_HELangtext As AxbpHE.Axbp_HE
    Friend WithEvents lblLangtext As Label
    Friend WithEvents ImageListBtnEinAusBlenden As ImageList
    Friend WithEvents btnpicTexteEinAusBlenden As PictureBox
    Friend WithEvents mnuElementErsetzenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorErsetzenEnde As ToolStripSeparator
    Friend WithEvents mnuPositionErsetzenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImageListTabPagePics As ImageList
    Friend WithEvents LBSep1_Blanks As ToolStripStatusLabel
    Friend WithEvents btnDBDKostenelemente As Button
    Friend WithEvents ContextMenuStripFlex As ContextMenuStrip
    Friend WithEvents popmnuDimensionWaehlenELEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents popmnuLBAuswahlELEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents popmnuDINAuswahlELEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents popmnuElementEinfuegenELEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents popmnuPositionEinfuegenPopELEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents popmnuUeberschriftEinfuegenELEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents popmnuElementErsetzenELEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents popmnuPositionErsetzenELEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As ToolStripSeparator
    Friend WithEvents popmnuLoeschenELEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents popmnuPreisWahlELEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents chkShowTextQuellenHistoryXML As CheckBox
    Friend WithEvents txtTextQuellenHistory As TextBox
    Friend WithEvents popmnuFaktorberechnungELEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents popmnuPositionEinfuegenELEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents popmnuSirAdosBaudatenELEToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' Dim at class level makes these Private fields. Both have the type cKoBKBNetDetail and stay
    ''' Nothing until assigned.
    ''' </summary>
    Dim mvarElementRoot As cKoBKBNetDetail
    Dim mvarSavedElementRoot As cKoBKBNetDetail

    Dim schaetzungAktuell As cKoBKBNet

    ''' <summary>
    ''' Stays False until code sets it.
    ''' </summary>
    Dim editableNrUndBezeichnung As Boolean
    ''' <summary>
    ''' The array starts as Nothing, not as an empty array, so reading its Length or indexing it
    ''' before assignment throws a NullReferenceException.
    ''' </summary>
    Dim merkSelectedRows() As Integer 'Merker für die selektierten Zeilen im Detailwert-Grid z:B. bei kopieren und einfügen oder ausschneiden und einfügen'

    ' Diese Erweiterung des Events dient zur Fragebeantwortung,
    ' ob die zwischengespeicherten Ergebnisse z.B. für den AVA-Sprung
    ' gespeichert werden sollen.

    Private locFrmProgress As frmProgress
    ''' <summary>
    ''' These helper fields are declared without New, so each stays Nothing until an instance is
    ''' assigned.
    ''' </summary>
    Private clsStammtexte As bpClsStammtext.clsBpStamm32
    Private clsClip As bp_Runtime.bp_Clip

    Private clsMassen As bradaVel.bp_Massen

    ''' <summary>
    ''' Also starts as Nothing until assigned.
    ''' </summary>
    Dim _BorderStandard_C1FlexRootElementDetail As clsBorderProperties

End Class
