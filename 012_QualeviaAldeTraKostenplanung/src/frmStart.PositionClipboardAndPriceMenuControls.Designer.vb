Partial Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    Friend WithEvents mnuInfoZuKostenplanung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNeuNummerierenVonPositionen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuVergleichSchaetzungsauswahl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAktualisierenProjektbaum As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProjektkostenauswertung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator25 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents popmnuSchaetzungKopierenAktive As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator26 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents popmnuSchaetzungLoeschen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPositionEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFreieEingabePosition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStammtextePosition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLeistungsverzeichnisPosition As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTipC1FlexGridClassicDetail As System.Windows.Forms.ToolTip
    Friend WithEvents mnuExportierenNach As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuMassenberechnung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuAusschneiden As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuKopieren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator27 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator28 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAusschneiden As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuKopieren As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuErstelleSchaetzungNachDIN27681 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator29 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBudgetspalteNeuBerechnen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator30 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents popmnuErstelleVergleichsprojekt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuFlexDetailVglPro As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSpalteAlsEPUebernehmen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSpalteAlsSchaetzwertUebernehmen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSchnelldruckInvestitionsgenehmigung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAusLVsInNeueSchaetzung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSchaetzpreisanpassung As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents timerCursorAnimation As System.Windows.Forms.Timer
    Friend WithEvents mnuAusExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents popmnuAlleGEWO276UntergruppenEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorBerechtigungsvergabe As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBerechtigungsvergabe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator32 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LBLesestatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LBPosition As System.Windows.Forms.ToolStripStatusLabel
End Class
