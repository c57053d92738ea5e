' Imports one or more user-chosen .MDI files into records through a reader object (cSirados) and
' an import object (cLBImport), showing progress on this form. The file button gets paths from a
' multi-select dialog that remembers the last folder and passes them to MDI_Read_Work. For each
' file, MDI_Read_Work copies header values into one settings object shared by all files, then
' walks the read elements by level and saves records. For files whose ZTV header value is not "V",
' it then writes and clears prices. Closing the form stops the loops between elements and between
' files.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows

Public Class frmMain

    ''' <summary>
    ''' Each file resets the running record number lSelNr to 1, but cVaris lives for the whole run,
    ''' so values a file does not set stay as the previous file left them.
    ''' </summary>
    Private Sub MDI_Read_Work(ByVal sPath As String())

        Dim cSirados As New ClassMDIEinlesen
        Dim lSelNr As Integer = 1
        Dim cLBImport As New ClassLBImport
        Dim cVaris As New ClassLBWorkVaris
        ' Passed unchanged to every save, file-handling and price call below.
        Dim bWriteTextUpdate As Boolean = False
        Dim iAnzahlElemente As Integer
        Dim sTextQuelle As String
        Dim lreturn As String
        Dim sLBListe As String = ""
        Dim sLesefehler As String = ""

        ' An error skips only the failing statement, and the import goes on. The closing message
        ' adds the errors left by reading the files and Err.Description if an error is still
        ' recorded at the end.
        On Error Resume Next

        If optTextUpdate.Checked = True Then
            bWriteTextUpdate = True
        End If

        'Skizzen Kopieren 
        If optBMP.Checked = True Then
            cVaris.SkizzenDateiExtension = "BMP"
        Else
            cVaris.SkizzenDateiExtension = "WMF"
        End If

        With cVaris
            .VonSkizzenPfad = lblPfad.Text
            .SkizzenKopieren = chkSkizzenKopieren.Checked
            ' The sketch target folder comes from a settings entry, with a backslash added so file
            ' names can be appended.
            .SkizzenDateiPfad = Calletra_Eintrag("Datei Verzeichnisse", "LBSKIZZE", "") & "\"

            ' Built-in default used when the setting is absent. The first comma-separated value
            ' becomes the normal-position width. The second is read only when iAnzahlElemente is
            ' above zero after the first parse.
            sTextQuelle = "9000,12000,17000"
            sTextQuelle = Calletra_Eintrag("HighEdit", "txtBreite_AVA", sTextQuelle)
            .BreiteNormalposition = CShort(UParseString(iAnzahlElemente, sTextQuelle, ","))
            If iAnzahlElemente > 0 Then
                .BreiteVorbemerkung = CShort(UParseString(iAnzahlElemente, sTextQuelle, ","))
            End If

            ' Values that are too small are replaced. For example, an entry of "5000,8000" gives
            ' 5000, which is below 6500, so it becomes 9000; 8000 is below 9000, so it becomes
            ' 12000. Because of On Error Resume Next, a value CShort cannot convert leaves the
            ' property unchanged.
            If .BreiteNormalposition < 6500 Then
                .BreiteNormalposition = 9000
            End If

            If .BreiteVorbemerkung < 9000 Then
                .BreiteVorbemerkung = 12000
            End If

        End With

        For Each sPathFile As String In sPath

            Call cSirados.ImportFromMDIFile(sPathFile, Me.optAscii.Checked, cVaris)
            ' A file that could not be read to its end leaves its error in Err, which the database
            ' calls below clear, so it is kept here for the closing message.
            If Err.Number <> 0 Then sLesefehler &= " " & Err.Description
            ' Collects the file names as "A.MDI, B.MDI, " for the closing message. The trailing ",
            ' " is cut off after the loop.
            sLBListe &= OhnePfad(sPathFile, True) & ", "

            cVaris.PosKZ = cSirados.SIRAHeader.ZTV
            ' Datum_Stand changes only when STAND parses as a date. Otherwise it keeps the value
            ' from an earlier file.
            Dim dDatum As Date = Nothing
            If Date.TryParse(cSirados.SIRAHeader.STAND, dDatum) = True Then
                cVaris.Datum_Stand = dDatum
            End If

            cVaris.Waehrung = cSirados.SIRAHeader.WAEHRUNG
            Me.ToolStripStatusLabel1.Text = cSirados.SIRAHeader.CDINFO
            Me.ToolStripStatusLabel2.Text = cVaris.Waehrung

            ' lSelNr starts at 1 and rises once per saved element, so after N elements it reaches
            ' N+1. That is why the maximum is Count + 1.
            Me.RoedelMeter.Maximum = cSirados.ElementCache.Count + 1

            For Each oclass As IClassSiradosLB In cSirados.ElementCache

                Dim cS As ClassSiradosLB = DirectCast(oclass, ClassSiradosLB)

                ' DEBF9 P019 
                ' 0,,00 Platten-Vorbemerkung aus Quelle ZTV
                ' '0,00 Abbruch-Vorbemerkung aus Quelle ZTV... Randhinweis pro Position muss leer sein.

                Select Case cS.Level

                    ' Level 1 picks the text source. A value typed into txtQuelle wins. Otherwise
                    ' a ZTV header of "V" gives "ZTV" and anything else gives "HOC".
                    Case 1
                        If Me.txtQuelle.Text.Trim() = "" Then
                            If cSirados.SIRAHeader.ZTV = "V" Then
                                cVaris.TextQuelle = "ZTV"
                            Else
                                cVaris.TextQuelle = "HOC"
                            End If
                        Else
                            cVaris.TextQuelle = Me.txtQuelle.Text
                        End If

                        ' Keeps only the last three characters, so "12345" becomes "345". With
                        ' source HOC, the file name then ends in "345_HOC.BP3LB".
                        If cS.Nummer.Length > 3 Then
                            cS.Nummer = Strings.Right(cS.Nummer, 3)
                        End If

                        cVaris.LBPfadDatei = WinPfad("LB", False) & cS.Nummer.Trim() & "_" & cVaris.TextQuelle & ".BP3LB"
                        cVaris.LBNummer = cS.Nummer
                        cVaris.LBBezeichnung = cS.Kurztext
                        cVaris.HinweisText = cS.Hinweistext
                        cVaris.CDInfo = cSirados.SIRAHeader.CDINFO

                        Call cLBImport.LBDateiHandling(cS, cVaris, bWriteTextUpdate)

                        Me.Label1.Text = cS.Nummer & "_" & cVaris.TextQuelle & "  " & cS.Kurztext & "  aus " & sPathFile
                        Application.DoEvents()


                        ' The level-1 element gets its own record only for ZTV "V" files.
                        If cSirados.SIRAHeader.ZTV = "V" Then

                            cVaris.SelNr = lSelNr
                            cLBImport.saveRecord_LB(cS, cVaris, bWriteTextUpdate) 'ID_Kopf der Leistungsbeschreibungen, Satzart 1

                            lSelNr += 1
                            Me.RoedelMeter.Value = lSelNr

                        End If

                        ' Skips the shared save below, so level-1 elements never get the hint-text
                        ' shortening or a second record.
                        Continue For

                    ' UTNr is cleared so a subtitle from the previous group does not carry over
                    ' into the new group's rows.
                    Case 2 'Mitgegebene Gruppierung 
                        ' 0 LV,,000,Hochdruckreinig  mit Selbstreinigung
                        cVaris.UGNr = cS.Nummer
                        cVaris.PosKZ = "UG"
                        cVaris.UTNr = ""
                        cVaris.UGUT_Bezeichnung = cS.Kurztext
                        Call cLBImport.Untertitel_Tabelle_Write(cVaris)

                    ' UGNr stays as the last level-2 element set it, so each subtitle row belongs
                    ' to the group read before it.
                    Case 3
                        'UT
                        'Überschr. "Technische Vorschriften" 01.01 Baustelleneinrichtung
                        'Randhinweis pro Position:  Die Baustellen...etc.
                        cVaris.UTNr = cS.Nummer
                        cVaris.PosKZ = "UT"
                        cVaris.UGUT_Bezeichnung = cS.Kurztext

                        Call cLBImport.Untertitel_Tabelle_Write(cVaris)

                        Me.TextBox1.Text = Me.TextBox1.Text & cS.Nummer & " ------> " & cS.Kurztext & vbCrLf
                        Me.TextBox1.SelectionStart = Me.TextBox1.Text.Length
                        Me.TextBox1.ScrollToCaret()
                        Application.DoEvents()

                    ' Other level values leave PosKZ as the last case set it. At the start of a
                    ' file, that is the ZTV header value.
                    Case 4
                        'Positionsnummer
                        cVaris.PosKZ = "N"

                End Select


                cVaris.SelNr = lSelNr

                ' An RTF hint is turned into plain text by loading it into RichTextBox1, after
                ' removing the RTF optional-hyphen control "\-". Every hint, RTF or not, is cut to
                ' 255 characters.
                If cS.Hinweistext Is Nothing = False Then

                    If bIsRTFFormat(cS.Hinweistext.Trim()) = True Then
                        Me.RichTextBox1.Rtf = Replace(cS.Hinweistext, "\-", "")
                        cS.Hinweistext = Strings.Left(Me.RichTextBox1.Text, 255)
                    End If

                    cS.Hinweistext = Strings.Left(cS.Hinweistext, 255)
                End If

                cLBImport.saveRecord_LB(cS, cVaris, bWriteTextUpdate) 'Bauteilnummer
                lSelNr += 1

                If Me.RoedelMeter Is Nothing = False Then
                    Me.RoedelMeter.Value = lSelNr
                End If

                ' Closing the form hides it, which ends the element loop here and the file loop
                ' below.
                If Me.Visible = False Then
                    Exit For
                End If

            Next

            ' Prices are collected while elements are saved. They are written once per non-"V"
            ' file and then cleared so the next file starts with an empty set.
            If cSirados.SIRAHeader.ZTV <> "V" Then 'Preise für HOC Quelle

                'Preise von Bzw. A, nur 1 MDI-Datei, weshalb hier und nicht im übergeordneten Kreis
                TextBox1.Text = TextBox1.Text & vbCrLf
                TextBox1.Text = TextBox1.Text & "Bitte warten .... Update auf Preise läuft! ------> " & cVaris.LBNummer & "   " & cVaris.LBBezeichnung & vbCrLf
                TextBox1.SelectionStart = Me.TextBox1.Text.Length
                TextBox1.ScrollToCaret()
                Me.Cursor = Cursors.WaitCursor
                Application.DoEvents()

                Call cLBImport.Preise_Write_in_DB(bWriteTextUpdate)
                Call cLBImport.Clear_Preise_Collection()

                cVaris.UTNr = ""

                TextBox1.Text = TextBox1.Text & "Einlesen beendet ------> " & cVaris.LBNummer & "   " & cVaris.LBBezeichnung & vbCrLf & vbCrLf
                TextBox1.SelectionStart = Me.TextBox1.Text.Length
                TextBox1.ScrollToCaret()
                Me.Cursor = Cursors.WaitCursor
                Application.DoEvents()

            End If

            ' Record numbering restarts for the next file, and the cursor goes back to default
            ' after the wait cursor set above.
            lSelNr = 1
            Me.Cursor = Cursors.Default

            If Me.Visible = False Then
                Exit For
            End If

        Next


        ' If the form was closed, the run ends with no summary message.
        If Me.Visible = False Then
            Exit Sub
        End If

        'Import wurde per MsgBox beendet und alle MDI-Dateien abgearbeitet!
        If Len(sLBListe) > 2 Then
            sLBListe = sLBListe.Substring(0, Len(sLBListe) - 2)
        End If

        lreturn = "Ende MDI Einlesen: " & sLBListe

        ' Read errors collected per file are joined with any error still in Err, so the user sees
        ' both.
        If Err.Number <> 0 OrElse sLesefehler <> "" Then
            lreturn &= " Bitte prüfen: " & Trim(sLesefehler & " " & Err.Description)
        End If
        MsgBox(lreturn)

    End Sub

    ''' <summary>
    ''' Treats text as RTF only when it starts with "{\rtf" and ends with "}". The caller trims it
    ''' first and skips Nothing, so surrounding spaces and null values do not reach this check.
    ''' </summary>
    Private Function bIsRTFFormat(ByVal strTextToCheck As String) As Boolean

        Dim bIsRTF As Boolean = False

        If strTextToCheck.StartsWith("{\rtf") = True AndAlso strTextToCheck.EndsWith("}") = True Then
            bIsRTF = True
        End If

        Return bIsRTF

    End Function

    Private Sub cmdDateiwahl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDateiwahl.Click

        Dim sPath As String() = Nothing

        If PathFileAuswahl(sPath) = True Then
            Me.TextBox1.Clear()

            MDI_Read_Work(sPath)

            ' The progress bar is reset only if the form is still open after the import.
            If Me.Visible = True Then
                Me.RoedelMeter.Value = 0
            End If


        End If

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Fills sFullPathFile with all selected files and returns True on OK. On cancel it returns
    ''' False and leaves the array untouched.
    ''' </summary>
    Private Function PathFileAuswahl(ByRef sFullPathFile As String()) As Boolean

        Dim objFileDialog As OpenFileDialog
        Dim sPath As String
        Dim sNewPath As String
        Dim dlgResult As DialogResult
        objFileDialog = New OpenFileDialog

        'Set title
        objFileDialog.Title = Trt("Auswahl der MDI-Dateien für MDI-Import")

        'Set multiselect = true
        objFileDialog.Multiselect = True

        'Show error if file does not exist
        objFileDialog.CheckPathExists = True
        objFileDialog.CheckFileExists = True

        'Allow user to change directory in dialog box
        objFileDialog.RestoreDirectory = True


        ' A stored folder that no longer exists falls back to the startup folder. A blank entry
        ' leaves the dialog's default folder.
        sPath = Calletra_Eintrag("Elementkatalog", "MDI_LastDir", "")
        If sPath.Trim() <> "" Then
            If Directory.Exists(sPath) = True Then
                objFileDialog.InitialDirectory = sPath
            Else
                sPath = Application.StartupPath
                objFileDialog.InitialDirectory = sPath
            End If
        End If

        objFileDialog.FileName = ""
        objFileDialog.Filter = "MDI-Import Dateien (*.MDI)|*.MDI"

        'Show dialog box
        dlgResult = objFileDialog.ShowDialog

        If dlgResult = System.Windows.Forms.DialogResult.OK Then

            ' FileName is the first selected file, so its folder is stored as the starting folder
            ' for next time.
            sNewPath = Path.GetDirectoryName(objFileDialog.FileName)
            Call Calletra_Schreiben("Elementkatalog", "MDI_LastDir", sNewPath)

            sFullPathFile = objFileDialog.FileNames 'Array

            PathFileAuswahl = True

        Else
            PathFileAuswahl = False

        End If

    End Function

    ''' <summary>
    ''' Returns the folder chosen in a folder browser rooted at the desktop, or False on cancel with
    ''' sFullPath unchanged.
    ''' </summary>
    Private Function PathAuswahl(ByRef sFullPath As String) As Boolean

        Dim lReturn As DialogResult
        Dim objFolderBrowser As FolderBrowserDialog = New FolderBrowserDialog

        objFolderBrowser.RootFolder = Environment.SpecialFolder.Desktop
        objFolderBrowser.Description = "Auswahl Pfad"

        lReturn = objFolderBrowser.ShowDialog()
        If lReturn = Forms.DialogResult.OK Then
            sFullPath = objFolderBrowser.SelectedPath
            PathAuswahl = True
        Else
            PathAuswahl = False
        End If

    End Function


    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Call TransForm(Me, Nothing)
        Me.Label1.Text = ""

    End Sub

    ''' <summary>
    ''' The chosen folder is shown in lblPfad, which MDI_Read_Work reads as the source folder for
    ''' sketches.
    ''' </summary>
    Private Sub cmdAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAuswahl.Click

        Dim sPfad As String = ""

        If PathAuswahl(sPfad) = True Then
            lblPfad.Text = sPfad
        End If

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

End Class
