' Converts records from bp_BimDataServer into objects that XmlSerializer can write, nested as
' topology entries that hold texts, costs, variables and CAD links. Each constructor copies the
' server record's fields and wraps nested records in their own client classes. CAD links are
' resolved against a List(Of clsDrawing) that is passed in by reference: the first drawing whose
' Url matches exactly is reused, otherwise a drawing with a new Guid is appended. Because a
' topology passes the same list to each of its variables, every link naming the same Url gets the
' same Guid in IDRef. The link's Drawing text itself is never serialized.
Imports System
Imports System.Collections.Generic
Imports System.Xml.Serialization

''' <summary>
''' Holds ten clsCurrency values copied from the server costs record, one GP and one Sum value for
''' each of five prefixes. IdLkt is written as an XML attribute.
''' </summary>
<Serializable()>
<XmlType("TopologyCosts")>
Public Class clsTopologyCosts

  Private _IdLkt As Integer
  Private _AktuellGP As clsCurrency
  Private _SchaetzGP As clsCurrency
  Private _VergabeGP As clsCurrency
  Private _PrognoseGP As clsCurrency
  Private _AbrechnungGP As clsCurrency
  Private _AktuellSum As clsCurrency
  Private _SchaetzSum As clsCurrency
  Private _VergabeSum As clsCurrency
  Private _PrognoseSum As clsCurrency
  Private _AbrechnungSum As clsCurrency

  ''' <summary>
  ''' XmlSerializer needs a public parameterless constructor to deserialize. After this constructor
  ''' every currency field stays Nothing until it is set.
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' Data must not be Nothing. Each server value gets its own new clsCurrency wrapper.
  ''' </summary>
  Public Sub New(ByVal Data As bp_BimDataServer.SrvTopologyCosts)
    _IdLkt = Data.IdLkt
    _AktuellGP = New clsCurrency(Data.AktuellGP)
    _SchaetzGP = New clsCurrency(Data.SchaetzGP)
    _VergabeGP = New clsCurrency(Data.VergabeGP)
    _PrognoseGP = New clsCurrency(Data.PrognoseGP)
    _AbrechnungGP = New clsCurrency(Data.AbrechnungGP)
    _AktuellSum = New clsCurrency(Data.AktuellSum)
    _SchaetzSum = New clsCurrency(Data.SchaetzSum)
    _VergabeSum = New clsCurrency(Data.VergabeSum)
    _PrognoseSum = New clsCurrency(Data.PrognoseSum)
    _AbrechnungSum = New clsCurrency(Data.AbrechnungSum)

  End Sub

  <XmlAttribute()>
  Public Property IdLkt As Integer
    Get
      Return _IdLkt
    End Get
    Set(ByVal value As Integer)
      _IdLkt = value
    End Set
  End Property

  Public Property AktuellGP As clsCurrency
    Get
      Return _AktuellGP
    End Get
    Set(ByVal value As clsCurrency)
      _AktuellGP = value
    End Set
  End Property

  Public Property SchaetzGP As clsCurrency
    Get
      Return _SchaetzGP
    End Get
    Set(ByVal value As clsCurrency)
      _SchaetzGP = value
    End Set
  End Property

  Public Property VergabeGP As clsCurrency
    Get
      Return _VergabeGP
    End Get
    Set(ByVal value As clsCurrency)
      _VergabeGP = value
    End Set
  End Property

  Public Property PrognoseGP As clsCurrency
    Get
      Return _PrognoseGP
    End Get
    Set(ByVal value As clsCurrency)
      _PrognoseGP = value
    End Set
  End Property

  Public Property AbrechnungGP As clsCurrency
    Get
      Return _AbrechnungGP
    End Get
    Set(ByVal value As clsCurrency)
      _AbrechnungGP = value
    End Set
  End Property

  Public Property AktuellSum As clsCurrency
    Get
      Return _AktuellSum
    End Get
    Set(ByVal value As clsCurrency)
      _AktuellSum = value
    End Set
  End Property

  Public Property SchaetzSum As clsCurrency
    Get
      Return _SchaetzSum
    End Get
    Set(ByVal value As clsCurrency)
      _SchaetzSum = value
    End Set
  End Property

  Public Property VergabeSum As clsCurrency
    Get
      Return _VergabeSum
    End Get
    Set(ByVal value As clsCurrency)
      _VergabeSum = value
    End Set
  End Property

  Public Property PrognoseSum As clsCurrency
    Get
      Return _PrognoseSum
    End Get
    Set(ByVal value As clsCurrency)
      _PrognoseSum = value
    End Set
  End Property

  Public Property AbrechnungSum As clsCurrency
    Get
      Return _AbrechnungSum
    End Get
    Set(ByVal value As clsCurrency)
      _AbrechnungSum = value
    End Set
  End Property

End Class

''' <summary>
''' Flat copy of a server variable record. IdCad and IdEinheit are marked XmlIgnore, so they live
''' only in memory and come back as Nothing and 0 after deserialization.
''' </summary>
<Serializable()>
Public Class clsVariable

  Private _ID As Integer
  Private _IdBezug As Integer
  Private _KzBezug As String
  Private _Typ As String
  Private _Name As String
  Private _Menge As Double
  Private _ProjektEckwert As Integer
  Private _Status As Integer
  Private _Einheit As String
  Private _IdCad As clsIdCad
  Private _SzBezug As Integer
  Private _IdEinheit As Integer
  Private _DatenTyp As String
  Private _KzCalc As String

  Public Sub New()
  End Sub

  Public Sub New(ByVal Data As bp_BimDataServer.SrvVariable)
    _ID = Data.ID
    _IdBezug = Data.IdBezug
    _KzBezug = Data.KzBezug
    _Typ = Data.Typ
    _Name = Data.Name
    _Menge = Data.Menge
    _ProjektEckwert = Data.ProjektEckwert
    _Status = Data.Status
    _Einheit = Data.Einheit
    ' IdCad is the only member that is wrapped rather than assigned, so Data.IdCad is handed to
    ' clsIdCad's constructor.
    _IdCad = New clsIdCad(Data.IdCad)
    _SzBezug = Data.SzBezug
    _IdEinheit = Data.IdEinheit
    _DatenTyp = Data.DatenTyp
    _KzCalc = Data.KzCalc
  End Sub

  <XmlAttribute()>
  Public Property ID As Integer
    Get
      Return _ID
    End Get
    Set(ByVal value As Integer)
      _ID = value
    End Set
  End Property

  Public Property IdBezug As Integer
    Get
      Return _IdBezug
    End Get
    Set(ByVal value As Integer)
      _IdBezug = value
    End Set
  End Property

  Public Property KzBezug As String
    Get
      Return _KzBezug
    End Get
    Set(ByVal value As String)
      _KzBezug = value
    End Set
  End Property

  Public Property Typ As String
    Get
      Return _Typ
    End Get
    Set(ByVal value As String)
      _Typ = value
    End Set
  End Property

  Public Property Name As String
    Get
      Return _Name
    End Get
    Set(ByVal value As String)
      _Name = value
    End Set
  End Property

  Public Property Menge As Double
    Get
      Return _Menge
    End Get
    Set(ByVal value As Double)
      _Menge = value
    End Set
  End Property

  Public Property ProjektEckwert As Integer
    Get
      Return _ProjektEckwert
    End Get
    Set(ByVal value As Integer)
      _ProjektEckwert = value
    End Set
  End Property

  Public Property Status As Integer
    Get
      Return _Status
    End Get
    Set(ByVal value As Integer)
      _Status = value
    End Set
  End Property

  Public Property Einheit As String
    Get
      Return _Einheit
    End Get
    Set(ByVal value As String)
      _Einheit = value
    End Set
  End Property

  <XmlIgnore()>
  Public Property IdCad As clsIdCad
    Get
      Return _IdCad
    End Get
    Set(ByVal value As clsIdCad)
      _IdCad = value
    End Set
  End Property

  Public Property SzBezug As Integer
    Get
      Return _SzBezug
    End Get
    Set(ByVal value As Integer)
      _SzBezug = value
    End Set
  End Property

  <XmlIgnore()>
  Public Property IdEinheit As Integer
    Get
      Return _IdEinheit
    End Get
    Set(ByVal value As Integer)
      _IdEinheit = value
    End Set
  End Property

  Public Property DatenTyp As String
    Get
      Return _DatenTyp
    End Get
    Set(ByVal value As String)
      _DatenTyp = value
    End Set
  End Property

  Public Property KzCalc As String
    Get
      Return _KzCalc
    End Get
    Set(ByVal value As String)
      _KzCalc = value
    End Set
  End Property

End Class

''' <summary>
''' Wraps one variable together with its optional texts, its optional statement and its CAD link.
''' The CAD link is resolved against the drawing list shared with the owning topology.
''' </summary>
<Serializable()>
<XmlType("VariableData")>
Public Class clsVariableData

  Private _Drawings As List(Of clsDrawing)

  Private _Variable As clsVariable
  Private _CadLink As clsCadLinkCommon
  Private _Texte As clsTexte
  Private _Statement As clsPropertyValue


  Public Sub New()
    Texte = Nothing
  End Sub

  ''' <summary>
  ''' ADrawings is kept by reference, not copied. AssignCadLink may append to it, so the caller sees
  ''' any new drawings.
  ''' </summary>
  Public Sub New(ByVal Data As bp_BimDataServer.SrvVariableData, ADrawings As List(Of clsDrawing))
    Texte = Nothing
    _Drawings = ADrawings

    _Variable = New clsVariable(Data.Variable)

    ' Texts and statement are created only when their IdBezug differs from My.Settings.DK_L_NULL;
    ' otherwise they stay Nothing and XmlSerializer omits them. Data.Texte and Data.Statement must
    ' not be Nothing, or reading IdBezug throws.
    If Not Data.Texte.IdBezug = My.Settings.DK_L_NULL Then _Texte = New clsTexte(Data.Texte)
    If Not Data.Statement.IdBezug = My.Settings.DK_L_NULL Then _Statement = New clsPropertyValue(Data.Statement)

    ' Must run after _Drawings is assigned, because the lookup searches that list.
    AssignCadLink(Data.CadLink)
  End Sub

  Public Property Variable As clsVariable
    Get
      ' Lazily creates an empty variable, so this getter never returns Nothing, not even after
      ' parameterless construction.
      If IsNothing(_Variable) Then _Variable = New clsVariable
      Return _Variable
    End Get
    Set(ByVal value As clsVariable)
      _Variable = value
    End Set
  End Property

  Public Property Texte As clsTexte
    Get
      Return _Texte
    End Get
    Set(ByVal value As clsTexte)
      _Texte = value
    End Set
  End Property

  Public Property Statement As clsPropertyValue
    Get
      Return _Statement
    End Get
    Set(ByVal value As clsPropertyValue)
      _Statement = value
    End Set
  End Property

  ''' <summary>
  ''' XmlSerializer uses the Statement plus Specified naming pattern to decide whether to write
  ''' Statement. The element is written only when a statement exists and its Formel is not Nothing,
  ''' for example a statement with Formel Nothing produces no element.
  ''' </summary>
  <XmlIgnore()>
  Public ReadOnly Property StatementSpecified As Boolean
    Get
      Return Not IsNothing(_Statement) AndAlso Not IsNothing(_Statement.Formel)
    End Get
  End Property

  ''' <summary>
  ''' The element name follows the runtime type: a clsCadLinkGUID is written as CadLinkGUID and a
  ''' clsCadLink as CadLink. On reading, the element name chooses which class is created.
  ''' </summary>
  <XmlElement("CadLinkGUID", GetType(clsCadLinkGUID))>
  <XmlElement("CadLink", GetType(clsCadLink))>
  Public Property CadLink As clsCadLinkCommon
    Get
      Return _CadLink
    End Get
    Set(ByVal value As clsCadLinkCommon)
      _CadLink = value
    End Set
  End Property

  ''' <summary>
  ''' Picks the client class from the server object's runtime type, testing SrvCadLinkGuid first. If
  ''' the type matches neither, _CadLink stays Nothing and the drawing list is left untouched.
  ''' Otherwise the link gets the Guid of a drawing with the same Url, and the drawing is created if
  ''' it is missing. For example, two links whose Drawing is "X" produce one drawing with Guid G,
  ''' and both links get IDRef = G.
  ''' </summary>
  Private Sub AssignCadLink(AData As bp_BimDataServer.SrvCadLinkCommon)
    If TypeOf AData Is bp_BimDataServer.SrvCadLinkGuid Then
      _CadLink = New clsCadLinkGUID(AData)
    ElseIf TypeOf AData Is bp_BimDataServer.SrvCadLink Then
      _CadLink = New clsCadLink(AData)
    End If

    If Not IsNothing(_CadLink) Then
      ' The shared String.Equals is ordinal and case-sensitive, and it treats two Nothing values
      ' as equal. A link with no Drawing text therefore matches a drawing whose Url is Nothing.
      Dim lDrawing As clsDrawing = _Drawings.Find(Function(x) String.Equals(x.Url, _CadLink.Drawing))

      If IsNothing(lDrawing) Then
        lDrawing = New clsDrawing
        lDrawing.Url = _CadLink.Drawing
        lDrawing.ID = Guid.NewGuid
        _Drawings.Add(lDrawing)
      End If

      ' IDRef is the only serialized connection between a link and its drawing, because Drawing is
      ' marked XmlIgnore.
      _CadLink.IDRef = lDrawing.ID
    End If
  End Sub

End Class

''' <summary>
''' Base for both link kinds. Initialize copies only the element type id and the Drawing text; IDRef
''' is set later by the owning class's AssignCadLink.
''' </summary>
<Serializable()>
Public Class clsCadLinkCommon

  Private _IDRef As Guid
  Private _IdElementTyp As Integer
  Private _Drawing As String

  Public Sub New()
  End Sub

  ''' <summary>
  ''' Overridable so that subclasses can copy more fields. Both shown subclasses call it from their
  ''' data constructors, and neither overrides it.
  ''' </summary>
  Public Overridable Sub Initialize(ByVal Data As bp_BimDataServer.SrvCadLinkCommon)
    _IdElementTyp = Data.IdElementTyp
    _Drawing = Data.Drawing
  End Sub

  <XmlAttribute()>
  Public Property IDRef As Guid
    Get
      Return _IDRef
    End Get
    Set(ByVal value As Guid)
      _IDRef = value
    End Set
  End Property

  Public Property IdElementTyp As Integer
    Get
      Return _IdElementTyp
    End Get
    Set(ByVal value As Integer)
      _IdElementTyp = value
    End Set
  End Property

  ''' <summary>
  ''' Not serialized, so after deserialization it is Nothing and only IDRef identifies the drawing.
  ''' </summary>
  <XmlIgnore()>
  Public Property Drawing As String
    Get
      Return _Drawing
    End Get
    Set(ByVal value As String)
      _Drawing = value
    End Set
  End Property
End Class

''' <summary>
''' Link variant identified by a Guid. Its data constructor runs the base Initialize; this class
''' does not override it.
''' </summary>
<Serializable()>
Public Class clsCadLinkGUID
  Inherits clsCadLinkCommon

  Private _GUID As Guid

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(ByVal Data As bp_BimDataServer.SrvCadLinkCommon)
    MyBase.New()
    Call Me.Initialize(Data)
  End Sub

  Public Property GUID As Guid
    Get
      Return _GUID
    End Get
    Set(ByVal value As Guid)
      _GUID = value
    End Set
  End Property
End Class

''' <summary>
''' Link variant with an integer element id and a layer name. Its data constructor runs the base
''' Initialize in the same way.
''' </summary>
<Serializable()>
Public Class clsCadLink
  Inherits clsCadLinkCommon

  Private _IdElement As Integer
  Private _Layer As String

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(ByVal Data As bp_BimDataServer.SrvCadLinkCommon)
    MyBase.New()
    Call Me.Initialize(Data)
  End Sub

  Public Property IdElement As Integer
    Get
      Return _IdElement
    End Get
    Set(ByVal value As Integer)
      _IdElement = value
    End Set
  End Property

  Public Property Layer As String
    Get
      Return _Layer
    End Get
    Set(ByVal value As String)
      _Layer = value
    End Set
  End Property
End Class

''' <summary>
''' One topology entry with its optional texts and costs, its variables and its own CAD link. All of
''' them share the drawing list passed to the constructor.
''' </summary>
<Serializable()>
<XmlType("TopologyData")>
Public Class clsTopologyData

  Private _Drawings As List(Of clsDrawing)
  Private _VariableDatas As List(Of clsVariableData)

  Private _Topology As clsTopology
  Private _Texte As clsTexte
  Private _Costs As clsTopologyCosts
  Private _CadLink As clsCadLinkCommon


  Public Sub New()
  End Sub

  ''' <summary>
  ''' Texts and costs are kept only if they point back to this topology. For example, with
  ''' Topology.ID 17 and Texte.IdBezug 0, Texte stays Nothing and is omitted from XML.
  ''' </summary>
  Public Sub New(ByVal Data As bp_BimDataServer.SrvTopologyData, ADrawings As List(Of clsDrawing))
    _Drawings = ADrawings

    _Topology = New clsTopology(Data.Topology)
    If Data.Texte.IdBezug = Data.Topology.ID Then _Texte = New clsTexte(Data.Texte)
    If Data.Costs.IdLkt = Data.Topology.ID Then _Costs = New clsTopologyCosts(Data.Costs)

    ' Variables are converted before the topology's own link, so drawings first reached through
    ' variables are appended to the shared list first.
    AssignVariables(Data)
    AssignCadLink(Data.CadLink)
  End Sub

  Public Property Topology As clsTopology
    Get
      If IsNothing(_Topology) Then _Topology = New clsTopology
      Return _Topology
    End Get
    Set(ByVal value As clsTopology)
      _Topology = value
    End Set
  End Property

  Public Property Texte As clsTexte
    Get
      Return _Texte
    End Get
    Set(ByVal value As clsTexte)
      _Texte = value
    End Set
  End Property

  Public Property Costs As clsTopologyCosts
    Get
      Return _Costs
    End Get
    Set(ByVal value As clsTopologyCosts)
      _Costs = value
    End Set
  End Property

  ''' <summary>
  ''' Tells XmlSerializer to write Costs only when a costs object exists.
  ''' </summary>
  <XmlIgnore()>
  Public ReadOnly Property CostsSpecified As Boolean
    Get
      Return Not IsNothing(_Costs)
    End Get
  End Property

  Public Property VariableDatas As List(Of clsVariableData)
    Get
      ' Created on first access, so AssignVariables can Add without a check and callers never get
      ' Nothing.
      If IsNothing(_VariableDatas) Then _VariableDatas = New List(Of clsVariableData)
      Return _VariableDatas
    End Get
    Set(ByVal value As List(Of clsVariableData))
      _VariableDatas = value
    End Set
  End Property

  <XmlElement("CadLinkGUID", GetType(clsCadLinkGUID))>
  <XmlElement("CadLink", GetType(clsCadLink))>
  Public Property CadLink As clsCadLinkCommon
    Get
      Return _CadLink
    End Get
    Set(ByVal value As clsCadLinkCommon)
      _CadLink = value
    End Set
  End Property

  ''' <summary>
  ''' The code reads lDS after a result of 0, so that result must leave lDS set; any other result
  ''' skips the loop and leaves no variables. The loop walks the data set with First and Next until
  ''' a proxy is Nothing. Each proxy's Data becomes one clsVariableData that shares this topology's
  ''' drawing list.
  ''' </summary>
  Private Sub AssignVariables(Data As bp_BimDataServer.SrvTopologyData)
    Dim lDS As bp_BimDataServer.SrvDataSet = Nothing
    If Data.Variables(lDS) = 0 Then
      Dim lProxy As bp_BimDataServer.SrvDataProxy = lDS.First

      While Not IsNothing(lProxy)
        VariableDatas.Add(New clsVariableData(lProxy.Data, _Drawings))

        lProxy = lDS.Next
      End While
    End If
  End Sub

  ''' <summary>
  ''' Same resolution as clsVariableData.AssignCadLink. Because the same list is used, a topology
  ''' link and a variable link with the same Url get the same drawing Guid.
  ''' </summary>
  Private Sub AssignCadLink(AData As bp_BimDataServer.SrvCadLinkCommon)
    If TypeOf AData Is bp_BimDataServer.SrvCadLinkGuid Then
      _CadLink = New clsCadLinkGUID(AData)
    ElseIf TypeOf AData Is bp_BimDataServer.SrvCadLink Then
      _CadLink = New clsCadLink(AData)
    End If

    If Not IsNothing(_CadLink) Then
      ' Reuses the first drawing whose Url equals this link's Drawing text exactly.
      ' _Drawings must not be Nothing, or Find throws.
      Dim lDrawing As clsDrawing = _Drawings.Find(Function(x) String.Equals(x.Url, _CadLink.Drawing))

      ' The Guid is created here, on first sight of a Url. It is random, so the same Url gets a
      ' different ID each time a fresh list is built.
      If IsNothing(lDrawing) Then
        lDrawing = New clsDrawing
        lDrawing.Url = _CadLink.Drawing
        lDrawing.ID = Guid.NewGuid
        _Drawings.Add(lDrawing)
      End If

      _CadLink.IDRef = lDrawing.ID
    End If
  End Sub

End Class

''' <summary>
''' A drawing entry: a Guid written as an attribute, which links refer to through IDRef, and the Url
''' used to match links.
''' </summary>
<Serializable()>
<XmlType("Drawing")>
Public Class clsDrawing

  Private _ID As Guid
  Private _Url As String

  Public Sub New()
  End Sub

  Public Sub New(ByVal Data As bp_BimDataServer.SrvTopologyData)
  End Sub

  <XmlAttribute()>
  Public Property ID As Guid
    Get
      Return _ID
    End Get
    Set(ByVal value As Guid)
      _ID = value
    End Set
  End Property

  Public Property Url As String
    Get
      Return _Url
    End Get
    Set(ByVal value As String)
      _Url = value
    End Set
  End Property
End Class

''' <summary>
''' Only Formel is serialized, written as a Value element. The three reference fields are marked
''' XmlIgnore and are lost on a round trip.
''' </summary>
<Serializable()>
Public Class clsPropertyValue

  Private _IdBezug As Integer
  Private _KzBezug As String
  Private _IdTeilmenge As Integer
  Private _Formel As String

  Public Sub New()
  End Sub

  Public Sub New(ByVal Data As bp_BimDataServer.SrvPropertyValue)
    _IdBezug = Data.IdBezug
    _KzBezug = Data.KzBezug
    _IdTeilmenge = Data.IdTeilmenge
    _Formel = Data.Formel
  End Sub

  <XmlIgnore()>
  Public Property IdBezug As Integer
    Get
      Return _IdBezug
    End Get
    Set(ByVal value As Integer)
      _IdBezug = value
    End Set
  End Property

  <XmlIgnore()>
  Public Property KzBezug As String
    Get
      Return _KzBezug
    End Get
    Set(ByVal value As String)
      _KzBezug = value
    End Set
  End Property

  <XmlIgnore()>
  Public Property IdTeilmenge As Integer
    Get
      Return _IdTeilmenge
    End Get
    Set(ByVal value As Integer)
      _IdTeilmenge = value
    End Set
  End Property

  <XmlElement("Value")>
  Public Property Formel As String
    Get
      Return _Formel
    End Get
    Set(ByVal value As String)
      _Formel = value
    End Set
  End Property
End Class

''' <summary>
''' Root of the serialized tree. It holds the drawing list and the topology entries.
''' </summary>
<Serializable()>
<XmlType("BimTopology")>
Public Class clsBimTopology

  Private _Drawings As List(Of clsDrawing)
  Private _TopologyDatas As List(Of clsTopologyData)

  Public Sub New()
    ' Both lists start empty rather than Nothing, so callers can Add to them right after
    ' construction.
    Drawings = New List(Of clsDrawing)
    TopologyDatas = New List(Of clsTopologyData)
  End Sub

  Public Property Drawings As List(Of clsDrawing)
    Get
      Return _Drawings
    End Get
    Set(ByVal value As List(Of clsDrawing))
      _Drawings = value
    End Set
  End Property

  Public Property TopologyDatas As List(Of clsTopologyData)
    Get
      Return _TopologyDatas
    End Get
    Set(ByVal value As List(Of clsTopologyData))
      _TopologyDatas = value
    End Set
  End Property

End Class
