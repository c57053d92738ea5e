Partial Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    Friend WithEvents mnuAusBKI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblVglSchaetzungMessage As System.Windows.Forms.Label
    Friend WithEvents mnuTeilsicherungKostenplanung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuLBAuswahl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuDINAuswahl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator31 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuVergleichsprojekteHinzufuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVergleichsprojekteEntfernen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAusLVsInBestehendeSchaetzung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeilruecksicherungKostenplanung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grpBoxINFOVglPros As System.Windows.Forms.GroupBox
    Friend WithEvents grpBoxPreisVglPros As System.Windows.Forms.GroupBox
    Friend WithEvents grpBoxInEPorSchaetzwert As System.Windows.Forms.GroupBox
    Friend WithEvents rabAlsSchaetzwertUebernehemen As System.Windows.Forms.RadioButton
    Friend WithEvents rabAlsEPUebernehmen As System.Windows.Forms.RadioButton
    Friend WithEvents rabMittelwertpreis As System.Windows.Forms.RadioButton
    Friend WithEvents rabSpaltenpreis As System.Windows.Forms.RadioButton
    Friend WithEvents C1FlexGridClassicVglProINFO As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents popmnuSchaetzwertAlsBudgetUebernehmen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator34 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuErstelleVergleichsprojekt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuErstelleKorrespondingSchaetzungNachKGFreiVonProjekt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuErstelleKorrespondingSchaetzungNachDIN27606 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuErstelleKorrespondingSchaetzungNachLB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AusAMADEUSDatex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuPhaseZuordnen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuWirdZurLaufzeitGefuellt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LBPhaseSchaetzung As System.Windows.Forms.ToolStripStatusLabel

    Friend WithEvents ToolStripSeparator33 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDinLBBezeichnungenReorganisieren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator35 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelpContents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuHierarchieKomplettAufklappen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator36 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator37 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents popmnuVergleichsprojekteHinzufuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSDDBAnsicht As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TSMIAnsicht1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMIAnsicht2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMIAnsicht3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMIAnsicht4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMIAnsicht5 As System.Windows.Forms.ToolStripMenuItem
End Class
