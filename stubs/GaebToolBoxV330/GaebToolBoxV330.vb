' Stand-in for the GAEB tool box V3.3 (GaebToolBoxV330), which is not to be had here.
' It reads a GAEB DA XML document with System.Xml.Linq into a tree of nodes: each element becomes a
' GX_<element name> node where such a class is here, else a plain G_Object. The members that the
' callers use read the values, attributes and texts of these elements; gWrite gives the document back
' as GAEB DA XML. A GAEB 2000 converter is not part of this stand-in. Only the members that the
' callers use are here.
Imports System.Globalization
Imports System.Text
Imports System.Xml.Linq

''' <summary>A node of the GAEB tree: one element, its parent and its child elements.</summary>
Public Class G_Object
    Implements IDisposable

    Friend Element As XElement
    Private _Parent As G_Object
    Private _Nodes As List(Of G_Object)

    ''' <summary>Wraps an element in the node class named after it.</summary>
    Friend Shared Function Wrap(ByVal element As XElement, ByVal parent As G_Object) As G_Object
        Dim nodeType As Type = GetType(G_Object).Assembly.GetType("GaebToolBoxV330.GX_" & element.Name.LocalName)
        Dim node As G_Object
        If nodeType Is Nothing OrElse Not GetType(G_Object).IsAssignableFrom(nodeType) Then
            node = New G_Object
        Else
            node = CType(Activator.CreateInstance(nodeType), G_Object)
        End If
        node.Element = element
        node._Parent = parent
        Return node
    End Function

    ''' <summary>The child nodes, in document order.</summary>
    Public ReadOnly Property Nodes As List(Of G_Object)
        Get
            If _Nodes Is Nothing Then
                _Nodes = New List(Of G_Object)
                If Element IsNot Nothing Then
                    For Each child As XElement In Element.Elements()
                        _Nodes.Add(Wrap(child, Me))
                    Next
                End If
            End If
            Return _Nodes
        End Get
    End Property

    Public ReadOnly Property gNodeCount As Integer
        Get
            Return Nodes.Count
        End Get
    End Property

    Public Function gNode(ByVal Index As Integer) As G_Object
        Return Nodes(Index)
    End Function

    Public ReadOnly Property gParentObject As G_Object
        Get
            Return _Parent
        End Get
    End Property

    Friend Sub Reset(ByVal newElement As XElement)
        Element = newElement
        _Nodes = Nothing
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Reset(Nothing)
    End Sub

    ''' <summary>The first child node of this element name, or Nothing.</summary>
    Friend Function Child(Of T As G_Object)(ByVal name As String) As T
        For Each node As G_Object In Nodes
            If node.Element.Name.LocalName = name Then Return TryCast(node, T)
        Next
        Return Nothing
    End Function

    Friend Function ChildElement(ByVal name As String) As XElement
        If Element Is Nothing Then Return Nothing
        Return Element.Elements().FirstOrDefault(Function(e) e.Name.LocalName = name)
    End Function

    Friend Function Value(ByVal name As String) As String
        Dim child As XElement = ChildElement(name)
        Return If(child Is Nothing, "", child.Value)
    End Function

    Friend Function IsEmpty(ByVal name As String) As Boolean
        Return Value(name).Trim() = ""
    End Function

    Friend Function Amount(ByVal name As String) As Double
        Dim result As Double = 0
        Double.TryParse(Value(name), NumberStyles.Float, CultureInfo.InvariantCulture, result)
        Return result
    End Function

    Friend Function Attribute(ByVal name As String) As String
        If Element Is Nothing Then Return ""
        Dim attr As XAttribute = Element.Attribute(name)
        Return If(attr Is Nothing, "", attr.Value)
    End Function

    ''' <summary>The document node at the top of the tree.</summary>
    Friend ReadOnly Property Document As GX_GAEB
        Get
            Dim node As G_Object = Me
            While node._Parent IsNot Nothing
                node = node._Parent
            End While
            Return TryCast(node, GX_GAEB)
        End Get
    End Property
End Class

''' <summary>The document: reads and writes GAEB DA XML and keeps the options.</summary>
Public Class GX_GAEB
    Inherits G_Object

    Private _SerialNumber As String = ""
    Private ReadOnly _Options As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _Errors As New List(Of String)

    Public Sub New()
        gFlush()
    End Sub

    Public Sub gSetSerialNumber(ByVal SerialNumber As String)
        _SerialNumber = SerialNumber
    End Sub

    ''' <summary>Sets an option given as "name:value", or a switch given as its name alone.</summary>
    Public Sub gSetOptions(ByVal OptionText As String)
        Dim colon As Integer = OptionText.IndexOf(":"c)
        If colon < 0 Then
            _Options(OptionText.Trim()) = "true"
        Else
            _Options(OptionText.Substring(0, colon).Trim()) = OptionText.Substring(colon + 1)
        End If
    End Sub

    Friend Function GetOption(ByVal name As String, ByVal defaultValue As String) As String
        Dim result As String = Nothing
        If _Options.TryGetValue(name, result) Then Return result
        Return defaultValue
    End Function

    ''' <summary>Drops the document and starts an empty one.</summary>
    Public Sub gFlush()
        Reset(New XElement("GAEB"))
    End Sub

    Public Sub gFlushError()
        _Errors.Clear()
    End Sub

    Public Function gReadFromString(ByVal Xml As String) As Boolean
        Try
            Reset(XDocument.Parse(Xml).Root)
            Return True
        Catch ex As Exception
            _Errors.Add(ex.Message)
            Return False
        End Try
    End Function

    Public Function gRead(ByVal FileName As String) As Boolean
        Try
            Reset(XDocument.Load(FileName).Root)
            Return True
        Catch ex As Exception
            _Errors.Add(ex.Message)
            Return False
        End Try
    End Function

    Public ReadOnly Property gOuterXml As String
        Get
            Return Element.ToString(SaveOptions.DisableFormatting)
        End Get
    End Property

    ''' <summary>
    ''' The document as GAEB DA XML in UTF-8. With the option enableGaeb2000 it gives Nothing: this
    ''' stand-in holds no GAEB 2000 converter.
    ''' </summary>
    Public Function gWrite() As Byte()
        If GetOption("enableGaeb2000", "") <> "" Then
            _Errors.Add("GAEB 2000")
            Return Nothing
        End If
        Using stream As New IO.MemoryStream
            Call New XDocument(New XDeclaration("1.0", "utf-8", Nothing), Element).Save(stream)
            Return stream.ToArray()
        End Using
    End Function

    Public ReadOnly Property GAEBInfo As GX_GAEBInfo
        Get
            Return Child(Of GX_GAEBInfo)("GAEBInfo")
        End Get
    End Property
End Class

Public Class GX_GAEBInfo
    Inherits G_Object
    Public ReadOnly Property ProgName As String
        Get
            Return Value("ProgName")
        End Get
    End Property
    Public ReadOnly Property ProgName_isEmpty As Boolean
        Get
            Return IsEmpty("ProgName")
        End Get
    End Property
End Class

Public Class GX_PrjInfo
    Inherits G_Object
End Class

Public Class GX_ElementalCosting
    Inherits G_Object
End Class

Public Class GX_BoQ
    Inherits G_Object
End Class

Public Class GX_BoQBkdn
    Inherits G_Object
End Class

Public Class GX_LblUpComp
    Inherits G_Object
End Class

Public Class GX_Itemlist
    Inherits G_Object
End Class

Public Class GX_Ctlg
    Inherits G_Object
End Class

Public Class GX_ECInfo
    Inherits G_Object
End Class

Public Class GX_ECBkdn
    Inherits G_Object
    Public ReadOnly Property Length As String
        Get
            Return Value("Length")
        End Get
    End Property
    Public ReadOnly Property Length_isEmpty As Boolean
        Get
            Return IsEmpty("Length")
        End Get
    End Property
End Class

Public Class GX_ECBody
    Inherits G_Object
End Class

Public Class GX_ECCtgy
    Inherits G_Object
    Public ReadOnly Property att_ElePart As String
        Get
            Return Attribute("ElePart")
        End Get
    End Property
    Public ReadOnly Property ECBody As GX_ECBody
        Get
            Return Child(Of GX_ECBody)("ECBody")
        End Get
    End Property
End Class

Public Class GX_RefGroup
    Inherits G_Object
End Class

Public Class GX_CostElementRef
    Inherits G_Object
    Public ReadOnly Property att_IDRef As String
        Get
            Return Attribute("IDRef")
        End Get
    End Property
End Class

Public Class GX_CtlgAssign
    Inherits G_Object
    Public ReadOnly Property CtlgID As String
        Get
            Return Value("CtlgID")
        End Get
    End Property
    Public ReadOnly Property CtlgCode As String
        Get
            Return Value("CtlgCode")
        End Get
    End Property
End Class

''' <summary>What a position and a cost element have in common: id, texts, unit and prices.</summary>
Public Class G_Priced
    Inherits G_Object
    Public ReadOnly Property att_ID As String
        Get
            Return Attribute("ID")
        End Get
    End Property
    Public ReadOnly Property Description As GX_Description
        Get
            Return Child(Of GX_Description)("Description")
        End Get
    End Property
    Public ReadOnly Property QU As String
        Get
            Return Value("QU")
        End Get
    End Property
    Public ReadOnly Property UP As Double
        Get
            Return Amount("UP")
        End Get
    End Property
    Public ReadOnly Property UPFrom As Double
        Get
            Return Amount("UPFrom")
        End Get
    End Property
    Public ReadOnly Property UPAvg As Double
        Get
            Return Amount("UPAvg")
        End Get
    End Property
    Public ReadOnly Property UPTo As Double
        Get
            Return Amount("UPTo")
        End Get
    End Property
End Class

Public Class GX_Item
    Inherits G_Priced
    Public ReadOnly Property att_RNoPart As String
        Get
            Return Attribute("RNoPart")
        End Get
    End Property
End Class

Public Class GX_CostElement
    Inherits G_Priced
    Public ReadOnly Property att_ElePart As String
        Get
            Return Attribute("ElePart")
        End Get
    End Property
    Public ReadOnly Property Remark As GX_Remark
        Get
            Return Child(Of GX_Remark)("Remark")
        End Get
    End Property
End Class

''' <summary>Description: CompleteText with its DetailTxt and OutlineText.</summary>
Public Class GX_Description
    Inherits G_Object

    ''' <summary>The outline text (TextOutlTxt, else OutlTxt) as plain text.</summary>
    Public ReadOnly Property gTextOutlineText As String
        Get
            Dim outline As XElement = Element.Descendants().FirstOrDefault(Function(e) e.Name.LocalName = "TextOutlTxt")
            If outline Is Nothing Then outline = Element.Descendants().FirstOrDefault(Function(e) e.Name.LocalName = "OutlTxt")
            Return If(outline Is Nothing, "", GaebText.ToPlainText(outline))
        End Get
    End Property

    ''' <summary>The detail text of CompleteText as RTF.</summary>
    Public ReadOnly Property gRtfCompleteText As String
        Get
            Dim detail As XElement = Element.Descendants().FirstOrDefault(Function(e) e.Name.LocalName = "DetailTxt")
            Return GaebText.ToRtf(detail, Document)
        End Get
    End Property
End Class

Public Class GX_Remark
    Inherits G_Object
    Public ReadOnly Property gRtf As String
        Get
            Return GaebText.ToRtf(Element, Document)
        End Get
    End Property
End Class

''' <summary>The formatted text of GAEB DA XML (p, span, br with style attributes) as plain text or RTF.</summary>
Friend Module GaebText

    Friend Function ToPlainText(ByVal text As XElement) As String
        Dim result As New StringBuilder
        AppendPlain(text, result)
        Return result.ToString().Trim()
    End Function

    Private Sub AppendPlain(ByVal element As XElement, ByVal result As StringBuilder)
        For Each node As XNode In element.Nodes()
            If TypeOf node Is XText Then
                result.Append(CType(node, XText).Value)
            ElseIf TypeOf node Is XElement Then
                Dim child As XElement = CType(node, XElement)
                If child.Name.LocalName = "br" Then
                    result.AppendLine()
                Else
                    AppendPlain(child, result)
                    If child.Name.LocalName = "p" Then result.AppendLine()
                End If
            End If
        Next
    End Sub

    ''' <summary>An RTF document in the converter's default font (options xmlKonverterDefaultFontName/Size).</summary>
    Friend Function ToRtf(ByVal text As XElement, ByVal document As GX_GAEB) As String
        Dim fontName As String = "Arial"
        Dim fontSize As Integer = 10
        If document IsNot Nothing Then
            fontName = document.GetOption("xmlKonverterDefaultFontName", fontName)
            Integer.TryParse(document.GetOption("xmlKonverterDefaultFontSize", fontSize.ToString()), fontSize)
        End If
        Dim result As New StringBuilder
        result.Append("{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0 ").Append(fontName).Append(";}}")
        result.Append("\pard\plain\f0\fs").Append(fontSize * 2).Append(" ")
        If text IsNot Nothing Then AppendRtf(text, result)
        result.Append("}")
        Return result.ToString()
    End Function

    Private Sub AppendRtf(ByVal element As XElement, ByVal result As StringBuilder)
        For Each node As XNode In element.Nodes()
            If TypeOf node Is XText Then
                AppendEscaped(CType(node, XText).Value, result)
            ElseIf TypeOf node Is XElement Then
                Dim child As XElement = CType(node, XElement)
                Select Case child.Name.LocalName
                    Case "br"
                        result.Append("\line ")
                    Case "p"
                        AppendRtf(child, result)
                        result.Append("\par ")
                    Case Else
                        Dim style As String = If(child.Attribute("style") Is Nothing, "", child.Attribute("style").Value.Replace(" ", "").ToLowerInvariant())
                        result.Append("{")
                        If style.Contains("font-weight:bold") Then result.Append("\b ")
                        If style.Contains("font-style:italic") Then result.Append("\i ")
                        If style.Contains("text-decoration:underline") Then result.Append("\ul ")
                        AppendRtf(child, result)
                        result.Append("}")
                End Select
            End If
        Next
    End Sub

    Private Sub AppendEscaped(ByVal text As String, ByVal result As StringBuilder)
        For Each c As Char In text
            Select Case c
                Case "\"c, "{"c, "}"c
                    result.Append("\"c).Append(c)
                Case ControlChars.Cr
                Case ControlChars.Lf
                    result.Append(" ")
                Case Else
                    If AscW(c) < 128 Then
                        result.Append(c)
                    Else
                        result.Append("\u").Append(CShort(AscW(c) - If(AscW(c) > 32767, 65536, 0))).Append("?")
                    End If
            End Select
        Next
    End Sub
End Module
