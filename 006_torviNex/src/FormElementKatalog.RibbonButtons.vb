' Handles the ribbon buttons, context-menu items and grid events of the element catalog form,
' mostly by acting on state the form shares across its partial files: the catalog in EleKat, the
' copied elements in _CopyElementsList, the active grid in TargetGrid, _Settings and the single
' _CopyWindow. The import from the MDI dialog optionally copies WMF sketches, clears the tree and
' hands the reload to a BackgroundWorker, while the old-version import replaces EleKat and
' rebuilds the tree synchronously. The price dialog decides which of several ClassPreisAenderung
' updates run, saves the catalog and refreshes both grids. The two selection handlers only act
' when IsDesignNET() is True and write cell and font details into the form caption.
Option Strict Off
Option Explicit On
Imports C1.Win.C1FlexGrid
Imports torviNex.ModAllgTranNet
Imports torviNex.ModBpIniNET
Imports torviNex.FunktionenNET
Imports bpEleKatBase.bpEleKat
Imports System.IO
Imports torviNex.ModBpAllgemeinNET


Partial Public Class FormElementKatalog
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    'Wird vom Windows Form-Designer benötigt.

    Private Sub RibbonButtonMDIImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonMDIImport.Click


        ' The dialog gets the current catalog before it is shown, and nothing below runs unless it
        ' returns OK.
        Dim formular As New FormSiradosMDIImport
        formular.ElementKatalog = EleKat

        Dim fis() As IO.FileInfo

        If formular.ShowDialog() = DialogResult.OK Then
            'Skizzen kopieren
            If formular.CopySkizzen Then
                ' Any exception while listing or copying the sketch files is swallowed, so a
                ' missing or unreadable sketch folder does not prevent the reload that follows.
                Try

                    Dim ordner As DirectoryInfo
                    Dim fi As IO.FileInfo
                    Dim fehler As Integer
                    Const anzeigen As Boolean = False
                    Const hinweis As Boolean = False
                    Const ueberschreiben As Boolean = False

                    ordner = New DirectoryInfo(formular.SkizzenPfad)
                    ' GetFiles with a pattern lists only the top level of the chosen folder, so
                    ' WMF files in subfolders are not copied.
                    fis = ordner.GetFiles("*.WMF")
                    For Each fi In fis
                        ' Each file keeps its own name and is placed in the folder returned by
                        ' WinPfad("ELESKIZZEN", False). The three False constants and two literal
                        ' False values fill the remaining arguments.
                        UFileCopyNET(fi.FullName, WinPfad("ELESKIZZEN", False) + fi.Name, fehler, anzeigen, hinweis,
                                     ueberschreiben, False, False)
                    Next

                Catch

                End Try
            End If

            ' The detail page is taken out of the tab control before the reload, and the Contains
            ' check limits the removal to when it is present.
            If TabControlAnsicht.TabPages.Contains(TabPageDetail) Then
                TabControlAnsicht.TabPages.Remove(TabPageDetail)
            End If

            StartProgressBar(System.Windows.Forms.ProgressBarStyle.Marquee)

            ' Setting Rows.Count to 1 keeps only row 0, so the tree is empty while the background
            ' load runs.
            BechFlexTree.Rows.Count = 1
            SetProgressBarValue(Trt("Lade Elemente aus Datenbank"), 10)

            ' A new worker is created for every import, with progress reporting and cancellation
            ' enabled before it starts. RunWorkerAsync returns at once and the work runs on a pool
            ' thread, so this handler finishes before the tree is filled.
            backgroundWorker1 = New System.ComponentModel.BackgroundWorker
            backgroundWorker1.WorkerReportsProgress = True
            backgroundWorker1.WorkerSupportsCancellation = True

            backgroundWorker1.RunWorkerAsync()

        End If
    End Sub

    Private Sub RibbonButtonOldImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonOldImport.Click

        ' Only OK proceeds. Any other answer leaves the current catalog untouched.
        If MsgBox(Trt(
            "Möchten Sie wirklich den Elementkatalog aus Version 3.x bzw. 4.x konvertieren?" & vbNewLine &
            "Der aktuelle Katalog wird dadurch überschrieben!"), MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            Dim clsKonverter As New ClassKonverterHE(Axbp_HE1)
            Me.Cursor = Cursors.WaitCursor

            ' A fresh ClassElementKatalog replaces EleKat before the import, so the old catalog
            ' object is discarded rather than merged. Unlike the MDI import, the conversion and
            ' FillTree run on the UI thread under a wait cursor.
            EleKat = New ClassElementKatalog(True)

            EleKat.ImportFromOldVersion(clsKonverter)

            Call FillTree()

            If TabControlAnsicht.TabPages.Contains(TabPageDetail) Then
                TabControlAnsicht.TabPages.Remove(TabPageDetail)
            End If

            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub EinfügenAlsNeuesElementToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EinfügenAlsNeuesElementToolStripMenuItem.Click

        ' Pastes into the detail grid with True as the second argument, like the ribbon paste.
        ' Paste() passes False, and all three pass -2.
        BechFlexDetail.PasteElements(_CopyElementsList, True, -2)
    End Sub


    Private Sub RibbonButtonFlexHierarchie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonFlexHierarchie.Click
        ' Opens the configuration dialog of the tree grid. The next handler does the same for the
        ' detail grid.
        BechFlexTree.SolteVikshowCONFIGdialog()
    End Sub
    Private Sub RibbonButtonFlexDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonFlexDetail.Click
        BechFlexDetail.SolteVikshowCONFIGdialog()
    End Sub
    Private Sub RibbonButtonPasteNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonPasteNew.Click
        ' When no grid is active, the click does nothing.
        If TargetGrid IsNot Nothing Then
            TargetGrid.PasteElements(_CopyElementsList, True, -2)
        End If
    End Sub

    Private Sub RibbonButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonExit.Click
        Me.Close()
    End Sub

    Private Sub LöschenToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles LöschenToolStripMenuItem1.Click

        If CheckMessageDelete() Then
            BechFlexTree.DeleteSelectedElements()
        End If

    End Sub

    ''' <summary>
    ''' Returns True only for OK. Cancel or closing the box returns False.
    ''' </summary>
    Private Function CheckMessageDelete() As Boolean

        If MsgBox(Trt("Wollen Sie die ausgewählten Elemente wirklich löschen?"),
                  MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub RibbonButtonEinstellungen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles RibbonButtonEinstellungen.Click

        Dim Formular As New FormOptionen
        ' _Settings is reassigned from the dialog only when it returns OK.
        Formular.Settings = _Settings

        If Formular.ShowDialog() = DialogResult.OK Then
            _Settings = Formular.Settings
        End If
    End Sub

    Private Sub Axbp_HE1_ErweiterteBearbeitung(ByVal sender As System.Object, ByVal e As AxbpHE.__bp_HE_ErweiterteBearbeitungEvent) _
        Handles Axbp_HE1.ErweiterteBearbeitung

        ' Every ErweiterteBearbeitung event raised by Axbp_HE1 gets bAn set to False.
        e.bAn = False
    End Sub

    Private Sub RibbonButtonSaveNewElement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles RibbonButtonSaveNewElement.Click

        If TargetGrid IsNot Nothing Then
            If TargetGrid.SelectedElement IsNot Nothing Then
                ' Only items of type ClassInnerElement are handled, and any other selection is
                ' ignored without a message.
                If TypeOf (TargetGrid.SelectedElement.Item) Is ClassInnerElement Then
                    ' SelectedElement is read again after ReplaceElementByCopy, so the save and
                    ' both GUID refreshes use whatever the grid reports as selected after the
                    ' replacement.
                    EleKat.ReplaceElementByCopy(TargetGrid.SelectedElement)
                    EleKat.SaveElementToDB(TargetGrid.SelectedElement)
                    BechFlexDetail.RefreshGridElementByGUID(TargetGrid.SelectedElement.GUID)
                    BechFlexTree.RefreshGridElementByGUID(TargetGrid.SelectedElement.GUID)

                    ' Editing opens in the column named "Nummer" of the current row, so the next
                    ' input goes into the copy's number.
                    TargetGrid.StartEditing(TargetGrid.Row, TargetGrid.GetCol("Nummer"))

                End If
            End If
        End If
    End Sub

    Private Sub OpenCopyWindow()
        ' A modeless form that the user closes is disposed, so IsDisposed catches that case and a
        ' new window is built. Otherwise the existing window is shown and brought to the front.
        If _CopyWindow Is Nothing OrElse _CopyWindow.IsDisposed Then
            Me.Cursor = Cursors.WaitCursor

            _CopyWindow = New FormCopyWindow
            ' SetUpGrid runs first, and FillNormal runs only after clip, images and catalog are
            ' assigned, because the fill reads the assigned catalog.
            _CopyWindow.EleTreeGrid1.SetUpGrid()
            _CopyWindow.EleTreeGrid1.clsClip = clsClip
            _CopyWindow.EleTreeGrid1.Images = ImageListElementKatalog
            _CopyWindow.EleTreeGrid1.ElementKatalog = EleKat
            _CopyWindow.EleTreeGrid1.FillNormal()
            _CopyWindow.ImageList1 = ImageListElementKatalog
            _CopyWindow.ParentWindow = Me

            Me.Cursor = Cursors.Default
            _CopyWindow.Show()
        Else
            _CopyWindow.Show()
            _CopyWindow.BringToFront()
        End If
    End Sub

    Private Sub RibbonButtonCopyWindow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles RibbonButtonCopyWindow.Click
        Call OpenCopyWindow()
    End Sub

    ''' <summary>
    ''' Exposes the shared copy list to other forms. Setting it replaces the reference that every
    ''' paste path here reads.
    ''' </summary>
    Friend Property CopyElementsList() As ClassCopyList
        Get
            Return _CopyElementsList
        End Get
        Set(ByVal value As ClassCopyList)
            _CopyElementsList = value
        End Set
    End Property

    Private Sub NeuesUnterelementToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles NeuesUnterelementToolStripMenuItem.Click

        AddElement(False)
    End Sub

    ''' <summary>
    ''' Pastes into the active grid with False as the second argument, unlike the two "new element"
    ''' pastes that pass True.
    ''' </summary>
    Public Sub Paste()
        If TargetGrid IsNot Nothing Then
            TargetGrid.PasteElements(_CopyElementsList, False, -2)
        End If
    End Sub

    Private Sub ElementErfassenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles ElementErfassenToolStripMenuItem.Click

        AddElementDetail()
    End Sub

    ''' <summary>
    ''' Returns False and shows a critical message when EleKat reports the number as taken,
    ''' otherwise returns True. The result is set through the function name.
    ''' </summary>
    Public Function CheckElementNumber(ByVal nummer As String) As Boolean
        If Not EleKat.IsNumberFree(nummer) Then
            MsgBox(Trt("Die eingegebene Nummer ist bereits vergeben, bitte eine andere Nummer wählen!"), MsgBoxStyle.Critical)
            CheckElementNumber = False
        Else
            CheckElementNumber = True
        End If

    End Function

    Private Sub RibbonTextBoxSearchText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RibbonTextBoxSearchText.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' An empty search with filter index 0 or -1 means "no filter". Both operands of And
            ' are evaluated.
            If RibbonComboBoxFilter.SelectedIndex < 1 And RibbonTextBoxSearchText.Text = "" Then
                ' When Pressed must change, only the toggle is set here. When it already has the
                ' wanted state, SetFilter is called directly. Example: index 2, text "abc" and the
                ' toggle already pressed lead to SetFilter.
                If RibbonToggleButtonFilter.Pressed Then
                    RibbonToggleButtonFilter.Pressed = False
                Else
                    SetFilter()
                End If

            Else
                If Not RibbonToggleButtonFilter.Pressed Then
                    RibbonToggleButtonFilter.Pressed = True
                Else
                    SetFilter()
                End If
            End If
        End If

    End Sub

    Private Sub ContextMenuStripTree_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStripTree.Opening
        ' The tree's context menu is rebuilt each time it opens, so its items reflect the current
        ' state.
        SetupContextMenuStripTree()
    End Sub

    Private Sub ButtonSkizzenPfad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSkizzenPfad.Click

        OpenFileDialog1.Filter = Trt("Grafiken") + " (*.bmp;*.jpg;*.png;*.wmf)|*.bmp;*.jpg;*.png;*.wmf"

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            ' The chosen path is taken only if File_IsExist confirms the file.
            If File_IsExist(OpenFileDialog1.FileName, False) Then
                ' The box is enabled just long enough to take focus and the path. Focus returns to
                ' the button before the box is disabled again, so the user cannot type into it.
                TextBoxSkizzenPfad.Enabled = True

                TextBoxSkizzenPfad.Focus()
                TextBoxSkizzenPfad.Text = OpenFileDialog1.FileName
                ButtonSkizzenPfad.Focus()

                TextBoxSkizzenPfad.Enabled = False

            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first ClassInnerPosition in ElementCache order, or Nothing when the cache is
    ''' empty or holds no position.
    ''' </summary>
    Private Function FindFirstPosition() As ClassInnerPosition
        For Each item As ClassInnerItem In ElementCache
            If TypeOf item Is ClassInnerPosition Then
                Return DirectCast(item, ClassInnerPosition)
            End If
        Next
        Return Nothing
    End Function

    Private Sub RibbonButtonPreise_Click(sender As Object, e As EventArgs) Handles RibbonButtonPreise.Click
        Dim frmKatalogpreise As New FormKatalogpreise

        frmKatalogpreise.ReferenceElement = FindFirstPosition()

        ' For a Date, Nothing is the default value, so the dialog gets a base quarter only when
        ' PreisDatum has been set.
        If EleKat.StartElement.Item.PreisDatum <> Nothing Then frmKatalogpreise.BezugsDatumGrund = DateToQuartYear(EleKat.StartElement.Item.PreisDatum)

        Dim result = frmKatalogpreise.ShowDialog

        If result = DialogResult.OK Then
            ' The base quarter is written back through QuarterToDate only if it differs from the
            ' current one. The Cancel branch does the same, so a changed base date is kept even
            ' when the dialog is cancelled.
            If frmKatalogpreise.BezugsDatumGrund <> DateToQuartYear(EleKat.StartElement.Item.PreisDatum) Then
                EleKat.StartElement.Item.PreisDatum = QuarterToDate(frmKatalogpreise.BezugsDatumGrund)
            End If

            Try
                Me.Cursor = Cursors.WaitCursor

                ' Builds the index file path from the folder returned by WinPfad("SYSTEM") and the
                ' file name.
                Dim clsPA As New ClassPreisAenderung(WinPfad("SYSTEM") & "BKB_IDX.BP3DB")
                Dim dtExtern As Date
                dtExtern = Nothing

                clsPA.GrundBezugsDatum = frmKatalogpreise.BezugsDatumGrund

                ' dtExtern stays at the default Date unless the checkbox is set and the quarter
                ' text converts. A conversion error resets it instead of aborting.
                If frmKatalogpreise.chkIndexpreisAusStamm.Checked Then
                    Try
                        dtExtern = QuarterToDate(frmKatalogpreise.txtBezugsdatumStamm.Text)
                    Catch exStamm As Exception
                        dtExtern = Nothing
                    End Try
                End If

                ' The four mode blocks are separate If statements, not ElseIf. Each applies to the
                ' whole catalog when RadioButtonGesamt is checked, otherwise to the inner elements
                ' selected in the tree.
                If frmKatalogpreise.radPreisspalteAusStammLB.Checked Then
                    If frmKatalogpreise.RadioButtonGesamt.Checked Then
                        ' Passes -1 where the next block passes the parsed column number.
                        clsPA.UpdatePreisByStamm(EleKat, -1, dtExtern)
                        ' PreisDatum takes the external date only for whole-catalog updates and
                        ' only when a date was obtained.
                        If dtExtern <> Nothing Then
                            EleKat.StartElement.Item.PreisDatum = dtExtern
                        End If
                    Else
                        clsPA.UpdatePreisByStamm(BechFlexTree.GetAllSelectedInnerElements, -1, dtExtern)
                    End If
                End If

                If frmKatalogpreise.radPreisspalteAndere.Checked Then
                    If frmKatalogpreise.RadioButtonGesamt.Checked Then
                        ' CInt throws on non-numeric column text. The outer Catch then shows the
                        ' message, and SaveElementeToDB is skipped.
                        clsPA.UpdatePreisByStamm(EleKat, CInt(frmKatalogpreise.txtPreisspalte.Text), dtExtern)
                        If dtExtern <> Nothing Then
                            EleKat.StartElement.Item.PreisDatum = dtExtern
                        End If
                    Else
                        clsPA.UpdatePreisByStamm(BechFlexTree.GetAllSelectedInnerElements,
                                                CInt(frmKatalogpreise.txtPreisspalte.Text), dtExtern)
                    End If
                End If

                If frmKatalogpreise.radProzentual.Checked Then
                    If IsNumeric(frmKatalogpreise.txtPrzSatz.Text) Then
                        ' Example: "5" gives (100 + 5) / 100 = 1.05, and "-10" gives 0.9.
                        ' Non-numeric text skips this mode without a message.
                        Dim prozentFaktor As Double =
                            (100 + CDbl(frmKatalogpreise.txtPrzSatz.Text)) / 100
                        If frmKatalogpreise.RadioButtonGesamt.Checked Then
                            clsPA.UpdatePreisByFaktor(EleKat, prozentFaktor)
                        Else
                            clsPA.UpdatePreisByFaktor(BechFlexTree.GetAllSelectedInnerElements, prozentFaktor)
                        End If
                    End If
                End If

                If frmKatalogpreise.radPreisindex.Checked Then
                    If frmKatalogpreise.RadioButtonGesamt.Checked Then
                        ' Only the whole-catalog case moves PreisDatum to the chosen quarter. A
                        ' selection update leaves it unchanged.
                        clsPA.UpdatePreisByIndexDatum(EleKat, QuarterToDate(frmKatalogpreise.txtBezugsdatum.Text))
                        EleKat.StartElement.Item.PreisDatum = CDate(QuarterToDate(frmKatalogpreise.txtBezugsdatum.Text))
                    Else
                        clsPA.UpdatePreisByIndexDatum(BechFlexTree.GetAllSelectedInnerElements, QuarterToDate(frmKatalogpreise.txtBezugsdatum.Text))
                    End If
                End If

                ' The catalog is saved only if no earlier step threw.
                EleKat.SaveElementeToDB()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

            ' The cursor reset and grid refresh follow the Catch, so they also run after an error.
            Me.Cursor = Cursors.Default

            BechFlexDetail.UpdatePreis()
            BechFlexTree.UpdatePreis()
        Else
            If frmKatalogpreise.BezugsDatumGrund <> DateToQuartYear(EleKat.StartElement.Item.PreisDatum) Then
                EleKat.StartElement.Item.PreisDatum = QuarterToDate(frmKatalogpreise.BezugsDatumGrund)
            End If
        End If
    End Sub

    Private Sub RibbonButtonInfoElekat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonInfoElekat.Click
        ' Reads the file version of the executable named after the assembly in the application
        ' folder.
        Dim myfileversionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".exe")
        Dim FileVersion = "{0}"
        Dim AssemblyVersion = "{0}.{1}.{2}.{3}"

        FileVersion = String.Format(FileVersion, myfileversionInfo.FileVersion)
        AssemblyVersion = String.Format(AssemblyVersion, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)
        ' Bechwin_Eintrag is called with an empty string as its default.
        Dim BPVersion = ModBpIniNET.Bechwin_Eintrag("Programm Version", "Version", "")

        Dim assemblies As String = ""
        For Each ass As Reflection.Assembly In My.Application.Info.LoadedAssemblies
            Dim fileVers As String = ""
            Try
                ' Assemblies without an AssemblyFileVersionAttribute make the (0) index throw. The
                ' Catch turns that into an empty version string.
                fileVers = CType(ass.GetCustomAttributes(GetType(System.Reflection.AssemblyFileVersionAttribute), False)(0), System.Reflection.AssemblyFileVersionAttribute).Version
            Catch ex As Exception
                fileVers = ""
            End Try

            ' Each loaded assembly adds one line, marked " aus GAC" when GlobalAssemblyCache is
            ' True.
            assemblies &= ass.FullName + IIf(ass.GlobalAssemblyCache, " aus GAC", "").ToString & " Fileversion: " & fileVers & vbNewLine
        Next
        ' SystemModal keeps the box above other windows until it is closed.
        MsgBox("QUALEVIA Elementkatalog" & vbNewLine &
               Trt("Dateiversion") & ": " & FileVersion & vbNewLine &
               Trt("Assemblyversion") & ": " & AssemblyVersion & vbNewLine &
               Trt("QUALEVIA AVA - Version") & ": " & BPVersion & vbNewLine &
               vbNewLine & Trt("Geladene Assemblies") + ": " & vbNewLine & assemblies,
               MsgBoxStyle.SystemModal Or MsgBoxStyle.Information, Trt("Info zum QUALEVIA Elementkatalog"))
    End Sub

    'Para Font Adjustment:
    Private Sub BechFlexTree_AfterSelChange(sender As Object, e As RangeEventArgs) Handles BechFlexTree.AfterSelChange
        ' A Static local in an instance method keeps its value per form instance, so the message
        ' box appears only on the first selection change. Everything here runs only when
        ' IsDesignNET() returns True.
        Static Done As Boolean = True
        If IsDesignNET() Then
            Const FontAnpassFehler = True
            If Done Then
                MessageBox.Show("This Message only Pops when first Time ""BechFlexTree_AfterSelChange"" is Triggerd and should only appear in Design-Mode and not at Customer")
                Done = False
            End If
            With BechFlexTree
                Dim cs1 As CellStyle = Nothing
                Dim r = .RowSel, c = .ColSel, s As String
                ' The range check excludes fixed rows and columns, as well as RowSel or ColSel
                ' values outside the grid.
                If r >= .Rows.Fixed AndAlso r <= .Rows.Count - 1 AndAlso
                c >= .Cols.Fixed AndAlso c <= .Cols.Count - 1 Then
                    Dim o As Object = .GetData(r, c)
                    s = ""
                    If o IsNot Nothing Then s = .GetData(r, c).ToString
                    ' Cell text is cut to 20 characters before it goes into the caption.
                    If s.Length >= 20 Then s = s.Substring(0, 20)
                    Me.Text = "BechFlexTree(" & r.ToString & ", " & c.ToString & "): """ & s & """ "
                    ' FontAnpassFehler is a True constant, so the display style's font name and
                    ' size are always appended.
                    If FontAnpassFehler Then
                        cs1 = .GetCellStyleDisplay(r, c)
                        Me.Text &= "CellFontName: " & cs1.Font.Name & " - CellFontSize: " & cs1.Font.Size.ToString
                    End If
                End If
            End With
        End If
    End Sub
    Private Sub BechFlexDetail_AfterSelChange(sender As Object, e As RangeEventArgs) Handles BechFlexDetail.AfterSelChange
        ' Same diagnostics for the detail grid, with its own Done flag, so each grid shows its
        ' first-time message once.
        Static Done As Boolean = True
        If IsDesignNET() Then
            Const FontAnpassFehler = True
            If Done Then
                MessageBox.Show("This Message only Pops when first Time ""BechFlexDetail_AfterSelChange"" is Triggerd and should only appear in Design-Mode and not at Customer")
                Done = False
            End If
            With BechFlexDetail
                Dim cs1 As CellStyle = Nothing
                Dim r = .RowSel, c = .ColSel, s As String
                If r >= .Rows.Fixed AndAlso r <= .Rows.Count - 1 AndAlso
                c >= .Cols.Fixed AndAlso c <= .Cols.Count - 1 Then
                    Dim o As Object = .GetData(r, c)
                    s = ""
                    If o IsNot Nothing Then s = .GetData(r, c).ToString
                    If s.Length >= 20 Then s = s.Substring(0, 20)
                    Me.Text = "BechFlexDetail(" & r.ToString & ", " & c.ToString & "): """ & s & """ "
                    If FontAnpassFehler Then
                        cs1 = .GetCellStyleDisplay(r, c)
                        Me.Text &= "CellFontName: " & cs1.Font.Name & " - CellFontSize: " & cs1.Font.Size.ToString
                    End If
                End If
            End With
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer's components container is disposed only on explicit disposal, and the base
        ' Dispose always runs.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
