Partial Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    Friend WithEvents C1FlexGridClassicDetail As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents mnuSchaetzungUmbenennen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLosEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBauteilEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFreieEingabeEinfuegen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuLoescheAktPos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabControlTrees As System.Windows.Forms.TabControl
    Friend WithEvents TabPageProjekte As System.Windows.Forms.TabPage
    Friend WithEvents tvProjekte As System.Windows.Forms.TreeView
    Friend WithEvents TabPageHierarchie As System.Windows.Forms.TabPage
    Friend WithEvents tvHierarchie As System.Windows.Forms.TreeView
    Friend WithEvents imlTvHierarchie As System.Windows.Forms.ImageList
    Friend WithEvents C1FlexGridClassicNachDINNR As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents mnuAnsicht As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuZusfasGridEin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUnterenBereichEinblenden As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTreeEinblenden As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelKoVgl As System.Windows.Forms.Panel
    Friend WithEvents C1FlexGridClassicVgl As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
    Friend WithEvents Button3 As System.Windows.Forms.Button
End Class
