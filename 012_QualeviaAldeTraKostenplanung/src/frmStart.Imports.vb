Imports Qualevia.AldeTra.Allgemein.BPKoGrpCrea
Imports BPNET_MDIEinlesen.NETMDIEinlesen

Partial Public Class frmStart

    Inherits C1.Win.C1Ribbon.C1RibbonForm

End Class
