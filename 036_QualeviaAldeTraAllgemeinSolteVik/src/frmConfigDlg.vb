' A settings dialog edits the look and column setup of a SolteVik grid and manages its stored
' profiles. Load captures the current profile and then fills three C1FlexGrid controls: fgAuswahl,
' a tree of font, line and color settings; fgVorschau, a sample table that mirrors those settings;
' and fgDatenfelder, one row per user-visible column. Edits are written straight into thisSolteVik
' and flagged in SettingsChanged. Choosing another CBprofile entry loads and applies that profile
' and refreshes the grids. Apply persists a changed or switched profile, while Cancel or Escape
' re-applies the profile captured at load; frmShown and IsSettingsReload keep programmatic grid
' fills from counting as user edits.
Imports C1.Win.C1FlexGrid

Friend Class frmConfigDlg

    ''' <summary>
    ''' Must be assigned before the form loads, since the Load handler and every helper read and
    ''' write the grid's styles, columns and profiles through it.
    ''' </summary>
    Public thisSolteVik As SolteVik
    ''' <summary>
    ''' Form size used for every tab other than index 1; see TabControl1_Selecting.
    ''' </summary>
    Private sizeFrmLayout As New Size(566, 665)
    ''' <summary>
    ''' Wider, shorter form size used while the data-field tab (index 1) is selected.
    ''' </summary>
    Private sizeFrmDatenfelder As New Size(800, 400)

    ''' <summary>
    ''' Das Profil aus thisSolteVik.currentProfile, welches je nach Einstellung entweder
    ''' per default ("$DEFAULT") oder aus der DB geladen wurde, repräsentiert das Profil von SolteVik bei Erstaufruf.
    ''' Es wird beim Auswählen eines anderen Profils nicht übernommen und darf als vorher aktuell angesehen werden. 
    ''' </summary>
    Private previousProfileName As String 'Letztes aktuelles Profil vor Aufruf der Einstellungen (nur bis zum Entladen der Form relevant)
    ''' <summary>
    ''' When profiles are not stored in the DB, Cancel re-applies this object directly instead of
    ''' reloading by name.
    ''' </summary>
    Private previousProfile As clsSolteVikSerializationClasses.clsFLEXPROFILE 'aktuelles Profil vor Aufruf der Einstellungen
    ''' <summary>
    ''' Set when a profile is loaded through CBprofile or created with Enter; Apply passes it to
    ''' UpdateFlexUserProfilesDB when ProfileSwitched is true.
    ''' </summary>
    Private latestSelectedProfileName As String 'aktuelles Profil nach der Formausführung
    ''' <summary>
    ''' True once a setting is edited after the last profile load or save; drives the save prompt on
    ''' profile change, UpdateCurrentProfile on Apply and the revert on Cancel.
    ''' </summary>
    Private SettingsChanged As Boolean = False
    ''' <summary>
    ''' Copied to thisSolteVik on Apply; Cancel also reverts when this is true.
    ''' </summary>
    Private ProfileSwitched As Boolean = False
    ''' <summary>
    ''' Stays False until the Shown event, so cell changes made while Load fills the grids are not
    ''' treated as user edits.
    ''' </summary>
    Private frmShown As Boolean = False
    ''' <summary>
    ''' True when the second CBprofile entry stands for the user's custom profile, keyed
    ''' "[user§CUSTOM]"; index 1 is then mapped to that key instead of to the displayed text.
    ''' </summary>
    Private IsCustomProfileAvailable As Boolean = False
    ''' <summary>
    ''' Set while CBprofile shows one of the red error texts, so DropDown and TextChanged can clear
    ''' it.
    ''' </summary>
    Private bProfileNameIsInvalid As Boolean = False
    ''' <summary>
    ''' Guards CBprofile_TextChanged against the events raised by this code's own Text assignments.
    ''' </summary>
    Private bCBprofile_TextChanged_noAction As Boolean = False
    ''' <summary>
    ''' Index CBprofile had before the current SelectedIndexChanged; used to detect real changes and
    ''' to restore the selection when the user cancels the save prompt.
    ''' </summary>
    Private lastSelectedIndex As Integer
    ''' <summary>
    ''' True while an unsaved custom entry sits at index 1 after the default profile was edited;
    ''' SelectedIndexChanged ignores moves onto that entry.
    ''' </summary>
    Private bNewCustomProfilePrepared As Boolean = False
    ''' <summary>
    ''' True while the Update methods rewrite grid cells, so fgAuswahl_CellChanged does not insert a
    ''' custom profile entry for those writes.
    ''' </summary>
    Private IsSettingsReload As Boolean

    ''' <summary>
    ''' Writes the header row, then binds columns 4 and 6 to display maps so the cells hold Type and
    ''' TextAlignEnum values while showing the looked-up labels; the maps are bound before
    ''' UpdateFlexGridDatenfelder fills the rows.
    ''' </summary>
    Private Sub SetupFlexGridDatenfelder()
        'Überschriften
        fgDatenfelder(0, 0) = thisSolteVik.TrtDict("Feldname")
        fgDatenfelder(0, 1) = thisSolteVik.TrtDict("Beschriftung")
        fgDatenfelder(0, 2) = thisSolteVik.TrtDict("Anzeigen")
        fgDatenfelder(0, 3) = thisSolteVik.TrtDict("Formatierung")
        fgDatenfelder(0, 4) = thisSolteVik.TrtDict("Feldtyp")
        fgDatenfelder(0, 5) = thisSolteVik.TrtDict("Feldlänge")
        fgDatenfelder(0, 6) = thisSolteVik.TrtDict("Ausrichtung")

        'Darstellung
        fgDatenfelder.Styles.Alternate.BackColor = Color.Beige

        'Spaltentypen
        fgDatenfelder.Cols(4).DataType = GetType(Type)
        ' Several integer types share one label, so the map works only from type to text: Int16
        ' and Int64, for example, show the same label.
        fgDatenfelder.Cols(4).DataMap = BuildFieldTypeDataMap()
        fgDatenfelder.Cols(6).DataType = GetType(TextAlignEnum)
        ' ListDictionary keeps the insertion order of its entries, unlike the Hashtable used for
        ' column 4.
        fgDatenfelder.Cols(6).DataMap = BuildTextAlignmentDataMap()

        UpdateFlexGridDatenfelder()
    End Sub

    ''' <summary>
    ''' Rebuilds the data-field rows from thisSolteVik's current columns. It also runs after a
    ''' profile switch, which is why IsSettingsReload brackets the writes.
    ''' </summary>
    Private Sub UpdateFlexGridDatenfelder()
        IsSettingsReload = True

        ' Keeps only the header row; e.g. with three data columns of which one is not UserVisible,
        ' the grid ends with three rows (header plus two).
        fgDatenfelder.Rows.Count = 1
        ' Starts at Cols.Fixed so the fixed columns of the main grid are never listed.
        For intCount As Integer = thisSolteVik.Cols.Fixed To thisSolteVik.Cols.Count - 1
            ' Only columns whose CONFIGcols entry, looked up by column name, is UserVisible get a
            ' row.
            If thisSolteVik.CONFIGcols(thisSolteVik.Cols(intCount).Name).UserVisible Then
                fgDatenfelder.Rows.Add()
                ' Column 0 holds the column name, which AfterEdit uses as the key back into Cols
                ' and CONFIGcols, so its value must stay the column's name.
                fgDatenfelder(fgDatenfelder.Rows.Count - 1, 0) = thisSolteVik.Cols(intCount).Name
                fgDatenfelder(fgDatenfelder.Rows.Count - 1, 1) = thisSolteVik.Cols(intCount).Caption
                fgDatenfelder(fgDatenfelder.Rows.Count - 1, 2) = thisSolteVik.Cols(intCount).Visible
                fgDatenfelder(fgDatenfelder.Rows.Count - 1, 3) = thisSolteVik.Cols(intCount).Format
                fgDatenfelder(fgDatenfelder.Rows.Count - 1, 4) = thisSolteVik.Cols(intCount).DataType
                ' Field length comes from CONFIGcols, not from the grid column.
                fgDatenfelder(fgDatenfelder.Rows.Count - 1, 5) = thisSolteVik.CONFIGcols(thisSolteVik.Cols(intCount).Name).DBcolumnSize
                fgDatenfelder(fgDatenfelder.Rows.Count - 1, 6) = thisSolteVik.Cols(intCount).TextAlign
            End If
        Next

        fgDatenfelder.AutoSizeCol(0)
        fgDatenfelder.AutoSizeCol(1)

        IsSettingsReload = False
    End Sub

    ''' <summary>
    ''' Writes an edited cell back to the main-grid column named in column 0 of the same row. Edits
    ''' in columns 0 and 4 (field type) fall to Case Else and are not written back.
    ''' </summary>
    Private Sub fgDatenfelder_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgDatenfelder.AfterEdit
        Select Case e.Col
            Case 1 'Beschriftung
                thisSolteVik.Cols(fgDatenfelder(e.Row, 0).ToString).Caption = fgDatenfelder(e.Row, e.Col).ToString
                fgDatenfelder.AutoSizeCol(1)
            Case 2 'Anzeigen
                thisSolteVik.Cols(fgDatenfelder(e.Row, 0).ToString).Visible = CBool(fgDatenfelder(e.Row, e.Col))
            Case 3 'Formatierung
                ' Format strings pass through CorrectFormatString before they are stored.
                thisSolteVik.Cols(fgDatenfelder(e.Row, 0).ToString).Format = CorrectFormatString(fgDatenfelder(e.Row, e.Col).ToString)
            Case 5 'Feldlänge
                ' CInt requires a numeric cell value here.
                thisSolteVik.CONFIGcols(fgDatenfelder(e.Row, 0).ToString).DBcolumnSize = CInt(fgDatenfelder(e.Row, e.Col))
            Case 6 'Ausrichtung
                ' The cell holds the enum value chosen through the column 6 map; it is converted
                ' via Integer back to TextAlignEnum.
                thisSolteVik.Cols(fgDatenfelder(e.Row, 0).ToString).TextAlign = CType(CInt(fgDatenfelder(e.Row, e.Col)), TextAlignEnum)
            Case Else
                Return
        End Select
    End Sub

    ''' <summary>
    ''' Changes every "mm", which .NET format strings read as minutes, to "MM", the month specifier;
    ''' e.g. "dd.mm.yyyy" becomes "dd.MM.yyyy". Any other string is returned unchanged.
    ''' </summary>
    Private Function CorrectFormatString(ByVal strFormat As String) As String
        'Korrektur, damit Format auch noch stimmt, wenn Locale anders eingestellt ist (für Monate):
        If strFormat.Contains("mm") Then
            Return strFormat.Replace("mm", "MM")
        Else
            Return strFormat
        End If
    End Function

    ''' <summary>
    ''' Maps field types to display labels for column 4; only the types listed here have a label.
    ''' </summary>
    Private Function BuildFieldTypeDataMap() As Hashtable
        Dim htRet As New Hashtable

        htRet.Add(GetType(Object), thisSolteVik.TrtDict("Unbestimmt"))      'Unbestimmt
        htRet.Add(GetType(Int16), thisSolteVik.TrtDict("Ganzzahl"))         'Integer
        htRet.Add(GetType(Int32), thisSolteVik.TrtDict("Ganzzahl"))         'Integer
        htRet.Add(GetType(Int64), thisSolteVik.TrtDict("Ganzzahl"))         'Integer
        htRet.Add(GetType(UInt16), thisSolteVik.TrtDict("Ganzzahl"))        'Integer
        htRet.Add(GetType(UInt32), thisSolteVik.TrtDict("Ganzzahl"))        'Integer
        htRet.Add(GetType(UInt64), thisSolteVik.TrtDict("Ganzzahl"))        'Integer
        htRet.Add(GetType(String), thisSolteVik.TrtDict("Zeichenfolge"))    'Zeichenfolge
        htRet.Add(GetType(Date), thisSolteVik.TrtDict("Datum"))             'Datumswerte
        htRet.Add(GetType(Boolean), thisSolteVik.TrtDict("Ja/Nein"))        'Boolean
        htRet.Add(GetType(Decimal), thisSolteVik.TrtDict("Dezimal-Zahl"))   'Decimal
        htRet.Add(GetType(Single), thisSolteVik.TrtDict("Gleitkomma-Zahl")) 'Single 
        htRet.Add(GetType(Double), thisSolteVik.TrtDict("Gleitkomma-Zahl")) 'Double

        Return htRet
    End Function

    ''' <summary>
    ''' Pairs each TextAlignEnum value with a label made of a horizontal and a vertical word joined
    ''' by a space; e.g. RightBottom gets the TrtDict texts for "Rechts" and "Unten".
    ''' </summary>
    Private Function BuildTextAlignmentDataMap() As Specialized.ListDictionary
        Dim htRet As New Specialized.ListDictionary

        htRet.Add(TextAlignEnum.LeftTop, thisSolteVik.TrtDict("Links") & " " & thisSolteVik.TrtDict("Oben"))
        htRet.Add(TextAlignEnum.LeftCenter, thisSolteVik.TrtDict("Links") & " " & thisSolteVik.TrtDict("Mitte"))
        htRet.Add(TextAlignEnum.LeftBottom, thisSolteVik.TrtDict("Links") & " " & thisSolteVik.TrtDict("Unten"))
        htRet.Add(TextAlignEnum.CenterTop, thisSolteVik.TrtDict("Mitte") & " " & thisSolteVik.TrtDict("Oben"))
        htRet.Add(TextAlignEnum.CenterCenter, thisSolteVik.TrtDict("Mitte") & " " & thisSolteVik.TrtDict("Mitte"))
        htRet.Add(TextAlignEnum.CenterBottom, thisSolteVik.TrtDict("Mitte") & " " & thisSolteVik.TrtDict("Unten"))
        htRet.Add(TextAlignEnum.RightTop, thisSolteVik.TrtDict("Rechts") & " " & thisSolteVik.TrtDict("Oben"))
        htRet.Add(TextAlignEnum.RightCenter, thisSolteVik.TrtDict("Rechts") & " " & thisSolteVik.TrtDict("Mitte"))
        htRet.Add(TextAlignEnum.RightBottom, thisSolteVik.TrtDict("Rechts") & " " & thisSolteVik.TrtDict("Unten"))
        htRet.Add(TextAlignEnum.GeneralTop, thisSolteVik.TrtDict("Allgemein") & " " & thisSolteVik.TrtDict("Oben"))
        htRet.Add(TextAlignEnum.GeneralCenter, thisSolteVik.TrtDict("Allgemein") & " " & thisSolteVik.TrtDict("Mitte"))
        htRet.Add(TextAlignEnum.GeneralBottom, thisSolteVik.TrtDict("Allgemein") & " " & thisSolteVik.TrtDict("Unten"))

        Return htRet
    End Function

    ''' <summary>
    ''' Edits in the data-field grid go through the same change tracking as the layout grid; that
    ''' handler uses neither argument, so Nothing is passed.
    ''' </summary>
    Private Sub fgDatenfelder_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgDatenfelder.CellChanged
        fgAuswahl_CellChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Drop-down helpers for the two line-style rows (4 and 5) of fgAuswahl, created in
    ''' SetupFlexGridAuswahl; their DropDownSelection events reach the DropdownSelection_ handlers
    ''' below.
    ''' </summary>
    Private WithEvents DropDownLinien_Datenblatt As frmFlexDropdownLinien
    Private WithEvents DropDownLinien_Titelzeile As frmFlexDropdownLinien

    ''' <summary>
    ''' Settings are already applied to thisSolteVik while editing, so Apply only persists them:
    ''' UpdateCurrentProfile runs first, then UpdateFlexUserProfilesDB, each only when its flag is
    ''' set.
    ''' </summary>
    Private Sub ButtonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonApply.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' The flag is handed to the grid before the dialog closes, so the caller can see whether a
        ' different profile is now active.
        thisSolteVik.ProfileSwitched = ProfileSwitched
        If SettingsChanged Then
            thisSolteVik.UpdateCurrentProfile()
        End If
        If ProfileSwitched Then
            thisSolteVik.UpdateFlexUserProfilesDB(latestSelectedProfileName)
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Undoes live edits by re-applying the profile from before the dialog opened; if nothing was
    ''' changed or switched, nothing is re-applied.
    ''' </summary>
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        If SettingsChanged Or ProfileSwitched Then 'auf das Profil vor Aufruf der Einstellungen zurücksetzen
            ' DB profiles are reloaded by name, which ButtonDeleteProfile_Click retargets if the
            ' original profile was deleted; otherwise the object captured at Load is applied.
            If thisSolteVik.bIsDbProfile Then
                thisSolteVik.ApplyPROFILE(thisSolteVik.LoadPROFILE(previousProfileName))
            Else
                thisSolteVik.ApplyPROFILE(previousProfile)
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Escape is treated as Cancel, including the revert.
    ''' </summary>
    Private Sub Me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ButtonCancel_Click(Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Resizes the form before the tab switch: tab index 1 (data fields) gets sizeFrmDatenfelder,
    ''' every other tab sizeFrmLayout.
    ''' </summary>
    Private Sub TabControl1_Selecting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles TabControl1.Selecting
        If e.TabPageIndex = 1 Then
            Me.Size = sizeFrmDatenfelder
        Else
            Me.Size = sizeFrmLayout
        End If
    End Sub

    ''' <summary>
    ''' previousProfileName and previousProfile are taken first, before any setup or profile
    ''' selection can change thisSolteVik.currentProfile.
    ''' </summary>
    Private Sub frmConfigDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        previousProfileName = thisSolteVik.currentProfile.Name
        previousProfile = thisSolteVik.currentProfile
        TranslateForm()
        SetupFlexGridAuswahl()
        FillFlexGridVorschau() 'Auswahlfenster muss immer vorher initialisiert worden sein
        SetupFlexGridDatenfelder()
        FillProfilesComboBox() 'Auswahl-Grid muss vorher initialisiert werden, da beim Profilwechsel auch gleich die anderen GUI-Elemente gefüllt werden
    End Sub

    ''' <summary>
    ''' Handles the "..." buttons of column 1: row 2 opens a font dialog and rows 7 to 20 open a
    ''' color dialog for the matching style, while rows 4 and 5 are not handled here. Each accepted
    ''' choice updates the value in column 1, the preview grid and thisSolteVik.
    ''' </summary>
    Private Sub fgAuswahl_CellButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgAuswahl.CellButtonClick
        If e.Row = 2 Then 'Button für Auswahl Schriftart, -grösse und -Attribute markiert
            Using fd As FontDialog = New FontDialog
                fd.Font = thisSolteVik.Styles.Normal.Font
                fd.AllowScriptChange = False
                If fd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    thisSolteVik.Font = New System.Drawing.Font("Arial", 1)
                    thisSolteVik.Font = fd.Font
                    fgAuswahl(e.Row, e.Col) = fd.Font.Name
                    ' The preview keeps its own font size (set to 8.25 in FillFlexGridVorschau)
                    ' and takes only the family and style from the choice.
                    fgVorschau.Styles.Normal.Font = New Font(fd.Font.FontFamily, fgVorschau.Styles.Normal.Font.Size, fd.Font.Style, fgVorschau.Styles.Normal.Font.Unit)
                    ' Change tracking is invoked explicitly after a font change.
                    fgAuswahl_CellChanged(Nothing, Nothing)
                End If
            End Using
        ElseIf e.Row > 6 Then 'Button für Farbauswahl markiert
            Using cd As ColorDialog = New ColorDialog
                ' FullOpen shows the custom-color part of the dialog at once.
                cd.FullOpen = True
                Select Case e.Row
                    Case 7
                        cd.Color = thisSolteVik.Styles.Alternate.BackColor
                        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            ' Column 1 stores the color as an ARGB Integer, which
                            ' fgAuswahl_OwnerDrawCell paints as a swatch.
                            fgAuswahl(e.Row, 1) = cd.Color.ToArgb
                            fgVorschau.Styles.Alternate.BackColor = cd.Color
                            thisSolteVik.Styles.Alternate.BackColor = cd.Color
                        End If
                    Case 8
                        cd.Color = thisSolteVik.Styles.Normal.BackColor
                        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            fgAuswahl(e.Row, 1) = cd.Color.ToArgb
                            fgVorschau.Styles.Normal.BackColor = cd.Color
                            thisSolteVik.Styles.Normal.BackColor = cd.Color
                        End If
                    Case 9
                        cd.Color = thisSolteVik.Styles.Frozen.BackColor
                        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            fgAuswahl(e.Row, 1) = cd.Color.ToArgb
                            fgVorschau.Styles.Frozen.BackColor = cd.Color
                            thisSolteVik.Styles.Frozen.BackColor = cd.Color
                        End If
                    Case 10
                        ' The locked-column colors exist only on thisSolteVik and the preview has
                        ' no matching style, so only the swatch and the grid are updated; row 18
                        ' works the same way.
                        cd.Color = thisSolteVik.SolteViklockedColumnBackColor
                        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            fgAuswahl(e.Row, 1) = cd.Color.ToArgb
                            thisSolteVik.SolteViklockedColumnBackColor = cd.Color
                        End If
                    Case 11
                        cd.Color = thisSolteVik.Styles.EmptyArea.BackColor
                        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            fgAuswahl(e.Row, 1) = cd.Color.ToArgb
                            fgVorschau.Styles.EmptyArea.BackColor = cd.Color
                            thisSolteVik.Styles.EmptyArea.BackColor = cd.Color
                        End If
                    Case 12
                        cd.Color = thisSolteVik.Styles.Focus.BackColor
                        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            fgAuswahl(e.Row, 1) = cd.Color.ToArgb
                            fgVorschau.Styles.Focus.BackColor = cd.Color
                            thisSolteVik.Styles.Focus.BackColor = cd.Color
                            ' Selected rows use one color for both Focus and Highlight, so both
                            ' styles are set; the preview sets only Focus. Row 19 does the same
                            ' for the fore color.
                            thisSolteVik.Styles.Highlight.BackColor = cd.Color
                        End If
                    Case 13
                        cd.Color = thisSolteVik.Styles.Fixed.BackColor
                        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            fgAuswahl(e.Row, 1) = cd.Color.ToArgb
                            fgVorschau.Styles.Fixed.BackColor = cd.Color
                            thisSolteVik.Styles.Fixed.BackColor = cd.Color
                        End If
                    Case 14
                        ' Border styles after Double in the enum, apart from Dotted, are refused
                        ' with a message and the dialog is not opened; UpdateFlexGridAuswahl shows
                        ' those rows in ButtonShadow.
                        If thisSolteVik.Styles.Normal.Border.Style > BorderStyleEnum.Double And thisSolteVik.Styles.Normal.Border.Style <> BorderStyleEnum.Dotted Then
                            MsgBox(thisSolteVik.TrtDict("Das Setzen der Farbe für 3D-Rahmen wird nicht unterstützt"))
                            Return
                        End If
                        cd.Color = thisSolteVik.Styles.Normal.Border.Color
                        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            fgAuswahl(e.Row, 1) = cd.Color.ToArgb
                            fgVorschau.Styles.Normal.Border.Color = cd.Color
                            thisSolteVik.Styles.Normal.Border.Color = cd.Color
                        End If
                    Case 15
                        If thisSolteVik.Styles.Fixed.Border.Style > BorderStyleEnum.Double And thisSolteVik.Styles.Fixed.Border.Style <> BorderStyleEnum.Dotted Then
                            MsgBox(thisSolteVik.TrtDict("Das Setzen der Farbe für 3D-Rahmen wird nicht unterstützt"))
                            Return
                        End If
                        cd.Color = thisSolteVik.Styles.Fixed.Border.Color
                        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            fgAuswahl(e.Row, 1) = cd.Color.ToArgb
                            fgVorschau.Styles.Fixed.Border.Color = cd.Color
                            thisSolteVik.Styles.Fixed.Border.Color = cd.Color
                        End If
                    Case 16
                        cd.Color = thisSolteVik.Styles.Normal.ForeColor
                        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            fgAuswahl(e.Row, 1) = cd.Color.ToArgb
                            fgVorschau.Styles.Normal.ForeColor = cd.Color
                            thisSolteVik.Styles.Normal.ForeColor = cd.Color
                        End If
                    Case 17
                        cd.Color = thisSolteVik.Styles.Frozen.ForeColor
                        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            fgAuswahl(e.Row, 1) = cd.Color.ToArgb
                            fgVorschau.Styles.Frozen.ForeColor = cd.Color
                            thisSolteVik.Styles.Frozen.ForeColor = cd.Color
                        End If
                    Case 18
                        cd.Color = thisSolteVik.SolteViklockedColumnForeColor
                        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            fgAuswahl(e.Row, 1) = cd.Color.ToArgb
                            thisSolteVik.SolteViklockedColumnForeColor = cd.Color
                        End If
                    Case 19
                        cd.Color = thisSolteVik.Styles.Focus.ForeColor
                        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            fgAuswahl(e.Row, 1) = cd.Color.ToArgb
                            fgVorschau.Styles.Focus.ForeColor = cd.Color
                            thisSolteVik.Styles.Focus.ForeColor = cd.Color
                            thisSolteVik.Styles.Highlight.ForeColor = cd.Color
                        End If
                    Case 20
                        cd.Color = thisSolteVik.Styles.Fixed.ForeColor
                        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            fgAuswahl(e.Row, 1) = cd.Color.ToArgb
                            fgVorschau.Styles.Fixed.ForeColor = cd.Color
                            thisSolteVik.Styles.Fixed.ForeColor = cd.Color
                        End If
                End Select
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Paints a color swatch in column 1 of rows 7 to 20 instead of the raw number: the cell's
    ''' Integer is turned back into a Color, e.g. -65536 gives opaque red.
    ''' </summary>
    Private Sub fgAuswahl_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles fgAuswahl.OwnerDrawCell
        If e.Col = 1 And (e.Row > 6 And e.Row < 21) Then
            ' A square with side Height − 5, inset 6 px from the left and 2 px from the top; for a
            ' 20 px row it is 15 × 15.
            Dim rec As New System.Drawing.Rectangle(e.Bounds.X + 6, e.Bounds.Y + 2, e.Bounds.Height - 5, e.Bounds.Height - 5)
            Using br As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(CInt(fgAuswahl(e.Row, e.Col)))), pn As New System.Drawing.Pen(System.Drawing.Color.Black, 2)
                e.Graphics.FillRectangle(br, rec)
                e.Graphics.DrawRectangle(pn, rec)
            End Using
            ' Handled makes the grid skip its own drawing of this cell, so no number is painted
            ' over the swatch.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets captions and tooltips from TrtDict lookups; compound captions join two looked-up words
    ''' with a space.
    ''' </summary>
    Private Sub TranslateForm()
        Me.Text = thisSolteVik.TrtDict("Einstellungen") & " " & thisSolteVik.TrtDict("für Tabelle")
        Me.GroupBoxProfiles.Text = thisSolteVik.TrtDict("Profile")
        Me.TabPageLayout.Text = thisSolteVik.TrtDict("Einstellungen") & " " & thisSolteVik.TrtDict("Layout")
        Me.TabPageEinstellungDatenFelder.Text = thisSolteVik.TrtDict("Einstellungen") & " " & thisSolteVik.TrtDict("Datenfelder")
        Me.GroupBoxVorschau.Text = thisSolteVik.TrtDict("Einstellungsvorschau")
        Me.ButtonApply.Text = thisSolteVik.TrtDict("Übernehmen")
        Me.ButtonCancel.Text = thisSolteVik.TrtDict("Abbrechen")

        ToolTip1.SetToolTip(ButtonSaveProfile, thisSolteVik.TrtDict("Speichert das aktuelle Profil"))
        ToolTip1.SetToolTip(ButtonDeleteProfile, thisSolteVik.TrtDict("Löscht das aktuelle Profil"))

    End Sub

    ''' <summary>
    ''' Builds a fixed tree of rows whose indexes the other handlers rely on: 1 Schrift heading, 2
    ''' font, 3 Linien heading, 4 and 5 line styles, 6 Farbe heading, 7 to 20 colors. Adding or
    ''' reordering rows means updating CellButtonClick, OwnerDrawCell, UpdateFlexGridAuswahl and
    ''' both DropdownSelection handlers.
    ''' </summary>
    Private Sub SetupFlexGridAuswahl()
        ' The border-style map must be ready before UpdateFlexGridAuswahl looks up the labels for
        ' rows 4 and 5.
        frmFlexDropdownLinien.InitializeBorderStyleDataMap()

        'Überschriften
        fgAuswahl(0, 0) = thisSolteVik.TrtDict("Einstellung")
        fgAuswahl(0, 1) = thisSolteVik.TrtDict("Wert")

        'Baumstruktur in der ersten Spalte
        fgAuswahl.Tree.Column = 0 'First visible column
        fgAuswahl.Tree.Style = TreeStyleFlags.SimpleLeaf

        'MultiButton in zweiter Spalte (nicht fixiert) verfügbar machen
        fgAuswahl.Cols(1).ComboList = "..." 'Button anzeigen

        'Custom Draw
        fgAuswahl.DrawMode = DrawModeEnum.OwnerDraw 'Die Colorswatches

        'Die Überschriftsnodes (fix)
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Schrift"))
        ' Heading rows are read-only and tinted beige; the following setting rows sit one level
        ' below them.
        fgAuswahl.Rows(1).AllowEditing = False
        fgAuswahl.Rows(1).StyleNew.BackColor = Color.Beige
        fgAuswahl.Rows(1).IsNode = True
        fgAuswahl.Rows(1).Node.Level = 0
        'Einstellungen für Schrift
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Alle Schrifteinstellungen"))
        fgAuswahl.Rows(2).IsNode = False
        fgAuswahl.Rows(2).Node.Level = 1
        fgAuswahl(2, 1) = thisSolteVik.Styles.Normal.Font.Name

        'Die Überschriftsnodes (fix)
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Linien"))
        fgAuswahl.Rows(3).AllowEditing = False
        fgAuswahl.Rows(3).StyleNew.BackColor = Color.Beige
        fgAuswahl.Rows(3).IsNode = True
        fgAuswahl.Rows(3).Node.Level = 0
        'Einstellungen für Linien
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Linienart") & " " & thisSolteVik.TrtDict("Datenblatt"))
        fgAuswahl.Rows(4).IsNode = False
        fgAuswahl.Rows(4).Node.Level = 1
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Linienart") & " " & thisSolteVik.TrtDict("Titelzeile"))
        fgAuswahl.Rows(5).IsNode = False
        fgAuswahl.Rows(5).Node.Level = 1

        'Die Überschriftsnodes (fix)
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Farbe"))
        fgAuswahl.Rows(6).AllowEditing = False
        fgAuswahl.Rows(6).StyleNew.BackColor = Color.Beige
        fgAuswahl.Rows(6).IsNode = True
        fgAuswahl.Rows(6).Node.Level = 0

        'Einstellungen für Farben
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Hintergrund") & " " & thisSolteVik.TrtDict("alternierte Datenzeilen"))
        fgAuswahl.Rows(7).IsNode = False
        fgAuswahl.Rows(7).Node.Level = 1
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Hintergrund") & " " & thisSolteVik.TrtDict("Datenblatt"))
        fgAuswahl.Rows(8).IsNode = False
        fgAuswahl.Rows(8).Node.Level = 1
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Hintergrund") & " " & thisSolteVik.TrtDict("fixierte Spalten"))
        fgAuswahl.Rows(9).IsNode = False
        fgAuswahl.Rows(9).Node.Level = 1
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Hintergrund") & " " & thisSolteVik.TrtDict("gesperrte Datenzeilen"))
        fgAuswahl.Rows(10).IsNode = False
        fgAuswahl.Rows(10).Node.Level = 1
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Hintergrund") & " " & thisSolteVik.TrtDict("ohne Arbeitsblatt"))
        fgAuswahl.Rows(11).IsNode = False
        fgAuswahl.Rows(11).Node.Level = 1
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Hintergrund") & " " & thisSolteVik.TrtDict("selektierte Datenzeilen"))
        fgAuswahl.Rows(12).IsNode = False
        fgAuswahl.Rows(12).Node.Level = 1
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Hintergrund") & " " & thisSolteVik.TrtDict("Titelzeile"))
        fgAuswahl.Rows(13).IsNode = False
        fgAuswahl.Rows(13).Node.Level = 1
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Linienfarbe") & " " & thisSolteVik.TrtDict("Datenblatt"))
        fgAuswahl.Rows(14).IsNode = False
        fgAuswahl.Rows(14).Node.Level = 1
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Linienfarbe") & " " & thisSolteVik.TrtDict("Titelzeile"))
        fgAuswahl.Rows(15).IsNode = False
        fgAuswahl.Rows(15).Node.Level = 1
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Vordergrund") & " " & thisSolteVik.TrtDict("Datenblatt"))
        fgAuswahl.Rows(16).IsNode = False
        fgAuswahl.Rows(16).Node.Level = 1
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Vordergrund") & " " & thisSolteVik.TrtDict("fixierte Spalten"))
        fgAuswahl.Rows(17).IsNode = False
        fgAuswahl.Rows(17).Node.Level = 1
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Vordergrund") & " " & thisSolteVik.TrtDict("gesperrte Datenzeilen"))
        fgAuswahl.Rows(18).IsNode = False
        fgAuswahl.Rows(18).Node.Level = 1
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Vordergrund") & " " & thisSolteVik.TrtDict("selektierte Datenzeilen"))
        fgAuswahl.Rows(19).IsNode = False
        fgAuswahl.Rows(19).Node.Level = 1
        fgAuswahl.AddItem(thisSolteVik.TrtDict("Vordergrund") & " " & thisSolteVik.TrtDict("Titelzeile"))
        fgAuswahl.Rows(20).IsNode = False
        fgAuswahl.Rows(20).Node.Level = 1

        ' Fills the value column only after all rows exist.
        UpdateFlexGridAuswahl()

        ' Each helper is bound to one cell: row 4 or 5, column 1.
        DropDownLinien_Datenblatt = New frmFlexDropdownLinien(fgAuswahl, 4, 1)
        DropDownLinien_Titelzeile = New frmFlexDropdownLinien(fgAuswahl, 5, 1)
    End Sub

    ''' <summary>
    ''' Copies the current style values into column 1. It is called at setup and after each profile
    ''' switch, with IsSettingsReload set so these writes are not taken for user edits.
    ''' </summary>
    Private Sub UpdateFlexGridAuswahl()
        IsSettingsReload = True

        fgAuswahl(2, 1) = thisSolteVik.Styles.Normal.Font.Name

        fgAuswahl(4, 1) = frmFlexDropdownLinien.BorderStyleDataMap(thisSolteVik.Styles.Normal.Border.Style)
        fgAuswahl(5, 1) = frmFlexDropdownLinien.BorderStyleDataMap(thisSolteVik.Styles.Fixed.Border.Style)

        fgAuswahl(7, 1) = thisSolteVik.Styles.Alternate.BackColor.ToArgb
        fgAuswahl(8, 1) = thisSolteVik.Styles.Normal.BackColor.ToArgb
        fgAuswahl(9, 1) = thisSolteVik.Styles.Frozen.BackColor.ToArgb
        fgAuswahl(10, 1) = thisSolteVik.SolteViklockedColumnBackColor.ToArgb
        fgAuswahl(11, 1) = thisSolteVik.Styles.EmptyArea.BackColor.ToArgb
        fgAuswahl(12, 1) = thisSolteVik.Styles.Focus.BackColor.ToArgb
        fgAuswahl(13, 1) = thisSolteVik.Styles.Fixed.BackColor.ToArgb

        ' For 3D border styles the swatch shows ButtonShadow instead of the stored border color,
        ' matching the refusal in CellButtonClick.
        If thisSolteVik.Styles.Normal.Border.Style > BorderStyleEnum.Double And thisSolteVik.Styles.Normal.Border.Style <> BorderStyleEnum.Dotted Then
            fgAuswahl(14, 1) = SystemColors.ButtonShadow.ToArgb
        Else
            fgAuswahl(14, 1) = thisSolteVik.Styles.Normal.Border.Color.ToArgb
        End If
        If thisSolteVik.Styles.Fixed.Border.Style > BorderStyleEnum.Double And thisSolteVik.Styles.Fixed.Border.Style <> BorderStyleEnum.Dotted Then
            fgAuswahl(15, 1) = SystemColors.ButtonShadow.ToArgb
        Else
            fgAuswahl(15, 1) = thisSolteVik.Styles.Fixed.Border.Color.ToArgb
        End If

        fgAuswahl(16, 1) = thisSolteVik.Styles.Normal.ForeColor.ToArgb
        fgAuswahl(17, 1) = thisSolteVik.Styles.Frozen.ForeColor.ToArgb
        fgAuswahl(18, 1) = thisSolteVik.SolteViklockedColumnForeColor.ToArgb
        fgAuswahl(19, 1) = thisSolteVik.Styles.Focus.ForeColor.ToArgb
        fgAuswahl(20, 1) = thisSolteVik.Styles.Fixed.ForeColor.ToArgb

        IsSettingsReload = False
    End Sub

    ''' <summary>
    ''' Fills a three-row sample with text, date, number and Boolean columns and freezes the first
    ''' column. It then copies thisSolteVik's styles with the font size forced to 8.25.
    ''' </summary>
    Private Sub FillFlexGridVorschau()
        'Überschriften
        fgVorschau(0, 1) = thisSolteVik.TrtDict("Fixiert")
        fgVorschau(0, 2) = thisSolteVik.TrtDict("Spalte") & " " & 1
        fgVorschau(0, 3) = thisSolteVik.TrtDict("Spalte") & " " & 2
        fgVorschau(0, 4) = thisSolteVik.TrtDict("Spalte") & " " & 3
        fgVorschau(0, 5) = thisSolteVik.TrtDict("Spalte") & " " & 4

        fgVorschau(1, 1) = thisSolteVik.TrtDict("Nr.") & " " & 1
        fgVorschau(1, 2) = thisSolteVik.TrtDict("Beispieltext") & " " & 1
        fgVorschau(1, 3) = #3/1/1992#
        fgVorschau(1, 4) = 125.3
        fgVorschau(1, 5) = True

        fgVorschau(2, 1) = thisSolteVik.TrtDict("Nr.") & " " & 2
        fgVorschau(2, 2) = thisSolteVik.TrtDict("Beispieltext") & " " & 2
        fgVorschau(2, 3) = #6/20/2005#
        fgVorschau(2, 4) = 7
        fgVorschau(2, 5) = False

        fgVorschau(3, 1) = thisSolteVik.TrtDict("Nr.") & " " & 3
        fgVorschau(3, 2) = thisSolteVik.TrtDict("Beispieltext") & " " & 3
        fgVorschau(3, 3) = #11/15/2019#
        fgVorschau(3, 4) = 3322.78
        fgVorschau(3, 5) = True

        ' One frozen column, so the Frozen colors show in the preview.
        fgVorschau.Cols.Frozen = 1

        'Für die Vorschau wird die Schriftgröße im Style-String auf die Standardschriftgröße 8.25 gesetzt.
        'Wenn die Grösse direkt gesetzt wird, wird die pt-Angabe ignoriert - deshalb wird die Grössenangabe im String ersetzt.
        Dim strStyleString As String = thisSolteVik.Styles.BuildString(True)
        ' For a string such as "Font:Arial, 12pt;…", the comma is at 10, so iStartIndex is 11 and
        ' "pt" is at 14; Remove drops " 12" and Insert yields "Font:Arial, 8.25pt;…". This needs
        ' the first comma to come before the first "pt".
        Dim iStartIndex As Integer = strStyleString.IndexOf(",") + 1  'Position nach dem ersten Komma (Beginn der Grössenangabe)
        Dim iEndIndex As Integer = strStyleString.IndexOf("pt") 'Position an der pt steht
        strStyleString = strStyleString.Remove(iStartIndex, iEndIndex - iStartIndex) 'aktuelle Grösse entfernen
        strStyleString = strStyleString.Insert(iStartIndex, " 8.25") 'Zeichenkette zur Grössenangabe einfügen
        fgVorschau.Styles.ParseString(strStyleString) 'hier erfolgt das endgültige Setzen der Vorschau-Styles
    End Sub

    ''' <summary>
    ''' Applies the line style chosen for the data area. Row 14's swatch switches to ButtonShadow
    ''' for a 3D style and back to black when leaving one. The ElseIf reads the stored style before
    ''' the last line overwrites it, so the step order matters.
    ''' </summary>
    Private Sub DropdownSelection_LinienartDatenblatt(ByVal borderStyle As BorderStyleEnum) Handles DropDownLinien_Datenblatt.DropDownSelection
        'Farbeinstellung "Datenblatt" anpassen, wenn zwischen 3D-Rahmen und anderen Linienarten gewechselt wird
        If borderStyle > BorderStyleEnum.Double And borderStyle <> BorderStyleEnum.Dotted Then
            fgAuswahl(14, 1) = SystemColors.ButtonShadow.ToArgb
        ElseIf thisSolteVik.Styles.Normal.Border.Style > BorderStyleEnum.Double And thisSolteVik.Styles.Normal.Border.Style <> BorderStyleEnum.Dotted Then
            fgAuswahl(14, 1) = Color.Black.ToArgb 'User hat zuerst Farbe ausgewählt, dann 3D-Rahmen, dann wieder gerahmt
        End If
        ' Row 4 shows the style's label from the shared map.
        fgAuswahl(4, 1) = frmFlexDropdownLinien.BorderStyleDataMap(borderStyle)
        fgVorschau.Styles.Normal.Border.Style = borderStyle
        thisSolteVik.Styles.Normal.Border.Style = borderStyle
    End Sub

    ''' <summary>
    ''' Same as the data-area handler, for the title row: swatch row 15, label row 5 and the Fixed
    ''' style.
    ''' </summary>
    Private Sub DropdownSelection_LinienartTitelzeile(ByVal borderStyle As BorderStyleEnum) Handles DropDownLinien_Titelzeile.DropDownSelection
        'Farbeinstellung "Titelzeile" anpassen, wenn zwischen 3D-Rahmen und anderen Linienarten gewechselt wird
        If borderStyle > BorderStyleEnum.Double And borderStyle <> BorderStyleEnum.Dotted Then
            fgAuswahl(15, 1) = SystemColors.ButtonShadow.ToArgb
        ElseIf thisSolteVik.Styles.Fixed.Border.Style > BorderStyleEnum.Double And thisSolteVik.Styles.Fixed.Border.Style <> BorderStyleEnum.Dotted Then
            fgAuswahl(15, 1) = Color.Black.ToArgb 'User hat zuerst Farbe ausgewählt, dann 3D-Rahmen, dann wieder gerahmt
        End If
        fgAuswahl(5, 1) = frmFlexDropdownLinien.BorderStyleDataMap(borderStyle)
        fgVorschau.Styles.Fixed.Border.Style = borderStyle
        thisSolteVik.Styles.Fixed.Border.Style = borderStyle
    End Sub

    ''' <summary>
    ''' Without DB profiles the box shows only the current profile and stays disabled. With DB
    ''' profiles it lists the names from SolteVikGetAvailableProfileNames, treating index 0 as the
    ''' default profile and index 1 as the custom one when its text equals the "Benutzerdefiniert"
    ''' label.
    ''' </summary>
    Private Sub FillProfilesComboBox()
        If Not thisSolteVik.bIsDbProfile Then
            If thisSolteVik.currentProfile.Name = "$DEFAULT" Then
                CBprofile.Items.Add(thisSolteVik.TrtDict("Standardprofil"))
            Else
                CBprofile.Items.Add(thisSolteVik.currentProfile.Name)
            End If

            CBprofile.Enabled = False
        Else
            Dim astrAvailableProfiles As String() = thisSolteVik.SolteVikGetAvailableProfileNames(thisSolteVik.SolteVikname, thisSolteVik.SolteVikuserName)
            ' When no names come back, the method exits with nothing selected.
            If Not astrAvailableProfiles Is Nothing Then
                If astrAvailableProfiles.Length > 1 AndAlso astrAvailableProfiles(1) = thisSolteVik.TrtDict("Benutzerdefiniert") Then
                    IsCustomProfileAvailable = True
                End If
                CBprofile.Items.AddRange(astrAvailableProfiles)
            Else
                Exit Sub
            End If
        End If

        'In der Auswahlbox den Namen des aktuellen Profils setzen
        If thisSolteVik.currentProfile.Name = "$DEFAULT" Then
            CBprofile.SelectedIndex = 0
            ButtonSaveProfile.Enabled = False
            ButtonDeleteProfile.Enabled = False
        Else
            ' Custom profile keys end in "§CUSTOM]" and are shown as the entry at index 1.
            If thisSolteVik.currentProfile.Name.EndsWith("§CUSTOM]") Then
                CBprofile.SelectedIndex = 1

            Else
                CBprofile.SelectedItem = thisSolteVik.currentProfile.Name 'andernfalls, den Namen übernehmen
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads and applies the profile chosen in CBprofile. Selection changes made by code are
    ''' neutralised: bDoNotChange covers restoring the old index, bIsInit the first event from
    ''' FillProfilesComboBox, and an index equal to lastSelectedIndex (preset before such changes)
    ''' does nothing.
    ''' </summary>
    Private Sub CBprofile_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBprofile.SelectedIndexChanged
        ' Static locals keep their value between calls for this form instance.
        Static bDoNotChange As Boolean = False 'Flag, um das Event bei manueller Änderung durch dieses Programm zu unterdrücken.
        Dim strSelectedProfileName As String
        Dim NewProfile As clsSolteVikSerializationClasses.clsFLEXPROFILE

        If Not bDoNotChange Then
            Static bIsInit As Boolean = True 'Flag, um den Code beim ersten Aufruf durch Windows zu unterdrücken
            'Beim ersten Aufruf nur den Index merken
            If bIsInit Then
                lastSelectedIndex = CBprofile.SelectedIndex
                bIsInit = False
                Exit Sub
            End If

            If CBprofile.SelectedIndex <> lastSelectedIndex Then
                ' Moving onto the just-inserted, unsaved custom entry does not load anything.
                If CBprofile.SelectedItem.ToString = thisSolteVik.TrtDict("Benutzerdefiniert") And bNewCustomProfilePrepared Then Exit Sub

                'User aufmerksam machen, wenn nach dem Laden eines Profils Einstellungen verändert wurden
                If SettingsChanged Then
                    ' Yes saves the edited settings under the current profile's name before
                    ' switching. No discards them and drops an unsaved custom entry. Cancel
                    ' restores the previous selection with events suppressed and stops.
                    Select Case MsgBox(thisSolteVik.TrtDict("Aktuelles Profil geändert! - Möchten Sie speichern?"), MsgBoxStyle.YesNoCancel)
                        Case MsgBoxResult.Yes
                            thisSolteVik.SavePROFILE(thisSolteVik.CreatePROFILE(thisSolteVik.currentProfile.Name))
                            SettingsChanged = False
                            If bNewCustomProfilePrepared Then
                                bNewCustomProfilePrepared = False
                                IsCustomProfileAvailable = True
                            End If
                        Case MsgBoxResult.No
                            SettingsChanged = False
                            If bNewCustomProfilePrepared Then
                                CBprofile.Items.RemoveAt(1) 'Benutzerdefiniert löschen
                                bNewCustomProfilePrepared = False
                            End If
                        Case MsgBoxResult.Cancel
                            bDoNotChange = True
                            CBprofile.SelectedIndex = lastSelectedIndex
                            bDoNotChange = False
                            Exit Sub
                    End Select
                End If
                'Neues Profil laden
                lastSelectedIndex = CBprofile.SelectedIndex

                'Profilnamen im ProfileCombobox zunächst extrahieren
                If CBprofile.SelectedIndex = 0 Then
                    strSelectedProfileName = "$DEFAULT"
                ElseIf CBprofile.SelectedIndex = 1 And IsCustomProfileAvailable Then
                    strSelectedProfileName = "[" & thisSolteVik.SolteVikuserName & "§CUSTOM]"
                Else
                    strSelectedProfileName = CStr(CBprofile.SelectedItem)
                End If

                'dann Profil laden
                NewProfile = thisSolteVik.LoadPROFILE(strSelectedProfileName)
                ' A profile missing from storage raises ProfileNotFound and leaves the current
                ' settings applied, while lastSelectedIndex already points at the new entry.
                If NewProfile Is Nothing Then
                    'ausgewähltes Profil existiert nicht mehr
                    thisSolteVik.RaiseSolteVikException(SolteVik.SolteVikExceptionEnum.ProfileNotFound)
                    Exit Sub
                End If

                'Profil anwenden
                thisSolteVik.ApplyPROFILE(NewProfile)
                ProfileSwitched = True
                latestSelectedProfileName = NewProfile.Name

                'GUI-Elemente aktualisieren
                UpdateFlexGridAuswahl()
                UpdateFlexGridDatenfelder()
                fgVorschau.Styles.ParseString(thisSolteVik.Styles.BuildString(True))
                ' Cleared only after the refresh, since the cell writes above may pass through
                ' CellChanged, which sets the flag.
                SettingsChanged = False

                'Profile speichern- und löschen-Buttons je nach Profil in- oder aktivieren
                If NewProfile.Name = "$DEFAULT" Then
                    ButtonSaveProfile.Enabled = False
                    ButtonDeleteProfile.Enabled = False
                Else
                    ButtonSaveProfile.Enabled = True
                    ButtonDeleteProfile.Enabled = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Marks the form as visible; from now on cell changes count as user edits.
    ''' </summary>
    Private Sub frmConfigDlg_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        frmShown = True
    End Sub

    ''' <summary>
    ''' Marks settings as changed. On the first edit of the default DB profile it also inserts an
    ''' unsaved custom entry at index 1 and selects it.
    ''' </summary>
    Private Sub fgAuswahl_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles fgAuswahl.CellChanged
        'Aktuelles Profil als Custom-Profil ergänzen, wenn es noch kein Custom-Profil gibt, und der User jetzt ein Profil ändert.
        If Not frmShown Then Exit Sub
        SettingsChanged = True
        ' Skipped during grid reloads, when a custom profile already exists, or when the custom
        ' label is already listed.
        If thisSolteVik.bIsDbProfile AndAlso (thisSolteVik.currentProfile.Name = "$DEFAULT" _
        And Not IsSettingsReload) _
        AndAlso Not IsCustomProfileAvailable _
        AndAlso Not CBprofile.Items.Contains(thisSolteVik.TrtDict("Benutzerdefiniert")) Then
            bNewCustomProfilePrepared = True
            CBprofile.Items.Insert(1, thisSolteVik.TrtDict("Benutzerdefiniert"))
            ButtonSaveProfile.Enabled = True
            ButtonDeleteProfile.Enabled = True
            ' Presetting lastSelectedIndex makes the following selection change a no-op in
            ' SelectedIndexChanged, so the edited settings stay applied instead of being reloaded.
            lastSelectedIndex = 1
            CBprofile.SelectedIndex = 1
        End If
    End Sub

    ''' <summary>
    ''' Enter creates a new profile from the typed name and the current settings. A name is rejected
    ''' when it is empty, equals an error text, equals the default or custom label ignoring case,
    ''' contains "§", or is already stored; a rejection shows a red error text in the box.
    ''' </summary>
    Private Sub CBprofile_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CBprofile.KeyDown
        If e.KeyCode = Keys.Enter Then
            'Neues Profil im Profilecombobox anlegen
            If CBprofile.Text <> thisSolteVik.TrtDict("Ungültige Bezeichnung") And CBprofile.Text <> thisSolteVik.TrtDict("Profil bereits vorhanden!") And CBprofile.Text <> "" Then
                If CBprofile.Text.ToUpper <> thisSolteVik.TrtDict("Standardprofil").ToUpper And CBprofile.Text.ToUpper <> thisSolteVik.TrtDict("Benutzerdefiniert").ToUpper Then
                    ' Custom keys contain "§", so banning it keeps typed names from colliding with
                    ' "[user§CUSTOM]".
                    If CBprofile.Text.ToUpper.Contains("§") Then
                        CBprofile.ForeColor = Color.Red
                        CBprofile.Text = thisSolteVik.TrtDict("Ungültige Bezeichnung")
                        bProfileNameIsInvalid = True
                        Exit Sub
                    End If
                    If thisSolteVik.PROFILEexist(CBprofile.Text) Then
                        CBprofile.ForeColor = Color.Red
                        CBprofile.Text = thisSolteVik.TrtDict("Profil bereits vorhanden!")
                        bProfileNameIsInvalid = True
                        Exit Sub
                    End If
                    Dim NewProfile As clsSolteVikSerializationClasses.clsFLEXPROFILE = thisSolteVik.CreatePROFILE(CBprofile.Text)
                    ' The new profile is saved at once; Apply is not needed for it to exist.
                    thisSolteVik.SavePROFILE(NewProfile)
                    latestSelectedProfileName = NewProfile.Name 'wird immer das aktuelle aktive Profil in FlexDlg repräsentieren
                    bProfileNameIsInvalid = False
                    CBprofile.Items.Add(CBprofile.Text)
                    ' Selecting the new item raises SelectedIndexChanged, which, after any save
                    ' prompt for earlier edits, loads it back and sets ProfileSwitched when the
                    ' index changes.
                    CBprofile.SelectedItem = CBprofile.Text
                    CBprofile.SelectAll()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opening the list clears a shown error text; the flag keeps TextChanged from reacting to that
    ''' assignment.
    ''' </summary>
    Private Sub CBprofile_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBprofile.DropDown
        If bProfileNameIsInvalid = True Then
            bProfileNameIsInvalid = False
            CBprofile.ForeColor = Color.Black
            bCBprofile_TextChanged_noAction = True
            CBprofile.Text = ""
            bCBprofile_TextChanged_noAction = False
        End If
    End Sub

    ''' <summary>
    ''' After an error message, only the first character of the current text is kept and the caret
    ''' moves after it. An empty text stays empty.
    ''' </summary>
    Private Sub CBprofile_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBprofile.TextChanged
        ' Returns at once for text set by this code, since the assignment below raises this event
        ' again.
        If bCBprofile_TextChanged_noAction Then Exit Sub
        If bProfileNameIsInvalid Then
            CBprofile.ForeColor = Color.Black
            bCBprofile_TextChanged_noAction = True
            CBprofile.Text = CBprofile.Text.Substring(0, Math.Min(1, CBprofile.Text.Length))
            bCBprofile_TextChanged_noAction = False
            CBprofile.Select(1, 1)
            bProfileNameIsInvalid = False
        End If
    End Sub

    ''' <summary>
    ''' For the default, the custom or an existing profile, overwrites it with the current settings
    ''' and turns an unsaved custom entry into an available one. Any other text is handled as a new
    ''' profile through the Enter path.
    ''' </summary>
    Private Sub ButtonSaveProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSaveProfile.Click
        'Standard- und Benutzerdefiniertes Profil abspeichern oder überschreiben
        If CBprofile.Text = thisSolteVik.TrtDict("Standardprofil") Or CBprofile.Text = thisSolteVik.TrtDict("Benutzerdefiniert") Or thisSolteVik.PROFILEexist(CBprofile.Text) Then
            thisSolteVik.UpdateCurrentProfile()
            SettingsChanged = False
            If bNewCustomProfilePrepared = True Then
                bNewCustomProfilePrepared = False
                IsCustomProfileAvailable = True
            End If
        Else
            'neues Profil speichern
            CBprofile_KeyDown(Nothing, New System.Windows.Forms.KeyEventArgs(Keys.Enter))
            ProfileSwitched = True
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected profile after confirmation, then selects the custom entry if one
    ''' remains, otherwise the default.
    ''' </summary>
    Private Sub ButtonDeleteProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDeleteProfile.Click
        If Not CBprofile.SelectedItem Is Nothing Then
            If MsgBox(thisSolteVik.TrtDict("Möchten Sie folgendes Profil wirklich löschen?") & "  -  " & CBprofile.SelectedItem.ToString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim ProfileToDeleteName As String
                ' Index 1 stands for the custom key only while a custom profile exists; the flag
                ' is cleared here so the following selection falls back to index 0.
                If CBprofile.SelectedIndex = 1 And IsCustomProfileAvailable Then
                    ProfileToDeleteName = "[" & thisSolteVik.SolteVikuserName & "§CUSTOM]"
                    IsCustomProfileAvailable = False
                Else
                    ProfileToDeleteName = CStr(CBprofile.SelectedItem)
                End If
                thisSolteVik.DeletePROFILE(ProfileToDeleteName)
                CBprofile.Items.Remove(CBprofile.SelectedItem)
                ' Cleared before the new selection so SelectedIndexChanged loads the replacement
                ' profile without a save prompt.
                SettingsChanged = False

                ' Changing the selection here loads that profile through SelectedIndexChanged.
                If IsCustomProfileAvailable Then
                    CBprofile.SelectedIndex = 1
                Else
                    CBprofile.SelectedIndex = 0
                End If

                'Wurde das Profil vor Aufruf der Einstellungen gelöscht, wird beim Abbrechen auf das nun ausgewählte Profil zurückgesetzt
                If previousProfileName = ProfileToDeleteName Then
                    If CBprofile.SelectedIndex = 1 Then
                        previousProfileName = "[" & thisSolteVik.SolteVikuserName & "§CUSTOM]"
                    Else
                        previousProfileName = "$DEFAULT"
                    End If
                End If
            End If
        End If
    End Sub

End Class
