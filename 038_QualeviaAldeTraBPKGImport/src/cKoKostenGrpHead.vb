' Loads a cost-group head and its detail lines from the database and keeps the details in a keyed
' collection ordered by DIN number. It also mirrors them as a TreeView hierarchy under a "MYROOT"
' node, with a hashtable cache of every node by name. The hierarchy comes from one of three
' sources: splitting DIN numbers on the head's Separator, the stored Stufe values, or matching DIN
' prefixes after trailing zeros are cut. The parent, node and level lookups read only the tree and
' cache, so after details are inserted the tree has to be refilled before those lookups see them.
' Shared helpers translate between stored group names and display names, asking the project table
' whether a name is a project number.
Imports System.Windows.Forms
Imports Qualevia.Allgemein.DB
Namespace Global.Qualevia.AldeTra.Allgemein.BPKoGrpCrea

Public Class cKoKostenGrpHead
    Inherits cBaseKostenGrpHead

    ''' <summary>
    ''' Keyed "D" &amp; ID, so new details with negative IDs get keys like "D-4"; Laden fills it in
    ''' DINNummer order, and the tree builders depend on parents coming before their children.
    ''' </summary>
    Public KoKostenGrpDetailCol As New Collection
    ''' <summary>
    ''' The tree is used as an in-memory hierarchy: each node's Name is the detail key and its Tag
    ''' is the detail, the root is "MYROOT" with a blank detail, and the cache below maps every node
    ''' Name, root included, to its node.
    ''' </summary>
    Public TvDetailTree As New TreeView
    ' Alle Nodes im Tree cachen, fuer bessere Geschwindigkeit
    Public TvDetailTreeNodeCache As New Hashtable

    Private mvarGPBudgetSum As Decimal
    Private mvarGPSchaetzSum As Decimal


    ''' <summary>
    ''' Marker name that the display-name helpers map to and from "ELEMENT".
    ''' </summary>
    Public Shared ReadOnly Property NachElemente() As String
        Get
            Return "$_ELEMENTE_$"
        End Get
    End Property

    Public Property GPBudgetSum() As Decimal
        Get
            Return mvarGPBudgetSum
        End Get
        Set(ByVal value As Decimal)
            mvarGPBudgetSum = value
        End Set
    End Property

    Public Property GPSchaetzSum() As Decimal
        Get
            Return mvarGPSchaetzSum
        End Get
        Set(ByVal value As Decimal)
            mvarGPSchaetzSum = value
        End Set
    End Property

    ''' <summary>
    ''' Whatever value is passed, only the base head data is reloaded; the detail collection and the
    ''' tree keep their previous contents.
    ''' </summary>
    Public Overloads Sub Laden(ByVal parNoDetails As Boolean)
        ' Aufruf ohne Details
        MyBase.Laden()
    End Sub

    ''' <summary>
    ''' Reloads the head, then replaces all details and rebuilds the tree, so anything held in the
    ''' collection or the tree beforehand is discarded.
    ''' </summary>
    Public Overrides Sub Laden()
        Dim locFDBN As String
        Dim locWC As String
        Dim locSortID As String
        Dim locColDetail As Collection
        Dim locKoKostenGrpDetail As cKoKostenGrpDetail

        MyBase.Laden()

        ' Details fuellen
        locFDBN = Me.FullDatabaseName

        ' DINNummer > ' ' drops rows with an empty or blank DIN number, and sorting by DINNummer
        ' puts every parent ahead of its children for the tree builders.
        locWC = "(HeadID = " & ID & " and " & "DINNummer > ' ')"

        locSortID = "DINNummer"

        KoKostenGrpDetailCol.Clear()
        locColDetail = BPDBEngine.GetObjectResultColl(locFDBN, GetType(cKoKostenGrpDetail), locWC, locSortID, Nothing, Nothing)
        For Each locKoKostenGrpDetail In locColDetail
            ' Rows with ID 0 or below are not kept, so negative IDs only ever come from
            ' InsertDetailInCollection.
            If locKoKostenGrpDetail.ID > 0 Then
                KoKostenGrpDetailCol.Add(locKoKostenGrpDetail, "D" & locKoKostenGrpDetail.ID)
            End If
        Next locKoKostenGrpDetail

        ' Tree fuellen (mit oder ohne Separator)
        If Me.Separator <> "" Then
            ' With a Separator the levels come from the DIN text; without one, fillTreeByStufe
            ' uses stored Stufe values and falls back to prefix matching if any are missing.
            Me.fillTree_WithSep(Me.Separator)
        Else
            Me.fillTreeByStufe()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing for a head that has no database ID yet (ID 0 or below).
    ''' </summary>
    Public Sub LoeschenMitDetails()

        Dim locFDBN As String
        Dim locSQLStrHead As String

        If Me.ID > 0 Then
            locFDBN = Me.FullDatabaseName()

            locSQLStrHead = ""

            locSQLStrHead = "DELETE FROM KostenGRPDetail WHERE HeadID = " & Me.ID

            ' SQL statement ausführen
            BPDBEngine.SetUpNonSELECT(locFDBN, locSQLStrHead)

            ' Reloading after the detail rows are deleted leaves the collection and the tree empty
            ' before the head row itself is removed.
            Me.Laden()
            Me.Loeschen()
        End If
    End Sub

    ''' <summary>
    ''' Prefix matching: a detail goes below the most recent node whose zero-trimmed DIN is a prefix
    ''' of its own zero-trimmed DIN. It walks back up the levels when the prefix no longer matches
    ''' or when an entry of the same length is met.
    ''' </summary>
    Public Sub fillTree()

        ' ablegen um das compilerwarning wann immer möglich zu unterdrücken
        ' Als Local um nicht in den globalen Scope aufzunehmen
        Dim locKoKostenGrpDetailColl As New Collection

        If Me.Separator <> "" Then
            Me.fillTree_WithSep(Me.Separator)
        Else
            locKoKostenGrpDetailColl = KoKostenGrpDetailCol
            TvDetailTree.Nodes.Clear()
            TvDetailTreeNodeCache.Clear()
            Me.TvDetailTree.Nodes.Add("MYROOT", "MyRoot")

            Dim locParent As TreeNode
            locParent = Me.TvDetailTree.Nodes.Item("MYROOT")
            Me.TvDetailTree.Nodes.Item("MYROOT").Tag = New cKoKostenGrpDetail
            ' Alle Nodes im Tree cachen, fuer bessere Geschwindigkeit
            TvDetailTreeNodeCache.Add(locParent.Name, locParent)

            Dim locIndex As Integer
            Dim locTiefe As Integer = Me.StrukTiefe
            ' One slot per level up to StrukTiefe holds the trimmed DIN of the node currently open
            ' at that level; every slot starts as the Chr(158) filler and is reset to it when a
            ' level is left.
            Dim locArray(locTiefe - 1) As String

            For locIndex = 0 To locTiefe - 1
                locArray(locIndex) = Chr(158)
            Next locIndex

            ' Index of the deepest open level; -1 means the next node goes directly under the
            ' root, and the walk-back loop then does not run.
            Dim locStufe As Integer = -1

            For Each locKoKGD As cKoKostenGrpDetail In locKoKostenGrpDetailColl
                Application.DoEvents()

                Dim curDIN As String = locKoKGD.DINNummer
                Dim curDINClean As String = deletePendingZeros(curDIN)
                Dim curKey As String = "D" & locKoKGD.ID()

                ' Example with StrukTiefe 3 and DINs 100, 110, 111, 200: 1, 11 and 111 each match
                ' the slot above, so they nest. For 2, slots 2 and 1 are left and reset, slot 0
                ' ("1") has the same length and is replaced, and 200 lands under the root.
                For locIndex = locStufe To 0 Step -1
                    ' Suche einen Partner der bereits in der Struktur vorhanden ist.

                    If curDINClean.StartsWith(locArray(locIndex)) = True Then
                        Exit For
                    End If

                    ' Equal length with no prefix match means a sibling, so the walk climbs to
                    ' that slot's parent and takes over the slot.
                    If locArray(locIndex).Length = curDINClean.Length Then
                        If locIndex - 1 < 0 Then
                            locParent = locParent.Parent
                            locStufe = locStufe - 1

                            ' Aus locIndex mach locStufe
                            locArray(locIndex) = curDINClean
                            Exit For
                        Else
                            ' When the slot above holds the same value, two levels are climbed
                            ' instead of one.
                            If locArray(locIndex - 1) = locArray(locIndex) Then
                                locParent = locParent.Parent.Parent
                                locStufe = locStufe - 2

                                ' Aus locIndex mach locStufe
                                locArray(locIndex) = curDINClean
                                Exit For
                            Else
                                locParent = locParent.Parent
                                locStufe = locStufe - 1

                                ' Aus locIndex mach locStufe
                                locArray(locIndex) = curDINClean
                                Exit For
                            End If
                        End If
                    Else
                        ' Shorter or longer without a prefix match: this level is closed, so the
                        ' walk climbs one node and clears the slot.
                        locParent = locParent.Parent
                        locStufe = locStufe - 1
                        ' Aus locIndex mach locStufe
                        locArray(locIndex) = Chr(158)
                    End If
                Next locIndex

                locStufe = locStufe + 1

                ' Once the depth reaches StrukTiefe, the node is attached beside the deepest open
                ' node rather than under it; the level stays capped and locParent does not change.
                ' So with StrukTiefe 3, 1111 becomes a sibling of 111.
                If locStufe = locTiefe Then
                    locStufe = locStufe - 1
                    Dim locTreeNode As TreeNode = locParent.Parent.Nodes.Add(curKey, curDIN)
                    locTreeNode.Tag = locKoKostenGrpDetailColl.Item(curKey)
                    ' Alle Nodes im Tree cachen, fuer bessere Geschwindigkeit
                    TvDetailTreeNodeCache.Add(locTreeNode.Name, locTreeNode)
                Else
                    ' Below the cap, the new node becomes the open node of its level, and later
                    ' details are tested against its trimmed DIN.
                    locArray(locStufe) = curDINClean

                    locParent = locParent.Nodes.Add(curKey, curDIN)
                    locParent.Tag = locKoKostenGrpDetailColl.Item(curKey)
                    ' Alle Nodes im Tree cachen, fuer bessere Geschwindigkeit
                    TvDetailTreeNodeCache.Add(locParent.Name, locParent)

                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Level equals the number of Separator parts, e.g. "300.310.311" split on "." gives 3. The
    ''' parent is the detail whose DIN is everything before the last part, and any corrected Stufe
    ''' or ParentDINNummer flags the detail "U" if it had no flag yet.
    ''' </summary>
    Private Sub fillTree_WithSep(ByVal parSep As String)

        ' ablegen um das compilerwarning wann immer möglich zu unterdrücken
        ' Als Local um nicht in den globalen Scope aufzunehmen
        Dim locKoKostenGrpDetailColl As New Collection

        locKoKostenGrpDetailColl = KoKostenGrpDetailCol

        TvDetailTree.Nodes.Clear()
        TvDetailTreeNodeCache.Clear()
        Me.TvDetailTree.Nodes.Add("MYROOT", "MyRoot")

        Dim locParent As TreeNode
        locParent = Me.TvDetailTree.Nodes.Item("MYROOT")
        Me.TvDetailTree.Nodes.Item("MYROOT").Tag = New cKoKostenGrpDetail

        ' Alle Nodes im Tree cachen, fuer bessere Geschwindigkeit
        TvDetailTreeNodeCache.Add(locParent.Name, locParent)

        Dim parSeps() As String = {parSep}

        Dim curKoKGD As cKoKostenGrpDetail
        Dim curKey, curDIN As String
        Dim locStufe As Short
        Dim parentKoKGD As cKoKostenGrpDetail = CType(Me.TvDetailTree.Nodes.Item("MYROOT").Tag, cKoKostenGrpDetail)
        For Each curKoKGD In locKoKostenGrpDetailColl
            curKey = "D" & curKoKGD.ID
            curDIN = curKoKGD.DINNummer
            Application.DoEvents()
            ' The string-array overload splits on the whole separator text, not on single
            ' characters.
            locStufe = Convert.ToInt16(curDIN.Split(parSeps, StringSplitOptions.None).Length)
            If curKoKGD.Stufe <> locStufe Then
                curKoKGD.Stufe = locStufe
                If curKoKGD.GeloeschtEingefuegtGeaendertKZ = "" Then curKoKGD.GeloeschtEingefuegtGeaendertKZ = "U"
            End If

            If locStufe = 1 Then
                ' RootChild
                parentKoKGD = CType(Me.TvDetailTree.Nodes.Item("MYROOT").Tag, cKoKostenGrpDetail)
                locParent = Me.TvDetailTree.Nodes.Item("MYROOT")
            Else
                ' Suche Parent
                Dim parentDIN As String = curKoKGD.ParentDINNummer
                ' A stored parent that does not appear in the DIN followed by the separator marks
                ' the detail "U", which in turn makes the next step derive the parent from the
                ' DIN.
                If ((Not (parentDIN Is Nothing)) AndAlso (Not curDIN.Contains(parentDIN & parSep))) AndAlso (curKoKGD.GeloeschtEingefuegtGeaendertKZ = "") Then
                    curKoKGD.GeloeschtEingefuegtGeaendertKZ = "U"
                End If
                Dim locCol As IEnumerable(Of cKoKostenGrpDetail)
                ' With no stored parent, or any change flag set, the parent DIN is rebuilt by
                ' dropping the last part: "300.310.311" gives "300.310".
                If ((parentDIN Is Nothing) Or (curKoKGD.GeloeschtEingefuegtGeaendertKZ <> "")) Then
                    Dim keysColl As New List(Of String)(curKoKGD.DINNummer.Split(Separator))
                    Dim locStufeKLA As Short = CShort(keysColl.Count)
                    keysColl.RemoveAt(keysColl.Count - 1)
                    parentDIN = String.Join(Separator, keysColl)
                End If
                locCol = KoKostenGrpDetailCol.OfType(Of cKoKostenGrpDetail).Where(Function(x) (x.DINNummer = parentDIN))
                If (locCol.Count > 0) Then
                    parentKoKGD = locCol.First
                    ' Find searches the whole tree for the parent's key, so the parent must
                    ' already have been added; if not, locParent is Nothing and the Add below
                    ' fails into the Catch, leaving this detail out of the tree.
                    locParent = Me.TvDetailTree.Nodes.Find("D" & parentKoKGD.ID, True).FirstOrDefault
                Else
                    ' Any parent DIN that no detail has sends the detail to the root.
                    parentKoKGD = CType(Me.TvDetailTree.Nodes.Item("MYROOT").Tag, cKoKostenGrpDetail)
                    locParent = Me.TvDetailTree.Nodes.Item("MYROOT")
                End If
            End If

            ' The parent is written back to ParentDINNummer here, so the detail records whichever
            ' parent the tree actually used.
            Try
                ' Add node
                locParent = locParent.Nodes.Add(curKey, curDIN)
                If (curKoKGD.ParentDINNummer <> parentKoKGD.DINNummer) Then
                    curKoKGD.ParentDINNummer = parentKoKGD.DINNummer
                    If curKoKGD.GeloeschtEingefuegtGeaendertKZ = "" Then curKoKGD.GeloeschtEingefuegtGeaendertKZ = "U"
                End If
                curKoKGD.Stufe = locStufe
                locParent.Tag = curKoKGD

                ' Alle Nodes im Tree cachen, fuer bessere Geschwindigkeit
                TvDetailTreeNodeCache.Add(locParent.Name, locParent)
            Catch ex As Exception
                ' Stop suspends in the debugger only when IsDesignNET is true; otherwise the
                ' failing detail is skipped and the loop goes on.
                If IsDesignNET() Then Stop
            End Try
        Next curKoKGD

        If IsDesignNET() Then
            printTreeViewToDirektfenster(Me.TvDetailTree.Nodes.Item(0))
        End If

    End Sub

    ''' <summary>
    ''' Builds the tree from the stored Stufe values alone: each detail goes below the nearest node
    ''' on the current path whose Stufe is lower than its own.
    ''' </summary>
    Private Sub fillTreeByStufe()

        ' ablegen um das compilerwarning wann immer möglich zu unterdrücken
        ' Als Local um nicht in den globalen Scope aufzunehmen
        Dim locKoKostenGrpDetailColl As New Collection

        ' This check reads the database, so a single row with Stufe 0 or NULL for this head sends
        ' the whole build to the separator or prefix method.
        If Not isDetailStufeFilledKonsequent() Then
            If Me.Separator <> "" Then
                Me.fillTree_WithSep(Me.Separator)
                Exit Sub
            Else
                Me.fillTree()
                Exit Sub
            End If
        End If

        locKoKostenGrpDetailColl = KoKostenGrpDetailCol

        If locKoKostenGrpDetailColl.Count >= 0 Then
            Me.TvDetailTree.Nodes.Clear()
            TvDetailTreeNodeCache.Clear()
            Me.TvDetailTree.Nodes.Add("MYROOT", "MyRoot")

            Dim locTN As TreeNode
            locTN = Me.TvDetailTree.Nodes.Item("MYROOT")

            Dim locKoKGD1 As New cKoKostenGrpDetail
            locKoKGD1.Stufe = 0
            ' The root gets Stufe 0, which stops the upward walk for every detail with Stufe 1 or
            ' more.
            Me.TvDetailTree.Nodes.Item("MYROOT").Tag = locKoKGD1

            ' Alle Nodes im Tree cachen, fuer bessere Geschwindigkeit
            TvDetailTreeNodeCache.Add(locTN.Name, locTN)

            Dim locKoKGD As cKoKostenGrpDetail
            For Each locKoKGD In locKoKostenGrpDetailColl

                Dim parKoKGD As cKoKostenGrpDetail = CType(locTN.Tag, cKoKostenGrpDetail)

                Dim curKey As String = "D" & locKoKGD.ID
                Dim curText As String = locKoKGD.DINNummer

                Application.DoEvents()

                Dim locKGDStufe As Integer
                ' Example with Stufen 1, 2, 2, 1: the second 2 climbs past the first 2 and lands
                ' under the 1, and the last 1 climbs to the root.
                locKGDStufe = locKoKGD.Stufe()
                Dim locParentStufe As Integer
                locParentStufe = parKoKGD.Stufe

                ' Track up
                While locParentStufe >= locKGDStufe
                    locTN = locTN.Parent
                    locParentStufe = CType(locTN.Tag, cKoKostenGrpDetail).Stufe
                End While

                ' Only the Add and the caching are guarded; if they fail, locTN stays on the
                ' previous node and the detail is missing from the tree.
                Try
                    ' Add node
                    locTN = locTN.Nodes.Add(curKey, curText)
                    locTN.Tag = locKoKGD

                    ' Alle Nodes im Tree cachen, fuer bessere Geschwindigkeit
                    TvDetailTreeNodeCache.Add(locTN.Name, locTN)
                Catch ex As Exception
                End Try
            Next
        End If

    End Sub

    ''' <summary>
    ''' True only when the query returns exactly one row and that row counts no detail of this head
    ''' with Stufe 0 or NULL; any other result shape gives False.
    ''' </summary>
    Private Function isDetailStufeFilledKonsequent() As Boolean
        isDetailStufeFilledKonsequent = False

        Dim locFDBN As String
        Dim locSQLStr As String
        Dim locSqlResultHTCol As Generic.List(Of Hashtable)
        Dim locHT As Hashtable

        locFDBN = Me.FullDatabaseName()
        locSQLStr = "SELECT COUNT(*) AS ANZ_STUFE_NOT_FILLED FROM KostenGRPDetail WHERE HeadID = " & ID & " AND ((Stufe = 0) OR (Stufe IS NULL))"
        locSqlResultHTCol = BPDBEngine.SetUpSELECT(locFDBN, locSQLStr)

        If locSqlResultHTCol.Count = 1 Then
            locHT = locSqlResultHTCol(0)
            isDetailStufeFilledKonsequent = (CLng(locHT.Item("ANZ_STUFE_NOT_FILLED")) = 0)
        End If
    End Function

    ' parNodeParent is expected to be the Kostengruppen struct to get all Leafs from (in Laden())
    Friend Sub getAllLeafsKostenGrpDetailRekursiv(ByVal parNodeParent As TreeNode, ByVal parKeysCollection As Collection)
        Dim kgdItem As cKoKostenGrpDetail

        ' A node without children is itself a leaf, so calling this on an empty root returns only
        ' the root's blank detail. Keys are node names, and a name already in the collection makes
        ' Add throw.
        If (parNodeParent.Nodes.Count = 0) Then
            kgdItem = CType(parNodeParent.Tag, cKoKostenGrpDetail)
            parKeysCollection.Add(kgdItem, parNodeParent.Name)
        Else
            ' Roll Down to collect leafes
            For Each locTN As TreeNode In parNodeParent.Nodes
                getAllLeafsKostenGrpDetailRekursiv(locTN, parKeysCollection)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Collects every descendant in pre-order, but not the starting node itself; keys are the node
    ''' names.
    ''' </summary>
    Public Sub getAllChildsKostenGrpDetailRekursiv(ByVal parNodeParent As TreeNode, ByVal parKeysCollection As Collection)
        For Each locTN As TreeNode In parNodeParent.Nodes
            Dim kgdItem As cKoKostenGrpDetail = CType(locTN.Tag, cKoKostenGrpDetail)
            parKeysCollection.Add(kgdItem, locTN.Name)
            getAllChildsKostenGrpDetailRekursiv(locTN, parKeysCollection)
        Next
    End Sub

    Private Sub printTreeViewToDirektfenster(ByVal locNode As TreeNode)
        Dim locNodeSub As TreeNode

        For Each locNodeSub In locNode.Nodes
            printTreeViewToDirektfenster(locNodeSub)
        Next
    End Sub

    ''' <summary>
    ''' Returns the original text cut after its last non-zero character. Zeros become spaces and
    ''' TrimEnd gives the length, so "3100" gives "31" and "300" gives "3", and trailing spaces in
    ''' the input are dropped too.
    ''' </summary>
    Private Function deletePendingZeros(ByVal parStr As String) As String
        Dim locStr As String

        locStr = parStr
        locStr = locStr.Replace("0"c, " "c)
        locStr = locStr.TrimEnd()
        deletePendingZeros = parStr.Substring(0, locStr.Length)
    End Function

    ''' <summary>
    ''' Duplicates are detected by DIN number only, by searching a ",a,b,c," list for ",new,". A new
    ''' detail goes before the first suitable later entry, or is appended when there is none.
    ''' </summary>
    Public Function InsertDetailInCollection(ByVal parKoKostenGrpDetail As cKoKostenGrpDetail) As Integer
        ' Rueckgabe:
        ' 0 ... Neue Detailposition (Nummer) wurde eingefügt
        ' 1 ... Detailposition (Nummer) war bereits vorhanden => kein Einfügen

        Dim result As Integer
        Dim KoKostenGrpDetailColumnswidth As String = ""

        Dim curKoKGD As cKoKostenGrpDetail
        Dim locKoKGD As cKoKostenGrpDetail

        For Each curKoKGD In KoKostenGrpDetailCol
            KoKostenGrpDetailColumnswidth = KoKostenGrpDetailColumnswidth & "," & curKoKGD.DINNummer
        Next curKoKGD
        KoKostenGrpDetailColumnswidth = KoKostenGrpDetailColumnswidth & ","

        If KoKostenGrpDetailColumnswidth.Contains("," & parKoKostenGrpDetail.DINNummer & ",") Then
            result = 1
        Else
            Dim curKey As String = "D" & parKoKostenGrpDetail.ID
            Dim locSerial As Integer = -1

            ' Neuen Detail serial ermitteln.
            If parKoKostenGrpDetail.ID = 0 Then
                ' A detail with ID 0 gets an ID one below the lowest negative ID present: with -1
                ' and -3 present it becomes -4 with key "D-4", and with none present it becomes
                ' -1. Other IDs keep their own key.
                locSerial = 0
                For Each locKoKGD In KoKostenGrpDetailCol
                    If locKoKGD.ID < 0 Then
                        ' locKoKGD.ID ist negative
                        Dim curSerial As Integer = Math.Abs(locKoKGD.ID)
                        If locSerial < curSerial Then locSerial = curSerial
                    End If
                Next
            End If

            ' Neuen Detail eindeutigen key erzeugen.
            If locSerial >= 0 Then
                locSerial = locSerial + 1
                curKey = "D" & "-" & locSerial
                parKoKostenGrpDetail.ID = -locSerial
            End If

            Dim inserted As Boolean = False
            ' Without a Separator the detail goes before the first entry with a larger DIN by
            ' string comparison, which keeps an ascending collection ascending; Stufe and
            ' ParentDINNummer are left untouched.
            If Len(Separator) = 0 Then
                ' old style

                ' In die Position der richtigen (undefinierten) Order einfügen.
                For Each locKoKGD In KoKostenGrpDetailCol
                    If (locKoKGD.DINNummer > parKoKostenGrpDetail.DINNummer) Then
                        Dim next_key As String = "D" & locKoKGD.ID
                        KoKostenGrpDetailCol.Add(parKoKostenGrpDetail, curKey, next_key)
                        inserted = True
                        Exit For
                    End If
                Next
            Else
                ' new style based on Separator
                Dim keysColl As New List(Of String)(parKoKostenGrpDetail.DINNummer.Split(Separator))
                ' Level is the number of separator parts, and the parent DIN is all parts but the
                ' last.
                Dim locStufe As Short = CShort(keysColl.Count)
                keysColl.RemoveAt(keysColl.Count - 1)
                Dim parDIN As String = String.Join(Separator, keysColl)
                parKoKostenGrpDetail.Stufe = locStufe
                ' Candidates are later siblings, or any higher-level entry whose DIN is greater
                ' than the parent's. For "300.320" among 300, 300.310, 300.330, 400 they are
                ' 300.330 and 400, and the smallest, 300.330, becomes the insertion point.
                Dim childDINCol As IEnumerable(Of cKoKostenGrpDetail) = KoKostenGrpDetailCol.OfType(Of cKoKostenGrpDetail).Where(Function(x) ((x.ParentDINNummer = parDIN) And (x.DINNummer > parKoKostenGrpDetail.DINNummer)) Or ((x.DINNummer > parDIN) And (x.Stufe <= locStufe - 1))).OrderBy(Function(x) x.DINNummer)
                If (childDINCol.Count > 0) Then
                    Dim next_key As String = "D" & childDINCol.First.ID
                    parKoKostenGrpDetail.ParentDINNummer = parDIN
                    KoKostenGrpDetailCol.Add(parKoKostenGrpDetail, curKey, next_key)
                    inserted = True
                End If
            End If

            ' ParentDINNummer is set only on the insert-before path, so an appended
            ' separator-style detail keeps whatever parent it had.
            If Not inserted Then ' Nothing inserted yet
                KoKostenGrpDetailCol.Add(parKoKostenGrpDetail, curKey)
            End If

            result = 0
        End If

        InsertDetailInCollection = result
    End Function

    ''' <summary>
    ''' Rebuilds the collection in SortedList key order by DINNummer; a duplicate DIN number makes
    ''' SL.Add throw before the Clear, so the collection stays unchanged.
    ''' </summary>
    Private Sub SortCollectionByNumber()
        Dim curKGD As cKoKostenGrpDetail
        Dim SL As SortedList

        If Me.KoKostenGrpDetailCol.Count > 0 Then
            ' sortierte Namensliste erzeugen
            SL = New SortedList()
            For Each curKGD In KoKostenGrpDetailCol
                SL.Add(curKGD.DINNummer, curKGD)
            Next curKGD

            ' Collection löschen
            KoKostenGrpDetailCol.Clear()

            ' Collection mit sortierter DIN-Liste neu aufbauen
            Dim locIDE As IDictionaryEnumerator
            locIDE = SL.GetEnumerator()
            While locIDE.MoveNext()
                curKGD = CType(locIDE.Value, cKoKostenGrpDetail)
                KoKostenGrpDetailCol.Add(curKGD, "D" & curKGD.ID)
            End While
        End If

    End Sub

    ''' <summary>
    ''' Linear search that returns the first detail with exactly this DIN number, or Nothing.
    ''' </summary>
    Public Function GetDetailByNumber(ByVal parNr As String) As cKoKostenGrpDetail
        Dim curKGD As cKoKostenGrpDetail
        Dim locResult As cKoKostenGrpDetail = Nothing

        For Each curKGD In KoKostenGrpDetailCol
            If curKGD.DINNummer = parNr Then
                locResult = curKGD
                Exit For
            End If
        Next curKGD
        Return locResult
    End Function

    ''' <summary>
    ''' Returns Nothing for a detail placed directly under MYROOT.
    ''' </summary>
    Public Function GetParent(ByVal parKoKostenGrpDetail As cKoKostenGrpDetail) As cKoKostenGrpDetail
        Dim ParentNode As TreeNode
        Dim result As cKoKostenGrpDetail = Nothing
        Dim curNode As TreeNode

        ' The lookup uses the node cache, so the detail must have been in the collection when the
        ' tree was last filled; if its key is not cached, curNode is Nothing and reading its
        ' Parent throws.
        curNode = CType(TvDetailTreeNodeCache("D" & parKoKostenGrpDetail.ID), TreeNode)
        ParentNode = curNode.Parent
        If ParentNode IsNot Nothing AndAlso ParentNode.Name <> "MYROOT" Then result = CType(ParentNode.Tag, cKoKostenGrpDetail)

        Return result
    End Function

    ''' <summary>
    ''' Returns Nothing when the ID is not in the current tree, for example a detail inserted since
    ''' the last fill.
    ''' </summary>
    Public Function GetTreeNodeById(ByVal parIdDetail As Long) As TreeNode
        Dim locResult As TreeNode = Nothing

        If TvDetailTreeNodeCache.Contains("D" & parIdDetail) Then
            locResult = CType(TvDetailTreeNodeCache("D" & parIdDetail), TreeNode)
        End If

        Return locResult
    End Function

    ''' <summary>
    ''' Collects exactly the details whose TreeView Level equals parStufe (root is 0, so 1 means
    ''' top-level entries). With a list of IDs, only details that have one of those IDs, either
    ''' themselves or through an ancestor, are kept.
    ''' </summary>
    Public Function GetCollOfDetailsOfStufe(ByVal parStufe As Long, ByVal parParentIdsSepByKomma As String) As Collection
        ' Collection der Details bis parStufe
        ' parParentIdsSepByKomma kann auch parameterlos übergeben werden, dann aktuelle blanko-collection.

        Dim CollOfDetails = New Collection
        Dim locRetCollOfDetails = New Collection

        Dim nodeRoot As TreeNode
        nodeRoot = TvDetailTree.Nodes(0)

        getCollOfDetailsOfStufeRek(parStufe, nodeRoot, CollOfDetails)

        If parParentIdsSepByKomma <> "" Then
            ' Commas wrap the list so ID 1 does not match inside ",12,".
            Dim parIds = "," & parParentIdsSepByKomma & ","
            For Each det As cKoKostenGrpDetail In CollOfDetails
                Dim parentAddet As Boolean = False
                Dim curDET As cKoKostenGrpDetail

                curDET = det
                ' Climbs through GetParent up to the top level, so every detail here must be in
                ' the node cache.
                While curDET IsNot Nothing
                    Dim idstring As String = "," & curDET.ID & ","
                    If parIds.Contains(idstring) Then
                        parentAddet = True
                        Exit While
                    End If
                    curDET = Me.GetParent(curDET)
                End While

                If parentAddet Then
                    locRetCollOfDetails.Add(det, "D" & det.ID)
                End If

            Next

        Else
            ' With an empty ID list the unfiltered collection is returned as is.
            locRetCollOfDetails = Nothing
            locRetCollOfDetails = CollOfDetails
        End If

        Return locRetCollOfDetails
    End Function

    Private Sub getCollOfDetailsOfStufeRek(ByVal parStufe As Long, ByVal parParentNode As TreeNode, ByVal parOutCollOfDetail As Collection)
        Dim locDet As cKoKostenGrpDetail

        Dim locColOfDetails = parOutCollOfDetail

        For Each tn As TreeNode In parParentNode.Nodes
            ' Recursion goes below a node only while its Level is under parStufe, so deeper parts
            ' of the tree are never visited.
            If tn.Level = parStufe Then
                locDet = CType(tn.Tag, cKoKostenGrpDetail)
                locColOfDetails.Add(locDet, tn.Name)
            End If
            If (tn.Level < parStufe) Then
                getCollOfDetailsOfStufeRek(parStufe, tn, locColOfDetails)
            End If
        Next
    End Sub

    ''' <summary>
    ''' True when a project with this number exists. Names found not to be projects are remembered,
    ''' so later calls with them return False without querying again.
    ''' </summary>
    Public Shared Function IsKGArtProjektSpezifisch(ByVal parKGName As String) As Boolean
        ' Bei true -> ist Projektabhängig, sonst nicht
        Dim result As Boolean
        Dim locIstProjekt As Boolean = False
        ' A Static local in a Shared function, so the cache is shared by every call in the process
        ' and is never cleared.
        Static locCache As Hashtable = Nothing

        If locCache Is Nothing Then
            locCache = New Hashtable
        End If

        If locCache.ContainsKey(parKGName) Then
            result = False
        Else
            ' Positive results are not cached, so each call for a project name queries the project
            ' again.
            Dim obj As cBaseProjekt = New cBaseProjekt With {.ProNr = parKGName}
            If obj.Exist() > 0 Then
                locIstProjekt = True
            Else
                locCache.Add(parKGName, parKGName)
            End If

            result = locIstProjekt
        End If

        Return result
    End Function

    Public Function IsKGArtProjektSpezifisch() As Boolean
        Return IsKGArtProjektSpezifisch(Me.Name)
    End Function

    ''' <summary>
    ''' Fixed codes map to fixed labels, and "AKS" and "LB" pass through unchanged. A
    ''' project-specific name loads that head without details and shows its ProjektSpezialKG
    ''' followed by the name in square brackets, but only when the head exists.
    ''' </summary>
    Public Shared Function GetAnzeigeNameFromName(ByVal parName As String) As String
        Dim locResult As String = parName

        If parName = "DIN18" Then
            locResult = "DIN 276:2018"
        ElseIf parName = "DIN06" Then
            locResult = "DIN 276:2008"
        ElseIf parName = "DIN93" Then
            locResult = "DIN 276:1993"
        ElseIf parName = "DIN81" Then
            locResult = "DIN 276:1981"
        ElseIf parName = NachElemente Then
            locResult = "ELEMENT"
        ElseIf parName <> "AKS" AndAlso parName <> "LB" AndAlso
            IsKGArtProjektSpezifisch(parName) Then
            Dim locHead As New cKoKostenGrpHead
            locHead.Name = parName
            locHead.Laden(True)
            If locHead.ID > 0 Then
                locResult = locHead.ProjektSpezialKG + " [" + parName + "]"
            End If
        End If

        Return locResult
    End Function

    ''' <summary>
    ''' Reverses GetAnzeigeNameFromName. For a bracketed display name, the text between the first
    ''' "[" and the first "]" is returned, and only when it names an existing project; "X [P1]"
    ''' gives "P1" if project P1 exists. Anything else is returned unchanged.
    ''' </summary>
    Public Shared Function GetNameFromAnzeigeName(ByVal parAnzeigeName As String) As String
        ' Entweder Name [DIN-Name] oder Name [Projekspezifische KG Name]
        Dim locResult As String = parAnzeigeName
        Dim locSQ As String = "["
        Dim locSH As String = "]"
        Dim locPos1 As Integer
        Dim locPos2 As Integer

        If parAnzeigeName = "DIN 276:2018" Then
            locResult = "DIN18"
        ElseIf parAnzeigeName = "DIN 276:2008" Then
            locResult = "DIN06"
        ElseIf parAnzeigeName = "DIN 276:1993" Then
            locResult = "DIN93"
        ElseIf parAnzeigeName = "DIN 276:1981" Then
            locResult = "DIN81"
        ElseIf parAnzeigeName = "ELEMENT" Then
            locResult = NachElemente
        ElseIf parAnzeigeName <> "AKS" AndAlso parAnzeigeName <> "LB" AndAlso
            (parAnzeigeName.Contains(locSQ) And parAnzeigeName.Contains(locSH)) Then

            ' Projektspezifisch
            locPos1 = parAnzeigeName.IndexOf(locSQ)
            locPos2 = parAnzeigeName.IndexOf(locSH)
            ' A "]" that comes before the first "[" leaves the input unchanged.
            If locPos1 < locPos2 Then
                Dim locKGName As String
                ' Name aus eckiger Klammer aus parAnzeigeName herauskopieren.
                locKGName = parAnzeigeName.Substring(locPos1 + 1, locPos2 - locPos1 - 1)
                If IsKGArtProjektSpezifisch(locKGName) Then
                    ' Wenn es sich tatsächlich um eine projektspezifischen KG-Art handelt,
                    ' dann übernehmen, ansonsten nicht übernehmen.
                    locResult = locKGName
                End If
            End If
        End If

        Return locResult
    End Function

End Class
End Namespace
