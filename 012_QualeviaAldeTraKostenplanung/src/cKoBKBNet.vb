' Loads a project's cost estimate from its estimate file, keeps it as a tree of detail rows, and
' derives totals, sums per cost group and edit rights from it. Laden must run first, after
' KoProjektParent is set: it builds DBNameOfDetail, makes sure the PRONR root row exists, fills
' the detail hashtable under keys "D"+ID, and builds TvDetailTree and its node cache from the
' ParentID links. The totals are read from the first root node of that tree.
' Aktualisiere_SummenNachDIN adds up the DINNR rows below a chosen node per cost group of a
' separately loaded cost group head, and returns a new tree copied from the head's tree. The
' parameter and dimension collections are refilled at the end of Laden.
Imports Qualevia.Allgemein.DB
Imports BPNET_MDI
Imports Qualevia.AldeTra.BPStrukturIdReturn
Imports BPControlsNet
Imports Qualevia.AldeTra.BPSAPImport


Partial Public Class cKoBKBNet

    Inherits cBaseBKBNet

    ''' <summary>
    ''' Laden does nothing beyond the base load while this is Nothing; ProNr and IsReadOnly read it
    ''' without a check.
    ''' </summary>
    Public KoProjektParent As cKoProjekt
    ''' <summary>
    ''' Only Laden fills this, and only with rows whose ID is above 0; the same "D"+ID keys name the
    ''' tree nodes and index TvDetailTreeNodeCache.
    ''' </summary>
    Public KoBKBNetDetailCol As New Hashtable    'ist DIE Auflistung aller cKoBKBNetDetail - Objekte des Projekts
    Public KoBKBNetDetailAktuell As cKoBKBNetDetail    'ist zu einem Zeitpunkt das aktuelle KoBKBNetDetailobjekt
    ''' <summary>
    ''' Laden builds this from the configured "BKB" folder plus ProNr &amp; ".BP3KS";
    ''' Fill_Kenngroessen and SchaetzungsparameterAbgleichen read from it, so they need Laden to
    ''' have run.
    ''' </summary>
    Public DBNameOfDetail As String

    ''' <summary>
    ''' Each node is named "D"+ID, shows the detail's Nr, carries the detail in Tag and its Kennung
    ''' in StateImageKey; the cache maps the same key to the node for direct lookup without a tree
    ''' search.
    ''' </summary>
    Public TvDetailTree As New TreeView
    Public TvDetailTreeNodeCache As New Hashtable

    ''' <summary>
    ''' Created and loaded on the first Aktualisiere_SummenNachDIN call, then reused; the detail
    ''' below it is the one last passed to that call.
    ''' </summary>
    Public SummenNachDIN As cKoKostenGrpHead
    Public SummenNachDINKoBKBNetDetail As cKoBKBNetDetail

    Public KoBKBNetKenngroessenCol As New Collection
    Public KoDimensionenCol As New Collection

    Public bNoNewCalc As Boolean = False
    ''' <summary>
    ''' Caches the KPL_EDIT right for IsReadOnly: 0 means not yet asked, 1 means granted, 2 means
    ''' denied.
    ''' </summary>
    Public nKPL_EDIT_yes1_no2 As Integer = 0

    ''' <summary>
    ''' With PosNeuFlag set, cost groups inserted from a catalogue keep the catalogue's VAT rate;
    ''' otherwise they get PosNeuMwSt, the rate of the estimate, as every other new entry does.
    ''' </summary>
    Public PosNeuFlag As Boolean = False

    ''' <summary>
    ''' The same rate that Laden gives to a newly created PRONR row.
    ''' </summary>
    Public ReadOnly Property PosNeuMwSt() As Double
        Get
            Return MWStLosBauFre
        End Get
    End Property

    ''' <summary>
    ''' The rights type and the project number under which rights on the estimate file
    ''' &lt;ProNr&gt;.BP3KS are kept, as IsReadOnly checks them.
    ''' </summary>
    Public ReadOnly Property ObjType_DB() As String
        Get
            Return "KS"
        End Get
    End Property

    Public ReadOnly Property ProNr() As String
        Get
            Return KoProjektParent.ProNr
        End Get
    End Property

    ''' <summary>
    ''' The empty colour makes bHasFarbmerkerOf accept any non-empty colour marker.
    ''' </summary>
    Public ReadOnly Property HasAnyFarbmerker() As Boolean
        Get
            Return Me.bHasFarbmerkerOf("")
        End Get
    End Property

    ''' <summary>
    ''' Stops at the first match. With an empty parFarbe any non-empty FarbeRGB counts, otherwise
    ''' only an exact string match does; details with a Nothing colour are skipped, and an empty
    ''' collection gives False.
    ''' </summary>
    Public Function bHasFarbmerkerOf(ByVal parFarbe As String) As Boolean
        Dim loc_Return As Boolean = False

        For Each actDetail As cKoBKBNetDetail In KoBKBNetDetailCol.Values
            If actDetail.FarbeRGB IsNot Nothing Then
                If parFarbe = "" Then
                    If actDetail.FarbeRGB.Length > 0 Then
                        loc_Return = True : Exit For
                    End If
                Else
                    If actDetail.FarbeRGB = parFarbe Then
                        loc_Return = True : Exit For
                    End If
                End If
            End If
        Next

        Return loc_Return
    End Function

    Public ReadOnly Property IsSchaetzungNachELEMENTE() As Boolean
        Get
            Dim Berechtigung As Boolean = False

            If Me.NachLBoderDIN = cKoKostenGrpHead.NachElemente Then
                Berechtigung = True
            End If

            Return Berechtigung
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when the user management licence is active, the project number is not
    ''' empty, and the user either lacks write rights on the estimate file or lacks KPL_EDIT; in
    ''' every other case it returns False.
    ''' </summary>
    Public ReadOnly Property IsReadOnly() As Boolean
        Get
            Dim Berechtigung As Boolean = False

            If bHatUserVerwLizenz() Then
                With KoProjektParent
                    If .ProNr <> "" Then
                        If Not UserHatSchreibBerechtigungFromDic("KS", .ProNr & ".BP3KS", Nothing) Then
                            Berechtigung = True
                        Else
                            ' Only the 0 state triggers a rights query, so KPL_EDIT is asked once
                            ' per object and later calls reuse the cached answer.
                            Select Case Me.nKPL_EDIT_yes1_no2
                                Case 0
                                    If UserHatRechtNET(lLoggedInUserId, "KPL_EDIT", False, "") Then
                                        Me.nKPL_EDIT_yes1_no2 = 1
                                    Else
                                        Me.nKPL_EDIT_yes1_no2 = 2
                                    End If

                            End Select
                            If Me.nKPL_EDIT_yes1_no2 = 2 Then
                                Berechtigung = True
                            Else
                                Berechtigung = False
                            End If
                        End If
                    End If
                End With
            End If

            Return Berechtigung
        End Get
    End Property

    ''' <summary>
    ''' Reads the first root node after sorting; an empty tree gives 0.
    ''' </summary>
    Public ReadOnly Property GPProjSchaetz() As Decimal
        Get
            Dim loc_Return As Decimal
            If Me.TvDetailTree.Nodes.Count > 0 Then
                loc_Return = CType(Me.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPSchaetz
            Else
                loc_Return = 0D
            End If
            Return loc_Return
        End Get
    End Property

    Public ReadOnly Property GPProjBudget() As Decimal
        Get
            Dim loc_Return As Decimal
            If Me.TvDetailTree.Nodes.Count > 0 Then
                loc_Return = CType(Me.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPBudget
            Else
                loc_Return = 0D
            End If
            Return loc_Return
        End Get
    End Property

    ''' <summary>
    ''' Estimate as a percentage of budget: budget 200000 and estimate 150000 give 150000 / 2000 =
    ''' 75. A budget of 0 returns 0 rather than dividing.
    ''' </summary>
    Public ReadOnly Property PRZProj() As Double
        Get
            Dim loc_Return As Double
            Dim loc_sKostenPlanProzWert As Double = GPProjBudget / 100
            If loc_sKostenPlanProzWert <> 0 Then
                loc_Return = (GPProjSchaetz / loc_sKostenPlanProzWert)
            Else
                loc_Return = 0
            End If
            Return loc_Return
        End Get
    End Property

    Public ReadOnly Property MaxLevelOfTvDetailTree() As Integer
        Get
            Return getMaxLevelOfTvDetailTree()
        End Get
    End Property

    ''' <summary>
    ''' The Has properties test for rows by Kennung: PRONR project, LOSNR lot, BAUNR component,
    ''' DINNR cost group, FRENR free entry, ELENR element.
    ''' </summary>
    Public ReadOnly Property HasProjekt() As Boolean
        Get
            Return Me.bHasDetailOfKennung("PRONR")
        End Get
    End Property

    Public ReadOnly Property HasLos() As Boolean
        Get
            Return Me.bHasDetailOfKennung("LOSNR")
        End Get
    End Property

    Public ReadOnly Property HasBauteil() As Boolean
        Get
            Return Me.bHasDetailOfKennung("BAUNR")
        End Get
    End Property


    ''' <summary>
    ''' This overload looks for components only below the given parent detail.
    ''' </summary>
    Public ReadOnly Property HasBauteil(ByVal parBKBNetDetailParent As cKoBKBNetDetail) As Boolean
        Get
            Return Me.bParentHasDetailOfKennung(parBKBNetDetailParent, "BAUNR")
        End Get
    End Property

    Public ReadOnly Property HasKostengruppen() As Boolean
        Get
            Return Me.bHasDetailOfKennung("DINNR")
        End Get
    End Property

    Public ReadOnly Property HasFreieEingabe() As Boolean
        Get
            Return Me.bHasDetailOfKennung("FRENR")
        End Get
    End Property

    Public ReadOnly Property HasElemente() As Boolean
        Get
            Return Me.bHasDetailOfKennung("ELENR")
        End Get
    End Property

    ''' <summary>
    ''' Order matters: file name, schema upgrades in DB mode 1, PRONR root row, detail collection,
    ''' tree, sort, then parameters and dimensions.
    ''' </summary>
    Public Overrides Sub Laden()

        MyBase.Laden()

        If KoProjektParent Is Nothing Then
            Exit Sub
        End If

        ' Every project has its own estimate file, named by its project number.
        DBNameOfDetail = ModBpIniNET.WinPfad("BKB", False) & KoProjektParent.ProNr & ".BP3KS"

        Dim loc_DBName As String = DBNameOfDetail
        Dim loc_Where As String = "KoID = " & ID
        Dim loc_OrderBy As String = "ParentID, Nr"

        ' In DB mode 1 a throwaway detail with ID -1 is loaded against the file; this touches the
        ' file and reports a load error. Error 800 aborts the whole load, and any other error runs
        ' the data upgrades below once.
        If BPDBEngine.GETDBMode() = 1 Then
            'Existenz Muster prüfen und somit SetUpDB()
            Dim loc_DetailObj As New cKoBKBNetDetail
            loc_DetailObj.ID = -1 'damit im DBFieldExist ein Schnellzugriff funktioniert
            DirectCast(loc_DetailObj, cBaseBKBNetDetail).FullDatabaseName = loc_DBName
            loc_DetailObj.Laden_NoMsg()
            If loc_DetailObj.LastBaseClass_LadenError = 800 Then
                Throw New Exception("LastBaseClass_LadenError800 bei DB: " & loc_DBName)
            ElseIf loc_DetailObj.LastBaseClass_LadenError > 0 Then
                'BP-10275 für vorhandene Kunden LfdNr auf 0 setzen
                Dim loc_Update1_SQL_String As String = "UPDATE BKBNetDetail SET LfdNr = 0 WHERE LfdNr IS NULL AND Kennung <> 'PRONR'"
                ' Rows with no LfdNr get 0, except the PRONR row, which is forced to 1 to match
                ' the value Laden itself sets.
                BPDBEngine.SetUpNonSELECT(loc_DBName, loc_Update1_SQL_String)
                loc_Update1_SQL_String = "UPDATE BKBNetDetail SET LfdNr = 1 WHERE (LfdNr <> 1 OR LfdNr Is NULL) AND Kennung = 'PRONR'"
                BPDBEngine.SetUpNonSELECT(loc_DBName, loc_Update1_SQL_String)

                ' Where the factor is 1, the surcharge price equals the unit price.
                loc_Update1_SQL_String = "UPDATE BKBNetDetail SET EPZuschlag = EP WHERE (EPFaktor = 1) "
                BPDBEngine.SetUpNonSELECT(loc_DBName, loc_Update1_SQL_String)

                If IsDesignNET() Then
                    Stop
                End If
                loc_DetailObj.LastBaseClass_LadenError = 0
            End If

            ' Runs on every load in this mode, so all BAUNR rows always end with LfdNr 0.
            Dim loc_Update_SQL_String As String = "UPDATE BKBNetDetail SET LfdNr = 0 WHERE Kennung = 'BAUNR' AND LfdNr <> 0 "
            BPDBEngine.SetUpNonSELECT(loc_DBName, loc_Update_SQL_String)
            loc_DetailObj = Nothing

            Dim loc_root As New cKoBKBNet
            loc_root.ID = -1
            loc_root.Laden_NoMsg()

            ' The CadInfo column is added at most once per project: the marker is first set to the
            ' upper-case project number so this test fails on later loads; if the column check or
            ' creation throws, it is cleared to "".
            If KoProjektParent.Pro4KonvertierungDB <> KoProjektParent.ProNr.ToUpper() And InStr(KoProjektParent.Pro4KonvertierungDB, "DO_KONV_MAS") > 0 Then
                KoProjektParent.Pro4KonvertierungDB = KoProjektParent.ProNr.ToUpper()
                Try
                    If Not BPDBEngine.FieldExist(loc_DBName, "TabMassen", "CadInfo") Then
                        Dim loc_FieldProp = New DBFieldProp()
                        loc_FieldProp.Name = "CadInfo"
                        loc_FieldProp.Type = GetType(String)
                        BPDBEngine.CreateField(loc_DBName, "TabMassen", loc_FieldProp)
                    End If
                Catch ex As Exception
                    KoProjektParent.Pro4KonvertierungDB = ""
                End Try
            End If
        End If

        ' Sets up the project's root row (ParentID 0, HierStufe 0, LfdNr 1). It is saved when
        ' Exist reports 0, otherwise the stored row is loaded.
        Dim loc_Pro As New cKoBKBNetDetail
        DirectCast(loc_Pro, cBaseBKBNetDetail).FullDatabaseName = loc_DBName
        loc_Pro.Kennung = "PRONR"
        loc_Pro.KoID = ID
        loc_Pro.Nr = KoProjektParent.ProNr
        loc_Pro.Bezeichnung = KoProjektParent.ProBez
        loc_Pro.ParentID = 0
        loc_Pro.MWSt = MWStLosBauFre
        loc_Pro.LfdNr = 1
        loc_Pro.HierStufe = 0
        If loc_Pro.Exist() = 0 Then
            loc_Pro.Speichern()
        Else
            loc_Pro.Laden()
        End If
        ' If loading the root row failed in DB mode 1 and the stored Status value is an Integer,
        ' that column is dropped and the row is loaded again.
        If loc_Pro.LastBaseClass_LadenError > 0 AndAlso BPDBEngine.GETDBMode() = 1 Then
            'Veraltete Spalte Status entfernen und neu laden:
            Dim loc_SQL = "SELECT Status FROM BKBNetDetail WHERE ID = " & loc_Pro.ID
            Dim TestHash = BPDBEngine.SetUpSELECT(DirectCast(loc_Pro, cBaseBKBNetDetail).FullDatabaseName, loc_SQL)
            If TestHash IsNot Nothing AndAlso TestHash.Count > 0 AndAlso TestHash(0)("STATUS".ToUpper()).GetType().Equals(GetType(Integer)) Then
                Dim loc_SQL_1 = "ALTER TABLE BKBNetDetail DROP COLUMN Status"
                BPDBEngine.SetUpNonSELECT(DirectCast(loc_Pro, cBaseBKBNetDetail).FullDatabaseName, loc_SQL_1)
                loc_Pro.Laden()
            End If
        End If


        ' Cleared before refilling, so calling Laden again never leaves duplicate keys. The ORDER
        ' BY is lost in the Hashtable; the order of siblings comes from the NodeSorter later.
        Me.KoBKBNetDetailCol.Clear()
        Dim loc_List As List(Of SingleDBObj) = BPDBEngine.GetObjectResultList(loc_DBName, GetType(cKoBKBNetDetail), loc_Where, loc_OrderBy, Nothing, Nothing)
        For Each actBKBDetail As cKoBKBNetDetail In loc_List
            If actBKBDetail.ID > 0 Then
                ' Each detail gets a back reference to this object, which
                ' fuegeAllgemeineRowFuerLOSundBAUTEILein later uses to look up lots and
                ' components.
                actBKBDetail.KoBKBNetParent = Me
                Me.KoBKBNetDetailCol.Add("D" & actBKBDetail.ID, actBKBDetail)
            End If
        Next

        'Jetzt vom 1.Tag.Level beginnend alle Kinder holen:

        fillTreeByColl()

        ' Sorts siblings, then makes the first root node the current detail; with no rows
        ' KoBKBNetDetailAktuell keeps its previous value.
        TvDetailTree.TreeViewNodeSorter = New NodeSorter()
        TvDetailTree.Sort()
        If TvDetailTree.Nodes.Count > 0 Then
            KoBKBNetDetailAktuell = CType(TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
        End If

        Fill_Kenngroessen()
        Fill_Dimensionen()

    End Sub

    ''' <summary>
    ''' Reports whether a sorter is set afterwards, so it returns True once the assignment succeeds;
    ''' SwitchTreeSort_Off likewise returns True once the sorter is gone.
    ''' </summary>
    Public Function SwitchTreeSort_On() As Boolean
        TvDetailTree.TreeViewNodeSorter = New NodeSorter()
        TvDetailTree.Sort()
        If TvDetailTree.TreeViewNodeSorter IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SwitchTreeSort_Off() As Boolean
        TvDetailTree.TreeViewNodeSorter = Nothing
        If TvDetailTree.TreeViewNodeSorter Is Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads this estimate's parameters from the estimate file, ordered by abbreviation, keyed
    ''' "K"+ID; rows with ID 0 or below are skipped.
    ''' </summary>
    Public Sub Fill_Kenngroessen()

        KoBKBNetKenngroessenCol.Clear()

        Dim KoBKBKenngroessen As cKoBKBNetKenngroessen
        Dim loc_List As List(Of SingleDBObj) = BPDBEngine.GetObjectResultList(DBNameOfDetail, GetType(cKoBKBNetKenngroessen), "[KoID] = " & Me.ID, "[KoKenngroessenKuerzel]", Nothing, Nothing)
        For Each KoBKBKenngroessen In loc_List
            If KoBKBKenngroessen.ID > 0 Then
                Me.KoBKBNetKenngroessenCol.Add(KoBKBKenngroessen, "K" & KoBKBKenngroessen.ID)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Dimensions come from the dimension object's own database, not from the estimate file, and
    ''' only those with ShowInKo set; keyed "D"+ID.
    ''' </summary>
    Public Sub Fill_Dimensionen()

        KoDimensionenCol.Clear()

        Dim KoDimension As New cKoDimensionen
        Dim loc_List As List(Of SingleDBObj) = BPDBEngine.GetObjectResultList(DirectCast(KoDimension, cBaseDimensionen).FullDatabaseName, GetType(cKoDimensionen), "[ShowInKo] = True", "[Dimension]", Nothing, Nothing)
        For Each KoDimension In loc_List
            If KoDimension.ID > 0 Then
                Me.KoDimensionenCol.Add(KoDimension, "D" & KoDimension.ID)
            End If
        Next

    End Sub

    ''' <summary>
    ''' For every master parameter, creates an estimate row with quantity 0 for this KoID and
    ''' abbreviation when Exist reports 0; existing rows keep their values. The collection is then
    ''' reloaded so it shows the new rows.
    ''' </summary>
    Public Sub SchaetzungsparameterAbgleichen()
        Dim loc_List As List(Of SingleDBObj) = BPDBEngine.GetObjectResultList(DirectCast(New cKoKoKenngroessen(), cBaseKoKenngroessen).FullDatabaseName, GetType(cKoKoKenngroessen), "", "[Kuerzel]", Nothing, Nothing)
        For Each actKoKoKenngroessen As cKoKoKenngroessen In loc_List
            Dim locKoBKBKenngroessen As New cKoBKBNetKenngroessen
            DirectCast(locKoBKBKenngroessen, cBaseBKBNetKenngroessen).FullDatabaseName = Me.DBNameOfDetail
            locKoBKBKenngroessen.KoID = Me.ID
            locKoBKBKenngroessen.KoKenngroessenKuerzel = actKoKoKenngroessen.Kuerzel

            If locKoBKBKenngroessen.Exist() = 0 Then
                locKoBKBKenngroessen.Bezeichnung = actKoKoKenngroessen.Bezeichnung
                locKoBKBKenngroessen.Dimension = actKoKoKenngroessen.Dimension
                locKoBKBKenngroessen.Menge = 0
                locKoBKBKenngroessen.SortIndex = 0
                locKoBKBKenngroessen.Aktualisierung = Date.Now
                locKoBKBKenngroessen.LastUser = 0
                locKoBKBKenngroessen.Speichern()
            End If
        Next

        Fill_Kenngroessen()
    End Sub

    ''' <summary>
    ''' Computes budget and estimate sums per cost group below one project, lot or component detail,
    ''' then builds the display tree for them. The detail must be in the node cache, meaning it was
    ''' loaded by Laden.
    ''' </summary>
    Public Function Aktualisiere_SummenNachDIN(ByVal parKoBKBNetDetailPROorLOSorBAU As cKoBKBNetDetail) As TreeView
        Dim locLVTree As New TreeView


        If SummenNachDIN Is Nothing Then
            SummenNachDIN = New cKoKostenGrpHead
            SummenNachDIN.Name = NachLBoderDIN
            SummenNachDIN.Laden()
        End If
        SummenNachDIN.GPBudgetSum = 0
        SummenNachDIN.GPSchaetzSum = 0

        SummenNachDINKoBKBNetDetail = parKoBKBNetDetailPROorLOSorBAU

        Dim loc_thisTreeNode As TreeNode = CType(TvDetailTreeNodeCache("D" & parKoBKBNetDetailPROorLOSorBAU.ID), TreeNode)    'ist hoffentlich schnell
        Dim locColl As New Hashtable
        ' locColl receives all descendants of the node, at every depth.
        getAllChildsBKBNetDetailRekursiv(loc_thisTreeNode, locColl)

        'Algo:  Für alle DIN-Nummern von SummenNachDIN aufsteigend muss per foreach ... in ... Next vorbereitet werden
        For Each actKoKostenGrpDetail As cKoKostenGrpDetail In SummenNachDIN.KoKostenGrpDetailCol
            actKoKostenGrpDetail.GPBudgetSum = 0
            actKoKostenGrpDetail.GPSchaetzSum = 0

            For Each actHashEntry As DictionaryEntry In locColl
                Dim actDetail As cKoBKBNetDetail = CType(actHashEntry.Value, cKoBKBNetDetail)
                If actDetail.Kennung = "DINNR" AndAlso actDetail.Nr = actKoKostenGrpDetail.DINNummer Then
                    actKoKostenGrpDetail.GPBudgetSum += actDetail.GPBudget
                    actKoKostenGrpDetail.GPSchaetzSum += actDetail.GPSchaetz
                End If
            Next

        Next

        Dim loc_StartTest As Decimal = 0
        Dim loc_StartTest_2 As Decimal = 0

        ' The head totals are the passed detail's own GP values, not the sum of the groups.
        loc_StartTest = (loc_StartTest + parKoBKBNetDetailPROorLOSorBAU.GPBudget)
        loc_StartTest_2 = (loc_StartTest_2 + parKoBKBNetDetailPROorLOSorBAU.GPSchaetz)

        SummenNachDIN.GPBudgetSum = loc_StartTest
        SummenNachDIN.GPSchaetzSum = loc_StartTest_2

        Return fuegeAllgemeineRowFuerLOSundBAUTEILein(parKoBKBNetDetailPROorLOSorBAU, SummenNachDIN.TvDetailTree)
    End Function

    ''' <summary>
    ''' Builds a new tree. Its root copies the DIN tree's root, sharing the Tag object. Below it
    ''' come an "Alle Lose" node if lots exist, then an "Alle Bauteile" node if components exist,
    ''' each under the node added before it, and finally copies of the cost group nodes under the
    ''' last added node.
    ''' </summary>
    Private Function fuegeAllgemeineRowFuerLOSundBAUTEILein(ByVal parKoBKBNetDetailPROorLOSorBAU As cKoBKBNetDetail, ByVal parTreeViewDINSummen As TreeView) As TreeView
        Dim locLVTree As New TreeView
        Dim locTreeNode As TreeNode = locLVTree.Nodes.Add(parTreeViewDINSummen.Nodes(0).Name, parTreeViewDINSummen.Nodes(0).Text)
        locTreeNode.Tag = parTreeViewDINSummen.Nodes(0).Tag

        Dim locChildren As Hashtable = parKoBKBNetDetailPROorLOSorBAU.KoBKBNetParent.getBKBDetailColOfKennung("LOSNR", parKoBKBNetDetailPROorLOSorBAU)
        Dim locBauteile As New Hashtable

        ' Without lots, the components are taken directly from the passed detail; otherwise the
        ' components of every lot are merged, and Hashtable.Add throws if two lots return the same
        ' key.
        If locChildren.Count = 0 Then
            locBauteile = parKoBKBNetDetailPROorLOSorBAU.KoBKBNetParent.getBKBDetailColOfKennung("BAUNR", parKoBKBNetDetailPROorLOSorBAU)
        Else
            For Each actKoBKBNetDetailEntry As DictionaryEntry In locChildren
                Dim actKoBKBNetDetail As cKoBKBNetDetail = CType(actKoBKBNetDetailEntry.Value, cKoBKBNetDetail)

                Dim actBauteile As Hashtable = actKoBKBNetDetail.KoBKBNetParent.getBKBDetailColOfKennung("BAUNR", actKoBKBNetDetail)
                For Each actBauteilEntry As DictionaryEntry In actBauteile
                    locBauteile.Add(actBauteilEntry.Key, actBauteilEntry.Value)
                Next
            Next
        End If

        ' A synthetic SUMME row that adds up the budget and estimate of all lots.
        If locChildren.Count > 0 Then
            Dim locKoKostenGrpDetail As New cKoKostenGrpDetail
            locKoKostenGrpDetail.DINNummer = "SUMME"
            locKoKostenGrpDetail.Bezeichnung = "Lose"
            locKoKostenGrpDetail.GPBudgetSum = 0
            locKoKostenGrpDetail.GPSchaetzSum = 0

            For Each actHashEntry As DictionaryEntry In locChildren
                Dim actDetail As cKoBKBNetDetail = CType(actHashEntry.Value, cKoBKBNetDetail)
                If actDetail.Kennung = "LOSNR" Then
                    locKoKostenGrpDetail.GPBudgetSum += actDetail.GPBudget
                    locKoKostenGrpDetail.GPSchaetzSum += actDetail.GPSchaetz
                End If
            Next

            locTreeNode = locTreeNode.Nodes.Add("LOS", "Alle Lose")
            locTreeNode.Tag = locKoKostenGrpDetail
        End If

        ' A synthetic SUMME row that adds up all components collected above.
        If locBauteile.Count > 0 Then
            Dim locKoKostenGrpDetail As New cKoKostenGrpDetail
            locKoKostenGrpDetail.DINNummer = "SUMME"
            locKoKostenGrpDetail.Bezeichnung = "Bauteile"
            locKoKostenGrpDetail.GPBudgetSum = 0
            locKoKostenGrpDetail.GPSchaetzSum = 0

            For Each actHashEntry As DictionaryEntry In locBauteile
                Dim actDetail As cKoBKBNetDetail = CType(actHashEntry.Value, cKoBKBNetDetail)
                If actDetail.Kennung = "BAUNR" Then
                    locKoKostenGrpDetail.GPBudgetSum += actDetail.GPBudget
                    locKoKostenGrpDetail.GPSchaetzSum += actDetail.GPSchaetz
                End If
            Next

            locTreeNode = locTreeNode.Nodes.Add("BAUTEIL", "Alle Bauteile")
            locTreeNode.Tag = locKoKostenGrpDetail
        End If
        uebertrageDINNummernRekursiv(locTreeNode, parTreeViewDINSummen.Nodes(0).Nodes)

        Return locLVTree
    End Function

    ''' <summary>
    ''' Copies Name, Text and Tag depth-first, so the copies share their Tag objects with the source
    ''' tree.
    ''' </summary>
    Private Sub uebertrageDINNummernRekursiv(ByVal parParent As TreeNode, ByVal parChilds As TreeNodeCollection)
        If parChilds Is Nothing Then
            Exit Sub
        End If
        For Each actTreeNode As TreeNode In parChilds
            Dim loc_NewNode As TreeNode = parParent.Nodes.Add(actTreeNode.Name, actTreeNode.Text)
            loc_NewNode.Tag = actTreeNode.Tag

            uebertrageDINNummernRekursiv(loc_NewNode, actTreeNode.Nodes)
        Next
    End Sub

    Private Sub printTreeViewToDirektfenster(ByVal locNode As TreeNode)
        For Each subNode As TreeNode In locNode.Nodes
            printTreeViewToDirektfenster(subNode)
        Next

    End Sub

    ''' <summary>
    ''' Builds the tree by querying the child IDs of each parent, ordered by Nr. Every returned ID
    ''' must already be in KoBKBNetDetailCol, and the node cache must not already hold the key, or
    ''' Add throws.
    ''' </summary>
    Private Sub fillTreeRekursivBySQL(ByVal parParentNode As TreeNode, ByVal parParentID As Long)
        If KoProjektParent Is Nothing Then
            Exit Sub
        End If

        Dim loc_TreeNode As TreeNode

        Dim locDBName As String = DBNameOfDetail

        Dim loc_SelectSQL As String = "SELECT ID FROM BKBNetDetail "
        Dim loc_Where As String = "WHERE KoID = " & ID & " AND ParentID = " & parParentID & " "
        Dim loc_Order As String = "ORDER BY Nr"
        Dim loc_SQL As String = loc_SelectSQL & loc_Where & loc_Order

        Dim resSQL As List(Of Hashtable) = BPDBEngine.SetUpSELECT(locDBName, loc_SQL)

        For Each actHash As Hashtable In resSQL
            Dim actID As Long = CLng(actHash("ID".ToUpper()))
            If actID > 0 Then
                Dim actKey As String = "D" & actID
                Dim loc_KoBKBNetDetail As cKoBKBNetDetail = CType(KoBKBNetDetailCol(actKey), cKoBKBNetDetail)

                If parParentNode Is Nothing Then
                    loc_TreeNode = TvDetailTree.Nodes.Add(actKey, loc_KoBKBNetDetail.Nr)
                    TvDetailTreeNodeCache.Add(actKey, loc_TreeNode)
                Else
                    loc_TreeNode = parParentNode.Nodes.Add(actKey, loc_KoBKBNetDetail.Nr)
                    TvDetailTreeNodeCache.Add(actKey, loc_TreeNode)
                End If

                loc_TreeNode.Tag = loc_KoBKBNetDetail
                loc_TreeNode.StateImageKey = loc_KoBKBNetDetail.Kennung

                fillTreeRekursivBySQL(loc_TreeNode, actID)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Both the tree and the cache are emptied first, since the cache's Add throws on a key that is
    ''' already there.
    ''' </summary>
    Private Sub fillTreeByColl()
        TvDetailTree.Nodes.Clear()
        TvDetailTreeNodeCache.Clear()
        fillTreeRekursivByColl(Nothing, 0)
    End Sub

    ''' <summary>
    ''' Finds the children of each parent by scanning the whole collection, so the work grows with
    ''' the square of the row count; DoEvents keeps the UI responsive meanwhile. Children come in
    ''' Hashtable order, which is why Laden sorts afterwards.
    ''' </summary>
    Private Sub fillTreeRekursivByColl(ByVal parParentNode As TreeNode, ByVal parParentID As Long)
        If KoBKBNetDetailCol.Count <= 0 Then
            Exit Sub
        End If

        Dim loc_TreeNode As TreeNode
        For Each actKeyValue As DictionaryEntry In getBKBDetailColOf(parParentID)
            Application.DoEvents()
            Dim actKoBKBNetDetail As cKoBKBNetDetail = CType(actKeyValue.Value, cKoBKBNetDetail)
            Dim actID As Long = actKoBKBNetDetail.ID
            If actID > 0 Then
                Dim actKey As String = CStr(actKeyValue.Key)
                Dim locNewTreeNode As New TreeNode()
                locNewTreeNode.Name = actKey
                locNewTreeNode.Text = actKoBKBNetDetail.Nr
                locNewTreeNode.Tag = actKoBKBNetDetail
                locNewTreeNode.StateImageKey = actKoBKBNetDetail.Kennung

                If parParentNode Is Nothing Then
                    TvDetailTree.Nodes.Add(locNewTreeNode)
                    TvDetailTreeNodeCache.Add(locNewTreeNode.Name, locNewTreeNode)
                    loc_TreeNode = locNewTreeNode
                Else
                    parParentNode.Nodes.Add(locNewTreeNode)
                    TvDetailTreeNodeCache.Add(locNewTreeNode.Name, locNewTreeNode)
                    loc_TreeNode = locNewTreeNode
                End If

                fillTreeRekursivByColl(loc_TreeNode, actID)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Returns the entries whose ParentID matches, under their original "D"+ID keys; an unknown
    ''' parent gives an empty table.
    ''' </summary>
    Private Function getBKBDetailColOf(ByVal parParentID As Long) As Hashtable
        Dim locReturn As New Hashtable

        For Each actEntry As DictionaryEntry In Me.KoBKBNetDetailCol
            If (CType(actEntry.Value, cKoBKBNetDetail).ParentID = parParentID) Then
                locReturn.Add(actEntry.Key, actEntry.Value)
            End If
        Next
        Return locReturn
    End Function


    ''' <summary>
    ''' Needs at least one root node. Only the children of the first root are walked, so the root
    ''' row itself is not passed to the recursive helper.
    ''' </summary>
    Public Function GetLV_As_Collection() As Collection
        Dim locReturnColl As New Collection

        'Für alle Kinder des 0-Nodes ( alles unter dem PRONODE des Projekts) rufe alle Daten ab

        Dim locTopNode As TreeNode = CType(TvDetailTree.Nodes(0), TreeNode)

        For Each currentTreeNode As TreeNode In locTopNode.Nodes
            getLV_As_Collection_Rekursiv(currentTreeNode, locReturnColl)
        Next

        Return locReturnColl
    End Function

End Class
