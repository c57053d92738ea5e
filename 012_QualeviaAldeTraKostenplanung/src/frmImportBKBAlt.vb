' Shows a dialog that turns older cost estimates of a list of projects into new estimates. Six
' type checkboxes are mirrored by a tri-state "all" box, and OK is refused while nothing is
' selected. doTheImport joins projects with their estimate records, filtered by the numeric IDs
' from ProjektIDList and by the chosen types. For each row it creates a new estimate, builds its
' cost-group tree, reads positions from a per-project file, and lets importDINNR_Rekursiv copy
' matching values into the tree before recalculating. Callers set ProjektIDList before showing the
' form and read OkPressed afterwards.
Option Explicit On
Option Infer Off

Public Class frmImportBKBAlt
    ''' <summary>
    ''' Set only by OK after the selection check and before the import, so it stays True even when
    ''' doTheImport catches an error.
    ''' </summary>
    Private mvarOkPressed As Boolean = False
    Private mvarProjektIDList As String = ""

    Public ReadOnly Property OkPressed As Boolean
        Get
            Return mvarOkPressed
        End Get
    End Property

    ''' <summary>
    ''' Comma-separated project IDs; doTheImport drops entries that do not parse as Long.
    ''' </summary>
    Public Property ProjektIDList As String
        Get
            Return mvarProjektIDList
        End Get
        Set(value As String)
            mvarProjektIDList = value
        End Set
    End Property

    ''' <summary>
    ''' Each assignment below fires chkDINXX_CheckedChanged, which recomputes this box. The
    ''' Indeterminate state matches neither branch, so when that handler sets the mixed state the
    ''' six boxes keep their values.
    ''' </summary>
    Private Sub chkAlle_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAlle.CheckedChanged
        If chkAlle.CheckState = CheckState.Checked Then
            chkDIN81.Checked = True
            chkDIN93.Checked = True
            chkDIN06.Checked = True
            chkDIN18.Checked = True
            chkAKS.Checked = True
            chkLB.Checked = True
        ElseIf chkAlle.CheckState = CheckState.Unchecked Then
            chkDIN81.Checked = False
            chkDIN93.Checked = False
            chkDIN06.Checked = False
            chkDIN18.Checked = False
            chkAKS.Checked = False
            chkLB.Checked = False
        End If
    End Sub

    Private Sub chkDINXX_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkDIN81.CheckedChanged, _
        chkDIN93.CheckedChanged, chkDIN06.CheckedChanged, chkDIN18.CheckedChanged, chkAKS.CheckedChanged, chkLB.CheckedChanged
        ' Maps the six boxes to three states: all on gives Checked, all off gives Unchecked,
        ' anything else gives Indeterminate. The inner checks skip assigning a state the box
        ' already has.
        If chkDIN81.Checked And chkDIN93.Checked And chkDIN06.Checked And chkDIN18.Checked = True And chkAKS.Checked = True And chkLB.Checked = True Then
            If chkAlle.CheckState <> CheckState.Checked Then
                chkAlle.CheckState = CheckState.Checked
            End If
        ElseIf chkDIN81.Checked = False And chkDIN93.Checked = False And chkDIN06.Checked = False And chkDIN18.Checked = False And chkAKS.Checked = False And chkLB.Checked = False Then
            If chkAlle.CheckState <> CheckState.Unchecked Then
                chkAlle.CheckState = CheckState.Unchecked
            End If
        Else
            If chkAlle.CheckState <> CheckState.Indeterminate Then
                chkAlle.CheckState = CheckState.Indeterminate
            End If
        End If
    End Sub

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        ' Unchecked means none of the six types is selected; Checked and Indeterminate both pass.
        If chkAlle.CheckState = CheckState.Unchecked Then
            MsgBox("Spezifizieren Sie erst den Typ der zu importierenden Schätzungen!")
            Exit Sub
        End If

        mvarOkPressed = True
        doTheImport()
        Me.Close()
    End Sub

    Private Sub doTheImport()
        Try
            Me.Cursor = Cursors.WaitCursor

            'Auswahl spezifischen WHERE-Anteil aufbauen
            Dim suffix As String = ""
            ' A type filter is built only in the mixed state; Checked means all six types, so
            ' suffix stays empty and no type restriction is added. Example: DIN93 and LB ticked
            ' gives ", 'DIN93', 'LB'", then "AND [BKB].[NachLBoderDIN] IN ('DIN93', 'LB') ".
            If chkAlle.CheckState = CheckState.Indeterminate Then
                If chkDIN81.Checked Then
                    suffix = suffix & ", 'DIN81'"
                End If
                If chkDIN93.Checked Then
                    suffix = suffix & ", 'DIN93'"
                End If
                If chkDIN06.Checked Then
                    suffix = suffix & ", 'DIN06'"
                End If
                If chkDIN18.Checked Then
                    suffix = suffix & ", 'DIN18'"
                End If
                If chkAKS.Checked Then
                    suffix = suffix & ", 'AKS'"
                End If
                If chkLB.Checked Then
                    suffix = suffix & ", 'LB'"
                End If
                ' Removes the leading comma left by the first appended type.
                If suffix.StartsWith(",") Then
                    suffix = suffix.Substring(1).Trim
                    suffix = "AND [BKB].[NachLBoderDIN] IN (" & suffix & ") "
                End If
            End If

            'Das sUchkriterium ist der Projektstamm
            'Nur numerische Projekt-IDs übernehmen
            Dim sIDs As String = ""
            ' Only values Long.TryParse accepts reach the SQL text. Example: "12, abc, 7" becomes
            ' "12, 7".
            If ProjektIDList IsNot Nothing Then
                For Each sID As String In ProjektIDList.Split(","c)
                    Dim lID As Long
                    If Long.TryParse(sID.Trim, lID) Then
                        sIDs = sIDs & If(sIDs = "", "", ", ") & lID.ToString
                    End If
                Next
            End If

            'WHERE-Anteil zusammenstellen
            Dim sSp As String = ""
            sSp = "[Projekt].[ID] IN (" & sIDs & ") "
            Dim sWhere As String = ""
            ' sSp and suffix both end in a space, so the pieces join into one clause; the ORDER BY
            ' appended later also relies on that trailing space.
            sWhere = "WHERE " & sSp & suffix

            'nun das SQL-SELECT zusammenstellen
            Dim sSQL As String = ""
            sSQL = "SELECT [Projekt].[ID] AS ProjektID, [PROJEKT].[ProNr] AS ProjektProNr, "
            sSQL = sSQL & "[BKB].[NachLBoderDIN] AS BKBNachLBoderDIN, [BKB].[bBrutto] AS BKBbBrutto, "
            sSQL = sSQL & "[BKB].[Projektpreis] AS BKBProjektpreis, [BKB].[ID] AS BKBID, "
            sSQL = sSQL & "[BKB].[sBKBWaehrung] AS BKBsBKBWaehrung, "
            sSQL = sSQL & "[BKB].[dMwstSatz] AS BKBdMwstSatz "
            sSQL = sSQL & "FROM [Projekt] INNER JOIN [BKB] ON [BKB].[ProjektID] = [Projekt].[ID] "
            sSQL = sSQL & sWhere
            sSQL = sSQL & "ORDER BY [Projekt].[ProNr], [BKB].[NachLBoderDIN] "

            'Die Schätzungs-Stammdaten durchlaufen
            Dim COLSchaetz As List(Of Hashtable) = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(New cBaseProjekt().FullDatabaseName, sSQL)
            For Each htSchaetz As Hashtable In COLSchaetz
                'Die Stammdaten extrahieren
                Dim lProjID As Integer = CInt(htSchaetz("ProjektID".ToUpper))
                ' The project number plus ".BP3KO" names the per-project file opened later for the
                ' old positions.
                Dim sProjProNr As String = htSchaetz("ProjektProNr".ToUpper).ToString & ".BP3KO"
                Dim sBKBNachLBoderDIN As String = htSchaetz("BKBNachLBoderDIN".ToUpper).ToString
                Dim bBKBbBrutto As Boolean = CBool(htSchaetz("BKBbBrutto".ToUpper))
                Dim decBKBProjektpreis As Decimal = CDec(htSchaetz("BKBProjektpreis".ToUpper))
                Dim sBKBsBKBWaehrung As String = htSchaetz("BKBsBKBWaehrung".ToUpper).ToString
                Dim dBKBdMwstSatz As Double = CDbl(htSchaetz("BKBdMwstSatz".ToUpper))

                ' A fresh project object is loaded by ID for each result row, so a project with
                ' several estimate types is loaded once per type.
                Dim objProjektTemp As New cKoProjekt
                objProjektTemp.ID = lProjID
                objProjektTemp.Laden()

                'Eine AldeTra-Schätzung anlegen
                objProjektTemp.neuKostenschaetzung(sBKBNachLBoderDIN, "$" & txtPrefix.Text & "$", bBKBbBrutto, sBKBsBKBWaehrung, dBKBdMwstSatz, 0, True)

                'Den Wurzeklknoten laden
                Dim objBKB As cKoBKBNet = objProjektTemp.KoBKBNetAktuell
                objBKB.Laden()

                'Analog zum Schätzungsarten rekursiv die Positionen anlegen
                objBKB.insKostengruppen(CType(objBKB.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).ID, Nothing, "", 0)

                ' Chooses the old-position table by estimate type. Example: "LB" gives [NachLB]
                ' with [LBNummer]/[LBBez]; the DIN and AKS types keep [DinNummer]/[Bezeichnung].
                ' Any other value leaves the table name empty.
                Dim sNewTable As String, sNrSpalte As String, sBezSpalte As String
                sNewTable = "" : sNrSpalte = "[DinNummer]" : sBezSpalte = "[Bezeichnung]"
                Select Case sBKBNachLBoderDIN
                    Case "DIN81"
                        sNewTable = "[NachDin81]" : Exit Select
                    Case "DIN93"
                        sNewTable = "[NachDin93]" : Exit Select
                    Case "DIN06"
                        sNewTable = "[NachDIN06]" : Exit Select
                    Case "DIN18"
                        sNewTable = "[NachDIN18]" : Exit Select
                    Case "AKS"
                        sNewTable = "[NachAKS]" : Exit Select
                    Case "LB"
                        sNewTable = "[NachLB]" : sNrSpalte = "[LBNummer]" : sBezSpalte = "[LBBez]" : Exit Select
                End Select
                ' The fixed aliases let importDINNR_Rekursiv read the same keys whatever table and
                ' columns were chosen.
                Dim colNeueSchaetz As String = ""
                colNeueSchaetz = colNeueSchaetz & sNrSpalte & " AS DinNummer, "
                colNeueSchaetz = colNeueSchaetz & sBezSpalte & "AS Bezeichnung, "
                colNeueSchaetz = colNeueSchaetz & "[BezugsMenge] AS Menge, "
                colNeueSchaetz = colNeueSchaetz & "[BezugsEinheit] AS Dimension, "
                colNeueSchaetz = colNeueSchaetz & "[BezugsWert] AS EP, "
                colNeueSchaetz = colNeueSchaetz & "[PreisWahl] AS GPSchaetz, "
                colNeueSchaetz = colNeueSchaetz & "[Mwst] AS MWSt, "
                colNeueSchaetz = colNeueSchaetz & "[Bemerkung] AS Bemerkung "

                'Das SQL zum Lesen der Positionen
                Dim sSQLNeu As String = ""
                ' Only positions with a nonzero [PreisWahl] are read, ordered by the chosen number
                ' column.
                sSQLNeu = "SELECT " & colNeueSchaetz & " FROM " & sNewTable & " WHERE [PreisWahl] <> 0 " & "ORDER BY " & sNrSpalte

                ' The file path is the BKB directory from WinPfad joined with the per-project file
                ' name built above.
                Dim colOldDetails As List(Of Hashtable) = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(ModBpIniNET.WinPfad("BKB", False) & sProjProNr, sSQLNeu)

                'Die Positionen der neuen Schätzung durchlaufen und entsprechende Daten aus der alten Schätzung - soweit vorhanden - nach der neuen schaufeln
                For Each nodKG As System.Windows.Forms.TreeNode In objBKB.TvDetailTree.Nodes(0).Nodes
                    importDINNR_Rekursiv(nodKG, colOldDetails)
                Next

                'Die GPSchaetz anwenden/durchführen
                objBKB.NewCalcAll("GPSCHAETZ", False)
            Next
        Catch ex As Exception
            ' An exception ends the whole loop, so projects processed before the failing row keep
            ' their new estimates and later ones are skipped.
            MsgBox("Fehler beim Import aus Alter Kostenschaetzung: " & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "doTheImport")
        Finally
            ' Runs on success and on error, so the wait cursor never remains.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Visits one tree node and then all its descendants, copying values from the first old
    ''' position whose number equals the node's Nr.
    ''' </summary>
    Private Sub importDINNR_Rekursiv(ByVal parTreeNode As System.Windows.Forms.TreeNode, _
                                    ByVal parColSchAltDetails As List(Of Hashtable))

        '$Abrechnungsart$ parametrisieren - oder eben nicht
        'DIN Nummer aus der TreeView-Node holen und versuchen sie in der grossen Mutter aller Collections zu finden
        Dim objKoBKBNetDetail As cKoBKBNetDetail = CType(parTreeNode.Tag, cKoBKBNetDetail)
        Dim imbDetailAlt As Hashtable = Nothing
        ' Linear search per node, comparing the number column as a string; only the first match is
        ' used.
        For Each htBKBdet As Hashtable In parColSchAltDetails
            If htBKBdet("DinNummer".ToUpper).ToString = objKoBKBNetDetail.Nr Then
                imbDetailAlt = htBKBdet
                Exit For
            End If
        Next
        ' A node with no match is left unchanged, but its children are still visited below.
        If imbDetailAlt IsNot Nothing Then
            'Mathematik sollte korrekt sein, Teilpositionen haben nur eine Preisspalte(BezugsWert) und nur eines kann eingegeben sein (= MC, nicht MÜC)
            'Teils ist noch Abrechnungsart mit im Spiel
            Dim objKoBKBNetDetailOberFeature As cKoBKBNetDetail = objKoBKBNetDetail
            Dim bMüC As Boolean = False
            ' Walks upward through parents found in KoBKBNetDetailCol under the key "D" &
            ' ParentID. A DINNR ancestor with GPSchaetz 0 is skipped and the walk goes on; a DINNR
            ' ancestor with a nonzero value sets bMüC and stops the walk; any other kind stops it
            ' with bMüC False.
            Do While True
                objKoBKBNetDetailOberFeature = CType(objKoBKBNetDetailOberFeature.KoBKBNetParent.KoBKBNetDetailCol("D" & objKoBKBNetDetailOberFeature.ParentID), cKoBKBNetDetail)
                If objKoBKBNetDetailOberFeature.Kennung = "DINNR" Then
                    If objKoBKBNetDetailOberFeature.GPSchaetz = 0 Then
                        Continue Do
                    End If
                    bMüC = True
                End If
                Exit Do
            Loop
            ' The value is added onto the ancestor's GPSchaetz, so several matched descendants
            ' accumulate. Example: ancestor 500 and old value 200 gives 700, with quantity, unit
            ' and unit price cleared.
            If bMüC = True Then
                objKoBKBNetDetailOberFeature.Menge = 0.0
                objKoBKBNetDetailOberFeature.Dimension = ""
                objKoBKBNetDetailOberFeature.EP = 0.0
                objKoBKBNetDetailOberFeature.GPSchaetz += CDec(IIf(IsDBNull(imbDetailAlt("GPSchaetz".ToUpper)), 0, imbDetailAlt("GPSchaetz".ToUpper)))
                objKoBKBNetDetailOberFeature.Speichern()
            Else
                ' Otherwise the old values go onto this node itself, with DBNull turned into 0 or
                ' an empty string before saving.
                objKoBKBNetDetail.Menge = IIf(IsDBNull(imbDetailAlt("Menge".ToUpper)), 0, imbDetailAlt("Menge".ToUpper))
                objKoBKBNetDetail.Dimension = IIf(IsDBNull(imbDetailAlt("Dimension".ToUpper)), "", imbDetailAlt("Dimension".ToUpper))
                objKoBKBNetDetail.EP = IIf(IsDBNull(imbDetailAlt("EP".ToUpper)), 0, imbDetailAlt("EP".ToUpper))
                objKoBKBNetDetail.GPSchaetz = IIf(IsDBNull(imbDetailAlt("GPSchaetz".ToUpper)), 0, imbDetailAlt("GPSchaetz".ToUpper))
                objKoBKBNetDetail.MWSt = IIf(IsDBNull(imbDetailAlt("Mwst".ToUpper)), 0, imbDetailAlt("Mwst".ToUpper))
                objKoBKBNetDetail.Bemerkung = IIf(IsDBNull(imbDetailAlt("Bemerkung".ToUpper)), "", imbDetailAlt("Bemerkung".ToUpper))
                objKoBKBNetDetail.Speichern()
            End If
        End If

        '...und rekursiv absteigen
        For Each nodNeuXXX As System.Windows.Forms.TreeNode In parTreeNode.Nodes
            ' Descends whether or not this node found a match.
            importDINNR_Rekursiv(nodNeuXXX, parColSchAltDetails)
        Next
    End Sub

    Private Sub btnAbbrechen_Click(sender As System.Object, e As System.EventArgs) Handles btnAbbrechen.Click
        ' Closes without importing, so OkPressed stays False.
        Me.Close()
    End Sub

    Private Sub frmImportBKBAlt_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        TransForm(Me, Nothing)
    End Sub
End Class
