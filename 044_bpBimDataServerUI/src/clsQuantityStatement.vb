' Wraps one server topology element and its first quantity variable as a set of properties for XML
' exchange. The constructor pulls the first variable from the topology. The getters then read
' code, name, CAD id, IFC GUID, formula and rounded quantity from that data, and query the server
' again for the GUID and the resolved formula. The setters are empty, so XmlSerializer writes
' these properties but after deserializing only DrawingID keeps a value. The others return empty
' or zero because no topology data is attached; Serialize and DeSerialize convert instances to and
' from an XML string.
Imports System.IO
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports bp_BimDataServer


<Serializable(), XmlType("QuantityStatement")> Public Class clsQuantityStatement

    Public Sub New()

    End Sub

    Public Sub New(ByVal AProjectData As SrvProjectData, ByVal AValue As SrvTopologyData)

        _CurrentProjectData = AProjectData
        _TopologyData = AValue

        Dim L_DataSet As SrvDataSet = Nothing
        ' A return of 0 marks success, and only the first non-empty variable of the set is kept,
        ' so a topology with several variables exposes just one. On failure or an empty set
        ' _VariableData stays Nothing and the variable properties return empty or 0.
        If _TopologyData.Variables(L_DataSet) = 0 Then
            Dim L_Proxy As SrvDataProxy = L_DataSet.First
            If Not IsNothing(L_Proxy) Then
                If Not L_Proxy.Empty Then
                    _VariableData = L_Proxy.Data
                End If
            End If
        End If

    End Sub

    Private _TopologyData As SrvTopologyData = Nothing
    Private _VariableData As SrvVariableData = Nothing

    ''' <summary>
    ''' Element-Key (Fakultativ; Wenn nichts angegeben aktuelle Topologie
    ''' </summary>
    Public Property LktCode() As String
        Get
            If Not IsNothing(_TopologyData) Then
                Return _TopologyData.Topology.Code
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property LktName() As String
        Get
            If Not IsNothing(_TopologyData) Then
                Return _TopologyData.Texte.Text
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property P3CadID() As Integer
        Get
            If Not IsNothing(_TopologyData) Then
                Return _TopologyData.Topology.IdCad.IdEntity
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' The CAD element's GUID in the standard form that the server filters take, from its IFC GUID.
    ''' </summary>
    <XmlIgnore()> Public Property CadGuid() As String
        Get
            ' CadElementKey runs a server query on each read, so this property and ValFormula,
            ' which calls it, reach the server every time they are read.
            If CadElementKey <> "" Then
                Return IfcGuid.IfcGuid.FromIfcGUID(CadElementKey).ToString
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property CadElementKey() As String
        Get
            If Not IsNothing(_TopologyData) Then
                Dim L_VariabelData As ISrvVariableData = Nothing
                Dim L_Filter As SrvDataFilter

                ' Looks up the topology's variable named IFCGUID, whose statement formula text
                ' holds the element's IFC GUID and is returned as the key. A non-zero result gives
                ' an empty string.
                L_Filter = (New SrvDataFilter).CreateVariable2Filter("IFCGUID", _TopologyData.Topology.ID)
                If _TopologyData.GetVariable(L_Filter, L_VariabelData) = 0 Then
                    Return L_VariabelData.Statement.Formel
                Else
                    Return String.Empty
                End If
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property VarName() As String
        Get
            If Not IsNothing(_VariableData) Then
                Return _VariableData.Variable.Name
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property VarFormula() As String
        Get
            If Not IsNothing(_VariableData) Then
                Return _VariableData.Statement.Formel
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property ValFormula() As String
        Get
            If Not IsNothing(_VariableData) Then
                Return GetDistraughtFormula(_VariableData.Statement.Formel)
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Property VarValue() As Double
        Get
            If Not IsNothing(_VariableData) Then
                ' Rounded to three decimals, e.g. 12.34567 becomes 12.346. This rounded value is
                ' also what ValFormula falls back to.
                Return Math.Round(_VariableData.Variable.Menge, 3)
            Else
                Return 0
            End If
        End Get
        Set(ByVal value As Double)

        End Set
    End Property

    ''' <summary>
    ''' The only auto-implemented property, so the only member whose value survives a DeSerialize
    ''' round trip.
    ''' </summary>
    Public Property DrawingID() As Integer

    <XmlIgnore()> Public ReadOnly Property CadLink() As SrvCadLinkCommon
        Get
            If Not IsNothing(_TopologyData) Then
                Return _TopologyData.CadLink
            Else
                Return Nothing
            End If
        End Get
    End Property

    Private _CurrentProjectData As SrvProjectData

    <XmlIgnore()> Public ReadOnly Property DrawingApp() As String
        Get
            ' Both IFC variants map to "IFC" and the two P3cad-related interfaces share "P3cad";
            ' any other interface yields an empty string.
            Select Case _CurrentProjectData.ProjectInfo.CadInterface
                Case TCadInterface.Ifc2x3
                    Return "IFC"
                Case TCadInterface.Ifc
                    Return "IFC"
                Case TCadInterface.Spirit
                    Return "Spirit"
                Case TCadInterface.P3cadObjektDB, TCadInterface.InfoPLUS
                    Return "P3cad"
                Case TCadInterface.Revit
                    Return "Revit"
                Case TCadInterface.Desite
                    Return "Desite"
                Case Else
                    Return String.Empty
            End Select
        End Get
    End Property

#Region "Hilfsfunktionen"


    Private Function GetDistraughtFormula(ByVal AValue As String) As String
        Dim L_Formel As String = AValue
        ' The filter combines project number, raw formula and the element's GUID. The server
        ' writes the resolved formula into L_Formel, which starts as the raw one, and a non-zero
        ' return gives an empty string.
        If _CurrentProjectData.GetDistraughtFormula((New SrvDataFilter).CreateFormulaValueFilter(_CurrentProjectData.Project.PjNr, AValue, Me.CadGuid), L_Formel) = 0 Then
            ' A resolved text that still contains IF( is not shown as a formula; the rounded
            ' quantity is returned instead, e.g. "12.346".
            If L_Formel.Contains("IF(") Then
                Return Me.VarValue.ToString
            Else
                Return L_Formel
            End If
        Else
            Return String.Empty
        End If
    End Function
#End Region

#Region "Statische Methoden"

    Public Shared Function DeSerialize(ByVal AXmlData As String) As clsQuantityStatement
        Dim L_XmlStreamReader As StringReader
        Dim L_XmlSerializer As XmlSerializer
        Dim L_Result As New clsQuantityStatement

        ' Only text that begins with < and ends with > is parsed. Anything else, including XML
        ' followed by a trailing newline, returns a new empty instance rather than Nothing.
        If AXmlData.StartsWith("<") AndAlso AXmlData.EndsWith(">") Then
            L_XmlStreamReader = New StringReader(AXmlData)
            L_XmlSerializer = New XmlSerializer(L_Result.GetType)
            Try

                ' Writes a copy of the input to QuantityStatement.XML in the temp folder,
                ' overwriting any earlier copy. An exception here is not caught by the inner
                ' handler and leaves the method, while Finally still closes the reader.
                File.WriteAllText(Path.Combine(Path.GetTempPath(), "QuantityStatement.XML"), AXmlData)

                Try
                    ' On a parse error the caller gets Nothing and the user sees the message in a
                    ' box, so callers face three outcomes: a parsed object, an empty instance, or
                    ' Nothing.
                    L_Result = L_XmlSerializer.Deserialize(L_XmlStreamReader)
                Catch ex As Exception
                    L_Result = Nothing
                    MsgBox(ex.Message, MsgBoxStyle.Information, "Info")
                End Try
            Finally
                L_XmlStreamReader.Close()
            End Try
        End If

        Return L_Result
    End Function

    Public Shared Function Serialize(ByVal AData As clsQuantityStatement) As String
        Dim L_MemoryStream As New MemoryStream
        Dim L_WriterXML As StreamWriter
        Dim L_ReaderXML As StreamReader

        Dim L_XmlSerializer As XmlSerializer

        L_WriterXML = New StreamWriter(L_MemoryStream)
        L_ReaderXML = New StreamReader(L_MemoryStream)

        Try
            L_XmlSerializer = New XmlSerializer(AData.GetType)
            L_XmlSerializer.Serialize(L_WriterXML, AData)
            ' Rewinds the shared memory stream so the reader starts at the beginning of what the
            ' writer produced; without this ReadToEnd would return an empty string.
            L_MemoryStream.Position = 0
            Return L_ReaderXML.ReadToEnd
        Finally
            ' The string is already read when Finally runs; both objects wrap the same memory
            ' stream, and closing them releases it.
            L_WriterXML.Close()
            L_ReaderXML.Close()
        End Try

    End Function
#End Region

End Class
