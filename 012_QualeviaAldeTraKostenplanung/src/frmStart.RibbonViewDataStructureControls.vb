' Holds ribbon groups, menus, toolbars, buttons and separators of frmStart, a ribbon form, for the
' estimate table's view, the data services, the estimate structure and the navigation. Each is
' declared WithEvents, so any Handles clause elsewhere in the partial class binds to the control's
' events. Declaring a field here neither creates nor places the control; that happens only where
' an instance is assigned.
Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm


    ''' <summary>
    ''' Each field is Nothing until assigned, and its Handles bindings attach only when an instance
    ''' is stored in it. Assigning a new instance moves those bindings to it, so swapping a control
    ''' keeps its handlers.
    ''' </summary>
    Private WithEvents RibbonGroupSchaetzungstabelleAnsicht As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonMenuAnsichtenAnsichtSchaetzungstab As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonToolBarCBOGeheZuSchaetzungNavigation As C1.Win.C1Ribbon.RibbonToolBar
    Private WithEvents RibbonToolBarBTNSMoveSchaetzungNavigation As C1.Win.C1Ribbon.RibbonToolBar
    Private WithEvents RibbonButtonBerechtvergabeDatenDienste As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonMenuOptionenDatenDienste As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonButtonAllgemeineOptsDatenDienste As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparatorRibbonMenuOptionen1 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonDatenfelderEinstellenDatenDienste As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonAufStandardZurueckDatenDienste As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonNeuElementeSchaetzungStartBearbeiten As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonAllgemeineOptsApplicationMenuLeft As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonBeendenApplicationMenuLeft As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonKGAnlegenSchaetzungBearbeiten As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonGroup1 As C1.Win.C1Ribbon.RibbonGroup
    Private WithEvents RibbonButtonElementeEinfSchaetzungStruktur As C1.Win.C1Ribbon.RibbonButton
    ''' <summary>
    ''' The menu and the buttons after it are separate fields; a button shows inside this menu only
    ''' if it is added to the menu's items.
    ''' </summary>
    Private WithEvents RibbonMenuPositionenEinfSchaetzungStruktur As C1.Win.C1Ribbon.RibbonMenu
    Private WithEvents RibbonButtonPosEinfFreieEingabeSchaetzungStruktur As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonPosEinfStammSchaetzungStruktur As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonButtonPosEinfLVSchaetzungStruktur As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparator2 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonButtonMassenberechnungSchätzungInhalt As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonSeparator6 As C1.Win.C1Ribbon.RibbonSeparator
    Private WithEvents RibbonMenuAufZuGridDetailSchaetzungNavigation As C1.Win.C1Ribbon.RibbonMenu
End Class
