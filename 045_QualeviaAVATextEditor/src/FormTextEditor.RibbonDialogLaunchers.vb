' Handles the clicks on the dialog launchers of the ribbon's paragraph, symbol, font and styles
' groups. The paragraph and font dialogs mark the document dirty only when confirmed with OK. The
' styles launcher creates and places the styles window on first use, or again once it has been
' disposed, then shows it owned by this form.
Imports C1.Win.C1Ribbon
Imports TXTextControl

Partial Friend Class FormTextEditor
    Inherits C1RibbonForm

    ' TX Text Control

    Private Sub RibbonGroupParagraph_DialogLauncherClick(sender As Object, e As System.EventArgs) Handles RibbonGroupParagraph.DialogLauncherClick

        Dim Result = _TextControl.ParagraphFormatDialog()

        ' Cancelling the dialog leaves the dirty flag as it was.
        If Result = Windows.Forms.DialogResult.OK Then

            _Document.SetDocumentDirty(True)

        End If

    End Sub

    Private Sub RibbonGroupSymbol_DialogLauncherClick(sender As Object, e As System.EventArgs) Handles RibbonGroupSymbol.DialogLauncherClick

        SetSymbol()

        ' Returns keyboard focus to the text after the symbol step.
        _TextControl.Focus()

    End Sub

    Private Sub RibbonGroupFont_DialogLauncherClick(sender As Object, e As System.EventArgs) Handles RibbonGroupFont.DialogLauncherClick

        Dim Result = _TextControl.FontDialog()

        If Result = Windows.Forms.DialogResult.OK Then
            _Document.SetDocumentDirty(True)
        End If

    End Sub

    Private Sub RibbonGroupStyle_DialogLauncherClick(sender As Object, e As System.EventArgs) Handles RibbonGroupStyles.DialogLauncherClick

        ' An open styles window is reused as it is, so this placement runs only when the window is
        ' created.
        If _StylesWindow Is Nothing OrElse _StylesWindow.IsDisposed Then
            _StylesWindow = New FormStyles(Me, _TextControl, TextControlVorlage)

            ' Position Stylefenster rechts oben
            _StylesWindow.StartPosition = FormStartPosition.Manual
            ' The window's right edge sits 24 px inside the form's right edge, e.g. form left 100,
            ' width 1000 and window width 300 give 776.
            _StylesWindow.Left = Me.Left + Me.Width - _StylesWindow.Width - 24
            ' The window sits 8 px below the ruler at the top of the text (_rulerBarVert), taken in
            ' screen coordinates, e.g. a ruler bottom at screen Y 250 gives 258.
            _StylesWindow.Top = Me._rulerBarVert.Parent.PointToScreen(New Point(0, Me._rulerBarVert.Bottom)).Y + 8
        End If

        ' As an owned form, the window stays in front of this form and is minimized with it.
        _StylesWindow.Owner = Me
        _StylesWindow.Show()

    End Sub

    Public Sub HandleRibbonEvents(sender As Object, e As RibbonEventArgs)
        ' Passes ribbon events on to the shared item handler.
        HandleItemEvent(sender, e)
    End Sub
End Class
