' Stand-in for the GAEB DA XML tool box 3.2 (GXMLTBV32), which is not to be had here.
' It keeps the document that the caller builds as a System.Xml.Linq tree and writes it as GAEB DA XML.
' Each create_X adds an element X under the element an accessor stands on and returns its object id;
' the property X hands out a new accessor for the X children, standing on the first one until
' gSeekByObjID moves it. Only the members that the callers use are here.
Imports System.Xml.Linq

''' <summary>An accessor: stands on one element of the document.</summary>
Public Class GXML_Element
    Friend Root As GXML_GAEB
    Friend Current As XElement

    Friend Function Bind(Of T As {GXML_Element, New})(ByVal name As String) As T
        Dim accessor As New T
        accessor.Root = Root
        accessor.Current = Container(name).Element(name)
        Return accessor
    End Function

    ''' <summary>The element that holds children of this name: GAEB keeps a BoQ's breakdown and catalogues in its BoQInfo.</summary>
    Friend Function Container(ByVal name As String) As XElement
        If Current.Name.LocalName = "BoQ" AndAlso (name = "BoQBkdn" OrElse name = "Ctlg") Then
            Dim info As XElement = Current.Element("BoQInfo")
            If info Is Nothing Then
                info = New XElement("BoQInfo")
                Dim body As XElement = Current.Element("BoQBody")
                If body Is Nothing Then Current.Add(info) Else body.AddBeforeSelf(info)
            End If
            Return info
        End If
        Return Current
    End Function

    Friend Function Create(ByVal name As XName) As Integer
        Dim element As New XElement(name)
        Container(name.LocalName).Add(element)
        Return Root.Register(element)
    End Function

    Public Sub gSeekByObjID(ByVal ObjID As Integer)
        Current = Root.Objects(ObjID)
    End Sub

    Public Sub gSetValue(ByVal Value As String)
        Current.Value = Value
    End Sub

    Friend Function GetText(ByVal name As String) As String
        Dim child As XElement = Current.Element(name)
        Return If(child Is Nothing, "", child.Value)
    End Function

    Friend Sub SetText(ByVal name As String, ByVal value As String)
        Current.SetElementValue(name, value)
    End Sub

    Friend Function GetAttribute(ByVal name As String) As String
        Dim attribute As XAttribute = Current.Attribute(name)
        Return If(attribute Is Nothing, "", attribute.Value)
    End Function

    Friend Sub SetAttribute(ByVal name As String, ByVal value As String)
        Current.SetAttributeValue(name, value)
    End Sub
End Class

''' <summary>The document: GAEB root element, object ids, serial number.</summary>
Public Class GXML_GAEB
    Inherits GXML_Element

    Friend Objects As New Dictionary(Of Integer, XElement)
    Private _SerialNumber As String = ""

    Public Sub New()
        gFlush()
    End Sub

    Friend Function Register(ByVal element As XElement) As Integer
        Dim id As Integer = Objects.Count + 1
        Objects.Add(id, element)
        Return id
    End Function

    ''' <summary>Drops the document and starts an empty one.</summary>
    Public Sub gFlush()
        Root = Me
        Current = New XElement("GAEB")
        Objects.Clear()
    End Sub

    Public Sub gSetSerialNumber(ByVal SerialNumber As String)
        _SerialNumber = SerialNumber
    End Sub

    ''' <summary>Writes the document in the GAEB DA XML namespace of its exchange phase and version.</summary>
    Public Sub gWrite(ByVal FileName As String)
        Dim document As New XElement(Current)
        Dim version As String = "3.2"
        Dim info As XElement = document.Element("GAEBInfo")
        If info IsNot Nothing AndAlso info.Element("Version") IsNot Nothing Then version = info.Element("Version").Value
        Dim phase As String = ""
        For Each dp As XElement In document.Descendants("DP")
            phase = dp.Value
            Exit For
        Next
        Dim ns As XNamespace = "http://www.gaeb.de/GAEB_DA_XML/DA" & phase & "/" & version
        For Each element As XElement In document.DescendantsAndSelf()
            If element.Name.Namespace = XNamespace.None Then element.Name = ns + element.Name.LocalName
        Next
        Call New XDocument(New XDeclaration("1.0", "utf-8", Nothing), document).Save(FileName)
    End Sub

    Public Function create_GAEBInfo() As Integer
        Return Create("GAEBInfo")
    End Function
    Public ReadOnly Property GAEBInfo As GXML_GAEBInfo
        Get
            Return Bind(Of GXML_GAEBInfo)("GAEBInfo")
        End Get
    End Property

    Public Function create_QtyDeterm() As Integer
        Return Create("QtyDeterm")
    End Function
    Public ReadOnly Property QtyDeterm As GXML_QtyDetermination
        Get
            Return Bind(Of GXML_QtyDetermination)("QtyDeterm")
        End Get
    End Property
End Class

Public Class GXML_GAEBInfo
    Inherits GXML_Element
    Public Property Version As String
        Get
            Return GetText("Version")
        End Get
        Set(value As String)
            SetText("Version", value)
        End Set
    End Property
    Public Property VersDate As String
        Get
            Return GetText("VersDate")
        End Get
        Set(value As String)
            SetText("VersDate", value)
        End Set
    End Property
    Public Property [Date] As String
        Get
            Return GetText("Date")
        End Get
        Set(value As String)
            SetText("Date", value)
        End Set
    End Property
    Public Property Time As String
        Get
            Return GetText("Time")
        End Get
        Set(value As String)
            SetText("Time", value)
        End Set
    End Property
    Public Property ProgName As String
        Get
            Return GetText("ProgName")
        End Get
        Set(value As String)
            SetText("ProgName", value)
        End Set
    End Property
End Class

''' <summary>The QtyDeterm element below GAEB: the quantity determination of an exchange phase.</summary>
Public Class GXML_QtyDetermination
    Inherits GXML_Element
    Public Property DP As String
        Get
            Return GetText("DP")
        End Get
        Set(value As String)
            SetText("DP", value)
        End Set
    End Property

    Public Function create_QtyDetermInfo() As Integer
        Return Create("QtyDetermInfo")
    End Function
    Public ReadOnly Property QtyDetermInfo As GXML_QtyDetermInfo
        Get
            Return Bind(Of GXML_QtyDetermInfo)("QtyDetermInfo")
        End Get
    End Property

    Public Function create_BoQ() As Integer
        Return Create("BoQ")
    End Function
    Public ReadOnly Property BoQ As GXML_BoQQD
        Get
            Return Bind(Of GXML_BoQQD)("BoQ")
        End Get
    End Property
End Class

Public Class GXML_QtyDetermInfo
    Inherits GXML_Element
    Public Property MethodDescription As String
        Get
            Return GetText("MethodDescription")
        End Get
        Set(value As String)
            SetText("MethodDescription", value)
        End Set
    End Property
End Class

Public Class GXML_BoQQD
    Inherits GXML_Element
    Public Property att_ID As String
        Get
            Return GetAttribute("ID")
        End Get
        Set(value As String)
            SetAttribute("ID", value)
        End Set
    End Property

    Public Function create_BoQBkdn() As Integer
        Return Create("BoQBkdn")
    End Function
    Public ReadOnly Property BoQBkdn As GXML_BoQBkdn
        Get
            Return Bind(Of GXML_BoQBkdn)("BoQBkdn")
        End Get
    End Property

    Public Function create_Ctlg() As Integer
        Return Create("Ctlg")
    End Function
    Public ReadOnly Property Ctlg As GXML_Ctlg
        Get
            Return Bind(Of GXML_Ctlg)("Ctlg")
        End Get
    End Property

    Public Function create_BoQBody() As Integer
        Return Create("BoQBody")
    End Function
    Public ReadOnly Property BoQBody As GXML_BoQBodyQD
        Get
            Return Bind(Of GXML_BoQBodyQD)("BoQBody")
        End Get
    End Property
End Class

Public Class GXML_BoQBkdn
    Inherits GXML_Element
    Public Property Type As String
        Get
            Return GetText("Type")
        End Get
        Set(value As String)
            SetText("Type", value)
        End Set
    End Property
    Public Property Length As String
        Get
            Return GetText("Length")
        End Get
        Set(value As String)
            SetText("Length", value)
        End Set
    End Property
    Public Property Num As String
        Get
            Return GetText("Num")
        End Get
        Set(value As String)
            SetText("Num", value)
        End Set
    End Property
End Class

Public Class GXML_Ctlg
    Inherits GXML_Element
    Public Property CtlgID As String
        Get
            Return GetText("CtlgID")
        End Get
        Set(value As String)
            SetText("CtlgID", value)
        End Set
    End Property
    Public Property CtlgType As String
        Get
            Return GetText("CtlgType")
        End Get
        Set(value As String)
            SetText("CtlgType", value)
        End Set
    End Property
    Public Property CtlgName As String
        Get
            Return GetText("CtlgName")
        End Get
        Set(value As String)
            SetText("CtlgName", value)
        End Set
    End Property
End Class

Public Class GXML_BoQBodyQD
    Inherits GXML_Element

    Public Function create_BoQCtgy() As Integer
        Return Create("BoQCtgy")
    End Function
    Public ReadOnly Property BoQCtgy As GXML_BoQCtgyQD
        Get
            Return Bind(Of GXML_BoQCtgyQD)("BoQCtgy")
        End Get
    End Property

    Public Function create_Itemlist() As Integer
        Return Create("Itemlist")
    End Function
    Public ReadOnly Property Itemlist As GXML_ItemlistQD
        Get
            Return Bind(Of GXML_ItemlistQD)("Itemlist")
        End Get
    End Property
End Class

Public Class GXML_BoQCtgyQD
    Inherits GXML_Element
    Public Property att_ID As String
        Get
            Return GetAttribute("ID")
        End Get
        Set(value As String)
            SetAttribute("ID", value)
        End Set
    End Property
    Public Property att_RNoPart As String
        Get
            Return GetAttribute("RNoPart")
        End Get
        Set(value As String)
            SetAttribute("RNoPart", value)
        End Set
    End Property

    Public Function create_BoQBody() As Integer
        Return Create("BoQBody")
    End Function
    Public ReadOnly Property BoQBody As GXML_BoQBodyQD
        Get
            Return Bind(Of GXML_BoQBodyQD)("BoQBody")
        End Get
    End Property
End Class

Public Class GXML_ItemlistQD
    Inherits GXML_Element
    Public Function create_Item() As Integer
        Return Create("Item")
    End Function
    Public ReadOnly Property Item As GXML_ItemQD
        Get
            Return Bind(Of GXML_ItemQD)("Item")
        End Get
    End Property
End Class

Public Class GXML_ItemQD
    Inherits GXML_Element
    Public Property att_ID As String
        Get
            Return GetAttribute("ID")
        End Get
        Set(value As String)
            SetAttribute("ID", value)
        End Set
    End Property
    Public Property att_RNoPart As String
        Get
            Return GetAttribute("RNoPart")
        End Get
        Set(value As String)
            SetAttribute("RNoPart", value)
        End Set
    End Property
    Public Property att_RNoIndex As String
        Get
            Return GetAttribute("RNoIndex")
        End Get
        Set(value As String)
            SetAttribute("RNoIndex", value)
        End Set
    End Property

    Public Function create_QtyDeterm() As Integer
        Return Create("QtyDeterm")
    End Function
    Public ReadOnly Property QtyDeterm As GXML_QtyDeterm
        Get
            Return Bind(Of GXML_QtyDeterm)("QtyDeterm")
        End Get
    End Property
End Class

''' <summary>The QtyDeterm element of an item: its determination items.</summary>
Public Class GXML_QtyDeterm
    Inherits GXML_Element
    Public Function create_QDetermItem() As Integer
        Return Create("QDetermItem")
    End Function
    Public ReadOnly Property QDetermItem As GXML_QDetermItem
        Get
            Return Bind(Of GXML_QDetermItem)("QDetermItem")
        End Get
    End Property
End Class

Public Class GXML_QDetermItem
    Inherits GXML_Element
    Public Function create_QTakeoff() As Integer
        Return Create("QTakeoff")
    End Function
    Public ReadOnly Property QTakeoff As GXML_QTakeoff
        Get
            Return Bind(Of GXML_QTakeoff)("QTakeoff")
        End Get
    End Property

    Public Function create_CtlgAssign() As Integer
        Return Create("CtlgAssign")
    End Function
    Public ReadOnly Property CtlgAssign As GXML_CtlgAssign
        Get
            Return Bind(Of GXML_CtlgAssign)("CtlgAssign")
        End Get
    End Property

    ''' <summary>Adds an element of another schema: Prefix:Name in the namespace that the prefix names.</summary>
    Public Function create_Object(ByVal Prefix As String, ByVal Name As String) As Integer
        Dim id As Integer = Create(XNamespace.Get(Prefix) + Name)
        Root.Objects(id).Add(New XAttribute(XNamespace.Xmlns + Prefix, Prefix))
        Return id
    End Function
    ''' <summary>An accessor for the elements of other schemas, standing on the last one added.</summary>
    Public ReadOnly Property [object] As GXML_Element
        Get
            Return New GXML_Element With {.Root = Root,
                .Current = Current.Elements().LastOrDefault(Function(e) e.Name.Namespace <> XNamespace.None)}
        End Get
    End Property
End Class

Public Class GXML_QTakeoff
    Inherits GXML_Element
    Public Property att_Row As String
        Get
            Return GetAttribute("Row")
        End Get
        Set(value As String)
            SetAttribute("Row", value)
        End Set
    End Property
End Class

Public Class GXML_CtlgAssign
    Inherits GXML_Element
    Public Property CtlgID As String
        Get
            Return GetText("CtlgID")
        End Get
        Set(value As String)
            SetText("CtlgID", value)
        End Set
    End Property
    Public Property CtlgCode As String
        Get
            Return GetText("CtlgCode")
        End Get
        Set(value As String)
            SetText("CtlgCode", value)
        End Set
    End Property
End Class
