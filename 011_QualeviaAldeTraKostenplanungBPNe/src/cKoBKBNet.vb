Imports System.Windows.Forms
Imports BPCoreLib
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.DB
Imports Qualevia.AldeTra.Texte

''' <summary>
''' One cost net, with ID as KoID. Its details are held both in KoBKBNetDetailCol and in
''' TvDetailTree, and every change has to update both, either through the Add/Del helpers or by
''' rebuilding with fillTreeByColl. The tree root is the project detail (PRONR).
''' </summary>
Public Class cKoBKBNet
    Inherits cBaseBKBNet

    ''' <summary>
    ''' Owning project. Laden builds the detail data only while this is set. The project number
    ''' names the detail file and becomes the root's Nr, and the project's text becomes the root's
    ''' Bezeichnung. Loeschen and GetCountBKBNetDetail build the file name from it as well, and
    ''' MakeGesGeschaetztFix writes the root budget back into it.
    ''' </summary>
    Public KoProjektParent As cKoProjekt

    ''' <summary>
    ''' Key "D" &amp; ID, value cKoBKBNetDetail.
    ''' </summary>
    Public KoBKBNetDetailCol As New Hashtable
    ''' <summary>
    ''' Laden sets this to the root detail whenever the tree has a node, and Loeschen clears it. No
    ''' other method in this class changes it, so it does not follow later inserts, deletes or
    ''' moves.
    ''' </summary>
    Public KoBKBNetDetailAktuell As cKoBKBNetDetail
    ''' <summary>
    ''' Full name of the detail file for the project. It is assigned only in Laden, and only when
    ''' KoProjektParent is set. Every ins method, Fill_Kenngroessen and
    ''' SchaetzungsparameterAbgleichen read it. Laden therefore has to run with a project before any
    ''' of them is called.
    ''' </summary>
    Public DBNameOfDetail As String
    ''' <summary>
    ''' A TreeView is used only as a structure here. Node Name is the same "D" &amp; ID key, Tag the
    ''' detail, Text its number.
    ''' </summary>
    Public TvDetailTree As New TreeView


    ''' <summary>
    ''' The project totals are read from the first top-level node. After Laden that node is the
    ''' PRONR root, saved with ParentID 0, because fillTreeByColl starts its walk at ParentID 0. An
    ''' empty tree gives 0 instead of throwing on Nodes(0).
    ''' </summary>
    Public ReadOnly Property GPProjSchaetz As Decimal
        Get
            If TvDetailTree.Nodes.Count > 0 Then
                Return CType(TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPSchaetz
            Else
                Return 0
            End If
        End Get
    End Property
    ''' <summary>
    ''' Same rule as GPProjSchaetz, for the budget: the root's GPBudget, or 0 while the tree is
    ''' empty.
    ''' </summary>
    Public ReadOnly Property GPProjBudget As Decimal
        Get
            If TvDetailTree.Nodes.Count > 0 Then
                Return CType(TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail).GPBudget
            Else
                Return 0
            End If
        End Get
    End Property
    ''' <summary>
    ''' Estimate as a percentage of budget; 0 when the budget is 0. Example: 150000 of 200000 gives
    ''' 75.
    ''' </summary>
    Public ReadOnly Property PRZProj As Double
        Get
            ' The budget is divided by 100 first, so the zero test is made on the real divisor.
            ' Example: a budget of 50 gives a divisor of 0.5, which is nonzero, so an estimate of
            ' 25 gives 50.
            Dim locProject As Double = GPProjBudget / 100
            If locProject <> 0 Then
                Return GPProjSchaetz / locProject
            Else
                Return 0
            End If
        End Get
    End Property
    ''' <summary>
    ''' Computed on every read by walking the whole tree. getMaxLevelOfTvDetailTree explains how
    ''' levels are counted.
    ''' </summary>
    Public ReadOnly Property MaxLevelOfTvDetailTree As Integer
        Get
            Return getMaxLevelOfTvDetailTree()
        End Get
    End Property
    ''' <summary>
    ''' The five Has properties each scan the whole collection for one Kennung at any depth. They
    ''' say nothing about where such entries sit. For that, bHasChildrenOfKennung or the HierStufe
    ''' overload of bHasDetailOfKennung is used, as insFreierEintrag and insBauteil do.
    ''' </summary>
    Public ReadOnly Property HasProjekt As Boolean
        Get
            Return bHasDetailOfKennung("PRONR")
        End Get
    End Property
    Public ReadOnly Property HasLos As Boolean
        Get
            Return bHasDetailOfKennung("LOSNR")
        End Get
    End Property
    Public ReadOnly Property HasBauteil As Boolean
        Get
            Return bHasDetailOfKennung("BAUNR")
        End Get
    End Property
    Public ReadOnly Property HasKostengruppen As Boolean
        Get
            Return bHasDetailOfKennung("DINNR")
        End Get
    End Property
    Public ReadOnly Property HasFreieEingabe As Boolean
        Get
            Return bHasDetailOfKennung("FRENR")
        End Get
    End Property

    ''' <summary>
    ''' A VB Collection of this net's cKoBKBNetKenngroessen, keyed "K" &amp; ID and filled in
    ''' abbreviation order by Fill_Kenngroessen. WhatIsDimension and GetMengeOfBauParameter search
    ''' it, and Loeschen deletes each entry in it, so it must be filled before any of them runs.
    ''' </summary>
    Public KoBKBNetKenngroessenCol As New Collection
    ''' <summary>
    ''' Keyed "D" &amp; ID like the details, but it holds cKoDimensionen. Fill_Dimensionen reads
    ''' these from the default database of cKoDimensionen, not from the project file, so every net
    ''' gets the same entries.
    ''' </summary>
    Public KoDimensionenCol As New Collection

    ''' <summary>
    ''' While True, NewCalc does nothing. It is set only around overwriting cost groups during copy
    ''' and move.
    ''' </summary>
    Public bNoNewCalc As Boolean = False

    '#########################################################################################################################
    '                                     B e a r b e i t u n g   d e r   K l a s s e 
    '#########################################################################################################################
    Public Overloads Overrides Sub Laden()
        ' The net's own record is loaded first. Its ID is the KoID that every query and every new
        ' detail below uses.
        MyBase.Laden()
        ' Without a project nothing more happens. The collections and the tree then keep whatever
        ' they held before.
        If KoProjektParent Is Nothing = False Then
            ' All nets of one project share this file, and rows are told apart only by KoID. For
            ' that reason GetCountBKBNetDetail, which counts without KoID, decides about the file
            ' as a whole.
            DBNameOfDetail = ModBpIniNET.WinPfad("BKB") & KoProjektParent.ProNr & ".BP3KS"
            Dim locDBName As String = DBNameOfDetail
            Dim locCritical As String = "KoID = " & ID
            ' The sort order affects only the list returned from the database. The rows end up in
            ' a Hashtable, so sibling order in the tree comes from fillTreeByColl and the sorter
            ' set below, not from this ORDER BY.
            Dim locOrderBy As String = "ParentID, Nr"

            Dim objBKBNetDetail As New cKoBKBNetDetail
            objBKBNetDetail.ID = -1
            ' The probe reads the same file the details are loaded from, so the repair updates
            ' that follow run against that database.
            objBKBNetDetail.FullDatabaseName = locDBName
            objBKBNetDetail.Laden_NoMsg()
            ' A failed probe load with ID -1 is taken as a sign of NULLs in LfdNr. Non-root
            ' entries then get 0, and the PRONR root gets 1.
            If objBKBNetDetail.LastBaseClass_LadenError > 0 Then
                Dim mySQL As String = "UPDATE BKBNetDetail SET LfdNr = 0 WHERE LfdNr IS NULL AND Kennung <> 'PRONR'"
                BPDBEngine.SetUpNonSELECT(locDBName, mySQL)
                mySQL = "UPDATE BKBNetDetail SET LfdNr = 1 WHERE (LfdNr <> 1 OR LfdNr Is NULL) AND Kennung = 'PRONR'"
                BPDBEngine.SetUpNonSELECT(locDBName, mySQL)
                objBKBNetDetail.LastBaseClass_LadenError = 0
            End If
            ' Bauteile are always kept at LfdNr 0, on every load. insBauteil stores them the same
            ' way.
            Dim mySQLEmergencyMain As String = "UPDATE BKBNetDetail SET LfdNr = 0 WHERE Kennung = 'BAUNR' AND LfdNr <> 0 "
            BPDBEngine.SetUpNonSELECT(locDBName, mySQLEmergencyMain)
            objBKBNetDetail = Nothing

            Dim objBKBNet As New cKoBKBNet
            objBKBNet.ID = -1
            objBKBNet.Laden_NoMsg()

            ' Template for the root record. Exist decides whether a matching root is already
            ' stored. If one is, Laden replaces the template's values. If none is, the template is
            ' saved as it stands. ParentID 0 is what lets fillTreeByColl start the tree at this
            ' record.
            Dim myKoBKBNetDetailPRO As New cKoBKBNetDetail
            myKoBKBNetDetailPRO.FullDatabaseName = locDBName
            myKoBKBNetDetailPRO.Kennung = "PRONR"
            myKoBKBNetDetailPRO.KoID = ID
            myKoBKBNetDetailPRO.Nr = KoProjektParent.ProNr
            myKoBKBNetDetailPRO.Bezeichnung = KoProjektParent.ProBez
            myKoBKBNetDetailPRO.ParentID = 0
            myKoBKBNetDetailPRO.MWSt = MWStLosBauFre
            ' LfdNr 1 matches the value the repair update above forces on every PRONR row.
            myKoBKBNetDetailPRO.LfdNr = 1
            myKoBKBNetDetailPRO.HierStufe = 0
            ' Makes sure the PRONR root exists for this net. Without it the tree has no root and
            ' most members that read TvDetailTree.Nodes(0) throw.
            If myKoBKBNetDetailPRO.Exist = 0 Then
                myKoBKBNetDetailPRO.Speichern()
            Else
                myKoBKBNetDetailPRO.Laden()
            End If
            ' A failed load of the root leads into a second repair path. It is attempted only when
            ' the database engine reports mode 1, and only when the root row can be read by its
            ' ID.
            If myKoBKBNetDetailPRO.LastBaseClass_LadenError > 0 Then
                If BPDBEngine.GETDBMode() = 1 Then
                    Dim mySSQL As String = "SELECT Status FROM BKBNetDetail WHERE ID = " & myKoBKBNetDetailPRO.ID
                    ' Rows come back as Hashtables keyed by upper-case column names. That is why
                    ' column keys in this class are written with ToUpper or already in capitals.
                    Dim myRes As List(Of Hashtable) = BPDBEngine.SetUpSELECT(myKoBKBNetDetailPRO.FullDatabaseName, mySSQL)
                    If Not myRes Is Nothing AndAlso myRes.Count > 0 Then
                        ' If the Status column holds an integer in this database mode, it is
                        ' dropped and the root loaded again.
                        If myRes.Item(0).Item("STATUS".ToUpper).GetType.Equals(GetType(Integer)) Then
                            Dim myBSQL As String = "ALTER TABLE BKBNetDetail DROP COLUMN Status"
                            BPDBEngine.SetUpNonSELECT(myKoBKBNetDetailPRO.FullDatabaseName, myBSQL)
                            myKoBKBNetDetailPRO.Laden()
                        End If
                    End If
                End If
            End If

            ' Clearing is needed before every reload. Hashtable.Add throws on a key that is
            ' already present, so a second Laden on the same object would otherwise fail on its
            ' first detail.
            KoBKBNetDetailCol.Clear()
            ' Only rows of this net (KoID) are read. Entries with ID 0 or below are skipped, so
            ' every key in KoBKBNetDetailCol maps to a stored record.
            Dim objList As Generic.List(Of SingleDBObj) = BPDBEngine.GetObjectResultList(locDBName, GetType(cKoBKBNetDetail), locCritical, locOrderBy)
            ' Each element of the generic list is cast to cKoBKBNetDetail, the type that was
            ' passed to GetObjectResultList.
            For Each Single_obj As cKoBKBNetDetail In objList
                If Single_obj.ID > 0 Then
                    ' The back reference is needed because several methods reach the net through a
                    ' detail rather than through Me, among them copyAst, moveAst and
                    ' fuegeAllgemeineRowFuerLOSundBAUTEILein.
                    Single_obj.KoBKBNetParent = Me
                    KoBKBNetDetailCol.Add("D" & Single_obj.ID, Single_obj)
                End If
            Next
            ' Builds the tree from the collection just filled, beginning with the details whose
            ' ParentID is 0.
            fillTreeByColl()
            ' Only Laden sorts the tree. Later rebuilds through fillTreeByColl leave siblings in
            ' Hashtable order.
            TvDetailTree.TreeViewNodeSorter = New NodeSorter
            TvDetailTree.Sort()
            ' The project root becomes the current detail only when the tree has a node. Otherwise
            ' KoBKBNetDetailAktuell keeps its earlier value.
            If TvDetailTree.Nodes.Count > 0 Then
                ' After loading, the project root is the current detail.
                KoBKBNetDetailAktuell = CType(TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
            End If

            ' Both run last because they need DBNameOfDetail and the ID loaded above.
            Fill_Kenngroessen()
            Fill_Dimensionen()
        End If
    End Sub
    '#########################################################################################################################
    '                   S p e i c h e r n   u n d   F ü l l e n   d e r   C o l l e c t i o n s 
    '#########################################################################################################################
    Public Sub Fill_Kenngroessen()
        ' VB Collection.Add throws on a duplicate key, so the old contents go first. The argument
        ' order differs from KoBKBNetDetailCol: here the item comes first and the key second, the
        ' reverse of Hashtable.Add.
        KoBKBNetKenngroessenCol.Clear()
        ' Only rows of this net, matched by KoID, are read from the project file, ordered by
        ' abbreviation. That order is also the order in which WhatIsDimension and
        ' GetMengeOfBauParameter search, so the first entry with a given abbreviation wins.
        Dim objList As Generic.List(Of SingleDBObj) = BPDBEngine.GetObjectResultList(DBNameOfDetail, GetType(cKoBKBNetKenngroessen), "[KoID] = " & ID, "[KoKenngroessenKuerzel]")
        For Each Single_obj As cKoBKBNetKenngroessen In objList
            If Single_obj.ID > 0 Then
                KoBKBNetKenngroessenCol.Add(Single_obj, "K" & Single_obj.ID)
            End If
        Next
    End Sub
    Public Sub Fill_Dimensionen()
        KoDimensionenCol.Clear()
        ' A throwaway cKoDimensionen supplies its default database name. Only dimensions flagged
        ' ShowInKo are taken, sorted by their Dimension text. Entries with ID 0 or below are
        ' skipped, as everywhere in this class.
        Dim objList As Generic.List(Of SingleDBObj) = BPDBEngine.GetObjectResultList((New cKoDimensionen).FullDatabaseName, GetType(cKoDimensionen), "[ShowInKo] = True", "[Dimension]")
        For Each Single_obj As cKoDimensionen In objList
            If Single_obj.ID > 0 Then
                KoDimensionenCol.Add(Single_obj, "D" & Single_obj.ID)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only abbreviations missing from the net are added, with quantity 0. Existing entries keep
    ''' their values.
    ''' </summary>
    Public Sub SchaetzungsparameterAbgleichen()
        'Es sollen nur die neuen eingefügt werden die in Project nicht vorhanden sind
        Dim objList As Generic.List(Of SingleDBObj) = BPDBEngine.GetObjectResultList((New cKoKoKenngroessen).FullDatabaseName, GetType(cKoKoKenngroessen), "", "[Kuerzel]")
        ' The master list comes from the default database of cKoKoKenngroessen, with no filter, in
        ' abbreviation order. Every master entry is checked against this net.
        For Each Single_obj As cKoKoKenngroessen In objList
            Dim anObjBKBNetKenngroessen As New cKoBKBNetKenngroessen
            anObjBKBNetKenngroessen.FullDatabaseName = DBNameOfDetail
            anObjBKBNetKenngroessen.KoID = ID
            anObjBKBNetKenngroessen.KoKenngroessenKuerzel = Single_obj.Kuerzel
            ' Exist is tried after the file name, KoID and abbreviation are set, and a result of 0
            ' is taken to mean "not yet in this net". Example: master abbreviations A and B, with
            ' A already present in the net, save only B.
            If anObjBKBNetKenngroessen.Exist = 0 Then
                anObjBKBNetKenngroessen.Bezeichnung = Single_obj.Bezeichnung
                anObjBKBNetKenngroessen.Dimension = Single_obj.Dimension
                anObjBKBNetKenngroessen.Menge = 0
                anObjBKBNetKenngroessen.SortIndex = 0
                ' Each new row is stamped with the current time and user 0. Quantity and sort
                ' index start at 0.
                anObjBKBNetKenngroessen.Aktualisierung = Date.Now
                anObjBKBNetKenngroessen.LastUser = 0
                anObjBKBNetKenngroessen.Speichern()
            End If
        Next
        ' The collection is reloaded from the file so that the rows just saved appear in it.
        ' Without this step WhatIsDimension would not know them yet.
        Fill_Kenngroessen()
    End Sub

    ''' <summary>
    ''' Cost group head used by Aktualisiere_SummenNachDIN. It is created and loaded on the first
    ''' call only. Later calls reuse it, overwrite its sums and hand out trees whose tags point into
    ''' it.
    ''' </summary>
    Public SummenNachDIN As cKoKostenGrpHead
    ''' <summary>
    ''' Holds the detail passed to the most recent call of Aktualisiere_SummenNachDIN.
    ''' </summary>
    Public SummenNachDINKoBKBNetDetail As cKoBKBNetDetail
    ''' <summary>
    ''' Sums for each cost group are collected over all cost group entries below the given detail.
    ''' Entries with the same group number add up across Bauteile and lots. Example: group 300 with
    ''' 100 in one Bauteil and 50 in another gives 150.
    ''' </summary>
    Public Function Aktualisiere_SummenNachDIN(ByVal parKoBKBNetDetailPROorLOSorBAU As cKoBKBNetDetail, _
                                               ByVal parBrutto As Boolean) _
                                                   As TreeView
        Dim locTreeView As New TreeView()
        ' The cost group head is loaded once and reused; only its sums are reset on each call.
        If SummenNachDIN Is Nothing Then
            SummenNachDIN = New cKoKostenGrpHead
            SummenNachDIN.Name = NachLBoderDIN
            ' The head is loaded by the name in NachLBoderDIN. Its KoKostenGrpDetailCol and
            ' TvDetailTree are what the sums below are written into and copied from.
            SummenNachDIN.Laden()
        End If
        ' The head sums are reset here and set again at the end of the function, so nothing from
        ' an earlier call stays.
        SummenNachDIN.GPBudgetSum = 0
        SummenNachDIN.GPSchaetzSum = 0
        SummenNachDINKoBKBNetDetail = parKoBKBNetDetailPROorLOSorBAU

        ''GPB, GPS in KoKostengruppendetail ermitteln
        Dim myNode As TreeNode = TvDetailTree.Nodes.Find("D" & parKoBKBNetDetailPROorLOSorBAU.ID, True)(0)
        Dim locAllChilds As New Hashtable
        ' Only descendants are collected. When a cost group itself is passed in, its own value is
        ' not part of the group sums.
        getAllChildsBKBNetDetailRekursiv(myNode, locAllChilds)
        ' Every group of the head is compared against every descendant, so the work grows with
        ' groups times descendants. Each group's sums are reset to 0 before its scan, so earlier
        ' values do not carry over.
        For Each kostengruppendetail As cKoKostenGrpDetail In SummenNachDIN.KoKostenGrpDetailCol
            kostengruppendetail.GPBudgetSum = 0
            kostengruppendetail.GPSchaetzSum = 0
            Dim colEnum As Collections.IDictionaryEnumerator = locAllChilds.GetEnumerator
            While colEnum.MoveNext
                Dim entry As DictionaryEntry = colEnum.Current
                Dim myBKBNetDetail As cKoBKBNetDetail = entry.Value
                ' Matching needs Kennung DINNR and an exact string match of Nr against DINNummer.
                ' Lots, Bauteile and free entries never count, even when their Nr looks like a
                ' group number.
                If myBKBNetDetail.Kennung = "DINNR" AndAlso _
                    myBKBNetDetail.Nr = kostengruppendetail.DINNummer Then
                    Dim myGPBudget As Decimal = 0
                    Dim myGPSchaetz As Decimal = 0
                    If parBrutto Then
                        myGPBudget = myBKBNetDetail.GPBudgetBrutto
                        myGPSchaetz = myBKBNetDetail.GPSchaetzBrutto
                    Else
                        myGPBudget = myBKBNetDetail.GPBudgetNetto
                        myGPSchaetz = myBKBNetDetail.GPSchaetzNetto
                    End If
                    ' Several entries with the same number add up. Example: group 300 under three
                    ' Bauteile with 100, 50 and 0 gives 150.
                    kostengruppendetail.GPBudgetSum += myGPBudget
                    kostengruppendetail.GPSchaetzSum += myGPSchaetz
                End If
            End While
        Next
        Dim locBudget As Decimal = New Decimal(0)
        Dim locSchaetz As Decimal = New Decimal(0)

        Dim GPBudgetBrutto As Decimal = New Decimal(0)
        Dim GPSchaetzBrutto As Decimal = New Decimal(0)
        ' Despite their names, GPBudgetBrutto and GPSchaetzBrutto hold the net values whenever
        ' parBrutto is False.
        If parBrutto Then
            GPBudgetBrutto = parKoBKBNetDetailPROorLOSorBAU.GPBudgetBrutto
            GPSchaetzBrutto = parKoBKBNetDetailPROorLOSorBAU.GPSchaetzBrutto
        Else
            GPBudgetBrutto = parKoBKBNetDetailPROorLOSorBAU.GPBudgetNetto
            GPSchaetzBrutto = parKoBKBNetDetailPROorLOSorBAU.GPSchaetzNetto
        End If
        locBudget += GPBudgetBrutto
        locSchaetz += GPSchaetzBrutto
        SummenNachDIN.GPBudgetSum = locBudget
        SummenNachDIN.GPSchaetzSum = locSchaetz
        ' The head sums are the given detail's own values, not the sum over the groups.
        Return fuegeAllgemeineRowFuerLOSundBAUTEILein(parKoBKBNetDetailPROorLOSorBAU, SummenNachDIN.TvDetailTree)
    End Function
    ''' <summary>
    ''' Returns a new tree: a copy of the root node, then "Alle Lose" if lots exist below the
    ''' detail, then "Alle Bauteile" below that, and the cost group tree copied under the deepest
    ''' added node. The tags are shared with the head's tree, not cloned.
    ''' </summary>
    Private Function fuegeAllgemeineRowFuerLOSundBAUTEILein(ByVal parKoBKBNetDetailPROorLOSorBAU As cKoBKBNetDetail, _
                                                            ByVal parTreeViewDINSummen As TreeView) _
                                                                       As TreeView
        ' The new tree gets only the Name, Text and Tag of the head's root. The root's children
        ' are attached further down, below any summary nodes.
        Dim locTreeViewDINSummen As New TreeView()
        Dim locPROTreeNode As TreeNode = locTreeViewDINSummen.Nodes.Add(parTreeViewDINSummen.Nodes(0).Name, parTreeViewDINSummen.Nodes(0).Text)
        locPROTreeNode.Tag = parTreeViewDINSummen.Nodes(0).Tag

        ' Only direct lots of the given detail are taken. Because insLos puts lots only under the
        ' project, this is normally empty when a lot or a Bauteil is passed in.
        Dim LOSDic As Hashtable = parKoBKBNetDetailPROorLOSorBAU.KoBKBNetParent.getBKBDetailColOfKennung("LOSNR", parKoBKBNetDetailPROorLOSorBAU)
        Dim BauDic As New Hashtable
        ' Without lots, only the Bauteile directly below the given detail are summed. With lots,
        ' the Bauteile of every lot are summed.
        If LOSDic.Count = 0 Then
            BauDic = parKoBKBNetDetailPROorLOSorBAU.KoBKBNetParent.getBKBDetailColOfKennung("BAUNR", parKoBKBNetDetailPROorLOSorBAU)
        Else
            Dim colEnumLOS As Collections.IDictionaryEnumerator = LOSDic.GetEnumerator
            While colEnumLOS.MoveNext
                Dim entryLOS As DictionaryEntry = colEnumLOS.Current
                Dim myBKBNetDetailLOS As cKoBKBNetDetail = entryLOS.Value
                ' Keys are the "D" & ID keys of the details, and each Bauteil has exactly one
                ' ParentID. Adding the Bauteile of several lots to one Hashtable therefore cannot
                ' hit the same key twice.
                Dim colEnumBAU As Collections.IDictionaryEnumerator = myBKBNetDetailLOS.KoBKBNetParent.getBKBDetailColOfKennung("BAUNR", myBKBNetDetailLOS).GetEnumerator
                While colEnumBAU.MoveNext
                    Dim entryBAU As DictionaryEntry = colEnumBAU.Current
                    BauDic.Add(entryBAU.Key, entryBAU.Value)
                End While
            End While
        End If
        ' Example: a project with lot L1 at budget 400 and lot L2 at budget 600 gets an "Alle
        ' Lose" row with budget 1000. The estimate is summed the same way.
        If LOSDic.Count > 0 Then
            Dim locSummeBAU As New cKoKostenGrpDetail
            ' Summary rows are new objects that are never saved. Only the returned tree holds
            ' them, so they vanish with it.
            locSummeBAU.DINNummer = "SUMME"
            locSummeBAU.Bezeichnung = "Lose"
            locSummeBAU.GPBudgetSum = 0
            locSummeBAU.GPSchaetzSum = 0
            Dim colEnumLOS As Collections.IDictionaryEnumerator = LOSDic.GetEnumerator
            While colEnumLOS.MoveNext
                Dim entryLOS As DictionaryEntry = colEnumLOS.Current
                Dim myBKBNetDetailLOS As cKoBKBNetDetail = entryLOS.Value
                If myBKBNetDetailLOS.Kennung = "LOSNR" Then
                    locSummeBAU.GPBudgetSum += myBKBNetDetailLOS.GPBudget
                    locSummeBAU.GPSchaetzSum += myBKBNetDetailLOS.GPSchaetz
                End If
            End While
            ' Reassigning locPROTreeNode makes the new summary node the parent of everything added
            ' afterwards. That is how the Bauteile row and the cost groups end up nested below it.
            locPROTreeNode = locPROTreeNode.Nodes.Add("LOS", "Alle Lose")
            locPROTreeNode.Tag = locSummeBAU
        End If

        If BauDic.Count > 0 Then
            Dim locSummeBAU As New cKoKostenGrpDetail
            locSummeBAU.DINNummer = "SUMME"
            locSummeBAU.Bezeichnung = "Bauteile"
            locSummeBAU.GPBudgetSum = 0
            locSummeBAU.GPSchaetzSum = 0
            Dim colEnumBAU As Collections.IDictionaryEnumerator = BauDic.GetEnumerator
            While colEnumBAU.MoveNext
                Dim entryBAU As DictionaryEntry = colEnumBAU.Current
                Dim myBKBNetDetailBAU As cKoBKBNetDetail = entryBAU.Value
                If myBKBNetDetailBAU.Kennung = "BAUNR" Then
                    locSummeBAU.GPBudgetSum += myBKBNetDetailBAU.GPBudget
                    locSummeBAU.GPSchaetzSum += myBKBNetDetailBAU.GPSchaetz
                End If
            End While
            locPROTreeNode = locPROTreeNode.Nodes.Add("BAUTEIL", "Alle Bauteile")
            locPROTreeNode.Tag = locSummeBAU
        End If
        ' Only the children of the head's root are copied here. The root itself was already copied
        ' at the top.
        uebertrageDINNummernRekursiv(locPROTreeNode, parTreeViewDINSummen.Nodes(0).Nodes)
        Return locTreeViewDINSummen
    End Function
    ''' <summary>
    ''' Copies the node structure. The tags are shared with the source tree.
    ''' </summary>
    Private Sub uebertrageDINNummernRekursiv(ByVal parParent As TreeNode, ByVal parChilds As TreeNodeCollection)
        If parChilds Is Nothing = False Then
            For Each child As TreeNode In parChilds
                ' Add(key, text) sets Name and Text of the copy. The recursion walks depth-first
                ' and keeps the sibling order of the source.
                Dim newChild As TreeNode = parParent.Nodes.Add(child.Name, child.Text)
                newChild.Tag = child.Tag
                uebertrageDINNummernRekursiv(newChild, child.Nodes)
            Next
        End If
    End Sub
    Private Sub printTreeViewToDirektfenster(ByVal locNode As TreeNode)
        For Each locSubNode As TreeNode In locNode.Nodes
            printTreeViewToDirektfenster(locSubNode)
        Next
    End Sub
    Private Sub fillTreeRekursivBySQL(ByVal parParentNode As TreeNode, _
                                        ByVal parParentID As Long)
        If KoProjektParent Is Nothing = False Then
            Dim locDBFull As String = DBNameOfDetail
            Dim mySELECT As String = "SELECT ID FROM BKBNetDetail "
            Dim myWHERE As String = "WHERE KoID = " & ID & " AND ParentID = " & parParentID & " "
            Dim myORDER As String = "ORDER BY Nr"
            Dim mySQL As String = mySELECT & myWHERE & myORDER
            Dim myColl As List(Of Hashtable) = BPDBEngine.SetUpSELECT(locDBFull, mySQL)
            For Each locRow As Hashtable In myColl
                Dim locID As Long = CType(locRow.Item("ID".ToUpper), Long)
                If locID > 0 Then
                    Dim myKey As String = "D" & locID
                    Dim myBKBNetDetail As cKoBKBNetDetail = CType(KoBKBNetDetailCol.Item(myKey), cKoBKBNetDetail)
                    Dim myNode As TreeNode
                    If parParentNode Is Nothing Then
                        myNode = TvDetailTree.Nodes.Add(myKey, myBKBNetDetail.Nr)
                    Else
                        myNode = parParentNode.Nodes.Add(myKey, myBKBNetDetail.Nr)
                    End If
                    myNode.Tag = myBKBNetDetail
                    fillTreeRekursivBySQL(myNode, locID)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the whole tree from the collection, starting at ParentID 0. A detail whose parent
    ''' is not in the collection does not appear in the tree.
    ''' </summary>
    Private Sub fillTreeByColl()
        ' All nodes are discarded first. Any TreeNode fetched before a rebuild is detached
        ' afterwards, so callers must look nodes up again by key once the rebuild has run.
        TvDetailTree.Nodes.Clear()
        fillTreeRekursivByColl(Nothing, 0)
    End Sub
    Private Sub fillTreeRekursivByColl(ByVal parParentNode As TreeNode, _
                                        ByVal parParentID As Long)
        ' With an empty collection nothing is added and the tree stays empty. Every member that
        ' reads Nodes(0) then throws or returns its empty-tree value.
        If KoBKBNetDetailCol.Count > 0 Then
            Dim myNode As TreeNode
            '#################################################################################
            Dim locDic As Hashtable = getBKBDetailColOf(parParentID)
            Dim colEnum As Collections.IDictionaryEnumerator = locDic.GetEnumerator
            While colEnum.MoveNext
                Dim entry As DictionaryEntry = colEnum.Current
                ' The message loop runs for each entry so the window keeps repainting during large
                ' rebuilds. UI events can run in between.
                Application.DoEvents()
                Dim myBKBNetDetail As cKoBKBNetDetail = entry.Value
                Dim myID As Long = myBKBNetDetail.ID
                ' Descending with ID 0 would ask for the ParentID 0 children again and recurse
                ' without end. This test rules that out.
                If myID > 0 Then
                    Dim myKey As String = entry.Key
                    Dim myNewNode As New TreeNode
                    ' The node Name is the collection key itself, so later lookups with Find("D" &
                    ' ID) land on this node.
                    myNewNode.Name = myKey
                    myNewNode.Text = myBKBNetDetail.Nr
                    myNewNode.Tag = myBKBNetDetail
                    If parParentNode Is Nothing Then
                        TvDetailTree.Nodes.Add(myNewNode)
                        myNode = myNewNode
                    Else
                        parParentNode.Nodes.Add(myNewNode)
                        myNode = myNewNode
                    End If
                    ' Depth-first: a node's whole subtree is built before its next sibling is
                    ' taken.
                    fillTreeRekursivByColl(myNode, myID)
                End If
            End While
            '#################################################################################
        End If
    End Sub
    ''' <summary>
    ''' Direct children by ParentID, read from the collection, not from the tree.
    ''' </summary>
    Private Function getBKBDetailColOf(ByVal parParentID As Long) As Hashtable
        ' A new Hashtable is returned. Callers can change ParentID or delete entries while
        ' enumerating the result without disturbing an enumeration of KoBKBNetDetailCol.
        Dim locBKBDetailColOf As New Hashtable
        Dim colEnum As Collections.IDictionaryEnumerator = KoBKBNetDetailCol.GetEnumerator
        While colEnum.MoveNext
            Dim entry As DictionaryEntry = colEnum.Current
            Dim myBKBNetDetail As cKoBKBNetDetail = entry.Value
            If myBKBNetDetail.ParentID = parParentID Then
                ' The keys stay the collection keys, so the result can go straight to
                ' giveNewParent or NewCalcByColl.
                locBKBDetailColOf.Add(entry.Key, entry.Value)
            End If
        End While
        Return locBKBDetailColOf
    End Function
    ''' <summary>
    ''' Requires a non-empty tree. The root itself is not included.
    ''' </summary>
    Public Function GetLV_As_Collection() As Collection

        '=====================================================================================
        '= Gibt die komplette TreeView unterhalb des Projekts in einer Collection zurück.
        '= Jedes Kind wird direkt nach seinem Elter einsortiert. 
        '=====================================================================================

        '####################################
        ' Vorbereiten die erste Ebene von Eltern
        Dim locResultCollection As New Collection
        ' Collection starts below the first top-level node, so the project root itself is left
        ' out. An empty tree makes Nodes(0) throw.
        Dim myNodePar As TreeNode = Me.TvDetailTree.Nodes(0)
        For Each locNode As TreeNode In myNodePar.Nodes
            getLV_As_Collection_Rekursiv(locNode, locResultCollection)
        Next

        Return locResultCollection
    End Function
    Private Sub getLV_As_Collection_Rekursiv(ByVal locNode As TreeNode, _
                                             ByVal locResultCollection As Collection)

        Dim myBKBNetDetail As cKoBKBNetDetail = CType(locNode.Tag, cKoBKBNetDetail)
        ' Preorder: each detail is added before its children, in the current tree order, under the
        ' same "D" & ID key as in KoBKBNetDetailCol.
        locResultCollection.Add(myBKBNetDetail, "D" & myBKBNetDetail.ID)
        For Each locSubNode As TreeNode In locNode.Nodes
            getLV_As_Collection_Rekursiv(locSubNode, locResultCollection)
        Next

    End Sub
    ''' <summary>
    ''' Quantity rows go first, then their heads, for every detail of this net. The file name is
    ''' taken from the root, so the tree must not be empty.
    ''' </summary>
    Public Sub MassenLoeschenAlle()
        ' The root serves here only to supply FullDatabaseName, which addresses the project file.
        Dim myBKBNetDetail As cKoBKBNetDetail = CType(TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
        Dim mySQL As String = ""
        ' The subquery selects quantity rows whose IdVon points at any detail of this net and
        ' whose KennVon is 'KSDETAIL'. Rows of other nets in the same file, and rows linked to
        ' Kenngroessen, stay untouched.
        mySQL = "DELETE FROM [TabMassen] WHERE [IdMas] IN ("
        mySQL &= "SELECT [TabMassen].[IdMas] FROM "
        mySQL &= "[TabMassen], [BKBNetDetail] WHERE "
        mySQL &= "[BKBNetDetail].[KoID] = " & ID.ToString & " AND "
        mySQL &= "[TabMassen].[IdVon] = [BKBNetDetail].[ID] AND "
        mySQL &= "[TabMassen].[KennVon] = 'KSDETAIL') "
        BPDBEngine.SetUpNonSELECT(myBKBNetDetail.FullDatabaseName, mySQL)

        ' Same selection for the quantity heads, matched by IdMasHead.
        mySQL = "DELETE FROM [TabMasHead] WHERE [IdMasHead] IN ("
        mySQL &= "SELECT [TabMasHead].[IdMasHead] FROM "
        mySQL &= "[TabMasHead], [BKBNetDetail] WHERE "
        mySQL &= "[BKBNetDetail].[KoID] = " & ID.ToString & " AND "
        mySQL &= "[TabMasHead].[IdVon] = [BKBNetDetail].[ID] AND "
        mySQL &= "[TabMasHead].[KennVon] = 'KSDETAIL') "
        BPDBEngine.SetUpNonSELECT(myBKBNetDetail.FullDatabaseName, mySQL)
    End Sub
    ''' <summary>
    ''' Same as MassenLoeschenAlle, for quantities linked to this net's Kenngroessen.
    ''' </summary>
    Public Sub MassenLoeschenAlleKenngroessen()
        Dim myBKBNetDetail As cKoBKBNetDetail = CType(TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)
        Dim mySQL As String = ""
        ' Here the link runs through BKBNetKenngroessen with KennVon 'KSPARAM', so quantities that
        ' belong to details are left alone.
        mySQL = "DELETE FROM [TabMassen] WHERE [IdMas] IN ("
        mySQL &= "SELECT [TabMassen].[IdMas] FROM "
        mySQL &= "[TabMassen], [BKBNetKenngroessen] WHERE "
        mySQL &= "[BKBNetKenngroessen].[KoID] = " & ID.ToString & " AND "
        mySQL &= "[TabMassen].[IdVon] = [BKBNetKenngroessen].[ID] AND "
        mySQL &= "[TabMassen].[KennVon] = 'KSPARAM') "
        BPDBEngine.SetUpNonSELECT(myBKBNetDetail.FullDatabaseName, mySQL)

        mySQL = "DELETE FROM [TabMasHead] WHERE [IdMasHead] IN ("
        mySQL &= "SELECT [TabMasHead].[IdMasHead] FROM "
        mySQL &= "[TabMasHead], [BKBNetKenngroessen] WHERE "
        mySQL &= "[BKBNetKenngroessen].[KoID] = " & ID.ToString & " AND "
        mySQL &= "[TabMasHead].[IdVon] = [BKBNetKenngroessen].[ID] AND "
        mySQL &= "[TabMasHead].[KennVon] = 'KSPARAM') "
        BPDBEngine.SetUpNonSELECT(myBKBNetDetail.FullDatabaseName, mySQL)
    End Sub
    Public Overrides Sub Loeschen()
        ' Only each detail's own Loeschen is called here, not DelBKBNetDetail. The loop therefore
        ' does not itself remove entries from the Hashtable it enumerates, and the collection and
        ' tree keep the deleted objects until the next Laden.
        Dim locEnum As Collections.IDictionaryEnumerator = KoBKBNetDetailCol.GetEnumerator
        While locEnum.MoveNext
            Dim entry As DictionaryEntry = locEnum.Current
            Dim myKoBKBNetDetail As cKoBKBNetDetail = entry.Value
            Application.DoEvents()
            myKoBKBNetDetail.Loeschen()
        End While

        ' Only the entries that Fill_Kenngroessen loaded are deleted. If it never ran, none are.
        For Each KoBKBNetKenngroessen As cKoBKBNetKenngroessen In KoBKBNetKenngroessenCol
            KoBKBNetKenngroessen.Loeschen()
        Next

        If Not KoProjektParent Is Nothing Then
            ' This is the same file name that Laden builds for DBNameOfDetail.
            Dim DBName As String = ModBpIniNET.WinPfad("BKB") & KoProjektParent.ProNr & ".BP3KS"
            ' The count covers every net in the file, not only this one. The file is removed only
            ' once no detail of any net is left, and only after this net's details have been
            ' deleted above.
            If GetCountBKBNetDetail() = 0 Then
                FunktionenNET.UnserKillNET(DBName, False, False, False)
            End If
        End If

        ' The current detail is dropped before the net record itself goes.
        KoBKBNetDetailAktuell = Nothing
        ' The base class Loeschen runs last, after everything below the net has been removed.
        MyBase.Loeschen()
    End Sub
    ''' <summary>
    ''' Decides where cost groups go. Under the project: all Bauteile of the whole net if any exist;
    ''' otherwise the project's lots; otherwise the project itself. Under a lot: its Bauteile,
    ''' whenever any Bauteil exists anywhere. Bauteile and cost groups take them directly. Free
    ''' entries never do.
    ''' </summary>
    Public Sub insKostengruppen(ByVal parParentBKBNetDetailID As Long, _
                                ByVal parKoKostenGrpHeadTvDetailTreeNode As TreeNode, _
                                ByVal parIDStrFirstHierarchieToTake As String, _
                                ByVal parBisStufeToTake As Long)

        Dim locDoIt As Boolean
        Dim myBKBNetDetail As cKoBKBNetDetail

        ' An ID that is not in this net's collection does nothing at all.
        If Me.KoBKBNetDetailCol.ContainsKey("D" & parParentBKBNetDetailID) Then
            locDoIt = True
            myBKBNetDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parParentBKBNetDetailID), cKoBKBNetDetail)
            Dim colNestedCol As Hashtable = Nothing
            If myBKBNetDetail.Kennung = "PRONR" Then
                If bHasDetailOfKennung("BAUNR") Then
                    ' Passing Nothing returns every Bauteil of the net. Example: a project with
                    ' two lots of two Bauteile each sends the groups into all four Bauteile, not
                    ' into the lots.
                    colNestedCol = getBKBDetailColOfKennung("BAUNR", Nothing)
                Else
                    If bHasDetailOfKennung("LOSNR") Then
                        ' Only lots that hang directly under the project are taken.
                        colNestedCol = getBKBDetailColOfKennung("LOSNR", myBKBNetDetail)
                    Else
                        ' Without lots and Bauteile, the project itself is the only target.
                        colNestedCol = New Hashtable
                        colNestedCol.Add("D" & myBKBNetDetail.ID, myBKBNetDetail)
                    End If
                End If
            End If
            If myBKBNetDetail.Kennung = "LOSNR" Then
                If bHasDetailOfKennung("BAUNR") Then
                    ' Only the lot's own Bauteile are taken. A lot without Bauteile, while other
                    ' lots have some, gets an empty set, and nothing is inserted for it.
                    colNestedCol = getBKBDetailColOfKennung("BAUNR", myBKBNetDetail)
                Else
                    colNestedCol = New Hashtable
                    colNestedCol.Add("D" & myBKBNetDetail.ID, myBKBNetDetail)
                End If
            End If
            If myBKBNetDetail.Kennung = "BAUNR" Then
                colNestedCol = New Hashtable
                colNestedCol.Add("D" & myBKBNetDetail.ID, myBKBNetDetail)
            End If
            If myBKBNetDetail.Kennung = "DINNR" Then
                colNestedCol = New Hashtable
                colNestedCol.Add("D" & myBKBNetDetail.ID, myBKBNetDetail)
            End If

            ' FRENR and any other Kennung leave the set as Nothing, so nothing is inserted.
            If colNestedCol Is Nothing Then
                locDoIt = False
            ElseIf colNestedCol.Count <= 0 Then
                locDoIt = False
            End If

            If locDoIt Then
                Dim myKoKostenGrpHead As New cKoKostenGrpHead
                Dim myParentNode As TreeNode = parKoKostenGrpHeadTvDetailTreeNode
                ' Without a template node, the head named by NachLBoderDIN is loaded and its root
                ' is used, so the whole group tree is offered.
                If myParentNode Is Nothing Then
                    myKoKostenGrpHead.Name = NachLBoderDIN
                    myKoKostenGrpHead.Laden()
                    myParentNode = myKoKostenGrpHead.TvDetailTree.Nodes(0)
                End If

                ' The depth limit counts from the template node. Example: a limit of 3 starting at
                ' level 1 takes 2 levels. A result of 0 or less means no limit in the recursion.
                parBisStufeToTake -= myParentNode.Level

                ' Each target receives its own copy of the same template subtree, starting at
                ' recursion level 1.
                For Each locBKBNetDetail As cKoBKBNetDetail In colNestedCol.Values
                    insKostengruppenRekursiv(myParentNode, _
                                             locBKBNetDetail.ID, _
                                             parIDStrFirstHierarchieToTake, _
                                             parBisStufeToTake, _
                                             1)
                Next
            End If
        End If
    End Sub
    Public Sub delKostengruppen(ByVal parParentBKBNetDetailID As Long)
        Dim locDoIt As Boolean = False
        Dim myBKBNetDetail As cKoBKBNetDetail

        If Me.KoBKBNetDetailCol.ContainsKey("D" & parParentBKBNetDetailID) Then
            locDoIt = False
            myBKBNetDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parParentBKBNetDetailID), cKoBKBNetDetail)
            ' Free entries are not handled here. delFreierEintrag covers them.
            If myBKBNetDetail.Kennung = "PRONR" _
            Or myBKBNetDetail.Kennung = "LOSNR" _
            Or myBKBNetDetail.Kennung = "BAUNR" _
            Or myBKBNetDetail.Kennung = "DINNR" Then
                locDoIt = True
            End If

            If locDoIt Then
                ' The node must be in the tree, or Find(...)(0) throws.
                Dim myNode As TreeNode = TvDetailTree.Nodes.Find("D" & parParentBKBNetDetailID, True)(0)
                Dim locAllChilds As New Hashtable
                ' Descendants are gathered first, so removing tree nodes inside the loop does not
                ' disturb the enumeration.
                getAllChildsBKBNetDetailRekursiv(myNode, locAllChilds)
                For Each locBKBNetDetail As cKoBKBNetDetail In locAllChilds.Values
                    System.Windows.Forms.Application.DoEvents()

                    DelBKBNetDetail(locBKBNetDetail)
                Next
                ' A cost group is zeroed and recalculated before it is deleted, so the estimates
                ' above it drop its share. Budgets above it are only ever raised by recalculation,
                ' so they keep their value.
                If myBKBNetDetail.Kennung = "DINNR" Then
                    myBKBNetDetail.GPSchaetz = 0
                    myBKBNetDetail.GPBudget = 0
                    myBKBNetDetail.Speichern()
                    NewCalc(myBKBNetDetail, "GPBudget")
                    NewCalc(myBKBNetDetail, "GPSchaetz")
                    ' The parent is read from the tree, so this has to happen before
                    ' DelBKBNetDetail removes the node.
                    Dim myParentDetail As cKoBKBNetDetail = GetParent(myBKBNetDetail)
                    DelBKBNetDetail(myBKBNetDetail)
                    ' A parent left without children no longer holds computed values.
                    If GetOneChild(myParentDetail) Is Nothing Then
                        myParentDetail.GPSchaetzErrechnet = False
                        myParentDetail.GPBudgetErrechnet = False
                        myParentDetail.Speichern()
                    End If
                Else
                    ' For the project, a lot or a Bauteil, only the children go. The node itself
                    ' stays, is saved, and its parent is recalculated. For the project root,
                    ' NewCalc falls back to the root itself, which now has no children, so only
                    ' its flags are cleared in memory.
                    myBKBNetDetail.Speichern()
                    NewCalc(myBKBNetDetail, "GPBudget")
                    NewCalc(myBKBNetDetail, "GPSchaetz")
                End If
            End If
        End If
    End Sub
    Public Sub delLos(ByVal parLosBKBNetDetailID As Long)
        Dim locDoIt As Boolean = False
        Dim myLosBKBNetDetail As cKoBKBNetDetail
        Dim myNewParent As cKoBKBNetDetail

        ' Nur wenn das Detail ein LOSNR ist
        If Me.KoBKBNetDetailCol.ContainsKey("D" & parLosBKBNetDetailID) Then
            locDoIt = False
            myLosBKBNetDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parLosBKBNetDetailID), cKoBKBNetDetail)
            If myLosBKBNetDetail.Kennung = "LOSNR" Then
                locDoIt = True
            End If

            If locDoIt Then
                Dim locOnlyOneLos As Boolean = False
                ' The parent is looked up by ParentID in the collection. For a lot created by
                ' insLos this is the project.
                myNewParent = CType(Me.KoBKBNetDetailCol.Item("D" & myLosBKBNetDetail.ParentID), cKoBKBNetDetail)
                ' Direct children of every kind count. Example: a project holding one lot and
                ' nothing else takes the dissolve branch. With a second lot or a free entry beside
                ' it, the lot's whole branch is deleted instead.
                Dim myDetailColDirectChilds As Hashtable = getBKBDetailColOf(myNewParent.ID)
                If myDetailColDirectChilds.Count = 1 Then
                    locOnlyOneLos = True
                End If

                ' If the lot is its parent's only child, the lot is dissolved rather than deleted
                ' with its branch: its children move up to the parent, and only the lot record
                ' goes.
                If locOnlyOneLos Then
                    ' The lot's children are captured before the reparenting, because afterwards
                    ' their ParentID no longer points at the lot.
                    Dim myDetailColDirectChildsOfLOS As Hashtable = getBKBDetailColOf(myLosBKBNetDetail.ID)
                    ' Reparenting has to come before the delete. Removing the lot's tree node
                    ' would otherwise drop its still-attached children from the tree.
                    ' giveNewParent rebuilds the tree before the delete.
                    giveNewParent(myDetailColDirectChildsOfLOS, myNewParent)

                    DelBKBNetDetail(myLosBKBNetDetail)
                    ' NewCalc on each moved child recalculates their new parent and every level
                    ' above it.
                    NewCalcByColl(myDetailColDirectChildsOfLOS, "GPBudget")
                    NewCalcByColl(myDetailColDirectChildsOfLOS, "GPSchaetz")
                Else
                    Dim myNode As TreeNode = TvDetailTree.Nodes.Find("D" & myLosBKBNetDetail.ID, True)(0)
                    Dim locAllChilds As New Hashtable
                    ' The lot's descendants go first, and the lot itself is deleted after the
                    ' loop.
                    getAllChildsBKBNetDetailRekursiv(myNode, locAllChilds)
                    For Each locBKBNetDetail As cKoBKBNetDetail In locAllChilds.Values
                        System.Windows.Forms.Application.DoEvents()

                        DelBKBNetDetail(locBKBNetDetail)
                    Next
                    DelBKBNetDetail(myLosBKBNetDetail)
                    Dim allChildsOfParOfLOS As New Hashtable
                    ' Each remaining sibling starts its own recalculation walk up to the root.
                    ' With three siblings the parent chain is recalculated three times.
                    allChildsOfParOfLOS = getBKBDetailColOf(myNewParent.ID)
                    NewCalcByColl(allChildsOfParOfLOS, "GPBudget")
                    NewCalcByColl(allChildsOfParOfLOS, "GPSchaetz")
                End If
                ' Once no child is left, no sibling can trigger the recalculation, so the former
                ' parent is recalculated itself.
                If getBKBDetailColOf(myNewParent.ID).Count = 0 Then
                    myNewParent.Speichern()
                    NewCalc(myNewParent, "GPBudget")
                    NewCalc(myNewParent, "GPSchaetz")
                End If
            End If
        End If
    End Sub
    Public Sub delBauteil(ByVal parBauteilBKBNetDetailID As Long)
        Dim locDoIt As Boolean = False
        Dim myBauteilBKBNetDetail As cKoBKBNetDetail
        Dim myNewParent As cKoBKBNetDetail

        ' Nur wenn das Detail ein BAUNR ist
        If Me.KoBKBNetDetailCol.ContainsKey("D" & parBauteilBKBNetDetailID) Then
            locDoIt = False
            myBauteilBKBNetDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parBauteilBKBNetDetailID), cKoBKBNetDetail)
            If myBauteilBKBNetDetail.Kennung = "BAUNR" Then
                locDoIt = True
            End If

            If locDoIt Then
                Dim locOnlyOneBauteil As Boolean = False
                ' For a Bauteil this is a lot or the project, the only parents insBauteil accepts.
                myNewParent = CType(Me.KoBKBNetDetailCol.Item("D" & myBauteilBKBNetDetail.ParentID), cKoBKBNetDetail)
                Dim myDetailColDirectChilds As Hashtable = getBKBDetailColOf(myNewParent.ID)
                If myDetailColDirectChilds.Count = 1 Then
                    locOnlyOneBauteil = True
                End If

                ' Same rule as for lots: an only Bauteil is dissolved, and its children move up to
                ' its parent.
                If locOnlyOneBauteil Then
                    ' The Bauteil's children are captured before giveNewParent changes their
                    ' ParentID.
                    Dim myDetailColDirectChildsOfBauteil As Hashtable = getBKBDetailColOf(myBauteilBKBNetDetail.ID)
                    giveNewParent(myDetailColDirectChildsOfBauteil, myNewParent)
                    DelBKBNetDetail(myBauteilBKBNetDetail)
                    NewCalcByColl(myDetailColDirectChildsOfBauteil, "GPBudget")
                    NewCalcByColl(myDetailColDirectChildsOfBauteil, "GPSchaetz")
                Else
                    ' Otherwise the Bauteil goes with all its descendants. They are collected
                    ' first and deleted before the Bauteil itself.
                    Dim myNode As TreeNode = TvDetailTree.Nodes.Find("D" & myBauteilBKBNetDetail.ID, True)(0)
                    Dim locAllChilds As New Hashtable
                    getAllChildsBKBNetDetailRekursiv(myNode, locAllChilds)
                    For Each locBKBNetDetail As cKoBKBNetDetail In locAllChilds.Values
                        System.Windows.Forms.Application.DoEvents()

                        DelBKBNetDetail(locBKBNetDetail)
                    Next
                    DelBKBNetDetail(myBauteilBKBNetDetail)
                    Dim allChildsOfParOfBauteil As New Hashtable
                    allChildsOfParOfBauteil = getBKBDetailColOf(myNewParent.ID)
                    ' One recalculation runs per remaining sibling, and each walk goes up to the
                    ' root.
                    NewCalcByColl(allChildsOfParOfBauteil, "GPBudget")
                    NewCalcByColl(allChildsOfParOfBauteil, "GPSchaetz")
                End If
                ' Once no child is left, no sibling can trigger the recalculation, so the former
                ' parent is recalculated itself.
                If getBKBDetailColOf(myNewParent.ID).Count = 0 Then
                    myNewParent.Speichern()
                    NewCalc(myNewParent, "GPBudget")
                    NewCalc(myNewParent, "GPSchaetz")
                End If
            End If
        End If
    End Sub
    Public Sub delFreierEintrag(ByVal parFreierEintragBKBNetDetailID As Long)
        Dim locDoIt As Boolean = False
        Dim myFreierEintragDetail As cKoBKBNetDetail
        Dim myParentDetail As cKoBKBNetDetail

        ' Nur wenn FRENR-Detail und Kennung = FRENR ist
        If Me.KoBKBNetDetailCol.ContainsKey("D" & parFreierEintragBKBNetDetailID) Then
            locDoIt = False
            myFreierEintragDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parFreierEintragBKBNetDetailID), cKoBKBNetDetail)
            If myFreierEintragDetail.Kennung = "FRENR" Then
                locDoIt = True
            End If

            If locDoIt Then
                ' The parent is read before the delete, because it is recalculated afterwards.
                myParentDetail = CType(Me.KoBKBNetDetailCol.Item("D" & myFreierEintragDetail.ParentID), cKoBKBNetDetail)
                ' The entry must be in the tree, or Find(...)(0) throws.
                Dim myTreeNodeFreieEingabe As TreeNode = TvDetailTree.Nodes.Find("D" & myFreierEintragDetail.ID, True)(0)

                Dim locAllChilds As New Hashtable
                getAllChildsBKBNetDetailRekursiv(myTreeNodeFreieEingabe, locAllChilds)
                For Each locBKBNetDetail As cKoBKBNetDetail In locAllChilds.Values
                    System.Windows.Forms.Application.DoEvents()

                    DelBKBNetDetail(locBKBNetDetail)
                Next
                ' The entry is deleted after its descendants.
                DelBKBNetDetail(myFreierEintragDetail)

                Dim locREST As New Hashtable
                locREST = getBKBDetailColOf(myParentDetail.ID)
                ' With no child left, only values that were computed are reset to 0. Values
                ' entered by hand stay.
                If locREST.Count = 0 Then
                    If myParentDetail.GPBudgetErrechnet Then
                        myParentDetail.GPBudgetErrechnet = False
                        myParentDetail.GPBudget = 0
                    End If
                    If myParentDetail.GPSchaetzErrechnet Then
                        myParentDetail.GPSchaetzErrechnet = False
                        myParentDetail.GPSchaetz = 0
                    End If
                    myParentDetail.Speichern()
                    NewCalc(myParentDetail, "GPBudget")
                    NewCalc(myParentDetail, "GPSchaetz")
                Else
                    ' NewCalc on one remaining child recalculates the parent, and only the columns
                    ' the parent computes.
                    For Each mySingleKoBKBNetDetail As cKoBKBNetDetail In locREST.Values
                        ' Columns the parent holds as entered values are left alone. Only the
                        ' computed ones are refreshed through the remaining child.
                        If myParentDetail.GPBudgetErrechnet Then
                            NewCalc(mySingleKoBKBNetDetail, "GPBudget")
                        End If
                        If myParentDetail.GPSchaetzErrechnet Then
                            NewCalc(mySingleKoBKBNetDetail, "GPSchaetz")
                        End If
                        Exit For
                    Next
                End If
            End If
        End If
    End Sub
    Public Sub delPosition(ByVal parPositionBKBNetDetailID As Long)
        ' Positions are FRENR entries too, so they take the same path, and their whole branch is
        ' removed with them.
        delFreierEintrag(parPositionBKBNetDetailID)
    End Sub
    Public Sub delIrgendeinEintrag(ByVal parIrgendeinEintragDetailID As Long)
        ' An ID not in this net's collection does nothing.
        If Me.KoBKBNetDetailCol.ContainsKey("D" & parIrgendeinEintragDetailID) Then

            Dim myKennung As String = CType(Me.KoBKBNetDetailCol.Item("D" & parIrgendeinEintragDetailID), cKoBKBNetDetail).Kennung
            ' The project root is never deleted. Any other kind is ignored.
            Select Case myKennung
                Case "PRONR"
                    Exit Select
                Case "LOSNR"
                    delLos(parIrgendeinEintragDetailID)
                Case "BAUNR"
                    delBauteil(parIrgendeinEintragDetailID)
                Case "DINNR"
                    delKostengruppen(parIrgendeinEintragDetailID)
                Case "FRENR"
                    delFreierEintrag(parIrgendeinEintragDetailID)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Clears the values of the whole branch, including the node itself, and then recalculates from
    ''' its parent.
    ''' </summary>
    Public Sub setBKBNetDetailNull(ByVal parBKBNetDetailID As Long)
        If Me.KoBKBNetDetailCol.ContainsKey("D" & parBKBNetDetailID) Then

            ' Despite its name, myParentDetail is the node passed in, not its parent.
            Dim myParentDetail As cKoBKBNetDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parBKBNetDetailID), cKoBKBNetDetail)
            Dim myTreeNodeFreieEingabe As TreeNode = TvDetailTree.Nodes.Find("D" & myParentDetail.ID, True)(0)
            Dim locAllChilds As New Hashtable
            ' The whole branch below the node is collected, and each detail is cleared through its
            ' own SetNull.
            getAllChildsBKBNetDetailRekursiv(myTreeNodeFreieEingabe, locAllChilds)
            For Each locBKBNetDetail As cKoBKBNetDetail In locAllChilds.Values
                System.Windows.Forms.Application.DoEvents()

                locBKBNetDetail.SetNull()
            Next
            myParentDetail.SetNull()
            ' NewCalc starts at the node's parent, so the cleared values feed into every level
            ' above it.
            NewCalc(myParentDetail, "GPBudget")
            NewCalc(myParentDetail, "GPSchaetz")
        End If
    End Sub
    Public Function insFreierEintrag(ByVal parParentBKBNetDetailID As Integer, _
                                     ByVal parFreierEintragNr As String, _
                                     ByVal parFreierEintragBez As String) _
                                         As cKoBKBNetDetail
        ' The result stays Nothing when the parent is unknown or refuses, so callers test it
        ' against Nothing. insPosition behaves differently.
        Dim locNewFreierEintragDetail As cKoBKBNetDetail = Nothing
        If Me.KoBKBNetDetailCol.ContainsKey("D" & parParentBKBNetDetailID) Then
            Dim locDoIt As Boolean = False
            ' Rule applied below: a childless parent accepts unless it is a POSITION. A parent
            ' that has children accepts only when a cost group or free entry is already among
            ' them. Example: a project whose children are only lots refuses.
            Dim locParentDetail As cKoBKBNetDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parParentBKBNetDetailID), cKoBKBNetDetail)
            '########################################################################################
            If Not bHasChildren(locParentDetail) Then
                If locParentDetail.Kennung = "FRENR" And locParentDetail.FRENRTyp = "POSITION" Then
                    locDoIt = False
                Else
                    locDoIt = True
                End If
                '########################################################################################
            ElseIf bHasChildrenOfKennung(locParentDetail, "DINNR") Or _
                bHasChildrenOfKennung(locParentDetail, "FRENR") Then
                locDoIt = True
            End If

            If locDoIt Then
                locNewFreierEintragDetail = New cKoBKBNetDetail
                locNewFreierEintragDetail.FullDatabaseName = DBNameOfDetail
                locNewFreierEintragDetail.KoID = ID
                locNewFreierEintragDetail.KoBKBNetParent = Me
                locNewFreierEintragDetail.Kennung = "FRENR"
                locNewFreierEintragDetail.ParentID = parParentBKBNetDetailID
                ' HierStufe is one more than the parent's stored value. The HierStufe overload of
                ' bHasDetailOfKennung relies on this number.
                locNewFreierEintragDetail.HierStufe = locParentDetail.HierStufe + 1
                locNewFreierEintragDetail.Nr = parFreierEintragNr
                locNewFreierEintragDetail.Bezeichnung = parFreierEintragBez
                locNewFreierEintragDetail.MWSt = MWStLosBauFre

                ' AddBKBNetDetail saves the entry, puts it into the collection and hangs it under
                ' the parent node in the tree.
                Me.AddBKBNetDetail(locNewFreierEintragDetail)
            End If
        End If
        Return locNewFreierEintragDetail
    End Function
    Public Function insPosition(ByVal parParentBKBNetDetailID As Integer, _
                                ByVal parPrecessorBKBNetDetailID As Long, _
                                ByVal parSuccessorBKBNetDetailID As Long, _
                                ByVal parPositionNr As String, _
                                ByVal parPositionBez As String, _
                                ByVal parPositionLangtext() As Byte, _
                                ByVal parPositionLBNr As String, _
                                ByVal parPositionTextQuelle As String, _
                                ByVal parPositionDIN81Nr As String, _
                                ByVal parPositionDIN93Nr As String, _
                                ByVal parPositionDIN06Nr As String, _
                                ByVal parPositionDIN18Nr As String, _
                                ByVal parPositionAKSNr As String, _
                                ByVal parPositionDINFREINr As String, _
                                ByVal parPreis As Decimal, _
                                ByVal parDimension As String, _
                                ByVal parMenge As Double, _
                                ByVal parPosTyp As String, _
                                ByVal parCollOfTextQuellen As Collection) _
                                    As cKoBKBNetDetail
        ' When the parent is unknown, Nothing is returned. A refused insert instead returns the
        ' parent, as noted at the end.
        Dim locNewPositionsDetail As cKoBKBNetDetail = Nothing
        If Me.KoBKBNetDetailCol.ContainsKey("D" & parParentBKBNetDetailID) Then
            Dim locDoIt As Boolean = False
            ' Compared with insFreierEintrag, headings of type UEBERSCHRIFT refuse positions as
            ' well, and ELENR children also allow a position.
            Dim locParentDetail As cKoBKBNetDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parParentBKBNetDetailID), cKoBKBNetDetail)
            '########################################################################################
            If locParentDetail.Kennung = "FRENR" And _
                (locParentDetail.FRENRTyp = "POSITION" OrElse locParentDetail.FRENRTyp = "UEBERSCHRIFT") Then
                locDoIt = False
                '########################################################################################
            ElseIf Not bHasChildren(locParentDetail) Then
                locDoIt = True
            ElseIf bHasChildrenOfKennung(locParentDetail, "DINNR") OrElse _
                bHasChildrenOfKennung(locParentDetail, "FRENR") OrElse _
                bHasChildrenOfKennung(locParentDetail, "ELENR") Then
                locDoIt = True
            End If

            If locDoIt Then
                Dim locLfdNr As Double = 0
                Dim locPreviousDetail As cKoBKBNetDetail = Nothing
                ' Neighbour IDs of 0 or less count as absent. An ID missing from the collection
                ' also yields Nothing, because a Hashtable returns Nothing for an unknown key.
                If parPrecessorBKBNetDetailID > 0 Then
                    locPreviousDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parPrecessorBKBNetDetailID), cKoBKBNetDetail)
                End If
                Dim locNextDetail As cKoBKBNetDetail = Nothing
                If parSuccessorBKBNetDetailID > 0 Then
                    locNextDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parSuccessorBKBNetDetailID), cKoBKBNetDetail)
                End If
                ' LfdNr is a fractional sort key, so a new entry can be placed between two
                ' neighbours without renumbering them. Examples: neighbours 3 and 4 give 3.5; only
                ' a successor of 2 gives 1; only a predecessor of 5 gives 6; no neighbours gives
                ' 1.
                If locPreviousDetail Is Nothing And locNextDetail Is Nothing Then
                    ' Without neighbours the position starts at 1, whatever its siblings hold.
                    locLfdNr = 1
                ElseIf locPreviousDetail Is Nothing = False AndAlso locNextDetail Is Nothing Then
                    ' LfdNr 0 marks entries outside the fractional sequence; Laden writes 0 into
                    ' NULLs and into every Bauteil. Next to such a neighbour the entry goes to
                    ' half the smallest nonzero LfdNr among the siblings, which puts it before all
                    ' numbered siblings. Example: a smallest value of 2 gives 1.
                    If locPreviousDetail.LfdNr = 0 Then    'Hier 20.10.2023: Bauproben
                        ' GetMINDetailLfdNrOfParentNot0 reads the database, so siblings that exist
                        ' only in memory do not count here.
                        Dim MINLfdNrOfChilds As Double = GetMINDetailLfdNrOfParentNot0(locParentDetail)
                        If MINLfdNrOfChilds = 0 Then
                            locLfdNr = 1
                        Else
                            locLfdNr = MINLfdNrOfChilds / 2
                        End If
                    Else
                        ' Example: a predecessor at 4.5 with no successor gives 5.5.
                        locLfdNr = locPreviousDetail.LfdNr + 1
                    End If
                ElseIf locPreviousDetail Is Nothing And Not locNextDetail Is Nothing Then
                    If locNextDetail.LfdNr = 0 Then    'Hier 20.10.2023: Bauproben
                        Dim MINLfdNrOfChilds As Double = GetMINDetailLfdNrOfParentNot0(locParentDetail)
                        If MINLfdNrOfChilds = 0 Then
                            locLfdNr = 1
                        Else
                            locLfdNr = MINLfdNrOfChilds / 2
                        End If
                    Else
                        ' Halving keeps the new entry ahead of a nonzero successor. Example: a
                        ' successor at 0.5 gives 0.25.
                        locLfdNr = locNextDetail.LfdNr / 2
                    End If
                ElseIf Not locPreviousDetail Is Nothing And Not locNextDetail Is Nothing Then
                    ' When the successor is a cost group entry, the new position is placed
                    ' directly after the predecessor, without bisecting.
                    If locNextDetail.DetailIsKGorLB _
                    OrElse locNextDetail.DetailIsFREIEKGorLB Then
                        ' Example: a predecessor at 3 followed by a cost group gives 4, whatever
                        ' the cost group's LfdNr.
                        locLfdNr = locPreviousDetail.LfdNr + 1
                    ElseIf locPreviousDetail.LfdNr = 0 OrElse locNextDetail.LfdNr = 0 Then    'Hier 20.10.2023: Bauproben
                        Dim MINLfdNrOfChilds As Double = GetMINDetailLfdNrOfParentNot0(locParentDetail)
                        If MINLfdNrOfChilds = 0 Then
                            locLfdNr = 1
                        Else
                            locLfdNr = MINLfdNrOfChilds / 2
                        End If
                    Else
                        locLfdNr = (locPreviousDetail.LfdNr + locNextDetail.LfdNr) / 2
                    End If
                End If
                '################################################################################################################################################################################
                '                         POSITION
                '################################################################################################################################################################################
                '################################################################################################################################################################################
                '                        Positionsnummern versuchen zu setzen
                Dim locPositionNr As String = parPositionNr.Trim
                ' With no number given, the next number is proposed: one more than the highest
                ' four-digit, all-digit number among the POSITION siblings. Example: 0007 and 0012
                ' give 0013. Values such as "12A" or "00012" are ignored, and the floor is 0001.
                If locPositionNr Is Nothing OrElse locPositionNr = "" Then
                    '################################################################################################################################################################################################
                    '                                                                                                                      
                    ' Hier wird eine positionsnummer vorgeschlagen

                    locPositionNr = "0001"  'Hier ist das Minimum der Positionsnummer
                    ' Siblings come from the collection, not the database, so entries added in
                    ' this session are included.
                    Dim locCollOfChilds As Collection = getAllDirectChildsBKBNetDetail(locParentDetail)
                    For Each locBKBNetDetail As cKoBKBNetDetail In locCollOfChilds
                        If locBKBNetDetail.Kennung = "FRENR" And _
                            locBKBNetDetail.FRENRTyp = "POSITION" Then
                            Dim locNrIsPureNumeric As Boolean = True
                            If locBKBNetDetail.Nr.Length = 4 Then
                                Dim mychararray() As Char
                                mychararray = locBKBNetDetail.Nr.ToCharArray()
                                For mychar As Integer = 0 To mychararray.Length - 1
                                    If Not Char.IsDigit(mychararray(mychar)) Then
                                        locNrIsPureNumeric = False
                                        Exit For
                                    End If
                                Next
                                '###########################################################
                                If locNrIsPureNumeric Then
                                    ' Parse cannot fail here: all four characters were just
                                    ' checked to be digits.
                                    Dim locNewNr As Integer = (Int32.Parse(locBKBNetDetail.Nr)) + 1
                                    If locNewNr > Int32.Parse(locPositionNr) Then
                                        ' 9999 yields "10000". Later proposals skip that value
                                        ' because it no longer has four digits.
                                        locPositionNr = locNewNr.ToString.PadLeft(4, "0"c)
                                    End If
                                End If
                                '###########################################################
                            Else
                                locNrIsPureNumeric = False
                            End If
                        End If
                    Next
                    '# Ende Jetzt hier noch eine positionsnummer vorschlagen
                    '################################################################################################################################################################################################
                Else
                    ' The number as given is kept, so each retry appends a new suffix to it rather
                    ' than to the previous attempt.
                    Dim locOrgPositionNr As String = locPositionNr
                    Dim locDoIt2 As Boolean = False
                    Dim locLfdNumAdrs As Integer = 0
                    Dim myCollectionOfDirectChildsBKBNetDetail As Collection = getAllDirectChildsBKBNetDetail(locParentDetail)
                    ' A given number that a sibling position already holds gets "_1", "_2" and so
                    ' on appended until it is unique. Example: if "0005" and "0005_1" are taken,
                    ' the result is "0005_2".
                    While locDoIt2 = False
                        locLfdNumAdrs += 1
                        locDoIt2 = True
                        For Each locBKBNetDetail As cKoBKBNetDetail In myCollectionOfDirectChildsBKBNetDetail
                            If locBKBNetDetail.DetailIsPOSITION Then
                                If locBKBNetDetail.Nr = locPositionNr Then
                                    ' Each clash retries with the next suffix on the original
                                    ' number and rescans all siblings. The loop ends only after a
                                    ' pass with no clash.
                                    locPositionNr = locOrgPositionNr & "_" & locLfdNumAdrs.ToString
                                    locDoIt2 = False
                                End If
                            End If
                        Next
                    End While
                    ' Positionsnummern versuchen zu setzen
                    '################################################################################################################
                End If
                ' POSITION
                '################################################################################################################################################################################
                locNewPositionsDetail = New cKoBKBNetDetail
                ' The new entry is written to the same file and net as the inserts above. Its type
                ' is fixed to POSITION below.
                locNewPositionsDetail.FullDatabaseName = DBNameOfDetail
                locNewPositionsDetail.KoID = ID
                locNewPositionsDetail.KoBKBNetParent = Me
                locNewPositionsDetail.Kennung = "FRENR"
                locNewPositionsDetail.ParentID = parParentBKBNetDetailID
                locNewPositionsDetail.HierStufe = locParentDetail.HierStufe + 1
                locNewPositionsDetail.Nr = locPositionNr
                locNewPositionsDetail.Bezeichnung = parPositionBez
                locNewPositionsDetail.MWSt = MWStLosBauFre
                ' The POSITION type is what later numbering, renumbering and the refusal rule
                ' above look at.
                locNewPositionsDetail.FRENRTyp = "POSITION"
                '###############################################################
                locNewPositionsDetail.Langtext = parPositionLangtext
                locNewPositionsDetail.LBNr = parPositionLBNr
                locNewPositionsDetail.AKSNr = parPositionAKSNr
                locNewPositionsDetail.DIN81Nr = parPositionDIN81Nr
                locNewPositionsDetail.DIN93Nr = parPositionDIN93Nr
                locNewPositionsDetail.DIN06Nr = parPositionDIN06Nr
                locNewPositionsDetail.DIN18Nr = parPositionDIN18Nr
                locNewPositionsDetail.DINFreiNr = parPositionDINFREINr
                locNewPositionsDetail.EP = parPreis
                locNewPositionsDetail.EPFaktor = 1
                ' EPZuschlag starts at EP, with EPFaktor set to 1.
                locNewPositionsDetail.EPZuschlag = locNewPositionsDetail.EP
                locNewPositionsDetail.TextQuelle = parPositionTextQuelle
                '###############################################################
                locNewPositionsDetail.LfdNr = locLfdNr
                locNewPositionsDetail.Dimension = parDimension
                locNewPositionsDetail.Menge = parMenge
                ' The estimate is preset only when both quantity and price are nonzero. Example:
                ' 12.5 × 40 gives 500.
                If Not locNewPositionsDetail.Menge = 0 And _
                    locNewPositionsDetail.EP <> 0 Then
                    locNewPositionsDetail.GPSchaetz = locNewPositionsDetail.Menge * locNewPositionsDetail.EP
                End If
                ' A missing PosTyp is stored as an empty string.
                If Not parPosTyp Is Nothing Then
                    locNewPositionsDetail.PosTyp = parPosTyp
                Else
                    locNewPositionsDetail.PosTyp = ""
                End If

                Dim myTextQuelleHistory As String = ""
                ' Without a source list, the history is stored as an empty string.
                If Not parCollOfTextQuellen Is Nothing Then
                    myTextQuelleHistory = cKoBKBNetDetail.GetXMLStringOfCollectionOfTextquellen(parCollOfTextQuellen)
                End If
                locNewPositionsDetail.TextQuelleHistory = myTextQuelleHistory

                '###############################################################
                Me.AddBKBNetDetail(locNewPositionsDetail)
            Else
                ' A refused insert returns the parent detail itself, not Nothing. Callers must
                ' compare the result with the parent to see whether anything was inserted.
                locNewPositionsDetail = locParentDetail
            End If
        End If

        Return locNewPositionsDetail
    End Function
    ''' <summary>
    ''' Reads the database, not the collection. Returns 0 when no sibling has a nonzero LfdNr.
    ''' </summary>
    Public Function GetMINDetailLfdNrOfParentNot0(ByVal parKoBKBNetDetailParent As cKoBKBNetDetail) As Double
        Dim locSQL As String = ""
        Dim locObjMinimum As Object = Nothing
        ' A missing parent shows a message and gives 0. Callers treat 0 like "no numbered sibling"
        ' and answer with LfdNr 1.
        If parKoBKBNetDetailParent Is Nothing Then
            MsgBox("cKoBKBNet.GetMINDetailLfdNrOfParentNot0: Der Parameter (parKoBKBNetDetailParent) darf nicht Nothing sein!!!", MsgBoxStyle.SystemModal, "Should not appear")
            Return 0
        End If
        ' Siblings of every kind count, not only positions.
        locSQL = "SELECT MIN(LfdNr) AS MINLfdNr FROM BKBNetDetail WHERE KoID = " & ID.ToString & " "
        locSQL &= "AND ParentID = " & parKoBKBNetDetailParent.ID.ToString & " "
        locSQL &= "AND LfdNr <> 0 "   'Hier 20.10.2023: Bauproben Raster

        ' An aggregate query returns one row even when no row matches. Its value is then DBNull,
        ' handled below.
        locObjMinimum = BPDBEngine.SetUpSELECT(parKoBKBNetDetailParent.FullDatabaseName, locSQL).Item(0).Item("MINLfdNr".ToUpper)
        If IsDBNull(locObjMinimum) Then
            Return 0
        Else
            Return CType(locObjMinimum, Double)
        End If
    End Function

    ''' <summary>
    ''' Only lots and Bauteile are checked; every other kind returns False. The check covers direct
    ''' children only.
    ''' </summary>
    Private Function IsLOSbzwBTNrSchonVorhanden(ByVal parKennung As String, _
                                        ByVal parLOSbzwBTNr As String, _
                                        ByVal parParent As cKoBKBNetDetail) _
                                            As Boolean
        Dim locBool As Boolean = False
        Dim locCharKennung As String = parKennung
        Select Case locCharKennung
            Case "LOSNR", "BAUNR"
                'go on
            Case Else
                ' Cost groups, free entries and the project return False here without looking at
                ' any child.
                Return locBool
        End Select

        Dim locCollChilds As Collection = getAllDirectChildsBKBNetDetail(parParent)
        For Each locChild As cKoBKBNetDetail In locCollChilds
            ' Both Kennung and Nr must match, so a lot and a Bauteil may share a number.
            If locChild.Kennung = parKennung AndAlso _
                locChild.Nr = parLOSbzwBTNr Then
                Return True
            End If
        Next

        Return locBool
    End Function
    ''' <summary>
    ''' Same proposal rule as insPosition: returns the next free four-digit number, not the highest
    ''' existing one.
    ''' </summary>
    Private Function getHighestPosNrOfParent(ByVal parParent As cKoBKBNetDetail) As String
        ' Starting at "0001" hands that number to a parent that has no four-digit numeric
        ' position.
        Dim locPositionNr As String = "0001"
        ' Hier wird eine positionsnummer vorgeschlagen

        Dim locCollOfChilds As Collection = getAllDirectChildsBKBNetDetail(parParent)
        For Each locBKBNetDetail As cKoBKBNetDetail In locCollOfChilds
            If locBKBNetDetail.Kennung = "FRENR" And _
                locBKBNetDetail.FRENRTyp = "POSITION" Then
                Dim locNrIsPureNumeric As Boolean = True
                If locBKBNetDetail.Nr.Length = 4 Then
                    Dim mychararray() As Char
                    mychararray = locBKBNetDetail.Nr.ToCharArray()
                    For mychar As Integer = 0 To mychararray.Length - 1
                        If Not Char.IsDigit(mychararray(mychar)) Then
                            locNrIsPureNumeric = False
                            Exit For
                        End If
                    Next
                    '###########################################################
                    If locNrIsPureNumeric Then
                        Dim locNewNr As Integer = (Int32.Parse(locBKBNetDetail.Nr)) + 1
                        If locNewNr > Int32.Parse(locPositionNr) Then
                            locPositionNr = locNewNr.ToString.PadLeft(4, "0"c)
                        End If
                    End If
                    '###########################################################
                Else
                    locNrIsPureNumeric = False
                End If
            End If
        Next

        Return locPositionNr
    End Function
    Public Sub NeuNummerierenPositionen(ByVal locParentBKBNetDetail As cKoBKBNetDetail)
        ' Positions come from the database ordered by LfdNr. Only those also held in the
        ' collection are returned.
        Dim locCollOfChilds As Collection = getAllDirectChildsBKBNetDetailPositionen(locParentBKBNetDetail)
        Dim locPreFixZum0001999Abbauen As String = "RABI_FOR_NEW_NUMBERING_"
        ' Two passes are needed. The first moves every number out of the 0001-style range, so the
        ' second never writes a number still held by a sibling that has not been renumbered yet.
        For Each locPosition As cKoBKBNetDetail In locCollOfChilds
            locPosition.Nr = locPreFixZum0001999Abbauen & locPosition.Nr
            ' Each position is saved in both passes, so n positions cost 2n saves.
            locPosition.Speichern()
        Next
        Dim locCTR As Integer = 0
        ' The new numbers follow the LfdNr order returned from the database. Example: three
        ' positions in LfdNr order numbered 0004, 0001, 0009 become 0001, 0002, 0003.
        For Each locPosition As cKoBKBNetDetail In locCollOfChilds
            locCTR += 1
            ' From the 10000th position on, the number has five digits, and later proposals ignore
            ' it.
            Dim locNewPosNr As String = locCTR.ToString.PadLeft(4, "0"c)
            locPosition.Nr = locNewPosNr
            locPosition.Speichern()
        Next
    End Sub
    Private Sub insKostengruppenRekursiv(ByVal parNodeParent As TreeNode, _
                                         ByVal parParentBKBNetDetailID As Integer, _
                                         ByVal parIDStrFirstHierarchieToTake As String, _
                                         ByVal parBisStufeToTake As Long, _
                                         ByVal parAktStufe As Long)
        Dim locDoPositionLevel As Boolean = True
        ' With a limit of 0 or less, every level is taken. Example: a limit of 2 takes levels 1
        ' and 2 and stops before level 3.
        If parBisStufeToTake > 0 Then
            locDoPositionLevel = parAktStufe <= parBisStufeToTake
        End If
        If locDoPositionLevel Then
            Dim locIDStrFirstHierarchieToTake As String = ""
            ' The first-level filter is a comma-separated ID list, wrapped in commas so that
            ' matching is exact. Example: "12,15" becomes ",12,15,", and ",12," does not match ID
            ' 112. Deeper levels take every child.
            If parAktStufe = 1 AndAlso _
                Not parIDStrFirstHierarchieToTake = "" Then
                locIDStrFirstHierarchieToTake = parIDStrFirstHierarchieToTake
                If Not locIDStrFirstHierarchieToTake.StartsWith(",") Then
                    locIDStrFirstHierarchieToTake = "," & locIDStrFirstHierarchieToTake
                End If
                If Not locIDStrFirstHierarchieToTake.EndsWith(",") Then
                    locIDStrFirstHierarchieToTake &= ","
                End If
            End If
            For Each locNodeChild As TreeNode In parNodeParent.Nodes
                Dim locTakeTheEntryAnyhow As Boolean = True
                System.Windows.Forms.Application.DoEvents()
                ' The tags of template nodes must be cKoKostenGrpDetail.
                Dim mySingleTreeNodeKoKostenGrpDetail As cKoKostenGrpDetail = CType(locNodeChild.Tag, cKoKostenGrpDetail)
                If parAktStufe = 1 AndAlso _
                    Not locIDStrFirstHierarchieToTake = "" AndAlso _
                    Not locIDStrFirstHierarchieToTake.Contains("," & mySingleTreeNodeKoKostenGrpDetail.ID & ",") Then
                    ' At level 1, a group that is not listed is skipped together with its whole
                    ' subtree.
                    locTakeTheEntryAnyhow = False
                End If
                If locTakeTheEntryAnyhow Then
                    Dim locNewDetail As New cKoBKBNetDetail
                    locNewDetail.FullDatabaseName = DBNameOfDetail
                    locNewDetail.KoID = ID
                    locNewDetail.KoBKBNetParent = Me
                    locNewDetail.Kennung = "DINNR"
                    locNewDetail.ParentID = parParentBKBNetDetailID
                    ' Nr, Bezeichnung and MWSt come from the template group. AddBKBNetDetail tries
                    ' Laden first, so a matching stored record is reused instead of a new one
                    ' being created.
                    locNewDetail.Nr = mySingleTreeNodeKoKostenGrpDetail.DINNummer
                    locNewDetail.Bezeichnung = mySingleTreeNodeKoKostenGrpDetail.Bezeichnung
                    locNewDetail.MWSt = mySingleTreeNodeKoKostenGrpDetail.MWSt

                    ' The new ID is only known after this call, and the next level needs it as
                    ' ParentID.
                    Me.AddBKBNetDetail(locNewDetail)

                    ' The filter string is passed on unchanged. It takes effect only at level 1.
                    insKostengruppenRekursiv(locNodeChild, _
                                             locNewDetail.ID, _
                                             parIDStrFirstHierarchieToTake, _
                                             parBisStufeToTake, _
                                             parAktStufe + 1)
                    '###################################################################################################
                End If
            Next
        End If
    End Sub
    Public Function copyAst(ByVal parKoBKBNetDetailQuelle As cKoBKBNetDetail, _
                             ByVal parKoBKBNetDetailZiel As cKoBKBNetDetail, _
                             ByVal parNurStruktur As Boolean) _
                                 As cKoBKBNetDetail
        Dim locNewParentKoBKBNetDetail As cKoBKBNetDetail = Nothing
        ' Every refusal returns Nothing, so a caller tells success by a result other than Nothing.
        If parKoBKBNetDetailQuelle Is Nothing Then
            Return locNewParentKoBKBNetDetail
        ElseIf parKoBKBNetDetailZiel Is Nothing Then
            Return locNewParentKoBKBNetDetail
        ElseIf parKoBKBNetDetailQuelle.KoBKBNetParent.ID = parKoBKBNetDetailZiel.KoBKBNetParent.ID And _
               parKoBKBNetDetailQuelle.ID = parKoBKBNetDetailZiel.ID Then
            ' Copying onto itself needs both the same net ID and the same detail ID. Equal detail
            ' IDs in two nets are allowed.
            Return locNewParentKoBKBNetDetail    'Hier darf nicht auf sich selbst kopiert werden
        Else
            Dim myKeyQuelle As String = "D" & parKoBKBNetDetailQuelle.ID
            ' Source and target nodes are found in their own nets' trees, so a copy may cross
            ' nets. Each must be in its tree, or Find(...)(0) throws.
            Dim myNodeQuelle As TreeNode = parKoBKBNetDetailQuelle.KoBKBNetParent.TvDetailTree.Nodes.Find(myKeyQuelle, True)(0)
            Dim myKeyZiel As String = "D" & parKoBKBNetDetailZiel.ID
            Dim myNodeZiel As TreeNode = parKoBKBNetDetailZiel.KoBKBNetParent.TvDetailTree.Nodes.Find(myKeyZiel, True)(0)
            '#################################################################################################################
            Dim myNodeOfZiel As TreeNode = Nothing
            ' Find on the source subtree throws when the target key is absent. That is the normal
            ' case: only a target inside the source's own branch is found, and copying into it is
            ' refused.
            Try
                myNodeOfZiel = myNodeQuelle.Nodes.Find(myKeyZiel, True)(0)
            Catch ex As Exception
            End Try
            If myNodeOfZiel Is Nothing = False Then
                Return locNewParentKoBKBNetDetail
            End If
            '#################################################################################################################
            Dim locNewLOSbzwBTNr As String = ""
            Dim locNewLOSbzwBTBez As String = ""
            ' Only lots and Bauteile are checked, against the target's direct children.
            If IsLOSbzwBTNrSchonVorhanden(parKoBKBNetDetailQuelle.Kennung, _
                                         parKoBKBNetDetailQuelle.Nr, _
                                         parKoBKBNetDetailZiel) Then
                MsgBox(Trt("Nummer schon vorhanden.") & " " & Trt("Verschieben nicht möglich."), MsgBoxStyle.Information, Trt("Verschiebeaktion"))
                Return locNewParentKoBKBNetDetail
            End If
            If parKoBKBNetDetailQuelle.Kennung = "DINNR" Then
                ' Loading a clone with ID 0 under the target looks for the same cost group there.
                ' An ID above 0 afterwards is taken as "already present in the target".
                Dim locKoBKBNetDetailToTestQuelle As cBaseBKBNetDetail = parKoBKBNetDetailQuelle.Clone
                locKoBKBNetDetailToTestQuelle.FullDatabaseName = parKoBKBNetDetailZiel.FullDatabaseName
                locKoBKBNetDetailToTestQuelle.ID = 0
                locKoBKBNetDetailToTestQuelle.ParentID = parKoBKBNetDetailZiel.ID
                locKoBKBNetDetailToTestQuelle.Laden()
                If locKoBKBNetDetailToTestQuelle.ID > 0 Then
                    Dim locResult As MsgBoxResult = MsgBox(Trt("Kostengruppe") & " '" & _
                                                            parKoBKBNetDetailQuelle.Nr & _
                                                            "' " & Trt("im Ziel schon vorhanden.") & _
                                                            Trt("Soll überschrieben werden?"), _
                                                            MsgBoxStyle.YesNo Or MsgBoxStyle.Question, _
                                                            Trt("Kopieren"))
                    If locResult = MsgBoxResult.Yes Then
                        ' Overwriting with a group that has neither budget nor estimate needs a
                        ' second confirmation.
                        If parKoBKBNetDetailQuelle.GPBudget = 0 And parKoBKBNetDetailQuelle.GPSchaetz = 0 Then
                            Dim locResult2 As MsgBoxResult = MsgBox(Trt("Kostengruppe") & " '" & _
                                                        parKoBKBNetDetailQuelle.Nr & _
                                                        "' " & Trt("hat weder Budget noch Schätzwert.") & _
                                                        Trt("Trotzdem überschrieben ?"), _
                                                        MsgBoxStyle.YesNo Or MsgBoxStyle.Question, _
                                                        Trt("Kopieren"))
                            If Not locResult2 = MsgBoxResult.Yes Then
                                Return locNewParentKoBKBNetDetail
                            End If
                        End If
                        ' The existing group is deleted with recalculation switched off. Sums are
                        ' recalculated once after the copy.
                        bNoNewCalc = True
                        Me.delKostengruppen(locKoBKBNetDetailToTestQuelle.ID)
                        bNoNewCalc = False
                    Else
                        Return locNewParentKoBKBNetDetail
                    End If
                End If
            End If
            ' False selects AddBKBNetDetail for every copied node.
            Dim locbEigenUeberschreibt As Boolean = False
            ' Empty number and text keep the source's own lot or Bauteil number and text.
            locNewParentKoBKBNetDetail = copyAstRekursiv(locNewLOSbzwBTNr, locNewLOSbzwBTBez, myNodeQuelle, myNodeZiel, parNurStruktur, False, locbEigenUeberschreibt)
            ' The target's children are read after the copy, so they include the new entry
            ' whenever one was made.
            Dim mycoll As Hashtable = parKoBKBNetDetailZiel.KoBKBNetParent.getBKBDetailColOf(parKoBKBNetDetailZiel.ID)
            ' NewCalc on any one child recalculates the target and everything above it, so one
            ' child is enough.
            For Each mySingleBKBNetDetail As cKoBKBNetDetail In mycoll.Values
                parKoBKBNetDetailZiel.KoBKBNetParent.NewCalc(mySingleBKBNetDetail, "GPBudget")
                parKoBKBNetDetailZiel.KoBKBNetParent.NewCalc(mySingleBKBNetDetail, "GPSchaetz")
                Exit For
            Next
            Return locNewParentKoBKBNetDetail
        End If
    End Function
    Public Sub moveAst(ByVal parKoBKBNetDetailQuelle As cKoBKBNetDetail, _
                         ByVal parKoBKBNetDetailZiel As cKoBKBNetDetail, _
                         ByVal parPrecessorBKBNetDetailID As Long, _
                         ByVal parSuccessorBKBNetDetailID As Long)
        ' Same guards as copyAst. A refused move does nothing and shows nothing.
        If (Not parKoBKBNetDetailQuelle Is Nothing) AndAlso _
            (Not parKoBKBNetDetailZiel Is Nothing) AndAlso _
            Not (parKoBKBNetDetailQuelle.KoBKBNetParent.ID = parKoBKBNetDetailZiel.KoBKBNetParent.ID And _
                parKoBKBNetDetailQuelle.ID = parKoBKBNetDetailZiel.ID) Then
            Dim myKeyQuelle As String = "D" & parKoBKBNetDetailQuelle.ID
            Dim myNodeQuelle As TreeNode = parKoBKBNetDetailQuelle.KoBKBNetParent.TvDetailTree.Nodes.Find(myKeyQuelle, True)(0)
            Dim myKeyZiel As String = "D" & parKoBKBNetDetailZiel.ID
            Dim myNodeZiel As TreeNode = parKoBKBNetDetailZiel.KoBKBNetParent.TvDetailTree.Nodes.Find(myKeyZiel, True)(0)
            '#################################################################################################################
            Dim myNodeOfZiel As TreeNode = Nothing
            Try
                ' As in copyAst, a failing Find is the normal case here. The move goes ahead only
                ' when the target is not inside the source branch.
                myNodeOfZiel = myNodeQuelle.Nodes.Find(myKeyZiel, True)(0)
            Catch ex As Exception
            End Try
            If myNodeOfZiel Is Nothing Then
                ' The old parent is read before ParentID changes; it is needed afterwards to
                ' recalculate the place the branch left.
                Dim myOldParent As cKoBKBNetDetail = CType(parKoBKBNetDetailQuelle.KoBKBNetParent.KoBKBNetDetailCol.Item("D" & parKoBKBNetDetailQuelle.ParentID.ToString), cKoBKBNetDetail)
                ' Free entries get a new LfdNr from the given neighbours, whether or not the
                ' parent changes. Example: neighbours at 2 and 3 give 2.5.
                If parKoBKBNetDetailQuelle.Kennung = "FRENR" Then
                    Dim locLfdNr As Double = 0
                    Dim locPreviousDetail As cKoBKBNetDetail = Nothing
                    If parPrecessorBKBNetDetailID > 0 Then
                        locPreviousDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parPrecessorBKBNetDetailID), cKoBKBNetDetail)
                    End If
                    Dim locNextDetail As cKoBKBNetDetail = Nothing
                    If parSuccessorBKBNetDetailID > 0 Then
                        locNextDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parSuccessorBKBNetDetailID), cKoBKBNetDetail)
                    End If
                    ' Unlike insPosition, zero LfdNr neighbours get no special handling here.
                    If locPreviousDetail Is Nothing And locNextDetail Is Nothing Then
                        locLfdNr = 1
                    ElseIf Not locPreviousDetail Is Nothing And locNextDetail Is Nothing Then
                        ' Example: a predecessor at 4 with no successor gives 5.
                        locLfdNr = locPreviousDetail.LfdNr + 1
                    ElseIf locPreviousDetail Is Nothing And Not locNextDetail Is Nothing Then
                        locLfdNr = locNextDetail.LfdNr / 2
                    ElseIf Not locPreviousDetail Is Nothing And Not locNextDetail Is Nothing Then
                        locLfdNr = (locPreviousDetail.LfdNr + locNextDetail.LfdNr) / 2
                    End If
                    parKoBKBNetDetailQuelle.LfdNr = locLfdNr

                    ' Moving to another parent gives a position the next free number there.
                    ' Reordering under the same parent keeps its number and changes only LfdNr.
                    If parKoBKBNetDetailQuelle.ParentID <> parKoBKBNetDetailZiel.ID Then
                        If parKoBKBNetDetailQuelle.FRENRTyp = "POSITION" Then
                            ' A heading or other free entry keeps its Nr on the new parent. Only
                            ' positions are renumbered.
                            parKoBKBNetDetailQuelle.Nr = getHighestPosNrOfParent(parKoBKBNetDetailZiel)
                        End If
                        parKoBKBNetDetailQuelle.ParentID = parKoBKBNetDetailZiel.ID
                    End If
                ElseIf parKoBKBNetDetailQuelle.Kennung = "LOSNR" Or _
                        parKoBKBNetDetailQuelle.Kennung = "BAUNR" Then
                    ' Lots and Bauteile keep their LfdNr and number. Only ParentID changes, and
                    ' only after the duplicate-number check.
                    If parKoBKBNetDetailQuelle.ParentID <> parKoBKBNetDetailZiel.ID Then

                        If IsLOSbzwBTNrSchonVorhanden(parKoBKBNetDetailQuelle.Kennung, _
                                              parKoBKBNetDetailQuelle.Nr, _
                                              parKoBKBNetDetailZiel) Then
                            MsgBox(Trt("Nummer schon vorhanden.") & " " & Trt("Verschieben nicht möglich."), MsgBoxStyle.Information, Trt("Verschiebeaktion"))
                            Exit Sub
                        End If

                        parKoBKBNetDetailQuelle.ParentID = parKoBKBNetDetailZiel.ID
                    End If
                ElseIf parKoBKBNetDetailQuelle.Kennung = "DINNR" Then
                    ' Same check and overwrite confirmation as in copyAst, done before the group
                    ' changes its parent.
                    If parKoBKBNetDetailQuelle.ParentID <> parKoBKBNetDetailZiel.ID Then
                        Dim locKoBKBNetDetailToTestQuelle As cBaseBKBNetDetail = parKoBKBNetDetailQuelle.Clone
                        locKoBKBNetDetailToTestQuelle.FullDatabaseName = parKoBKBNetDetailZiel.FullDatabaseName
                        locKoBKBNetDetailToTestQuelle.ID = 0
                        locKoBKBNetDetailToTestQuelle.ParentID = parKoBKBNetDetailZiel.ID
                        locKoBKBNetDetailToTestQuelle.Laden()
                        If locKoBKBNetDetailToTestQuelle.ID > 0 Then
                            Dim locResult As MsgBoxResult = MsgBox(Trt("Kostengruppe") & " '" & _
                                                                    parKoBKBNetDetailQuelle.Nr & _
                                                                    "' " & Trt("im Ziel schon vorhanden.") & _
                                                                    Trt("Soll überschrieben werden?"), _
                                                                    MsgBoxStyle.YesNo Or MsgBoxStyle.Question, _
                                                                    Trt("Verschieben"))
                            If locResult = MsgBoxResult.Yes Then
                                If parKoBKBNetDetailQuelle.GPBudget = 0 And parKoBKBNetDetailQuelle.GPSchaetz = 0 Then
                                    Dim locResult2 As MsgBoxResult = MsgBox(Trt("Kostengruppe") & " '" & _
                                                                parKoBKBNetDetailQuelle.Nr & _
                                                                "' " & Trt("hat weder Budget noch Schätzwert.") & _
                                                                Trt("Trotzdem überschrieben ?"), _
                                                                MsgBoxStyle.YesNo Or MsgBoxStyle.Question, _
                                                                Trt("Verschieben"))
                                    If Not locResult2 = MsgBoxResult.Yes Then
                                        Exit Sub
                                    End If
                                End If
                                bNoNewCalc = True
                                Me.delKostengruppen(locKoBKBNetDetailToTestQuelle.ID)
                                bNoNewCalc = False
                            Else
                                Exit Sub
                            End If
                        End If
                        '-----------------------------------------------------------------------------------------------------------------------------------------------------------
                        parKoBKBNetDetailQuelle.ParentID = parKoBKBNetDetailZiel.ID
                    End If
                End If
                ' Saving writes the new ParentID, and for free entries also the new LfdNr and
                ' number.
                parKoBKBNetDetailQuelle.Speichern()
                ' The whole tree is rebuilt from the collection, because the moved node's tree
                ' position changes with its ParentID.
                fillTreeByColl()
                '########################################################################################################################
                Dim locCalcBudgetSumOfParZiel As Decimal = 0
                ' The target's budget is raised to the sum of its children when that sum is
                ' higher, and the increase is taken off the old parent. Example: a target at 1000
                ' whose children now sum to 1300 becomes 1300, and the old parent's budget drops
                ' by 300.
                Dim locGPBudgetZiel As Decimal = parKoBKBNetDetailZiel.GPBudget
                Dim locCollChilds As Hashtable = parKoBKBNetDetailZiel.KoBKBNetParent.getBKBDetailColOf(parKoBKBNetDetailZiel.ID)
                '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
                If locCollChilds.Count > 0 Then
                    locCalcBudgetSumOfParZiel = 0
                    Dim locDoItalways As Boolean = True
                    For Each mySingleDet As cKoBKBNetDetail In locCollChilds.Values
                        locCalcBudgetSumOfParZiel += mySingleDet.GPBudget
                        If locDoItalways Then
                            ' The estimate is recalculated once, through the first child found.
                            myOldParent.KoBKBNetParent.NewCalc(mySingleDet, "GPSchaetz")
                            locDoItalways = False
                        End If
                    Next
                End If

                Dim locBudgetSumOfChilds As Decimal = locGPBudgetZiel
                If locCalcBudgetSumOfParZiel > locGPBudgetZiel Then
                    locBudgetSumOfChilds = locCalcBudgetSumOfParZiel
                    parKoBKBNetDetailZiel.GPBudget = locBudgetSumOfChilds
                    parKoBKBNetDetailZiel.Speichern()
                End If

                ' The delta is 0 when the target keeps its own budget, and then the old parent is
                ' not touched here.
                Dim locDelta As Decimal = locBudgetSumOfChilds - locGPBudgetZiel
                If Not locDelta = 0 Then
                    myOldParent.GPBudget -= locDelta
                    myOldParent.Speichern()
                End If
                '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 

                locCollChilds = myOldParent.KoBKBNetParent.getBKBDetailColOf(myOldParent.ID)
                ' While the old parent still has children, one NewCalc through any of them
                ' recalculates it. Otherwise its estimate is reset to 0, it is no longer marked as
                ' computed, and it is recalculated from its own parent.
                If locCollChilds.Count > 0 Then
                    For Each mySingleDet As cKoBKBNetDetail In locCollChilds.Values
                        myOldParent.KoBKBNetParent.NewCalc(mySingleDet, "GPBudget")
                        myOldParent.KoBKBNetParent.NewCalc(mySingleDet, "GPSchaetz")
                        Exit For
                    Next
                Else
                    myOldParent.GPSchaetz = 0
                    myOldParent.GPSchaetzErrechnet = False
                    myOldParent.Speichern()
                    myOldParent.KoBKBNetParent.NewCalc(myOldParent, "GPBudget")
                    myOldParent.KoBKBNetParent.NewCalc(myOldParent, "GPSchaetz")
                End If
            End If
        End If
    End Sub
    Private Function copyAstRekursiv(ByVal parNewLOSbzwBTNr As String, _
                                     ByVal parNewLOSbzwBTBez As String, _
                                     ByVal parNodeQuelle As TreeNode, _
                                     ByVal parNodeZiel As TreeNode, _
                                     ByVal parNurStruktur As Boolean, _
                                     ByVal parRecursivAufgerufen As Boolean, _
                                     ByVal parUeberschreibePropertiesWennDa As Boolean) _
                                         As cKoBKBNetDetail
        ' Returns the new copy of the top node. It returns Nothing when the source is a cost group
        ' and parNurStruktur is set.
        Dim locParentOrNothingOfNewNode As cKoBKBNetDetail = Nothing
        Dim myKoBKBNetDetailQuelle As cKoBKBNetDetail = CType(parNodeQuelle.Tag, cKoBKBNetDetail)
        Dim myKoBKBNetDetailZiel As cKoBKBNetDetail = CType(parNodeZiel.Tag, cKoBKBNetDetail)
        ' With parNurStruktur, cost groups and their whole branch are left out of the copy.
        If parNurStruktur AndAlso myKoBKBNetDetailQuelle.Kennung = "DINNR" Then
            Return locParentOrNothingOfNewNode
        End If

        System.Windows.Forms.Application.DoEvents()
        Dim locNewKoBKBNetDetail As New cKoBKBNetDetail
        locParentOrNothingOfNewNode = locNewKoBKBNetDetail
        ' The copy takes its file, KoID and net from the target, so it lands in the target's net.
        locNewKoBKBNetDetail.FullDatabaseName = myKoBKBNetDetailZiel.FullDatabaseName
        locNewKoBKBNetDetail.KoID = myKoBKBNetDetailZiel.KoID
        locNewKoBKBNetDetail.KoBKBNetParent = myKoBKBNetDetailZiel.KoBKBNetParent
        ' The copy is placed directly under the target, one HierStufe below it.
        locNewKoBKBNetDetail.ParentID = myKoBKBNetDetailZiel.ID
        locNewKoBKBNetDetail.HierStufe = myKoBKBNetDetailZiel.HierStufe + 1
        locNewKoBKBNetDetail.Kennung = myKoBKBNetDetailQuelle.Kennung
        Dim locNewNr As String = myKoBKBNetDetailQuelle.Nr
        Dim locNewBez As String = myKoBKBNetDetailQuelle.Bezeichnung
        locNewKoBKBNetDetail.Menge = myKoBKBNetDetailQuelle.Menge
        locNewKoBKBNetDetail.Dimension = myKoBKBNetDetailQuelle.Dimension
        locNewKoBKBNetDetail.DimIsKenngroesse = myKoBKBNetDetailQuelle.DimIsKenngroesse
        locNewKoBKBNetDetail.EP = myKoBKBNetDetailQuelle.EP
        locNewKoBKBNetDetail.Aktualisierung = Now
        locNewKoBKBNetDetail.MWSt = myKoBKBNetDetailQuelle.MWSt
        locNewKoBKBNetDetail.FRENRTyp = myKoBKBNetDetailQuelle.FRENRTyp
        locNewKoBKBNetDetail.Langtext = myKoBKBNetDetailQuelle.Langtext
        locNewKoBKBNetDetail.LBNr = myKoBKBNetDetailQuelle.LBNr
        locNewKoBKBNetDetail.DIN81Nr = myKoBKBNetDetailQuelle.DIN81Nr
        locNewKoBKBNetDetail.DIN93Nr = myKoBKBNetDetailQuelle.DIN93Nr
        locNewKoBKBNetDetail.DIN06Nr = myKoBKBNetDetailQuelle.DIN06Nr
        locNewKoBKBNetDetail.DIN18Nr = myKoBKBNetDetailQuelle.DIN18Nr
        locNewKoBKBNetDetail.DINFreiNr = myKoBKBNetDetailQuelle.DINFreiNr
        locNewKoBKBNetDetail.EPFaktor = myKoBKBNetDetailQuelle.EPFaktor
        locNewKoBKBNetDetail.AKSNr = myKoBKBNetDetailQuelle.AKSNr
        locNewKoBKBNetDetail.TextQuelle = myKoBKBNetDetailQuelle.TextQuelle
        locNewKoBKBNetDetail.TextQuelleHistory = myKoBKBNetDetailQuelle.TextQuelleHistory
        locNewKoBKBNetDetail.PosTyp = myKoBKBNetDetailQuelle.PosTyp
        ' Budget, estimate and their computed flags are copied as they are. copyAst recalculates
        ' once the whole branch is in place.
        locNewKoBKBNetDetail.GPBudget = myKoBKBNetDetailQuelle.GPBudget
        locNewKoBKBNetDetail.GPBudgetErrechnet = myKoBKBNetDetailQuelle.GPBudgetErrechnet
        locNewKoBKBNetDetail.GPSchaetz = myKoBKBNetDetailQuelle.GPSchaetz
        locNewKoBKBNetDetail.GPSchaetzErrechnet = myKoBKBNetDetailQuelle.GPSchaetzErrechnet
        ' Copies keep the source's LfdNr unless it is replaced below.
        Dim locLfdNr As Double = myKoBKBNetDetailQuelle.LfdNr

        ' Only the top-level position of a copy is placed before the target's first child and gets
        ' the next free number there. Nested positions keep their source LfdNr and number.
        If myKoBKBNetDetailQuelle.Kennung = "FRENR" And _
            myKoBKBNetDetailQuelle.FRENRTyp = "POSITION" And _
            Not parRecursivAufgerufen Then
            Dim locFirstChild As cKoBKBNetDetail = myKoBKBNetDetailZiel.KoBKBNetParent.GetFirstChild(myKoBKBNetDetailZiel)
            If locFirstChild Is Nothing Then
                locLfdNr = 1
            Else
                ' Half of the first child's LfdNr, in tree order, puts the copy ahead of all
                ' siblings. Example: a first child at 3 gives 1.5.
                locLfdNr = locFirstChild.LfdNr / 2
            End If
            locNewNr = getHighestPosNrOfParent(myKoBKBNetDetailZiel)
        ElseIf myKoBKBNetDetailQuelle.Kennung = "LOSNR" Or _
            myKoBKBNetDetailQuelle.Kennung = "BAUNR" Then
            ' Empty strings, as copyAst and the recursion pass them, keep the source's number and
            ' text.
            If Not parNewLOSbzwBTNr = "" Then
                locNewNr = parNewLOSbzwBTNr
            End If
            If Not parNewLOSbzwBTBez = "" Then
                locNewBez = parNewLOSbzwBTBez
            End If
        End If
        locNewKoBKBNetDetail.LfdNr = locLfdNr
        locNewKoBKBNetDetail.Nr = locNewNr
        locNewKoBKBNetDetail.Bezeichnung = locNewBez

        ' With the overwrite flag, AddBKBNetDetailTakeValues always saves. The plain add may
        ' instead reuse a matching stored record.
        If parUeberschreibePropertiesWennDa Then
            myKoBKBNetDetailZiel.KoBKBNetParent.AddBKBNetDetailTakeValues(locNewKoBKBNetDetail)
        Else
            myKoBKBNetDetailZiel.KoBKBNetParent.AddBKBNetDetail(locNewKoBKBNetDetail)
        End If

        ' The new ID is known only after the add, and the node key is built from it.
        Dim locKey As String = "D" & locNewKoBKBNetDetail.ID
        ' Find(...)(0) throws unless the add has put the new node under the target node.
        Dim locNewNodeZiel As TreeNode = parNodeZiel.Nodes.Find(locKey, True)(0)

        ' The source children can be enumerated while nodes are added because copyAst refuses a
        ' target inside the source branch. New nodes therefore never appear in the collection
        ' being enumerated.
        For Each mySingleQuelleTreeNodeChild As TreeNode In parNodeQuelle.Nodes
            copyAstRekursiv("", "", mySingleQuelleTreeNodeChild, locNewNodeZiel, parNurStruktur, True, parUeberschreibePropertiesWennDa)
        Next
        Return locParentOrNothingOfNewNode
    End Function
    Friend Sub getAllLeafsBKBNetDetailRekursiv(ByVal parNodeParent As TreeNode, ByVal parKeysCollection As Hashtable)
        ' A start node without children is itself returned. Hashtable.Add throws on a repeated
        ' key, so the same Hashtable cannot be filled twice from overlapping nodes.
        If parNodeParent.Nodes.Count = 0 Then
            ' Das ist ein letzter Zweig
            Dim mySingleTreeNodeKoBKBNetDetail As cKoBKBNetDetail = CType(parNodeParent.Tag, cKoBKBNetDetail)
            parKeysCollection.Add(parNodeParent.Name, mySingleTreeNodeKoBKBNetDetail)
        Else
            For Each mySingleTreeNode As TreeNode In parNodeParent.Nodes
                getAllLeafsBKBNetDetailRekursiv(mySingleTreeNode, parKeysCollection)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Collects the values entered by hand and nonzero. NewCalcAll recalculates from these as
    ''' starting points. An unknown column name shows a message once per detail.
    ''' </summary>
    Friend Sub getAllBKBNetDetail_ErrechnetFalse_WertNotNull(ByVal parSpalteToCalc As String, ByVal parKeysCollection As Hashtable)
        For Each locBKBNetDetail As cKoBKBNetDetail In KoBKBNetDetailCol.Values
            Dim mustTaken As Boolean = False
            ' ToUpper makes the column name case-insensitive, so "GPBudget" and "gpbudget" behave
            ' alike.
            Select Case parSpalteToCalc.ToUpper
                Case "GPBUDGET"
                    If locBKBNetDetail.GPBudgetErrechnet = False And _
                        locBKBNetDetail.GPBudget <> 0 Then
                        mustTaken = True
                    End If
                Case "GPSCHAETZ"
                    If locBKBNetDetail.GPSchaetzErrechnet = False And _
                        locBKBNetDetail.GPSchaetz <> 0 Then
                        mustTaken = True
                    End If
                Case Else
                    MsgBox("getAllBKBNetDetail_ErrechnetFalse_WertNotNull: Column -> '" & parSpalteToCalc & "' is unknown")
            End Select
            If mustTaken Then
                parKeysCollection.Add("D" & locBKBNetDetail.ID, locBKBNetDetail)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Takes a detail if either the budget or the estimate was entered by hand and is nonzero.
    ''' </summary>
    Friend Sub getAllBKBNetDetail_ErrechnetFalse_WertNotNull(ByVal parKeysCollection As Hashtable)
        ' Unlike the other overload, this one takes no column name, so it never shows the
        ' unknown-column message.
        For Each locBKBNetDetail As cKoBKBNetDetail In KoBKBNetDetailCol.Values
            Dim mustTaken As Boolean = False
            If locBKBNetDetail.GPBudgetErrechnet = False And _
                locBKBNetDetail.GPBudget <> 0 Then
                mustTaken = True
            End If
            If locBKBNetDetail.GPSchaetzErrechnet = False And _
                locBKBNetDetail.GPSchaetz <> 0 Then
                mustTaken = True
            End If
            If mustTaken Then
                parKeysCollection.Add("D" & locBKBNetDetail.ID, locBKBNetDetail)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Collects all descendants, without the start node, keyed by node name. Because the result is
    ''' a Hashtable, deletion loops over it run in no fixed order.
    ''' </summary>
    Friend Sub getAllChildsBKBNetDetailRekursiv(ByVal locNodeParent As TreeNode, _
                                                ByVal parKeysCollection As Hashtable)
        For Each locSingleTreeNodeOfParent As TreeNode In locNodeParent.Nodes
            Dim mySingleTreeNodeKoBKBNetDetail As cKoBKBNetDetail = CType(locSingleTreeNodeOfParent.Tag, cKoBKBNetDetail)
            ' Descendants are added after their own subtrees. The Hashtable does not keep that
            ' order.
            getAllChildsBKBNetDetailRekursiv(locSingleTreeNodeOfParent, parKeysCollection)
            parKeysCollection.Add(locSingleTreeNodeOfParent.Name, mySingleTreeNodeKoBKBNetDetail)
        Next
    End Sub
    Friend Sub getAllChildsBKBNetDetailRekursivOfKennung(ByVal parKennung As String, ByVal locNodeParent As TreeNode, _
                                                            ByVal parKeysCollection As Hashtable)
        ' The walk descends through every node, matching or not. A cost group under a Bauteil
        ' under a lot is therefore still found.
        For Each locSingleTreeNodeOfParent As TreeNode In locNodeParent.Nodes
            Dim mySingleTreeNodeKoBKBNetDetail As cKoBKBNetDetail = CType(locSingleTreeNodeOfParent.Tag, cKoBKBNetDetail)
            getAllChildsBKBNetDetailRekursivOfKennung(parKennung, locSingleTreeNodeOfParent, parKeysCollection)
            If mySingleTreeNodeKoBKBNetDetail.Kennung = parKennung Then
                parKeysCollection.Add(locSingleTreeNodeOfParent.Name, mySingleTreeNodeKoBKBNetDetail)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Order follows the Hashtable and is not fixed.
    ''' </summary>
    Friend Function getAllDirectChildsBKBNetDetail(ByVal locBKBNetDetail As cKoBKBNetDetail) As Collection
        Dim locDirectChildsCollection As New Collection
        ' Children are read from ParentID in the collection, so the result also holds entries
        ' whose nodes are missing from the tree.
        For Each locDetail As cKoBKBNetDetail In KoBKBNetDetailCol.Values
            If locDetail.ParentID = locBKBNetDetail.ID Then
                locDirectChildsCollection.Add(locDetail, "D" & locDetail.ID)
            End If
        Next

        Return locDirectChildsCollection
    End Function
    ''' <summary>
    ''' Ordered by LfdNr from the database. Only IDs that are also in the collection are returned.
    ''' </summary>
    Friend Function getAllDirectChildsBKBNetDetailPositionen(ByVal locBKBNetDetail As cKoBKBNetDetail) As Collection
        Dim locDirectChildsCollection As New Collection

        ' This reads the database, so the order follows the stored LfdNr, not the tree.
        Dim locSQL As String = "SELECT [ID] FROM BKBNetDetail WHERE KoID = " & ID & " AND ParentID = " & locBKBNetDetail.ID & _
                               " AND Kennung = 'FRENR' AND FRENRTyp = 'POSITION' ORDER BY LfdNr"
        Dim LocColl As List(Of Hashtable) = BPDBEngine.SetUpSELECT(locBKBNetDetail.FullDatabaseName, locSQL)
        For Each mytable As Hashtable In LocColl
            Dim locDirectChildsKey As String = "D" & mytable.Item("ID").ToString
            ' Hashtable.Contains tests the key, as ContainsKey does.
            If Me.KoBKBNetDetailCol.Contains(locDirectChildsKey) Then
                locDirectChildsCollection.Add(Me.KoBKBNetDetailCol.Item(locDirectChildsKey), locDirectChildsKey)
            End If
        Next

        Return locDirectChildsCollection
    End Function
    Public Function insLos(ByVal parParentBKBNetDetailID As Integer, _
                            ByVal parLosNr As String, _
                            ByVal parLosBez As String) As cKoBKBNetDetail
        Dim locNewLosDetail As cKoBKBNetDetail = Nothing
        If Me.KoBKBNetDetailCol.ContainsKey("D" & parParentBKBNetDetailID) Then
            Dim locDoIt As Boolean = False
            Dim locParentDetail As cKoBKBNetDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parParentBKBNetDetailID), cKoBKBNetDetail)
            ' Lots go only directly under the project.
            If locParentDetail.Kennung = "PRONR" Then
                locDoIt = True
            End If

            If locDoIt Then
                locNewLosDetail = New cKoBKBNetDetail
                locNewLosDetail.FullDatabaseName = DBNameOfDetail
                locNewLosDetail.KoID = ID
                locNewLosDetail.KoBKBNetParent = Me
                locNewLosDetail.Kennung = "LOSNR"
                locNewLosDetail.ParentID = parParentBKBNetDetailID
                locNewLosDetail.HierStufe = locParentDetail.HierStufe + 1
                locNewLosDetail.Nr = parLosNr
                locNewLosDetail.Bezeichnung = parLosBez
                locNewLosDetail.MWSt = MWStLosBauFre

                Me.AddBKBNetDetail(locNewLosDetail)
                '#############################################################################################################################################################
                Dim locBauteileAsDictionary As Hashtable = getBKBDetailColOfKennung("BAUNR", locParentDetail)
                ' Bauteile directly under the project move into the new lot. Example: a project
                ' with Bauteile A and B gets its first lot L, and A and B become children of L.
                If locBauteileAsDictionary.Count > 0 Then
                    giveNewParent(locBauteileAsDictionary, locNewLosDetail)
                    fillTreeByColl()
                    NewCalcByColl(locBauteileAsDictionary, "GPBudget")
                    NewCalcByColl(locBauteileAsDictionary, "GPSchaetz")
                Else
                    ' Only when no Bauteil sits under the project do its cost groups and free
                    ' entries move into the lot instead.
                    Dim locKostengruppenDictionary As Hashtable = getBKBDetailColOfKennung("DINNR", locParentDetail)
                    Dim locFreieEintraegeDictionary As Hashtable = getBKBDetailColOfKennung("FRENR", locParentDetail)

                    If locKostengruppenDictionary.Count > 0 Or locFreieEintraegeDictionary.Count > 0 Then
                        giveNewParent(locKostengruppenDictionary, locNewLosDetail)
                        giveNewParent(locFreieEintraegeDictionary, locNewLosDetail)
                        fillTreeByColl()
                        NewCalcByColl(locKostengruppenDictionary, "GPBudget")
                        NewCalcByColl(locKostengruppenDictionary, "GPSchaetz")
                        NewCalcByColl(locFreieEintraegeDictionary, "GPBudget")
                        NewCalcByColl(locFreieEintraegeDictionary, "GPSchaetz")
                    End If
                End If
                '#############################################################################################################################################################
            End If
        End If
        Return locNewLosDetail
    End Function
    Private Sub giveNewParent(ByVal parKoBKBNetDetailColl As Hashtable, ByVal parKoBKBNetDetailParent As cKoBKBNetDetail)
        ' And evaluates both tests. If either argument is Nothing, the loop is skipped.
        If Not parKoBKBNetDetailColl Is Nothing And Not parKoBKBNetDetailParent Is Nothing Then
            Dim locEnum As Collections.IDictionaryEnumerator = parKoBKBNetDetailColl.GetEnumerator
            While locEnum.MoveNext
                Dim entry As DictionaryEntry = locEnum.Current
                Dim mySingleBKBNetDetail As cKoBKBNetDetail = CType(entry.Value, cKoBKBNetDetail)
                ' Each detail's new ParentID is saved at once, one record at a time.
                mySingleBKBNetDetail.ParentID = parKoBKBNetDetailParent.ID
                mySingleBKBNetDetail.Speichern()
            End While
        End If
        ' The tree is rebuilt even when nothing was moved, so afterwards it always matches the
        ' collection.
        fillTreeByColl()
    End Sub
    Public Sub VerschiebeEintrag(ByVal parKoBKBNetDetailToMove As cKoBKBNetDetail, _
                                 ByVal parKoBKBNetDetailParent As cKoBKBNetDetail, _
                                 ByVal parPrecessorBKBNetDetailID As Long, _
                                 ByVal parSuccessorBKBNetDetailID As Long)
        ' A thin wrapper. The neighbour IDs matter only when a free entry is moved.
        moveAst(parKoBKBNetDetailToMove, parKoBKBNetDetailParent, parPrecessorBKBNetDetailID, parSuccessorBKBNetDetailID)
    End Sub
    Public Function KopiereEintrag(ByVal parKoBKBNetDetailToCopy As cKoBKBNetDetail, _
                                 ByVal parKoBKBNetDetailParent As cKoBKBNetDetail) As cKoBKBNetDetail


        ' Always a full copy, cost groups included. copyAst called with True copies only the
        ' structure.
        Return copyAst(parKoBKBNetDetailToCopy, parKoBKBNetDetailParent, False)
    End Function
    Public Sub NewCalcByColl(ByVal parKoBKBNetDetailColl As Hashtable, _
                             ByVal parSpalteToCalc As String)
        ' A collection of Nothing does nothing. Each entry starts a full walk from its parent up
        ' to the root.
        If parKoBKBNetDetailColl Is Nothing = False Then
            Dim locEnum As Collections.IDictionaryEnumerator = parKoBKBNetDetailColl.GetEnumerator
            While locEnum.MoveNext
                Dim entry As DictionaryEntry = locEnum.Current
                Dim locKoBKBNetDetail As cKoBKBNetDetail = CType(entry.Value, cKoBKBNetDetail)
                NewCalc(locKoBKBNetDetail, parSpalteToCalc)
            End While
        End If
    End Sub
    Public Sub NewCalcAll(ByVal parSpalteToCalc As String)
        Dim locKoBKBNetDetailColl As New Hashtable
        ' Only values that were entered by hand and are nonzero start a walk. Ancestors that sit
        ' above computed or zero values only are not revisited.
        getAllBKBNetDetail_ErrechnetFalse_WertNotNull(parSpalteToCalc, locKoBKBNetDetailColl)
        NewCalcByColl(locKoBKBNetDetailColl, parSpalteToCalc)
    End Sub
    Public Function insBauteil(ByVal parParentBKBNetDetailID As Integer, _
                               ByVal parPrecessorBKBNetDetailID As Long, _
                               ByVal parSuccessorBKBNetDetailID As Long, _
                            ByVal parBauteilNr As String, _
                            ByVal parBauteilBez As String) As cKoBKBNetDetail
        Dim locNewBauteilDetail As cKoBKBNetDetail = Nothing
        If Me.KoBKBNetDetailCol.ContainsKey("D" & parParentBKBNetDetailID) Then
            Dim locDoIt As Boolean = False
            Dim locParentDetail As cKoBKBNetDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parParentBKBNetDetailID), cKoBKBNetDetail)
            ' A Bauteil goes directly under the project only while no lot and no cost group exists
            ' at HierStufe 1. This relies on the stored HierStufe, not on the tree depth.
            If locParentDetail.Kennung = "PRONR" _
            AndAlso Not Me.bHasDetailOfKennung("LOSNR", 1) _
            AndAlso Not Me.bHasDetailOfKennung("DINNR", 1) Then
                locDoIt = True
            End If
            ' Under a lot a Bauteil is always allowed.
            If locParentDetail.Kennung = "LOSNR" Then
                locDoIt = True
            End If
            If locDoIt Then
                '################################################################################################################################################################################################
                Dim locLfdNr As Double = 0
                Dim locPreviousDetail As cKoBKBNetDetail = Nothing
                If parPrecessorBKBNetDetailID > 0 Then
                    locPreviousDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parPrecessorBKBNetDetailID), cKoBKBNetDetail)
                End If
                Dim locNextDetail As cKoBKBNetDetail = Nothing
                If parSuccessorBKBNetDetailID > 0 Then
                    locNextDetail = CType(Me.KoBKBNetDetailCol.Item("D" & parSuccessorBKBNetDetailID), cKoBKBNetDetail)
                End If
                If locPreviousDetail Is Nothing And locNextDetail Is Nothing Then
                ElseIf Not locPreviousDetail Is Nothing And locNextDetail Is Nothing Then
                    locLfdNr = locPreviousDetail.LfdNr
                ElseIf locPreviousDetail Is Nothing And Not locNextDetail Is Nothing Then
                    locLfdNr = locNextDetail.LfdNr / 2
                ElseIf Not locPreviousDetail Is Nothing And Not locNextDetail Is Nothing Then
                    locLfdNr = (locPreviousDetail.LfdNr + locNextDetail.LfdNr) / 2
                End If
                '################################################################################################################################################################################################
                '
                locNewBauteilDetail = New cKoBKBNetDetail
                locNewBauteilDetail.FullDatabaseName = DBNameOfDetail
                locNewBauteilDetail.KoID = ID
                locNewBauteilDetail.KoBKBNetParent = Me
                locNewBauteilDetail.Kennung = "BAUNR"
                locNewBauteilDetail.ParentID = parParentBKBNetDetailID
                locNewBauteilDetail.HierStufe = locParentDetail.HierStufe + 1
                locNewBauteilDetail.Nr = parBauteilNr
                locNewBauteilDetail.Bezeichnung = parBauteilBez
                locNewBauteilDetail.MWSt = MWStLosBauFre
                ' Bauteile are stored with LfdNr 0, matching the reset in Laden.
                locNewBauteilDetail.LfdNr = 0

                Me.AddBKBNetDetail(locNewBauteilDetail)
                '#############################################################################################################################################################
                Dim locKostengruppenDictionary As Hashtable = getBKBDetailColOfKennung("DINNR", locParentDetail)
                ' Direct cost groups and free entries of the parent move under the new Bauteil.
                ' Example: a lot holding group 300 and a free entry gets Bauteil B, and both end
                ' up below B.
                Dim locFreieEintraegeDictionary As Hashtable = getBKBDetailColOfKennung("FRENR", locParentDetail)

                ' Cost groups and free entries of the parent move below the new Bauteil.
                If locKostengruppenDictionary.Count > 0 Or locFreieEintraegeDictionary.Count > 0 Then
                    giveNewParent(locKostengruppenDictionary, locNewBauteilDetail)
                    giveNewParent(locFreieEintraegeDictionary, locNewBauteilDetail)
                    fillTreeByColl()
                    NewCalcByColl(locKostengruppenDictionary, "GPBudget")
                    NewCalcByColl(locKostengruppenDictionary, "GPSchaetz")
                End If
                '#############################################################################################################################################################
            End If
        End If
        Return locNewBauteilDetail
    End Function
    Public Sub AddBKBNetDetail(ByVal parKoBKBNetDetail As cKoBKBNetDetail)
        ' Laden is tried first. Only when it leaves ID at 0 is a new record saved, so a matching
        ' stored record is reused.
        parKoBKBNetDetail.Laden()
        If parKoBKBNetDetail.ID = 0 Then
            parKoBKBNetDetail.Speichern()
        End If

        ' The collection is updated first, then the tree. The parent node must already be in the
        ' tree.
        insOneDetailRecToCol(parKoBKBNetDetail)
        insOneDetailRecToTree(parKoBKBNetDetail)
    End Sub
    ''' <summary>
    ''' Always writes. If the key is already cached, that object is reloaded from the database
    ''' instead of being replaced.
    ''' </summary>
    Public Sub AddBKBNetDetailTakeValues(ByVal parKoBKBNetDetail As cKoBKBNetDetail)
        ' Saving comes first so that the ID is known. The key built from it then decides between
        ' reloading the cached object and inserting the new one.
        parKoBKBNetDetail.Speichern()
        Dim locKey As String = "D" & parKoBKBNetDetail.ID
        If Me.KoBKBNetDetailCol.Contains(locKey) Then
            Dim myBKBNetDetail As cKoBKBNetDetail = CType(Me.KoBKBNetDetailCol.Item(locKey), cKoBKBNetDetail)
            myBKBNetDetail.Laden()
        Else
            insOneDetailRecToCol(parKoBKBNetDetail)
            insOneDetailRecToTree(parKoBKBNetDetail)
        End If
    End Sub
    Private Sub DelBKBNetDetail(ByVal parKoBKBNetDetail As cKoBKBNetDetail)
        ' The database delete happens only for existing records. The collection and tree entries
        ' are removed in any case.
        If parKoBKBNetDetail.Exist = 1 Then
            parKoBKBNetDetail.Loeschen()
        End If

        delOneDetailRecFromCol(parKoBKBNetDetail)
        delOneDetailRecFromTree(parKoBKBNetDetail)
    End Sub
    Private Sub insOneDetailRecToCol(ByVal parKoBKBNetDetail As cKoBKBNetDetail)
        Dim locKey As String = "D" & parKoBKBNetDetail.ID
        ' An existing entry under the same key stays in place.
        If Not Me.KoBKBNetDetailCol.Contains(locKey) Then
            Me.KoBKBNetDetailCol.Add(locKey, parKoBKBNetDetail)
        End If
    End Sub
    Private Sub delOneDetailRecFromCol(ByVal parKoBKBNetDetail As cKoBKBNetDetail)
        Dim locKey As String = "D" & parKoBKBNetDetail.ID
        ' A key that is not present is ignored.
        If Me.KoBKBNetDetailCol.Contains(locKey) Then
            Me.KoBKBNetDetailCol.Remove(locKey)
        End If
    End Sub
    Private Sub insOneDetailRecToTree(ByVal parKoBKBNetDetail As cKoBKBNetDetail)
        ' A node already present for the ID is left alone, so the tree never holds two nodes with
        ' one key.
        Dim mysFoundNodes As TreeNode() = TvDetailTree.Nodes.Find("D" & parKoBKBNetDetail.ID, True)
        If mysFoundNodes.Length = 0 Then
            Dim locKeyParent As String = "D" & parKoBKBNetDetail.ParentID
            Dim locNewKey As String = "D" & parKoBKBNetDetail.ID
            ' The parent must already be in the tree: Find(...)(0) throws when nothing is found.
            Dim locParentCandidate As TreeNode = TvDetailTree.Nodes.Find(locKeyParent, True)(0)
            If Not locParentCandidate Is Nothing Then
                Dim locNewNode As New TreeNode
                locNewNode.Name = locNewKey
                ' The node text is the number, as in fillTreeByColl.
                locNewNode.Text = parKoBKBNetDetail.Nr
                locNewNode.Tag = parKoBKBNetDetail
                locParentCandidate.Nodes.Add(locNewNode)
            End If
        End If
    End Sub
    Private Sub delOneDetailRecFromTree(ByVal parKoBKBNetDetail As cKoBKBNetDetail)
        Dim locNodeCandidateToRemove As TreeNode = Nothing
        Try
            ' A detail deleted earlier in the same loop may already have taken this node out
            ' together with its parent's subtree. A missing node is therefore expected and
            ' ignored.
            locNodeCandidateToRemove = TvDetailTree.Nodes.Find("D" & parKoBKBNetDetail.ID, True)(0)
        Catch ex As Exception
        End Try
        If Not locNodeCandidateToRemove Is Nothing Then
            ' Remove takes the node's whole subtree out of the tree with it.
            locNodeCandidateToRemove.Remove()
        End If
    End Sub
    ''' <summary>
    ''' The root counts as 0, and an empty tree gives -1. Example: project, lot, Bauteil and cost
    ''' group give 3.
    ''' </summary>
    Private Function getMaxLevelOfTvDetailTree() As Integer
        ' Both values start at -1. The recursion increments before comparing, so the root counts
        ' as level 0.
        Dim locTreeLevel As Integer = -1
        Dim locCurrentLevel As Integer = -1
        If Me.TvDetailTree.Nodes.Count > 0 Then
            getMaxLevelOfTvDetailTreeRek(Me.TvDetailTree.Nodes(0), locTreeLevel, locCurrentLevel)
        End If
        Return locTreeLevel
    End Function
    Private Sub getMaxLevelOfTvDetailTreeRek(ByVal parNode As TreeNode, _
                                            ByRef parTreeLevel As Integer, _
                                            ByVal parCurrentLevel As Integer)
        ' parCurrentLevel is passed ByVal, so every sibling starts from its parent's depth.
        ' parTreeLevel is ByRef and carries the maximum. Trace: root goes from -1 to 0, a lot from
        ' 0 to 1, a Bauteil from 1 to 2.
        parCurrentLevel += 1
        If parTreeLevel < parCurrentLevel Then
            parTreeLevel = parCurrentLevel
        End If
        For Each mynode As TreeNode In parNode.Nodes
            getMaxLevelOfTvDetailTreeRek(mynode, parTreeLevel, parCurrentLevel)
        Next
    End Sub
    ''' <summary>
    ''' Searches the whole net at any depth, not only the children of one node.
    ''' </summary>
    Private Function bHasDetailOfKennung(ByVal parKennung As String) As Boolean
        Dim locbHasDetail As Boolean = False
        Dim colEnum As Collections.IDictionaryEnumerator = KoBKBNetDetailCol.GetEnumerator
        While colEnum.MoveNext
            Dim entry As DictionaryEntry = colEnum.Current
            Dim myBKBNetDetail As cKoBKBNetDetail = entry.Value
            If myBKBNetDetail.Kennung = parKennung Then
                locbHasDetail = True
                Exit While
            End If
        End While
        Return locbHasDetail
    End Function
    Public Function bHasChildrenOfKennung(ByVal parParentDetail As cKoBKBNetDetail, ByVal parKennung As String) As Boolean
        ' Only direct children, by ParentID in the collection, are checked. The first match ends
        ' the scan.
        Dim locbHasDetail As Boolean = False
        Dim colEnum As Collections.IDictionaryEnumerator = KoBKBNetDetailCol.GetEnumerator
        While colEnum.MoveNext
            Dim entry As DictionaryEntry = colEnum.Current
            Dim myBKBNetDetail As cKoBKBNetDetail = CType(entry.Value, cKoBKBNetDetail)
            If myBKBNetDetail.ParentID = parParentDetail.ID Then
                If myBKBNetDetail.Kennung = parKennung Then
                    locbHasDetail = True
                    Exit While
                End If
            End If
        End While
        Return locbHasDetail
    End Function
    Public Function bHasChildren(ByVal parParentDetail As cKoBKBNetDetail) As Boolean
        ' A direct child of any kind counts. The first match ends the scan.
        Dim locbHasDetail As Boolean = False
        Dim colEnum As Collections.IDictionaryEnumerator = KoBKBNetDetailCol.GetEnumerator
        While colEnum.MoveNext
            Dim entry As DictionaryEntry = colEnum.Current
            Dim myBKBNetDetail As cKoBKBNetDetail = entry.Value
            If myBKBNetDetail.ParentID = parParentDetail.ID Then
                locbHasDetail = True
                Exit While
            End If
        End While
        Return locbHasDetail
    End Function
    Private Function bHasDetailOfKennung(ByVal parKennung As String, ByVal parHierStufe As Long) As Boolean
        ' Uses the stored HierStufe, not the position in the tree. With 1 it finds entries saved
        ' one level below the project.
        Dim locbHasDetail As Boolean = False
        Dim colEnum As Collections.IDictionaryEnumerator = KoBKBNetDetailCol.GetEnumerator
        While colEnum.MoveNext
            Dim entry As DictionaryEntry = colEnum.Current
            Dim myBKBNetDetail As cKoBKBNetDetail = CType(entry.Value, cKoBKBNetDetail)
            If myBKBNetDetail.HierStufe = parHierStufe Then
                If myBKBNetDetail.Kennung = parKennung Then
                    locbHasDetail = True
                    Exit While
                End If
            End If
        End While
        Return locbHasDetail
    End Function
    Public Function getBKBDetailColOfKennung(ByVal parKennung As String, _
                                             ByVal parKoBKBNetDetailParent As cKoBKBNetDetail) _
                                                 As Hashtable
        '=============================================================================
        '= Wenn Nothing übergeben wurde, dann werden alle Details der Kennung geliefert,
        '= sonst nur die direkten Kinder des übergebenen Eltern.
        '=============================================================================
        Dim locDetailColOfKennung As New Hashtable
        ' Either way the keys returned are the collection keys, so results from several parents
        ' can be merged without clashes.
        If parKoBKBNetDetailParent Is Nothing Then
            Dim mycolEnum As Collections.IDictionaryEnumerator = KoBKBNetDetailCol.GetEnumerator
            While mycolEnum.MoveNext
                Dim entry As DictionaryEntry = mycolEnum.Current
                Dim myBKBNetDetail As cKoBKBNetDetail = CType(entry.Value, cKoBKBNetDetail)
                If myBKBNetDetail.Kennung = parKennung Then
                    locDetailColOfKennung.Add(entry.Key, myBKBNetDetail)
                End If
            End While
        Else
            Dim mycolEnum As Collections.IDictionaryEnumerator = KoBKBNetDetailCol.GetEnumerator
            While mycolEnum.MoveNext
                Dim entry As DictionaryEntry = mycolEnum.Current
                Dim myBKBNetDetail As cKoBKBNetDetail = CType(entry.Value, cKoBKBNetDetail)
                If myBKBNetDetail.ParentID = parKoBKBNetDetailParent.ID Then
                    If myBKBNetDetail.Kennung = parKennung Then
                        locDetailColOfKennung.Add(entry.Key, myBKBNetDetail)
                    End If
                End If
            End While
        End If

        Return locDetailColOfKennung
    End Function
    ''' <summary>
    ''' Highest LfdNr among nets of the same project, basis and comparison flag; 0 when none exists.
    ''' When the required properties are missing, a message is shown and the Double default 0 is
    ''' returned.
    ''' </summary>
    Public Function GetMAXLfdNr() As Double
        If NachLBoderDIN <> "" Then
            If ProjektID > 0 Then
                ' Read from the net table in the net's own file, across all nets of the same
                ' project, basis and comparison flag.
                Dim locSQL As String = "SELECT MAX(LfdNr) AS MAXLfdNr FROM BKBNet WHERE ProjektID = " & ProjektID & " "
                ' Single quotes are doubled, so a quote inside the name does not end the SQL
                ' string.
                locSQL &= "AND NachLBoderDIN = '" & NachLBoderDIN.Replace("'", "''") & "' "
                ' bVergl is concatenated as text, which puts True or False into the SQL.
                locSQL &= "AND bVergl = " & bVergl
                Dim locObjMaximum As Object = BPDBEngine.SetUpSELECT(Me.FullDatabaseName, locSQL).Item(0).Item("MAXLfdNr".ToUpper)
                If IsDBNull(locObjMaximum) Then
                    Return 0
                Else
                    Return CType(locObjMaximum, Double)
                End If
            Else
                MsgBox("Im Objekt der Klasse cKoBKBNet müssen die Properties 'NachLBoderDIN, ProjektID, bVergl' vor Aufruf von GetMAXLfdNr bestückt werden!!!")
            End If
        Else
            MsgBox("Im Objekt der Klasse cKoBKBNet müssen die Properties 'NachLBoderDIN, ProjektID, bVergl' vor Aufruf von GetMAXLfdNr bestückt werden!!!")
        End If
    End Function
    ''' <summary>
    ''' Returns -1 without a project, so Loeschen keeps the file.
    ''' </summary>
    Private Function GetCountBKBNetDetail() As Long
        If Not KoProjektParent Is Nothing Then
            Dim DBName As String = ModBpIniNET.WinPfad("BKB") & KoProjektParent.ProNr & ".BP3KS"
            ' There is no KoID filter: the details of every net in the file are counted.
            Dim locSQL As String = "SELECT COUNT(*) AS ANZRec FROM BKBNetDetail"
            Return CType(BPDBEngine.SetUpSELECT(DBName, locSQL).Item(0).Item("ANZRec".ToUpper), Long)
        Else
            MsgBox("Fehler in cKoBKBNet.GetCountBKBNetDetail: KoProjektParent ist Nothing", MsgBoxStyle.Information, "Kostenschaetzung")
            Return -1
        End If
    End Function
    Public Sub NewCalc(ByVal parKoBKBNetDetail As cKoBKBNetDetail, _
                       ByVal parSpalteToCalc As String)
        ' While bNoNewCalc is set, every recalculation is skipped, including the calls made inside
        ' delKostengruppen.
        If bNoNewCalc Then
            Exit Sub
        End If
        Dim locKeyParent As String = "D" & parKoBKBNetDetail.ParentID
        Dim locNewKey As String = "D" & parKoBKBNetDetail.ID
        ' The flag is set on the detail itself before its ancestors are recalculated.
        parKoBKBNetDetail.WertChanged = True
        Dim myNodeCandidate As TreeNode = Nothing
        Try
            ' The root has ParentID 0, so "D0" is not found. Find returns an empty array, (0)
            ' throws, and the catch turns that into Nothing.
            myNodeCandidate = TvDetailTree.Nodes.Find(locKeyParent, True)(0)
        Catch
            myNodeCandidate = Nothing
        End Try
        ' Recalculation starts at the detail's parent. Without a parent in the tree, as for the
        ' root, it starts at the root. An empty tree makes Nodes(0) throw, and the catch leaves
        ' nothing to do.
        If Not myNodeCandidate Is Nothing Then
            NewCalcByTreeRekursiv(myNodeCandidate, parSpalteToCalc)
        Else
            Try
                myNodeCandidate = TvDetailTree.Nodes(0)
            Catch
                myNodeCandidate = Nothing
            End Try
            NewCalcByTreeRekursiv(myNodeCandidate, parSpalteToCalc)
        End If

    End Sub
    Private Sub NewCalcByTreeRekursiv(ByVal parNode As TreeNode, _
                                      ByVal parSpalteToCalc As String)
        Dim locSumBudgetSub As Decimal = 0
        Dim mySingleBudget As Decimal = 0
        ' Nothing ends the walk. Above the root, Parent is Nothing.
        If Not parNode Is Nothing Then
            Dim myParentBKBNetDetail As cKoBKBNetDetail = CType(parNode.Tag, cKoBKBNetDetail)
            Select Case parSpalteToCalc.ToUpper
                Case "GPBUDGET"
                    ' The flag is cleared first. For the estimate it is set again below as soon as
                    ' any child carries a nonzero value. For the budget it stays False.
                    myParentBKBNetDetail.GPBudgetErrechnet = False
                Case "GPSCHAETZ"
                    myParentBKBNetDetail.GPSchaetzErrechnet = False
                Case Else
                    MsgBox("NewCalcByTreeRecursiv: Column -> '" & parSpalteToCalc & "' is unknown")
            End Select
            If parNode.Nodes.Count > 0 Then
                ' Only direct children are summed. Their own values were brought up to date by
                ' earlier walks, so the sum stays one level deep.
                For Each myNode As TreeNode In parNode.Nodes
                    Dim mySingleTreeNodeKoBKBnetDetail As cKoBKBNetDetail = CType(myNode.Tag, cKoBKBNetDetail)
                    Select Case parSpalteToCalc.ToUpper
                        Case "GPBUDGET"
                            mySingleBudget = mySingleTreeNodeKoBKBnetDetail.GPBudget
                        Case "GPSCHAETZ"
                            mySingleBudget = mySingleTreeNodeKoBKBnetDetail.GPSchaetz
                            If Not mySingleBudget = 0 Then
                                myParentBKBNetDetail.GPSchaetzErrechnet = True
                            End If
                    End Select
                    ' Children holding 0 add nothing to the sum but do not stop it.
                    locSumBudgetSub += mySingleBudget
                Next
                Select Case parSpalteToCalc.ToUpper
                    Case "GPBUDGET"
                        ' The budget is only ever raised by recalculation, never lowered. Example:
                        ' budget 1000 with children summing to 800 stays 1000, but children
                        ' summing to 1200 raise it to 1200. A negative sum is taken only while the
                        ' node's own budget is still 0.
                        If locSumBudgetSub < 0 Then
                            If myParentBKBNetDetail.GPBudget <> 0 Then
                                'Nothing to do
                            Else
                                myParentBKBNetDetail.GPBudget = locSumBudgetSub
                            End If
                        ElseIf locSumBudgetSub > myParentBKBNetDetail.GPBudget Then
                            myParentBKBNetDetail.GPBudget = locSumBudgetSub
                        End If
                    Case "GPSCHAETZ"
                        ' Unlike the budget, the estimate is always replaced by the plain sum of
                        ' the children. Example: children at 300, 0 and 450 give 750.
                        myParentBKBNetDetail.GPSchaetz = locSumBudgetSub
                        ' Once the estimate is a sum, the node's own quantity, unit and unit price
                        ' no longer produce it, so they are cleared.
                        If myParentBKBNetDetail.GPSchaetzErrechnet = True Then
                            myParentBKBNetDetail.Dimension = ""
                            myParentBKBNetDetail.Menge = 0
                            myParentBKBNetDetail.EP = 0
                        End If
                End Select
                ' Only a node that has children is saved. Its WertChanged flag is set after the
                ' save.
                myParentBKBNetDetail.Speichern()
                myParentBKBNetDetail.WertChanged = True
                ' Each recalculation walks up to the root and saves every ancestor on the way. A
                ' leaf passed in directly only has its flag cleared in memory; nothing is saved
                ' for it.
                NewCalcByTreeRekursiv(parNode.Parent, parSpalteToCalc)
            End If
        End If
    End Sub
    Private Sub ResetWertChanged()
        Dim colEnum As Collections.IDictionaryEnumerator = KoBKBNetDetailCol.GetEnumerator
        While colEnum.MoveNext
            Dim entry As DictionaryEntry = colEnum.Current
            CType(entry.Value, cKoBKBNetDetail).WertChanged = False
        End While
    End Sub
    Public Function WhatIsDimension(ByVal parDimParameterProz As String) As Integer
        '########################################################################################
        '= Returns:       2 -> IS PROZENT
        '=                1 -> IS BauteilKENNGROESSEN
        '=                0 -> IS free
        '=               -1 -> '<WERTE LÖSCHEN>' or '' ist eingetragen
        '########################################################################################
        Dim locDimParameterProz As String
        ' Nothing is treated as an empty string.
        If parDimParameterProz Is Nothing Then
            locDimParameterProz = ""
        Else
            locDimParameterProz = parDimParameterProz.Trim
        End If
        ' "%" is checked before Kenngroessen. An empty value gives -1 only if no Kenngroesse has
        ' an empty abbreviation.
        If locDimParameterProz = "%" Then
            Return 2
        Else
            ' Example: " ABC " is trimmed to "ABC" and gives 1 when a Kenngroesse carries that
            ' abbreviation. Any other text that is neither empty nor "<WERTE LÖSCHEN>" gives 0.
            For Each bkbnetKenngroesse As cKoBKBNetKenngroessen In KoBKBNetKenngroessenCol
                If locDimParameterProz = bkbnetKenngroesse.KoKenngroessenKuerzel Then
                    Return 1
                End If
            Next
            If locDimParameterProz = "<WERTE LÖSCHEN>" Or locDimParameterProz = "" Then
                Return -1
            End If
        End If

        Return 0
    End Function
    ''' <summary>
    ''' Returns 0 both for an unknown abbreviation and for a quantity of 0.
    ''' </summary>
    Public Function GetMengeOfBauParameter(ByVal parKuerzel As String) As Double
        Dim locMenge As Double = 0
        ' Unlike WhatIsDimension, the abbreviation is not trimmed here. The first match in
        ' abbreviation order wins.
        For Each bkbnetKenngroesse As cKoBKBNetKenngroessen In KoBKBNetKenngroessenCol
            If parKuerzel = bkbnetKenngroesse.KoKenngroessenKuerzel Then
                Return bkbnetKenngroesse.Menge
            End If
        Next
        Return locMenge
    End Function
    ''' <summary>
    ''' Neighbours follow the current tree order and are Nothing at either end. A detail not in the
    ''' tree throws.
    ''' </summary>
    Public Function GetNachbarPrevious(ByVal parKoBKBNetDetail As cKoBKBNetDetail) As cKoBKBNetDetail
        Dim locKoBKBNetDetail As cKoBKBNetDetail = Nothing
        ' PrevNode stays within the same parent, so the first child has no previous neighbour.
        Dim locNodeCandidate As TreeNode = TvDetailTree.Nodes.Find("D" & parKoBKBNetDetail.ID, True)(0).PrevNode
        If Not locNodeCandidate Is Nothing Then
            locKoBKBNetDetail = CType(locNodeCandidate.Tag, cKoBKBNetDetail)
        End If
        Return locKoBKBNetDetail
    End Function
    Public Function GetNachbarNext(ByVal parKoBKBNetDetail As cKoBKBNetDetail) As cKoBKBNetDetail
        Dim locKoBKBNetDetail As cKoBKBNetDetail = Nothing
        ' NextNode also stays within the same parent, so the last child has no next neighbour.
        Dim locNodeCandidate As TreeNode = TvDetailTree.Nodes.Find("D" & parKoBKBNetDetail.ID, True)(0).NextNode
        If Not locNodeCandidate Is Nothing Then
            locKoBKBNetDetail = CType(locNodeCandidate.Tag, cKoBKBNetDetail)
        End If
        Return locKoBKBNetDetail
    End Function
    Public Function GetParent(ByVal parKoBKBNetDetail As cKoBKBNetDetail) As cKoBKBNetDetail
        Dim locKoBKBNetDetail As cKoBKBNetDetail = Nothing
        ' The root has no parent node and therefore gives Nothing.
        Dim locNodeCandidate As TreeNode = TvDetailTree.Nodes.Find("D" & parKoBKBNetDetail.ID, True)(0).Parent
        If Not locNodeCandidate Is Nothing Then
            locKoBKBNetDetail = CType(locNodeCandidate.Tag, cKoBKBNetDetail)
        End If
        Return locKoBKBNetDetail
    End Function
    ''' <summary>
    ''' Returns any child from the collection, not the first in sort order.
    ''' </summary>
    Public Function GetOneChild(ByVal parKoBKBNetDetail As cKoBKBNetDetail) As cKoBKBNetDetail
        Dim locKoBKBNetDetail As cKoBKBNetDetail = Nothing
        ' Returns on the first match in Hashtable order.
        For Each myKoBKBNetDetail As cKoBKBNetDetail In KoBKBNetDetailCol.Values
            If myKoBKBNetDetail.ParentID = parKoBKBNetDetail.ID Then
                Return myKoBKBNetDetail
            End If
        Next
        Return locKoBKBNetDetail
    End Function
    Public Function GetFirstChild(ByVal parKoBKBNetDetail As cKoBKBNetDetail) As cKoBKBNetDetail
        Dim locKoBKBNetDetail As cKoBKBNetDetail = Nothing
        ' Reads the tree, so "first" follows tree order. The detail must be in the tree, or
        ' Find(...)(0) throws.
        Dim myTreeNode As TreeNode = TvDetailTree.Nodes.Find("D" & parKoBKBNetDetail.ID, True)(0)
        If myTreeNode.Nodes.Count > 0 Then
            Return CType(myTreeNode.FirstNode.Tag, cKoBKBNetDetail)
        End If
        Return locKoBKBNetDetail
    End Function
    Public Function GetLastChild(ByVal parKoBKBNetDetail As cKoBKBNetDetail) As cKoBKBNetDetail
        Dim locKoBKBNetDetail As cKoBKBNetDetail = Nothing
        ' Works like GetFirstChild, from the other end of the child list.
        Dim myTreeNode As TreeNode = TvDetailTree.Nodes.Find("D" & parKoBKBNetDetail.ID, True)(0)
        If myTreeNode.Nodes.Count > 0 Then
            Return CType(myTreeNode.LastNode.Tag, cKoBKBNetDetail)
        End If
        Return locKoBKBNetDetail
    End Function
    ''' <summary>
    ''' The budget is locked and saved first. The offer to copy the root budget into the project
    ''' total only appears when that budget is nonzero and differs from it.
    ''' </summary>
    Public Sub MakeGesGeschaetztFix()
        Me.GPBudgetGesperrt = True
        Me.Speichern()
        ' The root's budget is compared with the project's total. An empty tree makes Nodes(0)
        ' throw after the lock has already been saved.
        Dim mKoBKBNetDetailProject As cKoBKBNetDetail = CType(Me.TvDetailTree.Nodes(0).Tag, cKoBKBNetDetail)

        ' Because of AndAlso, the project total is read only when the root budget is nonzero.
        If Not mKoBKBNetDetailProject.GPBudget = 0 AndAlso _
            Not mKoBKBNetDetailProject.GPBudget = Me.KoProjektParent.GesSchaetzSumme Then
            Dim locResult As MsgBoxResult = MsgBox(Trt("Aktuelles Budget in Projekt übernehmen?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal, Trt("Budget -> Projekt"))
            If locResult = MsgBoxResult.Yes Then
                KoProjektParent.GesSchaetzSumme = mKoBKBNetDetailProject.GPBudget
                Me.KoProjektParent.Speichern()
            End If
        End If
    End Sub
    Public Sub MakeGesGeschaetztOpen()
        ' Only the lock is lifted. The project total stays as it was.
        Me.GPBudgetGesperrt = False
        Me.Speichern()
    End Sub
End Class
