' Keeps a status bar in step with whichever of several tree grids sits on the selected tab, and
' routes toolbar and menu actions to that grid. Load restores the window position and Shown fills
' the grids before drawing the status bar. Closing saves the position. Row or column changes, tab
' switches and resizes all rebuild the status texts in one routine, which hands them to the
' label-layout routine. Printing, export and clipboard copy each work on a classic-grid copy
' loaded from a temporary XML file, and editing is cancelled in all seven grids.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic

Partial Public Class frmAnsichtLB_DIN
    Inherits System.Windows.Forms.Form

    Private Sub frmAnsichtLB_DIN_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the window position that the Load handler restores.
        Call modKoFunc.SaveWindowPosKPL(Me)
    End Sub

    Private Sub frmAnsichtLB_DIN_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call modKoFunc.LoadWindowPosKPL(Me)
        Call TransForm(Me, Nothing)
    End Sub

    Private Sub frmAnsichtLB_DIN_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Filling happens in Shown, after Load, so the first status bar update already sees filled
        ' grids with a current row.
        Call fillFlexGrids()
        Call aktualizeStatusBar()
    End Sub


    ''' <summary>
    ''' A label is shown only when its text is non-empty, and empty text hides it. The detail label
    ''' gets the status bar width less the 20 px gap and, if visible, the progress bar width. It
    ''' then gives up the width of each shown total and position label. For example, a bar of 800
    ''' with a 150 progress bar gives 630, and total 120 plus position 80 leave 430.
    ''' </summary>
    Private Sub SetStatusBarLabels(ByVal parLBAktDetailAnzeigeText As String, ByVal parLBGesamtbetragText As String, ByVal parLBPositionText As String)
        Dim lngPBFortschrittWidth As Integer = 20         'Auch der Abstand muss berücksichtigt werden

        If PBFortschritt.Visible = True Then lngPBFortschrittWidth += PBFortschritt.Width

        If parLBAktDetailAnzeigeText <> "" Then
            LBAktDetailAnzeige.Visible = True
            LBAktDetailAnzeige.Text = parLBAktDetailAnzeigeText
            ' The detail label is first set to the full free width. The total and position blocks
            ' below then take their own widths from it, so this line has to run before them.
            ' Set only when it changes: under Mono every width set lays the status bar out and paints it
            ' again, and the progress bar's Paint comes back here.
            If LBAktDetailAnzeige.Width <> StatusBar.Width - lngPBFortschrittWidth Then LBAktDetailAnzeige.Width = StatusBar.Width - lngPBFortschrittWidth
        Else
            LBAktDetailAnzeige.Visible = False
            LBAktDetailAnzeige.Text = parLBAktDetailAnzeigeText
        End If

        If parLBGesamtbetragText <> "" Then
            LBGesamtbetrag.Visible = True
            LBGesamtbetrag.Text = parLBGesamtbetragText
            LBAktDetailAnzeige.Width = LBAktDetailAnzeige.Width - LBGesamtbetrag.Width
        Else
            LBGesamtbetrag.Visible = False
            LBGesamtbetrag.Text = parLBGesamtbetragText
        End If


        If parLBPositionText <> "" Then
            LBPosition.Visible = True
            LBPosition.Text = parLBPositionText
            LBAktDetailAnzeige.Width = LBAktDetailAnzeige.Width - LBPosition.Width
        Else
            LBPosition.Visible = False
            LBPosition.Text = parLBPositionText
        End If
    End Sub

    Private Sub frmAnsichtLB_DIN_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Call aktualizeStatusBar()
    End Sub

    ''' <summary>
    ''' Does nothing when no grid is active or the current row is below 1. The detail text depends
    ''' on the row's UserData prefix: "KGLB" shows the tree column value and BEZEICHNUNG, "D" shows
    ''' the detail's path with its placeholders replaced, and anything else shows just "&gt;".
    ''' </summary>
    Private Sub aktualizeStatusBar()
        Dim locAktDetailAnzText As String
        Dim aktFlex As C1FlexGrid

        aktFlex = getAktiveFlex()
        If aktFlex IsNot Nothing Then
            With aktFlex
                If .Row >= 1 Then
                    With .Rows(.Row)
                        locAktDetailAnzText = ">"
                        If Not IsNothing(.UserData) Then
                            If .UserData.ToString.StartsWith("KGLB") Then
                                locAktDetailAnzText = "> " & .Item(aktFlex.Tree.Column).ToString & "   " & .Item("BEZEICHNUNG").ToString
                            ElseIf .UserData.ToString.StartsWith("D") Then
                                ' The detail collection is keyed by the same string the row
                                ' carries in UserData.
                                Dim locDet As cKoBKBNetDetail = _KoBKBNet.KoBKBNetDetailCol.Item(.UserData.ToString)
                                Dim locPfad As String = locDet.Pfad
                                locPfad = locPfad.Replace("PRONR__", Trt("Projekt") & ": ")
                                locPfad = locPfad.Replace("LOSNR__", Trt("Los") & ": ")
                                locPfad = locPfad.Replace("BAUNR__", Trt("Bauteil") & ": ")
                                locPfad = locPfad.Replace("ELENR__", Trt("Element") & ": ")
                                locAktDetailAnzText = "> " & locPfad
                            End If
                        End If
                    End With

                    ' A single space instead of an empty string keeps the total label visible,
                    ' with blank text, when the grid has no Tag.
                    Dim locGesamtbetragText As String = " "
                    If Not IsNothing(aktFlex.Tag) Then
                        ' The grid's Tag carries its total and is converted with CDec. For
                        ' example, 1234567.5 formats as 1,234,567.50 under a culture with comma
                        ' grouping, followed by the currency.
                        locGesamtbetragText = Trt("GB: ") & CDec(aktFlex.Tag).ToString("#,###,###,##0.00") & _KoBKBNet.Waehrung & "   "
                    End If

                    ' Counts start after the fixed rows. With one fixed row, Row 5 and Rows.Count
                    ' 21, this gives 5 - 1 + 1 = 5 and 21 - 1 - 1 + 1 = 20, so "5 / 20".
                    Dim locAktPositionText As String = CStr(.Row - .Rows.Fixed + 1) & " / " & CStr(.Rows.Count - 1 - .Rows.Fixed + 1)

                    SetStatusBarLabels(locAktDetailAnzText, locGesamtbetragText, locAktPositionText)

                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Matches the selected tab's name case-insensitively against the known tab pages. An unknown
    ''' tab gives Nothing, which every caller checks before using the grid.
    ''' </summary>
    Private Function getAktiveFlex() As C1FlexGrid
        Dim X As C1FlexGrid
        Select Case TabControlAnsichten.SelectedTab.Name.ToUpper
            Case "TabPageLB".ToUpper
                X = C1FlexGridLB
            Case "TabPageDIN18".ToUpper
                X = C1FlexGridDIN18
            Case "TabPageDIN06".ToUpper
                X = C1FlexGridDIN06
            Case "TabPageDIN93".ToUpper
                X = C1FlexGridDIN93
            Case "TabPageDIN81".ToUpper
                X = C1FlexGridDIN81
            Case "TabPageFreieKG".ToUpper
                X = C1FlexGridFreieKG
            Case "TabPageAKS".ToUpper
                X = C1FlexGridAKS
            Case Else
                X = Nothing
        End Select
        Return X
    End Function

    Private Sub C1FlexGrid_AfterRowColChange(ByVal sender As Object, ByVal e As RangeEventArgs) Handles _
        C1FlexGridLB.AfterRowColChange, C1FlexGridDIN06.AfterRowColChange, C1FlexGridDIN93.AfterRowColChange,
        C1FlexGridDIN81.AfterRowColChange, C1FlexGridFreieKG.AfterRowColChange, C1FlexGridAKS.AfterRowColChange,
        C1FlexGridDIN18.AfterRowColChange

        Call aktualizeStatusBar()
    End Sub

    Private Sub TabControlAnsichten_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabControlAnsichten.Selected
        Call aktualizeStatusBar()
    End Sub

    Private Sub TSMIAufklappen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSMIAufklappen.Click
        Dim aktFlex As C1FlexGrid = getAktiveFlex()
        If aktFlex IsNot Nothing Then
            ' Shows the outline down to level 1, while the collapse handler below uses level 0.
            aktFlex.Tree.Show(1)
        End If
    End Sub

    Private Sub TSMIZuklappen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSMIZuklappen.Click
        Dim aktFlex As C1FlexGrid = getAktiveFlex()
        If aktFlex IsNot Nothing Then
            aktFlex.Tree.Show(0)
        End If
    End Sub

    Private Sub TSBCloseApp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSBCloseApp.Click
        Me.Close()
    End Sub

    Private Sub TSBSchnelldruck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSBSchnelldruck.Click
        Dim aktFlex As C1FlexGrid = getAktiveFlex()
        If aktFlex IsNot Nothing Then
            ' The displayed grid is written to a temporary XML file and read into a new classic
            ' grid, so the print output is prepared on a copy.
            Dim locFlexname As String = GetTempFileName("")
            aktFlex.WriteXml(locFlexname)
            Dim locFlex As New C1FlexGridClassic
            locFlex.ReadXml(locFlexname)

            Dim locFNam As String = ""
            Dim locProjektDir As String = getProjektDirOfKoProjektAktuell()
            ' Without a project directory the file name stays empty.
            If locProjektDir <> "" Then
                locFNam = locProjektDir & "\" & KoProjektAktuell.ProNr & "_" & Text & TabControlAnsichten.SelectedTab.Text
            End If
            ' The title includes the current text of the total label, so it reflects the last
            ' status bar update.
            Dim locDruckBez As String = TabControlAnsichten.SelectedTab.Text & " - " & Trt("Übersicht") & _
                    "   " & _KoProjekt.ProNr & "   " & _KoProjekt.ProBez & "   " & _KoBKBNet.Bezeichnung &
                    "   " & IIf(_KoBKBNet.BruttoFlag, "BRUTTO", "NETTO").ToString & ": " & LBGesamtbetrag.Text

            ' Leaves the copy with no current row before it is handed to the quick print.
            locFlex.Row = -1
            C1FlexSchnelldruck(Me, locFlex, locDruckBez, "", locFNam, "", "")
        End If
    End Sub
    Private Sub mnuAbbrechenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbbrechenToolStripMenuItem.Click
        Me.Close()
    End Sub
    Private Sub mnuDruckvorschauToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDruckvorschauToolStripMenuItem.Click
        ' The print preview menu entry runs exactly the quick print path.
        Call TSBSchnelldruck_Click(sender, e)
    End Sub
    Private Sub mnuExportierenNachToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExportierenNachToolStripMenuItem.Click
        Dim aktFlex As C1FlexGrid = getAktiveFlex()
        If aktFlex IsNot Nothing Then
            Dim locFlexname As String = GetTempFileName("")
            aktFlex.WriteXml(locFlexname)
            Dim locFlex As New C1FlexGridClassic
            locFlex.ReadXml(locFlexname)

            Dim locPfadBasis As String = getProjektDirOfKoProjektAktuell()
            ' The suggested export name joins the form caption and the tab caption.
            Dim locDefaultFilename As String = Text & TabControlAnsichten.SelectedTab.Text

            Call C1FlexExportieren(Me, locFlex, locPfadBasis, locDefaultFilename, "")
        End If
    End Sub
    Private Sub TSBCopyToClipboard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSBCopyToClipboard.Click
        Dim aktFlex As C1FlexGrid = getAktiveFlex()
        If aktFlex IsNot Nothing Then
            Dim locFlexname As String = GetTempFileName("")
            aktFlex.WriteXml(locFlexname)
            Dim locFlex As New C1FlexGridClassic
            locFlex.ReadXml(locFlexname)

            ' Selects the whole copy, fixed rows and columns included, before it is turned into
            ' clipboard text.
            locFlex.Select(0, 0, locFlex.Rows - 1, locFlex.Cols - 1)
            Dim clipText As String = Flex_2_Clip(locFlex)
            ' The clipboard is cleared and replaced only when the text is not blank, so an empty
            ' grid leaves its old content in place.
            If clipText.Trim <> "" Then 'in Zwischenablage kopieren
                Clipboard.Clear()
                Clipboard.SetText(clipText)
            End If
        End If
    End Sub


    Private Sub C1FlexGridLB_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _
        C1FlexGridLB.BeforeEdit, C1FlexGridDIN06.BeforeEdit, C1FlexGridDIN93.BeforeEdit,
        C1FlexGridDIN81.BeforeEdit, C1FlexGridFreieKG.BeforeEdit, C1FlexGridAKS.BeforeEdit,
        C1FlexGridDIN18.BeforeEdit
        ' Cancelling every edit keeps all seven grids read-only.
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Each repaint of the progress bar shows the translated preparation message and hides the
    ''' total and position labels.
    ''' </summary>
    Private Sub PBFortschritt_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PBFortschritt.Paint
        Call SetStatusBarLabels(Trt("Daten werden aufbereitet"), "", "")
    End Sub
End Class
