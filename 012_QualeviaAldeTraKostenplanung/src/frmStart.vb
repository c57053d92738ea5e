' Declares the state of the ribbon main form frmStart: designer controls held as Friend WithEvents
' fields, private references to helper objects from other libraries, and many flags, colors,
' strings, arrays and collections. No member here carries logic; each field starts at its type
' default (False, 0, Color.Empty or Nothing) until assigned. Fields marked WithEvents let Handles
' clauses in the class receive their events, and replacing such a reference moves those handlers
' to the new object. Two user32 imports and two style constants allow reading and rewriting a
' native window's style bits. The aliases NDP and VB give short prefixes for a namespace and for
' Microsoft.VisualBasic.
Imports NDP = Qualevia.AldeTra.Kostenplanung.BPNetKPL
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO
Imports BPControlsNet.BPDesign
Imports BPControlsNet.BPControl
Imports System.Runtime.InteropServices
Imports C1.Win.C1Ribbon
Imports BPControlsNet.BPListboxen
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmStart
    Inherits C1RibbonForm

    ''' <summary>
    ''' Public, so code outside the form can set it. Like every Boolean field here it starts False,
    ''' so False gives the behaviour used when nothing assigns it.
    ''' </summary>
    Public ShowVergleichsprojekteImTVProjekt As Boolean

    ''' <summary>
    ''' With WithEvents, the event binding follows the field: assigning a new instance detaches
    ''' Handles-bound handlers from the old object and attaches them to the new one. Assigning
    ''' Nothing stops the events.
    ''' </summary>
    Private WithEvents clsMassen As bradaVel.bp_Massen
    ''' <summary>
    ''' Plain references without WithEvents: events they may raise cannot be bound through Handles
    ''' clauses, and both stay Nothing until assigned.
    ''' </summary>
    Private clsBaudaten As bp_GetBaudaten.clsGetBaudaten
    Private clsStammtexte As bpClsStammtext.clsBpStamm32

    Private clsClip As bp_Runtime.bp_Clip

    ''' <summary>
    ''' Color is a structure whose default is Color.Empty, not black. Until something is remembered,
    ''' this holds Color.Empty, so check IsEmpty before restoring it.
    ''' </summary>
    Private colorCellBackColorRemember As Color
    Private bMassenClosed As Boolean

    Private mvarbShowNumericEditor As Boolean

    ''' <summary>
    ''' RaiseEvent on an event with no subscriber does nothing, so raising it needs no check for
    ''' listeners.
    ''' </summary>
    Event StammtextPositionenAdded As StammtextPositionenAddedEventHandler

    ''' <summary>
    ''' Three WithEvents references, each Nothing until created. Events are handled only from the
    ''' instance currently assigned.
    ''' </summary>
    Private WithEvents glob_bpDBDElemente As bpDBDElemente.DBDConnect
    Private WithEvents clsPost As bp_Runtime.bp_Post
    Private WithEvents globFrmPosLangform As frmPosLangform

    Private locFromLoad As Boolean
    Private locFirstUserAction As Boolean

    ' Farben zum hervorheben in der Tabelle
    Dim entsperrFarbeFlexProj, entsperrFarbeFlexLos, entsperrFarbeFlexBauteil As Color
    ''' <summary>
    ''' In a Dim list, the trailing As Color applies to every name. All four are therefore Color
    ''' fields, not Object, and each stays Color.Empty until set.
    ''' </summary>
    Dim entsperrFarbeFlexDINNRStufe1, entsperrFarbeFlexDINNRStufe2, entsperrFarbeFlexDINNRStufe3, entsperrFarbeFlexDINNRStufe4 As Color
    Dim highLightFarbeFlexProj, highLightFarbeFlexLos, highLightFarbeFlexBauteil As Color
    ''' <summary>
    ''' The highlight colors mirror the unlock colors one for one per level, but each is an
    ''' independent field that must be assigned separately.
    ''' </summary>
    Dim highLightFarbeFlexDINNRStufe1, highLightFarbeFlexDINNRStufe2, highLightFarbeFlexDINNRStufe3, highLightFarbeFlexDINNRStufe4 As Color
    'Farbe von schaetzwert oder ep in vergleichsspalte
    Dim vglSpaltenFarbeFlex As Color
    Dim vglSpaltenFarbeFlexAlternate As Color
    ''' <summary>
    ''' Like the other colors, these stay Color.Empty until assigned.
    ''' </summary>
    Dim vglSpaltenFarbeFlexAKTUELLE As Color
    ' Farbe von Ueberschriftenzeilen (Label) = (details 1. spalte varengrauer usw.)
    Dim colorUeberschriftenLabelGridsBackColor As Color
    Dim colorUeberschriftenLabelGridsForeColor As Color
    Dim colorUeberschriftenLabelGridsBorderColor As Color


    ''' <summary>
    ''' An array declared without bounds is Nothing until ReDim or assignment. Reading Length or
    ''' UBound before that throws, so test for Nothing first.
    ''' </summary>
    Dim merkSelectedRows() As Integer
    Dim bShowBudgetSpalteForAllSchaetzungenInVglView As Boolean
    Dim bImmerAlleKGsEinfuegen As Boolean
    Public bDimPSCHmit1Belegen As Boolean

    ''' <summary>
    ''' A VB Collection, indexed from 1, not 0. It is Nothing until a New Collection is assigned.
    ''' </summary>
    Dim CollOfPosIdsToMoveToCopy As Collection
    ''' <summary>
    ''' String fields start as Nothing, not as a string of length zero, so calling a member such as
    ''' Length on them before assignment throws.
    ''' </summary>
    Dim MOVEorCOPY As String
    Dim XMLKPLDragAndDrop As String
    Dim WarDoppelklick As Boolean
    Dim comeFrom_projektSpeichern As Boolean
    Dim LastStammtextDB As String

    ' für Vergleichsprojekteinblendung
    Dim takeMittelwertDerVergleichsprojekte As Boolean
    Dim takeAlsEPDerVergleichsprojekte As Boolean

    Dim sC1FlexGridClassicDetailSpalten_Voreinstellung As String

    Dim _HutStrukturID As Integer
    ''' <summary>
    ''' Long is 64-bit, wider than the Integer IDs around it. Copying a value above 2,147,483,647
    ''' into an Integer throws OverflowException.
    ''' </summary>
    Dim _Kundennummer As Long

    Dim bShowPRZVONGPSCHAETZByRoot As Boolean

    Dim bShowClassicStyle As Boolean

    Dim breiteAKTIVEBAR As Integer

    Dim _maxLetzteArbeiten As Integer
    ''' <summary>
    ''' Stays Nothing until created. The Integer beside it starts at 0.
    ''' </summary>
    Dim colOfMnuLetzteArbeiten As Collection

    ' jetzt globale frmDetail names = Detailelement
    Private WithEvents frmElementDetails As frmElemente

    Dim zusfasGridAusWegenElemente As Boolean

    ''' <summary>
    ''' Both colors default to Color.Empty until assigned.
    ''' </summary>
    Private _TreeSelectedNodeNoFocusColor As Color
    Private _TreeNodeNeutralColor As Color

    'Allgemeine Searchdialog
    Private WithEvents _SearchDialog As Qualevia.Allgemein.BPSearchDialogNET.clsBPSearch

    ' Laden
    Private bpDXML As bp_dXML.clsDBDxml

    ' für die Schaetzungsgrid mit dem flex grid
    Private _C1FlexGridClassicDetail_FullFormatted As Boolean

    ''' <summary>
    ''' A Thread can be started only once, so each new run needs a new instance. Controls belong to
    ''' the UI thread, so worker code that touches a grid must marshal through Invoke or
    ''' BeginInvoke.
    ''' </summary>
    Private _FormatGridThread As System.Threading.Thread
    Private _RowsOfGridAtStartThread As Integer

    ' Nur 1 Objekt bzw. diese Ressourcen
    Private _EPAnpassenBeiEingabeGPSCHAETZ As Boolean

    Private _ELEMENTErsetzenMode As Boolean

    '_AktuelleZeileHervorheben = True dann wird in der betreffenden Detailspalte Hintergrundfarbe gerendert ist besser
    '_AktuelleZeileHervorheben = False dann wird in der betreffenden Detailspalte Forecolor gerendert = Schrift
    '_AktuelleZeileHervorheben c1flexgridclassicdetail_click usw = false / ansonsten = true
    Private _AktuelleZeileHervorheben As Boolean

    ' für die Schaetzungsgrid Rahmen C1Flexgridlassic
    Private _BorderStandard_C1FlexGridClassicDetail As clsBorderProperties

    ''' <summary>
    ''' Direct-start values: the Integer fields default to 0 and the String fields to Nothing until
    ''' set.
    ''' </summary>
    Dim _StartmenueDirektaufrufKonstante As Integer
    Dim _StartmenueDirektaufrufSTRUKTURID As Integer
    Dim _StartmenueDirektaufrufPRJID As Integer
    Dim _StartmenueDirektaufrufPRJNR As String
    Dim _StartmenueDirektaufrufBKBNETID As Integer
    Dim _StartmenueDirektaufrufBKBNETBEZ As String

    ' Bei Programmstart wird bBefindMichImNew innMain auf True gesetzt
    Dim _BefindeMichImNew As Boolean

    Dim _LastNachLBoderDIN As String

    Dim nKPL_EDIT_yes1_no2 As Integer

    ' Trigger Schalter damit die oberen Spalteneinblendungen nicht doppelt codiert sind
    Dim bDoNootTrigger_C1FlexGridClassicDetail_SelChange As Boolean

    ' Hier kommen die Ressourcen der c1FlexGrid-Steuerungen
    '      die nur einmal sein koennen , sonst geht Farbzaehlung usw . in die Binsen

    Dim fontWINGDINGS As System.Drawing.Font

    ' Class for numericupdown for c1Flexgridclassic usw. newupdown
    Private WithEvents _FlexNumericEditor As FlexNumericEditor

    ''' <summary>
    ''' Array of Cursor objects, Nothing until filled.
    ''' </summary>
    Private animatedCursors As Cursor()

    ' API-Parameter zur Windowsbearbeitung MDI usw.
    Private Const GWL_STYLE As Integer = (-16)
    ''' <summary>
    ''' GWL_STYLE (-16) is the GetWindowLong index that selects the window style. WS_DISABLED is
    ''' style bit 27: &amp;H8000000 = 134217728.
    ''' </summary>
    Private Const WS_DISABLED As Integer = &H8000000

    ''' <summary>
    ''' Nothing until constructed. Add throws ArgumentException on a key already present, whereas
    ''' assigning through the indexer overwrites that key's value.
    ''' </summary>
    Private lastRowsCollectionSelectedLast As Collections.Generic.Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' Container for non-control components, following the Windows Forms designer pattern. It is
    ''' Nothing until created.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes these controls reachable from other code in the same assembly. WithEvents lets
    ''' their events be bound with Handles clauses.
    ''' </summary>
    Friend WithEvents imlTvProjekte As System.Windows.Forms.ImageList
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents SplitConMain As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitConRight As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelTree As System.Windows.Forms.Panel
    Friend WithEvents PanelPro As System.Windows.Forms.Panel
    Friend WithEvents PanelNavBar As System.Windows.Forms.Panel
    Friend WithEvents PanelKo As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    ''' <summary>
    ''' Menu item fields; their Click and DropDownOpening events can bind through Handles because of
    ''' WithEvents.
    ''' </summary>
    Friend WithEvents mnuProjekt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProjektNeu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProjektSpeichern As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProjektAendern As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuKostenschaetzungLoeschen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProjektLoeschenAlleModule As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparatorKostenschaetzungenNeu As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuNeuKostenschaetzungNachAKS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNeuKostenschaetzungNachDIN81 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNeuKostenschaetzungNachDIN93 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNeuKostenschaetzungNachLB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDrucken As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBeenden As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitConHorzMain As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitConHorzUnten As System.Windows.Forms.SplitContainer
    Friend WithEvents LblKostenschaetzungName As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuKostenschaetzungEigene As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBearbeiten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKostengruppenEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LBAktDetailAnzeige As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PBFortschritt As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents imlFlex As System.Windows.Forms.ImageList
    ''' <summary>
    ''' A drop-down button whose items are the ToolStripMenuItem fields that follow.
    ''' </summary>
    Friend WithEvents TSDDBCollapseGridDetail As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TSMIProjektebene As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMILosebene As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMIBauteilebene As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMIKostengruppenebene As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMIHierachie1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDummyForCustomKG As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Four toolbar buttons and one combo box, each with its own events.
    ''' </summary>
    Friend WithEvents TSBMoveFirst As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBMovePrev As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBMoveNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBMoveLast As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSCBMoveTo As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents TSSAnsicht As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSLPositioniere As System.Windows.Forms.ToolStripLabel
    Friend WithEvents mnuAusLVs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuVergleichsprojekteEntfernen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAusMDIDatei As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkAbCursorPositionUebernehemen As System.Windows.Forms.CheckBox
    Friend WithEvents btnCallProjektverwaltung As System.Windows.Forms.Button
    Friend WithEvents lblHutStrukturBez As System.Windows.Forms.Label
    Friend WithEvents ToolTipAllgemein As System.Windows.Forms.ToolTip
    Friend WithEvents mnuLoescheNULLWertZeilen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBudgetAlsSchaetzwertUebernehmen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSchaetzwertAlsBudgetUebernehemen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBudgetspalteAuf0Setzen As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The ribbon control from the ComponentOne library imported above, matching the C1RibbonForm
    ''' base class.
    ''' </summary>
    Friend WithEvents C1Ribbon1 As C1.Win.C1Ribbon.C1Ribbon
    Friend WithEvents ToolStripSeparator38 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSichernProjekte As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuZuruecksichernProjekte As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorWindows7Programmansicht As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuWindows7Programmansicht As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A separate control from the Windows Forms StatusStrip declared earlier; both exist on the
    ''' form as distinct fields.
    ''' </summary>
    Friend WithEvents C1StatusBar As C1.Win.C1Ribbon.C1StatusBar
    Friend WithEvents mnuLetzteArbeiten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDummyLetzteArbeiten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuElementeEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuElementeEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNeuKostenschaetzungNachELEMENTE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnDelStrukturfilter As System.Windows.Forms.Button
    Friend WithEvents popmnuElementeEinfuegenElementkatalog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuElementeEinfuegenElementkatalog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuElementeEinfuegenDBDKostenelemente As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuElementeEinfuegenDBDKostenelemente As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSTLBBauPosition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuSTLBBauPosition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSchnelldruckNachLBDIN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSichernElementkatalog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator39 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuZuruecksichernElementkatalog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuSTLBSTLKSTLByPosition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAusAlterElementKalkulation As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Ribbon items are not Windows Forms controls. Their Click events still bind through Handles
    ''' because the fields are WithEvents.
    ''' </summary>
    Friend WithEvents RibbonButtonSchaetzungReparierenDatenbank As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonMenuDatenbankReorganisierenDatenbank As C1.Win.C1Ribbon.RibbonMenu
    Friend WithEvents RibbonButtonProjektdateiReparierenDatenbank As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButtonSchaetzungReparierenDatenbank2 As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButtonLBReorganisierenDatenbank As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator14 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonButtonAdrReparierendatenbank As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonSeparator15 As C1.Win.C1Ribbon.RibbonSeparator
    Friend WithEvents RibbonButtonDPOOLReparieren As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents RibbonButtonSIRADOSBaudatenEinfSchaetzung As C1.Win.C1Ribbon.RibbonButton
    Friend WithEvents popmnuElementeEinfuegenDBDBIMElements As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Typed from the Axbp_Pro namespace. Like the other designer fields, it is Nothing until
    ''' assigned.
    ''' </summary>
    Friend WithEvents Axbp_Projekt1 As Axbp_Pro.Axbp_Projekt

    ''' <summary>
    ''' Binds the user32 export named GetWindowLong. With an Integer return, the style arrives as a
    ''' signed 32-bit value, so a style with bit 31 set reads negative. Masking with Or and And Not
    ''' still gives the right bits.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetWindowLong")>
    Private Shared Function GetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer) As Integer
    End Function

    ''' <summary>
    ''' SetWindowLong replaces the whole style and returns the previous value. To change only
    ''' WS_DISABLED, read the style with GWL_STYLE, then Or in WS_DISABLED to disable or And Not
    ''' WS_DISABLED to enable, and write the result back. Writing the constant alone would clear
    ''' every other style bit. Example: &amp;H16CF0000 Or &amp;H8000000 gives &amp;H1ECF0000.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SetWindowLong")>
    Private Shared Function SetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    End Function

End Class
