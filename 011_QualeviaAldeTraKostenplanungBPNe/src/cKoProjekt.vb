' Manages the cost estimates of one project, held as cKoBKBNet objects in KoBKBNetCol. The Laden
' overloads refill that collection from PROJEKT.BP3DB, filtered by project ID and by the bVergl
' flag chosen through LadenTyp, and optionally by NachLBoderDIN and an ID list; each item is keyed
' "K" & ID and points back to this project. neuKostenschaetzung saves a new estimate, fills its
' Kenngroessen rows from the DPOOL template, reloads and makes it KoBKBNetAktuell, while
' delKostenschaetzung removes one by key. The copy routines move root values, detail rows and
' Kenngroessen from a source estimate into a target whose tree has at most one level, then reload
' the target and optionally zero or recalculate it. Each Laden overload leaves KoBKBNetAktuell as
' Nothing, so a current estimate has to be set again after loading.
Imports Qualevia.Allgemein.DB

Public Class cKoProjekt

    Inherits cBaseProjekt

    ''' <summary>
    ''' The default empty value makes every Laden overload use the bVergl = 0 filter.
    ''' </summary>
    Private mvarLadenTyp As String = ""

    ''' <summary>
    ''' VB Collection keyed "K" &amp; ID of each estimate. The lookups in neuKostenschaetzung and
    ''' delKostenschaetzung depend on that prefix, and only rows with ID &gt; 0 are added.
    ''' </summary>
    Public KoBKBNetCol As New Collection
    ''' <summary>
    ''' Every Laden overload sets this to Nothing. neuKostenschaetzung assigns the newly created
    ''' estimate.
    ''' </summary>
    Public KoBKBNetAktuell As cKoBKBNet

    Public Property LadenTyp As String
        Get
            Return mvarLadenTyp
        End Get
        Set(value As String)
            ' The check trims the value and ignores case. It recognises three values: "",
            ' "bVergl=-1" and "no_bVergl". Any other value is still stored, and the Laden
            ' overloads then fall back to the bVergl = 0 filter because neither of their
            ' comparisons matches.
            If value.Trim.ToUpper <> "" And value.Trim.ToUpper <> "bVergl=-1".ToUpper And value.Trim.ToUpper <> "no_bVergl".ToUpper Then
                ' The warning appears only in design or development runs. At all other times an
                ' unknown value is accepted without notice.
                If IsDesignNET() Or bIstEntwicklungNET() Then
                    MsgBox("Vorsicht falschen LadenTyp in Klasse cKoProjekt eingestellt: '" & value & "'", MsgBoxStyle.SystemModal, "IsDesign bzw. bIstEntwicklung")
                End If
            End If
            mvarLadenTyp = value
        End Set
    End Property

    Public ReadOnly Property HasKostenschaetzung() As Boolean
        Get
            ' The count covers every BKBNet row of this project, whatever its bVergl or
            ' NachLBoderDIN, and the query runs again on each read of the property.
            Dim strSQL As String = "SELECT COUNT(*) AS ANZ FROM BKBNet WHERE ProjektID = " & ID
            Dim AdoErg As List(Of Hashtable) = BPDBEngine.SetupSELECT(FullDatabaseName, strSQL)
            ' The result rows are read with upper-case column keys, which is why the key is
            ' written as "ANZ".ToUpper.
            Return CLng(AdoErg(0)("ANZ".ToUpper)) > 0
        End Get
    End Property

    ''' <summary>
    ''' Overrides the base load so that one call refreshes both the project data and its estimate
    ''' list.
    ''' </summary>
    Public Overrides Sub Laden()
        ' The base load runs first so that ID holds the project's value before the filter is built
        ' from it.
        MyBase.Laden()

        Dim strWhere As String
        ' Estimates are read from PROJEKT.BP3DB under the "Projekt" path, the file handed to
        ' GetObjectResultList below.
        Dim strFulldatabaseName As String = WinPfad("Projekt", False) & "PROJEKT.BP3DB"
        ' Example with ID 7: the default gives "ProjektID = 7 AND bVergl = 0", "bVergl=-1" gives
        ' "... AND bVergl = -1", and "no_bVergl" gives "ProjektID = 7" with no bVergl condition.
        strWhere = "ProjektID = " & ID & " AND bVergl = 0"
        If LadenTyp.ToUpper = "bVergl=-1".ToUpper Then
            strWhere = "ProjektID = " & ID & " AND bVergl = -1"
        End If
        If LadenTyp.ToUpper = "no_bVergl".ToUpper Then
            strWhere = "ProjektID = " & ID
        End If

        ' The sort groups the collection by NachLBoderDIN, then bVergl, then LfdNr. Items are
        ' added in that order.
        Dim strOrder As String = "NachLBoderDIN, bVergl, LfdNr"
        ' Clearing first makes a reload replace the list. Without it, adding an existing "K" key
        ' again would make Collection.Add throw.
        KoBKBNetCol.Clear()

        Dim Col As List(Of SingleDBObj) = BPDBEngine.GetObjectResultList(strFulldatabaseName, GetType(cKoBKBNet), strWhere, strOrder, Nothing, Nothing)

        For Each KoBKBNet In Col
            ' Rows without a positive ID are skipped, so they never get a key or a parent link.
            If DirectCast(KoBKBNet, cKoBKBNet).ID > 0 Then
                ' The back-reference lets each estimate reach its owning project.
                DirectCast(KoBKBNet, cKoBKBNet).KoProjektParent = Me
                KoBKBNetCol.Add(KoBKBNet, "K" & DirectCast(KoBKBNet, cKoBKBNet).ID)
            End If
        Next
        ' The previous current estimate may no longer be in the reloaded list, so the reference is
        ' dropped.
        KoBKBNetAktuell = Nothing

    End Sub

    ''' <summary>
    ''' Same as Laden, but limited to one NachLBoderDIN value and to the IDs listed in parBKBNetIDs.
    ''' </summary>
    Public Overloads Sub Laden(parNachLBoderDIN As String, parBKBNetIDs As String)
        MyBase.Laden()

        ' An empty list becomes "0" so the IN clause stays valid SQL. Because only IDs above zero
        ' are added, the collection then ends up empty.
        If Trim(parBKBNetIDs) = "" Then parBKBNetIDs = "0"

        ' Nothing is treated as an empty string, and single quotes are doubled so the value can
        ' sit inside a quoted SQL literal.
        Dim strNachLBoderDIN As String = If(parNachLBoderDIN, "").Replace("'", "''")
        Dim strFulldatabaseName As String = WinPfad("Projekt", False) & "PROJEKT.BP3DB"
        ' parBKBNetIDs goes into the IN clause exactly as given, so it has to be a comma-separated
        ' list of numbers such as "12,15".
        Dim strWhere As String = "ProjektID = " & ID & " AND bVergl = 0 AND NachLBoderDIN = '" & strNachLBoderDIN & "' AND ID IN (" & parBKBNetIDs & ") "
        If LadenTyp.ToUpper = "bVergl=-1".ToUpper Then
            strWhere = "ProjektID = " & ID & " AND bVergl = -1 AND NachLBoderDIN = '" & strNachLBoderDIN & "' AND ID IN (" & parBKBNetIDs & ") "
        End If
        If LadenTyp.ToUpper = "no_bVergl".ToUpper Then
            strWhere = "ProjektID = " & ID & " AND NachLBoderDIN = '" & strNachLBoderDIN & "' AND ID IN (" & parBKBNetIDs & ") "
        End If
        Dim strOrder As String = "NachLBoderDIN, bVergl, LfdNr"
        KoBKBNetCol.Clear()

        Dim Col As List(Of SingleDBObj) = BPDBEngine.GetObjectResultList(strFulldatabaseName, GetType(cKoBKBNet), strWhere, strOrder, Nothing, Nothing)

        For Each KoBKBNet In Col
            If DirectCast(KoBKBNet, cKoBKBNet).ID > 0 Then
                DirectCast(KoBKBNet, cKoBKBNet).KoProjektParent = Me
                KoBKBNetCol.Add(KoBKBNet, "K" & DirectCast(KoBKBNet, cKoBKBNet).ID)
            End If
        Next
        KoBKBNetAktuell = Nothing

    End Sub


    ''' <summary>
    ''' Same as Laden, but limited to one NachLBoderDIN value and with no ID restriction.
    ''' </summary>
    Public Overloads Sub Laden(parNachLBoderDIN As String)
        MyBase.Laden()

        ' Nothing is treated as an empty string, and single quotes are doubled for the SQL
        ' literal.
        Dim strNachLBoderDIN As String = If(parNachLBoderDIN, "").Replace("'", "''")
        Dim strFulldatabaseName As String = WinPfad("Projekt", False) & "PROJEKT.BP3DB"
        Dim strWhere As String = "ProjektID = " & ID & " AND bVergl = 0 AND NachLBoderDIN = '" & strNachLBoderDIN & "' "
        If LadenTyp.ToUpper = "bVergl=-1".ToUpper Then
            strWhere = "ProjektID = " & ID & " AND bVergl = -1 AND NachLBoderDIN = '" & strNachLBoderDIN & "' "
        End If
        If LadenTyp.ToUpper = "no_bVergl".ToUpper Then
            strWhere = "ProjektID = " & ID & " AND NachLBoderDIN = '" & strNachLBoderDIN & "' "
        End If
        Dim strOrder As String = "NachLBoderDIN, bVergl, LfdNr"
        KoBKBNetCol.Clear()

        Dim Col As List(Of SingleDBObj) = BPDBEngine.GetObjectResultList(strFulldatabaseName, GetType(cKoBKBNet), strWhere, strOrder, Nothing, Nothing)

        For Each KoBKBNet In Col
            If DirectCast(KoBKBNet, cKoBKBNet).ID > 0 Then
                DirectCast(KoBKBNet, cKoBKBNet).KoProjektParent = Me
                KoBKBNetCol.Add(KoBKBNet, "K" & DirectCast(KoBKBNet, cKoBKBNet).ID)
            End If
        Next
        KoBKBNetAktuell = Nothing

    End Sub

    ''' <summary>
    ''' Creates and saves an estimate of kind parArt with the given gross flag, currency, VAT rate
    ''' and bVergl value. On success the estimate becomes KoBKBNetAktuell; a duplicate name or an
    ''' unavailable detail file stops it with a message box.
    ''' </summary>
    Public Sub neuKostenschaetzung(parArt As String, parSchaetzBez As String, parBruttoFlag As Boolean, parWaehrung As String, parMWStSatz As Double, parVergl As Short)

        Dim KoBKBNet As New cKoBKBNet

        ' Detail file of this project, "<BKB path><ProNr>.BP3KS". The Kenngroessen rows of the new
        ' estimate are written into it.
        Dim strKSName As String = WinPfad("BKB", False) & ProNr & ".BP3KS"
        ' When this returns False, only the message box in the Else branch runs and nothing is
        ' saved.
        If DateiVorhandenOrStruktur(strKSName, "lbdistru32.bp3lb") Then
            KoBKBNet.NachLBoderDIN = parArt
            KoBKBNet.ProjektID = ID
            KoBKBNet.bVergl = parVergl
            ' The sequence number is one above what GetMAXLfdNr returns.
            KoBKBNet.LfdNr = KoBKBNet.GetMAXLfdNr + 1
            KoBKBNet.Erstellungsdatum = Date.Now ' Datum der Erstellung der Schätzung

            ' Naming rules: an empty name becomes the standard name. "$Variante A$" becomes
            ' "Variante A" followed by the standard name. "$$" and a single "$" become the
            ' standard name alone. Any other text is used unchanged. Replace strips every "$",
            ' including inner ones.
            If parSchaetzBez = "" Then
                KoBKBNet.Bezeichnung = GetStandardBezForBKBNet(KoBKBNet.Erstellungsdatum)
            Else
                If parSchaetzBez.StartsWith("$") And parSchaetzBez.EndsWith("$") Then
                    If parSchaetzBez.Length > 2 Then
                        Dim strBez As String = parSchaetzBez.Replace("$", "")
                        KoBKBNet.Bezeichnung = strBez & " " & GetStandardBezForBKBNet(KoBKBNet.Erstellungsdatum)
                    Else
                        KoBKBNet.Bezeichnung = GetStandardBezForBKBNet(KoBKBNet.Erstellungsdatum)
                    End If
                Else
                    KoBKBNet.Bezeichnung = parSchaetzBez
                End If
            End If

            ' The duplicate check compares kind, project and name but not bVergl, so a name
            ' already used under the other bVergl value is also rejected.
            Dim strSQL As String = "SELECT COUNT(*) AS ANZ FROM BKBNet WHERE NachLBoderDIN = '" & If(KoBKBNet.NachLBoderDIN, "").Replace("'", "''") & "' AND ProjektID = " & KoBKBNet.ProjektID & " AND Bezeichnung = '" & If(KoBKBNet.Bezeichnung, "").Replace("'", "''") & "'"
            Dim AdoErg As List(Of Hashtable) = BPDBEngine.SetupSELECT(KoBKBNet.FullDatabaseName, strSQL)
            ' On a duplicate the method leaves before Speichern, so nothing is stored and the
            ' collection stays as it was.
            If AdoErg.Count > 0 AndAlso CInt(AdoErg(0)("ANZ")) > 0 Then
                MsgBox(Trt("Bezeichnung für diese Kostenschätzung schon vorhanden. Bitte wählen Sie eine andere Bezeichnung."), MsgBoxStyle.Information, Trt("Neu Schätzung anlegen"))
                Exit Sub
            End If
            ' gibts nicht -> kann neu aufgenommen werden

            KoBKBNet.BruttoFlag = parBruttoFlag
            KoBKBNet.Waehrung = parWaehrung
            KoBKBNet.MWStLosBauFre = parMWStSatz
            KoBKBNet.ShowInUebersicht = True
            ' Saving happens before the key is built and before the Kenngroessen rows are written,
            ' both of which use KoBKBNet.ID.
            KoBKBNet.Speichern()

            ' The key is taken after Speichern, in the "K" & ID form used by KoBKBNetCol, and is
            ' used to find the estimate after the reload.
            Dim strKoKeyOfKoBKBNet As String = "K" & KoBKBNet.ID

            ' Writes one Kenngroessen row per template entry into the BP3KS file for the new
            ' estimate.
            erstelleKenngroessen(KoBKBNet.ID, strKSName)

            ' als Kostengruppe vorhanden, ...
            Dim KoBKBNetGrpHead As New cBaseKostenGrpHead
            ' Looks up the cost group head named after the estimate kind.
            KoBKBNetGrpHead.Name = parArt
            KoBKBNetGrpHead.Laden()

            ' Only a customer-defined group that exists is recorded. Its name goes into
            ' KGFrei_Name1 only while that is still empty, so later kinds never overwrite it.
            If KoBKBNetGrpHead.ID > 0 AndAlso KoBKBNetGrpHead.VonKunde Then
                If KGFrei_Name1 = "" Then
                    KGFrei_Name1 = parArt
                    Speichern()
                End If
            End If
            ' ... zu Ihrer Deskriptorenstruktur hinzugefügt

            Laden()
            ' The new estimate is looked up by its key after reloading. If parVergl does not match
            ' what LadenTyp loads, the saved object itself becomes the current one.
            If KoBKBNetCol.Contains(strKoKeyOfKoBKBNet) Then
                KoBKBNetAktuell = CType(KoBKBNetCol(strKoKeyOfKoBKBNet), cKoBKBNet)
            Else
                ' Fallback when the reload does not contain the new estimate. The saved object
                ' gets its parent link here because the Laden loop never saw it.
                KoBKBNet.KoProjektParent = Me
                KoBKBNetAktuell = KoBKBNet
            End If
        Else
            ' The message names the BP3KS file path that could not be provided.
            MsgBox("Datei:" & WinPfad("BKB", False) & ProNr & ".BP3KSkonnte nicht angelegt werden", MsgBoxStyle.Information,
                   "Kostenschaetzung neu")
        End If
    End Sub

    ''' <summary>
    ''' Copies every template entry from DPOOL.BP3DB, read with no filter and ordered by SortIndex,
    ''' into a Kenngroessen row for estimate parKoID in file parDBNameDetails.
    ''' </summary>
    Private Sub erstelleKenngroessen(parKoID As Integer, parDBNameDetails As String)

        Dim Col As List(Of SingleDBObj) = BPDBEngine.GetObjectResultList(WinPfad("System", False) & "DPOOL.BP3DB",
           GetType(cBaseKoKenngroessen), "", "[SortIndex]", Nothing, Nothing)
        For Each Kenngroesse In Col
            Dim KoKenngroessen As cKoBKBNetKenngroessen = New cKoBKBNetKenngroessen
            KoKenngroessen.FullDatabaseName = parDBNameDetails
            KoKenngroessen.KoID = parKoID
            KoKenngroessen.KoKenngroessenKuerzel = DirectCast(Kenngroesse, cBaseKoKenngroessen).Kuerzel
            KoKenngroessen.Bezeichnung = DirectCast(Kenngroesse, cBaseKoKenngroessen).Bezeichnung
            KoKenngroessen.Dimension = DirectCast(Kenngroesse, cBaseKoKenngroessen).Dimension
            KoKenngroessen.SortIndex = DirectCast(Kenngroesse, cBaseKoKenngroessen).SortIndex
            ' Quantity starts at zero. Only the four codes matched below take a project value.
            KoKenngroessen.Menge = 0
            KoKenngroessen.Aktualisierung = Now
            KoKenngroessen.LastUser = 0
            ' The match is exact and case-sensitive: HNF, WF, BGF and BRI take the project's areas
            ' and volume, and every other code keeps 0.
            Select Case KoKenngroessen.KoKenngroessenKuerzel
                Case "HNF"
                    KoKenngroessen.Menge = HNF
                Case "WF"
                    KoKenngroessen.Menge = WF
                Case "BGF"
                    KoKenngroessen.Menge = BGF
                Case "BRI"
                    KoKenngroessen.Menge = BRI
            End Select
            KoKenngroessen.Speichern()
        Next

    End Sub


    ''' <summary>
    ''' parSchluessel must be the "K" &amp; ID key of a loaded estimate. A key that is not in the VB
    ''' Collection makes the indexer throw before anything is deleted.
    ''' </summary>
    Public Sub delKostenschaetzung(parSchluessel As String, parOhneLaden As Boolean)
        Dim strSQL As String

        With CType(KoBKBNetCol(parSchluessel), cKoBKBNet)
            ' Kenngroessen go first, through the object and then through a catch-all DELETE on
            ' KoID. Detail rows follow, then the tree, and the estimate row itself comes last.
            .MassenLoeschenAlleKenngroessen()

            ' Removes any Kenngroessen rows of this estimate still left in the detail file after
            ' MassenLoeschenAlleKenngroessen.
            strSQL = "DELETE FROM [BKBNetKenngroessen] WHERE [KoID] = " & .ID
            BPDBEngine.SetUpNonSELECT(.DBNameOfDetail, strSQL)
            .KoBKBNetKenngroessenCol.Clear()

            .MassenLoeschenAlle()

            ' Removes any detail rows of this estimate still left in the detail file after
            ' MassenLoeschenAlle.
            strSQL = "DELETE FROM [BKBNetDetail] WHERE [KoID] = " & .ID
            BPDBEngine.SetUpNonSELECT(.DBNameOfDetail, strSQL)
            .KoBKBNetDetailCol.Clear()

            .TvDetailTree.Nodes.Clear()
            .Loeschen() ' löscht aus der Datenbank (wenn hier unten der nachfolgende Aufruf vom objektinternen Laden aktiviert ist, kann es zu Probleme kommen (unterschiedliche IDs zB. beim BKBNetKenngroessen))
        End With

        ' With parOhneLaden True the deleted estimate stays in KoBKBNetCol until the caller
        ' reloads.
        If Not parOhneLaden Then Laden()

    End Sub


    ''' <summary>
    ''' Works only when the target tree has at most one level. For any deeper target the method does
    ''' nothing. The root values are copied field by field, and each source branch is copied under
    ''' the target root by copyAst.
    ''' </summary>
    Public Sub copyKostenschaetzung(parQuelle As cKoBKBNet, parZiel As cKoBKBNet, parNurStruktur As Boolean, parMitWerten As Boolean, parMitMassen As Boolean)

        Dim KoBKBNetDetailQuell As cKoBKBNetDetail ' das Original des zu kopierenden Astes
        Dim KoBKBNetDetailZiel As cKoBKBNetDetail

        ' A target with a deeper tree is left untouched, without any message.
        If parZiel.MaxLevelOfTvDetailTree <= 1 Then
            KoBKBNetDetailQuell = DirectCast(parQuelle.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
            KoBKBNetDetailZiel = DirectCast(parZiel.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)

            KoBKBNetDetailZiel.Dimension = KoBKBNetDetailQuell.Dimension
            ' The target root is forced to level 0 whatever the source root holds.
            KoBKBNetDetailZiel.HierStufe = 0
            KoBKBNetDetailZiel.Menge = KoBKBNetDetailQuell.Menge
            KoBKBNetDetailZiel.EP = KoBKBNetDetailQuell.EP
            KoBKBNetDetailZiel.GPBudget = KoBKBNetDetailQuell.GPBudget
            KoBKBNetDetailZiel.GPBudgetErrechnet = KoBKBNetDetailQuell.GPBudgetErrechnet
            KoBKBNetDetailZiel.GPSchaetz = KoBKBNetDetailQuell.GPSchaetz
            KoBKBNetDetailZiel.GPSchaetzErrechnet = KoBKBNetDetailQuell.GPSchaetzErrechnet

            ' Infos hinzufügen
            KoBKBNetDetailZiel.Speichern()

            ' oberste Ebene unsichtbar
            For Each KoBKBNetDetailOther As TreeNode In parQuelle.TvDetailTree.Nodes(0).Nodes
                ' Each child branch of the source root is attached under the existing target root,
                ' so the source root itself is never copied as a node.
                parQuelle.copyAst(DirectCast(KoBKBNetDetailOther.Tag, cKoBKBNetDetail), DirectCast(parZiel.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail), parNurStruktur)
            Next

            ' Kenngrößen holen
            copyKenngroessen(parQuelle, parZiel)

            ' The reload rebuilds the target tree, which the following zeroing and recalculation
            ' calls work on.
            parZiel.Laden() ' jetzt neu Laden ob dabei alles passt
            If Not parMitWerten Then
                parZiel.setBKBNetDetailNull(DirectCast(parZiel.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).ID) ' benötigt das aktuell geladene bkbNet
            End If
            ' In structure-only mode both the budget total and the estimate total are recalculated
            ' on the reloaded target.
            If parNurStruktur Then
                parZiel.NewCalcAll("GPBudget")
                parZiel.NewCalcAll("GPSchaetz")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the detail rows with one INSERT ... SELECT instead of node by node. The copied rows
    ''' keep the source ParentIDs, which correctParentIDs then rewrites leaf by leaf.
    ''' </summary>
    Public Sub copyKostenschaetzung_MIT_INSERT_INTO(parQuelle As cKoBKBNet, parZiel As cKoBKBNet, parNurStruktur As Boolean, parMitWerten As Boolean, parMitMassen As Boolean)

        Dim KoBKBNetDetailQuell As cKoBKBNetDetail ' das Original des zu kopierenden Astes
        Dim KoBKBNetDetailZiel As cKoBKBNetDetail
        Dim strSQL As String
        Dim strFeldliste As String

        Dim hsDetailObjQuell As Hashtable

        ' As in copyKostenschaetzung, only a target with at most one tree level is processed.
        If parZiel.MaxLevelOfTvDetailTree <= 1 Then

            KoBKBNetDetailQuell = DirectCast(parQuelle.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
            KoBKBNetDetailZiel = DirectCast(parZiel.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)

            KoBKBNetDetailZiel.Dimension = KoBKBNetDetailQuell.Dimension
            KoBKBNetDetailZiel.HierStufe = 0
            KoBKBNetDetailZiel.Menge = KoBKBNetDetailQuell.Menge
            KoBKBNetDetailZiel.EP = KoBKBNetDetailQuell.EP
            KoBKBNetDetailZiel.GPBudget = KoBKBNetDetailQuell.GPBudget
            KoBKBNetDetailZiel.GPBudgetErrechnet = KoBKBNetDetailQuell.GPBudgetErrechnet
            KoBKBNetDetailZiel.GPSchaetz = KoBKBNetDetailQuell.GPSchaetz
            KoBKBNetDetailZiel.GPSchaetzErrechnet = KoBKBNetDetailQuell.GPSchaetzErrechnet

            ' Infos hinzufügen
            KoBKBNetDetailZiel.Speichern()

            ' Kopieren in der Datenbank (keine ID-Probleme deshalb sehr schnell)
            strFeldliste = ""
            Dim myType As Type = KoBKBNetDetailQuell.GetType

            ' The field list is built by reflection from the properties marked with
            ' IsDBFieldAttribute. Primary keys and VID are left out, and KoID is replaced by the
            ' target's value. Example: ID (key), KoID, ParentID and Menge with target KoID 37 give
            ' "37 AS KoID, ParentID, Menge".
            For Each Prop As System.Reflection.PropertyInfo In myType.GetProperties()
                Dim AttributeInstanceList() As Object = Prop.GetCustomAttributes(GetType(IsDBFieldAttribute), True)
                For Each Attribute As IsDBFieldAttribute In AttributeInstanceList
                    If Attribute.IsPrimeryKey = False AndAlso Prop.Name.ToUpper <> "VID".ToUpper Then
                        If Prop.Name.ToUpper = "KoID".ToUpper Then
                            strFeldliste = strFeldliste & KoBKBNetDetailZiel.KoID.ToString & " AS KoID, "
                        Else
                            strFeldliste = strFeldliste & Prop.Name & ", "
                        End If
                    End If
                Next
            Next
            ' Cuts off the trailing ", ". At least one field must have been listed, or Substring
            ' throws.
            strFeldliste = strFeldliste.Substring(0, strFeldliste.Length - 2)

            strSQL = ""
            ' The IN clause names the target database file, so the statement runs on the source
            ' database and writes into the target file.
            strSQL = "INSERT INTO BKBNetDetail IN '" & KoBKBNetDetailZiel.FullDatabaseName & "' "
            strSQL = strSQL & "SELECT " & strFeldliste & " FROM BKBNetDetail "
            ' All rows of the source estimate are copied except its root, which the target already
            ' has. The copies still carry source ParentIDs at this point.
            strSQL = strSQL & "WHERE KoID = " & KoBKBNetDetailQuell.KoID.ToString & " AND ID <> " & KoBKBNetDetailQuell.ID.ToString
            BPDBEngine.SetUpNonSELECT(KoBKBNetDetailQuell.FullDatabaseName, strSQL)

            hsDetailObjQuell = New Hashtable

            Dim nd As TreeNode
            nd = parQuelle.TvDetailTree.Nodes(0)

            Dim Hash As New Hashtable

            ' Collects the leaves of the source tree. Each leaf starts one upward pass that
            ' rewrites the ParentIDs of the copied rows.
            parQuelle.getAllLeafsBKBNetDetailRekursiv(nd, hsDetailObjQuell)

            ' The shared Hash maps source parent IDs to target IDs, so each parent is looked up in
            ' the database only once across all leaves.
            For Each LeafKoQuell As cKoBKBNetDetail In hsDetailObjQuell.Values
                correctParentIDs(LeafKoQuell, parZiel.ID, KoBKBNetDetailZiel.FullDatabaseName, Hash)
            Next

            ' Kenngrößen holen
            copyKenngroessen(parQuelle, parZiel)

            parZiel.Laden() ' jetzt neu Laden ob dabei alles passt
            If Not parMitWerten Then
                parZiel.setBKBNetDetailNull(DirectCast(parZiel.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).ID) ' benötigt das aktuell geladene bkbNet
            End If
            If parNurStruktur Then
                parZiel.NewCalcAll("GPBudget")
                parZiel.NewCalcAll("GPSchaetz")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Variant of the INSERT copy. In structure-only mode it copies just the rows whose Kennung is
    ''' PRONR, LOSNR or BAUNR, and it repoints parents in one pass over matched ID pairs instead of
    ''' walking up from every leaf.
    ''' </summary>
    Public Sub copyKostenschaetzung_MIT_INSERT_INTO_UND_CorrectParentIDsModified(parQuelle As cKoBKBNet, parZiel As cKoBKBNet, parNurStruktur As Boolean, parMitWerten As Boolean, parMitMassen As Boolean)
        Dim KoBKBNetDetailQuell As cKoBKBNetDetail ' das Original des zu kopierenden Astes
        Dim KoBKBNetDetailZiel As cKoBKBNetDetail
        Dim strSQL As String
        Dim strFeldliste As String

        If parZiel.MaxLevelOfTvDetailTree <= 1 Then

            KoBKBNetDetailQuell = DirectCast(parQuelle.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
            KoBKBNetDetailZiel = DirectCast(parZiel.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)

            KoBKBNetDetailZiel.Dimension = KoBKBNetDetailQuell.Dimension
            KoBKBNetDetailZiel.HierStufe = 0
            KoBKBNetDetailZiel.Menge = KoBKBNetDetailQuell.Menge
            KoBKBNetDetailZiel.EP = KoBKBNetDetailQuell.EP
            KoBKBNetDetailZiel.GPSchaetzErrechnet = KoBKBNetDetailQuell.GPSchaetzErrechnet
            KoBKBNetDetailZiel.GPSchaetz = KoBKBNetDetailQuell.GPSchaetz
            KoBKBNetDetailZiel.GPBudgetErrechnet = KoBKBNetDetailQuell.GPBudgetErrechnet
            KoBKBNetDetailZiel.GPBudget = KoBKBNetDetailQuell.GPBudget

            ' Infos hinzufügen
            KoBKBNetDetailZiel.Speichern()

            ' Kopieren in der Datenbank (keine ID-Probleme deshalb sehr schnell)
            strFeldliste = ""
            Dim myType As Type = KoBKBNetDetailQuell.GetType

            Dim PropInfoArr As System.Reflection.PropertyInfo() = myType.GetProperties
            For Each Prop As System.Reflection.PropertyInfo In PropInfoArr
                Dim AttributeInstanceList() As Object = Prop.GetCustomAttributes(GetType(IsDBFieldAttribute), True)
                For Each Attribute As IsDBFieldAttribute In AttributeInstanceList
                    If Attribute.IsPrimeryKey = False AndAlso Prop.Name.ToUpper <> "VID".ToUpper Then
                        If Prop.Name.ToUpper = "KoID".ToUpper Then
                            strFeldliste = strFeldliste & KoBKBNetDetailZiel.KoID.ToString & " AS KoID, "
                        Else
                            strFeldliste = strFeldliste & Prop.Name & ", "
                        End If
                    End If
                Next
            Next
            strFeldliste = strFeldliste.Substring(0, strFeldliste.Length - 2)

            strSQL = ""
            strSQL = "INSERT INTO BKBNetDetail IN '" & KoBKBNetDetailZiel.FullDatabaseName & "' "
            strSQL = strSQL & "SELECT " & strFeldliste & " FROM BKBNetDetail "
            strSQL = strSQL & "WHERE KoID = " & KoBKBNetDetailQuell.KoID.ToString & " AND ID <> " & KoBKBNetDetailQuell.ID.ToString & " "
            If parNurStruktur Then
                ' In structure-only mode only rows with these Kennung values are copied.
                strSQL = strSQL & "AND Kennung IN ('PRONR', 'LOSNR', 'BAUNR')"
            End If
            BPDBEngine.SetUpNonSELECT(KoBKBNetDetailQuell.FullDatabaseName, strSQL)

            ' Runs after the INSERT, while the copied rows still hold the source ParentIDs that
            ' the ID pairs are matched against.
            correctParentIDsModified(KoBKBNetDetailQuell, KoBKBNetDetailZiel)

            ' Kenngrößen holen
            copyKenngroessen(parQuelle, parZiel)

            parZiel.Laden() ' jetzt neu Laden ob dabei alles passt
            If Not parMitWerten Then
                parZiel.setBKBNetDetailNull(DirectCast(parZiel.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).ID) ' benötigt das aktuell geladene bkbNet
            End If
            If parNurStruktur Then
                parZiel.NewCalcAll("GPBudget")
                parZiel.NewCalcAll("GPSchaetz")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Korrigieren der ParentIDs (muss für jede Ebene ausgeführt werden)
    ''' </summary>
    ''' <param name="parDetailQuell">das Objekt vom Quell-KoBKBNetDetail</param>
    ''' <param name="parKoIDZiel">die KoID des zu bearbeitenden Ziels</param>
    ''' <param name="parFulldatabaseNameZiel">der FullDatabaseName vom Ziel</param>
    ''' <param name="parHashParentIDs">Hash, damit wir Zeit beim Suchen der korrekten Stelle sparen können</param>
    Private Sub correctParentIDs(parDetailQuell As cKoBKBNetDetail,
                                        parKoIDZiel As Long,
                                        parFulldatabaseNameZiel As String,
                                        parHashParentIDs As Hashtable)
        ' GetParent looks up the parent in the source tree. The source root has none, and the
        ' recursion stops there.
        Dim DetailQuellParent As cKoBKBNetDetail = parDetailQuell.KoBKBNetParent.GetParent(parDetailQuell)
        If Not DetailQuellParent Is Nothing Then
            Dim Sql As String = ""
            Dim newParentID As Long
            Dim blnHashVorhanden As Boolean = False ' wird für die Steuerung der Rekursion benötigt

            ' A cached parent means its upward chain has already been rewritten, so the recursion
            ' at the end is skipped for it.
            If parHashParentIDs.ContainsKey(DetailQuellParent.ID) Then
                newParentID = CLng(parHashParentIDs.Item(DetailQuellParent.ID))
                blnHashVorhanden = True
            Else
                ' The target copy of the source parent is found by matching the parent's own
                ' ParentID, Kennung and Nr. That copy's ParentID has not been rewritten yet, since
                ' the rewrite happens one recursion level later.
                Sql = "SELECT ID FROM BKBNetDetail WHERE "
                Sql = Sql & "KoID = " & parKoIDZiel.ToString & " AND "
                Sql = Sql & "ParentID = " & DetailQuellParent.ParentID.ToString & " AND "
                Sql = Sql & "Kennung = " & "'" & If(DetailQuellParent.Kennung, "").Replace("'", "''") & "' AND "
                Sql = Sql & "Nr = " & "'" & If(DetailQuellParent.Nr, "").Replace("'", "''") & "'"

                Dim AdoErg As List(Of Hashtable) = BPDBEngine.SetUpSELECT(parFulldatabaseNameZiel, Sql)
                If AdoErg.Count > 0 Then
                    newParentID = CLng(AdoErg(0).Item("ID"))
                    If blnHashVorhanden = False Then parHashParentIDs.Add(DetailQuellParent.ID, newParentID)
                Else
                    ' Without a match the chain above this row stays uncorrected. Other leaves
                    ' still get processed by the caller.
                    MsgBox("Es ist ein Fehler beim Kopieren einer Kostenschaetzung aufgetreten", MsgBoxStyle.Critical, "cKoProjekt.correctParentIDs")
                    Exit Sub
                End If
            End If

            ' Repoints the target rows that share parDetailQuell's Kennung and Nr and still point
            ' at the source parent's ID.
            Sql = "UPDATE BKBNetDetail SET ParentID = " & newParentID.ToString() & " WHERE "
            Sql = Sql & "KoID = " & parKoIDZiel.ToString & " AND "
            Sql = Sql & "ParentID = " & DetailQuellParent.ID.ToString & " AND "
            Sql = Sql & "Kennung = " & "'" & If(parDetailQuell.Kennung, "").Replace("'", "''") & "' AND "
            Sql = Sql & "Nr = " & "'" & If(parDetailQuell.Nr, "").Replace("'", "''") & "'"
            BPDBEngine.SetUpNonSELECT(parFulldatabaseNameZiel, Sql)

            ' Continues one level up, so the parent's own copy is repointed next, until the root
            ' is reached.
            If blnHashVorhanden = False Then correctParentIDs(DetailQuellParent, parKoIDZiel, parFulldatabaseNameZiel, parHashParentIDs)
        End If
    End Sub

    ''' <summary>
    ''' Korrigieren der ParentIDs DURCHLAUF-NEU
    ''' </summary>
    ''' <param name="parDetailRootQuell">das Wurzel-Objekt vom Quell-KoBKBNetDetail</param>
    ''' <param name="parDetailRootZiel">das Wurzel-Objekt vom Ziel-KoBKBNetDetail</param>
    Private Sub correctParentIDsModified(parDetailRootQuell As cKoBKBNetDetail,
                                        parDetailRootZiel As cKoBKBNetDetail)


        ' Each pair turns into one UPDATE that moves every target row that pointed at IDQUELL
        ' before the first UPDATE over to IDZIEL. All pairs and row lists are built before the
        ' first UPDATE, so a rewrite cannot alter the matching.
        Dim CorrespondingHash As List(Of Hashtable) = getCorrespondingIDHash(parDetailRootQuell, parDetailRootZiel)
        ' Problem bei alten Projekten evtl. ParentID = 0 (KoWohnfl... Ebene) oder ParentID irgendwo "-1"

        Dim Sql As String = ""
        ' One comma-separated list of target row IDs per ID pair, in the same order as
        ' CorrespondingHash.
        Dim IDListen As New List(Of String)
        For Each htCorr As Hashtable In CorrespondingHash
            Sql = "SELECT ID FROM BKBNetDetail WHERE "
            Sql = Sql & "KoID = " & parDetailRootZiel.KoID.ToString & " AND "
            Sql = Sql & "ParentID = " & htCorr("IDQUELL").ToString()
            Dim strIDs As String = ""
            For Each htRow As Hashtable In BPDBEngine.SetUpSELECT(parDetailRootZiel.FullDatabaseName, Sql)
                strIDs = strIDs & CLng(htRow("ID")).ToString & ","
            Next
            ' Example: rows 41, 42 and 57 give "41,42,57". A pair whose source row has no children
            ' gives "".
            IDListen.Add(strIDs.TrimEnd(","c))
        Next
        For i As Integer = 0 To CorrespondingHash.Count - 1
            ' Lets the UI process messages between UPDATEs, which matters for large trees.
            System.Windows.Forms.Application.DoEvents()
            ' Pairs without child rows are skipped, since an empty IN () list would not be valid
            ' SQL.
            If IDListen(i) <> "" Then
                Sql = "UPDATE BKBNetDetail SET ParentID = " & CorrespondingHash(i)("IDZIEL").ToString & " WHERE "
                Sql = Sql & "KoID = " & parDetailRootZiel.KoID.ToString & " AND "
                Sql = Sql & "ID IN (" & IDListen(i) & ")"

                BPDBEngine.SetUpNonSELECT(parDetailRootZiel.FullDatabaseName, Sql)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Pairs each source detail row ID with the ID of its target copy. Pairs whose source row is a
    ''' leaf are then dropped, since leaves have no children to repoint.
    ''' </summary>
    Private Function getCorrespondingIDHash(parDetailRootQuell As cKoBKBNetDetail, parDetailRootZiel As cKoBKBNetDetail) As List(Of Hashtable)
        Dim Sql As String = ""
        Dim hshQuellLeafs As Hashtable
        Dim htCorrespondingIDs As List(Of Hashtable)

        ' When both estimates are in one file, a single self-join pairs rows that have the same
        ' ParentID, Kennung and Nr. Duplicates there can produce more than one pair per row.
        If parDetailRootQuell.FullDatabaseName = parDetailRootZiel.FullDatabaseName Then
            ' wenn Quelle und Ziel in gleicher Zielbasis
            Sql = "SELECT BKBDet1.ID AS IDQUELL, BKBDet2.ID AS IDZIEL FROM "
            Sql = Sql & "BKBNetDetail AS BKBDet1, BKBNetDetail AS BKBDet2 WHERE "
            Sql = Sql & "BKBDet1.KoID = " & parDetailRootQuell.KoID.ToString & " AND "
            Sql = Sql & "BKBDet2.KoID = " & parDetailRootZiel.KoID.ToString & " AND "
            Sql = Sql & "BKBDet1.ParentID = BKBDet2.ParentID AND "
            Sql = Sql & "BKBDet1.Kennung = BKBDet2.Kennung AND "
            Sql = Sql & "BKBDet1.Nr = BKBDet2.Nr"

            htCorrespondingIDs = BPDBEngine.SetUpSELECT(parDetailRootQuell.FullDatabaseName, Sql)
        Else
            ' The two estimates are in different files, so both row sets are read separately and
            ' matched in memory.
            Sql = "SELECT ID, ParentID, Kennung, Nr FROM "
            Sql = Sql & "BKBNetDetail WHERE "
            Sql = Sql & "KoID = ?"

            Dim sqlZiel, sqlQuell As String
            sqlZiel = Sql.Replace("?", parDetailRootZiel.KoID.ToString)
            Dim htCorrZiel As List(Of Hashtable) = BPDBEngine.SetUpSELECT(parDetailRootZiel.FullDatabaseName, sqlZiel)
            sqlQuell = Sql.Replace("?", parDetailRootQuell.KoID.ToString)
            Dim htCorrQuell As List(Of Hashtable) = BPDBEngine.SetUpSELECT(parDetailRootQuell.FullDatabaseName, sqlQuell)

            htCorrespondingIDs = New List(Of Hashtable)

            ' Each target row is compared with every source row, so the cost grows with the
            ' product of the two row counts. Exit For keeps only the first matching source row.
            For Each htZiel As Hashtable In htCorrZiel
                For Each htQuell As Hashtable In htCorrQuell
                    ' Rows with ParentID 0 on both sides are paired without comparing Kennung and
                    ' Nr.
                    If CLng(htZiel("ParentID".ToUpper)) = CLng(htQuell("ParentID".ToUpper)) And
                   CLng(htZiel("ParentID".ToUpper)) = 0 Then
                        Dim NewHash As New Hashtable
                        NewHash.Add("IDQUELL", CLng(htQuell("ID")))
                        NewHash.Add("IDZIEL", CLng(htZiel("ID")))
                        htCorrespondingIDs.Add(NewHash)
                        Exit For
                    ElseIf CLng(htZiel("ParentID".ToUpper)) = CLng(htQuell("ParentID".ToUpper)) And
                   CStr(htZiel("Kennung".ToUpper)) = CStr(htQuell("Kennung".ToUpper)) And
                   CStr(htZiel("Nr".ToUpper)) = CStr(htQuell("Nr".ToUpper)) Then
                        Dim NewHash As New Hashtable
                        NewHash.Add("IDQUELL", CLng(htQuell("ID")))
                        NewHash.Add("IDZIEL", CLng(htZiel("ID")))
                        htCorrespondingIDs.Add(NewHash)
                        Exit For
                    End If
                Next
            Next
            ' dieser Teil (siehe oben) funktioniert sehr schnell und korrekt
        End If

        ' Trotzdem sollen die Quelldatensätze raus, welche keine Behandlung erfahren

        hshQuellLeafs = New Hashtable
        With parDetailRootQuell.KoBKBNetParent
            .getAllLeafsBKBNetDetailRekursiv(.TvDetailTree.Nodes(0), hshQuellLeafs)
        End With
        ' Removes the pair of every source leaf. Exit For leaves the inner loop right after
        ' Remove, so the list is never changed while it is being enumerated.
        For Each LeafKoQuell As cKoBKBNetDetail In hshQuellLeafs.Values
            For Each htCorr As Hashtable In htCorrespondingIDs
                If CLng(htCorr("IDQUELL")) = LeafKoQuell.ID Then
                    htCorrespondingIDs.Remove(htCorr)
                    Exit For
                End If
            Next
        Next

        Return htCorrespondingIDs
    End Function


    ''' <summary>
    ''' Copies every Kenngroessen entry of the source's collection as a new row for parZiel.ID. The
    ''' source collection must already be loaded, and the rows always go into this project's BP3KS
    ''' file.
    ''' </summary>
    Public Sub copyKenngroessen(parQuelle As cKoBKBNet,
                                 parZiel As cKoBKBNet)

        Dim KoBKBNetKenngroessenZiel As cKoBKBNetKenngroessen

        For Each KoBKBNetKenngroessenQuell As cKoBKBNetKenngroessen In parQuelle.KoBKBNetKenngroessenCol
            KoBKBNetKenngroessenZiel = New cKoBKBNetKenngroessen
            ' The target file comes from this project's ProNr, not from parZiel.
            KoBKBNetKenngroessenZiel.FullDatabaseName = WinPfad("BKB", False) & ProNr & ".BP3KS"
            KoBKBNetKenngroessenZiel.KoID = parZiel.ID
            KoBKBNetKenngroessenZiel.KoKenngroessenKuerzel = KoBKBNetKenngroessenQuell.KoKenngroessenKuerzel
            KoBKBNetKenngroessenZiel.Dimension = KoBKBNetKenngroessenQuell.Dimension
            KoBKBNetKenngroessenZiel.Bezeichnung = KoBKBNetKenngroessenQuell.Bezeichnung
            KoBKBNetKenngroessenZiel.Menge = KoBKBNetKenngroessenQuell.Menge
            KoBKBNetKenngroessenZiel.SortIndex = KoBKBNetKenngroessenQuell.SortIndex
            KoBKBNetKenngroessenZiel.Aktualisierung = Date.Now

            ' Infos hinzufügen
            KoBKBNetKenngroessenZiel.Speichern()
        Next

    End Sub

    ''' <summary>
    ''' Builds the default estimate name from the short date and short time of the current culture,
    ''' followed by the translated word "Schätzung".
    ''' </summary>
    Public Function GetStandardBezForBKBNet(parDate As Date) As String
        Dim logDate As Date

        ' This literal is the default Date value, so an unset date is replaced by the current
        ' time.
        If parDate = #12:00:00 AM# Then
            logDate = Now()
        Else
            logDate = parDate
        End If

        GetStandardBezForBKBNet = logDate.ToShortDateString & " / " & logDate.ToShortTimeString & " " & Trt("Schätzung")
    End Function
End Class
