' Builds cost estimates (Schätzungen) in the cost-planning project database from rows that a
' late-bound bp_AVA_ProKos COM object first writes into KG_Projekt.BP3DB under a VersionId, and
' turns an existing estimate into a separator-delimited string. The create and import entry points
' fill missing parameters through a modal form, let the COM object produce the KG_Projekt rows,
' then pass that VersionId to a private builder. The builder reads grouped sums from
' KG_tblKosSummen, or single rows from KG_tblPositionen, and inserts cost groups, Lose, Bauteile,
' free entries and positions into a cKoBKBNet detail tree. Builders set bNoNewCalc while inserting
' and call NewCalcAll("GPSCHAETZ") once at the end. deleteFromKG_Projekt removes the rows of a
' VersionId, so every read of them must happen before it runs. The codes LV, LA, RP, KA and KPL in
' parWelcherWert decide which amount, unit-price and quantity columns are read.
Imports BPCoreLib
Imports BPCoreLib.FunktionenNET
Imports System.Windows.Forms 'Application.DoEvents()
Imports Qualevia.Allgemein.DB
Imports Qualevia.AldeTra.Kostenplanung.FuncKpl


''' <summary>
''' Declares no fields. Each method loads its own cKoProjekt and cKoBKBNet objects from the
''' databases. Methods share state only through their arguments, mainly the KG_Projekt VersionId and
''' the estimate object being filled.
''' </summary>
Public Class clsBPNetKPL

#Region "Public Methoden"

    ''' <summary>
    ''' Vergleichsprojekt nur mit Kostengruppen erstellen
    ''' </summary>
    ''' <param name="parProNr"></param>
    ''' <param name="parNachLBOderDin"></param>
    ''' <param name="parBrutto"></param>
    ''' <param name="parBezugsgroesse"></param>
    ''' <param name="parBezugsgroessenwert"></param>
    ''' <param name="parWelcherWert"></param>
    ''' <param name="parDeleteFromKG_Projekt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function erstelleVergleichsprojekt(ByVal parProNr As String _
                                              , ByVal parNachLBOderDin As String _
                                              , ByVal parBrutto As Boolean _
                                              , ByVal parBezugsgroesse As String _
                                              , ByVal parBezugsgroessenwert As Double _
                                              , ByVal parWelcherWert As String _
                                              , ByVal parDeleteFromKG_Projekt As Boolean _
                                              ) As Integer
        ' Builds a comparison estimate for the project from KG_Projekt sums. Returns the ID of the
        ' new cKoBKBNet, or 0 when the dialog is cancelled, the project is missing or the user
        ' declines to overwrite. Assigning Nothing to the Integer result makes it 0 until the
        ' final assignment at the end.
        erstelleVergleichsprojekt = Nothing
        Dim locVerglProVersionId As Integer = 0

        ' The form is prefilled with the caller's values, so the dialog opens showing whatever was
        ' already supplied.
        Dim objFrmVglProErst As frmVglProjektErstellen
        objFrmVglProErst = New frmVglProjektErstellen
        ' Stays Nothing unless the dialog runs and returns Kenngrößen with quantities.
        Dim hshKenngroessenWertemitMenge As Hashtable = Nothing

        objFrmVglProErst.ProNr = parProNr
        objFrmVglProErst.KostengruppenArt = parNachLBOderDin
        objFrmVglProErst.KostenberechnungsArt = parWelcherWert
        objFrmVglProErst.Kenngroesse = parBezugsgroesse
        objFrmVglProErst.KenngroessenWert = parBezugsgroessenwert

        ' True by default, so a call that supplies every parameter goes ahead without showing the
        ' dialog.
        Dim bVglPrErOK As Boolean = True


        ' The dialog appears only if a text parameter is empty or the reference value is exactly
        ' 0.0. When every value is given, OkPressed is never read and the Kenngrößen table stays
        ' Nothing, so erstelleVglSchaetzung uses the single parBezugsgroesse/parBezugsgroessenwert
        ' pair.
        If parProNr = "" Or parNachLBOderDin = "" Or parWelcherWert = "" _
        Or parBezugsgroesse = "" Or parBezugsgroessenwert = 0.0# Then
            objFrmVglProErst.ShowDialog()

            parProNr = objFrmVglProErst.ProNr
            parNachLBOderDin = objFrmVglProErst.KostengruppenArt
            parWelcherWert = objFrmVglProErst.KostenberechnungsArt
            parBezugsgroesse = objFrmVglProErst.Kenngroesse
            parBezugsgroessenwert = objFrmVglProErst.KenngroessenWert
            ' When the form returns this table, erstelleVglSchaetzung uses it in place of the
            ' single Bezugsgröße pair. Each entry maps a Kenngröße Kürzel to a quantity.
            hshKenngroessenWertemitMenge = objFrmVglProErst.OutHashOfKenngroessenMitMenge
            bVglPrErOK = objFrmVglProErst.OkPressed
        End If
        ' The form is disposed before any further work. Every value needed later has already been
        ' copied back into the parameter variables.
        objFrmVglProErst.Dispose()

        ' From here on, a runtime error jumps to L_ERR. In the design environment that handler
        ' stops for debugging. Otherwise it resumes at the statement after the failing one, so the
        ' method continues and still releases the COM object.
        On Error GoTo L_ERR

        ' Typed as Object because the COM class is bound late at run time. It is released at L_ERR
        ' whenever it was created.
        Dim mobjAVAProKos As Object = Nothing
        'übernehmen des Projektes und erstellen KostenbedarfSumme
        Dim ProNr As String = parProNr
        Dim NachLBOderDin As String = parNachLBOderDin
        Dim nettoBrutto As Boolean = parBrutto
        Dim VersionId As Integer = 0

        ' When the dialog was cancelled, execution falls straight to L_ERR. That handler sees no
        ' error, finds no COM object to release and returns 0.
        If bVglPrErOK Then
            ' Created by ProgID and bound late, so its members are resolved only when each call
            ' executes.
            mobjAVAProKos = CreateObject("bp_AVA_ProKos.cls_AVA_ProKos")
            If mobjAVAProKos Is Nothing Then
                MsgBox(Trt("Keine Daten vorhanden!"), vbSystemModal Or vbQuestion Or vbCritical, "BPNetKPL.dll erstelleVergleichsprojekt()")
                Exit Function
            End If

            'Zuweisung der Ist-Kostenart
            'LV, LA, RP, KA
            Dim locSelectedIstKostenArt As Short = 0
            ' Maps the value code to the number set as nMitMenge: KPL 1, LV 2, LA 3, RP 4, KA 5,
            ' and any other code 2. erstelleSchaetzungAusLVs and importToSchaetzungAusLVs use the
            ' same numbers but have no KPL case.
            Select Case parWelcherWert
                Case "KPL"
                    locSelectedIstKostenArt = 1
                Case "LV"
                    locSelectedIstKostenArt = 2
                Case "LA"
                    locSelectedIstKostenArt = 3
                Case "RP"
                    locSelectedIstKostenArt = 4
                Case "KA"
                    locSelectedIstKostenArt = 5
                Case Else
                    locSelectedIstKostenArt = 2 '.cALV
            End Select
            mobjAVAProKos.nMitMenge = locSelectedIstKostenArt

            'Hier wird erstes Kostenstand-Recordset erstellt:
            mobjAVAProKos.Make_ProKos_Kostenstand(ProNr, NachLBOderDin, nettoBrutto, VersionId, "", True, False)

            ' VersionId is passed to Make_ProKos_Kostenstand as a variable, so a value the
            ' late-bound call writes back lands here. erstelleVglSchaetzung reads KG_tblKosSummen
            ' under this VersionId, and deleteFromKG_Projekt later deletes under the same value,
            ' so these two steps must stay in this order.
            locVerglProVersionId = erstelleVglSchaetzung(parProNr:=ProNr _
                                  , parNachLBoderDin:=NachLBOderDin _
                                  , parBrutto:=nettoBrutto _
                                  , parVersionId:=VersionId _
                                  , parBezugsgroesse:=parBezugsgroesse _
                                  , parBezugsgroessenwert:=parBezugsgroessenwert _
                                  , parBezugsgroessenHashtable:=hshKenngroessenWertemitMenge _
                                  , parWelcherWert:=parWelcherWert)

            ' The temporary KG_Projekt rows are removed only after the estimate has been built
            ' from them. In the development environment (bIstEntwicklungNET) the user may answer
            ' No and keep the rows for inspection.
            If parDeleteFromKG_Projekt Then
                Dim bDoIt As Boolean = True
                If bIstEntwicklungNET() Then
                    If MsgBox("Zum erstellen des VGLProjektes wurden In KG_Projekt unter der VersionId: " & CStr(VersionId) & _
                                      " Datensätze angelegt!!!Löschen???", vbQuestion Or vbYesNo, "bIstEntwicklungNET") = vbNo Then
                        bDoIt = False
                    End If
                End If
                If bDoIt Then
                    deleteFromKG_Projekt(VersionId)
                End If
            End If

            ' Clears any error that Resume Next passed over, so L_ERR below treats the normal path
            ' as free of errors.
            Err.Clear()

            MsgBox(Trt("Vergleichsprojekt erfolgreich erstellt.") & " '" & ProNr & "'", MsgBoxStyle.Information, Trt("Vergleichsprojekt"))
        End If

' Reached by both the normal path and the error path. With Err.Number 0 it only releases the COM
' object and sets the result. In the IDE, Stop followed by Resume runs the failing statement
' again.
L_ERR:
        If Err.Number <> 0 Then
            If IsDesignNET() Then
                Stop
                Resume
            End If
            Resume Next
        End If
        ' ReleaseComObject drops the wrapper's reference immediately instead of waiting for
        ' garbage collection.
        If Not mobjAVAProKos Is Nothing Then
            Call System.Runtime.InteropServices.Marshal.ReleaseComObject(mobjAVAProKos)
        End If
        mobjAVAProKos = Nothing
        ' Returns the ID that erstelleVglSchaetzung produced, or 0 when that step never ran.
        erstelleVergleichsprojekt = locVerglProVersionId

    End Function

    ''' <summary>
    ''' Vergleichsschätzung aus den Kostensummen in KG_Projekt erstellen
    ''' </summary>
    ''' <param name="parProNr"></param>
    ''' <param name="parNachLBoderDin">DIN276</param>
    ''' <param name="parBrutto"></param>
    ''' <param name="parVersionId"></param>
    ''' <param name="parBezugsgroesse"></param>
    ''' <param name="parBezugsgroessenwert"></param>
    ''' <param name="parBezugsgroessenHashtable"></param>
    ''' <param name="parWelcherWert"></param>
    ''' <returns>ID der erstellten Schätzung</returns>
    ''' <remarks></remarks>
    '''
    Private Function erstelleVglSchaetzung(ByVal parProNr As String _
                                        , ByVal parNachLBoderDin As String _
                                        , ByVal parBrutto As Boolean _
                                        , ByVal parVersionId As Integer _
                                        , ByVal parBezugsgroesse As String _
                                        , ByVal parBezugsgroessenwert As Double _
                                        , ByVal parBezugsgroessenHashtable As Hashtable _
                                        , ByVal parWelcherWert As String _
                                        ) As Integer

        ' Returns the ID of the new comparison estimate. Returns 0 when the project cannot be
        ' loaded or the user refuses to overwrite. Reads only the KG_tblKosSummen rows of
        ' parVersionId, so the caller must create them first.
        erstelleVglSchaetzung = Nothing

        Dim locBKBNetID As Integer = 0

        Dim locVersionId As Integer = parVersionId

        Dim locProjekt As New cKoProjekt
        locProjekt.ProNr = parProNr
        locProjekt.LadenTyp = "bVergl=-1"
        locProjekt.Laden()
        ' An ID of 0 after Laden means no project has this number. The method then returns 0
        ' without changing anything.
        If locProjekt.ID = 0 Then
            GoTo L_EXIT
        End If

        Dim bVerglBKBExists As Boolean = False

        ' Searches for an existing comparison estimate (bVergl = -1) of the same cost-group kind.
        ' One match is enough to trigger the overwrite question.
        For Each objBKBNet As cKoBKBNet In locProjekt.KoBKBNetCol
            If objBKBNet.NachLBoderDIN = parNachLBoderDin And objBKBNet.bVergl = -1 Then
                bVerglBKBExists = True
                Exit For
            End If
        Next

        ' Defaults to True, so when no comparison estimate exists, no question is asked.
        Dim bVerglErstellen As Boolean = True

        ' vbYesNo allows only Yes or No. No leaves bVerglErstellen False, and the method returns
        ' 0.
        If bVerglBKBExists Then
            Dim jc As MsgBoxResult = 0
            jc = MsgBox(Trt("Vergleichsprojekt existiert bereits !!!") & vbCrLf & _
                        Trt("Überschreiben ?"), vbQuestion Or vbYesNo, Trt("Vergleichsprojekt erstellen"))

            Select Case jc
                Case MsgBoxResult.Yes
                    bVerglErstellen = True
                Case MsgBoxResult.No
                    bVerglErstellen = False
            End Select
        End If

        If bVerglErstellen Then

            ' Before the new estimate is built, every comparison estimate of this kind is loaded
            ' and removed through delKostenschaetzung. Its key is "K" plus the estimate ID, for
            ' example "K42". Estimates of other kinds, or without bVergl = -1, are kept.
            If bVerglBKBExists Then
                ' zuerst müssen die Verglbkbnets gelöscht werden
                For Each objBKBNet As cKoBKBNet In locProjekt.KoBKBNetCol
                    If objBKBNet.NachLBoderDIN = parNachLBoderDin And objBKBNet.bVergl = -1 Then
                        objBKBNet.Laden()
                        locProjekt.delKostenschaetzung("K" & CStr(objBKBNet.ID), True)
                    End If
                Next
            End If

            ' This label only forms the display name of the new estimate and does not affect the
            ' numeric code sent to the COM object. For example, LA with kind DIN276 gives the
            ' translated "Angebot", then "Vergleichsprojekt", then the display name that
            ' GetAnzeigeNameFromName returns.
            Dim myIstKostenArt As String = ""
            Select Case parWelcherWert
                Case "LV"
                    myIstKostenArt = "LV"
                Case "LA"
                    myIstKostenArt = "Angebot"
                Case "RP"
                    myIstKostenArt = "Rechnungsprüfung"
                Case "KA"
                    myIstKostenArt = "aktueller Kostenstand"
                Case "KPL"
                    myIstKostenArt = "Kostenplanung"
                Case Else
                    myIstKostenArt = "LV"
            End Select

            Dim objAVABKB As cKoBKBNet = Nothing
            ' The arguments follow the same order as in erstelleSchaetzungAusKG_PROJEKT: kind,
            ' name, brutto flag (False), currency "EUR", the MWSt value 19, and a last slot. The
            ' last slot here gets -1, the value the loops above use for bVergl to recognise
            ' comparison estimates.
            locProjekt.neuKostenschaetzung(parNachLBoderDin _
                                            , Trt(myIstKostenArt) & " " & Trt("Vergleichsprojekt") & " " & cKoKostenGrpHead.GetAnzeigeNameFromName(parNachLBoderDin) _
                                            , False _
                                            , "EUR" _
                                            , 19.0# _
                                            , -1 _
                                            )
            ' neuKostenschaetzung leaves the new estimate in KoBKBNetAktuell. Laden fills its
            ' detail tree and Kenngrößen collection, which the following steps need.
            objAVABKB = locProjekt.KoBKBNetAktuell
            objAVABKB.Laden()
            locBKBNetID = objAVABKB.ID

            ' ++++ Übertragen ++++
            ' Kenngrößen zurücksetzen
            Dim objKenngroeseBKBNetAVA As cKoBKBNetKenngroessen
            ' Every nonzero Kenngröße quantity of the new estimate is set to 0, its MengeKZ flag
            ' is cleared and it is saved. MassenLoeschenAlleKenngroessen then runs, so only the
            ' quantities chosen for this comparison are set afterwards.
            For Each objKenngroeseBKBNetAVA In objAVABKB.KoBKBNetKenngroessenCol
                If objKenngroeseBKBNetAVA.Menge <> 0.0# Then
                    objKenngroeseBKBNetAVA.Menge = 0.0#
                    If objKenngroeseBKBNetAVA.MengeKZ Then
                        objKenngroeseBKBNetAVA.MengeKZ = False
                    End If
                    objKenngroeseBKBNetAVA.Speichern()
                End If
            Next
            objAVABKB.MassenLoeschenAlleKenngroessen()

            Dim bMengevorhanden As Boolean = False

            ' With a table from the dialog, each entry sets the quantity of the Kenngröße with the
            ' same Kürzel. Without a table, the single parBezugsgroesse/parBezugsgroessenwert pair
            ' is applied the same way. Values of 0 or less are skipped, and only the first
            ' Kenngröße with a matching Kürzel is set. Example: an entry "X1" with 1200 saves
            ' Menge 1200 on the Kenngröße with Kürzel "X1".
            If parBezugsgroessenHashtable IsNot Nothing Then

                Dim enuBezGrHsh As IDictionaryEnumerator
                enuBezGrHsh = parBezugsgroessenHashtable.GetEnumerator
                While enuBezGrHsh.MoveNext
                    Dim objHshKenngroesseBKBNet As DictionaryEntry = enuBezGrHsh.Current
                    Dim locBezGrWert As Double = objHshKenngroesseBKBNet.Value
                    Dim locBezGrKuerzel As String = objHshKenngroesseBKBNet.Key
                    For Each objKenngroeseBKBNet As cKoBKBNetKenngroessen In objAVABKB.KoBKBNetKenngroessenCol
                        If objKenngroeseBKBNet.KoKenngroessenKuerzel = locBezGrKuerzel And locBezGrWert > 0.0# Then
                            bMengevorhanden = True
                            objKenngroeseBKBNet.Menge = locBezGrWert
                            objKenngroeseBKBNet.Speichern()
                            Exit For
                        End If
                    Next
                End While

            Else

                For Each objKenngroeseBKBNet As cKoBKBNetKenngroessen In objAVABKB.KoBKBNetKenngroessenCol
                    If objKenngroeseBKBNet.KoKenngroessenKuerzel = parBezugsgroesse And parBezugsgroessenwert > 0.0# Then
                        bMengevorhanden = True
                        objKenngroeseBKBNet.Menge = parBezugsgroessenwert
                        objKenngroeseBKBNet.Speichern()
                        Exit For
                    End If
                Next

            End If


            Dim locD1RS As List(Of Hashtable) = Nothing

            ' The KG_Projekt database sits in the directory that WinPfad returns for "PROJEKT".
            ' Every KG_tblKosSummen and KG_tblPositionen query in this class uses this file.
            Dim locDBAVA As String = ModBpIniNET.WinPfad("PROJEKT", False) & "KG_Projekt.BP3DB"

            Dim sDINspalte As String = "sDin"
            ' Kinds whose name starts with "LB" are grouped by the sLB column. Every other kind is
            ' grouped by sDin.
            If objAVABKB.NachLBoderDIN.StartsWith("LB") Then sDINspalte = "sLB"

            ' First query: the sums of all five amount columns per DIN/LB value, for rows without
            ' a usable number. Unusable means empty, NULL, or starting or ending with a space.
            ' Such rows cannot be placed under a cost group, so they are only reported.
            Dim sSQL As String = "SELECT " & sDINspalte & " AS SDIN, SUM(cyGPSchaetz) AS CYGPSCHAETZ, SUM(cyGPGes) AS CYGPGES, SUM(cyAngGPGes) AS CYANGGPGES, " & _
                                 "SUM(cyGPRechGes) AS CYGPRECHGES , SUM(cyGPKS) AS CYGPKS "
            sSQL &= "FROM KG_tblKosSummen "
            sSQL &= "WHERE VersionId = " & CStr(locVersionId) & " "
            'Alle ohne DIN oder Text
            sSQL &= "AND (" & sDINspalte & " = '' OR " & sDINspalte & " IS NULL OR " & sDINspalte & " LIKE ' %' OR " & sDINspalte & " LIKE '% ') "
            sSQL &= "GROUP BY " & sDINspalte & " "
            sSQL &= "ORDER BY " & sDINspalte & " "
            ' The rows are read through the uppercase aliases given in the SELECT, for example
            ' "CYGPGES".
            locD1RS = SetUpSELECT(locDBAVA, sSQL)

            ' Check for empty sDin and sDinText
            Dim locWelcherWertEmptyDIN As String = ""
            Dim locAbfrageAufWerte As String = ""
            ' The value code picks both the summed column to check and the message text. Unknown
            ' codes behave like LV.
            If parWelcherWert = "LV" Then
                locWelcherWertEmptyDIN = Trt("Es sind Positionen (AVA-Werte) für gewähltes Projekt vorhanden, die keine KG/LB Zuordnung haben!") & vbCrLf & _
                                         Trt("Die Summe dieser Positionen beträgt") & ": "
                locAbfrageAufWerte = "cyGPGes".ToUpper
            ElseIf parWelcherWert = "LA" Then
                locWelcherWertEmptyDIN = Trt("Es sind Positionen (Angebots-Werte) für gewähltes Projekt vorhanden, die keine KG/LB Zuordnung haben!") & vbCrLf & _
                                         Trt("Die Summe dieser Positionen beträgt") & ": "
                locAbfrageAufWerte = "cyAngGPGes".ToUpper
            ElseIf parWelcherWert = "RP" Then
                locWelcherWertEmptyDIN = Trt("Es sind Positionen (abgerechneten Werte) für gewähltes Projekt vorhanden, die keine KG/LB Zuordnung haben!") & vbCrLf & _
                                         Trt("Die Summe dieser Positionen beträgt") & ": "
                locAbfrageAufWerte = "cyGPRechGes".ToUpper
            ElseIf parWelcherWert = "KA" Then
                locWelcherWertEmptyDIN = Trt("Es sind Positionen (Kostenstandwerte) für gewähltes Projekt vorhanden, die keine KG/LB Zuordnung haben!") & vbCrLf & _
                                         Trt("Die Summe dieser Positionen beträgt") & ": "
                locAbfrageAufWerte = "cyGPKS".ToUpper
            ElseIf parWelcherWert = "KPL" Then
                locWelcherWertEmptyDIN = Trt("Es sind Freie KGs/LBs für gewähltes Projekt vorhanden, die nicht in das Vegleichsprojekt übenommen werden!") & vbCrLf & _
                                         Trt("Die Summe beträgt") & ": "
                locAbfrageAufWerte = "cyGPSchaetz".ToUpper
            Else
                locWelcherWertEmptyDIN = Trt("Es sind Positionen (AVA-Werte) für gewähltes Projekt vorhanden, die keine KG/LB Zuordnung haben!") & vbCrLf & _
                                         Trt("Die Summe dieser Positionen beträgt") & ": "
                locAbfrageAufWerte = "cyGPGes".ToUpper
            End If


            Dim bExistEmptyDIN As Boolean = False
            Dim locEmptyDINWerte As Decimal = 0.0#

            ' Totals the chosen column over the rows without a number. Example: rows with 150 and
            ' -30 give 120, and the message ends with "120 EUR". Rows whose sum is 0 are ignored,
            ' and if every row is 0, no message appears.
            For Each actD1Hash As Hashtable In locD1RS
                'Check for irregular DIN
                Dim locD1Wert As Decimal = 0.0#
                locD1Wert = CDec(actD1Hash.Item(locAbfrageAufWerte))
                If locD1Wert <> 0.0# Then
                    locEmptyDINWerte += locD1Wert
                    bExistEmptyDIN = True
                End If
            Next
            If bExistEmptyDIN Then
                locWelcherWertEmptyDIN &= locEmptyDINWerte.ToString & " EUR"
                MsgBox(locWelcherWertEmptyDIN, vbSystemModal Or vbInformation, Trt("Vergleichsprojekt erstellen"))
            End If

            ' Second query: the same sums for rows with a non-empty, non-NULL DIN/LB value. This
            ' result is what addKGsToVglSchaetzung places into the estimate. A value with a
            ' leading or trailing blank satisfies the conditions of both queries.
            sSQL = "SELECT " & sDINspalte & " AS SDIN, SUM(cyGPSchaetz) AS CYGPSCHAETZ, SUM(cyGPGes) AS CYGPGES, SUM(cyAngGPGes) AS CYANGGPGES, " & _
            "SUM(cyGPRechGes) AS CYGPRECHGES , SUM(cyGPKS) AS CYGPKS "
            sSQL &= "FROM KG_tblKosSummen "
            sSQL &= "WHERE VersionId = " & CStr(locVersionId) & " "
            'Alle mit DIN
            sSQL &= "AND NOT (" & sDINspalte & " = '' OR " & sDINspalte & " IS NULL) "
            sSQL &= "GROUP BY " & sDINspalte & " "
            sSQL &= "ORDER BY " & sDINspalte & " "
            locD1RS = SetUpSELECT(locDBAVA, sSQL)

            Dim sWarnungEmptyDIN As String = ""
            Dim locAbfrageKgWerte As String = ""
            ' For an unknown code no warning text is set, and the checked column falls back to
            ' cyGPGes.
            If parWelcherWert = "LV" Then
                sWarnungEmptyDIN = Trt("Keine AVA-Werte für gewähltes Projekt vorhanden!") & vbCrLf & _
                                  Trt("Erstelltes Vergleichsprojekt enthält keine KGs/LBs.")
                locAbfrageKgWerte = "cyGPGes".ToUpper
            ElseIf parWelcherWert = "LA" Then
                sWarnungEmptyDIN = Trt("Keine Angebots-Werte für gewähltes Projekt vorhanden!") & vbCrLf & _
                                  Trt("Erstelltes Vergleichsprojekt enthält keine KGs/LBs.")
                locAbfrageKgWerte = "cyAngGPGes".ToUpper
            ElseIf parWelcherWert = "RP" Then
                sWarnungEmptyDIN = Trt("Keine abgerechneten Werte für gewähltes Projekt vorhanden!") & vbCrLf & _
                                  Trt("Erstelltes Vergleichsprojekt enthält keine KGs/LBs.")
                locAbfrageKgWerte = "cyGPRechGes".ToUpper
            ElseIf parWelcherWert = "KA" Then
                sWarnungEmptyDIN = Trt("Kein Kostenstand für gewähltes Projekt vorhanden!") & vbCrLf & _
                                  Trt("Erstelltes Vergleichsprojekt enthält keine KGs/LBs.")
                locAbfrageKgWerte = "cyGPKS".ToUpper
            ElseIf parWelcherWert = "KPL" Then
                sWarnungEmptyDIN = Trt("Keine Schätzwerte für gewähltes Projekt vorhanden!") & vbCrLf & _
                                   Trt("Erstelltes Vergleichsprojekt enthält keine KGs/LBs.")
                locAbfrageKgWerte = "cyGPSchaetz".ToUpper
            Else
                locAbfrageKgWerte = "cyGPGes".ToUpper
            End If

            ' bExistKGDaten stays True only if every row has 0 in the chosen column, which
            ' includes the case of no rows at all. Then the "contains no KGs/LBs" warning is
            ' shown, and the estimate is still built.
            Dim bExistKGDaten As Boolean = True
            For Each actD1Hash As Hashtable In locD1RS
                If CDec(actD1Hash.Item(locAbfrageKgWerte)) <> 0 Then
                    bExistKGDaten = False
                    Exit For
                End If
            Next
            If bExistKGDaten Then
                MsgBox(sWarnungEmptyDIN, vbInformation Or vbSystemModal, Trt("Vergleichsprojekt erstellen"))
            End If

            ' bNoNewCalc suppresses recalculation while addKGsToVglSchaetzung saves many details.
            ' It is reset before the single NewCalcAll("GPSCHAETZ") call for the whole estimate.
            objAVABKB.bNoNewCalc = True

            addKGsToVglSchaetzung(locD1RS, locAbfrageKgWerte, objAVABKB)
            objAVABKB.bNoNewCalc = False

            objAVABKB.NewCalcAll("GPSCHAETZ")

        End If

L_EXIT:
        ' Also reached by GoTo when the project is missing, and left at 0 when the user declined
        ' to overwrite.
        erstelleVglSchaetzung = locBKBNetID

    End Function




    ''' <summary>
    ''' löschen der Daten in KG_Projekt.bp3db
    ''' unter dem Index VersionId
    ''' </summary>
    ''' <param name="parVersionId"></param>
    ''' <remarks></remarks>
    Private Sub deleteFromKG_Projekt(ByVal parVersionId As Integer)
        ' Removes the rows of one VersionId from KG_Projekt.BP3DB. Four tables are keyed by their
        ' VersionId column, while KG_VersionDruck is keyed by its Id column. Example: VersionId 7
        ' gives "DELETE FROM KG_tblKosSummen WHERE VersionId = 7" and finally "DELETE FROM
        ' KG_VersionDruck WHERE Id = 7".
        Dim locDB As String
        locDB = ModBpIniNET.WinPfad("PROJEKT", False) & "KG_Projekt.BP3DB"
        ' A single template with <TABELLE> and <FELD> placeholders. Replace returns a new string
        ' each time, so the template stays intact for the next table.
        Dim locsSQL As String = "DELETE FROM <TABELLE> WHERE <FELD> = " & CStr(parVersionId)
        Dim locRealSQL As String = ""
        locRealSQL = locsSQL.Replace("<TABELLE>", "KG_Druckbeschreibung").Replace("<FELD>", "VersionId")
        SetUpNonSELECT(locDB, locRealSQL)
        locRealSQL = locsSQL.Replace("<TABELLE>", "KG_tblKosDinZus").Replace("<FELD>", "VersionId")
        SetUpNonSELECT(locDB, locRealSQL)
        locRealSQL = locsSQL.Replace("<TABELLE>", "KG_tblKosSummen").Replace("<FELD>", "VersionId")
        SetUpNonSELECT(locDB, locRealSQL)
        locRealSQL = locsSQL.Replace("<TABELLE>", "KG_tblPositionen").Replace("<FELD>", "VersionId")
        SetUpNonSELECT(locDB, locRealSQL)

        locRealSQL = locsSQL.Replace("<TABELLE>", "KG_VersionDruck").Replace("<FELD>", "Id")
        SetUpNonSELECT(locDB, locRealSQL)
    End Sub

    ''' <summary>
    ''' eine Bkb-Schätzung soll in einem String verpackt werden.
    ''' Aufbau: Kennung Chr(158) Nr Chr(158) Bezeichnung Chr(158) Wert Chr(158) Ebene '|'
    ''' </summary>
    ''' <param name="parProNr"></param>
    ''' <param name="parKoID"></param>
    ''' <param name="parNachLBOderDin"></param>
    ''' <param name="parBrutto"></param>
    ''' <param name="parMitLosBTGliederung"></param>
    ''' <returns>Objektstring</returns>
    ''' <remarks></remarks>
    '''
    Public Function erstelleStringForOBJ(ByVal parProNr As String _
                                        , ByVal parKoID As Integer _
                                        , ByVal parNachLBOderDin As String _
                                        , ByVal parBrutto As Boolean _
                                        , ByVal parMitLosBTGliederung As Boolean _
                                        ) As String
        ' Returns one record per tree node. Records are separated by "|", and the fields Kennung,
        ' Nr, Bezeichnung, amount and tree level are separated by Chr(158). On a lookup failure it
        ' returns an empty string, with a message in every case except a selected ID that is not
        ' in the project.
        Dim retStr As String = ""

        Dim locKoProjekt As New cKoProjekt
        locKoProjekt.ProNr = parProNr
        locKoProjekt.LadenTyp = ""
        locKoProjekt.Laden()

        If locKoProjekt.ID = 0 Then
            MsgBox(Trt("Projekt nicht gefunden: " & parProNr))
            Return retStr
        End If

        ' Collects the project's estimates of the requested kind in a VB Collection keyed "I" plus
        ' the ID, for example "I12", so Contains can test a given ID directly.
        Dim locKoBKBNetCol As New Collection
        Dim locKoBKBNet As cKoBKBNet
        For Each locKoBKBNet In locKoProjekt.KoBKBNetCol
            If locKoBKBNet.NachLBoderDIN = parNachLBOderDin Then
                locKoBKBNetCol.Add(locKoBKBNet, "I" & locKoBKBNet.ID)
            End If
        Next

        If locKoBKBNetCol.Count = 0 Then
            MsgBox(Trt("Keine Schätzung gefunden: " & parNachLBOderDin))
            Return retStr
        End If

        Dim locID As Integer = 0
        ' A positive parKoID must belong to an estimate of this kind, otherwise the empty string
        ' is returned. A value of 0 or less means the estimate is chosen below.
        If parKoID > 0 Then
            If Not locKoBKBNetCol.Contains("I" & parKoID) Then
                MsgBox(Trt("Schätzung nicht gefunden BKBNet.ID: " & CStr(parKoID) & "   " & parNachLBOderDin))
                Return retStr
            End If
            locID = parKoID
        End If

        ' With several candidates the user picks one in frmAuswahl. With exactly one, it is used
        ' without asking. Collection indices start at 1, so locKoBKBNetCol(1) is that single
        ' estimate.
        If locID = 0 Then
            'Auswahl der Schätzungen
            If locKoBKBNetCol.Count > 1 Then
                Dim frmSel As New frmAuswahl
                frmSel.bWithMultilineSelect = False
                frmSel.CollOfSingleDBObjects = locKoBKBNetCol
                frmSel.typeOfObjects = GetType(cKoBKBNet)
                frmSel.ShowDialog()
                ' RetID is used as returned. If it matches no estimate in the loop below, the
                ' empty string is returned without a message.
                locID = frmSel.RetID
            Else
                locID = CType(locKoBKBNetCol(1), cKoBKBNet).ID
            End If
        End If

        Dim locKoBKBNetAktuell As cKoBKBNet = Nothing
        ' Fetches the estimate again from KoBKBNetCol by ID. It is made current on the project
        ' before Laden fills its detail tree.
        For Each locKoBKBNet In locKoProjekt.KoBKBNetCol
            If locKoBKBNet.ID = locID Then
                locKoBKBNetAktuell = locKoBKBNet
                Exit For
            End If
        Next

        If locKoBKBNetAktuell Is Nothing Then
            Return retStr
        End If

        locKoProjekt.KoBKBNetAktuell = locKoBKBNetAktuell
        locKoBKBNetAktuell.Laden()

        ' With Los/Bauteil structure, the whole detail tree is written starting at its root node.
        ' Without it, only a root record is written, followed by the DIN sums from SummenNachDIN.
        If parMitLosBTGliederung Then
            ' beginnend mit dem Wurzelknoten über den ganzen Baum

            Dim lcoParentTreeNode As TreeNode = locKoBKBNetAktuell.TvDetailTree.Nodes(0)
            BuildObjStrRekursiv(lcoParentTreeNode, parBrutto, retStr)

        Else

            ' Wurzelknoten
            Dim locKoBkbNetDetailParent As cKoBKBNetDetail = locKoBKBNetAktuell.TvDetailTree.Nodes(0).Tag
            Dim locParentTreeNode As TreeNode

            ' In the flat variant the root record always carries 0 as amount and 0 as level.
            With locKoBkbNetDetailParent
                retStr = retStr & .Kennung.ToString & Chr(158) & _
                                .Nr.ToString & Chr(158) & _
                                .Bezeichnung.ToString.Trim & Chr(158) & _
                                0.ToString & Chr(158) & _
                                CInt(0) & "|"
            End With

            ' Summen der Positionen an Kostengruppen auflisten
            locKoBKBNetAktuell.Aktualisiere_SummenNachDIN(locKoBkbNetDetailParent, parBrutto)
            ' After Aktualisiere_SummenNachDIN, the recursion walks the separate SummenNachDIN
            ' tree, whose nodes carry cKoKostenGrpDetail objects, instead of the estimate tree.
            locParentTreeNode = locKoBKBNetAktuell.SummenNachDIN.TvDetailTree.Nodes(0)

            BuildObjStrRekursivSummenNachDIN(locParentTreeNode, retStr)

        End If

        ' Every record ends with "|", so the final separator is removed. Example: "A|B|" becomes
        ' "A|B".
        If retStr.EndsWith("|") Then
            retStr = retStr.Substring(0, retStr.Length - 1)
        End If

        Return retStr

    End Function

    '
    Private Sub BuildObjStrRekursivSummenNachDIN(ByVal parNodeParent As TreeNode, ByRef parRetStr As String)

        ' Appends records of the sums tree depth-first. A node with GPSchaetzSum 0 is skipped
        ' along with its subtree, except the root named MYROOT. The root is visited but never
        ' written, because only node names starting with "D" produce a DINNR record.
        Dim locKGDetailParent As cKoKostenGrpDetail
        locKGDetailParent = parNodeParent.Tag

        ' locShowZeroVal is True when any child has a nonzero sum. The node is then written with 0
        ' and its children carry the amounts, so each amount appears only once. Example: a group
        ' with 500 whose children hold 300 and 200 is written as 0, followed by 300 and 200. A
        ' group with 500 whose children are all 0 is written as 500, and its children are not
        ' visited.
        Dim locShowZeroVal As Boolean = False
        If locKGDetailParent.GPSchaetzSum <> 0.0# Or parNodeParent.Name = "MYROOT" Then
            For Each nextNode As TreeNode In parNodeParent.Nodes
                Dim nextDetail As cKoKostenGrpDetail = nextNode.Tag
                If nextDetail.GPSchaetzSum <> 0.0# Then
                    locShowZeroVal = True
                    Exit For
                End If
            Next

            ' nur Kostengruppe kennung DINNR übergeben
            If parNodeParent.Name.StartsWith("D") Then
                With locKGDetailParent
                    parRetStr = parRetStr & "DINNR" & Chr(158) & _
                                    .DINNummer.ToString & Chr(158) & _
                                    .Bezeichnung.ToString.Trim & Chr(158) & _
                                    IIf(locShowZeroVal, 0, .GPSchaetzSum).ToString & Chr(158) & _
                                    parNodeParent.Level & "|"
                End With
            End If

            If locShowZeroVal Then
                For Each nextNode As TreeNode In parNodeParent.Nodes
                    BuildObjStrRekursivSummenNachDIN(nextNode, parRetStr)
                Next
            End If
        End If
    End Sub

    '
    Private Sub BuildObjStrRekursiv(ByVal parNodeParent As TreeNode, ByVal parBrutto As Boolean, ByRef parRetStr As String)

        Dim locKoBKBNetdetail As cKoBKBNetDetail
        Dim locParentBKBnet As cKoBKBNet
        ' Appends records for the estimate's detail tree depth-first, using the brutto or netto
        ' amount as parBrutto requests. A node whose GPSchaetz is 0 is skipped together with its
        ' whole subtree.
        locKoBKBNetdetail = parNodeParent.Tag
        ' The estimate that owns the detail is needed to search for DINNR details below it.
        locParentBKBnet = locKoBKBNetdetail.KoBKBNetParent

        Dim locShowZeroVal As Boolean = False
        If locKoBKBNetdetail.GPSchaetz <> 0.0# Then

            ' A computed node (GPSchaetzErrechnet) is written with 0 and its children are visited,
            ' so the amounts appear at the children. A DINNR node for which
            ' getBKBDetailColOfKennung returns no DINNR entries is instead written with its own
            ' amount, and its children are skipped. A node with an entered value is written with
            ' that value, and the descent stops there.
            If locKoBKBNetdetail.GPSchaetzErrechnet Then
                locShowZeroVal = True
                If locKoBKBNetdetail.Kennung = "DINNR" Then
                    If locParentBKBnet.getBKBDetailColOfKennung("DINNR", locKoBKBNetdetail).Count = 0 Then
                        locShowZeroVal = False
                    End If
                End If
            End If

            With locKoBKBNetdetail
                Dim locValue As Decimal = 0.0#
                If parBrutto Then
                    locValue = .GPSchaetzBrutto
                Else
                    locValue = .GPSchaetzNetto
                End If

                ' The level is TreeNode.Level, so the root writes 0, its children 1, and so on.
                parRetStr = parRetStr & .Kennung.ToString & Chr(158) & _
                .Nr.ToString & Chr(158) & _
                .Bezeichnung.ToString.Trim & Chr(158) & _
                                      IIf(locShowZeroVal, 0, locValue).ToString & Chr(158) & _
                                      parNodeParent.Level & "|"

            End With

            If locShowZeroVal Then
                Dim NextNode As TreeNode
                For Each NextNode In parNodeParent.Nodes
                    BuildObjStrRekursiv(NextNode, parBrutto, parRetStr)
                Next
            End If
        End If

    End Sub

#End Region

#Region "Schätzung aus LVs"
    ''' <summary>
    ''' Creates a new estimate in parProNrZiel from the LVs of parProNrQuell. Returns the new
    ''' estimate ID, -1 when the dialog is cancelled, -2 when no estimate was created, and 2 when
    ''' the COM object cannot be created. parSchaetzungAktivSetzen is ByRef and receives the choice
    ''' made in the dialog.
    ''' </summary>
    Public Function erstelleSchaetzungAusLVs(ByVal parProNrZiel As String _
                                             , ByVal parProNrQuell As String _
                                             , ByVal parLVHeaderIdsSepByKomma As String _
                                             , ByVal parSchaetzungBez As String _
                                             , ByRef parSchaetzungAktivSetzen As Boolean _
                                             , ByVal parSchaetzungWaehrung As String _
                                             , ByVal parSchaetzungMWSTLosBauFre As Double _
                                             , ByVal parNachLBOderDin As String _
                                             , ByVal parBrutto As Boolean _
                                             , ByVal parWelcherWert As String _
                                             , ByVal parDeleteFromKG_Projekt As Boolean _
                                             , ByRef parMitLos As Boolean _
                                             , ByRef parMitBT As Boolean _
                                             , ByVal parUebernehmeBudgetAktivSchaetzungOderProjekt As Boolean _
                                             ) As Integer
        'parWelcherWert:
        'LV  - Leistungsverzeichnis
        'LA  - Angebot
        'RP  - Rechnungsprüfung
        'KA  - aktueller Kostenstand

        erstelleSchaetzungAusLVs = 0


        ' Every input is copied to a local so the dialog's answers can replace it. Of the inputs,
        ' only parSchaetzungAktivSetzen is written back to the caller.
        Dim locProNrQuell As String = parProNrQuell
        Dim locLVHeaderIdsSepByKomma As String = parLVHeaderIdsSepByKomma
        Dim locSchaetzungBez As String = parSchaetzungBez
        Dim locSchaetzungAktivSetzen As Boolean = parSchaetzungAktivSetzen
        Dim locSchaetzungWaehrung As String = parSchaetzungWaehrung
        Dim locSchaetzungMWSTLosBauFre As Double = parSchaetzungMWSTLosBauFre
        Dim locNachLBOderDin As String = parNachLBOderDin
        Dim locBrutto As Boolean = parBrutto
        Dim locWelcherWert As String = parWelcherWert
        Dim locMitLos As Boolean = parMitLos
        Dim locMitBT As Boolean = parMitBT

        ' Position copying can only be switched on through the dialog. Callers that pass every
        ' parameter never get positions copied.
        Dim locMitPositionen As Boolean = False

        Dim frmFromLV As New frmSchaetzungAusLVsErstellen

        Dim locDatum As Date
        'Eingabe Bezeichnung
        If locSchaetzungBez.Trim = "" Then
            ' An empty name is replaced by the current date and time, formatted for the current
            ' culture, plus " / " and the translated "Schätzung aus LVs".
            locDatum = Now()
            locSchaetzungBez = locDatum.ToString & " / " & Trt("Schätzung aus LVs")
        End If
        '
        If locSchaetzungWaehrung.Trim = "" Or locSchaetzungWaehrung.Length > 3 Then locSchaetzungWaehrung = "EUR"
        '
        If locSchaetzungMWSTLosBauFre = Nothing Then locSchaetzungMWSTLosBauFre = 19.0#

        ' Defaults are applied before the dialog. A blank currency, or one longer than three
        ' characters, becomes "EUR". A MWSt value of 0, which equals Nothing for a Double, becomes
        ' 19. The dialog opens only when the source project, the LV ID list, the kind or the value
        ' code is empty.
        If locProNrQuell = "" Or locLVHeaderIdsSepByKomma = "" Or locNachLBOderDin = "" Or locWelcherWert = "" Then

            frmFromLV.Cursor = Cursors.Arrow
            frmFromLV.Text = Trt("Neue Schätzung aus LVs")

            frmFromLV.ProNr = locProNrQuell
            frmFromLV.LVIDsToTakeSepByKomma = locLVHeaderIdsSepByKomma
            frmFromLV.SchaetzungBez = locSchaetzungBez
            frmFromLV.SchaetzungAktivSetzen = locSchaetzungAktivSetzen
            frmFromLV.SchaetzungWaehrung = locSchaetzungWaehrung
            frmFromLV.SchaetzungMWSTLosBauFre = locSchaetzungMWSTLosBauFre
            frmFromLV.KostengruppenArt = locNachLBOderDin
            frmFromLV.Brutto = locBrutto
            frmFromLV.KostenberechnungsArt = locWelcherWert
            frmFromLV.MitLos = locMitLos
            frmFromLV.MitBT = locMitBT

            ' Modal. Values are read back only when OK was pressed; Cancel returns -1 before any
            ' data is produced.
            frmFromLV.ShowDialog()

            If Not frmFromLV.OkPressed Then
                erstelleSchaetzungAusLVs = -1
                Exit Function
            End If
            '
            locProNrQuell = frmFromLV.ProNr
            locLVHeaderIdsSepByKomma = frmFromLV.LVIDsToTakeSepByKomma
            locSchaetzungBez = frmFromLV.SchaetzungBez
            locSchaetzungAktivSetzen = frmFromLV.SchaetzungAktivSetzen
            locSchaetzungWaehrung = frmFromLV.SchaetzungWaehrung
            locSchaetzungMWSTLosBauFre = frmFromLV.SchaetzungMWSTLosBauFre
            locNachLBOderDin = frmFromLV.KostengruppenArt
            locBrutto = frmFromLV.Brutto
            locWelcherWert = frmFromLV.KostenberechnungsArt
            locMitLos = frmFromLV.MitLos
            locMitBT = frmFromLV.MitBT
            locMitPositionen = frmFromLV.MitPositionen

        End If

        ' Error trapping is switched on only outside the design environment. In the IDE, errors
        ' surface where they occur.
        If Not IsDesignNET() Then
            On Error GoTo L_ERR
        End If

        Dim ObjAVAProKos As Object = Nothing

        Dim ProNr As String = locProNrQuell
        Dim NachLBOderDin As String = locNachLBOderDin
        Dim Brutto As Boolean = locBrutto
        ' Passed to the late-bound Make_ProKos_Kostenstand as a variable. The returned value then
        ' keys every later read and the final delete.
        Dim VersionId As Integer = 0
        Dim MitpsLOSBTNrS As String = ""
        ' Always True in this path.
        Dim nMitLOSBTNr As Boolean = True
        ' Sums per Los/Bauteil are requested from the COM object whenever either structure is
        ' wanted.
        Dim MitSchaetzGP As Boolean = (locMitLos Or locMitBT)

        ObjAVAProKos = CreateObject("bp_AVA_ProKos.cls_AVA_ProKos")
        If ObjAVAProKos Is Nothing Then
            MsgBox(Trt("Keine Daten vorhanden!"), vbCritical Or vbQuestion Or vbSystemModal, "bp_AVA_ProKos.dll")
            Return 2
        End If

        'Zuweisung der Ist-Kostenart
        Dim locSelectedIstKostenArt As Short = 0
        ' Uses the same code-to-number mapping as erstelleVergleichsprojekt, except that KPL has
        ' no case here and so maps to 2, like LV.
        Select Case locWelcherWert
            Case "LV"
                locSelectedIstKostenArt = 2
            Case "LA"
                locSelectedIstKostenArt = 3
            Case "RP"
                locSelectedIstKostenArt = 4
            Case "KA"
                locSelectedIstKostenArt = 5
            Case Else
                locSelectedIstKostenArt = 2 '.cALV
        End Select
        ObjAVAProKos.nMitMenge = locSelectedIstKostenArt

        'nur die gewählten LVs auswerten
        ObjAVAProKos.sLVIds_withKommas = locLVHeaderIdsSepByKomma

        ' sLVIds_withKommas limits the COM evaluation to the chosen LV headers. The filter string
        ' excludes the structure that is not wanted: Los only gives "|NOBT|", Bauteil only gives
        ' "|NOLOS|", and both or neither leave it empty.
        If locMitLos And Not locMitBT Then
            MitpsLOSBTNrS = "|NOBT|"
        End If
        If locMitBT And Not locMitLos Then
            MitpsLOSBTNrS = "|NOLOS|"
        End If

        'Kostenstand in KG_Projekt erstellen
        ObjAVAProKos.Make_ProKos_Kostenstand(ProNr, NachLBOderDin, Brutto, VersionId, MitpsLOSBTNrS, nMitLOSBTNr, MitSchaetzGP)

        ' The builder receives empty Bezugsgröße values. For a different source project it
        ' therefore always asks for the factor in frmBezugsgroessenAbfrage.
        erstelleSchaetzungAusLVs = erstelleSchaetzungAusKG_PROJEKT(parProNrZiel, locProNrQuell, locSchaetzungBez, locSchaetzungAktivSetzen, locSchaetzungWaehrung, locSchaetzungMWSTLosBauFre, locNachLBOderDin, locBrutto, VersionId, locWelcherWert, locMitLos, locMitBT, parUebernehmeBudgetAktivSchaetzungOderProjekt, "", 0.0#, 0.0#)

        ' Positions are copied only into a freshly created estimate (a positive ID), and only when
        ' the dialog asked for them. A result of 0 or less becomes -2.
        If erstelleSchaetzungAusLVs > 0 Then
            If locMitPositionen Then
                Dim locBkbNetID As Integer = erstelleSchaetzungAusLVs
                Dim locVersionID As Integer = VersionId

                uebertragePositionen(locProNrQuell, parProNrZiel, locNachLBOderDin, locBkbNetID, locVersionID, locWelcherWert)
            End If
        Else
            erstelleSchaetzungAusLVs = -2
        End If
        ' Writes the dialog's "set active" choice back to the ByRef argument.
        parSchaetzungAktivSetzen = locSchaetzungAktivSetzen

        ' The KG_Projekt rows are deleted last, after both the estimate builder and
        ' uebertragePositionen have read them.
        If parDeleteFromKG_Projekt Then
            deleteFromKG_Projekt(VersionId)
        End If

        ' Clears any error passed over by Resume Next, so L_ERR treats the normal path as free of
        ' errors.
        Err.Clear()

' Same handler pattern as in erstelleVergleichsprojekt. Both paths end here, release the COM
' object and keep the result assigned above.
L_ERR:
        If Err.Number <> 0 Then
            If IsDesignNET() Then
                Stop
                Resume
            End If
            Resume Next
        End If

        If Not ObjAVAProKos Is Nothing Then
            Call System.Runtime.InteropServices.Marshal.ReleaseComObject(ObjAVAProKos)
        End If
        ObjAVAProKos = Nothing

        Exit Function

    End Function

    ''' <summary>
    ''' Positionen aus den LVs des Quellprojektes unter die Kostengruppen der Zielschätzung übertragen
    ''' </summary>
    ''' <param name="parProNrQuell"></param>
    ''' <param name="parProNrZiel"></param>
    ''' <param name="parNachLBoderDIN"></param>
    ''' <param name="parBKBNetIDZiel"></param>
    ''' <param name="parVersionId">VersionId in KG_Projekt</param>
    ''' <param name="parWelcherWert"></param>
    ''' <returns>0 oder -1 im Fehlerfall</returns>
    ''' <remarks></remarks>
    Private Function uebertragePositionen(ByVal parProNrQuell As String _
                                          , ByVal parProNrZiel As String _
                                          , ByVal parNachLBoderDIN As String _
                                          , ByVal parBKBNetIDZiel As Integer _
                                          , ByVal parVersionId As Integer _
                                          , ByVal parWelcherWert As String _
                                          ) As Integer
        ' Copies the single LV positions behind each KG/LB or free entry of the target estimate as
        ' child positions. Quantities and prices come from KG_tblPositionen of parVersionId, and
        ' texts come from the source LV files. Returns 0 on success and also when the estimate is
        ' not found, and -1 after an exception.
        Dim locRet As Integer = 0
        Dim ftmProgress As frmProgress = Nothing
        Dim objAVABKB As cKoBKBNet = Nothing
        Try
            Dim locProjekt As New cKoProjekt
            locProjekt.ProNr = parProNrZiel
            locProjekt.LadenTyp = ""
            ' Laden with kind and ID restricts the collection. Anything other than exactly one
            ' estimate ends the method with 0.
            locProjekt.Laden(parNachLBoderDIN, parBKBNetIDZiel.ToString)
            If locProjekt.KoBKBNetCol.Count <> 1 Then
                Return locRet
            End If

            objAVABKB = CType(locProjekt.KoBKBNetCol(1), cKoBKBNet)
            objAVABKB.Laden()
            ' Root total before the copy. It is compared with the total after recalculation, in
            ' the development environment only.
            Dim loccyGesamtVorher As Decimal = CType(objAVABKB.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPSchaetz
            ' Recalculation stays off while positions are inserted and runs once at the end.
            objAVABKB.bNoNewCalc = True

            Dim locDetailHash As New Hashtable
            ' Collects every detail of the tree flat into a hashtable, so they are processed in no
            ' defined order. Each detail only receives its own positions.
            objAVABKB.getAllChildsBKBNetDetailRekursiv(objAVABKB.TvDetailTree.Nodes(0), locDetailHash)

            ftmProgress = New frmProgress
            ' The maximum counts every detail, but only KG/LB and free entries advance the bar.
            ftmProgress.PB1.Maximum = locDetailHash.Count
            ftmProgress.Show()
            ftmProgress.PB1.Refresh()
            Dim abortedFlag As Boolean = False

            For Each locDetail As cKoBKBNetDetail In locDetailHash.Values
                ' Only cost-group, LB and free entries receive positions. Every other detail is
                ' skipped.
                If locDetail.DetailIsKGorLB OrElse locDetail.DetailIsFREIEKGorLB Then
                    ftmProgress.PB1.PerformStep()
                    ftmProgress.PB1.Refresh()

                    ' Aborted is read from the progress form after each step. Leaving the loop
                    ' here skips the final recalculation.
                    abortedFlag = ftmProgress.Aborted
                    If abortedFlag Then
                        Exit For
                    End If

                    Dim locsDIN As String = locDetail.Nr
                    ' "_???" marks an entry without a number. For a FRENR detail it selects rows
                    ' whose DIN/LB column is empty or NULL.
                    If locsDIN.Trim = "" Then locsDIN = "_???"

                    Dim locPosRS As List(Of Hashtable) = Nothing

                    ' Same KG_Projekt file and DIN/LB column choice as the sum queries, plus the
                    ' matching text column.
                    Dim locDBAVA As String = ModBpIniNET.WinPfad("PROJEKT", False) & "KG_Projekt.BP3DB"
                    Dim sDINspalte As String = "sDin"
                    Dim sDinTextSpalte As String = "sDINText"
                    If objAVABKB.NachLBoderDIN.StartsWith("LB") Then
                        sDINspalte = "sLB"
                        sDinTextSpalte = "sLBBez"
                    End If

                    ' Reads single position rows, not sums, for this VersionId. The uppercase
                    ' aliases are the keys used to read each row hashtable.
                    Dim sSQL As String = "SELECT sLV AS SLV, lPosId AS LPOSID, sLos AS SLOSNR, sLosBez as SLOSBEZ, sBT as SBTNR, sBtBez AS SBTBEZ, " & sDINspalte & " AS SDIN, " & sDinTextSpalte & " AS SDINTEXT, " &
                                         "cySchaetzGP AS CYSCHAETZGP, cyGPGes AS CYGPGES, cyAngGPGes AS CYANGGPGES, cyGPRechGes AS CYGPRECHGES , cyGPKS AS CYGPKS, " &
                                         "dMenge1 AS DMENGE1, cyEP1 AS CYEP1, dMenge2 AS DMENGE2, cyEP2 AS CYEP2, dMenge3 AS DMENGE3, cyEP3 AS CYEP3, bSZ AS BSZ "
                    sSQL &= "FROM KG_tblPositionen "
                    sSQL &= "WHERE VersionId = " & CStr(parVersionId) & " "

                    Dim locLosNr As String = ""
                    Dim locBTNr As String = ""
                    ' GetLosNr_BTNr supplies the Los and Bauteil numbers under which the detail
                    ' sits. Each non-empty number narrows the rows, with single quotes doubled for
                    ' the SQL literal.
                    locDetail.GetLosNr_BTNr(locLosNr, locBTNr)
                    If locLosNr <> "" Then
                        sSQL &= "AND sLos = '" & locLosNr.Replace("'", "''") & "' "
                    End If
                    If locBTNr <> "" Then
                        sSQL &= "AND sBT = '" & locBTNr.Replace("'", "''") & "' "
                    End If

                    ' FRENR and DINNR details are matched on the DIN/LB column. Any other Kennung
                    ' gets no DIN condition, so every row of its Los/Bauteil matches.
                    Select Case locDetail.Kennung
                        Case "FRENR"
                            If locsDIN = "_???" Then
                                sSQL &= "AND (" & sDINspalte & " = '' OR " & sDINspalte & " IS NULL) "
                            Else
                                sSQL &= "AND " & sDINspalte & " = '" & locsDIN.Replace("'", "''") & "' "
                            End If
                        Case "DINNR"
                            sSQL &= "AND " & sDINspalte & " = '" & locsDIN.Replace("'", "''") & "' "
                    End Select
                    sSQL &= "ORDER BY sLV, sLos, sBT, " & sDINspalte & ", lPosId "
                    locPosRS = SetUpSELECT(locDBAVA, sSQL)

                    Dim locGPSpalte As String = ""
                    Dim locEPSpalte As String = ""
                    Dim locMengeSpalte As String = ""
                    ' Column set per code: LV uses cyGPGes, cyEP1 and dMenge1; LA uses cyAngGPGes,
                    ' cyEP2 and dMenge2; RP uses cyGPRechGes, cyEP3 and dMenge3. KA sets only
                    ' cyGPKS, and its unit price and quantity are chosen per row further down.
                    ' Unknown codes behave like LV.
                    Select Case parWelcherWert
                        Case "LV"
                            locGPSpalte = "cyGPGes".ToUpper
                            locEPSpalte = "cyEP1".ToUpper
                            locMengeSpalte = "dMenge1".ToUpper
                        Case "LA"
                            locGPSpalte = "cyAngGPGes".ToUpper
                            locEPSpalte = "cyEP2".ToUpper
                            locMengeSpalte = "dMenge2".ToUpper
                        Case "RP"
                            locGPSpalte = "cyGPRechGes".ToUpper
                            locEPSpalte = "cyEP3".ToUpper
                            locMengeSpalte = "dMenge3".ToUpper
                        Case "KA"
                            locGPSpalte = "cyGPKS".ToUpper
                        Case Else
                            locGPSpalte = "cyGPGes".ToUpper
                            locEPSpalte = "cyEP1".ToUpper
                            locMengeSpalte = "dMenge1".ToUpper
                    End Select

                    'Positions-IDs je LV sammeln
                    Dim locLVPosIds As New SortedList
                    ' Groups the position IDs per LV into a comma list with a trailing ", ".
                    ' Example: LV "01" with IDs 12 and 15 gives "12, 15, ". DoEvents lets the
                    ' progress form repaint and react while the rows are read.
                    For Each locPosRow As Hashtable In locPosRS
                        Application.DoEvents()
                        Dim locsLV As String = locPosRow.Item("sLV".ToUpper).ToString
                        Dim locPosId As Integer = CInt(locPosRow.Item("lPosId".ToUpper))
                        If locLVPosIds.Contains(locsLV) Then
                            locLVPosIds.Item(locsLV) = locLVPosIds.Item(locsLV) & locPosId.ToString & ", "
                        Else
                            locLVPosIds.Add(locsLV, locPosId.ToString & ", ")
                        End If
                    Next

                    'Positionen je LV laden
                    Dim locLVPositionen As New SortedList
                    For Each locsLVKey As String In locLVPosIds.Keys
                        Dim locsLV As String = locsLVKey
                        ' Each LV is stored in its own file in the "LV" directory, named source
                        ' project number + "__" + LV number + ".BP3LV". An LV without a file is
                        ' left out, and its rows produce no positions.
                        Dim locLVDB As String = ModBpIniNET.WinPfad("LV", False) & parProNrQuell & "__" & locsLV & ".BP3LV"
                        If UexistNet(locLVDB, False, False) Then
                            Dim locIDs As String = locLVPosIds.Item(locsLVKey).ToString
                            If locIDs <> "" Then
                                ' Trim drops the final space and Substring drops the final comma,
                                ' so "12, 15, " becomes "12, 15", ready for the IN list.
                                locIDs = locIDs.Trim.Substring(0, locIDs.Trim.Length - 1)
                                If locIDs <> "" Then
                                    Dim locWhere As String = "ID IN (" & locIDs & ") "
                                    Dim locOrderBy As String = "ID, LfdNr"
                                    ' Loads the cBaseLV objects with those IDs from the LV file. A
                                    ' Nothing or empty result leaves the LV out of
                                    ' locLVPositionen.
                                    Dim locLVObjList As List(Of SingleDBObj) = GetObjectResultList(locLVDB, GetType(cBaseLV), locWhere, locOrderBy, Nothing, Nothing)
                                    If locLVObjList IsNot Nothing AndAlso locLVObjList.Count <> 0 Then
                                        locLVPositionen.Add(locsLV, locLVObjList)
                                    End If
                                End If
                            End If
                        End If
                    Next

                    If locLVPositionen.Count > 0 Then
                        Dim locBezugPosID As Integer = 0
                        Dim locLetztePosID As Integer = 0
                        ' Walks the rows in query order: LV, Los, Bauteil, DIN, then position ID.
                        ' Each row is matched to its loaded LV object by a linear search on ID.
                        For Each locPosRow As Hashtable In locPosRS
                            Dim locsLV As String = locPosRow.Item("sLV".ToUpper).ToString
                            Dim locLVObjList As List(Of SingleDBObj) = Nothing
                            If locLVPositionen.Contains(locsLV) Then
                                locLVObjList = CType(locLVPositionen.Item(locsLV), List(Of SingleDBObj))
                                Dim locLV As cBaseLV = Nothing
                                For Each locLVObj As cBaseLV In locLVObjList
                                    Dim locPosId As Integer = CInt(locPosRow.Item("lPosId".ToUpper))
                                    If locLVObj.ID = locPosId Then
                                        locLV = locLVObj
                                        Exit For
                                    End If
                                Next

                                If locLV IsNot Nothing Then
                                    ' The new position hangs under the KG/LB or free entry being
                                    ' processed.
                                    Dim locParentID As Integer = locDetail.ID
                                    Dim locPosNr As String = locLV.PosNrForm
                                    Dim locKurztext As String = locLV.Kurztext
                                    Dim locLangtext As Byte() = locLV.Langtext
                                    Dim locQuellLB As String = locLV.QuellLB
                                    Dim locTextQuelle As String = locLV.TextQuelle
                                    Dim locDin As String = locLV.Din
                                    Dim locDinNeu As String = locLV.DinNeu
                                    Dim locDinNeu06 As String = locLV.DinNeu06
                                    Dim locDIN18 As String = locLV.DIN18
                                    Dim locAKS As String = locLV.AKS
                                    Dim locKGFrei1 As String = locLV.KG_Frei1
                                    Dim locEP As Decimal = 0.0#
                                    If Not IsDBNull(locPosRow.Item(locEPSpalte.ToUpper)) Then
                                        locEP = CDec(locPosRow.Item(locEPSpalte.ToUpper))
                                    End If
                                    Dim locDimension As String = locLV.Dimension
                                    Dim locMenge As Double = 0.0#
                                    If Not IsDBNull(locPosRow.Item(locMengeSpalte.ToUpper)) Then
                                        locMenge = CDbl(locPosRow.Item(locMengeSpalte.ToUpper))
                                    End If
                                    Dim locGPGes As Double = 0.0#
                                    If Not IsDBNull(locPosRow.Item(locGPSpalte.ToUpper)) Then
                                        locGPGes = CDbl(locPosRow.Item(locGPSpalte.ToUpper))
                                    End If
                                    ' When the quantity is nonzero, the unit price is recomputed
                                    ' from total and quantity, replacing the stored EP. Example:
                                    ' total 1500 with quantity 12 gives 125. With quantity 0, the
                                    ' stored EP stays, or 0 if it is NULL.
                                    If locMenge <> 0.0# Then
                                        locEP = CDec(locGPGes / locMenge)
                                    End If
                                    Dim locLangtextRTF As String = ""
                                    Dim locAufmassCol As Collection = Nothing
                                    Dim locLVDBName As String = OhnePfad(locLV.FullDatabaseName, True)
                                    Dim locLVID As Integer = locLV.ID
                                    Dim locTextQuelleLV As New cTextQuelleLV(locLVDBName, locLVID)

                                    ' For KA, a row with bSZ set always uses dMenge3 and cyEP3,
                                    ' and the EP is recomputed from cyGPKS whenever dMenge3 is
                                    ' nonzero.
                                    If parWelcherWert = "KA" Then
                                        ' bSZ is stored as a number, and any nonzero value counts
                                        ' as set.
                                        If Not IsDBNull(locPosRow.Item("bSZ".ToUpper)) AndAlso CBool(IIf(CInt(locPosRow.Item("bSZ".ToUpper)) = 0, False, True)) Then
                                            Dim locMenge3 As Double = 0.0#
                                            If Not IsDBNull(locPosRow.Item("dMenge3".ToUpper)) Then
                                                locMenge3 = CDbl(locPosRow.Item("dMenge3".ToUpper))
                                            End If
                                            Dim locEP3 As Decimal = 0.0#
                                            If Not IsDBNull(locPosRow.Item("cyEP3".ToUpper)) Then
                                                locEP3 = CDec(locPosRow.Item("cyEP3".ToUpper))
                                            End If
                                            locEP = locEP3
                                            locMenge = locMenge3
                                            Dim locGP As Double = 0.0#
                                            If Not IsDBNull(locPosRow.Item(locGPSpalte.ToUpper)) Then
                                                locGP = CDbl(locPosRow.Item(locGPSpalte.ToUpper))
                                            End If
                                            If locMenge <> 0.0# Then
                                                locEP = CDec(locGP / locMenge)
                                            End If
                                        Else
                                            Dim locMenge1 As Double = 0.0#
                                            If Not IsDBNull(locPosRow.Item("dMenge1".ToUpper)) Then
                                                locMenge1 = CDbl(locPosRow.Item("dMenge1".ToUpper))
                                            End If
                                            Dim locEP1 As Decimal = 0.0#
                                            If Not IsDBNull(locPosRow.Item("cyEP1".ToUpper)) Then
                                                locEP1 = CDec(locPosRow.Item("cyEP1".ToUpper))
                                            End If
                                            Dim locMenge2 As Double = 0.0#
                                            If Not IsDBNull(locPosRow.Item("dMenge2".ToUpper)) Then
                                                locMenge2 = CDbl(locPosRow.Item("dMenge2".ToUpper))
                                            End If
                                            Dim locEP2 As Decimal = 0.0#
                                            If Not IsDBNull(locPosRow.Item("cyEP2".ToUpper)) Then
                                                locEP2 = CDec(locPosRow.Item("cyEP2".ToUpper))
                                            End If
                                            Dim locMenge3 As Double = 0.0#
                                            If Not IsDBNull(locPosRow.Item("dMenge3".ToUpper)) Then
                                                locMenge3 = CDbl(locPosRow.Item("dMenge3".ToUpper))
                                            End If
                                            Dim locEP3 As Decimal = 0.0#
                                            If Not IsDBNull(locPosRow.Item("cyEP3".ToUpper)) Then
                                                locEP3 = CDec(locPosRow.Item("cyEP3".ToUpper))
                                            End If
                                            Dim locGPKS As Decimal = 0.0#
                                            If Not IsDBNull(locPosRow.Item("cyGPKS".ToUpper)) Then
                                                locGPKS = CDec(locPosRow.Item("cyGPKS".ToUpper))
                                            End If

                                            ' Without bSZ, the third quantity is used if it
                                            ' exceeds the second. Otherwise the second is used if
                                            ' nonzero, otherwise the first if nonzero. The EP is
                                            ' then cyGPKS divided by that quantity. Example:
                                            ' dMenge1 10, dMenge2 8, dMenge3 0, cyGPKS 400: the
                                            ' third is not greater, so 8 is used and the EP
                                            ' becomes 50.
                                            If locMenge3 > locMenge2 Then
                                                locEP = locEP3
                                                locMenge = locMenge3
                                            ElseIf locMenge2 <> 0.0# Then
                                                locEP = locEP2
                                                locMenge = locMenge2
                                            ElseIf locMenge1 <> 0.0# Then
                                                locEP = locEP1
                                                locMenge = locMenge1
                                            End If
                                            If locMenge <> 0.0# Then
                                                locEP = CDec(CDbl(locGPKS) / locMenge)
                                            End If
                                            ' When all three quantities are 0, the position
                                            ' becomes a lump sum: dimension "psch", quantity 1,
                                            ' and the full cyGPKS as EP.
                                            If locMenge1 = 0.0# AndAlso locMenge2 = 0.0# AndAlso locMenge3 = 0.0# Then
                                                locDimension = "psch"
                                                locEP = locGPKS
                                                locMenge = 1.0#
                                            End If
                                        End If
                                    End If

                                    Dim locNeuePosition As cKoBKBNetDetail = Nothing
                                    ' The ID of the previous new position is passed as
                                    ' locLetztePosID and updated after each successful insert, so
                                    ' each insert receives the one made before it. locBezugPosID
                                    ' stays 0 throughout.
                                    locNeuePosition = objAVABKB.insPosition(locParentID, locLetztePosID, locBezugPosID, locPosNr, locKurztext, locLangtext, locQuellLB, locTextQuelle, locDin, locDinNeu, locDinNeu06, locDIN18, locAKS, locKGFrei1, locEP, locDimension, locMenge, locLangtextRTF, locAufmassCol)
                                    If locNeuePosition IsNot Nothing Then
                                        locLetztePosID = locNeuePosition.ID
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next

            ' The progress form is closed and disposed here on the normal path, and in the Catch
            ' block after an exception.
            ftmProgress.PB1.Step = ftmProgress.PB1.Maximum
            ftmProgress.Close()
            ftmProgress.Dispose()
            ftmProgress = Nothing

            ' Only when the run was not aborted is recalculation switched back on and run. In the
            ' development environment, differing root totals before and after are also shown.
            If Not abortedFlag Then
                objAVABKB.bNoNewCalc = False
                objAVABKB.NewCalcAll("GPSCHAETZ")
                Dim loccyGesamtNachher As Decimal = CType(objAVABKB.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPSchaetz
                If bIstEntwicklungNET() AndAlso loccyGesamtVorher <> loccyGesamtNachher Then
                    MsgBox("Gesamtbetrag vor uebertragePositionen: " & CStr(loccyGesamtVorher) & vbCrLf & _
                           "Gesamtbetrag nach uebertragePositionen: " & CStr(loccyGesamtNachher), MsgBoxStyle.SystemModal, "clsBPNetKPL -> erstelleSchaetzung aus LVs")
                End If
            End If

        Catch ex As Exception
            ' On an exception, the progress form is closed, recalculation is switched back on and
            ' run for whatever was inserted so far, and -1 is returned.
            locRet = -1
            If ftmProgress IsNot Nothing Then
                ftmProgress.Close()
                ftmProgress.Dispose()
                ftmProgress = Nothing
            End If
            If objAVABKB IsNot Nothing Then
                objAVABKB.bNoNewCalc = False
                objAVABKB.NewCalcAll("GPSCHAETZ")
            End If
            MsgBox(Trt("Positionen konnten nicht vollständig übertragen werden!") & vbCrLf & ex.Message, vbCritical Or vbSystemModal, Trt("Schätzung aus LVs"))
        End Try

        Return locRet

    End Function

    ''' <summary>
    ''' Werte aus LVs in eine bestehende Schätzung importieren
    ''' </summary>
    ''' <param name="parProNrZiel"></param>
    ''' <param name="parNachLBoderDINZiel"></param>
    ''' <param name="parBKBNetIDZiel"></param>
    ''' <param name="parProNrQuell"></param>
    ''' <param name="parLVHeaderIdsSepByKomma"></param>
    ''' <param name="parWelcherWert"></param>
    ''' <param name="parDeleteFromKG_Projekt"></param>
    ''' <returns>ID der Zielschätzung, 0 nicht gefunden, -1 abgebrochen, -2 Fehler, -3 Los/Bauteil-Gliederung passt nicht</returns>
    ''' <remarks></remarks>
    Public Function importToSchaetzungAusLVs(ByVal parProNrZiel As String _
                                             , ByVal parNachLBoderDINZiel As String _
                                             , ByVal parBKBNetIDZiel As Integer _
                                             , ByVal parProNrQuell As String _
                                             , ByVal parLVHeaderIdsSepByKomma As String _
                                             , ByVal parWelcherWert As String _
                                             , ByVal parDeleteFromKG_Projekt As Boolean _
                                             ) As Integer

        ' Starts from the target estimate ID, which is returned on success. 0, -1, -2 and -3
        ' follow the summary, and 2 is returned when the COM object cannot be created.
        Dim locRet As Integer = parBKBNetIDZiel

        Dim locProjekt As New cKoProjekt
        locProjekt.ProNr = parProNrZiel
        ' Loads the project with only the requested estimate. Anything other than exactly one
        ' estimate is reported as not found, and 0 is returned.
        locProjekt.Laden(parNachLBoderDINZiel, parBKBNetIDZiel.ToString)

        If locProjekt.ID <= 0 Then
            MsgBox(Trt("Zielprojekt nicht gefunden!") & " (" & parProNrZiel & ") ")
            locRet = 0
        ElseIf locProjekt.KoBKBNetCol Is Nothing Then
            MsgBox(Trt("Zielschätzung nicht gefunden!"))
            locRet = 0
        ElseIf locProjekt.KoBKBNetCol.Count <> 1 Then
            MsgBox(Trt("Zielschätzung nicht gefunden!"))
            locRet = 0
        Else
            ' The target estimate supplies the values shown in the dialog: name, currency, MWSt
            ' value, kind, brutto flag and its existing Los/Bauteil structure.
            Dim locKoBKBNetZiel As cKoBKBNet = CType(locProjekt.KoBKBNetCol(1), cKoBKBNet)
            locKoBKBNetZiel.Laden()

            Dim locProNrQuell As String = parProNrQuell
            Dim locLVHeaderIdsSepByKomma As String = parLVHeaderIdsSepByKomma
            Dim locSchaetzungBez As String = locKoBKBNetZiel.Bezeichnung
            Dim locSchaetzungWaehrung As String = locKoBKBNetZiel.Waehrung
            Dim locSchaetzungMWSTLosBauFre As Double = locKoBKBNetZiel.MWStLosBauFre
            Dim locNachLBOderDin As String = locKoBKBNetZiel.NachLBoderDIN
            Dim locBrutto As Boolean = locKoBKBNetZiel.BruttoFlag
            Dim locWelcherWert As String = parWelcherWert
            Dim locMitLos As Boolean = locKoBKBNetZiel.HasLos
            Dim locMitBT As Boolean = locKoBKBNetZiel.HasBauteil

            ' The dialog opens only when the source project, the LV ID list, the kind or the value
            ' code is empty.
            If locProNrQuell = "" Or locLVHeaderIdsSepByKomma = "" Or locNachLBOderDin = "" Or locWelcherWert = "" Then

                Dim frmToLV As New frmToSchaetzungAusLVsImport
                frmToLV.Cursor = Cursors.Arrow
                frmToLV.Text = Trt("In Schätzung aus LVs importieren")

                frmToLV.txtProNrZiel.Text = locProjekt.ProNr
                frmToLV.txtProBezZiel.Text = locProjekt.ProBez

                frmToLV.ProNr = locProNrQuell
                frmToLV.LVIDsToTakeSepByKomma = locLVHeaderIdsSepByKomma
                frmToLV.SchaetzungBez = locSchaetzungBez
                frmToLV.SchaetzungWaehrung = locSchaetzungWaehrung
                frmToLV.SchaetzungMWSTLosBauFre = locSchaetzungMWSTLosBauFre
                frmToLV.KostengruppenArt = locNachLBOderDin
                frmToLV.Brutto = locBrutto
                frmToLV.KostenberechnungsArt = locWelcherWert
                frmToLV.MitLos = locMitLos
                frmToLV.MitBT = locMitBT

                frmToLV.ShowDialog()

                If Not frmToLV.OkPressed Then
                    locRet = -1
                    Return locRet
                End If

                locProNrQuell = frmToLV.ProNr
                locLVHeaderIdsSepByKomma = frmToLV.LVIDsToTakeSepByKomma
                locSchaetzungBez = frmToLV.SchaetzungBez
                locSchaetzungWaehrung = frmToLV.SchaetzungWaehrung
                locSchaetzungMWSTLosBauFre = frmToLV.SchaetzungMWSTLosBauFre
                locNachLBOderDin = frmToLV.KostengruppenArt
                locBrutto = frmToLV.Brutto
                locWelcherWert = frmToLV.KostenberechnungsArt

                'Los-/Bauteilgliederung muss zur Zielschätzung passen
                If Not (locMitLos = frmToLV.MitLos And locMitBT = frmToLV.MitBT) Then
                    ' An import cannot change the structure. If the dialog's Los or Bauteil choice
                    ' differs from the target's, -3 is returned before any KG_Projekt rows are
                    ' created.
                    locRet = -3
                    Return locRet
                End If

            End If

            On Error GoTo L_ERR

            Dim ObjAVAProKos As Object = Nothing

            Dim ProNr As String = locProNrQuell
            Dim NachLBOderDin As String = locNachLBOderDin
            Dim Brutto As Boolean = locBrutto
            Dim VersionId As Integer = 0
            ' Stays empty here, so no Los/Bauteil exclusion filter reaches the COM object.
            Dim MitpsLOSBTNrS As String = ""
            Dim nMitLOSBTNr As Boolean = True
            Dim MitSchaetzGP As Boolean = (locMitLos Or locMitBT)

            ObjAVAProKos = CreateObject("bp_AVA_ProKos.cls_AVA_ProKos")
            If ObjAVAProKos Is Nothing Then
                MsgBox(Trt("Keine Daten vorhanden!"), vbCritical Or vbQuestion Or vbSystemModal, "bp_AVA_ProKos.dll")
                ' Returns 2 directly. No COM object exists yet that would need releasing.
                Return 2
            End If

            Dim locSelectedIstKostenArt As Short = 0
            Select Case locWelcherWert
                Case "LV"
                    locSelectedIstKostenArt = 2
                Case "LA"
                    locSelectedIstKostenArt = 3
                Case "RP"
                    locSelectedIstKostenArt = 4
                Case "KA"
                    locSelectedIstKostenArt = 5
                Case Else
                    locSelectedIstKostenArt = 2 '.cALV
            End Select
            ObjAVAProKos.nMitMenge = locSelectedIstKostenArt

            ObjAVAProKos.sLVIds_withKommas = locLVHeaderIdsSepByKomma

            ObjAVAProKos.Make_ProKos_Kostenstand(ProNr, NachLBOderDin, Brutto, VersionId, MitpsLOSBTNrS, nMitLOSBTNr, MitSchaetzGP)

            ' Returns the target ID, -1 when the user cancels, or 0 on failure. The mapping below
            ' keeps positive values and -1, and turns any other value into -2.
            locRet = importInSchaetzungAusKG_PROJEKT(locKoBKBNetZiel, locProNrQuell, VersionId, locWelcherWert, locMitLos, locMitBT, "", 0.0#, 0.0#)

            If locRet > 0 Then
            ElseIf locRet <> -1 Then
                locRet = -2
            End If

            ' The KG_Projekt rows are deleted only after the import has read them.
            If parDeleteFromKG_Projekt Then
                deleteFromKG_Projekt(VersionId)
            End If

            Err.Clear()

L_ERR:
            If Err.Number <> 0 Then
                If IsDesignNET() Then
                    Stop
                    Resume
                End If
                Resume Next
            End If

            If Not ObjAVAProKos Is Nothing Then
                Call System.Runtime.InteropServices.Marshal.ReleaseComObject(ObjAVAProKos)
            End If
            ObjAVAProKos = Nothing

            Return locRet
        End If

    End Function


    ''' <summary>
    ''' Neue Schätzung aus den Kostensummen in KG_Projekt (VersionId) erstellen
    ''' </summary>
    ''' <param name="parProNrZiel"></param>
    ''' <param name="parProNrQuell"></param>
    ''' <param name="parSchaetzungBez"></param>
    ''' <param name="parSchaetzungAktivSetzen"></param>
    ''' <param name="parSchaetzungWaehrung"></param>
    ''' <param name="parSchaetzungMWSTLosBauFre"></param>
    ''' <param name="parNachLBoderDin"></param>
    ''' <param name="parBrutto"></param>
    ''' <param name="parVersionId"></param>
    ''' <returns>ID der neuen Schätzung</returns>
    ''' <remarks></remarks>
    Private Function erstelleSchaetzungAusKG_PROJEKT(ByVal parProNrZiel As String _
                          , ByVal parProNrQuell As String _
                          , ByVal parSchaetzungBez As String _
                          , ByVal parSchaetzungAktivSetzen As Boolean _
                          , ByVal parSchaetzungWaehrung As String _
                          , ByVal parSchaetzungMWSTLosBauFre As Double _
                          , ByVal parNachLBoderDin As String _
                          , ByVal parBrutto As Boolean _
                          , ByVal parVersionId As Integer _
                          , ByVal parWelcherWert As String _
                          , ByVal parMitLos As Boolean _
                          , ByVal parMitBT As Boolean _
                          , ByVal parUebernehmeBudgetAktivSchaetzungOderProjekt As Boolean _
                          , ByVal parBezugsgroesseKennung As String _
                          , ByVal parBezugsgroesseQuelle As Double _
                          , ByVal parBezugsgroesseZiel As Double _
                          ) As Integer

        ' Creates a new estimate in parProNrZiel from the grouped KG_tblKosSummen sums of
        ' parVersionId. Returns its ID, or 0 when the target project is not found. Lose and
        ' Bauteile are created when parMitLos/parMitBT are set, and amounts are scaled by a
        ' Bezugsgröße factor when the source project differs.
        Dim locBKKoID As Integer = 0

        Dim locVersionId As Integer = parVersionId

        Dim locProjekt As New cKoProjekt
        locProjekt.ProNr = parProNrZiel
        locProjekt.LadenTyp = ""
        locProjekt.Laden()
        ' An ID of 0 means no target project exists. The method then returns 0 before creating
        ' anything.
        If locProjekt.ID = 0 Then
            GoTo L_EXIT
        End If

        ' zuletzt erstellte Schätzung ermitteln
        Dim locBKBNetIDAlt As Integer = 0
        If Not locProjekt Is Nothing Then

            ' The latest estimate by Erstellungsdatum is looked up before neuKostenschaetzung
            ' runs, otherwise the new estimate itself would be found. If several share that date,
            ' the first row returned is used.
            Dim locKoSql As String = "SELECT ID FROM BKBNet WHERE ProjektID = " & CStr(locProjekt.ID) &
                                     " AND Erstellungsdatum = (SELECT MAX(Erstellungsdatum) FROM BKBNet WHERE ProjektID = " & CStr(locProjekt.ID) & ") "
            Dim locProRS As List(Of Hashtable)
            locProRS = SetUpSELECT(locProjekt.FullDatabaseName, locKoSql)

            If locProRS.Count > 0 Then
                ' The ID is read through the uppercase key "ID".
                locBKBNetIDAlt = locProRS(0).Item("ID".ToUpper)
            End If
        End If

        Dim objAVABKB As cKoBKBNet = Nothing
        ' The last argument is 0 here, whereas erstelleVglSchaetzung passes -1 for comparison
        ' estimates.
        locProjekt.neuKostenschaetzung(parNachLBoderDin, parSchaetzungBez, parBrutto, parSchaetzungWaehrung, parSchaetzungMWSTLosBauFre, 0)
        objAVABKB = locProjekt.KoBKBNetAktuell
        objAVABKB.Laden()
        locBKKoID = objAVABKB.ID

        If parUebernehmeBudgetAktivSchaetzungOderProjekt Then

            'Budget übertragen: Vorrangig Aktive Schätzung sonst Projektbudget
            Dim loccyGPBudget As Decimal = 0
            Dim locKoBKBNetQuell As cKoBKBNet
            For Each locKoBKBNetQuell In locProjekt.KoBKBNetCol
                ' Takes the budget from the first active estimate of the same kind. Its brutto or
                ' netto root budget is chosen by the new estimate's BruttoFlag.
                If locKoBKBNetQuell.AktiveSchaetzung And locKoBKBNetQuell.NachLBoderDIN = objAVABKB.NachLBoderDIN Then
                    locKoBKBNetQuell.Laden()
                    If objAVABKB.BruttoFlag Then
                        loccyGPBudget = CType(locKoBKBNetQuell.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPBudgetBrutto
                    Else
                        loccyGPBudget = CType(locKoBKBNetQuell.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPBudgetNetto
                    End If
                    Exit For
                End If
            Next
            ' If no active estimate gave a budget, or it was 0, the project's GesSchaetzSumme is
            ' used instead. A result that is still 0 leaves the new root budget untouched.
            If loccyGPBudget = 0 Then loccyGPBudget = locProjekt.GesSchaetzSumme

            If loccyGPBudget <> 0 Then
                With CType(objAVABKB.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
                    .GPBudget = loccyGPBudget
                    .Speichern()
                End With
            End If
        End If

        ' ++++ Übertragen ++++

        ' Kenngrößen der vorherigen Schätzung übernehmen
        Dim locBkbNetKenngroessenQuellColl As Collection = Nothing
        ' Kenngröße quantities of the previous estimate are read from the project's .BP3KS file in
        ' the "BKB" directory, selected by KoID. Each nonzero quantity is copied to the Kenngröße
        ' of the new estimate with the same Kürzel.
        If locBKBNetIDAlt > 0 Then
            Dim DBTyp As String = "BKB"
            locBkbNetKenngroessenQuellColl = GetObjectResultColl(ModBpIniNET.WinPfad(DBTyp, False) & locProjekt.ProNr & ".BP3KS",
                                            GetType(cKoBKBNetKenngroessen),
                                            "KoID = " & CStr(locBKBNetIDAlt),
                                            "KoKenngroessenKuerzel",
                                            Nothing,
                                            Nothing)
            Dim objKenngroeseBKBNet As cKoBKBNetKenngroessen
            ' For each Kenngröße of the new estimate, the first source entry with the same Kürzel
            ' and a nonzero quantity wins.
            For Each objKenngroeseBKBNet In locProjekt.KoBKBNetAktuell.KoBKBNetKenngroessenCol
                Dim objBkbNetKenngroesseQuell As cKoBKBNetKenngroessen
                For Each objBkbNetKenngroesseQuell In locBkbNetKenngroessenQuellColl
                    If objBkbNetKenngroesseQuell.KoKenngroessenKuerzel = objKenngroeseBKBNet.KoKenngroessenKuerzel _
                    AndAlso objBkbNetKenngroesseQuell.Menge <> 0.0# Then
                        objKenngroeseBKBNet.Menge = objBkbNetKenngroesseQuell.Menge
                        objKenngroeseBKBNet.Speichern()
                        Exit For
                    End If
                Next
            Next

        End If


        ' Setting TopMost on and off brings the active form to the front, so the dialog that
        ' follows appears above it.
        If System.Windows.Forms.Form.ActiveForm IsNot Nothing Then

            System.Windows.Forms.Form.ActiveForm.TopMost = True
            System.Windows.Forms.Form.ActiveForm.TopMost = False

        End If

        Dim locBezugsgroesseFaktor As Double = 1.0#

        ' Bezugsgrößenfaktor nur bei fremdem Quellprojekt
        If parProNrZiel <> parProNrQuell Then

            ' The factor applies only when source and target project differ. If the Kennung or
            ' either value is missing, the user enters the factor in frmBezugsgroessenAbfrage.
            ' Otherwise it is target divided by source: 1500 / 1000 = 1.5, so a source sum of
            ' 20000 becomes 30000.
            If parBezugsgroesseKennung = "" Or parBezugsgroesseQuelle = 0.0# Or parBezugsgroesseZiel = 0.0# Then

                Dim locBaseProjekt As New cBaseProjekt
                locBaseProjekt.ProNr = parProNrQuell
                locBaseProjekt.Laden()

                'Eingabe des Kenngrössenfaktors
                Dim frmBezugsgroessenAbfr As New frmBezugsgroessenAbfrage
                frmBezugsgroessenAbfr.BaseProjektQuell = locBaseProjekt
                frmBezugsgroessenAbfr.KoBKBNetZiel = objAVABKB
                frmBezugsgroessenAbfr.TopMost = True
                frmBezugsgroessenAbfr.ShowDialog()
                locBezugsgroesseFaktor = frmBezugsgroessenAbfr.Faktor

            Else

                locBezugsgroesseFaktor = parBezugsgroesseZiel / parBezugsgroesseQuelle

            End If

        End If

        'Ergänzt um Los- und Bauteil
        Dim locD1RS As List(Of Hashtable) = Nothing

        Dim locDBAVA As String = ModBpIniNET.WinPfad("PROJEKT", False) & "KG_Projekt.BP3DB"
        Dim sDINspalte As String = "sDin"
        Dim sDinTextSpalte As String = "sDINText"
        ' LB kinds read sLB and sLBBez, every other kind reads sDin and sDINText.
        If objAVABKB.NachLBoderDIN.StartsWith("LB") Then
            sDINspalte = "sLB"
            sDinTextSpalte = "sLBBez"
        End If

        'Ergänzt um Los- und Bauteil
        Dim sSQL As String = "SELECT sLos AS SLOSNR, sLosBez as SLOSBEZ, sBT as SBTNR, sBtBez AS SBTBEZ, " & sDINspalte & " AS SDIN, " & sDinTextSpalte & " AS SDINTEXT, " &
                             "SUM(cyGPSchaetz) AS CYGPSCHAETZ, SUM(cyGPGes) AS CYGPGES, SUM(cyAngGPGes) AS CYANGGPGES, " &
                             "SUM(cyGPRechGes) AS CYGPRECHGES , SUM(cyGPKS) AS CYGPKS "
        sSQL &= "FROM KG_tblKosSummen "
        sSQL &= "WHERE VersionId = " & CStr(locVersionId) & " "
        ' With the structure switched on, rows without a Los or Bauteil number are excluded. Rows
        ' without a DIN/LB number are kept here and become "_???" free entries.
        If parMitLos Then
            sSQL &= "AND NOT (sLos = '' OR sLos IS NULL) "
        End If
        If parMitBT Then
            sSQL &= "AND NOT (sBT = '' OR sBT IS NULL) "
        End If
        sSQL &= "GROUP BY sLos, sLosBez, sBT, sBtBez, " & sDINspalte & ", " & sDinTextSpalte & " "
        ' Grouped by Los, Bauteil, DIN/LB and their texts, and ordered by Los, Bauteil, DIN.
        ' addLOSsBTsKGsToSchaetzung relies on this order, because it inserts a new Los or Bauteil
        ' whenever the number differs from the previous row.
        sSQL &= "ORDER BY sLos, sBT, " & sDINspalte & " "
        locD1RS = SetUpSELECT(locDBAVA, sSQL)

        ' KPL has no case here and falls back to cyGPGes.
        Dim locAbfrageKGDaten As String = ""
        If parWelcherWert = "LV" Then
            locAbfrageKGDaten = "cyGPGes".ToUpper
        ElseIf parWelcherWert = "LA" Then
            locAbfrageKGDaten = "cyAngGPGes".ToUpper
        ElseIf parWelcherWert = "RP" Then
            locAbfrageKGDaten = "cyGPRechGes".ToUpper
        ElseIf parWelcherWert = "KA" Then
            locAbfrageKGDaten = "cyGPKS".ToUpper
        Else
            locAbfrageKGDaten = "cyGPGes".ToUpper
        End If

        ' Recalculation stays off during the bulk insert and runs once afterwards with
        ' NewCalcAll("GPSCHAETZ").
        objAVABKB.bNoNewCalc = True

        addLOSsBTsKGsToSchaetzung(locD1RS, locAbfrageKGDaten, objAVABKB, parMitLos, parMitBT, locBezugsgroesseFaktor)

        objAVABKB.bNoNewCalc = False

        objAVABKB.NewCalcAll("GPSCHAETZ")

L_EXIT:
        erstelleSchaetzungAusKG_PROJEKT = locBKKoID

    End Function

    ''' <summary>
    ''' Importieren aus Projekt KG_Projekt.bp3db, fremdes oder eigenes Projekt in eine bestehende Schätzung.
    ''' </summary>
    ''' <param name="parKoBKBNetZiel"></param>
    ''' <param name="parProNrQuell"></param>
    ''' <param name="parVersionId">Aus KG_VersionDruck zu selektierender Eintrag</param>
    ''' <param name="parWelcherWert"></param>
    ''' <param name="parMitLos"></param>
    ''' <param name="parMitBT"></param>
    ''' <returns>Schätzid</returns>
    ''' <remarks></remarks>
    Private Function importInSchaetzungAusKG_PROJEKT(ByVal parKoBKBNetZiel As cKoBKBNet _
                          , ByVal parProNrQuell As String _
                          , ByVal parVersionId As Integer _
                          , ByVal parWelcherWert As String _
                          , ByVal parMitLos As Boolean _
                          , ByVal parMitBT As Boolean _
                          , ByVal parBezugsgroesseKennung As String _
                          , ByVal parBezugsgroesseQuelle As Double _
                          , ByVal parBezugsgroesseZiel As Double _
                          ) As Integer

        ' Writes grouped KG_tblKosSummen sums into an existing estimate. Returns its ID; -1 when
        ' the user cancels the overwrite question or the factor dialog; 0 when the estimate has no
        ' loaded project.
        Dim locBKKoID As Integer = 0

        Dim locVersionId As Integer = parVersionId

        ' The target project is taken from the estimate itself. Both a missing project and ID 0
        ' end with 0.
        Dim locProjekt As cKoProjekt = parKoBKBNetZiel.KoProjektParent

        If locProjekt Is Nothing Then
            GoTo L_EXIT
        End If

        If locProjekt.ID = 0 Then
            GoTo L_EXIT
        End If

        Dim locProNrZiel As String = locProjekt.ProNr

        Dim objAVABKB As cKoBKBNet = Nothing
        objAVABKB = parKoBKBNetZiel
        ' A detail collection with at most one entry, only the root, is treated as not yet loaded.
        If objAVABKB.KoBKBNetDetailCol.Count <= 1 Then
            objAVABKB.Laden()
        End If
        locBKKoID = objAVABKB.ID

        'vorhandene Werte werden überschrieben
        For Each DetailObj As cKoBKBNetDetail In objAVABKB.KoBKBNetDetailCol.Values
            ' The question is asked once, at the first detail with a nonzero estimate value.
            ' Cancel returns -1 before anything changes.
            If DetailObj.GPSchaetz <> 0 Then
                If MsgBox(Trt("Es sind bereits Werte in der Zielschätzung vorhanden.") & vbCrLf & _
                          Trt("Diese werden durch Import-Werte überschrieben."), vbOKCancel Or vbSystemModal, Trt("Import in bestehende Schätzung")) = vbCancel Then
                    locBKKoID = -1
                    Return locBKKoID
                End If
                Exit For
            End If
        Next

        ' ++++ Übertragen ++++

        If System.Windows.Forms.Form.ActiveForm IsNot Nothing Then
            ' Brings the active form to the front so the factor dialog appears above it.
            System.Windows.Forms.Form.ActiveForm.TopMost = True
            System.Windows.Forms.Form.ActiveForm.TopMost = False
        End If

        Dim locBezugsgroesseFaktor As Double = 1.0#

        ' Bezugsgrößenfaktor nur bei fremdem Quellprojekt
        If locProNrZiel <> parProNrQuell Then

            ' Same factor rule as erstelleSchaetzungAusKG_PROJEKT, but here the dialog's OK state
            ' is checked and a cancel returns -1.
            If parBezugsgroesseKennung = "" Or parBezugsgroesseQuelle = 0.0# Or parBezugsgroesseZiel = 0.0# Then

                Dim locBaseProjekt As New cBaseProjekt
                locBaseProjekt.ProNr = parProNrQuell
                locBaseProjekt.Laden()

                'Eingabe des Kenngrössenfaktors
                Dim frmBezugsgroessenAbfr As New frmBezugsgroessenAbfrage
                frmBezugsgroessenAbfr.BaseProjektQuell = locBaseProjekt
                frmBezugsgroessenAbfr.KoBKBNetZiel = objAVABKB
                frmBezugsgroessenAbfr.TopMost = True
                frmBezugsgroessenAbfr.ShowDialog()
                If Not frmBezugsgroessenAbfr.OkPressed Then
                    locBKKoID = -1
                    Return locBKKoID
                End If
                locBezugsgroesseFaktor = frmBezugsgroessenAbfr.Faktor

            Else

                ' Example: target 900, source 600 gives a factor of 1.5.
                locBezugsgroesseFaktor = parBezugsgroesseZiel / parBezugsgroesseQuelle

            End If

        End If

        'Ergänzt um Los- und Bauteil
        Dim locD1RS As List(Of Hashtable) = Nothing

        Dim locDBAVA As String = ModBpIniNET.WinPfad("PROJEKT", False) & "KG_Projekt.BP3DB"
        Dim sDINspalte As String = "sDin"
        Dim sDinTextSpalte As String = "sDINText"
        If objAVABKB.NachLBoderDIN.StartsWith("LB") Then
            sDINspalte = "sLB"
            sDinTextSpalte = "sLBBez"
        End If

        'Ergänzt um Los- und Bauteil
        Dim sSQL As String = "SELECT sLos AS SLOSNR, sLosBez as SLOSBEZ, sBT as SBTNR, sBtBez AS SBTBEZ, " & sDINspalte & " AS SDIN, " & sDinTextSpalte & " AS SDINTEXT, " &
                             "SUM(cyGPSchaetz) AS CYGPSCHAETZ, SUM(cyGPGes) AS CYGPGES, SUM(cyAngGPGes) AS CYANGGPGES, " &
                             "SUM(cyGPRechGes) AS CYGPRECHGES , SUM(cyGPKS) AS CYGPKS "
        sSQL &= "FROM KG_tblKosSummen "
        sSQL &= "WHERE VersionId = " & CStr(locVersionId) & " "
        ' Only rows with a DIN/LB number are imported, so no "_???" free entries arise here.
        sSQL &= "AND NOT (" & sDINspalte & " = '' OR " & sDINspalte & " IS NULL) "
        If parMitLos Then
            sSQL &= "AND NOT (sLos = '' OR sLos IS NULL) "
        End If
        If parMitBT Then
            sSQL &= "AND NOT (sBT = '' OR sBT IS NULL) "
        End If
        sSQL &= "GROUP BY sLos, sLosBez, sBT, sBtBez, " & sDINspalte & ", " & sDinTextSpalte & " "
        sSQL &= "ORDER BY sLos, sBT, " & sDINspalte & " "
        locD1RS = SetUpSELECT(locDBAVA, sSQL)

        Dim locAbfrageKGDaten As String = ""
        If parWelcherWert = "LV" Then
            locAbfrageKGDaten = "cyGPGes".ToUpper
        ElseIf parWelcherWert = "LA" Then
            locAbfrageKGDaten = "cyAngGPGes".ToUpper
        ElseIf parWelcherWert = "RP" Then
            locAbfrageKGDaten = "cyGPRechGes".ToUpper
        ElseIf parWelcherWert = "KA" Then
            locAbfrageKGDaten = "cyGPKS".ToUpper
        Else
            locAbfrageKGDaten = "cyGPGes".ToUpper
        End If

        objAVABKB.bNoNewCalc = True

        ' Fills the existing tree while recalculation is off. NewCalcAll then runs once for the
        ' whole estimate.
        importLOSsBTsKGsToSchaetzung(locD1RS, locAbfrageKGDaten, objAVABKB, parMitLos, parMitBT, locBezugsgroesseFaktor)

        objAVABKB.bNoNewCalc = False

        objAVABKB.NewCalcAll("GPSCHAETZ")


L_EXIT:
        importInSchaetzungAusKG_PROJEKT = locBKKoID

    End Function


    ''' <summary>
    ''' Die eingelesenen Kostengruppen oder LB's mit Los und Bauteil in der Schätzung anlegen.
    ''' </summary>
    ''' <param name="parKGProjektRecordsetQuelle">Tabelle: KG_tblKosSummen mit den Daten, die übernommen werden sollen</param>
    ''' <param name="parSpaltenOfRecordset">Spalte in der die Daten stehen: z.B. "CYGPSchaetz"</param>
    ''' <param name="parBKBNetZiel"></param>
    ''' <remarks></remarks>
    '''
    Private Sub addLOSsBTsKGsToSchaetzung(ByVal parKGProjektRecordsetQuelle As List(Of Hashtable) _
                                      , ByVal parSpaltenOfRecordset As String _
                                      , ByVal parBKBNetZiel As cKoBKBNet _
                                      , ByVal parMitLos As Boolean _
                                      , ByVal parMitBT As Boolean _
                                      , ByVal parBezugsgroessenFaktor As Double _
                                      )

        ' Debug hier kann BKBNet.ID kontrolliert werden
        If IsDesignNET() Then
            ' In the design environment, a message names the target estimate and its project
            ' before building starts.
            MsgBox("Hier anlegen der KGs für Vergleichsschaetzung: '" & parBKBNetZiel.Bezeichnung & _
                   "'; KoID: " & parBKBNetZiel.ID & "; KGArt: '" & parBKBNetZiel.NachLBoderDIN & "'; ProjektNr: '" & parBKBNetZiel.KoProjektParent.ProNr & "'; ProjektID: " & parBKBNetZiel.KoProjektParent.ID)
        End If

        ' Walks the sum rows in order. Per row it inserts or reuses the Los and Bauteil nodes,
        ' then places the matching cost group with all its ancestors, or a free entry, and adds
        ' the scaled amount to the deepest node. locTvNode is the insertion point and is reset to
        ' the current Los, Bauteil or root after each row with a value.
        Dim RSEx1 As List(Of Hashtable) = parKGProjektRecordsetQuelle
        Dim objAVABKB As cKoBKBNet = parBKBNetZiel

        ' The cost-group catalogue for the estimate's kind supplies group IDs, DIN numbers and the
        ' parent chain. Without it nothing can be placed, so the method ends after a message.
        Dim locKoKostenGrpHead As New cKoKostenGrpHead
        locKoKostenGrpHead.Name = objAVABKB.NachLBoderDIN
        locKoKostenGrpHead.Laden()
        If locKoKostenGrpHead.ID = 0 Then
            MsgBox(Trt("Kostengruppenart nicht vorhanden !!!") & " '" & objAVABKB.NachLBoderDIN & "' " & vbCrLf & _
                   Trt("Vergleichsschätzung erstellen nicht möglich !!!"), vbSystemModal, Trt("Erstellen Vergleichsschätzung"))
            Exit Sub
        End If

        Dim locSpaltenOfRecordset As String = parSpaltenOfRecordset
        ' parSpaltenOfRecordset may name several columns separated by ";".
        Dim locSpaltenArr() As String = locSpaltenOfRecordset.Split(";")
        Dim locMehrereSpaltenFelder As Boolean = (locSpaltenArr.Length > 1)
        Dim loccyGPGes As Decimal = 0.0#

        Dim locFreieLBs As New Collection
        Dim loclastLOSNrFromTable As String = ""
        Dim loclastBTNrFromTable As String = ""

        ' The current Los and Bauteil details persist across rows, so consecutive rows of the same
        ' Los/Bauteil reuse them.
        Dim locLOS As cKoBKBNetDetail = Nothing
        Dim locBauTeil As cKoBKBNetDetail = Nothing

        Dim locBKBNetDetailAkt As cKoBKBNetDetail

        Dim locTvNode As TreeNode = parBKBNetZiel.TvDetailTree.Nodes(0)
        locBKBNetDetailAkt = locTvNode.Tag

        ' The bar maximum is the number of rows, and it advances once per row.
        Dim ftmProgress As New frmProgress
        ftmProgress.PB1.Maximum = RSEx1.Count
        ftmProgress.Show()
        ftmProgress.PB1.Refresh()
        Dim abortedFlag As Boolean = False

        'Schleife über alle Summen LOS, BT, Kennung, Nr
        Dim locBezugsgroesseFaktor As Double = parBezugsgroessenFaktor

        For Each locCurrentResultRow As Hashtable In RSEx1
            ftmProgress.PB1.PerformStep()
            ftmProgress.PB1.Refresh()

            abortedFlag = ftmProgress.Aborted
            If abortedFlag Then
                Exit For
            End If


            Dim locGPSchaetz As Decimal = 0.0#

            ' With several columns, the largest scaled value is used, but never less than 0:
            ' columns with 100 and 250 at factor 1 give 250, and all-negative columns give 0. A
            ' single column is simply scaled, so 1000 at factor 1.5 gives 1500.
            If locMehrereSpaltenFelder Then
                'für jede Spalte prüfen ob größer als bisher gefundener Wert
                For Each locSpalte As String In locSpaltenArr
                    Dim loccyNewGPSchaetz As Decimal = 0.0#
                    loccyNewGPSchaetz = CDec(locCurrentResultRow.Item(locSpalte)) * locBezugsgroesseFaktor
                    If locGPSchaetz < loccyNewGPSchaetz Then
                        locGPSchaetz = loccyNewGPSchaetz
                    End If
                Next

            Else
                ' nur für eine Spalte
                locGPSchaetz = CDec(locCurrentResultRow.Item(locSpaltenOfRecordset)) * locBezugsgroesseFaktor

            End If

            ' A NULL text becomes an empty string. For DIN81 the dots are removed from the number
            ' before matching, for example "1.2.3" becomes "123".
            Dim loclocSDINText As String = IIf(IsDBNull(locCurrentResultRow.Item("SDINTEXT")), "", locCurrentResultRow.Item("SDINTEXT")).ToString
            Dim locsDIN As String = locCurrentResultRow.Item("SDIN").ToString
            If parBKBNetZiel.NachLBoderDIN = "DIN81" Then locsDIN = locsDIN.Replace(".", "")

            Dim loclocSLosNr As String = ""
            Dim loclocSLosBez As String = ""
            Dim loclocSBTNr As String = ""
            Dim loclocSBtBez As String = ""

            ' Los and Bauteil fields are read only when that structure is wanted. Otherwise they
            ' stay empty and every row goes under the root.
            If parMitLos Then
                loclocSLosNr = MyFeldStr(locCurrentResultRow.Item("sLosNr".ToUpper))
                loclocSLosBez = MyFeldStr(locCurrentResultRow.Item("sLosBez".ToUpper))
            End If
            If parMitBT Then
                loclocSBTNr = MyFeldStr(locCurrentResultRow.Item("sBTNr".ToUpper))
                loclocSBtBez = MyFeldStr(locCurrentResultRow.Item("sBtBez".ToUpper))
            End If

            If loclocSLosNr <> "" Then
                ' A Los is inserted only when its number differs from the previous row's. The root
                ' detail ID is taken from the root node name after its first character, so "D17"
                ' gives 17. Starting a Los clears the current Bauteil and the last Bauteil number,
                ' so the same Bauteil number under the next Los is inserted again.
                If loclocSLosNr <> loclastLOSNrFromTable Then
                    locTvNode = parBKBNetZiel.TvDetailTree.Nodes(0)
                    Dim locX As String = locTvNode.Name.Substring(1)
                    If IsNumeric(locX) Then
                        Dim locRootDetailID As Long = Long.Parse(locX)
                        locLOS = parBKBNetZiel.insLos(locRootDetailID, loclocSLosNr, loclocSLosBez)
                        'TreeViewNode für LOS
                        locTvNode = locTvNode.Nodes.Find("D" & locLOS.ID, False)(0)
                        locBauTeil = Nothing
                        loclastLOSNrFromTable = loclocSLosNr
                        loclastBTNrFromTable = ""
                    End If
                End If
            End If

            ' A Bauteil hangs under the current Los, or under the root when there is no Los. A
            ' changed number inserts a new Bauteil, and an unchanged one reuses the last Bauteil
            ' node.
            If loclocSBTNr <> "" Then
                locTvNode = parBKBNetZiel.TvDetailTree.Nodes(0)
                If Not locLOS Is Nothing Then
                    'TreeViewNode für LOS
                    locTvNode = locTvNode.Nodes.Find("D" & locLOS.ID, False)(0)
                End If

                If loclocSBTNr <> loclastBTNrFromTable Then
                    Dim locX As String = locTvNode.Name.Substring(1)
                    If IsNumeric(locX) Then
                        Dim locRootDetailID As Long = Long.Parse(locX)
                        locBauTeil = parBKBNetZiel.insBauteil(locRootDetailID, 0, 0, loclocSBTNr, loclocSBtBez)
                        'TreeViewNode für BT
                        locTvNode = locTvNode.Nodes.Find("D" & locBauTeil.ID, False)(0)
                        loclastBTNrFromTable = loclocSBTNr
                    End If
                ElseIf Not locBauTeil Is Nothing Then
                    'TreeViewNode für BT
                    locTvNode = locTvNode.Nodes.Find("D" & locBauTeil.ID, False)(0)
                End If

            End If


            ' A row with a zero amount only creates Los/Bauteil nodes and adds no cost group.
            If locGPSchaetz <> 0.0# Then

                Dim locKoKostenGrpDetailId As Long = 0
                Dim locKoKostenGrpDetail As cKoKostenGrpDetail
                ' Linear search of the catalogue by DIN number. An ID of 0 means the number is not
                ' in the catalogue, and the row becomes a free entry.
                For Each locKoKostenGrpDetail In locKoKostenGrpHead.KoKostenGrpDetailCol
                    If locsDIN = locKoKostenGrpDetail.DINNummer Then
                        locKoKostenGrpDetailId = locKoKostenGrpDetail.ID
                        Exit For
                    End If
                Next

                If locKoKostenGrpDetailId <> 0 Then

                    ' zugeordnete Kostengruppe mit ihren Eltern anlegen bzw suchen

                    'Zuerst Loop für Elterntable
                    Dim locID As String = locKoKostenGrpDetailId.ToString
                    ' Builds two parallel ";" lists from the group up to just below MYROOT, for
                    ' example IDs "35;31;30" and DINs "331;330;300". Index 0 is the group itself,
                    ' and the last index is the top-level group.
                    Dim locsDIN2 As String = locsDIN
                    ' Find with searchAllChildren True looks through the whole catalogue tree for
                    ' the node named "D" + ID, and (0) takes the first match.
                    Dim locKoKostenGrpTvNode As TreeNode = locKoKostenGrpHead.TvDetailTree.Nodes.Find("D" & locID, True)(0)

                    ' alle Elternknoten bis zur Root sammeln
                    While locKoKostenGrpTvNode.Name <> "MYROOT"
                        locKoKostenGrpTvNode = locKoKostenGrpTvNode.Parent
                        If locKoKostenGrpTvNode.Name <> "MYROOT" Then
                            Dim locKoKostenGrpDetailX As cKoKostenGrpDetail = locKoKostenGrpTvNode.Tag
                            locID = locID & ";" & locKoKostenGrpDetailX.ID
                            locsDIN2 = locsDIN2 & ";" & locKoKostenGrpDetailX.DINNummer
                        End If
                    End While

                    Dim locIdArr() As String = locID.Split(";")
                    Dim locDINArr() As String = locsDIN2.Split(";")
                    'Loop durch die Elterntable von oben nach unten
                    For el As Integer = locIdArr.GetUpperBound(0) To locIdArr.GetLowerBound(0) Step -1
                        'db-id
                        Dim locKoKostenGrpDetailParentId As Integer = 0
                        ' A non-numeric entry leaves the ID at 0.
                        Integer.TryParse(locIdArr(el), locKoKostenGrpDetailParentId)
                        'din-nr
                        Dim locKoKostenGrpDINNr As String = locDINArr(el)
                        Dim bChildExists As Boolean = False

                        ' Walks from the top-level group down. An existing child with the same Nr
                        ' is reused and becomes the new insertion point.
                        For Each childTvNode As TreeNode In locTvNode.Nodes
                            Dim locChildBKBNetDetail As cKoBKBNetDetail = childTvNode.Tag
                            If locKoKostenGrpDINNr = locChildBKBNetDetail.Nr Then
                                'es gibt schon einen Eintrag für diese Kostengruppe
                                locTvNode = childTvNode
                                bChildExists = True
                                Exit For
                            End If
                        Next

                        ' Kostengruppe einfügen
                        If Not bChildExists Then
                            Dim locParentBKBNetDetail As cKoBKBNetDetail = locTvNode.Tag
                            Dim locKoKostenGrpHeadTvNode As TreeNode = locKoKostenGrpHead.TvDetailTree.Nodes.Find("D" & locKoKostenGrpDetailParentId, True)(0)
                            Dim locParentLevel As Integer = locKoKostenGrpHeadTvNode.Level
                            Dim locParentTvNode As TreeNode = locKoKostenGrpHeadTvNode.Parent
                            ' insKostengruppen inserts the group below the current detail, using
                            ' the catalogue node's parent and level. The new child is then looked
                            ' up by Nr, because the call's return value is not used.
                            parBKBNetZiel.insKostengruppen(locParentBKBNetDetail.ID, locParentTvNode, locKoKostenGrpDetailParentId.ToString, locParentLevel)

                            ' + suchen
                            For Each childTvNode As TreeNode In locTvNode.Nodes
                                Dim locChildBKBNetDetail As cKoBKBNetDetail = childTvNode.Tag
                                If locKoKostenGrpDINNr = locChildBKBNetDetail.Nr Then
                                    locTvNode = childTvNode
                                    Exit For
                                End If
                            Next

                        End If
                        ' Einzelwert zum Gesamtwert hinzugeben - nur bei der untersten Ebene
                        If el = 0 Then
                            ' Only at index 0, the group itself, is the amount added. Ancestors
                            ' get no direct value, and rows for the same group accumulate.
                            Dim locCurrentKGsdetail As cKoBKBNetDetail = locTvNode.Tag
                            With locCurrentKGsdetail
                                .GPSchaetz += locGPSchaetz
                                .WertChanged = True
                                .Speichern()
                            End With
                        End If

                    Next

                Else
                    Dim bExists As Boolean = False

                    ' Numbers not in the catalogue become free entries ("_???" when blank)
                    ' directly under the current Los, Bauteil or root node. locFreieLBs keeps a
                    ' running total per key of Los + Bauteil + number, and only the first
                    ' occurrence of a key inserts the FRENR entry.
                    If locsDIN.Trim = "" Then locsDIN = "_???"

                    ' Zuerst nach identischen LOS/BT-Einträgen suchen
                    Dim locKeyLOSnSDIN As String = loclocSLosNr & loclocSBTNr & locsDIN
                    If Not locFreieLBs.Contains(locKeyLOSnSDIN) Then
                        Dim loccyGPSchaetz As Decimal = 0.0#
                        loccyGPSchaetz = locGPSchaetz
                        ' The Collection holds Decimal values, so changing a total means Remove
                        ' followed by Add under the same key.
                        locFreieLBs.Add(loccyGPSchaetz, locKeyLOSnSDIN)
                        bExists = False
                    Else
                        'Add GPSchaetz
                        Dim loccyGPSchaetz As Decimal = CType(locFreieLBs.Item(locKeyLOSnSDIN), Decimal)
                        loccyGPSchaetz += locGPSchaetz
                        locFreieLBs.Remove(locKeyLOSnSDIN)
                        locFreieLBs.Add(loccyGPSchaetz, locKeyLOSnSDIN)
                        bExists = True
                    End If

                    If Not bExists Then

                        Dim locParentKGsdetail As cKoBKBNetDetail = locTvNode.Tag
                        ' The new free entry is found again among the children by its number and
                        ' Kennung FRENR.
                        parBKBNetZiel.insFreierEintrag(locParentKGsdetail.ID, locsDIN, loclocSDINText)
                        ' + suchen
                        For Each childTvNode As TreeNode In locTvNode.Nodes
                            Dim locChildBKBNetDetail As cKoBKBNetDetail = childTvNode.Tag
                            If locsDIN = locChildBKBNetDetail.Nr AndAlso locChildBKBNetDetail.Kennung = "FRENR" Then
                                locTvNode = childTvNode
                                Exit For
                            End If
                        Next
                    End If

                    Dim locCurrentKGsdetail As cKoBKBNetDetail = locTvNode.Tag
                    With locCurrentKGsdetail
                        .GPSchaetz += locGPSchaetz
                        .WertChanged = True
                        .Speichern()
                    End With

                End If

                'zurück zur Root bzw. zu LOS/BT für das nächste Detail
                locTvNode = parBKBNetZiel.TvDetailTree.Nodes(0)
                ' Resets the insertion point to the deepest current structure node. Find searches
                ' the whole tree for the node named "D" + ID.
                If Not locLOS Is Nothing Then
                    'TreeViewNode für LOS
                    locTvNode = parBKBNetZiel.TvDetailTree.Nodes.Find("D" & locLOS.ID, True)(0)
                End If
                If Not locBauTeil Is Nothing Then
                    'TreeViewNode für BT
                    locTvNode = parBKBNetZiel.TvDetailTree.Nodes.Find("D" & locBauTeil.ID, True)(0)
                End If
            End If
        Next

        ftmProgress.PB1.Step = ftmProgress.PB1.Maximum
        ftmProgress.Close()
        ftmProgress.Dispose()
        ftmProgress = Nothing

        ' Only when the run was not aborted are the values of nested DIN groups consolidated from
        ' the root by berichtigeSchaetzungNachErstellungRekursiv.
        If Not abortedFlag Then

            If loccyGPGes <> 0.0# Then
                If locFreieLBs.Count Then
                End If
            End If

            Dim locRootTvNode As TreeNode = parBKBNetZiel.TvDetailTree.Nodes(0)
            Call berichtigeSchaetzungNachErstellungRekursiv(locRootTvNode, "GPSCHAETZ")

        End If

    End Sub


    ''' <summary>
    ''' Die eingelesenen Kostengruppen oder LB's mit Los und Bauteil in eine bestehende Schätzung importieren.
    ''' </summary>
    ''' <param name="parKGProjektRecordsetQuelle">Tabelle: KG_tblKosSummen mit den Daten, die übernommen werden sollen</param>
    ''' <param name="parSpaltenOfRecordset">Spalte in der die Daten stehen: z.B. "CYGPSchaetz"</param>
    ''' <param name="parBKBNetZiel"></param>
    ''' <remarks></remarks>
    '''
    Private Sub importLOSsBTsKGsToSchaetzung(ByVal parKGProjektRecordsetQuelle As List(Of Hashtable) _
                                      , ByVal parSpaltenOfRecordset As String _
                                      , ByVal parBKBNetZiel As cKoBKBNet _
                                      , ByVal parMitLos As Boolean _
                                      , ByVal parMitBT As Boolean _
                                      , ByVal parBezugsgroessenFaktor As Double _
                                      )

        ' Uses the same tree walk as addLOSsBTsKGsToSchaetzung but overwrites an existing estimate
        ' instead of adding to an empty one. Existing values on the path that this import has not
        ' touched are set to 0. Imported leaves get EP, quantity and dimension cleared. A value
        ' already imported for a parent group is moved to a free "Nr" + "f" entry once a child of
        ' that group is imported.
        Dim RSEx1 As List(Of Hashtable) = parKGProjektRecordsetQuelle
        Dim objAVABKB As cKoBKBNet = parBKBNetZiel

        ' locParentKGDin records each imported DIN with its amount as "|DIN$amount" for the
        ' current Los/Bauteil. It is cleared whenever the Los or Bauteil number changes, so
        ' rescued values never cross structure boundaries.
        Dim locParentKGDin As String = ""
        Dim locParentLOSDin As String = ""
        Dim locParentBTDin As String = ""

        Dim locKoKostenGrpHead As New cKoKostenGrpHead
        locKoKostenGrpHead.Name = objAVABKB.NachLBoderDIN
        locKoKostenGrpHead.Laden()
        ' Without a catalogue for the kind, nothing is imported and the method ends after a
        ' message.
        If locKoKostenGrpHead.ID = 0 Then
            MsgBox(Trt("Kostengruppenart nicht vorhanden !!!") & " '" & objAVABKB.NachLBoderDIN & "' " & vbCrLf & _
                   Trt("Vergleichsschätzung erstellen nicht möglich !!!"), vbSystemModal, Trt("Erstellen Vergleichsschätzung"))
            Exit Sub
        End If

        Dim locSpaltenOfRecordset As String = parSpaltenOfRecordset
        Dim locSpaltenArr() As String = locSpaltenOfRecordset.Split(";")
        Dim locMehrereSpaltenFelder As Boolean = (locSpaltenArr.Length > 1)
        Dim loccyGPGes As Decimal = 0.0#

        Dim locFreieLBs As New Collection
        Dim loclastLOSNrFromTable As String = ""
        Dim loclastBTNrFromTable As String = ""

        Dim locLOS As cKoBKBNetDetail = Nothing
        Dim locBauTeil As cKoBKBNetDetail = Nothing

        Dim locBKBNetDetailAkt As cKoBKBNetDetail

        Dim locTvNode As TreeNode = parBKBNetZiel.TvDetailTree.Nodes(0)
        locBKBNetDetailAkt = locTvNode.Tag

        Dim ftmProgress As New frmProgress
        ftmProgress.PB1.Maximum = RSEx1.Count
        ftmProgress.Show()
        ftmProgress.PB1.Refresh()
        Dim abortedFlag As Boolean = False

        'Schleife über alle Summen LOS, BT, Kennung, Nr
        Dim locBezugsgroesseFaktor As Double = parBezugsgroessenFaktor

        ' Same row handling as addLOSsBTsKGsToSchaetzung, including abort checking and the column
        ' and factor rules.
        For Each locCurrentResultRow As Hashtable In RSEx1
            ftmProgress.PB1.PerformStep()
            ftmProgress.PB1.Refresh()

            abortedFlag = ftmProgress.Aborted
            If abortedFlag Then
                Exit For
            End If


            Dim locGPSchaetz As Decimal = 0.0#

            If locMehrereSpaltenFelder Then
                'für jede Spalte prüfen ob größer als bisher gefundener Wert
                For Each locSpalte As String In locSpaltenArr
                    Dim loccyNewGPSchaetz As Decimal = 0.0#
                    loccyNewGPSchaetz = CDec(locCurrentResultRow.Item(locSpalte)) * locBezugsgroesseFaktor
                    If locGPSchaetz < loccyNewGPSchaetz Then
                        locGPSchaetz = loccyNewGPSchaetz
                    End If
                Next

            Else
                ' nur für eine Spalte
                locGPSchaetz = CDec(locCurrentResultRow.Item(locSpaltenOfRecordset)) * locBezugsgroesseFaktor

            End If

            Dim loclocSDINText As String = IIf(IsDBNull(locCurrentResultRow.Item("SDINTEXT")), "", locCurrentResultRow.Item("SDINTEXT")).ToString
            Dim locsDIN As String = locCurrentResultRow.Item("SDIN").ToString
            If parBKBNetZiel.NachLBoderDIN = "DIN81" Then locsDIN = locsDIN.Replace(".", "")

            Dim loclocSLosNr As String = ""
            Dim loclocSLosBez As String = ""
            Dim loclocSBTNr As String = ""
            Dim loclocSBtBez As String = ""

            If parMitLos Then
                loclocSLosNr = MyFeldStr(locCurrentResultRow.Item("sLosNr".ToUpper))
                loclocSLosBez = MyFeldStr(locCurrentResultRow.Item("sLosBez".ToUpper))
                If locParentLOSDin <> loclocSLosNr Then
                    locParentKGDin = ""
                    locParentLOSDin = loclocSLosNr
                End If
            End If
            If parMitBT Then
                loclocSBTNr = MyFeldStr(locCurrentResultRow.Item("sBTNr".ToUpper))
                loclocSBtBez = MyFeldStr(locCurrentResultRow.Item("sBtBez".ToUpper))
                If locParentBTDin <> loclocSBTNr Then
                    locParentKGDin = ""
                    locParentBTDin = loclocSBTNr
                End If
            End If

            ' Los and Bauteil nodes are inserted and reused exactly as in
            ' addLOSsBTsKGsToSchaetzung.
            If loclocSLosNr <> "" Then
                If loclocSLosNr <> loclastLOSNrFromTable Then
                    locTvNode = parBKBNetZiel.TvDetailTree.Nodes(0)
                    Dim locX As String = locTvNode.Name.Substring(1)
                    If IsNumeric(locX) Then
                        Dim locRootDetailID As Long = Long.Parse(locX)
                        locLOS = parBKBNetZiel.insLos(locRootDetailID, loclocSLosNr, loclocSLosBez)
                        'TreeViewNode für LOS
                        locTvNode = locTvNode.Nodes.Find("D" & locLOS.ID, False)(0)
                        locBauTeil = Nothing
                        loclastLOSNrFromTable = loclocSLosNr
                        loclastBTNrFromTable = ""
                    End If
                End If
            End If

            If loclocSBTNr <> "" Then
                locTvNode = parBKBNetZiel.TvDetailTree.Nodes(0)
                If Not locLOS Is Nothing Then
                    'TreeViewNode für LOS
                    locTvNode = locTvNode.Nodes.Find("D" & locLOS.ID, False)(0)
                End If

                If loclocSBTNr <> loclastBTNrFromTable Then
                    Dim locX As String = locTvNode.Name.Substring(1)
                    If IsNumeric(locX) Then
                        Dim locRootDetailID As Long = Long.Parse(locX)
                        locBauTeil = parBKBNetZiel.insBauteil(locRootDetailID, 0, 0, loclocSBTNr, loclocSBtBez)
                        'TreeViewNode für BT
                        locTvNode = locTvNode.Nodes.Find("D" & locBauTeil.ID, False)(0)
                        loclastBTNrFromTable = loclocSBTNr
                    End If
                ElseIf Not locBauTeil Is Nothing Then
                    'TreeViewNode für BT
                    locTvNode = locTvNode.Nodes.Find("D" & locBauTeil.ID, False)(0)
                End If

            End If


            If locGPSchaetz <> 0.0# Then

                Dim locKoKostenGrpDetailId As Long = 0
                Dim locKoKostenGrpDetail As cKoKostenGrpDetail
                For Each locKoKostenGrpDetail In locKoKostenGrpHead.KoKostenGrpDetailCol
                    If locsDIN = locKoKostenGrpDetail.DINNummer Then
                        locKoKostenGrpDetailId = locKoKostenGrpDetail.ID
                        Exit For
                    End If
                Next

                ' Found groups are placed with all their ancestors. Unknown numbers go to free
                ' entries below.
                If locKoKostenGrpDetailId <> 0 Then

                    ' zugeordnete Kostengruppe mit ihren Eltern anlegen bzw suchen

                    'Zuerst Loop für Elterntable
                    Dim locID As String = locKoKostenGrpDetailId.ToString
                    Dim locsDIN2 As String = locsDIN
                    Dim locKoKostenGrpTvNode As TreeNode = locKoKostenGrpHead.TvDetailTree.Nodes.Find("D" & locID, True)(0)

                    ' alle Elternknoten bis zur Root sammeln
                    While locKoKostenGrpTvNode.Name <> "MYROOT"
                        locKoKostenGrpTvNode = locKoKostenGrpTvNode.Parent
                        If locKoKostenGrpTvNode.Name <> "MYROOT" Then
                            Dim locKoKostenGrpDetailX As cKoKostenGrpDetail = locKoKostenGrpTvNode.Tag
                            locID = locID & ";" & locKoKostenGrpDetailX.ID
                            locsDIN2 = locsDIN2 & ";" & locKoKostenGrpDetailX.DINNummer
                        End If
                    End While

                    Dim locIdArr() As String = locID.Split(";")
                    Dim locDINArr() As String = locsDIN2.Split(";")
                    'Loop durch die Elterntable von oben nach unten
                    For el As Integer = locIdArr.GetUpperBound(0) To locIdArr.GetLowerBound(0) Step -1
                        'db-id
                        Dim locKoKostenGrpDetailParentId As Integer = 0
                        Integer.TryParse(locIdArr(el), locKoKostenGrpDetailParentId)
                        'din-nr
                        Dim locKoKostenGrpDINNr As String = locDINArr(el)
                        Dim bChildExists As Boolean = False

                        For Each childTvNode As TreeNode In locTvNode.Nodes
                            Dim locChildBKBNetDetail As cKoBKBNetDetail = childTvNode.Tag
                            If locKoKostenGrpDINNr = locChildBKBNetDetail.Nr Then
                                'es gibt schon einen Eintrag für diese Kostengruppe
                                locTvNode = childTvNode
                                bChildExists = True

                                'bisherigen Wert der übergeordneten Kostengruppe als freien Eintrag retten
                                If el = 1 AndAlso (locChildBKBNetDetail.GPSchaetz <> 0.0# And locChildBKBNetDetail.WertChanged And locGPSchaetz <> 0.0#) Then

                                    ' At index 1 the existing node is the direct parent of the
                                    ' imported group. If it already holds a value set during this
                                    ' import and the row has an amount, RetteImportedParentWert
                                    ' takes that parent's recorded amount. A free entry "Nr" +
                                    ' "f", labelled "Zuordnung" plus the parent name, then
                                    ' receives it. Example: if "330" existed and got 1200 from an
                                    ' earlier row, a later row for "331" puts 1200 into a "330f"
                                    ' entry under 330.
                                    Dim Hilfswert As Decimal = 0.0#

                                    If RetteImportedParentWert(locParentKGDin, locChildBKBNetDetail, Hilfswert) Then
                                        If Hilfswert <> 0.0# Then
                                            Dim locFrentryBKBNetDetail As cKoBKBNetDetail = parBKBNetZiel.insFreierEintrag(locChildBKBNetDetail.ID, locChildBKBNetDetail.Nr & "f", Trt("Zuordnung") & " " & locChildBKBNetDetail.Bezeichnung)
                                            locFrentryBKBNetDetail.GPSchaetz = Hilfswert
                                            locFrentryBKBNetDetail.Speichern()
                                        End If

                                    End If
                                End If

                                ' A DIN is recorded only when the imported group already existed
                                ' as a child. A group inserted by this import is not recorded. Str
                                ' writes a culture-independent number with a leading space for
                                ' positive values, for example " 1200", which Val reads back.
                                If locsDIN = locKoKostenGrpDINNr Then
                                    If locGPSchaetz <> 0.0# Then
                                        'importierte DIN mit Wert merken
                                        locParentKGDin = locParentKGDin & "|" & locsDIN & "$" & Str(locGPSchaetz)
                                    End If
                                End If
                            End If
                        Next

                        ' Kostengruppe einfügen
                        If Not bChildExists Then
                            Dim locParentBKBNetDetail As cKoBKBNetDetail = locTvNode.Tag
                            Dim locKoKostenGrpHeadTvNode As TreeNode = locKoKostenGrpHead.TvDetailTree.Nodes.Find("D" & locKoKostenGrpDetailParentId, True)(0)
                            Dim locParentLevel As Integer = locKoKostenGrpHeadTvNode.Level
                            Dim locParentTvNode As TreeNode = locKoKostenGrpHeadTvNode.Parent
                            parBKBNetZiel.insKostengruppen(locParentBKBNetDetail.ID, locParentTvNode, locKoKostenGrpDetailParentId.ToString, locParentLevel)

                            ' + suchen
                            For Each childTvNode As TreeNode In locTvNode.Nodes
                                Dim locChildBKBNetDetail As cKoBKBNetDetail = childTvNode.Tag
                                If locKoKostenGrpDINNr = locChildBKBNetDetail.Nr Then
                                    locTvNode = childTvNode
                                    Exit For
                                End If
                            Next
                        Else
                            'bestehenden, nicht geänderten Wert auf null setzen
                            Dim locCurrentKGsdetail As cKoBKBNetDetail = locTvNode.Tag
                            ' Existing values on the path that this import has not touched are
                            ' cleared, so imported amounts replace old ones instead of adding to
                            ' them. The leaf is saved below, but cleared ancestors are not saved
                            ' here.
                            If Not locCurrentKGsdetail.WertChanged Then
                                locCurrentKGsdetail.GPSchaetz = 0.0#
                            End If
                        End If

                        'Einzelwert zum Gesamtwert hinzugeben - nur bei der untersten Ebene
                        If el = 0 Then
                            Dim locCurrentKGsdetail As cKoBKBNetDetail = locTvNode.Tag
                            With locCurrentKGsdetail
                                .GPSchaetz += locGPSchaetz

                                ' Imported leaves become pure amounts, with EP, quantity and
                                ' dimension reset.
                                .EP = 0.0#
                                .Menge = 0.0
                                .Dimension = ""

                                .WertChanged = True
                                .Speichern()
                            End With
                        End If

                    Next

                Else
                    Dim bExists As Boolean = False

                    ' Zuerst nach identischen LOS/BT-Einträgen suchen
                    Dim locKeyLOSnSDIN As String = loclocSLosNr & loclocSBTNr & locsDIN
                    ' Same running total per Los + Bauteil + number as in
                    ' addLOSsBTsKGsToSchaetzung. Imported free entries also lose EP, quantity and
                    ' dimension.
                    If Not locFreieLBs.Contains(locKeyLOSnSDIN) Then
                        Dim loccyGPSchaetz As Decimal = 0.0#
                        loccyGPSchaetz = locGPSchaetz
                        locFreieLBs.Add(loccyGPSchaetz, locKeyLOSnSDIN)
                        bExists = False
                    Else
                        'Add GPSchaetz
                        Dim loccyGPSchaetz As Decimal = CType(locFreieLBs.Item(locKeyLOSnSDIN), Decimal)
                        loccyGPSchaetz += locGPSchaetz
                        locFreieLBs.Remove(locKeyLOSnSDIN)
                        locFreieLBs.Add(loccyGPSchaetz, locKeyLOSnSDIN)
                        bExists = True

                    End If

                    If Not bExists Then

                        Dim locParentKGsdetail As cKoBKBNetDetail = locTvNode.Tag
                        parBKBNetZiel.insFreierEintrag(locParentKGsdetail.ID, locsDIN, loclocSDINText)
                        ' + suchen
                        For Each childTvNode As TreeNode In locTvNode.Nodes
                            Dim locChildBKBNetDetail As cKoBKBNetDetail = childTvNode.Tag
                            If locsDIN = locChildBKBNetDetail.Nr AndAlso locChildBKBNetDetail.Kennung = "FRENR" Then
                                locTvNode = childTvNode
                                Exit For
                            End If
                        Next
                    End If

                    Dim locCurrentKGsdetail As cKoBKBNetDetail = locTvNode.Tag
                    With locCurrentKGsdetail
                        .GPSchaetz += locGPSchaetz

                        .EP = 0.0#
                        .Menge = 0.0
                        .Dimension = ""

                        .WertChanged = True
                        .Speichern()
                    End With

                End If

                'zurück zur Root bzw. zu LOS/BT für das nächste Detail
                locTvNode = parBKBNetZiel.TvDetailTree.Nodes(0)
                ' Resets the insertion point to the current Los or Bauteil node, or to the root,
                ' before the next row.
                If Not locLOS Is Nothing Then
                    'TreeViewNode für LOS
                    locTvNode = parBKBNetZiel.TvDetailTree.Nodes.Find("D" & locLOS.ID, True)(0)
                End If
                If Not locBauTeil Is Nothing Then
                    'TreeViewNode für BT
                    locTvNode = parBKBNetZiel.TvDetailTree.Nodes.Find("D" & locBauTeil.ID, True)(0)
                End If
            End If
        Next

        ftmProgress.PB1.Step = ftmProgress.PB1.Maximum
        ftmProgress.Close()
        ftmProgress.Dispose()
        ftmProgress = Nothing

        If Not abortedFlag Then

            If loccyGPGes <> 0.0# Then
                If locFreieLBs.Count Then
                End If
            End If

        End If

    End Sub

    Private Function RetteImportedParentWert(ByRef sImportedDinNrs As String,
                                             ByRef locDetailPar As cKoBKBNetDetail,
                                             ByRef parWert4Parent As Decimal) As Boolean
        ' Looks up the parent's DIN in the "|DIN$amount" list and returns False if it is absent.
        ' Otherwise it writes the amount to parWert4Parent and removes that DIN's tokens, so the
        ' value is rescued only once. It then deletes the parent's existing "Nr" + "f" FRENR entry
        ' and returns True. Example: list "|330$ 1200|331$ 500" with DIN "330" gives 1200 and
        ' leaves "|331$ 500".
        Dim sDIN As String = locDetailPar.Nr

        If InStr(sImportedDinNrs, "|" & sDIN & "$") = 0 Then Return False
        ' Outside the IDE, errors in the rest of the function are passed over.
        If Not IsDesignNET() Then
            On Error Resume Next
        End If
        Dim sT As String = ""
        Dim saZweig() As String = Split(sImportedDinNrs, "|")
        Dim sActuDate As String = Format$(Date.Today.ToString, "yyyy-MM-dd")

        Dim i As Integer
        For i = 0 To UBound(saZweig)
            ' The "$" after the DIN keeps "33" from matching "330$ …". Val reads the text after
            ' "DIN$", including the leading space that Str wrote.
            If saZweig(i).StartsWith(sDIN & "$", StringComparison.Ordinal) Then
                parWert4Parent = Val(Mid(saZweig(i), Len(sDIN) + 2))
            Else
                If Len(saZweig(i)) > 0 Then
                    sT = sT & "|" & saZweig(i)
                End If
            End If
        Next

        ' The list is rebuilt without the rescued DIN and without empty tokens.
        sImportedDinNrs = sT
        '... und noch die alte Fremd-KGs-Summe löschen (nur in BKBNetDetail)
        Dim sDBNetName As String = locDetailPar.FullDatabaseName


        Dim lcsSql As String = ""

        ' Deletes directly in the estimate's database file, limited to the same KoID, the parent
        ' detail, Kennung FRENR and Nr equal to the parent Nr + "f", with quotes doubled. The
        ' caller then inserts this entry again with the rescued amount.
        lcsSql = "Delete * from BKBNetDetail "
        lcsSql = lcsSql & "where KoID = " & Str(locDetailPar.KoID) & " "
        lcsSql = lcsSql & "and ParentID =" & Str(locDetailPar.ID) & " "
        lcsSql = lcsSql & "and Kennung = 'FRENR' "
        lcsSql = lcsSql & "and Nr = '" & locDetailPar.Nr.Replace("'", "''") & "f' "

        SetUpNonSELECT(sDBNetName, lcsSql)

        Return True

    End Function

    Private Function MyFeldStr(ByVal parObjectToTest As Object) As String
        ' Turns a field value into text. Nothing gives "", DBNull gives "" through its ToString,
        ' and a failing ToString is caught and also gives "".
        Dim retStr As String = ""
        If Not parObjectToTest Is Nothing Then
            Try
                retStr = parObjectToTest.ToString
            Catch ex As Exception

            End Try
        End If

        Return retStr

    End Function

#End Region

#Region "Nur Kostengruppen Methoden - LB erfüllt"

#Region "Vergleichsprojekt Aufbauten"

    ''' <summary>
    ''' Die eingelesenen Kostengruppen oder LB's in der Vergleichsschätzung anlegen.
    ''' </summary>
    ''' <param name="parKGProjektRecordsetQuelle">Tabelle: KG_tblKosSummen mit den Daten, die übernommen werden sollen</param>
    ''' <param name="parSpaltenOfRecordset">Spalte in der die Daten stehen: z.B. "CYGPSchaetz"</param>
    ''' <param name="parBKBNetZiel"></param>
    ''' <remarks></remarks>
    '''
    Private Sub addKGsToVglSchaetzung(ByVal parKGProjektRecordsetQuelle As List(Of Hashtable) _
                                      , ByVal parSpaltenOfRecordset As String _
                                      , ByVal parBKBNetZiel As cKoBKBNet _
                                      )

        If IsDesignNET() Then
            MsgBox("Hier anlegen der KGs für Vergleichsschaetzung: '" & parBKBNetZiel.Bezeichnung & _
                   "'; KoID: " & parBKBNetZiel.ID & "; KGArt: '" & parBKBNetZiel.NachLBoderDIN & "'; ProjektNr: '" & parBKBNetZiel.KoProjektParent.ProNr & "'; ProjektID: " & parBKBNetZiel.KoProjektParent.ID)
        End If

        ' Flat variant without Lose, Bauteile or factor. Each row with a value is placed under its
        ' cost group and ancestors, starting from the root. Numbers not in the catalogue get no
        ' free entry; they are only totalled and reported after the loop.
        Dim RSEx1 As List(Of Hashtable) = parKGProjektRecordsetQuelle
        Dim objAVABKB As cKoBKBNet = parBKBNetZiel

        ' Without a catalogue for the kind, nothing is built and the method ends after a message.
        Dim locKoKostenGrpHead As New cKoKostenGrpHead
        locKoKostenGrpHead.Name = objAVABKB.NachLBoderDIN
        locKoKostenGrpHead.Laden()
        If locKoKostenGrpHead.ID = 0 Then
            MsgBox(Trt("Kostengruppenart nicht vorhanden !!!") & " '" & objAVABKB.NachLBoderDIN & "' " & vbCrLf & _
                   Trt("Vergleichsschätzung erstellen nicht möglich !!!"), vbSystemModal, Trt("Erstellen Vergleichsschätzung"))
            Exit Sub
        End If

        Dim locSpaltenOfRecordset As String = parSpaltenOfRecordset
        Dim locSpaltenArr() As String = locSpaltenOfRecordset.Split(";")
        Dim locMehrereSpaltenFelder As Boolean = (locSpaltenArr.Length > 1)

        Dim ftmProgress As New frmProgress
        ftmProgress.PB1.Maximum = RSEx1.Count
        ftmProgress.Show()
        ftmProgress.PB1.Refresh()

        Dim loccyGPGes As Decimal = 0.0#        'Summe der nicht zugeordneten Werte

        Dim locFreieLBs As New Collection
        ' Comma-separated list of the unassigned numbers, in order of first appearance, for the
        ' final message.
        Dim locFreieLBsNenner As String = ""

        Dim abortedFlag As Boolean = False

        'Schleife über alle Summen
        For Each locCurrentResultRow As Hashtable In RSEx1
            ftmProgress.PB1.PerformStep()
            ftmProgress.PB1.Refresh()

            abortedFlag = ftmProgress.Aborted
            If abortedFlag Then
                Exit For
            End If

            Dim locGPSchaetz As Decimal = 0.0#

            ' With several columns, the largest unscaled value is used, but never less than 0.
            ' With one column, its value is used as is.
            If locMehrereSpaltenFelder Then
                For Each locSpalte As String In locSpaltenArr
                    Dim loccyNewGPSchaetz As Decimal = 0.0#
                    loccyNewGPSchaetz = CType(locCurrentResultRow.Item(locSpalte), Decimal)
                    If locGPSchaetz < loccyNewGPSchaetz Then
                        locGPSchaetz = loccyNewGPSchaetz
                    End If
                Next
            Else
                locGPSchaetz = CType(locCurrentResultRow.Item(locSpaltenOfRecordset), Decimal)
            End If

            Dim locsDIN As String = locCurrentResultRow.Item("SDIN").ToString
            ' For DIN81 the dots are removed so the number matches the catalogue's DINNummer.
            If parBKBNetZiel.NachLBoderDIN = "DIN81" Then locsDIN = locsDIN.Replace(".", "")

            If locGPSchaetz <> 0.0# Then

                Dim locKoKostenGrpDetailId As Long = 0
                Dim locKoKostenGrpDetail As cKoKostenGrpDetail
                For Each locKoKostenGrpDetail In locKoKostenGrpHead.KoKostenGrpDetailCol
                    If locsDIN = locKoKostenGrpDetail.DINNummer Then
                        locKoKostenGrpDetailId = locKoKostenGrpDetail.ID
                        Exit For
                    End If
                Next

                If locKoKostenGrpDetailId <> 0 Then

                    ' Every row starts again at the root of the estimate tree.
                    Dim locTvNode As TreeNode = objAVABKB.TvDetailTree.Nodes(0)

                    ' zugeordnete Kostengruppe mit ihren Eltern anlegen bzw suchen

                    'Zuerst Loop für Elterntable
                    Dim locID As String = locKoKostenGrpDetailId.ToString
                    Dim locsDIN2 As String = locsDIN
                    ' Collects the ID and DIN chain from the group up to just below MYROOT. Index
                    ' 0 is the group itself.
                    Dim locKoKostenGrpTvNode As TreeNode = locKoKostenGrpHead.TvDetailTree.Nodes.Find("D" & locID, True)(0)

                    ' alle Elternknoten bis zur Root sammeln
                    While locKoKostenGrpTvNode.Name <> "MYROOT"
                        locKoKostenGrpTvNode = locKoKostenGrpTvNode.Parent
                        If locKoKostenGrpTvNode.Name <> "MYROOT" Then
                            Dim locKoKostenGrpDetailX As cKoKostenGrpDetail = locKoKostenGrpTvNode.Tag
                            locID = locID & ";" & locKoKostenGrpDetailX.ID
                            locsDIN2 = locsDIN2 & ";" & locKoKostenGrpDetailX.DINNummer
                        End If
                    End While

                    Dim locIdArr() As String = locID.Split(";")
                    Dim locDINArr() As String = locsDIN2.Split(";")
                    'Loop durch die Elterntable von oben nach unten
                    For el As Integer = locIdArr.GetUpperBound(0) To locIdArr.GetLowerBound(0) Step -1
                        'db-id
                        Dim locKoKostenGrpDetailParentId As Integer = 0
                        Integer.TryParse(locIdArr(el), locKoKostenGrpDetailParentId)
                        'din-nr
                        Dim locKoKostenGrpDINNr As String = locDINArr(el)
                        Dim bChildExists As Boolean = False

                        For Each childTvNode As TreeNode In locTvNode.Nodes
                            Dim locChildBKBNetDetail As cKoBKBNetDetail = childTvNode.Tag
                            If locKoKostenGrpDINNr = locChildBKBNetDetail.Nr Then
                                'es gibt schon einen Eintrag für diese Kostengruppe
                                locTvNode = childTvNode
                                bChildExists = True
                                Exit For
                            End If
                        Next

                        ' Kostengruppe einfügen
                        If Not bChildExists Then
                            Dim locParentBKBNetDetail As cKoBKBNetDetail = locTvNode.Tag
                            Dim locKoKostenGrpHeadTvNode As TreeNode = locKoKostenGrpHead.TvDetailTree.Nodes.Find("D" & locKoKostenGrpDetailParentId, True)(0)
                            Dim locParentLevel As Integer = locKoKostenGrpHeadTvNode.Level
                            Dim locParentTvNode As TreeNode = locKoKostenGrpHeadTvNode.Parent
                            ' Inserts the missing group below the current detail, then finds the
                            ' new child by Nr to continue the descent.
                            objAVABKB.insKostengruppen(locParentBKBNetDetail.ID, locParentTvNode, locKoKostenGrpDetailParentId.ToString, locParentLevel)

                            ' + suchen
                            For Each childTvNode As TreeNode In locTvNode.Nodes
                                Dim locChildBKBNetDetail As cKoBKBNetDetail = childTvNode.Tag
                                If locKoKostenGrpDINNr = locChildBKBNetDetail.Nr Then
                                    locTvNode = childTvNode
                                    Exit For
                                End If
                            Next

                        End If
                        ' Einzelwert zum Gesamtwert hinzugeben - nur bei der untersten Ebene
                        If el = 0 Then
                            ' Only the group itself receives the amount, and repeated rows for it
                            ' accumulate.
                            Dim locCurrentKGsdetail As cKoBKBNetDetail = locTvNode.Tag
                            With locCurrentKGsdetail
                                .GPSchaetz += locGPSchaetz
                                .WertChanged = True
                                .Speichern()
                            End With
                        End If

                    Next

                Else

                    ' Example: unmatched "X1" with 100, "X2" with 50 and "X1" again with 20 give
                    ' the list "X1, X2" and a total of 170. The total is shown with two decimals
                    ' and the estimate's currency.
                    loccyGPGes = loccyGPGes + locGPSchaetz
                    If Not locFreieLBs.Contains(locsDIN) Then
                        locFreieLBs.Add(locGPSchaetz, locsDIN)
                        If locFreieLBsNenner <> "" Then locFreieLBsNenner = locFreieLBsNenner & ", "
                        locFreieLBsNenner = locFreieLBsNenner & locsDIN
                    Else
                        'Add GPSchaetz
                        Dim loccyGPSchaetz As Decimal = CType(locFreieLBs.Item(locsDIN), Decimal)
                        loccyGPSchaetz += locGPSchaetz
                        locFreieLBs.Remove(locsDIN)
                        locFreieLBs.Add(loccyGPSchaetz, locsDIN)
                    End If

                End If


            End If
        Next

        ftmProgress.PB1.Step = ftmProgress.PB1.Maximum
        ftmProgress.Close()
        ftmProgress.Dispose()
        ftmProgress = Nothing

        ' After a completed run, the unassigned total is reported and nested DIN values are
        ' consolidated from the root.
        If abortedFlag = False Then

            'nicht zugeordnete KGs/LBs ausweisen
            If loccyGPGes <> 0.0# Then
                MsgBox(Trt("Es konnten nicht alle Daten übernommen werden!") & vbCrLf & _
                       Trt("Kostengruppe/LB nicht definiert:") & vbCrLf & _
                      locFreieLBsNenner & vbCrLf & _
                      Format(loccyGPGes, "###,##0.00") & " " & parBKBNetZiel.Waehrung, vbCritical Or vbQuestion Or vbSystemModal, Trt("Vergleichsprojekt"))
            End If

            Dim locRootTvNode As TreeNode = parBKBNetZiel.TvDetailTree.Nodes(0)
            Call berichtigeSchaetzungNachErstellungRekursiv(locRootTvNode, "GPSCHAETZ")
        End If

    End Sub


    ''' <summary>
    ''' Berichtigt die übertragenen Schätzwerte (GPSCHAETZ oder GPBudget):
    ''' Werte untergeordneter DIN-Kostengruppen werden auf die übergeordnete DIN-Kostengruppe summiert.
    ''' </summary>
    ''' <param name="parTreeNodeParent"></param>
    ''' <param name="parGPSCHAETZorGPBUDGET"></param>
    ''' <remarks></remarks>
    Private Sub berichtigeSchaetzungNachErstellungRekursiv(ByVal parTreeNodeParent As TreeNode, ByVal parGPSCHAETZorGPBUDGET As String)

        ' Moves amounts up to the topmost DINNR detail that holds a value. Such a node takes the
        ' nonzero GPSchaetz (or GPBudget) of all its DINNR descendants, those descendants are
        ' zeroed and saved, and the recursion stops there. Example: 300 with 1000, child 330 with
        ' 200 and grandchild 331 with 50 give 300 = 1250, with 330 and 331 at 0.
        Dim locCurrentNode As TreeNode
        locCurrentNode = parTreeNodeParent

        ' Any value other than "GPSCHAETZ" selects GPBudget.
        Dim locIsGPSCHAETZ As Boolean = (parGPSCHAETZorGPBUDGET = "GPSCHAETZ")
        Dim locCurrentDetail As cKoBKBNetDetail
        locCurrentDetail = parTreeNodeParent.Tag
        Dim locBKBNet As cKoBKBNet
        locBKBNet = locCurrentDetail.KoBKBNetParent


        Dim loccyWert As Decimal = 0
        If locCurrentDetail.Kennung = "DINNR" Then
            loccyWert = 0.0#

            If locIsGPSCHAETZ Then
                loccyWert = locCurrentDetail.GPSchaetz
            Else
                loccyWert = locCurrentDetail.GPBudget
            End If
            If loccyWert <> 0.0# Then

                ' Alle untergeordneten DIN-Kostengruppen finden
                Dim locChildDetailHash As New Hashtable

                ' Collects all DINNR descendants, not only direct children, so deeper levels are
                ' summed in one pass.
                locBKBNet.getAllChildsBKBNetDetailRekursivOfKennung("DINNR", parTreeNodeParent, locChildDetailHash)
                Dim locTotal As Decimal = 0.0#


                For Each locNextDetail As cKoBKBNetDetail In locChildDetailHash.Values

                    Dim bChanged As Boolean = False
                    Dim loccyGP As Decimal = 0.0#

                    If locIsGPSCHAETZ Then
                        loccyGP = locNextDetail.GPSchaetz
                    Else
                        loccyGP = locNextDetail.GPBudget
                    End If

                    ' Only nonzero descendants are zeroed and saved.
                    If loccyGP <> 0 Then

                        locTotal = locTotal + loccyGP

                        If locIsGPSCHAETZ Then
                            locNextDetail.GPSchaetz = 0.0#
                        Else
                            locNextDetail.GPBudget = 0.0#
                        End If

                        bChanged = True

                    End If

                    If bChanged Then
                        locNextDetail.Speichern()
                    End If
                Next

                Dim locBerichtigt As Boolean = False
                If locTotal <> 0.0# Then
                    If locIsGPSCHAETZ Then
                        locCurrentDetail.GPSchaetz += locTotal
                    Else
                        locCurrentDetail.GPBudget += locTotal
                    End If
                    locBerichtigt = True
                End If
                'Hier die summe speichern.
                If locBerichtigt Then
                    ' Once the node has absorbed its descendants' values, its subtree is not
                    ' visited again.
                    locCurrentDetail.Speichern()
                    GoTo L_EXIT
                End If

            End If
        End If ' DIN-Kennung

        Dim nextNode As TreeNode
        ' Reached for non-DINNR nodes, DINNR nodes without a value, and DINNR nodes whose
        ' descendants were all 0.
        For Each nextNode In parTreeNodeParent.Nodes
            berichtigeSchaetzungNachErstellungRekursiv(nextNode, parGPSCHAETZorGPBUDGET)
        Next
L_EXIT:

    End Sub

#End Region

#End Region

End Class
