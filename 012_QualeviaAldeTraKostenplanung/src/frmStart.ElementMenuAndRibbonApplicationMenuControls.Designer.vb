Partial Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    Friend WithEvents mnuGrafischeDarstellung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator40 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuElementErsetzenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCADSchnittstelleDefinieren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorCADDef As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCADEinlesen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorCADEinlesen As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuUeberschriftEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuUeberschriftEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator_neuNach As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents popmnuNeuNachDIN276 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuNeuNachLB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuNeuNachEigenerKG As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuNeuNachElement As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents RibbonApplicationMenu As C1.Win.C1Ribbon.RibbonApplicationMenu
    Private WithEvents RibbonConfigToolBar1 As C1.Win.C1Ribbon.RibbonConfigToolBar
    Private WithEvents RibbonQat1 As C1.Win.C1Ribbon.RibbonQat
    Private WithEvents RibbonTabStart As C1.Win.C1Ribbon.RibbonTab
    Private WithEvents RibbonGroupProjektStart As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonButtonProjektNeuApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents rmnuRibbonMenuStyles As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonButtonKlassischeAnsicht As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonProjektNeuStartProjekt As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonProjektSpeichernApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonBeendenApplicationMenu As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonPBFortschritt As C1.Win.C1Ribbon.RibbonProgressBar
    Private WithEvents RibbonLabelAktDetailAnz As C1.Win.C1Ribbon.RibbonLabel
    Private WithEvents RibbonLabelBruttoNetto As C1.Win.C1Ribbon.RibbonLabel
    Private WithEvents RibbonLabelAktiveSchaetzung As C1.Win.C1Ribbon.RibbonLabel
    Private WithEvents RibbonLabelPhaseSchaetzung As C1.Win.C1Ribbon.RibbonLabel
    Private WithEvents RibbonLabelLesestatus As C1.Win.C1Ribbon.RibbonLabel
    Private WithEvents RibbonLabelPosition As C1.Win.C1Ribbon.RibbonLabel
    Private WithEvents rmnuRibbonMenuHelp As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonButtonHelpContents As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparatorHelp1 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonInfoKostenplanung As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparatorAnsichten1 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonToggleGroupAnsicht As C1.Win.C1Ribbon.RibbonToggleGroup
    Private WithEvents RibbonToggleButtonAnsichtBlue As C1.Win.C1Ribbon.RibbonToggleButton
    Private WithEvents RibbonToggleButtonAnsichtSilver As C1.Win.C1Ribbon.RibbonToggleButton
    Private WithEvents RibbonToggleButtonAnsichtBlack As C1.Win.C1Ribbon.RibbonToggleButton
    Private WithEvents RibbonSeparatorBruttoNetto As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonSeparatorAktiveSchaetzung As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonSeparatorPhaseSchaetzung As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonSeparatorLesestatus As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonProjektLoeschenApplicdationMenu As C1.Win.C1Ribbon.RibbonButton

End Class
