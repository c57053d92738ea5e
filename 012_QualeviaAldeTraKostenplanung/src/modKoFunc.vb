' Shared helpers for the cost-planning program: display formats and the highlight colour read from
' the INI store, detection of the program variant, and modal selection dialogs for dimensions,
' position types, cost groups, projects and estimates. Every selection dialog follows the same
' path: rows are loaded from the database, a frmAuswahl is filled either with objects keyed "I"
' plus ID or with hashtable rows, and the chosen RetID or RetIDs are turned back into objects.
' GlobalAppName is set by SetGlobalProgTypAktuell and is then used as the INI section and process
' name, so that call should run before the INI helpers and the instance check. Messages to other
' programs go through short-lived bp_Post COM objects, each released after use.
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports Qualevia.AldeTra.Kostenplanung.modAllgTranNET
Imports Qualevia.Allgemein.Base.ModBpIniNET


Module modKoFunc

#Region "Konstanten"

    ''' <summary>
    ''' Row highlight colour; starts as 130/220/250 and is replaced by getZeileHervorhebenFromINI.
    ''' </summary>
    Public zeileHervorhebenColor As Color = Color.FromArgb(130, 220, 250)

    ''' <summary>
    ''' Reads "zeileHervorhebenColor" from section "Allg-Opts" as a comma-separated "R, G, B" text,
    ''' with "130, 220, 250" as the default text.
    ''' </summary>
    Public Sub getZeileHervorhebenFromINI()
        Dim R = -1
        Dim G = -1
        Dim B = -1

        ' Extra parts after the third are ignored, and Integer.TryParse accepts the spaces left
        ' around each part by Split, so " 220" parses as 220.
        Dim strArray = (ModBpIniNET.Bechwin_Eintrag("Allg-Opts", "zeileHervorhebenColor", "130, 220, 250")).Split(","c)
        If strArray.Length >= 3 Then
            For i = 0 To 2
                Dim tmp As Integer = -1
                If Integer.TryParse(strArray(i), tmp) Then
                    ' A part is taken only when it parses and lies in 0..255; its position in the
                    ' list (0, 1, 2) picks the channel.
                    If tmp >= 0 AndAlso tmp <= 255 Then
                        Select Case i
                            Case 0
                                R = tmp
                            Case 1
                                G = tmp
                            Case 2
                                B = tmp
                        End Select
                    End If
                End If
            Next
        End If
        zeileHervorhebenColor = Color.FromArgb(R, G, B)
    End Sub

#End Region

#Region "Format"

    ''' <summary>
    ''' Quantity and factor formats show three decimals, which matches their digit constants of 3.
    ''' </summary>
    Public Const MYDigitsMENGE As Integer = 3
    Public Const MYNumberFormatMENGE = "#,###,###,##0.000"

    Public Const MYDigitsFAKTOR As Integer = 3
    Public Const MYNumberFormatFAKTOR = "#,###,###,##0.000"

    Public Const MYDigitsEUR As Integer = 2
    Public Const MYNumberFormatEUR = "#,###,###,##0.00"

    ''' <summary>
    ''' Same grouping as the euro format but with five decimals.
    ''' </summary>
    Public Const MYNumberFormatEURGenau = "#,###,###,##0.00000"

    Public Const MYNumberFormatPRZ = "#,###,###,##0.00"

    ''' <summary>
    ''' Read once when the module is first used, from key "MYDigitsEP" in section "KoplaELE", with
    ''' "2" as the default.
    ''' </summary>
    Public MYDigitsEP As Integer = CInt(ModBpIniNET.Bechwin_Eintrag("KoplaELE", "MYDigitsEP", "2"))
    ''' <summary>
    ''' Builds the unit price format from the digit count: 3 gives "#,###,###,##0.000", and 0 gives
    ''' "#,###,###,##0" with no decimal point.
    ''' </summary>
    Public MYNumberFormatEP As String = "#,###,###,##0" & IIf(MYDigitsEP > 0, "." & "".PadLeft(MYDigitsEP, "0"c), "").ToString()

    Public MYDigitsBruttoEle As Integer = CInt(ModBpIniNET.Bechwin_Eintrag("KoplaELE", "MYDigitsBruttoEle", "2"))
    ''' <summary>
    ''' Built the same way as MYNumberFormatEP, but from MYDigitsBruttoEle.
    ''' </summary>
    Public MYNumberFormatEPBruttoEle As String = "#,###,###,##0" & IIf(MYDigitsBruttoEle > 0, "." & "".PadLeft(MYDigitsBruttoEle, "0"c), "").ToString()

    ''' <summary>
    ''' Used by GetMWSTSatz as the rate when neither the INI store nor the project gives one.
    ''' </summary>
    Public Const GLOBAL_MWST_SATZ As Double = 19 'Prozent

#End Region

#Region "Positionsart-Combobox"
    ''' <summary>
    ''' Three spaces placed between a position type code and its description in each combo entry.
    ''' </summary>
    Public sPosTypComboBoxEintragTrenner As String = "   "
    ''' <summary>
    ''' Joins all entries of clsKoPosTypen.Liste into one string in which each entry is preceded by
    ''' "|". For example, type "N" with description "Normal" adds "|N   Normal". The result is empty
    ''' when the list is empty.
    ''' </summary>
    Public Function getPosTypComboStr() As String
        Dim stR As String = ""
        For Each PosTypLauf As clsPosTyp In clsKoPosTypen.Liste.Values
            stR = stR & "|" & PosTypLauf.PosTyp & sPosTypComboBoxEintragTrenner & PosTypLauf.Bezeichnung
        Next
        Return stR
    End Function
#End Region

#Region "Globals"

    ''' <summary>
    ''' Module-wide text that starts out empty.
    ''' </summary>
    Public WhichLicenseWasBooked As String = ""

    ''' <summary>
    ''' The licensed features that the program asks the licence server for, by application ID.
    ''' </summary>
    Public Enum LcsFeature
        Kostenschaetzung = 33
    End Enum

    ''' <summary>
    ''' Program variants: the combined element and cost-planning program, cost planning only, or
    ''' elements only.
    ''' </summary>
    Enum ProgTyp
        ptIsELE_KPL_Combi = 0
        ptIsKostenplanungOnly = 1
        ptIsElementeOnly = 2
    End Enum

    ''' <summary>
    ''' Set by SetGlobalProgTypAktuell and read through the three GlobalIs properties.
    ''' </summary>
    Public GlobalProgTypAktuell As ProgTyp = ProgTyp.ptIsELE_KPL_Combi
    ''' <summary>
    ''' Used as the INI section for views, price columns and window layout, and as the process name
    ''' in IsInstance_AlreadyRunning.
    ''' </summary>
    Public GlobalAppName As String = "Kostenplanung"

    ''' <summary>
    ''' Sets GlobalAppName to the assembly name without extension, then picks the variant either
    ''' from the assembly name or from the command line, depending on parAssemblyNamenAuswertung.
    ''' </summary>
    Public Sub SetGlobalProgTypAktuell(parCommand As String, parAssemblyNamenAuswertung As Boolean)

        GlobalAppName = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)

        If parAssemblyNamenAuswertung = True Then
            ' Matching ignores case. Only "Elementkalkulation" leads to a different variant; every
            ' other name, matched or not, gives the combined variant, so this branch never chooses
            ' cost-planning-only.
            If My.Application.Info.AssemblyName.ToUpper().Contains("Kostenplanung".ToUpper()) Then
                GlobalProgTypAktuell = ProgTyp.ptIsELE_KPL_Combi
            ElseIf My.Application.Info.AssemblyName.ToUpper().Contains("Elementkalkulation".ToUpper()) Then
                GlobalProgTypAktuell = ProgTyp.ptIsElementeOnly
            ElseIf My.Application.Info.AssemblyName.ToUpper().Contains("KoplaELE".ToUpper()) Then
                GlobalProgTypAktuell = ProgTyp.ptIsELE_KPL_Combi
            Else
                GlobalProgTypAktuell = ProgTyp.ptIsELE_KPL_Combi
            End If
        Else

            ' Upper-cased so that "progtyp:kpl" matches too. "PROGTYP:KPL" is tested first, so a
            ' command containing both markers gives cost-planning-only, and a command with neither
            ' gives the combined variant.
            Dim ProgTypAusCommand As String = parCommand.ToUpper()
            If ProgTypAusCommand.Contains("PROGTYP:KPL") Then
                GlobalProgTypAktuell = ProgTyp.ptIsKostenplanungOnly
            ElseIf ProgTypAusCommand.Contains("PROGTYP:ELE") Then
                GlobalProgTypAktuell = ProgTyp.ptIsElementeOnly
            Else
                GlobalProgTypAktuell = ProgTyp.ptIsELE_KPL_Combi
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the phase name unchanged unless the phase number and the text agree: phase 1 text
    ''' containing "Vorplanung" gets "LPH 2  " in front, and phase 2 text containing
    ''' "Entwurfsplanung" gets "LPH 3  ". For example, ("Vorplanung Kosten", 1) returns "LPH 2
    ''' Vorplanung Kosten".
    ''' </summary>
    Public Function SetLPH2KPLPhasenBez(ByVal KPLPhasenBez As String, ByVal KPLPhase As Integer) As String
        SetLPH2KPLPhasenBez = KPLPhasenBez
        Select Case KPLPhase
            Case 1 ' Vorplanung
                If InStr(KPLPhasenBez, "Vorplanung") > 0 Then
                    SetLPH2KPLPhasenBez = "LPH 2  " & KPLPhasenBez
                End If
            Case 2 ' Entwurfsplanung
                '2015-> nun scheint die Bezeichnung Entwurfsplanung erstmal ausgemacht zu sein. Mal schauen wie es weitergeht
                If InStr(KPLPhasenBez, "Entwurfsplanung") > 0 Then
                    SetLPH2KPLPhasenBez = "LPH 3  " & KPLPhasenBez
                End If
            ' Phase 3 and any other number fall through and keep the name as passed.
            Case 3 ' Genehmigungsplanung
        End Select
    End Function

    ''' <summary>
    ''' Because the three GlobalIs properties each compare against the single GlobalProgTypAktuell
    ''' value, exactly one of them is True at any time.
    ''' </summary>
    Public ReadOnly Property GlobalIsELE_KPL_Combi As Boolean
        Get
            Return GlobalProgTypAktuell = ProgTyp.ptIsELE_KPL_Combi
        End Get
    End Property

    Public ReadOnly Property GlobalIsKostenplanungOnly As Boolean
        Get
            Return GlobalProgTypAktuell = ProgTyp.ptIsKostenplanungOnly
        End Get
    End Property

    Public ReadOnly Property GlobalIsElementeOnly As Boolean
        Get
            Return GlobalProgTypAktuell = ProgTyp.ptIsElementeOnly
        End Get
    End Property
#End Region

#Region "Elementkatalog"
    ''' <summary>
    ''' Asks the element catalog starter to open, first through a post message and, if that message
    ''' is not taken up, by starting the executable directly. Both routes get the same parameter
    ''' string.
    ''' </summary>
    Public Sub Start_BPEleKatStarter(ByVal parBringToFront As Boolean, ByVal parErsetzenModus As Boolean, ByVal parDetailAnsicht As Boolean, ByVal parFilter As String, ByVal parDetailPositionedOn As cKoBKBNetDetail)
        Dim objPost As bp_Runtime.bp_Post = Nothing
        If objPost Is Nothing Then
            objPost = New bp_Runtime.bp_Post
        End If
        ' The parameters are key=value pairs separated by Chr(158). Receiver, bringtofront, modus
        ' and ansicht are always present; elenr is added only for an element detail.
        Dim ParamStr As String = "receiver=kostenplanung"
        If parBringToFront Then
            ParamStr = ParamStr & Chr(158) & "bringtofront=true"
        Else
            ParamStr = ParamStr & Chr(158) & "bringtofront=false"
        End If
        If parErsetzenModus Then
            ParamStr = ParamStr & Chr(158) & "modus=ersetzen"
        Else
            ParamStr = ParamStr & Chr(158) & "modus=einfuegen"
        End If
        If parDetailAnsicht Then
            ParamStr = ParamStr & Chr(158) & "ansicht=detail"
        Else
            ParamStr = ParamStr & Chr(158) & "ansicht=normal"
        End If
        Dim vTag As Object
        Dim bSendback As Boolean
        If parDetailPositionedOn IsNot Nothing Then
            Dim tmpDetail As cKoBKBNetDetail = parDetailPositionedOn
            ' Only details whose Kennung is "ELENR" pass an element number. The number is cut at
            ' its first underscore, so "1234_2" is sent as "1234".
            If tmpDetail.Kennung = "ELENR" Then
                Dim EleNr As String = tmpDetail.Nr
                If EleNr.Contains("_") Then
                    EleNr = EleNr.Substring(0, EleNr.IndexOf("_"))
                End If
                ParamStr = ParamStr & Chr(158) & "elenr=" & EleNr
            End If
        End If
        vTag = ParamStr
        bSendback = False
        ' bSendback is False before this call and is passed to PostSend, which may change it. The
        ' check below depends on the value it holds after the call.
        objPost.PostSend(bp_Runtime.enumPOST_SenderType.POST_SENDER_PROGRAM, "KOSNET", 0, bp_Runtime.enumPOST_ReceiverType.POST_RECEIVER_PROGRAM, "bpEleStarter".ToUpper, 0, bp_Runtime.enumPOST_MessageType.POST_MESSAGE_COMMAND, 0, False, "", "", vTag, bp_Runtime.enumCLIP_StorageArea.CLIP_LOCAL, bSendback, False)
        Try
            ' The executable is started only when bSendback is still False after PostSend. A start
            ' failure shows a message only on a development machine.
            If Not bSendback Then
                Process.Start(FunktionenNET.GetEXEmitPfad("bpEleStarter.exe"), ParamStr)
            End If
        Catch ex As Exception
            If FunktionenNET.bIstEntwicklungNET Then
                MsgBox("frmStart -> mnuElementeEinfuegen_Click -> Fehler beim Starten des ElementKataloges", MsgBoxStyle.SystemModal, "bIstEntwicklung")
            End If
        Finally
            If objPost IsNot Nothing Then
                ' The COM object is released explicitly in Finally so that its reference does not
                ' outlive this call.
                If Marshal.IsComObject(objPost) Then Marshal.ReleaseComObject(objPost)
                objPost = Nothing
            End If
        End Try
    End Sub
#End Region

#Region "Ansichten"
    ''' <summary>
    ''' Returns five stored view strings, keys "C1FlexGridCDAnsicht1" to "...5" under GlobalAppName.
    ''' Array index 0 holds view 1, and a view that was never saved comes back as "".
    ''' </summary>
    Public Function GetAnsichtenC1FlexGridClassicDetail() As String()
        Dim Ansichten(4) As String
        Ansichten(0) = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "C1FlexGridCDAnsicht1", "")
        Ansichten(1) = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "C1FlexGridCDAnsicht2", "")
        Ansichten(2) = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "C1FlexGridCDAnsicht3", "")
        Ansichten(3) = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "C1FlexGridCDAnsicht4", "")
        Ansichten(4) = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "C1FlexGridCDAnsicht5", "")
        Return Ansichten
    End Function
    ''' <summary>
    ''' Stores view parAnsichtNr and keeps the "AktuelleAnsicht" marker in step with it. The current
    ''' marker is read before anything is written.
    ''' </summary>
    Public Sub SetAnsichtenC1FlexGridClassicDetail(ByVal parAnsichtNr As Integer, ByVal parAnsichtValueStr As String)
        Dim AktuelleAnsichtstr As String = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "AktuelleAnsicht", "").ToString()
        Dim AktuelleAnsicht As Integer = 0
        ' A missing or non-numeric marker counts as 0.
        If Not Integer.TryParse(AktuelleAnsichtstr, AktuelleAnsicht) Then
            AktuelleAnsicht = 0
        End If
        ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "C1FlexGridCDAnsicht" & parAnsichtNr, parAnsichtValueStr)
        ' Saving a non-empty view makes it the current one. Saving an empty value clears the
        ' marker only if it pointed at this view: with current 3, clearing view 3 empties the
        ' marker, while clearing view 2 leaves 3 in place.
        If parAnsichtValueStr <> "" Then
            ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "AktuelleAnsicht", parAnsichtNr)
        Else
            If AktuelleAnsicht = parAnsichtNr Then
                ModBpIniNET.Bechwin_Schreiben(GlobalAppName, "AktuelleAnsicht", "")
            End If
        End If
    End Sub
#End Region

#Region "Dimension"
    ''' <summary>
    ''' Shows all dimensions, sorted by [Dimension], in a read-only choice dialog and returns the
    ''' chosen one. It returns Nothing when there are no rows or the dialog returns no positive
    ''' RetID.
    ''' </summary>
    Public Function dimensionAuswahlGlobal() As cKoDimensionen
        Dim dimensionAuswahlGlobalR As cKoDimensionen = Nothing
        Dim tmpColl As Collection
        Dim Dimensionliste As New Collection


        Dim sWhere As String = ""
        Dim sSortOrderMember As String = "[Dimension]"
        Dim obj As New cKoDimensionen
        tmpColl = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(obj.FullDatabaseName, obj.GetType, sWhere, sSortOrderMember, Nothing, Nothing)


        Dimensionliste.Clear()
        For Each DimensionLauf As cKoDimensionen In tmpColl
            ' Rows with ID 0 or less are left out. The "I" plus ID key lets the dialog's RetID be
            ' turned straight back into the loaded object below.
            If DimensionLauf.ID > 0 Then
                Dimensionliste.Add(DimensionLauf, ("I" & DimensionLauf.ID), Nothing, Nothing)
            End If
        Next


        If Dimensionliste.Count > 0 Then
            Dim DimensionAuswahlFrm As New frmAuswahl
            DimensionAuswahlFrm.bWithEdit = False
            DimensionAuswahlFrm.bWithDelete = False
            DimensionAuswahlFrm.bWithNeu = False
            DimensionAuswahlFrm.typeOfObjects = GetType(cKoDimensionen)
            DimensionAuswahlFrm.CollOfSingleDBObjects = Dimensionliste
            DimensionAuswahlFrm.ShowDialog()
            If DimensionAuswahlFrm.RetID > 0 Then
                dimensionAuswahlGlobalR = CType(Dimensionliste("I" & DimensionAuswahlFrm.RetID), cKoDimensionen)
            End If
        End If
        Return dimensionAuswahlGlobalR
    End Function
#End Region

#Region "Positionstyp"
    ''' <summary>
    ''' Like dimensionAuswahlGlobal, but for position types sorted by [Posart]. Editing is allowed
    ''' in the dialog, and the row whose Posart equals parPosArtToPositionTo is preselected.
    ''' </summary>
    Public Function PositionsTypAuswahlGlobal(parPosArtToPositionTo As String) As cKoGAEB
        Dim PositionsTypAuswahlGlobalR As cKoGAEB = Nothing
        Dim tmpColl As Collection
        Dim PosTypenliste As New Collection

        Dim iID As Integer = 0

        Dim sWhere As String = ""
        Dim sSortOrderMember As String = "[Posart]"
        Dim Obj As New cKoGAEB
        tmpColl = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(Obj.FullDatabaseName, Obj.GetType, sWhere, sSortOrderMember, Nothing, Nothing)

        PosTypenliste.Clear()
        For Each PosTypeLauf As cKoGAEB In tmpColl
            If PosTypeLauf.ID > 0 Then
                PosTypenliste.Add(PosTypeLauf, "I" & CStr(PosTypeLauf.ID), Nothing, Nothing)
                ' If several rows share that Posart, the last one in sort order is the one
                ' preselected. With no match, iID stays 0.
                If PosTypeLauf.Posart = parPosArtToPositionTo Then
                    iID = PosTypeLauf.ID
                End If
            End If
        Next

        If PosTypenliste.Count > 0 Then
            Dim PosTypAuswahlFrm As New frmAuswahl
            PosTypAuswahlFrm.bWithEdit = True
            PosTypAuswahlFrm.bWithDelete = False
            PosTypAuswahlFrm.bWithNeu = False
            PosTypAuswahlFrm.lIDToPositionTo = iID
            PosTypAuswahlFrm.typeOfObjects = GetType(cKoGAEB)
            PosTypAuswahlFrm.CollOfSingleDBObjects = PosTypenliste
            PosTypAuswahlFrm.ShowDialog()
            If PosTypAuswahlFrm.RetID > 0 Then
                PositionsTypAuswahlGlobalR = CType(PosTypenliste("I" & PosTypAuswahlFrm.RetID), cKoGAEB)
            End If
        End If
        Return PositionsTypAuswahlGlobalR
    End Function
#End Region

#Region "Kostengruppe"
    ''' <summary>
    ''' Loads the cost group head named parKostenGRPName and offers its detail rows in a dialog; the
    ''' "LB" head gets its own icon. A custom title replaces the default only when it is not empty,
    ''' and preselection happens only for a positive ID.
    ''' </summary>
    Public Function kostengruppenAuswahlWahl(ByVal parKostenGRPName As String, parFrmTitle As String, parIDtoPosition As Integer) As cKoKostenGrpDetail
        Dim kostengruppenAuswahlR As cKoKostenGrpDetail = Nothing
        Dim tmpKoKostenGrpHead As New cKoKostenGrpHead
        tmpKoKostenGrpHead.Name = parKostenGRPName
        tmpKoKostenGrpHead.Laden()

        Dim tmpColl As New Collection
        For Each tmpKoKostenGrpDetail As cKoKostenGrpDetail In tmpKoKostenGrpHead.KoKostenGrpDetailCol
            ' Collection.Add raises an error on a duplicate key, so the detail IDs within one head
            ' must be unique.
            tmpColl.Add(tmpKoKostenGrpDetail, "I" & tmpKoKostenGrpDetail.ID)
        Next

        If tmpColl.Count > 0 Then
            Dim KoGruAuswahlFrm As New frmAuswahl
            If parKostenGRPName = "LB" Then
                KoGruAuswahlFrm.Icon = My.Resources.frm_AuswahlLB
            Else
                KoGruAuswahlFrm.Icon = My.Resources.frm_kg
            End If
            KoGruAuswahlFrm.bWithEdit = False
            KoGruAuswahlFrm.bWithDelete = False
            KoGruAuswahlFrm.bWithNeu = False
            ' Several rows can be selected in the dialog, but only the single row named by RetID
            ' is returned.
            KoGruAuswahlFrm.bWithMultilineSelect = True
            If parFrmTitle <> "" Then
                KoGruAuswahlFrm.Text = parFrmTitle
            End If
            If parIDtoPosition > 0 Then
                KoGruAuswahlFrm.lIDToPositionTo = parIDtoPosition
            End If
            KoGruAuswahlFrm.typeOfObjects = GetType(cKoKostenGrpDetail)
            KoGruAuswahlFrm.CollOfSingleDBObjects = tmpColl
            KoGruAuswahlFrm.ShowDialog()
            If KoGruAuswahlFrm.RetID > 0 Then
                kostengruppenAuswahlR = CType(tmpColl("I" & KoGruAuswahlFrm.RetID), cKoKostenGrpDetail)
            End If
        End If
        Return kostengruppenAuswahlR
    End Function
#End Region

#Region "Projekt"
    ''' <summary>
    ''' Offers projects for a single choice and returns the chosen project fully loaded by ID, or
    ''' Nothing.
    ''' </summary>
    Public Function projektAuswahlSingleGlobal(ByVal parAlle As Boolean, ByVal parIDToPositionTo As Integer) As cBaseProjekt
        Dim projektAuswahlSingleR As cBaseProjekt = Nothing
        Dim iProjektID As Integer = 0
        Dim tmpHash As List(Of Hashtable)

        Dim tmpProjekt As New cBaseProjekt
        Dim SelectProjektSql As String = ""
        ' With parAlle every project is listed. Otherwise only projects with at least one BKBNet
        ' row are listed, and DISTINCT removes the repeats that the join produces.
        If parAlle Then
            SelectProjektSql = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez " &
                                     "FROM [Projekt] " &
                                     "ORDER BY [Projekt].[ProNr]"
        Else
            SelectProjektSql = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez " &
                                     "FROM [Projekt] INNER JOIN [BKBNet] ON [BKBNet].[ProjektID] = [Projekt].[ID] " &
                                     "ORDER BY [Projekt].[ProNr]"
        End If

        tmpHash = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(tmpProjekt.FullDatabaseName, SelectProjektSql)

        If tmpHash.Count > 0 Then
            Dim KoPRjAuswahlFrm As New frmAuswahl()
            KoPRjAuswahlFrm.typeOfObjects = tmpProjekt.GetType()
            KoPRjAuswahlFrm.bWithMultilineSelect = False
            ' The dialog gets plain rows rather than objects; typeOfObjects still tells it which
            ' type the rows describe.
            KoPRjAuswahlFrm.CollOfHashtable = tmpHash
            KoPRjAuswahlFrm.lIDToPositionTo = parIDToPositionTo
            KoPRjAuswahlFrm.ShowDialog()
            iProjektID = KoPRjAuswahlFrm.RetID
            If iProjektID > 0 Then
                projektAuswahlSingleR = New cBaseProjekt
                projektAuswahlSingleR.ID = iProjektID
                projektAuswahlSingleR.Laden()
            End If
        End If
        Return projektAuswahlSingleR
    End Function

    ''' <summary>
    ''' Multi-select version of projektAuswahlSingleGlobal. It returns a Collection of loaded
    ''' projects, which is empty rather than Nothing when nothing is chosen.
    ''' </summary>
    Public Function projektAuswahlMultiGlobal(parAlle As Boolean, ByVal parIDToPositionTo As Integer) As Collection
        Dim projektAuswahlMultiR As New Collection

        Dim tmpHash As List(Of Hashtable)
        Dim tmpProjekt As New cBaseProjekt
        Dim SelectProjektSql As String = ""
        If parAlle Then
            SelectProjektSql = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez " &
                                     "FROM [Projekt] " &
                                     "ORDER BY [Projekt].[ProNr]"
        Else
            SelectProjektSql = "SELECT DISTINCT [Projekt].[ID] AS ID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez " &
                                     "FROM [Projekt] INNER JOIN [BKBNet] ON [BKBNet].[ProjektID] = [Projekt].[ID] " &
                                     "ORDER BY [Projekt].[ProNr]"
        End If

        tmpHash = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(tmpProjekt.FullDatabaseName, SelectProjektSql)


        If tmpHash.Count > 0 Then
            Dim ProjektAuswahlFrm As New frmAuswahl()
            ProjektAuswahlFrm.typeOfObjects = tmpProjekt.GetType()
            ProjektAuswahlFrm.bWithMultilineSelect = True
            ProjektAuswahlFrm.CollOfHashtable = tmpHash
            ProjektAuswahlFrm.lIDToPositionTo = parIDToPositionTo
            ProjektAuswahlFrm.ShowDialog()
            ' RetID only confirms that a choice was made; the actual selection comes from the
            ' comma-separated RetIDs.
            If ProjektAuswahlFrm.RetID > 0 Then
                Dim IDListStr As String = ProjektAuswahlFrm.RetIDs.Trim()
                If IDListStr <> "" Then
                    Dim strArr() As String = IDListStr.Split(","c)
                    For Each strID As String In strArr
                        Dim tmpID As Integer = 0
                        ' Parts that do not parse or are not positive are skipped. Surrounding
                        ' spaces are accepted, so "12, 7,x" yields projects 12 and 7.
                        If Integer.TryParse(strID, tmpID) Then
                            If tmpID > 0 Then
                                Dim tmpProjekt2 As New cBaseProjekt
                                tmpProjekt2.ID = tmpID
                                tmpProjekt2.Laden()
                                ' A project is kept only if its ID is still positive after Laden.
                                If tmpProjekt2.ID > 0 Then
                                    projektAuswahlMultiR.Add(tmpProjekt2)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Return projektAuswahlMultiR
    End Function

    ''' <summary>
    ''' Lets the user pick comparison estimates, which are BKBNet rows with bVergl = -1, and returns
    ''' the dialog's RetIDs text. parRetBezugsgroesse is passed into the dialog and comes back with
    ''' the dialog's value.
    ''' </summary>
    Public Function projektAuswahlVergleichsprojekt(parSchaetzTyp As String, parMultiSelect As Boolean, ByRef parRetBezugsgroesse As String) As String

        Dim RetIdString As String = ""

        Dim tmpHash As List(Of Hashtable)
        Dim WhereStatement = ""
        Dim tmpProjekt As New cBaseProjekt
        Dim SelectVergleichsProjektSql As String = ""
        Dim Schaetzname As String = ""
        ' An empty type or "ALLE" lists comparison estimates of every type. Any other type filters
        ' on NachLBoderDIN, with single quotes doubled, and adds the type's display name, in
        ' quotes, to the dialog title.
        If parSchaetzTyp = "" Or parSchaetzTyp = "ALLE" Then
            WhereStatement = "WHERE [BKBNet].[bVergl] = -1 "
        Else
            WhereStatement = "WHERE [BKBNet].[bVergl] = -1 AND [BKBNet].[NachLBoderDIN] = '" & parSchaetzTyp.Replace("'", "''") & "' "
            Schaetzname = "'" & cKoKostenGrpHead.GetAnzeigeNameFromName(parSchaetzTyp) & "'"
        End If
        SelectVergleichsProjektSql = "SELECT DISTINCT [Projekt].[ID] AS ID, " &
                                                    "[Projekt].[ProNr] AS ProNr, " &
                                                    "[Projekt].[ProBez] AS ProBez, " &
                                                    "[BKBNet].[ID] AS BKBNetID, " &
                                                    "[BKBNet].[bVergl] AS bVergl, " &
                                                    "[BKBNet].[NachLBoderDIN] AS NachLBoderDIN " &
                                                    "FROM [Projekt] INNER JOIN [BKBNet] ON [BKBNet].[ProjektID] = [Projekt].[ID] " &
                                                    WhereStatement &
                                                    "ORDER BY [BKBNet].[NachLBoderDIN], [Projekt].[ProNr]"

        tmpHash = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(tmpProjekt.FullDatabaseName, SelectVergleichsProjektSql)


        ' Each row is one BKBNet entry, so a project with several comparison estimates appears
        ' once per estimate.
        If tmpHash.Count > 0 Then
            Dim ProjektAuswahlFrm As New frmAuswahl()
            ProjektAuswahlFrm.typeOfObjects = tmpProjekt.GetType()
            ProjektAuswahlFrm.bWithMultilineSelect = parMultiSelect
            ProjektAuswahlFrm.Text = Trt("Vergleichsprojektauswahl") & " " & Schaetzname
            ProjektAuswahlFrm.CollOfHashtable = tmpHash
            ProjektAuswahlFrm.RetBezugsKenngroesse = parRetBezugsgroesse
            ProjektAuswahlFrm.ShowDialog()

            RetIdString = ProjektAuswahlFrm.RetIDs
            parRetBezugsgroesse = ProjektAuswahlFrm.RetBezugsKenngroesse
        Else
            ' When no rows are found, the result is "-1" and the reference value is cleared,
            ' without showing the dialog.
            RetIdString = "-1"
            parRetBezugsgroesse = ""
        End If

        Return RetIdString
    End Function
#End Region

#Region "Pfade"
    ''' <summary>
    ''' Returns "" when no current project is set.
    ''' </summary>
    Public Function getProjektDirOfKoProjektAktuell() As String
        Dim strR As String = ""
        If KoProjektAktuell IsNot Nothing Then
            strR = KoProjektAktuell.ProjektDir
        End If
        Return strR
    End Function
#End Region

#Region "Window - Form - Pos und Größe"
    ''' <summary>
    ''' Window layout is stored under section "FORMSIZE\" plus the upper-cased GlobalAppName, with
    ''' the form's Name as the key. Save and load must therefore use the same form name.
    ''' </summary>
    Public Sub LoadWindowPosKPL(ByVal parForm As Form)
        Dim strLayoutWerte As String = ModBpIniNET.Bechwin_Eintrag("FORMSIZE\" & GlobalAppName.ToUpper, parForm.Name, "")
        ModBpIniNET.LoadSettingStringToForm(parForm, strLayoutWerte)
    End Sub

    Public Sub SaveWindowPosKPL(ByVal parForm As Form)
        ' Nothing is saved while the form is minimized, so the last normal layout stays stored.
        If parForm.WindowState <> FormWindowState.Minimized Then
            Dim KomponentenLayoutStr As String = ModBpIniNET.BuildSettingsStringOfForm(parForm)
            ModBpIniNET.Bechwin_Schreiben("FORMSIZE\" & GlobalAppName.ToUpper, parForm.Name, KomponentenLayoutStr)
        End If
    End Sub

#End Region

#Region "HatEigeneKGs"
    ''' <summary>
    ''' Returns True when at least one cost group head has [VonKunde] = TRUE. A Nothing or empty
    ''' result gives False.
    ''' </summary>
    Public Function HatEigeneKGs() As Boolean
        Dim HatEigeneKGsR As Boolean = False
        Dim collOfKoKostenGrpHead As Collection
        Dim tmpMBWhere As String = "[VonKunde] = TRUE"
        Dim tmpMBSortOrder As String = ""
        Dim ObjKoKostenGrpHead As New cKoKostenGrpHead
        Dim tmpProps As New Collection
        ' The property list passed to the query holds only the key "BEZEICHNUNG".
        tmpProps.Add(Nothing, "Bezeichnung".ToUpper)
        collOfKoKostenGrpHead = Qualevia.Allgemein.DB.BPDBEngine.GetObjectResultColl(ObjKoKostenGrpHead.FullDatabaseName, ObjKoKostenGrpHead.GetType, tmpMBWhere, tmpMBSortOrder, tmpProps, Nothing)

        If collOfKoKostenGrpHead IsNot Nothing Then
            If collOfKoKostenGrpHead.Count > 0 Then
                HatEigeneKGsR = True
            End If
        End If
        Return HatEigeneKGsR
    End Function
#End Region

#Region "markDeMarkFixedCol"
    ''' <summary>
    ''' Puts parBitmap into the last fixed column, either for every data row or only for the rows of
    ''' the given details. With no fixed columns, nothing changes.
    ''' </summary>
    Public Sub markDeMarkFixedColForDetailsInGrid(ByVal parFlex As C1FlexGridClassic, ByVal parCollectionOfKoBKBNetDetails As Collection, ByVal parBitmap As Bitmap, Optional ByVal parSetSelected As Boolean = False)
        With parFlex
            Dim ColIdx As Integer = .FixedCols - 1
            If ColIdx >= 0 Then
                ' A Nothing collection means every row from FixedRows to the last row, not zero
                ' rows.
                If parCollectionOfKoBKBNetDetails Is Nothing Then
                    ' alle markieren
                    For RowIdx As Integer = .FixedRows To .Rows - 1
                        .Cell(CellPropertySettings.flexcpPicture, RowIdx, ColIdx) = parBitmap
                    Next
                Else
                    ' einzelne Details markieren
                    For Each tmpKoBKBNetDetail As cKoBKBNetDetail In parCollectionOfKoBKBNetDetails
                        If tmpKoBKBNetDetail IsNot Nothing Then
                            Dim suchString As String = "D" & tmpKoBKBNetDetail.ID.ToString
                            ' The row is looked up by the text "D" plus the detail ID. A detail
                            ' with no matching row gives a cell that IsCellValid rejects, so that
                            ' detail is skipped.
                            Dim RowIdx As Integer = .FindRow(suchString)
                            If parFlex.IsCellValid(RowIdx, ColIdx) Then
                                ' With parSetSelected, each marked row becomes the cursor row and
                                ' is scrolled into view, so with several details the last one
                                ' found ends up selected.
                                If parSetSelected Then
                                    parFlex.Row = RowIdx
                                    ModC1FlexNetC.Flex_MakeRowVisible(parFlex, RowIdx)
                                End If
                                .Cell(CellPropertySettings.flexcpPicture, RowIdx, ColIdx) = parBitmap
                            End If
                        End If
                    Next
                End If
            End If
        End With
    End Sub
#End Region

#Region "Preisspalte und kalkpreis"


    ''' <summary>
    ''' Returns the price column from key "StmTxtPreisSpalte", with 1 as the default.
    ''' </summary>
    Public Function getPreisSpalteFromINI() As Int16
        Dim RetVal As Int16 = 1
        Try
            Dim TmpStr As String = ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "StmTxtPreisSpalte", "1")
            If IsNumeric(TmpStr) Then
                ' Only numeric text is parsed. The Decimal is narrowed to Int16, and a value
                ' outside Int16 raises an error that the Catch absorbs, keeping 1.
                RetVal = Decimal.Parse(TmpStr)
            End If
        Catch ex As Exception
            If FunktionenNET.bIstEntwicklungNET Then
                MsgBox("getPreisSpalteFromINI -> Exception: " & ex.Message, MsgBoxStyle.SystemModal, "bIstEntwicklung")
            End If
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' CBool turns "0" into False and "-1", "1" or "True" into True. Text it cannot convert raises
    ''' an error, and the result then stays False.
    ''' </summary>
    Public Function getKalkPreisWantedFromINI() As Boolean
        Dim RetVal As Boolean = False
        Try
            RetVal = CBool(ModBpIniNET.Bechwin_Eintrag(GlobalAppName, "TakeKalkPreis", 0))
        Catch ex As Exception
            If FunktionenNET.bIstEntwicklungNET Then
                MsgBox("getKalkPreisWantedFromINI -> Exception: " & ex.Message, MsgBoxStyle.SystemModal, "bIstEntwicklung")
            End If
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Reads PreisSpalte from the first LBInfo row of the given database. An empty table, a NULL, a
    ''' value of 0 or less, or any error gives 1.
    ''' </summary>
    Public Function getPreisSpalteFromLBInfo(ByVal parFullDBName As String) As Int16
        Dim Retval As Int16 = 1
        Try
            Dim SelectQuery As String = "SELECT PreisSpalte FROM LBInfo"
            Dim tmpDBInfo As List(Of Hashtable) = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(parFullDBName, SelectQuery)
            If tmpDBInfo.Count > 0 Then
                ' Columns are looked up by their upper-cased names, as every other read of
                ' SetUpSELECT rows in this module does.
                If Not (IsDBNull(tmpDBInfo.Item(0).Item("PreisSpalte".ToUpper))) Then
                    Dim tmpPreisSpalte As Int16 = CShort(tmpDBInfo.Item(0).Item("PreisSpalte".ToUpper))
                    If tmpPreisSpalte > 0 Then
                        Retval = tmpPreisSpalte
                    End If
                End If
            End If
        Catch ex As Exception
            If FunktionenNET.bIstEntwicklungNET Then
                MsgBox("getPreisSpalteFromLBInfo -> Exception: " & ex.Message, MsgBoxStyle.SystemModal, "bIstEntwicklung")
            End If
        End Try

        Return Retval
    End Function

#End Region

    ''' <summary>
    ''' Turns Nothing into ""; any other string is returned unchanged.
    ''' </summary>
    Public Function FeldStr(ByVal parString As String) As String
        FeldStr = ""
        FeldStr = IIf(parString Is Nothing, "", parString).ToString()
    End Function

#Region "Sch hochholen"

    ''' <summary>
    ''' Lists the estimates (BKBNet rows with their project) that the user may read, lets the user
    ''' choose, and returns a Collection of cKoProjekt objects. Each project is loaded with only the
    ''' chosen estimates and is kept only if it has at least one.
    ''' </summary>
    Public Function schaetzungsAuswahlGlobal(ByVal parProIdsSepByKomma As String, ByVal parBKBNetIDsSepByKomma As String, parWithBKBNetVGL As Boolean, ByVal parNachLBoderDINSepByKomma As String, parWithMultiselect As Boolean, ByVal parIDToPositionTo As Integer) As Collection
        Dim schaetzungsAuswahlR As New Collection
        Dim tmpHash As New List(Of Hashtable)

        Dim where As String = ""
        Dim sql As String = ""
        ' The join condition holds a placeholder that is replaced below, so the type filter ends
        ' up inside ON rather than in WHERE.
        sql = "SELECT [Projekt].[ID] AS ProID, [Projekt].[ProNr] AS ProNr, [Projekt].[ProBez] AS ProBez, [BKBNet].[ID] AS BKBNetID, [BKBNet].[Bezeichnung] AS BKBNetBezeichnung, [BKBNet].[NachLBoderDIN] AS BKBNetNachLBoderDIN, [BKBNet].[LfdNr] AS BKBNetLfdNr, [BKBNet].[bVergl] AS BKBNetbVergl " &
              "FROM [Projekt] INNER JOIN [BKBNet] ON (([Projekt].[ID] = [BKBNet].[ProjektId])$$$ZUSATZJOINPLATZHALTER$$$) "

        Dim ZusatzJoin As String = ""
        ' Each comma-separated type is wrapped in single quotes unless it already has them, and
        ' the pieces are joined with no separator. Replacing "''" with "','" then inserts the
        ' commas: "LB,DIN276" becomes "'LB''DIN276'" and then "'LB','DIN276'".
        If parNachLBoderDINSepByKomma <> "" Then
            Dim strArr1 As String = parNachLBoderDINSepByKomma
            Dim strArr2() As String = strArr1.Split(","c)
            strArr1 = ""
            For Each strA As String In strArr2
                Dim tmpstrA As String = strA
                If Not tmpstrA.StartsWith("'") Then
                    tmpstrA = "'" & tmpstrA
                End If
                If Not tmpstrA.EndsWith("'") Then
                    tmpstrA = tmpstrA & "'"
                End If
                strArr1 = strArr1 & tmpstrA
            Next
            strArr1 = strArr1.Replace("''", "','")
            ZusatzJoin = " AND ([BKBNet].[NachLBoderDIN] IN (" & strArr1 & "))"
        End If
        sql = sql.Replace("$$$ZUSATZJOINPLATZHALTER$$$", ZusatzJoin)


        Dim ArchivierteProjekteNichtAnzeigen As String = ""
        Dim ArchivierteProjekteNichtAnzeigenBool As Boolean = False
        ' A section "Projektfilter" value other than "0" for "NurAktivStatus" also hides projects
        ' with Projektstatus = 0.
        If ModBpIniNET.Bechwin_Eintrag("Projektfilter", "NurAktivStatus", 0) <> "0" Then
            ArchivierteProjekteNichtAnzeigenBool = True
        End If
        If ArchivierteProjekteNichtAnzeigenBool Then
            ArchivierteProjekteNichtAnzeigen = " AND NOT (Projektstatus = 0) "
        End If

        Dim whereProSeit As String = ""
        ' Under a student licence only projects with [Gesichert] = -1 are listed; otherwise the
        ' Gesichert/Archiviert condition below applies.
        If modLicenseServerNET.IsStudent Then
            whereProSeit = " AND ([Projekt].[Gesichert] = -1)"
        Else
            whereProSeit = " AND ([Projekt].[Gesichert] = 0 OR [Projekt].[Archiviert] IS NULL)"
        End If
        Dim whereProID As String = ""
        ' Project and BKBNet IDs are inserted as given, so these parameters must already be
        ' comma-separated number lists.
        If parProIdsSepByKomma <> "" Then
            whereProID = " AND ([Projekt].[ID] IN (" & parProIdsSepByKomma & "))"
        End If
        Dim whereBkbNetID As String = ""
        If parBKBNetIDsSepByKomma <> "" Then
            whereBkbNetID = " AND ([BKBNet].[ID] IN (" & parBKBNetIDsSepByKomma & "))"
        End If
        Dim whereBkbNetVGL As String = ""
        ' Comparison estimates are excluded unless parWithBKBNetVGL is set; a NULL bVergl counts
        ' as not a comparison.
        If Not parWithBKBNetVGL Then
            whereBkbNetVGL = " AND (([BKBNet].[bVergl] = 0) OR ([BKBNet].[bVergl] IS NULL))"
        End If

        ' Archived projects are always left out. The results are sorted by project number and then
        ' by the estimate's running number.
        sql = sql & "WHERE ([Projekt].[Archiviert] = 0 OR [Projekt].[Archiviert] IS NULL) " & ArchivierteProjekteNichtAnzeigen & whereProSeit & whereProID & whereBkbNetID & whereBkbNetVGL
        sql = sql & " ORDER BY [Projekt].[ProNr], [BKBNet].[LfdNr]"

        Dim tmpIniBereich As String = "Projekt"
        Dim tmpF As Boolean = False
        ' This query runs against PROJEKT.BP3DB in the folder that the INI section "Projekt"
        ' gives.
        Dim LongDbName As String = ModBpIniNET.WinPfad(tmpIniBereich, tmpF) & "PROJEKT.BP3DB"
        Dim tmpHash0 As List(Of Hashtable) = Nothing
        tmpHash0 = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(LongDbName, sql)

        ' The permission dictionary is filled for "KPL" only once, when it is still empty.
        If modUserVerwLoginNET.dicUserBerechtigungen.Count = 0 Then
            modUserVerwLoginNET.Fill_dicUserBerechtigungen("KPL", Nothing)
        End If

        For Each hashRow As Hashtable In tmpHash0
            Dim ProNrAktuell As String = CStr(hashRow.Item("ProNr".ToUpper))
            Dim bLeseBerechtigungPR As Boolean = modUserVerwLoginNET.UserHatLeseBerechtigungFromDic("PR", ProNrAktuell, Nothing, False)
            Dim bLeseBerechtigungKS As Boolean = modUserVerwLoginNET.UserHatLeseBerechtigungFromDic("KS", ProNrAktuell, Nothing, False)

            ' A row is kept only when the user has read permission for both "PR" and "KS" on that
            ' project number.
            If bLeseBerechtigungPR Then
                If bLeseBerechtigungKS Then
                    tmpHash.Add(hashRow)
                End If
            End If
        Next

        Dim BKBNetObj As New cKoBKBNet
        If tmpHash.Count > 0 Then
            Dim KoPRjAuswahlFrm As New frmAuswahl()
            KoPRjAuswahlFrm.typeOfObjects = BKBNetObj.GetType()
            KoPRjAuswahlFrm.bWithMultilineSelect = parWithMultiselect
            KoPRjAuswahlFrm.CollOfHashtable = tmpHash
            KoPRjAuswahlFrm.lIDToPositionTo = parIDToPositionTo
            KoPRjAuswahlFrm.ShowDialog()
            If KoPRjAuswahlFrm.RetID > 0 Then
                Dim BKBNetIDsStr As String = KoPRjAuswahlFrm.RetIDs.Trim
                ' parIDToPositionTo is treated as a BKBNet ID and always added to the chosen list.
                ' Wrapping both in commas avoids partial matches: for "5,12" and ID 12 the text
                ' ",5,12," already contains ",12,", so nothing is added, while ID 1 gives
                ' "5,12,1".
                If parIDToPositionTo > 0 Then
                    Dim test As String = "," & BKBNetIDsStr & ","
                    If Not test.Contains("," & parIDToPositionTo & ",") Then
                        BKBNetIDsStr = BKBNetIDsStr & "," & parIDToPositionTo.ToString()
                    End If
                End If
                Dim tmpSql As String = ""
                ' Finds each distinct project that owns one of the chosen estimates, so each
                ' project is loaded only once.
                tmpSql = "SELECT DISTINCT [Projekt].[ID] AS PROID FROM [Projekt] INNER JOIN [BKBNet] ON ([Projekt].[ID] = [BKBNet].[ProjektId])"
                tmpSql = tmpSql & " WHERE [BKBNet].[ID] IN (" & BKBNetIDsStr & ")"
                Dim tmpHash2 As List(Of Hashtable) = Nothing
                tmpHash2 = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(LongDbName, tmpSql)
                For Each hashRow2 As Hashtable In tmpHash2
                    Dim tmpPROID As Integer
                    tmpPROID = CInt(hashRow2.Item("PROID".ToUpper))
                    Dim tmpKoProjekt As New cKoProjekt
                    tmpKoProjekt.ID = tmpPROID
                    ' Laden receives the type filter and the ID list so that the project holds
                    ' only the matching, chosen estimates.
                    tmpKoProjekt.Laden(parNachLBoderDINSepByKomma, BKBNetIDsStr)
                    If tmpKoProjekt.ID > 0 Then
                        If tmpKoProjekt.KoBKBNetCol.Count > 0 Then
                            schaetzungsAuswahlR.Add(tmpKoProjekt)
                        End If
                    End If
                Next
            End If
        End If
        Return schaetzungsAuswahlR
    End Function

#End Region

#Region "Kostenplanung 2 mal"

    ''' <summary>
    ''' The running process is counted by GetProcessesByName too, so "already running" means more
    ''' than one process named GlobalAppName. That name must already be set by
    ''' SetGlobalProgTypAktuell.
    ''' </summary>
    Public Function IsInstance_AlreadyRunning() As Boolean
        Dim colP As Process() = Process.GetProcessesByName(GlobalAppName)
        Dim IsAlreadyRunning As Boolean = False
        If colP.Length > 1 Then
            IsAlreadyRunning = True
        End If
        Return IsAlreadyRunning
    End Function
#End Region

#Region "Mehrwertsteuersatz"

    ''' <summary>
    ''' Takes the VAT rate from three sources, each overriding the one before: GLOBAL_MWST_SATZ,
    ''' then "MWST" in section "Allg-Opts", then the project's ProMwst. For example, an INI value of
    ''' 16 and a project value of 7 give 7.
    ''' </summary>
    Public Function GetMWSTSatz(ByVal parProNr As String) As Double
        Dim retval As Double = GLOBAL_MWST_SATZ
        Try
            Dim tmpMWSTIni As Double = 0.0
            ' TryParse uses the current culture, and text it cannot read leaves the constant in
            ' place.
            If Double.TryParse(ModBpIniNET.Bechwin_Eintrag("Allg-Opts", "MWST", "19"), tmpMWSTIni) Then
                retval = tmpMWSTIni
            End If

            ' The project is consulted only for a non-blank project number; single quotes are
            ' doubled for the query.
            If parProNr IsNot Nothing AndAlso parProNr.Trim <> "" Then
                Dim query As String = "SELECT ProMwst AS PROMWST FROM Projekt WHERE ProNr = '" & parProNr.Replace("'", "''") & "'"
                Dim tmpBaseProjekt As New cBaseProjekt
                Dim tmpHash As List(Of Hashtable) = Nothing
                tmpHash = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(tmpBaseProjekt.FullDatabaseName, query)
                If tmpHash IsNot Nothing AndAlso tmpHash.Count > 0 Then
                    Dim hashrow1 As Hashtable = tmpHash(0)
                    ' A missing or NULL ProMwst keeps the rate found so far.
                    If hashrow1.Item("PROMWST") IsNot Nothing AndAlso Not IsDBNull(hashrow1.Item("PROMWST")) Then
                        retval = CDbl(hashrow1.Item("PROMWST"))
                    End If
                End If
            End If
        Catch ex As Exception
            ' On an error, the rate found so far is returned, and the message appears only in
            ' design mode.
            If modDebug.IsDesignNET Then
                MsgBox("GetMWSTSatz -> Fehler beim bestimmen de3r Mehrwertsteuer", MsgBoxStyle.SystemModal, "Fehler")
            End If
        End Try

        Return retval
    End Function
#End Region

#Region "Post Send"
    ''' <summary>
    ''' Sends one post message through a new bp_Post object and passes every argument by reference,
    ''' so changes made by PostSend, such as to bSendback, reach the caller. It returns False only
    ''' when creating or sending raises an error.
    ''' </summary>
    Function clsPost_PostSend(ByRef eSenderType As bp_Runtime.enumPOST_SenderType,
                          ByRef sSenderSubType As String,
                          ByRef lSenderIdhwnd As Int32,
                          ByRef ReceiverType As bp_Runtime.enumPOST_ReceiverType,
                          ByRef sReceiverSubType As String,
                          ByRef lReceiverId As Int32,
                          ByRef eMessageType As bp_Runtime.enumPOST_MessageType,
                          ByRef lMessageId As Int32,
                          ByRef bMessageToNetwork As Boolean,
                          ByRef sDbSource As String,
                          ByRef sDB_IdList As String,
                          ByRef vTag As Object,
                          ByRef bSendback As Boolean) As Boolean
        Dim objPost As bp_Runtime.bp_Post = Nothing
        Dim bRet As Boolean = True
        Try
            objPost = New bp_Runtime.bp_Post
            If objPost IsNot Nothing Then
                objPost.PostSend(eSenderType, sSenderSubType, lSenderIdhwnd, ReceiverType, sReceiverSubType, lReceiverId, eMessageType, lMessageId, bMessageToNetwork, sDbSource, sDB_IdList, vTag, bp_Runtime.enumCLIP_StorageArea.CLIP_LOCAL, bSendback, False)
                ' The two DoEvents calls let the message loop process pending window messages
                ' before the object is released.
                Application.DoEvents()
                Application.DoEvents()
            End If
        Catch ex As Exception
            bRet = False
        Finally
            ' The COM object is released whether the send succeeded or failed.
            If Not objPost Is Nothing Then
                If Marshal.IsComObject(objPost) Then Marshal.ReleaseComObject(objPost)
                objPost = Nothing
            End If
        End Try
        Return bRet
    End Function
#End Region

End Module
