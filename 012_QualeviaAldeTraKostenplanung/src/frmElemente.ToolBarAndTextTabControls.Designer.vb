Partial Class frmElemente
    Inherits System.Windows.Forms.Form

    Friend WithEvents TSBEdit As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents TSBDelete As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents mnuUebernehemenUndFensterSchliessenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TSDDBCollapseGridDetail As ToolStripDropDownButton
    Friend WithEvents TSMIDummy1 As ToolStripMenuItem
    Friend WithEvents TSLPositioniere As ToolStripLabel
    Friend WithEvents TSCBMoveTo As ToolStripComboBox
    Friend WithEvents TSBMoveFirst As ToolStripButton
    Friend WithEvents TSBMovePrev As ToolStripButton
    Friend WithEvents TSBMoveNext As ToolStripButton
    Friend WithEvents TSBMoveLast As ToolStripButton
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents EinfuegenToolStripButton As ToolStripButton
    Friend WithEvents KopierenToolStripButton As ToolStripButton
    Friend WithEvents AusschneidenToolStripButton As ToolStripButton
    Friend WithEvents ToolStripSeparator12 As ToolStripSeparator
    Friend WithEvents mnuAktualisierenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LBGeheZuElement As ToolStripStatusLabel
    Friend WithEvents LBMovePrev As ToolStripStatusLabel
    Friend WithEvents LBMoveNext As ToolStripStatusLabel
    Friend WithEvents TSDDBNeu As ToolStripDropDownButton
    Friend WithEvents mnuUeberschriftHinzufuegenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuPositionHinzufuegenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuElementHinzufuegenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents WirdDynamischAusDateiGefuelltToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TabControlTexte As TabControl
    Friend WithEvents TabPageWurzelELE As TabPage
    Friend WithEvents TabPageUnterELE As TabPage
    Friend WithEvents TabPageELEPosition As TabPage
    Friend WithEvents panelELETexteW As Panel
    Friend WithEvents Axbp_HEKomplexbeschreibungW As AxbpHE.Axbp_HE
    Friend WithEvents lblKomplexbeschreibungW As Label
    Friend WithEvents Axbp_HEHinweistextW As AxbpHE.Axbp_HE
    Friend WithEvents lblHinweistextW As Label
    Friend WithEvents lblPreishinweisW As Label
    Friend WithEvents panelELETexteU As Panel
    Friend WithEvents Axbp_HEKomplexbeschreibungU As AxbpHE.Axbp_HE
    Friend WithEvents lblKomplexbeschreibungU As Label
    Friend WithEvents Axbp_HEHinweistextU As AxbpHE.Axbp_HE
    Friend WithEvents lblHinweistextU As Label
    Friend WithEvents lblPreishinweisU As Label
    Friend WithEvents Axbp_HEPreishinweisW As AxbpHE.Axbp_HE
    Friend WithEvents Axbp_HEPreishinweisU As AxbpHE.Axbp_HE
    Friend WithEvents panelELEPosition As Panel

End Class
