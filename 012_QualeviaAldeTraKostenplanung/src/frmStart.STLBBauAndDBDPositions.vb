' Inserts and edits cost-planning positions taken from the STLB-Bau / DBD catalogue, and also
' holds menu handlers for catalogue elements and a quick print by LB/DIN. A menu click leads to
' positionSTLBBauEinfBearb. It checks the view, finds the parent node under which positions go,
' and configures the shared bpDXML catalogue object (online or offline, catalogue name, return
' window). It then opens the catalogue either for a free choice or preset with the position being
' edited. When the catalogue reports work done, DBD_PosUebernahmeInKOSTENPLANUNG turns each record
' in bpDXML.colDBDxmlDaten into a new position or writes it over the edited one, then redraws the
' detail grid. DBDFinished runs the same takeover in insert mode under the current detail, and
' bpDXML and KoProjektAktuell are the state these methods share.
#Region "Imports"
Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Xml
Imports BauPreis.bpLvPosAusLvDLL
Imports BauPreis.bp_Doc
Imports BauPreis.bp_Projekte
Imports BauPreis.bp_LP
Imports BauPreis.bp_Makros
Imports BauPreis.bp_ExportElementMasDuVBA
Imports BauPreis.InsertSubstantieller
Imports BauPreis.bp_UterGrp
Imports BauPreis.Positionsliste
Imports BauPreis.Rechenweglinks
Imports BauPreis.bp_Content_fWertform
Imports BauPreis.bp_Reports
Imports BauPreis.bp_RanDef
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Ribbon
Imports System.ComponentModel
Imports BauPreis.ModAllgTran
Imports BauPreis.FunktionenVB_NET
Imports bp_dXML
Imports BauPreis.DG000076
Imports BauPreis.bp_clsAkz
Imports BauPreis.clsExex
Imports System.Runtime.InteropServices.Marshal
Imports BauPreis.BPSQLiteDatumConverter
Imports bpEleKatBase.clsEleKatBase
Imports System.Globalization.CultureInfo
Imports C1.Win
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1FlexGrid.ImportExport
Imports C1.C1Excel
Imports System.Threading.Thread
Imports BauPreis.clsTexteHistory
Imports bpEleKatBase
Imports BauPreis.AttachementBase
Imports BauPreis.bp_Support_fHhGr
Imports bp_GetBaudaten.bp_GetBaudaten
Imports BPControlsNet

#End Region

Partial Public Class frmStart
    Inherits C1.Win.C1Ribbon.C1RibbonForm

#Region "Felder"

#End Region

#Region "STLB-Bau / DBD"
    ''' <summary>
    ''' Returns a status code rather than a result. It gives 0 when the view and tree allow the
    ''' call, which also covers a catalogue that was opened, declined or ended in an exception. It
    ''' gives 1 outside the cost-estimation view, 2 when the current net has no current detail, and
    ''' 3 when no parent could be found. Passing Nothing opens the catalogue for a new position;
    ''' passing a position opens it preset with that position's STLB-Bau ident and texts.
    ''' </summary>
    Private Function positionSTLBBauEinfBearb(ByVal parSTLBBauPosToBearb As cKoBKBNetDetail) As Integer
        'Prüfen, ob diese Funktion aufgerufen werden darf
        Dim iReturn As Integer = 0

        If Not bIsKostenschaetzungView Then
            iReturn = 1 'ungültige View
            Return iReturn
        End If

        Dim kobkbnetdetailActiveChild As cKoBKBNetDetail = Nothing
        ' If no project or net is loaded, this check is skipped, the child stays Nothing and the
        ' parent lookup below also yields Nothing, so the call ends with code 3 rather than 2.
        If KoProjektAktuell IsNot Nothing AndAlso KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
            If KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell IsNot Nothing Then

                kobkbnetdetailActiveChild = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
            Else
                iReturn = 2 'kein aktuelles kobkbnetdetail
                Return iReturn
            End If
        End If

        'die Definition des parentknoten
        Dim kobkbnetdetailActiveParent As cKoBKBNetDetail = Nothing
        If KoProjektAktuell IsNot Nothing AndAlso KoProjektAktuell.KoBKBNetAktuell IsNot Nothing AndAlso
            KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell IsNot Nothing Then
            kobkbnetdetailActiveParent = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell

            Dim bShiftkobkbnetdetailActiveParent As Boolean = False
            ' When the current node is an embedded element (ELENR with ELEEingebunden) or a free
            ' entry of type POSITION or UEBERSCHRIFT, the new position goes under that node's
            ' parent instead. Any other current node, such as a plain group, is itself the parent.
            If kobkbnetdetailActiveParent.Kennung = "ELENR" And kobkbnetdetailActiveParent.ELEEingebunden = True Then
                bShiftkobkbnetdetailActiveParent = True
            ElseIf kobkbnetdetailActiveParent.Kennung = "FRENR" Then
                If kobkbnetdetailActiveParent.FRENRTyp = "POSITION" Then
                    bShiftkobkbnetdetailActiveParent = True
                End If
                If kobkbnetdetailActiveParent.FRENRTyp = "UEBERSCHRIFT" Then
                    bShiftkobkbnetdetailActiveParent = True
                End If
            End If
            If bShiftkobkbnetdetailActiveParent = True Then
                kobkbnetdetailActiveParent = KoProjektAktuell.KoBKBNetAktuell.GetParent(kobkbnetdetailActiveParent)
            End If
        End If

        If kobkbnetdetailActiveParent Is Nothing Then
            iReturn = 3 'kein parent kobkbnetdetail
            Return iReturn
        End If


        ' bpDXML is created once and then reused across calls, so settings such as KatalogName and
        ' ProductGUID carry over from the last catalogue session into this one.
        If bpDXML Is Nothing Then
            bpDXML = New clsDBDxml
        End If

        If bpDXML Is Nothing Then
            MsgBox(Trt("Fehler beim Initialisieren des Objektes 'bp_dXML'"), MsgBoxStyle.SystemModal Or MsgBoxStyle.Exclamation, _
                    Trt("Start STLB-Bau-XML"))
            Return iReturn
        End If

        Try
            Dim cKoBKBNet As cKoBKBNet = kobkbnetdetailActiveParent.KoBKBNetParent '...Das aktuelle KoBKBNet ermitteln

            Dim bShowDrawingInDBD As Boolean = False
            Dim bStartDBDInBearbeitungsModus As Boolean = True

            'Abfrage ob bei STLB-Bau die Onlinekataloge aktiv sind
            bpDXML.Online = False
            ' An exact "STLB-BAU ONLINE" catalogue name wins over the stored options; this
            ' comparison is case-sensitive, while the check further down compares upper-cased
            ' text.
            If bpDXML.KatalogName IsNot Nothing AndAlso bpDXML.KatalogName = "STLB-BAU ONLINE" Then
                bpDXML.Online = True
                bpDXML.bStlbBauOffline = False
            Else
                ' Einstellung der Onlinekataloge über LV-Opts
                Dim sVerrechnungsEinstellungen As String = Bechwin_Eintrag("LV-Opts", "QZ", "")
                If sVerrechnungsEinstellungen IsNot Nothing Then
                    sVerrechnungsEinstellungen = sVerrechnungsEinstellungen.Trim()
                    If sVerrechnungsEinstellungen <> "" Then
                        Dim aVerrechnungsEinstellungen() As String = sVerrechnungsEinstellungen.Split("|"c)
                        If aVerrechnungsEinstellungen.Length >= 13 Then
                            Dim sOnline As String = aVerrechnungsEinstellungen(11)
                            Dim sLizenzkennung As String = aVerrechnungsEinstellungen(12)
                            ' A licence code that parses to a non-zero integer switches online on,
                            ' and the word in field 11 then only picks between online and offline.
                            ' For example, "...|Online|7" gives Online True with offline False,
                            ' "...|x|7" gives offline True, and "...|Online|0" changes nothing. A
                            ' value that IsNumeric accepts but Int32.TryParse rejects, such as
                            ' "1.5", also changes nothing.
                            If IsNumeric(sLizenzkennung) Then
                                Dim iValue As Integer = 0
                                If Int32.TryParse(sLizenzkennung, iValue) Then
                                    If iValue <> 0 Then
                                        bpDXML.Online = True
                                        If sOnline IsNot Nothing AndAlso sOnline.ToUpper.Contains("ONLINE") Then
                                            bpDXML.bStlbBauOffline = False
                                        Else
                                            bpDXML.bStlbBauOffline = True
                                        End If
                                    End If
                                End If
                            Else
                                ' Without a numeric licence code the word alone decides. If it
                                ' contains both ONLINE and OFFLINE, for example "ONLINE/OFFLINE",
                                ' the OFFLINE test runs second and leaves the offline flag True.
                                If sOnline.ToUpper.Contains("ONLINE") OrElse sOnline.ToUpper.Contains("OFFLINE") Then
                                    bpDXML.Online = True
                                    If sOnline.ToUpper.Contains("ONLINE") Then bpDXML.bStlbBauOffline = False
                                    If sOnline.ToUpper.Contains("OFFLINE") Then bpDXML.bStlbBauOffline = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            bpDXML.LVExpressKatalog = ""
            ' Only the second assignment survives, so the catalogue is opened with the marker
            ' "APP:KOSTENPLANUNG".
            bpDXML.LVExpressKatalog = "APP:KOSTENPLANUNG"

            'Ist der Katalog nicht 'STLB-BAU ONLINE', wird der Katalogname auf '' gesetzt.
            If bpDXML.KatalogName IsNot Nothing AndAlso Not bpDXML.KatalogName.ToUpper.Contains("STLB-BAU ONLINE") Then
                bpDXML.KatalogName = ""
            End If

            ' set the calling handle of form1 for safe return
            bpDXML.HwndParent_dbd = Handle

            ' set variable for import result data
            bpDXML.bNotSavedYet = True

            If bStartDBDInBearbeitungsModus Then

                ' When not online and no product is selected, the user may switch to STLB-BAU
                ' ONLINE. Answering No logs out of the catalogue session, and a failing logout is
                ' reported only on development machines.
                If Not bpDXML.Online Then
                    If bpDXML.ProductGUID Is Nothing OrElse bpDXML.ProductGUID.ToString = "" Then
                        If (Not bpDXML.Auswahl_Alle_Kataloge_Combo_V2) Or (bpDXML.ProductGUID.ToString = "") Then        ' Auswahl einschränken ; LVExpressKatalog (kann leer sein)
                            If MsgBox("'STLB-BAU ONLINE' öffnen?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.SystemModal) = MsgBoxResult.Yes Then
                                bpDXML.KatalogName = "STLB-BAU ONLINE"
                                bpDXML.Online = True
                                bpDXML.bStlbBauOffline = False
                            Else
                                Try
                                    bpDXML.DBD_LogOUT()

                                Catch expLogOUT As Exception
                                    If bIstEntwicklungNET() Then
                                        MsgBox("Hier -> bpDXML.DBD_LogOUT failed!!!")
                                    End If
                                End Try

                            End If
                        End If
                    End If
                End If

                ' For a new position the catalogue is opened for a free choice and the flag is set
                ' False, so the takeover block below does not run and this method inserts nothing
                ' in this case.
                If parSTLBBauPosToBearb Is Nothing Then 'Dann soll eine neue DBD-Position eingefügt werden
                    bStartDBDInBearbeitungsModus = False
                    StartDBD_Wahl_V2()
                Else
                    'Prüfen, ob die STLB-Bau-ONLINE-TextQuelle in der Liste der Textquellen vorhanden ist
                    Dim collTextQuellen As Collection = parSTLBBauPosToBearb.GetCollectionOfTextQuellen
                    Dim textQSTLBBau As cTextQuelleSTLBBau = Nothing
                    ' Only the first text source whose runtime type is exactly cTextQuelleSTLBBau
                    ' is used, because subclasses do not match the GetType comparison. A position
                    ' without one ends up with an empty ident.
                    For Each objTextQuelle As Object In collTextQuellen
                        If objTextQuelle.GetType.Equals(GetType(cTextQuelleSTLBBau)) Then
                            textQSTLBBau = CType(objTextQuelle, cTextQuelleSTLBBau)
                            Exit For
                        End If
                    Next

                    Dim sStlbBauIdent As String = ""
                    If textQSTLBBau IsNot Nothing Then sStlbBauIdent = textQSTLBBau.STLBIdent
                    ' ... für alte Einträge, Textquelle und STLB-Ident waren ursprünglich in einem Feld gespeichert
                    If sStlbBauIdent.Contains(Chr(158)) Then
                        Dim c As Char = Chr(158)
                        Dim i As Integer = sStlbBauIdent.IndexOf(c)
                        sStlbBauIdent = sStlbBauIdent.Substring(i + 1)
                    End If

                    bpDXML.StLBBauIdent = sStlbBauIdent 'Ident setzen

                    Dim chrQuelle As Char = ChrW(157)
                    ' Only an ident containing ChrW(157) counts as a full STLB-Bau ident, and only
                    ' then are texts, unit, quantity and price copied into the catalogue object.
                    ' Both branches open the catalogue with preselection, and its Boolean result
                    ' decides whether anything is taken over.
                    If sStlbBauIdent.Contains(chrQuelle) Then
                        'Dann liegt ein STLB-Bau-Ident vor, nun seine Felder zuweisen

                        Dim sLangtextAscii As String = System.Text.Encoding.Default.GetString(parSTLBBauPosToBearb.Langtext)
                        ' The stored long text is a byte array decoded with the system default
                        ' code page, matching the Encoding.Default.GetBytes call in the takeover.
                        bpDXML.Langtext = sLangtextAscii

                        bpDXML.Kurztext = parSTLBBauPosToBearb.Bezeichnung
                        bpDXML.Dimension = parSTLBBauPosToBearb.Dimension
                        bpDXML.Menge = parSTLBBauPosToBearb.Menge
                        bpDXML.Preis = Convert.ToDouble(parSTLBBauPosToBearb.EP)

                        'DBD-LV aufrufen
                        bStartDBDInBearbeitungsModus = bpDXML.DBD_Wahl_mit_Vorauswahl_V2(False)
                    Else
                        'DBD-Bau-Langtext ausfüllen aber keine Feldvorgabe (StLB-Ident etc.) setzen
                        bStartDBDInBearbeitungsModus = bpDXML.DBD_Wahl_mit_Vorauswahl_V2(False)
                    End If
                End If
            Else
                bStartDBDInBearbeitungsModus = bpDXML.DBD_Wahl
            End If

            ' Start im Modus Bearbeiten
            If bStartDBDInBearbeitungsModus = True Then ' Prüfung, ob bei STLB-Bau gearbeitet wurde

                ' Bestimmung des PrevSibling
                Dim iPrevSiblingID As Integer = 0
                Dim iNextSiblingID As Integer = 0
                Dim bPosManipulationsModus As Boolean = False

                If parSTLBBauPosToBearb IsNot Nothing Then

                    Dim kobkbnetdetailPrevSibling As cKoBKBNetDetail = cKoBKBNet.GetNachbarPrevious(parSTLBBauPosToBearb)
                    If kobkbnetdetailPrevSibling IsNot Nothing Then iPrevSiblingID = kobkbnetdetailPrevSibling.ID

                    Dim kobkbnetdetailNextSibling As cKoBKBNetDetail = cKoBKBNet.GetNachbarNext(parSTLBBauPosToBearb)
                    If kobkbnetdetailNextSibling IsNot Nothing Then iNextSiblingID = kobkbnetdetailNextSibling.ID
                Else
                    If kobkbnetdetailActiveChild IsNot Nothing Then
                        If kobkbnetdetailActiveChild.DetailIsROOTELEMENT OrElse kobkbnetdetailActiveChild.DetailIsPOSITION OrElse kobkbnetdetailActiveChild.DetailIsUEBERSCHRIFT Then

                            Dim kobkbnetdetailNewChildTMP As cKoBKBNetDetail = kobkbnetdetailActiveChild

                            If kobkbnetdetailNewChildTMP IsNot Nothing Then iPrevSiblingID = kobkbnetdetailNewChildTMP.ID

                            kobkbnetdetailNewChildTMP = cKoBKBNet.GetNachbarNext(kobkbnetdetailActiveChild)
                            If kobkbnetdetailNewChildTMP IsNot Nothing Then iNextSiblingID = kobkbnetdetailNewChildTMP.ID
                        Else
                            If kobkbnetdetailActiveChild.ID = kobkbnetdetailActiveParent.ID Then
                                Dim kobkbnetdetailOhneKnoten As cKoBKBNetDetail = cKoBKBNet.GetFirstChild(kobkbnetdetailActiveChild)
                                If kobkbnetdetailOhneKnoten IsNot Nothing Then
                                    Dim iTmpId As Integer = kobkbnetdetailOhneKnoten.ID
                                End If
                            End If
                        End If
                    End If
                End If

                Dim sReturn_bpDXML_ID As String = ""
                Dim sDin18 As String = "", sDin06 As String = "", sDin93 As String = "", sDin81 As String = "", sVlgPos As String = "", sTeilLV As String = "", sLBNummer As String = ""
                Dim iLfdNr As Double = 0
                Dim dMenge As Double = 0
                Dim cPreis As Decimal = 0

                'Falls es sich im Bearbeitungsmodus handelt ...
                If parSTLBBauPosToBearb IsNot Nothing Then
                    ' In edit mode the existing number, quantity, running number, price and all
                    ' classification numbers are handed over, so the takeover can keep them
                    ' instead of the catalogue values.
                    bPosManipulationsModus = True
                    sReturn_bpDXML_ID = FeldStr(parSTLBBauPosToBearb.Nr)
                    dMenge = parSTLBBauPosToBearb.Menge
                    sLBNummer = FeldStr(parSTLBBauPosToBearb.LBNr)
                    sDin81 = FeldStr(parSTLBBauPosToBearb.DIN81Nr)
                    sDin93 = FeldStr(parSTLBBauPosToBearb.DIN93Nr)
                    sDin06 = FeldStr(parSTLBBauPosToBearb.DIN06Nr)
                    sDin18 = FeldStr(parSTLBBauPosToBearb.DIN18Nr)
                    sVlgPos = FeldStr(parSTLBBauPosToBearb.AKSNr)
                    sTeilLV = FeldStr(parSTLBBauPosToBearb.DINFreiNr)
                    iLfdNr = parSTLBBauPosToBearb.LfdNr
                    cPreis = parSTLBBauPosToBearb.EP
                End If


                Dim cKoBKBNetDetailNew As cKoBKBNetDetail = Nothing
                ' The parent found above is the anchor; the takeover inserts or updates the
                ' positions and refreshes the grid itself.
                cKoBKBNetDetailNew = DBD_PosUebernahmeInKOSTENPLANUNG(kobkbnetdetailActiveParent,
                                                            bPosManipulationsModus,
                                                            sReturn_bpDXML_ID,
                                                            sLBNummer,
                                                            sDin81,
                                                            sDin93,
                                                            sDin06,
                                                            sDin18,
                                                            sVlgPos,
                                                            sTeilLV,
                                                            dMenge,
                                                            iLfdNr,
                                                            cPreis,
                                                            parSTLBBauPosToBearb)
            End If

        Catch ex1 As Exception
            ' Errors end here with a message box, and the method still returns 0.
            MsgBox("Fehler bei der Übernahme aus STLB-Bau: " & ex1.Message,
                    MsgBoxStyle.Question Or MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal,
                    GlobalAppName & " (positionSTLBBauEinfBearb)")
        End Try

        Return iReturn
    End Function

    ''' <summary>
    ''' Runs the takeover in insert mode under the current detail and reports through AError whether
    ''' a detail came back. AError is True when one was inserted, and False when none was or an
    ''' exception occurred. Exceptions are shown only on development machines, and a missing current
    ''' project also lands in the catch.
    ''' </summary>
    Public Sub DBDFinished(ByRef AError As Boolean)
        'Position soll aus DBD übernommen werden...
        Dim bResult As Boolean = False

        Try
            Dim c As String
            c = ""

            If ModBpIniNET.Left(c, Len("AENDER_")) = "AENDER_" Then
                'Aus_DBDBearbeitungs-Position muss aufgelöst werden, weil keine Alternativen vorhanden sind
                c = Mid(c, Len("AENDER_") + 1)
            End If

            'Die eigentliche Übernahmeprozedur aufrufen
            If DBD_PosUebernahmeInKOSTENPLANUNG(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell, c <> "", "", "", "", "", "", "", "", "", 0, 0, 0, Nothing) IsNot Nothing Then
                bResult = True
            End If

        Catch ex As Exception
            If bIstEntwicklungNET() Then
                MsgBox("Fehler im DBDFinished: " & Err.Description, MsgBoxStyle.SystemModal)
            End If
        End Try

        AError = bResult

    End Sub

    ''' <summary>
    ''' Takes every usable record in bpDXML.colDBDxmlDaten over into the net that owns
    ''' parAktParentDetail. With parBearbModus False, each record becomes a new position inserted
    ''' after the previous one. With True, each record is written over parSTLBBauPosToBearb, so with
    ''' several records the last one wins. Returns the last inserted or edited detail, or Nothing
    ''' when no record qualified or the edit target was Nothing.
    ''' </summary>
    Private Function DBD_PosUebernahmeInKOSTENPLANUNG(ByVal parAktParentDetail As cKoBKBNetDetail,
                                                      ByVal parBearbModus As Boolean,
                                                      Optional ByVal parNrAlt As String = "",
                                                      Optional ByVal parPosLBNrAlt As String = "",
                                                      Optional ByVal parPosDIN81NrAlt As String = "",
                                                      Optional ByVal parPosDIN93NrAlt As String = "",
                                                      Optional ByVal parPosDIN06NrAlt As String = "",
                                                      Optional ByVal parPosDIN18NrAlt As String = "",
                                                      Optional ByVal parPosAKSNrAlt As String = "",
                                                      Optional ByVal parPosFreieKGNrAlt As String = "",
                                                      Optional ByVal parMengeAlt As Double = 0.0,
                                                      Optional ByVal parLfdNr As Double = 0,
                                                      Optional ByVal parPreisAlt As Decimal = 0D,
                                                      Optional ByVal parSTLBBauPosToBearb As cKoBKBNetDetail = Nothing
                                                ) As cKoBKBNetDetail

        Dim cKoBKBNet As cKoBKBNet = parAktParentDetail.KoBKBNetParent

        Dim kobkbnetdetail As cKoBKBNetDetail = Nothing

        ' A value of -1 stands for no neighbour; the values carry over between records, so each
        ' record after the first is placed behind the one inserted just before it.
        Dim iPrevPosID As Integer = -1
        Dim iNextPosID As Integer = -1
        ' Captured before the loop because parPreisAlt itself is overwritten from catalogue prices
        ' inside it.
        Dim bPreisAltVorgegeben As Boolean = (parPreisAlt <> 0)

        For Each tmp_bpdxml As clsDBDxml In bpDXML.colDBDxmlDaten

            ' Records lacking an ident or short text, whether Nothing or empty, are skipped and
            ' never become positions.
            If tmp_bpdxml.StLBBauIdent Is Nothing Or tmp_bpdxml.Kurztext Is Nothing Then
                Continue For
            End If

            If tmp_bpdxml.StLBBauIdent = "" Or tmp_bpdxml.Kurztext = "" Then
                Continue For
            End If

            Dim clsDBDTmp As clsDBDxml = tmp_bpdxml

            ' Numbers that are Nothing are made empty, so the comparisons below and the string
            ' fields of the new position never see Nothing.
            If clsDBDTmp.Din18 Is Nothing Then clsDBDTmp.Din18 = ""
            If clsDBDTmp.DinNeu06 Is Nothing Then clsDBDTmp.DinNeu06 = ""
            If clsDBDTmp.DinNeu Is Nothing Then clsDBDTmp.DinNeu = ""
            If clsDBDTmp.DinAlt Is Nothing Then clsDBDTmp.DinAlt = ""
            If clsDBDTmp.LBNummer Is Nothing Then clsDBDTmp.LBNummer = ""

            ' Empty caller values are filled from the first record that has them, and since the
            ' parameter itself is overwritten the fill sticks for later records. For example, a
            ' caller DIN18 of "" with records holding "012" then "034" gives "012" both times. The
            ' filled values are read only in edit mode, because inserts use each record's own
            ' numbers.
            If parPosDIN18NrAlt Is Nothing OrElse parPosDIN18NrAlt = "" Then
                If clsDBDTmp.Din18 <> "" Then
                    parPosDIN18NrAlt = clsDBDTmp.Din18
                End If
            End If
            If parPosDIN06NrAlt Is Nothing OrElse parPosDIN06NrAlt = "" Then
                If clsDBDTmp.DinNeu06 <> "" Then
                    parPosDIN06NrAlt = clsDBDTmp.DinNeu06
                End If
            End If
            If parPosDIN93NrAlt Is Nothing OrElse parPosDIN93NrAlt = "" Then
                If clsDBDTmp.DinNeu <> "" Then
                    parPosDIN93NrAlt = clsDBDTmp.DinNeu
                End If
            End If
            If parPosDIN81NrAlt Is Nothing OrElse parPosDIN81NrAlt = "" Then
                If clsDBDTmp.DinAlt <> "" Then
                    parPosDIN81NrAlt = clsDBDTmp.DinAlt
                End If
            End If
            If parPosLBNrAlt Is Nothing OrElse parPosLBNrAlt = "" Then
                If clsDBDTmp.LBNummer <> "" Then
                    parPosLBNrAlt = clsDBDTmp.LBNummer
                End If
            End If

            ' A price that arrives non-zero marks the price as given and suppresses the gross
            ' surcharge below. Only a price passed in by the caller counts as given; a price
            ' filled from an earlier record in the same loop does not.
            Dim bPreisgefahren As Boolean = False
            If parPreisAlt = 0 Then
                If clsDBDTmp.Preis <> 0 Then
                    parPreisAlt = clsDBDTmp.Preis
                End If
            Else
                bPreisgefahren = bPreisAltVorgegeben
            End If

            Dim iParentID As Integer = parAktParentDetail.ID

            ' With no anchor yet and no running number given, the current tree selection decides
            ' placement. A selected position or heading becomes the predecessor, and if its
            ' ParentID is above 0, that parent (looked up under the key "D" & ID) becomes the
            ' parent. For any other selection, parAktParentDetail now points at the selection
            ' while iParentID keeps the value read just above.
            If kobkbnetdetail Is Nothing And parLfdNr = 0 Then 'Wenn PasteSpecial benutzt wird, dann ist kobkbnetdetail nothing
                'Wenn kobkbnetdetailLast vorhanden ist, dann soll das Ganze als Kinderposition angehängt werden
                If KoProjektAktuell IsNot Nothing AndAlso KoProjektAktuell.KoBKBNetAktuell IsNot Nothing AndAlso KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell IsNot Nothing Then
                    parAktParentDetail = KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailAktuell
                    If parAktParentDetail.DetailIsPOSITION OrElse parAktParentDetail.DetailIsUEBERSCHRIFT Then
                        kobkbnetdetail = parAktParentDetail

                        If parAktParentDetail.ParentID > 0 Then
                            iParentID = parAktParentDetail.ParentID
                            parAktParentDetail = CType(KoProjektAktuell.KoBKBNetAktuell.KoBKBNetDetailCol("D" & iParentID), cKoBKBNetDetail)
                        End If
                    End If
                End If
            End If


            ' From the second record on, kobkbnetdetail holds the position just inserted, so its
            ' ID becomes the predecessor and its current next neighbour the successor.
            If kobkbnetdetail IsNot Nothing And parLfdNr = 0 Then
                iPrevPosID = kobkbnetdetail.ID

                Dim kobkbnetdetailNextPos As cKoBKBNetDetail = cKoBKBNet.GetNachbarNext(kobkbnetdetail)


                If kobkbnetdetailNextPos IsNot Nothing Then
                    iNextPosID = kobkbnetdetailNextPos.ID
                End If
            End If

            ' Cleared so that a record producing no detail, as in edit mode without a target, does
            ' not return the anchor of the previous step.
            kobkbnetdetail = Nothing

            'Übernahme aller Werte
            Dim sNr As String = IIf(parBearbModus, parNrAlt, "").ToString
            Dim sKurztext As String = clsDBDTmp.Kurztext
            Dim bLangtext As Byte()
            bLangtext = System.Text.Encoding.Default.GetBytes(clsDBDTmp.Langtext)
            Dim sLBNr As String = IIf(parBearbModus, parPosLBNrAlt, clsDBDTmp.LBNummer).ToString
            Dim sDIN81Nr As String = IIf(parBearbModus, parPosDIN81NrAlt, clsDBDTmp.DinAlt).ToString
            Dim sDIN93Nr As String = IIf(parBearbModus, parPosDIN93NrAlt, clsDBDTmp.DinNeu).ToString
            Dim sDIN06Nr As String = IIf(parBearbModus, parPosDIN06NrAlt, clsDBDTmp.DinNeu06).ToString
            Dim sDIN18Nr As String = IIf(parBearbModus, parPosDIN18NrAlt, clsDBDTmp.Din18).ToString
            Dim sAKSNr As String = IIf(parBearbModus, parPosAKSNrAlt, "").ToString
            Dim sDinFreieNr As String = IIf(parBearbModus, parPosFreieKGNrAlt, "").ToString
            Dim sTeilLV As String = ""
            Dim sDimension As String = clsDBDTmp.Dimension
            Dim dMenge As Double = IIf(parBearbModus, parMengeAlt, 0)
            Dim sTextArt As String = "STLB-BAU"
            ' The catalogue price is rounded to cents with midpoints away from zero: 12.345
            ' becomes 12.35, and -0.005 becomes -0.01.
            Dim cPreis As Decimal = System.Math.Round(CDec(clsDBDTmp.Preis), 2, MidpointRounding.AwayFromZero)
            ' In edit mode, a catalogue price of 0 keeps the caller's price or one filled from an
            ' earlier record; otherwise the rounded catalogue price is used, so an edit does not
            ' wipe an existing price merely because the catalogue has none.
            Dim cPreisAlt As Decimal = IIf(parBearbModus AndAlso Convert.ToDouble(cPreis) = 0, parPreisAlt, cPreis)
            Dim colTextQuellenDes_NEuen As Collection = New Collection
            Dim sVersionMonat As String = Nothing
            Dim sVersionJahr As String = Nothing
            Dim lizenzkennung As String = Nothing

            ' Complete records carry an empty marker and incomplete ones "FALSE", which is stored
            ' in the new text source.
            Dim bIsComplete As String = "" 'Leerstring für normale Kataloge
            If Not clsDBDTmp.IsComplete Then bIsComplete = "FALSE"

            ' The month is padded to two digits, so "3" becomes "03". The licence field records
            ' "STLB-ONLINE" for online sessions and the product GUID otherwise.
            If bpDXML.Online Then
                sVersionMonat = clsDBDTmp.VersionMonth.PadLeft(2, "0"c)
                sVersionJahr = clsDBDTmp.VersionYear
                lizenzkennung = "STLB-ONLINE"
            Else
                sVersionMonat = clsDBDTmp.VersionMonth.PadLeft(2, "0"c)
                sVersionJahr = clsDBDTmp.VersionYear
                lizenzkennung = bpDXML.ProductGUID.ToString
            End If

            ' Festsetzung der Textquelle
            colTextQuellenDes_NEuen.Clear()

            Dim sSTLBBauIdent As String = clsDBDTmp.StLBBauIdent
            ' The ident was checked non-empty above, but a whitespace-only ident passes that check
            ' and gets no text source here.
            If sSTLBBauIdent IsNot Nothing AndAlso sSTLBBauIdent.Trim <> "" Then
                Dim objTextQuelleAdd As New cTextQuelleSTLBBau(clsDBDTmp.KatalogName, sVersionJahr, sVersionMonat, sSTLBBauIdent, lizenzkennung, "", "", "", bIsComplete)
                colTextQuellenDes_NEuen.Add(objTextQuelleAdd)
            End If


            Dim sArbeitsgang As String = ""
            Dim dLfdNr As Double = 1

            ' For gross-price nets the VAT rate is added unless the caller supplied the price, so
            ' 100.00 at a rate of 19 becomes 119.00. A rate of 0 or below leaves the price
            ' unchanged.
            If cKoBKBNet.BruttoFlag AndAlso Not bPreisgefahren Then
                Dim dMwSt As Double = cKoBKBNet.MWStLosBauFre
                If dMwSt > 0 Then
                    cPreisAlt = cPreisAlt + (cPreisAlt / 100 * dMwSt)
                End If
            End If
            ' Für PasteSpecial
            If Not parBearbModus Then
                ' New positions go under iParentID between iPrevPosID and iNextPosID with the
                ' collected numbers, texts, price, unit and text sources, and the returned detail
                ' becomes the anchor for the next record.
                kobkbnetdetail = cKoBKBNet.insPosition(iParentID, iPrevPosID, iNextPosID, sNr, sKurztext, bLangtext,
                                      sLBNr, sTextArt, sDIN81Nr, sDIN93Nr,
                                      sDIN06Nr, sDIN18Nr, sAKSNr, sArbeitsgang,
                                      cPreisAlt, sDimension, dMenge, sTeilLV,
                                      colTextQuellenDes_NEuen,
                                      dLfdNr, parLfdNr)
            Else
                If Not (parSTLBBauPosToBearb Is Nothing) Then
                    '- Übernahme aller Werte bei einer Bearbeiten-Position
                    parSTLBBauPosToBearb.Bezeichnung = sKurztext
                    parSTLBBauPosToBearb.Langtext = bLangtext

                    Dim bInsertDimensionAbgleich As Boolean = False
                    If parSTLBBauPosToBearb.Dimension <> sDimension Then bInsertDimensionAbgleich = True
                    parSTLBBauPosToBearb.Dimension = sDimension
                    ' When the unit changes and the catalogue gives no price, the old price is
                    ' cleared since it belonged to the old unit. For example, m² at 25.00 switched
                    ' to m with a catalogue price of 0 is stored with 0.
                    If bInsertDimensionAbgleich AndAlso cPreis = 0 AndAlso cPreisAlt <> 0 Then
                        cPreisAlt = 0
                    End If
                    parSTLBBauPosToBearb.EP = cPreisAlt

                    ' The text sources are stored as XML in the history field, and the position is
                    ' saved at once, before the grid is refreshed.
                    parSTLBBauPosToBearb.TextQuelleHistory = cKoBKBNetDetail.GetXMLStringOfCollectionOfTextquellen(colTextQuellenDes_NEuen)
                    parSTLBBauPosToBearb.Speichern()

                    kobkbnetdetail = parSTLBBauPosToBearb
                Else
                    ' Edit mode without a target writes nothing; a message appears only under an
                    ' attached debugger, and the detail stays Nothing.
                    If System.Diagnostics.Debugger.IsAttached Then
                        MsgBox("DBD_PosUebernahmeInKOSTENPLANUNG ist im BEARBEITENMODUS, jedoch ist die zu bearbeitende Position=Nothing",
                               MsgBoxStyle.SystemModal,
                               "STLB-Bau Positionsbearbeitung")
                    End If
                End If


            End If

        Next

        'Sicherstellen, dass der TreeStand mit dem Ram-Stand übereinstimmt 
        Dim tvNewParentNode As TreeNode = Nothing
        ' Tree nodes are cached under "D" & ID. The lookup uses parAktParentDetail as it stands
        ' after the loop, which may be the selection or its parent rather than the node passed in.
        If cKoBKBNet.TvDetailTreeNodeCache.Contains("D" & parAktParentDetail.ID) Then
            tvNewParentNode = CType(cKoBKBNet.TvDetailTreeNodeCache("D" & parAktParentDetail.ID), TreeNode)
        End If

        ' The grid is rebuilt only when both the node and a result exist. The highlight of the
        ' currently marked row is removed first, before fillFlexNeu and RefreshFlex redraw the
        ' rows.
        If tvNewParentNode IsNot Nothing And kobkbnetdetail IsNot Nothing Then

            If C1FlexGridClassicDetail.Row > 0 Then
                zeileHervorhebenRueckgaengig(C1FlexGridClassicDetail, C1FlexGridClassicDetail.Row, _BorderStandard_C1FlexGridClassicDetail)
            End If

            fillFlexNeu(tvNewParentNode, kobkbnetdetail, False)

            RefreshFlex(True)

        End If

        Return kobkbnetdetail

    End Function

    ''' <summary>
    ''' Context-menu entry that runs the main-menu handler for DBD cost elements.
    ''' </summary>
    Private Sub popmnuElementeEinfuegenDBDKostenelemente_Click(ByVal sender As Object, _
                                                 ByVal e As System.EventArgs) _
                                         Handles popmnuElementeEinfuegenDBDKostenelemente.Click

        mnuElementeEinfuegenDBDKostenelemente_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Inserts BIM elements through elementDBDKostenelementeEinfBearb with Nothing and the kind
    ''' "BIM", with the cursor animation running meanwhile.
    ''' </summary>
    Private Sub popmnuElementeEinfuegenDBDBIMElements_Click(ByVal sender As Object,
                                             ByVal e As System.EventArgs) Handles popmnuElementeEinfuegenDBDBIMElements.Click
        Try
            StartCursorAnimation(False)
            ' Errors are shown in a message box. Finally always ends the cursor animation.
            elementDBDKostenelementeEinfBearb(Nothing, "BIM")
        Catch ex As Exception
            MsgBox("Fehler beim Einfügen der BIM-Elemente: " & ex.Message,
                    MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal,
                    GlobalAppName & " (popmnuElementeEinfuegenDBDBIMElements_Click)")
        Finally
            EndCursorAnimation()
        End Try
    End Sub

    ''' <summary>
    ''' The main-menu and context-menu entries share one path, and both end in
    ''' positionSTLBBauEinfBearb(Nothing) for a new position, with the status code discarded.
    ''' </summary>
    Private Sub mnuSTLBBauPosition_Click(ByVal sender As Object, _
                                                 ByVal e As System.EventArgs) _
                                         Handles mnuSTLBBauPosition.Click

        popmnuSTLBBauPosition_Click(sender, e)
    End Sub

    Private Sub popmnuSTLBBauPosition_Click(ByVal sender As Object, _
                                            ByVal e As System.EventArgs) _
                                         Handles popmnuSTLBBauPosition.Click

        positionSTLBBauEinfBearb(Nothing)
    End Sub

    ''' <summary>
    ''' Quick print by LB/DIN for the active estimate. Outside the cost-estimation view the user is
    ''' asked to select a calculation. Without an active net the handler stops, showing a message
    ''' only on development machines.
    ''' </summary>
    Private Sub mnuSchnelldruckNachLBDIN_Click(ByVal sender As Object, _
                                           ByVal e As System.EventArgs) _
                                   Handles mnuSchnelldruckNachLBDIN.Click


        Dim kobkbnetActive As cKoBKBNet = Nothing

        If Not bIsKostenschaetzungView Then
            MsgBox(Trt("Bitte positionieren Sie sich auf eine Kalkulation"), MsgBoxStyle.SystemModal Or MsgBoxStyle.Information, _
                   Trt("LB / DIN Ansichten")) 'Titelfeld
            Exit Sub

        End If

        If KoProjektAktuell IsNot Nothing AndAlso KoProjektAktuell.KoBKBNetAktuell IsNot Nothing Then
            kobkbnetActive = KoProjektAktuell.KoBKBNetAktuell
        End If

        If kobkbnetActive Is Nothing Then
            If bIstEntwicklungNET() Then
                MsgBox("mnuSchnelldruckNachLBDIN_Click: Keine Schätzung ausgewählt", MsgBoxStyle.SystemModal, "bIstEntwicklung")
            End If
            Exit Sub
        End If

        ' Passes the active net with the first flag True and the other seven False.
        doSchnelldruckELEnachLB_DIN(kobkbnetActive, True, False, False, False, False, False, False, False)
    End Sub

#End Region

End Class
