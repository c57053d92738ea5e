Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Jobs of the main window on an estimate: SIRADOS data dropped on a cost group, elements that arrive
''' while no estimate is shown, and the quick print.
''' </summary>
Public Class MainWindowActionTests

    ''' <summary>SIRADOS data holding only a preliminary remark (no unit) takes no position and says so.</summary>
    <Fact>
    Public Sub SiradosPreliminaryRemarkAloneTakesNoPosition()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2882, "M8-82", 28820)
        Dim baudaten As String = String.Join(vbCrLf, "[FORMAT]a;ASCII;Format[END]", "#BEGIN[OBJECT]1", "[EINTRAG]012.0001;POSITION[END]",
                                             "[KURZTEXT]a;Vorbemerkung zum Mauerwerk[END]", "#END[OBJECT]1", "[EMDIE]")
        Dim messages = MitSchaetzung(2882, 28820,
            Sub(form, grid) MainWindowUser.DropText(grid, GridZeile(grid, kg), baudaten, DragDropEffects.Copy))
        Assert.Contains(messages, Function(m) m.StartsWith("Übernahme 0 Positionen"))
        Assert.Empty(Lies(kg.FullDatabaseName, "SELECT ID FROM BKBNetDetail WHERE ParentID = " & kg.ID))
    End Sub

    ''' <summary>Elements that the catalogue sends while no estimate is shown leave the window usable.</summary>
    <Fact>
    Public Sub ElementsArrivingWithoutAnEstimateLeaveTheWindowEnabled()
        Dim post As bp_Runtime.bp_Post = New bp_Runtime.bp_Post
        Call New MainWindowUser().Run(
            Sub(form)
                Assert.False(MainWindowUser.Member(Of Boolean)(form, "bIsKostenschaetzungView"))
                post.PostSend(bp_Runtime.enumPOST_SenderType.Modul, "ELEMENTENET", 0, bp_Runtime.enumPOST_ReceiverType.Modul, "kostenplanung", 0,
                              bp_Runtime.enumPOST_MessageType.POST_MESSAGE, 0, False, "", "", "<Elemente><Element><Data><Nummer>E-1</Nummer></Data></Element></Elemente>",
                              bp_Runtime.enumCLIP_StorageArea.BP_CLIP_STORAGE_ALL, False, False)
                Application.DoEvents()
            End Sub)
    End Sub

    ''' <summary>Quick print after a click on the tab of the project tree prints the estimate shown.</summary>
    <Fact>
    Public Sub QuickPrintFromTheTreeTabPrintsTheEstimate()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(2884, "M8-84", 28840)
        Position(kg, "0010", "Fenster", 6, 700D)
        Dim titel As String = ""
        MitSchaetzung(2884, 28840,
            Sub(form, grid)
                form.ActiveControl = TestSetup.Find(Of TabControl)(form, "TabControlTrees")
                MitDialog(Of bp_Schnelldruck.frmSchnelldruckVorschau)(
                    Sub(vorschau)
                        titel = vorschau.Text
                        vorschau.Close()
                    End Sub,
                    Sub() Klick(form, "mnuSchnelldruck"))
            End Sub)
        Assert.StartsWith("Schätzung: 'Schätzung M8-84' nach", titel)
    End Sub
End Class
