' Turns the row picked in the tree grid into the result string mvarOutAufrufparameter and then
' closes the form. cmdOK_Click reads the selected row's UserData: its first two characters name
' the node kind and the rest is the record ID. It checks that kind against the one whatKindOfTree
' expects, loads the matching records, and writes a "#"-prefixed list of KEY:value fields
' separated by Chr(&H9E). Order and payment records come from the project's .BP3OB file. The
' toolbar buttons reuse the OK and cancel handlers, and a helper formats the display text of an
' order node.
Imports BpProjektNET
Imports Bewegungsdaten
Imports BPCoreLib
Imports bp_Runtime
Imports CoreTools
Imports BPSearchDialogNET.cBpSearchDialog

Partial Public Class frmProjTree
    Inherits C1.Win.C1Ribbon.C1RibbonForm


    'Mit OK
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' Every branch below reads the current row of this grid, so nothing is taken over unless a
        ' row is positioned.
        With C1FlexGrid1
            ' With an empty grid the form closes at once, and mvarOutAufrufparameter keeps
            ' whatever value it had before this call.
            If .Rows.Count < 1 Then
                Me.Close()
                Return
            End If

            ' A Row outside 0 to Rows.Count - 1 means no row is positioned. The message leaves the
            ' form open so the user can pick a row and press OK again.
            If .Row < 0 OrElse .Row > .Rows.Count - 1 Then
                MsgBox(Trt("Selektieren Sie eine Zeile im Baum um fortzufahren."), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("Auswahl"))
                Return
            Else

                'structure tree:
                If whatKindOfTree = TREE_STRUKTUREN_MIT_PROJEKTEN Then
                    ' UserData holds the node tag, such as "PR42" for project 42. The two-letter
                    ' prefix is compared and Substring(2) yields the ID.
                    Dim udValue As String = .Rows(.Row).UserData.ToString
                    ' A wrong node kind shows a message and returns without closing, so the result
                    ' string is not touched.
                    If udValue.Substring(0, 2) <> "PR" Then
                        'hoffentlich positioniert auf einer Projekt-Zeile:
                        MsgBox(Trt("Positionieren Sie sich auf einen Projekteintrag um fortzufahren."), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("Projektauswahl"))
                        Return
                    Else

                        'übernahme der Auswahl:
                        Dim tmpStruktId As String = ""
                        ' From "PR42" this gives "42". CInt converts it before Laden loads the
                        ' project.
                        Dim tmpPrjId As String = udValue.Substring(2)
                        Dim tmpProjekt As New cBaseProjekt
                        tmpProjekt.ID = CInt(tmpPrjId)
                        tmpProjekt.Laden()

                        Dim tmpPrjNr As String = ""
                        ' After Laden, an ID greater than 0 is treated as a found project.
                        ' Otherwise StrukturId and ProNr stay empty, and STRUKTURID is left out of
                        ' the result below.
                        If tmpProjekt.ID > 0 Then
                            tmpStruktId = tmpProjekt.StrukturId.ToString
                            tmpPrjNr = tmpProjekt.ProNr

                            'Letztes Projekt speichern:
                            WriteReadLastProjekt(tmpPrjNr, True, "bp_ProjTreeNet", 0, DateTime.MinValue)
                        End If

                        ' The result is rebuilt from scratch, so output from an earlier OK is
                        ' replaced. Example: structure 7, project 42, number P-1 gives
                        ' "#<const><sep>STRUKTURID:7<sep>PRJID:42<sep>PRJ:P-1". The last field has
                        ' no trailing separator.
                        Me.mvarOutAufrufparameter = "#" & mvarStartmenueKonstante.ToString & Chr(&H9E)

                        ' Only the structure tree takes the structure from the loaded project. The
                        ' other tree kinds take it from mvarInStrukturIDFilter.
                        If tmpStruktId <> "" Then
                            Me.mvarOutAufrufparameter &= "STRUKTURID:" & tmpStruktId & Chr(&H9E)
                        End If

                        Me.mvarOutAufrufparameter &= "PRJID:" & tmpPrjId & Chr(&H9E)
                        ' No Return follows, so control runs through the remaining tree-kind
                        ' checks and then reaches Me.Close.
                        Me.mvarOutAufrufparameter &= "PRJ:" & tmpPrjNr

                    End If
                    'soll nur das gewählte haben, kein Return:
                End If




                ' Cost-plan tree: the selected node must carry a "KO" tag whose ID is a cost plan.
                ' The project is then found through that cost plan's ProjektID.
                If whatKindOfTree = TREE_PROJEKTE_MIT_KPL Then
                    Dim udValue As String = .Rows(.Row).UserData.ToString
                    If udValue.Substring(0, 2) <> "KO" Then
                        'hoffentlich positioniert auf einer Kostenplanungs-Zeile:
                        MsgBox(Trt("Positionieren Sie sich auf eine Kostenplanung um fortzufahren."), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("Kostenplanungsauswahl"))
                        Return
                    Else

                        'übernahme der Auswahl:
                        Dim tmpBKBNETID As String = udValue.Substring(2)
                        Dim tmpBKBNET As New cBaseBKBNet
                        tmpBKBNET.ID = CInt(tmpBKBNETID)
                        ' If the cost plan is not found, its name stays empty, the project ID
                        ' stays "0" and the project number stays empty. BKBNETID is still output
                        ' as taken from the tag.
                        tmpBKBNET.Laden()

                        Dim tmpBKBNETBez As String = ""

                        Dim tmpPrjId As String = "0"
                        Dim tmpPrjNr As String = ""
                        ' The project is loaded only when the cost plan was found, so PRJID and
                        ' PRJ describe the cost plan's project and not a tree parent.
                        If tmpBKBNET.ID > 0 Then
                            tmpBKBNETBez = tmpBKBNET.Bezeichnung

                            Dim tmpProjekt As New cBaseProjekt
                            tmpProjekt.ID = tmpBKBNET.ProjektID
                            tmpProjekt.Laden()

                            If tmpProjekt.ID > 0 Then
                                tmpPrjId = tmpProjekt.ID.ToString
                                tmpPrjNr = tmpProjekt.ProNr
                            End If

                        End If

                        'keine Strukturauswahl möglich mit dieser Filiale, Kostenplanung direkt
                        ' einer Filiale zugeordnet:
                        Me.mvarOutAufrufparameter = "#" & mvarStartmenueKonstante.ToString & Chr(&H9E)
                        ' The incoming structure filter is passed back, but a negative filter is
                        ' output as 0. For example, -1 becomes "STRUKTURID:0".
                        Dim tmpInStruktId = Me.mvarInStrukturIDFilter
                        If Me.mvarInStrukturIDFilter < 0 Then
                            tmpInStruktId = 0
                        End If
                        Me.mvarOutAufrufparameter &= "STRUKTURID:" & tmpInStruktId.ToString & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "PRJID:" & tmpPrjId & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "PRJ:" & tmpPrjNr & Chr(&H9E)

                        Me.mvarOutAufrufparameter &= "BKBNETID:" & tmpBKBNETID & Chr(&H9E)
                        ' The last field has no trailing separator, like every other branch.
                        Me.mvarOutAufrufparameter &= "BKBNETBEZ:" & tmpBKBNETBez
                    End If
                End If

                ' Room-book tree: the same "PR" project tag as the structure tree, but without
                ' saving the last project, and with STRUKTURID taken from the clamped filter.
                If whatKindOfTree = TREE_PROJEKTE_MIT_RB Then
                    Dim udValue As String = .Rows(.Row).UserData.ToString
                    If udValue.Substring(0, 2) <> "PR" Then
                        'hoffentlich positioniert auf einer Projekt-Zeile:
                        MsgBox(Trt("Positionieren Sie sich auf eine Raumbuchprojekt um fortzufahren."), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("Raumbuchprojektauswahl"))
                        Return
                    Else

                        'übernahme der Auswahl:
                        Dim tmpProjNr As String = ""
                        Dim tmpPrjId As String = udValue.Substring(2)
                        Dim tmpProjekt As New cBaseProjekt
                        tmpProjekt.ID = CInt(tmpPrjId)
                        tmpProjekt.Laden()
                        ' When the project is found, PRJID is rewritten from the loaded record.
                        ' Otherwise the ID from the tag is kept and PRJ is empty.
                        If tmpProjekt.ID > 0 Then
                            tmpPrjId = tmpProjekt.ID.ToString
                            tmpProjNr = tmpProjekt.ProNr
                        End If

                        Me.mvarOutAufrufparameter = "#" & mvarStartmenueKonstante.ToString & Chr(&H9E)
                        Dim tmpInStruktId = Me.mvarInStrukturIDFilter
                        If Me.mvarInStrukturIDFilter < 0 Then
                            tmpInStruktId = 0
                        End If
                        Me.mvarOutAufrufparameter &= "STRUKTURID:" & tmpInStruktId.ToString & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "PRJID:" & tmpPrjId & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "PRJ:" & tmpProjNr
                    End If
                End If


                'LV mit Kopie in Filiale: geht ausreichend mit TREE_PROJEKTE_MIT_RB

                'LV tree:
                If whatKindOfTree = TREE_PROJEKTE_MIT_LV Then
                    Dim udValue As String = .Rows(.Row).UserData.ToString
                    If udValue.Substring(0, 2) <> "LV" Then
                        'hoffentlich positioniert auf einer Leistungsverzeichnis-Zeile:
                        MsgBox(Trt("Positionieren Sie sich auf eine Leistungsverzeichnis um fortzufahren."), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("LV-Auswahl"))
                        Return
                    Else

                        'übernahme der Auswahl:

                        'generell nach LV im aktuellen Projekt suchen...:
                        Dim tmpLVID As String = udValue.Substring(2)
                        Dim tmpLV As New cBaseLVHeader
                        tmpLV.ID = CInt(tmpLVID)
                        tmpLV.Laden()

                        Dim tmpLVNr As String = ""

                        Dim tmpPrjId As String = "0"
                        Dim tmpPrjNr As String = ""
                        ' An LV that is not found gives an empty LVNR, PRJID "0" and an empty PRJ,
                        ' while LVID keeps the tag's value.
                        If tmpLV.ID > 0 Then
                            tmpLVNr = tmpLV.LVNr

                            Dim tmpProjekt As New cBaseProjekt
                            tmpProjekt.ID = tmpLV.ProjektID
                            tmpProjekt.Laden()

                            If tmpProjekt.ID > 0 Then
                                tmpPrjId = tmpProjekt.ID.ToString
                                tmpPrjNr = tmpProjekt.ProNr
                            End If

                        End If
                        'OK, für nun hat es gereicht, wenn mal jede LV mit ihrem Projekt-Root angezeigt
                        ' wird. Weitere Fälle (FIL) kommen, wenn sie gebraucht werden.


                        'keine Strukturauswahl möglich als Filiale, LV direkt
                        ' einer Filiale zugeordnet:
                        Me.mvarOutAufrufparameter = "#" & mvarStartmenueKonstante.ToString & Chr(&H9E)
                        Dim tmpInStruktId = Me.mvarInStrukturIDFilter
                        If Me.mvarInStrukturIDFilter < 0 Then
                            tmpInStruktId = 0
                        End If
                        Me.mvarOutAufrufparameter &= "STRUKTURID:" & tmpInStruktId.ToString & Chr(&H9E)

                        Me.mvarOutAufrufparameter &= "PRJID:" & tmpPrjId & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "PRJ:" & tmpPrjNr & Chr(&H9E)

                        ' LVID and LVNR come after the common structure and project fields, so
                        ' readers of the string can split on the separator and match by key.
                        Me.mvarOutAufrufparameter &= "LVID:" & tmpLVID & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "LVNR:" & tmpLVNr
                    End If
                End If

                'Aufträge in Projekt:
                If whatKindOfTree = TREE_PROJEKTE_MIT_AUFTRAG Then
                    Dim udValue As String = .Rows(.Row).UserData.ToString
                    If udValue.Substring(0, 2) <> "AU" Then
                        'positioniert auf einer Auftrags-Zeile:
                        MsgBox(Trt("Positionieren Sie sich auf einen Auftrag um fortzufahren."), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("Auftrag-Auswahl"))
                        Return
                    Else

                        'tag des parent-nodes checken: muß die projekt-id enthalten:
                        Dim parentValue As String = .Rows(.Row).Node.Parent.Row.UserData.ToString

                        If parentValue.Substring(0, 2) <> "PR" Then
                            ' A parent that is not a project jumps past Me.Close. The form stays
                            ' open with no message, and mvarOutAufrufparameter is left as it was
                            ' before this call.
                            GoTo errHandle
                        End If

                        'dann checken ob projekt und/oder filiale in der anlauf-uhr vorhanden:
                        Dim tmpPrjNr As String = ""
                        Dim tmpPrjId As String = parentValue.Substring(2)
                        Dim tmpAufNr As String = ""
                        Dim tmpUntNr As String = ""
                        Dim tmpAufId As String = udValue.Substring(2)

                        Dim tmpProjekt As New cBaseProjekt
                        tmpProjekt.ID = CInt(tmpPrjId)
                        tmpProjekt.Laden()

                        Dim dbFile As String = ""

                        If tmpProjekt.ID > 0 Then
                            tmpPrjId = tmpProjekt.ID.ToString
                            tmpPrjNr = tmpProjekt.ProNr
                            ' The order lives in a per-project database file: the "OBJEKT" path
                            ' from WinPfad, then the project number, then ".BP3OB". The path is
                            ' only built when the project was found.
                            dbFile = ModBpIniNET.WinPfad("OBJEKT", False) & tmpPrjNr & ".BP3OB"
                        End If

                        ' The order is read only when that file exists. Otherwise AUFTRAGNR and
                        ' UNTNR stay empty, but AUFTRAGID is still output from the tag.
                        If dbFile <> "" AndAlso UexistNet(dbFile, False, False) Then
                            'OK, find auftrag (Id und Untnr sollte vorhanden sein):
                            Dim tmpAuftrag As New cBasetblAuftrag
                            ' FullDatabaseName has to be set before Laden so the order is read
                            ' from this project's file.
                            tmpAuftrag.FullDatabaseName = dbFile
                            tmpAuftrag.IDAuf = CInt(tmpAufId)
                            tmpAuftrag.Laden()
                            If tmpAuftrag.IDAuf > 0 Then

                                tmpAufNr = tmpAuftrag.sAufNr
                                ' nUntNr goes through an Int16 local, so UNTNR is output as the
                                ' number's decimal text.
                                Dim enrUntNr As Int16 = tmpAuftrag.nUntNr
                                tmpUntNr = enrUntNr.ToString
                            End If
                        End If

                        ' The order result adds AUFTRAGID, AUFTRAGNR and UNTNR after the common
                        ' structure and project fields.
                        Me.mvarOutAufrufparameter = "#" & mvarStartmenueKonstante.ToString & Chr(&H9E)
                        Dim tmpInStruktId = Me.mvarInStrukturIDFilter
                        If Me.mvarInStrukturIDFilter < 0 Then
                            tmpInStruktId = 0
                        End If
                        Me.mvarOutAufrufparameter &= "STRUKTURID:" & tmpInStruktId.ToString & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "PRJID:" & tmpPrjId & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "PRJ:" & tmpPrjNr & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "AUFTRAGID:" & tmpAufId & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "AUFTRAGNR:" & tmpAufNr & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "UNTNR:" & tmpUntNr

                    End If
                End If

                'Zahlungen in Aufträgen:
                If whatKindOfTree = TREE_PROJEKTE_MIT_AUFTRAG_ZAHLUNG Then
                    Dim udValue As String = .Rows(.Row).UserData.ToString
                    If udValue.Substring(0, 2) <> "ZA" Then
                        'positioniert auf einer Zahlungs-Zeile:
                        MsgBox(Trt("Positionieren Sie sich auf eine Zahlung um fortzufahren."), MsgBoxStyle.SystemModal + MsgBoxStyle.Information, Trt("Zahlung-Auswahl"))
                        Return
                    Else

                        'tag des übergeordneten Projekt-Nodes checken: muß die projekt-id enthalten:
                        Dim parentValue As String = .Rows(.Row).Node.Parent.Parent.Row.UserData.ToString

                        If parentValue.Substring(0, 2) <> "PR" Then
                            GoTo errHandle
                        End If

                        ' A single Parent step gives the order node, so grandParentValue holds the
                        ' "AU" order tag.
                        Dim grandParentValue As String = .Rows(.Row).Node.Parent.Row.UserData.ToString

                        If grandParentValue.Substring(0, 2) <> "AU" Then
                            ' Either ancestor check failing leaves the form open without a message
                            ' and skips the result string, as in the order tree.
                            GoTo errHandle
                        End If

                        'dann checken ob projekt und/oder filiale in der anlauf-uhr vorhanden:
                        Dim tmpPrjNr As String = ""
                        Dim tmpPrjId As String = parentValue.Substring(2)
                        Dim tmpAufNr As String = ""
                        Dim tmpUntNr As String = ""
                        Dim tmpZahlKZAZ As String = ""
                        Dim tmpZahlAZNr As String = ""
                        Dim tmpAufId As String = grandParentValue.Substring(2)
                        Dim tmpZahlId As String = udValue.Substring(2)

                        Dim tmpProjekt As New cBaseProjekt
                        tmpProjekt.ID = CInt(tmpPrjId)
                        tmpProjekt.Laden()

                        Dim dbFile As String = ""

                        If tmpProjekt.ID > 0 Then
                            tmpPrjId = tmpProjekt.ID.ToString
                            tmpPrjNr = tmpProjekt.ProNr
                            dbFile = ModBpIniNET.WinPfad("OBJEKT", False) & tmpPrjNr & ".BP3OB"
                        End If

                        ' The payment is looked up only after the file exists and the order was
                        ' found. A missing order therefore also leaves the payment's KZAZ and AZNr
                        ' empty.
                        If dbFile <> "" AndAlso UexistNet(dbFile, False, False) Then
                            'OK, find auftrag (Id und Untnr sollte vorhanden sein):
                            Dim tmpAuftrag As New cBasetblAuftrag
                            tmpAuftrag.FullDatabaseName = dbFile
                            tmpAuftrag.IDAuf = CInt(tmpAufId)
                            tmpAuftrag.Laden()
                            If tmpAuftrag.IDAuf > 0 Then

                                tmpAufNr = tmpAuftrag.sAufNr
                                Dim enrUntNr As Int16 = tmpAuftrag.nUntNr
                                tmpUntNr = enrUntNr.ToString
                                'dann die Zahlung:
                                Dim tmpZahlung As New cBasetblZahlung
                                ' The payment is read from the same project file as its order, so
                                ' FullDatabaseName is set before Laden.
                                tmpZahlung.FullDatabaseName = dbFile
                                tmpZahlung.lIDZahl = CInt(tmpZahlId)
                                tmpZahlung.Laden()
                                If tmpZahlung.lIDZahl > 0 Then

                                    tmpZahlKZAZ = tmpZahlung.sKZAZ
                                    Dim enrAZNr As Int16 = tmpZahlung.nAZNr
                                    ' nAZNr is converted through Int16 in the same way as UNTNR,
                                    ' giving decimal text for ZAHLUNGAZNR.
                                    tmpZahlAZNr = enrAZNr.ToString
                                End If
                            End If
                        End If

                        ' The payment result is the order result extended by ZAHLUNGID,
                        ' ZAHLUNGKZAZ and ZAHLUNGAZNR. ZAHLUNGAZNR is the last field and has no
                        ' trailing separator.
                        Me.mvarOutAufrufparameter = "#" & mvarStartmenueKonstante.ToString & Chr(&H9E)
                        Dim tmpInStruktId = Me.mvarInStrukturIDFilter
                        If Me.mvarInStrukturIDFilter < 0 Then
                            tmpInStruktId = 0
                        End If
                        Me.mvarOutAufrufparameter &= "STRUKTURID:" & tmpInStruktId.ToString & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "PRJID:" & tmpPrjId & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "PRJ:" & tmpPrjNr & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "AUFTRAGID:" & tmpAufId & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "AUFTRAGNR:" & tmpAufNr & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "UNTNR:" & tmpUntNr & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "ZAHLUNGID:" & tmpZahlId & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "ZAHLUNGKZAZ:" & tmpZahlKZAZ & Chr(&H9E)
                        Me.mvarOutAufrufparameter &= "ZAHLUNGAZNR:" & tmpZahlAZNr

                    End If
                End If

            End If


        End With

        ' Reached after a tree-kind branch has written its result, or when whatKindOfTree matched
        ' none of the checked kinds. In that second case the form closes without changing the
        ' result.
        Me.Close()
' Reached only through the GoTo jumps from the ancestor checks, or by falling through after
' Me.Close.
errHandle:
    End Sub

    'Mit X oder Cancel-Button wird hier kein Return erzeugt.
    'Also wird die aktuelle mvarOutAufrufparameter belassen wie sie ist.

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonTakeOk.Click
        ' cmdOK_Click does not use its sender or e, so passing Nothing runs the full OK path.
        cmdOK_Click(Nothing, Nothing)
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonClose.Click
        ' The toolbar close button routes to the same handler as the Cancel button.
        cmdCancel_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Builds the display text of an order node from the order number, sub-number, order name and
    ''' search name.
    ''' </summary>
    Private Function get_KoMa_AuftragNodeBez(ByVal parAufNr As String, parUntNr As String, parAufBez As String, _
                                             parSuchname As String, parMitFirma As Boolean) As String

        Dim returnItem As String = ""

        ' With the company shown, the search name leads. For example, "ABC", "1001", "2", "Dach"
        ' gives "ABC - 1001.2   Dach".
        If parMitFirma = True Then
            'pass einstellung umkehren: in search-dialog ist firma feld objektname, suchname die firma; hier ist es umgekehrt:
            returnItem = parSuchname & " - " & parAufNr & "." & parUntNr & "   " & parAufBez
        Else
            returnItem = parAufNr & "." & parUntNr & "   " & parAufBez
            ' Without the company, a sub-number other than empty or "0" gets a "___ " prefix. For
            ' example, "1001", "2" gives "___ 1001.2   Dach", while "1001", "0" gives "1001.0
            ' Dach".
            If parUntNr <> "" AndAlso parUntNr <> "0" Then
                returnItem = "___ " & returnItem
            End If
        End If


        Return returnItem
    End Function

End Class
