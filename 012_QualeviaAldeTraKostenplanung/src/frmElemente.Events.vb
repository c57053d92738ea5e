' Declares the events this form can raise for subscribers, and a button held in a WithEvents field
' so that Handles clauses can attach to its events.
Partial Public Class frmElemente
    Inherits System.Windows.Forms.Form

    Public Event BeforeElementChanged As BeforeElementChangedEventHandler
    Public Event SaveButtonClicked As SaveButtonClickedEventHandler
    Public Event MoveToPrevNextElementInSchaetzung As MoveToPrevNextElementInSchaetzungEventHandler
    ''' <summary>
    ''' Private, so only code inside this class can raise or subscribe to it.
    ''' </summary>
    Private Event StammtextPositionenAdded As StammtextPositionenAddedEventHandler
    Public Event EventDoDBDKostenelemente As EventDoDBDKostenelementeEventHandler


    Protected Friend WithEvents btnDBDBIMElements As System.Windows.Forms.Button
End Class
