' Handles the start form's ribbon and context-menu commands. Most buttons pass straight on to an
' existing menu or popup handler, while the color markers on cost-estimate rows are set and
' cleared here. Marking commands act only while bIsKostenschaetzungView is set. They take row
' indices from C1FlexGridClassicDetail, map each row's RowData ID to a cKoBKBNetDetail of
' KoProjektAktuell.KoBKBNetAktuell, store its FarbeRGB and redraw the marker image in the last
' fixed column, with ShowCursor on while markers are drawn and off, arrow image restored, once
' none remain. Other handlers hand off to the start menu program, start clsBaudaten or the default
' browser, repair the estimate database and add a developer-only ribbon group.
Imports C1.Win.C1Themes
Imports System.IO
Imports System.Data.Odbc
Imports bp_Runtime
Imports System.ComponentModel


Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm


#Region "C1Ribbon-Ribbon Definitions"

#End Region


#Region "C1Ribbon-Ribbon"

    ''' <summary>
    ''' Starts a new estimate of kind cKoKostenGrpHead.NachElemente with no preselected ID or name
    ''' and without the open-project info message or extra info. Interface message creation and post
    ''' sending stay on, and the estimate is not put into a new project database.
    ''' </summary>
    Private Sub RibbonButtonNachELEMENTEApplicationMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonNachELEMENTEApplicationMenu.Click

        Dim parKoArtStr As String = cKoKostenGrpHead.NachElemente
        Dim parSelectedId As String = ""
        Dim parKoName As String = ""

        Dim bShowOpenPrjDialogInfoMsg As Boolean = False

        Dim bWithInfo As Boolean = False

        Dim bCreateSchnittstellenMessage As Boolean = True

        Dim bPostSendActiv As Boolean = True

        Dim bToNewPrjDB As Boolean = False

        Dim bCorrectlyCreated As Boolean = False

        neuKostenschaetzung(parKoArtStr,
                            parSelectedId,
                            parKoName,
                            bShowOpenPrjDialogInfoMsg,
                            bWithInfo,
                            bCreateSchnittstellenMessage,
                            bPostSendActiv,
                            bToNewPrjDB,
                            bCorrectlyCreated)


    End Sub

    Private Sub RibbonButtonPosEinfSTLBBauSchaetzungStruktur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPosEinfSTLBBauSchaetzungStruktur.Click
        popmnuSTLBBauPosition_Click(sender, e)
    End Sub

    Private Sub RibbonButtonSchnelldruckNachLBDINApplicationMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonSchnelldruckNachLBDINApplicationMenu.Click
        mnuSchnelldruckNachLBDIN_Click(sender, e)
    End Sub

    Private Sub RibbonButtonElementeDBDEinfSchaetzungStruktur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonElementeDBDEinfSchaetzungStruktur.Click
        popmnuElementeEinfuegenDBDKostenelemente_Click(sender, e)
    End Sub

    Private Sub RibbonButtonElementeDBDBIMEinfSchaetzungStruktur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonElementeDBDBIMEinfSchaetzungStruktur.Click
        popmnuElementeEinfuegenDBDBIMElements_Click(sender, e)
    End Sub


    ''' <summary>
    ''' After the element catalog backup handler returns, the visual style is read again from the
    ''' INI settings and reapplied to the form.
    ''' </summary>
    Private Sub RibbonButtonSichernELEKAT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonSichernELEKAT.Click
        mnuSichernElementkatalog_Click(sender, e)
        VisualStyle = getVisualStyleFromINI()
    End Sub

    ''' <summary>
    ''' Same as the backup command: the restore handler runs first, then the visual style from the
    ''' INI settings is applied again.
    ''' </summary>
    Private Sub RibbonButtonZuruecksichernELEKAT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonZuruecksichernELEKAT.Click
        mnuZuruecksichernElementkatalog_Click(sender, e)
        VisualStyle = getVisualStyleFromINI()
    End Sub

    ''' <summary>
    ''' Goes through the application-menu handler, so both quick-print buttons end in
    ''' mnuSchnelldruckNachLBDIN_Click.
    ''' </summary>
    Private Sub RibbonButtonSchnelldruckNachLBDINStartReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonSchnelldruckNachLBDINStartReports.Click
        RibbonButtonSchnelldruckNachLBDINApplicationMenu_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Also handles popmnuNeuNachEigenerKG, so the ribbon button and the popup entry open the same
    ''' choice.
    ''' </summary>
    Private Sub RibbonButtonNeuNachEigeneKGStartBearbeiten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonNeuNachEigeneKGStartBearbeiten.Click, popmnuNeuNachEigenerKG.Click
        neuKostenschaetzungNachEigeneMitWahl()
    End Sub

    Private Sub RibbonButtonBearbeiteAktZeileSchaetzungAktionen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonBearbeiteAktZeileSchaetzungAktionen.Click
        popmnuBearbeiteAktuellePosition_Click(sender, e)
    End Sub


    ''' <summary>
    ''' One handler for all five color buttons. Each button's Tag carries the color string that is
    ''' stored as FarbeRGB, so a new color needs a button with a Tag that is listed in this Handles
    ''' clause.
    ''' </summary>
    Private Sub RibbonButtonFarbeSetzenXXXAnsichtSchaetzungstab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab.Click, RibbonButtonFarbeSetzenGelbAnsichtSchaetzungstab.Click, RibbonButtonFarbeSetzenGruenAnsichtSchaetzungstab.Click, RibbonButtonFarbeSetzenBlauAnsichtSchaetzungstab.Click, _
        RibbonButtonFarbeSetzenOrangeAnsichtSchaetzungstab.Click

        ' Outside the estimate view, or for a button without a Tag, the click does nothing.
        If bIsKostenschaetzungView Then
            Dim oRibbButtonSetColor As C1.Win.C1Ribbon.RibbonButton = CType(sender, C1.Win.C1Ribbon.RibbonButton)
            If oRibbButtonSetColor IsNot Nothing Then
                If oRibbButtonSetColor.Tag IsNot Nothing Then
                    Dim parFarbStr As String = oRibbButtonSetColor.Tag.ToString

                    farbmerkerSetzen(parFarbStr)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps a popup menu item to its ribbon twin by name. The item name minus the "popmnu" prefix
    ''' is the key in RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab, e.g.
    ''' popmnuRibbonButtonFarbeSetzenRotAnsichtSchaetzungstab gives
    ''' RibbonButtonFarbeSetzenRotAnsichtSchaetzungstab, whose Tag then supplies the color. The type
    ''' test is exact, so a subclass of ToolStripMenuItem does not pass, and renaming either item
    ''' breaks the mapping.
    ''' </summary>
    Private Sub popmnuRibbonButtonFarbeSetzenXXXAnsichtSchaetzungstab_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.GetType.Equals(GetType(System.Windows.Forms.ToolStripMenuItem)) Then
            Dim parRibbonMenuKey As String = CType(sender, System.Windows.Forms.ToolStripMenuItem).Name.Substring("popmnu".Length)
            Dim oRibbButtonSetColor As C1.Win.C1Ribbon.RibbonButton = CType(Me.RibbonMenuFarbmerkerSetzenAnsichtSchaetzungstab.Items(parRibbonMenuKey), C1.Win.C1Ribbon.RibbonButton)
            RibbonButtonFarbeSetzenXXXAnsichtSchaetzungstab_Click(oRibbButtonSetColor, e)

        End If
    End Sub

    ''' <summary>
    ''' Returns the selected grid rows as a semicolon-terminated list of row indices. It returns ""
    ''' when the cursor row lies outside the data rows or, in free mode, when the selection is not
    ''' valid. Free mode lists every row of the selection rectangle, hidden ones included. The other
    ''' modes list only marked rows that pass the visibility tests.
    ''' </summary>
    Private Function getSelectedRowsC1FlexGrid_AllSelectionMode() As String
        Dim rString As String = ""

        Dim iRow, i As Integer


        With Me.C1FlexGridClassicDetail
            iRow = .Row


            ' A cursor on a fixed header row or past the last row yields an empty result.
            If iRow >= .FixedRows And iRow <= .Rows - 1 Then


                If .SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionFree Then

                    Dim iStartRow As Integer
                    Dim iEndRow As Integer = iRow

                    If .Selection.IsValid Then
                        ' r1 and r2 come in either order when the user drags upward, so Min and
                        ' Max normalize them; r1 = 7, r2 = 5 yields "5;6;7;".
                        iStartRow = System.Math.Min(.Selection.r1, .Selection.r2)
                        iEndRow = System.Math.Max(.Selection.r1, .Selection.r2)

                        ' Laufvariable
                        i = iStartRow

                        ' Einsammeln der ROWs
                        Do While i <= iEndRow
                            rString = rString & i & ";"
                            i = i + 1
                        Loop
                    End If
                Else
                    ' nach Mark-Modus
                    For i = 0 To .SelectedRows - 1
                        Dim iRowTemporaryCollapseCorrection As Integer = 0
                        ' SelectedRow(i) gives the grid row index of the i-th marked row, not i
                        ' itself.
                        Dim iRow2 As Integer = .SelectedRow(i)
                        ' Marked rows failing any of these three tests are left out, so they get
                        ' no marker.
                        If Not .RowHidden(iRow2) AndAlso .RowIsVisible(iRow2) AndAlso _
                            Not Flex_RowIsHiddenByCollapsed(Me.C1FlexGridClassicDetail, iRow2, iRowTemporaryCollapseCorrection, False) Then
                            rString = rString & iRow2 & ";"
                        End If
                    Next

                End If
            End If

        End With

        Return rString
    End Function

    ''' <summary>
    ''' Stores parFarbStr as FarbeRGB on the detail behind each selected row, saves each row at
    ''' once, and draws the matching bitmap from clsColorBitmap. Does nothing without a current
    ''' project or estimate, or when the cursor is on a fixed row.
    ''' </summary>
    Private Sub farbmerkerSetzen(parFarbStr As String)
        If KoProjektAktuell IsNot Nothing Then
            If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                Dim oKoBKBNet = KoProjektAktuell.KoBKBNetAktuell


                Dim strRows As String = ""

                Dim arrRows() As String = Nothing

                With Me.C1FlexGridClassicDetail
                    Dim iRow, i As Integer

                    iRow = .Row


                    If iRow >= .FixedRows And iRow <= .Rows - 1 Then
                        strRows = getSelectedRowsC1FlexGrid_AllSelectionMode()
                        If strRows <> "" Then
                            arrRows =
                                strRows.Split(";"c)

                            ' The list ends with ";", so Split yields a trailing empty element
                            ' whose Val is 0, and the > 0 test skips it just as it skips row 0.
                            ' "5;6;" gives "5", "6" and "", and only rows 5 and 6 are marked.
                            For i = 0 To UBound(arrRows)
                                If Val(arrRows(i)) > 0 Then
                                    Dim oIDStr As String = Nothing
                                    Dim iRowIndex As Integer = CType(Val(arrRows(i)), Integer)

                                    ' Rows without a RowData ID have no detail to look up and stay
                                    ' unmarked.
                                    If .RowData(iRowIndex) IsNot Nothing AndAlso .RowData(iRowIndex).ToString <> "" Then

                                        oIDStr = .RowData(iRowIndex).ToString
                                        If oIDStr IsNot Nothing Then
                                            Dim oBKBNetNetDetail As cKoBKBNetDetail = CType(oKoBKBNet.KoBKBNetDetailCol(oIDStr), cKoBKBNetDetail)
                                            oBKBNetNetDetail.FarbeRGB = parFarbStr
                                            ' Speichern runs once per row, so a large selection
                                            ' means one save per marked row.
                                            oBKBNetNetDetail.Speichern()
                                            Dim bmp As Bitmap =
                                                clsColorBitmap.GetBitmap(parFarbStr, True)

                                            ' The marker goes into the last fixed column,
                                            ' FixedCols - 1, the same cell farbmerkerLoeschen
                                            ' clears.
                                            Me.C1FlexGridClassicDetail.SetCellImage(iRowIndex, Me.C1FlexGridClassicDetail.FixedCols - 1, bmp)
                                            ' Drawing a marker switches ShowCursor on; the clear
                                            ' methods switch it off and restore the flex_arrow
                                            ' image once no marker remains.
                                            If C1FlexGridClassicDetail.ShowCursor = False Then
                                                C1FlexGridClassicDetail.ShowCursor = True
                                            End If

                                        End If
                                    End If
                                End If
                            Next
                        End If

                    End If
                End With


            End If
        End If


    End Sub


    ''' <summary>
    ''' Clears the marker of each row in the selection range, or only the cursor row when the
    ''' selection is not valid, in the detail object, via Speichern and in the grid. Unlike
    ''' farbmerkerSetzen, it takes the rectangle in every selection mode and includes hidden rows.
    ''' </summary>
    Private Sub farbmerkerLoeschen()
        If KoProjektAktuell IsNot Nothing Then
            If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                Dim oKoBKBNet = KoProjektAktuell.KoBKBNetAktuell
                With Me.C1FlexGridClassicDetail
                    Dim iRow As Integer

                    iRow = .Row

                    If iRow >= .FixedRows And iRow <= .Rows - 1 Then

                        Dim iStartRow As Integer = .Row
                        Dim iEndRow As Integer = .Row
                        If .Selection.IsValid Then
                            iStartRow = System.Math.Min(.Selection.r1, .Selection.r2)
                            iEndRow = System.Math.Max(.Selection.r1, .Selection.r2)
                        End If

                        For i As Integer = iStartRow To iEndRow
                            Dim oIDStr As String = Nothing
                            ' Rows without RowData keep oIDStr as Nothing and are skipped.
                            If .RowData(i) IsNot Nothing Then
                                oIDStr = .RowData(i).ToString
                            End If

                            If oIDStr IsNot Nothing Then
                                Dim oBKBNetNetDetail As cKoBKBNetDetail = CType(oKoBKBNet.KoBKBNetDetailCol(oIDStr), cKoBKBNetDetail)
                                oBKBNetNetDetail.FarbeRGB = ""
                                oBKBNetNetDetail.Speichern()
                                Me.C1FlexGridClassicDetail.SetCellImage(i, Me.C1FlexGridClassicDetail.FixedCols - 1, CType(Nothing, System.Drawing.Image))
                            End If
                        Next

                    End If

                    ' This check also runs when the cursor row test above failed. Once
                    ' HasAnyFarbmerker reports no marker left, the arrow image goes back into the
                    ' FIXEDCOL cell of the current row.
                    If Not oKoBKBNet.HasAnyFarbmerker AndAlso _
                        C1FlexGridClassicDetail.ShowCursor Then
                        C1FlexGridClassicDetail.ShowCursor = False
                        C1FlexGridClassicDetail.SetCellImage(C1FlexGridClassicDetail.Row, C1FlexGridClassicDetail.ColIndex("FIXEDCOL"), imlFlex.Images("flex_arrow"))
                    End If

                End With

            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes every marker of the current estimate with one database statement instead of saving
    ''' each detail. It then clears all marker images in the grid and the FarbeRGB of the details
    ''' behind the rows.
    ''' </summary>
    Private Sub farbmerkerLoeschenAlle()

        If KoProjektAktuell IsNot Nothing Then
            If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                Dim oKoBKBNet = KoProjektAktuell.KoBKBNetAktuell

                ' Only FullDatabaseName of the top detail in the first tree node is used, to pick
                ' the database the UPDATE runs on.
                Dim oKoBKBNetDetailTopItem As cKoBKBNetDetail = CType(oKoBKBNet.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)

                ' One UPDATE clears every marker of this estimate in the database. The FarbeRGB of
                ' the cKoBKBNetDetail objects behind the grid rows is cleared in memory below.
                Dim sqlString As String = "UPDATE BKBNetDetail SET FarbeRGB = NULL WHERE NOT (FarbeRGB IS NULL) AND KoID = " &
                                          oKoBKBNet.ID.ToString

                ' SetUpNonSELECT returns the number of changed records, which is shown only in
                ' development mode below.
                Dim iChangedRowsCount As Long = Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(oKoBKBNetDetailTopItem.FullDatabaseName,
                                                                   sqlString
                                                                   )
                With Me.C1FlexGridClassicDetail
                    ' Every data row is walked, not just the selection, because the UPDATE cleared
                    ' the whole estimate.
                    For iR As Integer = .FixedRows To .Rows - 1
                        .SetCellImage(iR, .FixedCols - 1, CType(Nothing, System.Drawing.Image))
                        If .RowData(iR) IsNot Nothing AndAlso .RowData(iR).ToString <> "" Then
                            Dim oDetailRow As cKoBKBNetDetail = CType(oKoBKBNet.KoBKBNetDetailCol(.RowData(iR).ToString), cKoBKBNetDetail)
                            If oDetailRow IsNot Nothing Then oDetailRow.FarbeRGB = ""
                        End If
                    Next
                End With


                If FunktionenNET.bIstEntwicklungNET() Then
                    MsgBox("Es wurde die Farbe von " & iChangedRowsCount & " entfernt", MsgBoxStyle.SystemModal, "bIstEntwicklung")
                End If

                ' Same arrow restore as in farbmerkerLoeschen, but without asking
                ' HasAnyFarbmerker, since all markers are gone.
                If C1FlexGridClassicDetail.ShowCursor Then
                    C1FlexGridClassicDetail.ShowCursor = False
                    C1FlexGridClassicDetail.SetCellImage(
                        C1FlexGridClassicDetail.Row, C1FlexGridClassicDetail.ColIndex("FIXEDCOL"), imlFlex.Images("flex_arrow"))
                End If

            End If

        End If


    End Sub


    Private Sub doGridBorderStyle()

    End Sub

    Private Sub RibbonButtonFarbeLoeschenAnsichtSchaetzungstab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonFarbeLoeschenAnsichtSchaetzungstab.Click
        If bIsKostenschaetzungView Then
            farbmerkerLoeschen()
        End If
    End Sub

    ''' <summary>
    ''' Popup twin of the clear button; passing the ribbon button as sender keeps the same view
    ''' check.
    ''' </summary>
    Private Sub popmnuRibbonButtonFarbeLoeschenAnsichtSchaetzungstab_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RibbonButtonFarbeLoeschenAnsichtSchaetzungstab_Click(Me.RibbonButtonFarbeLoeschenAnsichtSchaetzungstab, e)
    End Sub


    Private Sub RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonFarbeLoeschenAlleAnsichtSchaetzungstab.Click
        If bIsKostenschaetzungView Then
            farbmerkerLoeschenAlle()
        End If
    End Sub

    Private Sub RibbonButtonKostenDIN276StartReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonKostenDIN276StartReports.Click
        call_KostenDIN276()
    End Sub


    Private Sub RibbonButtonPosEinfSTLBSTLKSTLBYSchaetzungStruktur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPosEinfSTLBSTLKSTLBYSchaetzungStruktur.Click
        popmnuSTLBSTLKSTLByPosition_Click(sender, e)
    End Sub

    Private Sub RibbonButtonKalkulationAltImportIntSchnitt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonKalkulationAltImportIntSchnitt.Click
        mnuAusAlterElementKalkulation_Click(sender, e)
    End Sub

    Private Sub RibbonButtonGrafischeDarstellungKostenplanungReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonGrafischeDarstellungKostenplanungReports.Click
        mnuGrafischeDarstellung_Click(sender, e)
    End Sub

    Private Sub RibbonButtonUeberschriftEinfSchaetzungStruktur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonUeberschriftEinfSchaetzungStruktur.Click
        mnuUeberschriftEinfuegen_Click(sender, e)
    End Sub

    Private Sub RibbonButtonCADEinlesenExtSchnitt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADEinlesenExtSchnitt.Click

    End Sub

    Private Sub RibbonButtonCADDefDienste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonCADDefDienste.Click

    End Sub

    ''' <summary>
    ''' The comparison needs an estimate in view. The dialog gets the current estimate, runs modally
    ''' over this form and is disposed right after it closes.
    ''' </summary>
    Private Sub RibbonButtonSchnelldruckSchaetzungsVergleich_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonSchnelldruckSchaetzungsVergleich.Click

        If Not bIsKostenschaetzungView Then
            MsgBox(Trt("Positionieren Sie sich erst auf eine Schätzung/Kalkulation, die verglichen werden soll."), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Trt("Schätzungsvergleich"))
        Else
            If KoProjektAktuell IsNot Nothing Then
                If KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
                    Dim frmAnsichtSchaetzVgl As New frmAnsichtSchaetzVgl(KoProjektAktuell.KoBKBNetAktuell)
                    frmAnsichtSchaetzVgl.ShowDialog(Me)
                    frmAnsichtSchaetzVgl.Dispose()

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Sends the command STARTMENUE_SETFOCUS from "kostenplanung" to the program STARTMENUE with
    ''' the clip data kept in RAM. PostSend fills bPostCouldNOTBeSend.
    ''' </summary>
    Private Sub RibbonButtonStartmenueModuleHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonStartmenueModuleHome.Click

        Dim clsPost As bp_Runtime.bp_Post = New bp_Runtime.bp_Post()

        Dim bPostCouldNOTBeSend As Boolean = False

        clsPost.PostSend(enumPOST_SenderType.POST_SenderType_Programm,
                             "kostenplanung",
                             0,
                             enumPOST_ReceiverType.POST_ReceiverType_Programm,
                             "STARTMENUE",
                             0,
                             enumPOST_MessageType.POST_MessageType_Ole_Command,
                             0,
                             False,
                             Nothing,
                             Nothing,
                             "STARTMENUE_SETFOCUS",
                             enumCLIP_StorageArea.CLIP_StorageArea_RAM,
                             bPostCouldNOTBeSend,
                             False)

        If clsPost IsNot Nothing Then
            ' The post object is released when it is a COM wrapper, and the form is closed right
            ' here, before the flag is tested.
            If Runtime.InteropServices.Marshal.IsComObject(clsPost) Then Runtime.InteropServices.Marshal.ReleaseComObject(clsPost)
            clsPost = Nothing
            Me.Close()
        End If


        ' While the flag stays False, Startmenue.exe from the folder WinPfad returns for PROGRAMM
        ' is started through the shell. If that file is missing, a message shows the path and
        ' nothing starts.
        If Not bPostCouldNOTBeSend Then
            Dim strPathLitra As String = ""
            Dim strParamsLitra As String = ""
            strPathLitra = ModBpIniNET.WinPfad("PROGRAMM", False) & "Startmenue.exe"
            strParamsLitra = ""

            If strPathLitra <> "" Then
                If Not File.Exists(strPathLitra) Then
                    MsgBox(Trt("Programm nicht verfügbar!") & vbLf & strPathLitra, vbOKOnly + MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt(GlobalAppName))
                    Exit Sub
                End If


                Dim s As New ProcessStartInfo(strPathLitra, strParamsLitra)
                s.UseShellExecute = True

                Process.Start(s)

                Me.Close()
            End If

        End If

    End Sub

    ''' <summary>
    ''' The left application menu entry shares the hand-off to the start menu.
    ''' </summary>
    Private Sub RibbonButtonStartmenuApplicationMenuLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonStartmenuApplicationMenuLeft.Click
        RibbonButtonStartmenueModuleHome_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Asks sirADosLIVEStart for "FIND LASTVERSION". A False result gives an info message; an
    ''' exception gives an error message and a call to BaudatenSirAdosdDestroy.
    ''' </summary>
    Private Sub RibbonButtonSIRADOSBaudatenEinfSchaetzung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonSIRADOSBaudatenEinfSchaetzung.Click
        Try
            If Not sirADosLIVEStart("FIND LASTVERSION") Then
                MsgBox(Trt("SIRADOS LIVE konnte nicht gestartet werden!!!"), MsgBoxStyle.Information, Trt("SIRADOS LIVE Start"))
            End If
        Catch e1 As Exception
            MsgBox("Sirados Baudaten " & Trt("konnte nicht gestartet werden") & ":" & vbCrLf & e1.Message, MsgBoxStyle.Critical, "bp_GetBaudaten.exe")
            BaudatenSirAdosdDestroy()
        End Try
    End Sub

    ''' <summary>
    ''' Same behavior as the ribbon command above, also bound to popmnuPositionSirAdosBaudaten.
    ''' </summary>
    Private Sub RibbonButtonPosEinfSirados_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPosEinfSirados.Click, popmnuPositionSirAdosBaudaten.Click
        Try
            If Not sirADosLIVEStart("FIND LASTVERSION") Then
                MsgBox(Trt("SIRADOS LIVE konnte nicht gestartet werden!!!"), MsgBoxStyle.Information, Trt("SIRADOS LIVE Start"))
            End If
        Catch e1 As Exception
            MsgBox("Sirados Baudaten " & Trt("konnte nicht gestartet werden") & ":" & vbCrLf & e1.Message, MsgBoxStyle.Critical, "bp_GetBaudaten.exe")
            BaudatenSirAdosdDestroy()
        End Try
    End Sub

    ''' <summary>
    ''' Passes "SIRADOS LIVE DESKTOP" instead and has no outer Try, so only the exceptions
    ''' sirADosLIVEStart catches itself are handled.
    ''' </summary>
    Private Sub popmnuElementeEinfuegenSirados_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popmnuElementeEinfuegenSirados.Click
        If Not sirADosLIVEStart("SIRADOS LIVE DESKTOP") Then
            MsgBox(Trt("SIRADOS LIVE konnte nicht gestartet werden!!!"), MsgBoxStyle.Information, Trt("SIRADOS LIVE Start"))
        End If
    End Sub

    ''' <summary>
    ''' Creates clsBaudaten on first use and keeps it for later calls, then passes parLastMethod to
    ''' StartSiradosBaudaten. When that call returns False or throws, leaving retStartFailed False,
    ''' the default browser opens the web login page. The result is False only when Process.Start
    ''' throws; a True from StartSiradosBaudaten skips the browser and returns True.
    ''' </summary>
    Public Function sirADosLIVEStart(ByVal parLastMethod As String) As Boolean
        Dim bNiceStar As Boolean = True
        Dim retStartFailed As Boolean = False

        Try
            If clsBaudaten Is Nothing Then
                clsBaudaten = New bp_GetBaudaten.clsGetBaudaten
            End If
            retStartFailed = clsBaudaten.StartSiradosBaudaten(parLastMethod)
        Catch e1 As Exception
            MsgBox("SIRADOS LIVE DESKTOP " & Trt("konnte nicht gestartet werden. Es wird Versucht die ONLINE Version von SIRADOS LIVE zu laden."), MsgBoxStyle.Information, Trt("Starte SIRADOS LIVE"))
            ' The message announces the web fallback, which follows below because retStartFailed
            ' is still False.
            BaudatenSirAdosdDestroy()
        End Try

        If Not retStartFailed Then
            Dim strBrowserPath As String = ""
            Dim strBrowserParams As String = ""

            ' When no browser is found the path is "", and Process.Start throws for an empty file
            ' name; that is caught and turns the result into False.
            strBrowserPath = getSystemDefaultBrowser()
            strBrowserParams = "https://live.sirados.de/#/login"

            Dim info As New System.Diagnostics.ProcessStartInfo(strBrowserPath, strBrowserParams)
            info.UseShellExecute = True
            info.WindowStyle = ProcessWindowStyle.Normal
            Try
                Dim lSirADosBrowserStarted As Process = Nothing
                lSirADosBrowserStarted = Process.Start(info)
            Catch ex As Exception
                bNiceStar = False
            End Try
        End If

        Return bNiceStar
    End Function

    ''' <summary>
    ''' Reads the ProgId the user chose for .htm files, then the default value of that ProgId's
    ''' shell\open\command key. That value is lowercased with quotes removed and cut after ".exe"
    ''' when arguments follow. E.g. "C:\App\b.exe" -- "%1" becomes c:\app\b.exe -- %1 and then
    ''' c:\app\b.exe. A missing key or value raises inside the Try and yields "".
    ''' </summary>
    Private Function getSystemDefaultBrowser() As String
        Dim result As String = ""
        Dim browserRegKey As Microsoft.Win32.RegistryKey = Nothing
        Try
            Dim regKey As String = CStr(Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Explorer\\FileExts\\.htm\\UserChoice", False).GetValue("ProgId"))
            browserRegKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(String.Concat(regKey, "\\shell\\open\\command"), False)
            result = browserRegKey.GetValue(Nothing).ToString.ToLower.Replace("""", "")
            If Not result.EndsWith("exe") Then
                result = result.Substring(0, result.LastIndexOf(".exe") + 4)
            End If
        Catch ex As Exception
            result = ""
        Finally
            If (Not browserRegKey Is Nothing) Then browserRegKey.Close()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Classifies dropped text. "#BEGIN" anywhere means "MDI" and wins over all other tests. GAEB
    ''' text that also holds ElementalCosting and "&lt;DP&gt;50" gives "GAEBX50", other GAEB text
    ''' gives "GAEB_NOT_SUPPORTED_YET", and anything else gives "". The And operators evaluate all
    ''' three Contains calls, and a Nothing Cache throws.
    ''' </summary>
    Private Function CheckDragCache(ByVal Cache As String) As String

        If Cache.Contains("#BEGIN") Then
            Return "MDI"
        Else
            If Cache.Contains("<GAEB") And Cache.Contains("<ElementalCosting") And Cache.Contains("<DP>50") Then
                Return "GAEBX50"
            Else
                If Cache.Contains("<GAEB") Then
                    Return "GAEB_NOT_SUPPORTED_YET"
                Else
                    Return ""
                End If
            End If
        End If
    End Function

    Private Sub AddSiradosBaudatenKostenelemente(ByVal parData As String)

    End Sub

    ''' <summary>
    ''' The four DIN split buttons each forward to the matching application-menu handler for a new
    ''' estimate.
    ''' </summary>
    Private Sub RibbonButtonNeuDIN27618OfSplitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonNeuDIN27618OfSplitButton.Click
        RibbonButtonNachDIN27618ApplicationMenu_Click(sender, e)
    End Sub

    Private Sub RibbonButtonNeuDIN27608OfSplitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonNeuDIN27608OfSplitButton.Click
        RibbonButtonNachDIN27608ApplicationMenu_Click(sender, e)
    End Sub

    Private Sub RibbonButtonNeuDIN27693OfSplitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonNeuDIN27693OfSplitButton.Click
        RibbonButtonNachDIN27693ApplicationMenu_Click(sender, e)
    End Sub

    Private Sub RibbonButtonNeuDIN27681OfSplitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonNeuDIN27681OfSplitButton.Click
        RibbonButtonNachDIN27681ApplicationMenu_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Builds the estimate database path from the BKB folder in the INI plus the trimmed project
    ''' number and ".BP3KS", e.g. ProNr " 4711 " gives WinPfad("BKB") &amp; "4711.BP3KS". A project
    ''' node must be selected. The success message appears only when the file exists per UexistNet
    ''' and RepairDataOk reports success; otherwise nothing is shown.
    ''' </summary>
    Private Sub RibbonButtonSchaetzungReparierenDatenbank_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonSchaetzungReparierenDatenbank.Click


        Dim strDBPath As String = ModBpIniNET.WinPfad("BKB", False)
        Dim strDBName As String = ""
        Dim strDBFullPath As String = ""

        If Me.tvProjekte.SelectedNode IsNot Nothing Then
            If KoProjektAktuell IsNot Nothing Then
                If KoProjektAktuell.ProNr IsNot Nothing AndAlso KoProjektAktuell.ProNr.Trim <> "" Then
                    strDBName = KoProjektAktuell.ProNr.Trim & ".BP3KS"
                    ' ".BP3KS" and ".BP3KO" both have six characters, so this passes whenever the
                    ' trimmed project number is not empty.
                    If strDBName.Length > ".BP3KO".Length Then
                        strDBFullPath = strDBPath.Trim & strDBName.Trim
                    End If
                End If
            End If
        End If

        strDBFullPath = strDBFullPath.Trim

        ' AndAlso stops at the first failing test, so RepairDataOk never runs for an empty path or
        ' a missing file.
        If (strDBFullPath <> "" AndAlso UexistNet(strDBFullPath, False, True) AndAlso modACCESS_DB_Repair.RepairDataOk(Me, strDBFullPath, False, False)) Then
            MsgBox(Trt("Reparatur erfolgreich abgeschlossen!"), MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, Trt("Schätzungs-DB") & ": " & strDBName)
        End If
    End Sub

    Private Sub RibbonButtonSchaetzungReparierenDatenbank2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonSchaetzungReparierenDatenbank2.Click
        RibbonButtonSchaetzungReparierenDatenbank_Click(sender, e)
    End Sub

    Private Sub RibbonButtonProjektdateiReparierenDatenbank_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonProjektdateiReparierenDatenbank.Click
        MsgBox("Projekt-DB reparieren", MsgBoxStyle.OkOnly, "A DUMMY-Message")
    End Sub

    Private Sub RibbonButtonAdrReparierendatenbank_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonAdrReparierendatenbank.Click
        MsgBox("Adressdatenbank reparieren", MsgBoxStyle.OkOnly, "A DUMMY-Message")
    End Sub

    Private Sub RibbonButtonDPOOLReparieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonDPOOLReparieren.Click
        MsgBox("DPOOL-DB reparieren", MsgBoxStyle.OkOnly, "A DUMMY-Message")
    End Sub

    Private Sub RibbonButtonLBReorganisierenDatenbank_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonLBReorganisierenDatenbank.Click
        MsgBox("LBINHALT reparieren", MsgBoxStyle.OkOnly, "A DUMMY-Message")
    End Sub


    ''' <summary>
    ''' Writes the large image of the save-as application menu button as a BMP to a fixed file in
    ''' the TEMP folder on drive C. Image.Save throws when that folder does not exist, and nothing
    ''' here catches it.
    ''' </summary>
    Public Sub SaveBitmapFromComponent()

        'save bitmap from toolstripbutton
        With Me.RibbonButtonSchaetzungSpeichernUnterApplicdationMenu
            .LargeImage.Save("C:\TEMP\BKBSpeichernUnter.bmp", System.Drawing.Imaging.ImageFormat.Bmp)
        End With

    End Sub

    ''' <summary>
    ''' Runs the test function only in development mode or when modDebug.IsDesignNET reports design
    ''' mode; otherwise the click does nothing.
    ''' </summary>
    Private Sub RibbonButtonSmiley_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If FunktionenNET.bIstEntwicklungNET() OrElse modDebug.IsDesignNET() Then
            DUMMY_FUNCTION_4_TESTPURPOSE_ONLY()
        End If

    End Sub

    ''' <summary>
    ''' Builds a ribbon group holding the smiley button at run time, wires its click with AddHandler
    ''' and appends the group to RibbonTabStart last. Any exception while building is swallowed, and
    ''' the group is then not added.
    ''' </summary>
    Private Sub CreateRibbonButtonSmiley()
        Try
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStart))
            '---- C1Ribbon 1 ----
            Dim RibbonGroupDeveloperOnly As C1.Win.C1Ribbon.RibbonGroup = Nothing
            Dim RibbonButtonSmiley As C1.Win.C1Ribbon.RibbonButton

            RibbonGroupDeveloperOnly = New C1.Win.C1Ribbon.RibbonGroup()

            'RibbonButtonSmiley
            RibbonButtonSmiley = New C1.Win.C1Ribbon.RibbonButton()
            RibbonButtonSmiley.Name = "RibbonButtonSmiley"
            RibbonButtonSmiley.SmallImage = My.Resources.Resources.rabismily
            RibbonButtonSmiley.LargeImage = My.Resources.Resources.rabismily
            RibbonButtonSmiley.Text = "Triggers 'DUMMY_FUNCTION_4_TESTPURPOSE_ONLY()' at the very-end of 'frmStart.vb'"

            AddHandler RibbonButtonSmiley.Click, AddressOf RibbonButtonSmiley_Click
            RibbonGroupDeveloperOnly.Items.Add(RibbonButtonSmiley)

            RibbonGroupDeveloperOnly.Name = "RibbonGroupDeveloperOnly"
            RibbonGroupDeveloperOnly.Text = "!!! Just 4 developing purpose !!!"

            Me.RibbonTabStart.Groups.Add(RibbonGroupDeveloperOnly)

        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
