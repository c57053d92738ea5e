' Defines a Windows Forms print dialog: it declares the form's buttons, text boxes, tab pages,
' check boxes and numeric fields, and the private fields for print options, IDs, heading and
' currency. The constructor builds the controls through InitializeComponent, so none of the
' control fields may be used before it has run. Dispose releases the components container and then
' hands over to the base form. Control fields are Nothing until InitializeComponent assigns them.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmDruck
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, any Handles clause in the class attaches to
    ''' whichever control is currently stored in the field. Assigning a new control moves those
    ''' handlers to it.
    ''' </summary>
    Friend WithEvents btnDrucken As System.Windows.Forms.Button
    Friend WithEvents btnVorschau As System.Windows.Forms.Button
    Friend WithEvents btnDruckKopfAuswahl As System.Windows.Forms.Button
    Friend WithEvents btnDruckListeAuswahl As System.Windows.Forms.Button
    Friend WithEvents txtDruckListe As System.Windows.Forms.TextBox
    Friend WithEvents txtDruckKopf As System.Windows.Forms.TextBox
    Friend WithEvents lblWaehrung As System.Windows.Forms.Label
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDruckDatum As System.Windows.Forms.Label
    Friend WithEvents btnWaehrungAuswahl As System.Windows.Forms.Button
    Friend WithEvents txtWaehrung As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ProgressBarDruck As System.Windows.Forms.ProgressBar
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents chkOhnePositionen As System.Windows.Forms.CheckBox
    Friend WithEvents chkMitNullzeilen As System.Windows.Forms.CheckBox
    Friend WithEvents nupBisKoGrpStufe As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSummenBisKoGrpStufe As System.Windows.Forms.Label
    Friend WithEvents lblBisKostengruppenstufe As System.Windows.Forms.Label
    Friend WithEvents nupSumBisKoGrpStufe As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtBTs As System.Windows.Forms.TextBox
    Friend WithEvents btnBTAuswahl As System.Windows.Forms.Button
    Friend WithEvents lblGewaehlteBTs As System.Windows.Forms.Label
    Friend WithEvents txtLose As System.Windows.Forms.TextBox
    Friend WithEvents btnLOSAuswahl As System.Windows.Forms.Button
    Friend WithEvents lblGewaelteLose As System.Windows.Forms.Label
    Friend WithEvents btnDruckListe As System.Windows.Forms.Button
    Friend WithEvents btnDruckKopf As System.Windows.Forms.Button
    Friend WithEvents lblDruckUeberschrift As System.Windows.Forms.Label
    Friend WithEvents txtUeberschrift As System.Windows.Forms.TextBox
    Friend WithEvents ToolTipUeberschrift As System.Windows.Forms.ToolTip
    Friend WithEvents chkMitLangtext As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents txtKGsLBs As System.Windows.Forms.TextBox
    Friend WithEvents btnKGAuswahl As System.Windows.Forms.Button
    Friend WithEvents lblGewaehlteKGs As System.Windows.Forms.Label
    Friend WithEvents chkMitElementeinhalt As System.Windows.Forms.CheckBox
    Friend WithEvents chkMitMassenberechnung As System.Windows.Forms.CheckBox
    Friend WithEvents chkMitKomplexbeschreibung As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents chkMitBemerkung As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Boolean fields start as False and Integer fields start as 0 until assigned. Any option left
    ''' unset therefore reads as off or zero.
    ''' </summary>
    Private privateMitVorschau As Boolean
    Private privateUnterdrueckeNullzeilen As Boolean
    Private privateUnterdrueckeElementeinhalt As Boolean
    Private privateOhnePositionen As Boolean

    Private privateMitMassenberechnung As Boolean
    Private privateMitLangtext As Boolean
    Private privateMitKomplexbeschreibung As Boolean

    ' neu 18.03.2019
    Private privateBisKostengruppenStufeDarstellen As Integer

    ' neu 07.07.2022
    Private privateSummenFuerKostengruppenStufe As Integer

    Private privateProjektZusammenfassung As Boolean
    ' lose IDs und BT-IDs verwirrend!
    Private privateLosIDs As String
    ''' <summary>
    ''' These strings are reference types, so they start as Nothing rather than as empty text. Code
    ''' that reads them before assignment has to allow for Nothing.
    ''' </summary>
    Private privateBTIDs As String
    Private privateKeineSummenInHeader As Boolean
    Private privateKgLbIDs As String
    Private privateKgLbNRs As String

    ''' <summary>
    ''' The explicit Nothing matches the default value, so the form starts with no cKoKostenGrpHead
    ''' object.
    ''' </summary>
    Private privateKoKostenGrpHead As cKoKostenGrpHead = Nothing

    ' Bemerkung
    Private privateMitBemerkung As Boolean


    ' 16.04.2024, Teilausdruck
    Private privateTeilausdruck As Boolean
    ''' <summary>
    ''' These two fields start as Nothing, like the ID strings above.
    ''' </summary>
    Private privateIds2SumNew4Teilausdruck As String
    Private privateKoBKBNetDetail_PRO4Teilausdruck As cKoBKBNetDetail

    ''' <summary>
    ''' Heading and currency text also start as Nothing until a value is stored.
    ''' </summary>
    Private mvarUeberschrift As String
    Private mvarWaehrung As String

    ''' <summary>
    ''' InitializeComponent has to come first because it creates the controls behind the WithEvents
    ''' fields.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only on an explicit Dispose call. When disposing is False the
        ' call comes from finalization, and managed objects must not be touched then. The Nothing
        ' check covers a form that never created a components container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base Dispose runs on both paths, so the form's own resources are released even when
        ' there is no container.
        MyBase.Dispose(disposing)
    End Sub

End Class
