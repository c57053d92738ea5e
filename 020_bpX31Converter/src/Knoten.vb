' Keeps a tree of breakdown nodes that mirrors the GAEB structure being written, so a category or
' position is created once even when many input lines refer to it. Each node holds its id, an
' optional index, and the GAEB body, item list or quantity determination written for it.
' CreateHierarchy descends along a list of hierarchy numbers and creates missing category nodes
' together with their GAEB categories. It then finds or creates the position and appends one
' take-off entry per call, writing through the GAEBCreator found via the ancestors.
Imports GXMLTBV32
Class Knoten

    Private _Parent As Knoten
    Private _Children As List(Of Knoten)
    Private _GAEBNode As GXML_BoQBodyQD
    Private _Itemlist As GXML_ItemlistQD
    ''' <summary>
    ''' Holds the quantity determination of the position's item, not the item itself, and only
    ''' position nodes set it.
    ''' </summary>
    Private _Item As GXML_QtyDeterm
    Private _Id As String
    Private _Index As String

    Public Sub New(ByVal NewId As String)
        Children = New List(Of Knoten)
        _Id = NewId
    End Sub

    ''' <summary>
    ''' Asks each ancestor in turn, so a writer is found only if some ancestor overrides this
    ''' property; a plain parentless node returns Nothing.
    ''' </summary>
    Public Overridable ReadOnly Property GAEBWriter As GAEBCreator
        Get
            If Parent IsNot Nothing Then
                Return Parent.GAEBWriter
            Else
                Return Nothing
            End If
        End Get
    End Property

    ' Default constructor
    Public Sub New()
        Children = New List(Of Knoten)
    End Sub

    Public Property Parent() As Knoten
        Get
            Return _Parent
        End Get
        Set(value As Knoten)
            _Parent = value
        End Set
    End Property
    Public Property Children() As List(Of Knoten)
        Get
            Return _Children
        End Get
        Set(value As List(Of Knoten))
            _Children = value
        End Set
    End Property

    Public Property GAEBNode As GXML_BoQBodyQD
        Get
            Return _GAEBNode
        End Get
        Set(value As GXML_BoQBodyQD)
            _GAEBNode = value
        End Set
    End Property

    Public Property Itemlist As GXML_ItemlistQD
        Get
            Return _Itemlist
        End Get
        Set(value As GXML_ItemlistQD)
            _Itemlist = value
        End Set
    End Property

    Public Property Item As GXML_QtyDeterm
        Get
            Return _Item
        End Get
        Set(value As GXML_QtyDeterm)
            _Item = value
        End Set
    End Property
    Public Property Id() As String
        Get
            Return _Id
        End Get
        Set(value As String)
            _Id = value
        End Set
    End Property
    Public Property Index() As String
        Get
            Return _Index
        End Get
        Set(value As String)
            _Index = value
        End Set
    End Property
    Public Sub Add(Child As Knoten)
        Children.Add(Child)
        Child.Parent = Me
    End Sub
    Public Sub Add(Child As Knoten, HierNr As String)
        Children.Add(Child)
        Child.Parent = Me
    End Sub
    ''' <summary>
    ''' Matches on both Id and Index. VB string equality treats Nothing and "" as equal, so category
    ''' nodes, whose Index stays Nothing, are found with the default empty Index. Returns the first
    ''' match, or Nothing.
    ''' </summary>
    Public Function GetChild(PosNr As String, Optional Index As String = "") As Knoten
        Dim MyNode As IEnumerable(Of Knoten) = From Child As Knoten In Children
                                               Where Child.Id = PosNr And Child.Index = Index
                                               Select Child

        If MyNode IsNot Nothing AndAlso MyNode.Count > 0 Then
            Return MyNode.FirstOrDefault
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Joins ids from the root down with dots. For example, root "LV", category "01" and position
    ''' "0010" give "LV.01.0010".
    ''' </summary>
    Public Function GetId() As String
        If Parent Is Nothing Then
            Return Id
        Else
            Return Parent.GetId & "." & Id
        End If
    End Function

    ''' <summary>
    ''' Consumes HierNrs from the front, one entry per level, so the caller's list is empty
    ''' afterwards, and First throws if the list starts empty. For example, with ["01","02"] and
    ''' position "0010", it finds or makes category 01, then 02 under it, then position 0010 in the
    ''' item list of 02, and adds one take-off entry.
    ''' </summary>
    Friend Sub CreateHierarchy(HierNrs As List(Of String), PosNr As String, Da11Info As DA11Infos)
        Dim Kat As String = HierNrs.First
        Dim ChildNode As Knoten = GetChild(Kat)
        Dim ctgyBodyNode As GXML_BoQBodyQD
        If ChildNode Is Nothing Then
            ' A blank hierarchy number means there is no category at this level, so the position
            ' goes under the current node and uses that node's body.
            If String.IsNullOrWhiteSpace(Kat) Then
                'kein Kapitel
                ChildNode = Me
                Kat = ChildNode.Id
            Else
                ChildNode = New Knoten(Kat)

                'wenn kein passendes Kind vorhanden
                'neues Kind mit Hierarchienummer
                ChildNode.Id = Kat
                Add(ChildNode, Kat)

                'GAEB 31
                ctgyBodyNode = GaebWriter.BuildCategory(GAEBNode, Kat)
                ' The category's body becomes the child's GAEBNode, which is where its
                ' subcategories or its item list are created.
                ChildNode.GAEBNode = ctgyBodyNode
            End If
        End If

        'Für Rekursion die erste Hierarchienummer entfernen
        HierNrs.RemoveAt(0)

        If HierNrs.Count > 0 Then
            ChildNode.CreateHierarchy(HierNrs, PosNr, Da11Info)
        Else

            'Itemlist anlegen
            If ChildNode.Itemlist Is Nothing Then
                ' The item list is created once per node, when the first position reaches it.
                ChildNode.Itemlist = GaebWriter.CreateItemlist(ChildNode.GAEBNode)
            End If
            'Positionknoten suchen
            Dim PosNode As Knoten = ChildNode.GetChild(PosNr, Da11Info.IndexNr)

            ' A position is created once per pair of id and index. Later lines with the same pair
            ' reuse its quantity determination and only add entries.
            If PosNode Is Nothing Then

                'Positionknoten neu anlegen
                PosNode = New Knoten(PosNr)
                PosNode.Id = PosNr
                PosNode.Index = Da11Info.IndexNr
                ChildNode.Add(PosNode, PosNr)


                'neues Item erzeugen
                Dim gCurrentItem As GXML_ItemQD = GaebWriter.CreateItem(ChildNode.Itemlist, PosNode.Id, PosNode.Index)

                PosNode.Item = GaebWriter.CreateQtyDeterm(gCurrentItem)

            End If

            ' Each call adds a new entry, so every input line yields its own take-off row.
            Dim lQtyDetermitem As GXML_QDetermItem = GaebWriter.CreateQtyDetermItem(PosNode.Item)


            'QTakeOff schreiben
            GaebWriter.CreateQTakeOff(lQtyDetermitem, Da11Info.Row)

            'Begründung
            If Not String.IsNullOrEmpty(Da11Info.BVBSExplanation) Then
                GaebWriter.CreateBVBSExplanation(lQtyDetermitem, Da11Info.BVBSExplanation)
            End If

            'Alle Order
            If Da11Info.Split1Kat And Not String.IsNullOrEmpty(Da11Info.Split1) Then
                ' A catalog assignment is written only when its split flag is set and the line
                ' carries a code for it.
                GaebWriter.CreateCtlgAssign(lQtyDetermitem, "SPLIT1", Da11Info.Split1)
            End If

            If Da11Info.Split2Kat And Not String.IsNullOrEmpty(Da11Info.Split2) Then
                GaebWriter.CreateCtlgAssign(lQtyDetermitem, "SPLIT2", Da11Info.Split2)
            End If

            If Da11Info.Split3Kat And Not String.IsNullOrEmpty(Da11Info.Split3) Then
                GaebWriter.CreateCtlgAssign(lQtyDetermitem, "SPLIT3", Da11Info.Split3)
            End If

        End If
    End Sub
End Class
