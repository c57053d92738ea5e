' Manages the project tab of the start form and adds comparison projects to the current cost
' estimate view. A resize handler lays out the project tree, the filter combo box and its buttons,
' with a different layout when a structure ID is set. Filter texts entered with Enter, or picked
' from the list, are normalised, appended to a filter history stored under Projektfilter/ALLGEMEIN
' with Chr(158) as separator, and used to rebuild the tree. The handlers detach
' cmbProFilter_SelectedIndexChanged while they change the selection, so that changing it does not
' re-enter the rebuild. Comparison projects are encoded as keys joined by ";" in
' VGLSchaetzSpalten, then shown and saved.
Imports BPAddOnsNet
Imports bp_Global_NET_Funktionen.ModBpGlobalFunctions
Imports bp_Global_NET_Funktionen.ModBpIniNET
Imports BP3Config
Imports Qualevia.Allgemein.BPNET_MDIEinlesen
Imports BPStrukturIdReturn.ModStrukturbaum
Imports bp_Vorgaenge_NET.ModBpVorgaenge
Imports BP3CallLog2
Imports BPStrukturdaten
Imports BP3Config.ModBpConfig
Imports System.Data.SqlClient
Imports BpErrMsg
Imports AVANET
Imports BPLocalize
Imports AVA07Utilities.CItemInfo

Partial Public Class frmStart
  Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "PrivateMembers"
#End Region

#Region "Controls"
#End Region

#Region "WithEvents"
#Region "ProjektTab"
  ''' <summary>
  ''' Two layouts. With a structure ID the tree is undocked and stacked by hand: label row, tree,
  ''' then the combo row. With no structure ID the tree is docked to the top and only the combo row
  ''' sits below it.
  ''' </summary>
  Private Sub TabPageProjekte_Resize(sender As Object, e As EventArgs) Handles TabPageProjekte.Resize
    Try

      If _HutStrukturID > 0 Then
        If tvProjekte.Dock <> DockStyle.None Then
          tvProjekte.Dock = DockStyle.None
        End If
        lblHutStrukturBez.Visible = True
        ' Both buttons are placed at the same spot beside the label, so bComeFromHut decides which
        ' of the two is visible.
        If bComeFromHut Then
          btnCallProjektverwaltung.Visible = True
          btnDelStrukturfilter.Visible = False
        Else
          btnCallProjektverwaltung.Visible = False
          btnDelStrukturfilter.Visible = True
        End If
        lblHutStrukturBez.Top = 3
        lblHutStrukturBez.Left = 3
        lblHutStrukturBez.Height = cmbProFilter.Height
        btnProFilter.Size = New Size(cmbProFilter.Height, cmbProFilter.Height)
        tvProjekte.Top = lblHutStrukturBez.Top + lblHutStrukturBez.Height + 5
        tvProjekte.Left = lblHutStrukturBez.Left
        tvProjekte.Width = TabPageProjekte.ClientSize.Width - 6
        ' The 16 covers the top margin of 3, the two 5-pixel gaps and the bottom margin. Example:
        ' client height 400, combo and label 21 each gives a tree height of 342 at Top 29, so the
        ' combo sits at Top 376 and ends at 397.
        tvProjekte.Height = TabPageProjekte.ClientSize.Height - lblHutStrukturBez.Height - cmbProFilter.Height - 16
        cmbProFilter.Top = tvProjekte.Top + tvProjekte.Height + 5
        cmbProFilter.Left = tvProjekte.Left
        cmbProFilter.Width = tvProjekte.Width - (btnProFilter.Width + 5)
        btnProFilter.Top = cmbProFilter.Top
        btnProFilter.Left = cmbProFilter.Width + 5
        btnCallProjektverwaltung.Top = lblHutStrukturBez.Top
        btnCallProjektverwaltung.Left = btnProFilter.Left
        btnDelStrukturfilter.Top = lblHutStrukturBez.Top
        btnDelStrukturfilter.Left = btnProFilter.Left

        btnCallProjektverwaltung.Size = btnProFilter.Size
        btnDelStrukturfilter.Size = btnProFilter.Size
        lblHutStrukturBez.Width = cmbProFilter.Width
      Else
        ' Without a structure ID the tree fills the page above a single combo row. The 10 covers
        ' the top margin of 3 plus the 5-pixel gap.
        tvProjekte.Top = 3
        If tvProjekte.Dock <> DockStyle.Top Then
          tvProjekte.Dock = DockStyle.Top
        End If
        lblHutStrukturBez.Visible = False
        btnCallProjektverwaltung.Visible = False
        btnDelStrukturfilter.Visible = False
        btnProFilter.Size = New Size(cmbProFilter.Height, cmbProFilter.Height)
        tvProjekte.Height = TabPageProjekte.ClientSize.Height - cmbProFilter.Height - 10
        cmbProFilter.Top = tvProjekte.Top + tvProjekte.Height + 5
        cmbProFilter.Width = tvProjekte.Width - (btnProFilter.Width + 5)
        btnProFilter.Top = cmbProFilter.Top
        btnProFilter.Left = cmbProFilter.Width + 5

      End If
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Index 0 is always the "no filter" entry, followed by the stored history entries with blank
  ''' ones skipped. A yellow image and background mark an active filter, and white marks no filter.
  ''' </summary>
  Private Sub fill_cmbProFilter(parPositionToStr As String, parNoSelectIndexChanged As Boolean)
    Dim locProjektfilter() As String
    cmbProFilter.Items.Clear()
    cmbProFilter.Items.Add("--- " & Trt("Kein Projektfilter") & " ---")
    locProjektfilter = Bechwin_Eintrag("Projektfilter", "ALLGEMEIN", "").Split(Chr(158))


    For Each locVal As String In locProjektfilter
      If locVal.Trim() <> "" Then
        cmbProFilter.Items.Add(locVal.Trim())
      End If
    Next
    btnProFilter.ImageKey = "btnprofilter_weiss"
    ' Setting SelectedIndex would otherwise raise the selection handler, which calls the Enter
    ' handling and rebuilds the tree. The handler is detached only when the caller asks for it.
    If parNoSelectIndexChanged Then RemoveHandler cmbProFilter.SelectedIndexChanged, AddressOf cmbProFilter_SelectedIndexChanged
    cmbProFilter.SelectedIndex = 0
    If parNoSelectIndexChanged Then AddHandler cmbProFilter.SelectedIndexChanged, AddressOf cmbProFilter_SelectedIndexChanged
    cmbProFilter.BackColor = Color.White
    If parPositionToStr <> "" Then
      For i As Integer = 0 To cmbProFilter.Items.Count - 1
        ' The match is an exact string compare against each item, including the "no filter" entry.
        If cmbProFilter.Items(i).ToString() = parPositionToStr Then
          cmbProFilter.SelectedIndex = i
          btnProFilter.ImageKey = "btnprofilter_gelb"
          cmbProFilter.BackColor = Color.FromArgb(255, 255, 168)
          Exit For
        End If
      Next
      ' A text that is not yet in the list is added to the combo only. Writing it to the stored
      ' history happens in cmbProFilter_KeyUp.
      If parPositionToStr.StartsWith("---") = False And cmbProFilter.SelectedIndex = 0 Then
        'Zustand existiert nicht alb Projektfulter => neu anlegen
        cmbProFilter.Items.Add(parPositionToStr)
        cmbProFilter.SelectedIndex = cmbProFilter.Items.Count - 1
        btnProFilter.ImageKey = "btnprofilter_gelb"
        cmbProFilter.BackColor = Color.FromArgb(255, 255, 168)
      End If
      ' Still at index 0 here means the text began with "---" and matched no other entry, so the
      ' filter is shown as inactive.
      If cmbProFilter.SelectedIndex = 0 Then
        ' Filter aktiv, aber keiner gefunden
        btnProFilter.ImageKey = "btnprofilter_weiss"
        cmbProFilter.BackColor = Color.White
      End If
    End If
    ' A nonzero NurAktivStatus entry forces the active highlight, even when no text filter is
    ' selected.
    If Bechwin_Eintrag("Projektfilter", "NurAktivStatus", 0) <> "0" Then
      btnProFilter.ImageKey = "btnprofilter_gelb"
      cmbProFilter.BackColor = Color.FromArgb(255, 255, 168)
    End If

  End Sub


  ''' <summary>
  ''' On Enter the text is normalised: "*", "**" or anything starting with "---" means no filter,
  ''' and one trailing "*" is dropped ("Bau*" becomes "Bau", "Bau**" becomes "Bau*"). New texts are
  ''' added to the history, the combo and tree are rebuilt, and a project node is reselected.
  ''' </summary>
  Private Sub cmbProFilter_KeyUp(sender As Object, e As KeyEventArgs) Handles cmbProFilter.KeyUp
    If e.KeyCode = Keys.Enter Then
      RemoveHandler cmbProFilter.SelectedIndexChanged, AddressOf cmbProFilter_SelectedIndexChanged
      ' Key of the current project's node, used to reselect it after the tree is rebuilt.
      Dim locPositionTo As String = "P" & KoProjektAktuell.ID
      Dim locFilterText As String = cmbProFilter.Text.Trim()
      If locFilterText = "*" Or locFilterText = "**" Or locFilterText.Trim().StartsWith("---") Then
        locFilterText = ""
      End If
      If locFilterText <> "" Then
        If locFilterText.EndsWith("*") Then
          locFilterText = locFilterText.Substring(0, locFilterText.Length - 1)
        End If
        '=============================================================================
        '=> Projektfilter in die Historie aufnehmen
        '=============================================================================
        'Filter in Historie aufnehmen
        If locFilterText <> "" Then
          Dim locFilterIstInHistorie As Boolean = False
          ' Items are compared as typed, so the same text with different case is stored as a
          ' separate history entry.
          For Each locVal As String In cmbProFilter.Items
            If locFilterText = locVal Then
              locFilterIstInHistorie = True
              Exit For
            End If
          Next
          If locFilterIstInHistorie = False Then
            Dim locNeueHistorie As String
            locNeueHistorie = Bechwin_Eintrag("Projektfilter", "ALLGEMEIN", "")
            ' If the history is empty the stored value begins with Chr(158). fill_cmbProFilter
            ' drops the resulting blank piece.
            Bechwin_Schreiben("Projektfilter", "ALLGEMEIN", locNeueHistorie & Chr(158) & locFilterText)

          End If
        End If
        '=============================================================================
        '=> Projekt-Tree auf Filtertext aufbauen
        '=============================================================================

        fill_cmbProFilter(locFilterText, False)
      Else
        ' The selection handler is detached at this point, so resetting the index does not recurse
        ' into this method.
        cmbProFilter.SelectedIndex = 0
        cmbProFilter.BackColor = Color.White
        btnProFilter.ImageKey = "btnprofilter_weiss"
      End If
      '=====================================================================
      ' ja, es scheint einen Projekt-Liste zu geben
      fill_tvProjekte(locFilterText)
      ' Wenn man einen Filter eingegeben hat,
      ' aber das System nichts mehr anzeigt, ist der Filter falsch
      If locFilterText <> "" Then
        ' A filter with no hits is shown as a message and reset, and the tree is rebuilt
        ' unfiltered. The text stays in the history.
        If tvProjekte.Nodes.Count = 0 Then
          MsgBox(Trt("Keine Treffer für diesen Projektfilter gefunden"), MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Keine Treffer"))
          ' Suchen ergebnislos...
          cmbProFilter.SelectedIndex = 0
          cmbProFilter.BackColor = Color.White
          btnProFilter.ImageKey = "btnprofilter_weiss"
          fill_tvProjekte("")
        End If
      End If
      If tvProjekte.Nodes.Count > 0 Then
        If tvProjekte.SelectedNode Is Nothing Then
          Try
            ' Find with searchAllChildren False only looks at top-level nodes. When nothing
            ' matches it returns an empty array, so (0) throws and the Catch falls back to the
            ' first node.
            tvProjekte.SelectedNode = tvProjekte.Nodes.Find(locPositionTo, False)(0)
          Catch
            tvProjekte.SelectedNode = tvProjekte.Nodes(0)
          End Try
        End If
      Else
        ' An empty tree leaves no project, so the detail view is cleared with Nothing.
        viewProjekt(Nothing)
      End If
      AddHandler cmbProFilter.SelectedIndexChanged, AddressOf cmbProFilter_SelectedIndexChanged
    End If
  End Sub

  ''' <summary>
  ''' Picking a list entry is handled like typing it and pressing Enter, by passing a synthetic
  ''' Enter key. This is skipped while locFromLoad is set.
  ''' </summary>
  Private Sub cmbProFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProFilter.SelectedIndexChanged
    If locFromLoad Then Exit Sub
    Dim evA As New KeyEventArgs(Keys.Enter)
    cmbProFilter_KeyUp(sender, evA)
  End Sub


#End Region
#Region "Vergleichsprojekt hinzufügen"
  ''' <summary>
  ''' Only runs in the cost estimate view. Steps: find the reference quantity abbreviation, let the
  ''' user choose projects, make sure that quantity exists with a nonzero amount, add one key per
  ''' project to VGLSchaetzSpalten, then show the columns and save.
  ''' </summary>
  Private Sub mnuVergleichsprojekteHinzufuegen_Click(sender As Object, e As EventArgs) Handles mnuVergleichsprojekteHinzufuegen.Click
    If bIsKostenschaetzungView Then
      With KoProjektAktuell.KoBKBNetAktuell
        Dim locNachLHDINFlag As String = .NachLBoderDIN
        Dim locBruttoFlag As Boolean = .BruttoFlag

        '====================================================================
        '=> Bezugsgroesse bzw. Stichmass_ID holen
        Dim locSchStichmassID As String
        locSchStichmassID = .VGLSchaetzSpalten
        '=> In einem ersten Durchlauf die Vergleichsparameter auslesen und das Stichmaß finden
        Dim locStichMassKuerzel As String = ""
        Dim locStichmassIDNeu As String = ""
        If bVergleichsprojekteSindEingeblendet Then
          'Bezuggrößen von Vergleichsparametern aus alten Daten auslesen
          Dim locColIntCol As Collection = iColEPPROKENNWERT
          Dim locColKuerzelCol As New Collection
          For Each locInt As Integer In locColIntCol
            Dim locColKey As String = C1FlexGridClassicDetail.ColKey(locInt)
            locColKuerzelCol.Add(locColKey)
          Next
          ' Collections are 1-based, so this takes the key of the first comparison value column
          ' and strips its prefix. Example: "$EPPROKENNWERT_AKTUELLE_KUERZEL_BGF" gives "BGF".
          locStichMassKuerzel = CStr(locColKuerzelCol(1)).Substring("$EPPROKENNWERT_AKTUELLE_KUERZEL_".Length)
          locStichmassIDNeu = locStichMassKuerzel
        End If
        '=====================================================================
        'Vergleichsprojekt auswählen
        Dim locVergleichsprojektString As String = projektAuswahlVergleichsprojekt(locNachLHDINFlag, True, locStichmassIDNeu)
        ' "-1" means no comparison project is stored for this scheme. An empty result skips
        ' straight to the final step, which re-shows any existing columns.
        If locVergleichsprojektString = "-1" Then
          MsgBox(Trt("Kein Vergleichsprojekt hinterlegt") & " '" & cKoKostenGrpHead.GetAnzeigeNameFromName(locNachLHDINFlag) & "'", MsgBoxStyle.Information + MsgBoxStyle.SystemModal, Trt("Vergleichsprojekt hinzufügen"))
          Exit Sub
        End If
        If locVergleichsprojektString <> "" Then
          ' -1.11119 is a marker for "abbreviation not among this estimate's reference
          ' quantities". The exact Double compare works because only the literal is ever assigned.
          Dim locKenngroessenMenge As Double = -1.11119
          For Each locKenngroesse As cKoBKBNetKenngroessen In .KoBKBNetKenngroessenCol
            If locKenngroesse.KoKenngroessenKuerzel = locStichmassIDNeu Then
              locKenngroessenMenge = locKenngroesse.Menge
              Exit For
            End If
          Next
          ' The missing reference quantity is created with amount 0. Its description and dimension
          ' come from the master entry when one exists, otherwise placeholder texts are used.
          If locKenngroessenMenge = -1.11119 Then
            Dim locBezeichnung As String = Trt("Bezeichnung nicht gefunden")
            Dim locDimension As String = "???"
            Dim locKenngroessen As New cKoKoKenngroessen
            locKenngroessen.Kuerzel = locStichmassIDNeu
            If locKenngroessen.Exist > 0 Then
              locKenngroessen.Laden()
              locBezeichnung = locKenngroessen.Bezeichnung
              locDimension = locKenngroessen.Dimension
            End If
            Dim locNewBkbNetKenngroessen As New cKoBKBNetKenngroessen
            Dim locBaseDetail As cKoBKBNetDetail = Nothing
            ' The loop exits on its first pass, so it takes the first detail, or Nothing when
            ' there are no details.
            For Each locBaseDetail In .KoBKBNetDetailCol.Values
              Exit For
            Next
            Dim locFullDBName As String = ""
            If locBaseDetail Is Nothing Then
              ' With no detail to copy the database name from, the name is built from the project
              ' number.
              locFullDBName = .KoProjektParent.ProNr & ".BP3KS"
            Else
              locFullDBName = locBaseDetail.FullDatabaseName
            End If
            locNewBkbNetKenngroessen.FullDatabaseName = locFullDBName
            locNewBkbNetKenngroessen.KoKenngroessenKuerzel = locStichmassIDNeu
            locNewBkbNetKenngroessen.Dimension = locDimension
            locNewBkbNetKenngroessen.Bezeichnung = locBezeichnung
            locNewBkbNetKenngroessen.KoID = .ID
            locNewBkbNetKenngroessen.Menge = 0
            locNewBkbNetKenngroessen.Speichern()
            .Fill_Kenngroessen()
            locKenngroessenMenge = 0
          End If
          ' Repeats until the amount is nonzero. Cancel leaves the method, but any reference
          ' quantity created above has already been saved. If the dialog returns Nothing, the
          ' amount is unchanged and the prompt is shown again.
          Do While locKenngroessenMenge = 0
            If MsgBox(Trt("Bitte vergeben Sie für die gewählte Bezugsgröße eine Menge. ") & "('" & locStichmassIDNeu & "')", MsgBoxStyle.Information + MsgBoxStyle.OkCancel + MsgBoxStyle.SystemModal, Trt("Bezugsgröße wählen")) = MsgBoxResult.Cancel Then Exit Sub
            'Bezugsgröße wählen im Editmodus, eventuell muss man die Menge vergeben
            If schaetzparameterAuswahlMitEditieren(locStichmassIDNeu) IsNot Nothing Then
              .Fill_Kenngroessen()
              For Each locKenngroesse As cKoBKBNetKenngroessen In .KoBKBNetKenngroessenCol
                If locKenngroesse.KoKenngroessenKuerzel = locStichmassIDNeu Then
                  locKenngroessenMenge = locKenngroesse.Menge
                  Exit For
                End If
              Next
            End If
          Loop

          'Alle VergleichsProjektIDs durchgehen und so string zusammenbauen: ProjektID_BKBNetID_Kuerzel
          'Alle Vergleichsprojekte auslesen (nicht Teile)
          'Die Priteile werden per Relativeposition aufgesucht.
          For Each locVergleichsProjektID As String In locVergleichsprojektString.Split(",")
            Dim locKoProjekt As New cKoProjekt
            locKoProjekt.ID = CInt(locVergleichsProjektID)
            locKoProjekt.LadenTyp = "bVergl=-1"
            locKoProjekt.Laden(locNachLHDINFlag)
            Dim locProjektIDBKBNetDetailIDKuerzel As String = ""
            ' A key is only built for a project with exactly one estimate. Example:
            ' "$GPSCHAETZVGL_PROID_12_BKBNETID_5_KUERZEL_BGF".
            If locKoProjekt.KoBKBNetCol.Count = 1 Then
              Dim locBaseBkbNet As cKoBKBNet = locKoProjekt.KoBKBNetCol(1)
              locProjektIDBKBNetDetailIDKuerzel = "$GPSCHAETZVGL_PROID_" & locKoProjekt.ID & "_BKBNETID_" & locBaseBkbNet.ID & "_KUERZEL_" & locStichmassIDNeu
            Else
              locProjektIDBKBNetDetailIDKuerzel = ""
            End If
            ' Contains on an empty key is always True, so projects without exactly one estimate
            ' add nothing. An existing key is not added twice.
            If locSchStichmassID.Contains(locProjektIDBKBNetDetailIDKuerzel) = False Then
              If locSchStichmassID <> "" Then
                If locSchStichmassID.EndsWith(";") = False Then
                  locSchStichmassID = locSchStichmassID & ";"
                End If
              End If
              locSchStichmassID = locSchStichmassID & locProjektIDBKBNetDetailIDKuerzel & IIf(locProjektIDBKBNetDetailIDKuerzel = "", "", ";").ToString()
            End If
          Next
          ' Keys are separated by ";", and the trailing separator is trimmed before the string is
          ' used.
          If locSchStichmassID.EndsWith(";") Then locSchStichmassID = locSchStichmassID.Substring(0, locSchStichmassID.Length - 1)
        End If
        '==============================================================================================================================
        If locSchStichmassID <> "" Then
          ' The columns are shown first, then the key string is stored on the estimate and saved.
          vergleichsProjekteEinblenden(locSchStichmassID, locNachLHDINFlag, locBruttoFlag)
          .VGLSchaetzSpalten = locSchStichmassID
          .Speichern()
        End If
      End With
    End If

  End Sub
#End Region
#End Region
End Class
