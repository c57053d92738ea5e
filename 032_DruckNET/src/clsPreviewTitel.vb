Imports C1.Win.C1Preview

''' <summary>
''' Puts translated tooltip texts and captions on a frmPreview's C1 preview control. Each German
''' text passes through Trt before it is assigned. The toolbar buttons are set first, then the text
''' search panel and the thumbnail and outline captions. Apart from hiding the Reflow button,
''' nothing here changes how the preview behaves.
''' </summary>
Public Class clsPreviewTitel

    ''' <summary>
    ''' frmPrev.C1Preview must already exist, because every line here reads it.
    ''' </summary>
    Sub SetPreviewTitel(ByVal frmPrev As frmPreview)


        With frmPrev.C1Preview.ToolBars
            .File.Open.ToolTipText = Trt("Öffnen")
            .File.PageSetup.ToolTipText = Trt("Seiteneinstellung")
            .File.Print.ToolTipText = Trt("Drucken")
            ' Reflow is the only button hidden, so it has no tooltip text.
            .File.Reflow.Visible = False
            .File.Save.ToolTipText = Trt("Speichern")
            .Navigation.GoFirst.ToolTipText = Trt("Erste Seite anzeigen")
            .Navigation.GoLast.ToolTipText = Trt("Letzte Seite anzeigen")
            .Navigation.GoNext.ToolTipText = Trt("Nächste Seite anzeigen")
            .Navigation.GoPrev.ToolTipText = Trt("Vorherige Seite anzeigen")
            .Navigation.HistoryNext.ToolTipText = Trt("Nächste Ansicht")
            .Navigation.HistoryPrev.ToolTipText = Trt("Vorherige Ansicht")
            ' Continuous and FacingContinuous get the same text.
            .Page.Continuous.ToolTipText = Trt("Seiten fortlaufend anzeigen")
            .Page.Facing.ToolTipText = Trt("Druckansicht ganze Seite")
            .Page.FacingContinuous.ToolTipText = Trt("Seiten fortlaufend anzeigen")
            .Page.Single.ToolTipText = Trt("Seiten einzeln anzeigen")
            .Text.Find.ToolTipText = Trt("Suchen")
            .Text.Hand.ToolTipText = Trt("Verschiebenwerkzeug")
            .Zoom.ZoomFactor.ToolTipText = Trt("Zoomfaktor")
            .Zoom.ZoomIn.ToolTipText = Trt("Seite vergrößern")
            .Zoom.ZoomOut.ToolTipText = Trt("Seite verkleinern")
            .Zoom.ZoomInTool.ToolTipText = Trt("Vergrößerungswerkzeug")
            .Zoom.ZoomOutTool.ToolTipText = Trt("Verkleinerungswerkzeug")
            .Zoom.ZoomTool.ToolTipText = Trt("Zoomwerkzeug")
        End With

        With frmPrev.C1Preview
            ' The search panel labels are set on the same control, outside the toolbar block.
            .PreviewTextSearchPanel.SearchButton.Text = Trt("Text suchen")
            .PreviewTextSearchPanel.MatchCaseCheckBox.Text = Trt("Übereinstimmung Teil des Wortes")
            .PreviewTextSearchPanel.MatchWordCheckBox.Text = Trt("Übereinstimmung ganzes Wort")
            .PreviewTextSearchPanel.SearchUpCheckBox.Text = Trt("Nach oben suchen")
            .PreviewTextSearchPanel.FindWhatLabel.Text = Trt("Gefunden")
            .PreviewTextSearchPanel.FindWhatText = Trt("Text")
            .PreviewTextSearchPanel.PageCaptionText = Trt("Seite")
            .PreviewTextSearchPanel.HideButton.Text = Trt("Schließen")
            ' The captions of the thumbnail and outline views are set last.
            .ThumbnailViewCaption = Trt("Miniaturansicht")
            .OutlineViewCaption = Trt("Positionen")
        End With
    End Sub


End Class
