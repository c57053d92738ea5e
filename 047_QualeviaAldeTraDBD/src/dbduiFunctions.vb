Imports System.Runtime.InteropServices
Imports System.Xml

Public Module dbduiFunctions

  ''' <summary>
  ''' With PreserveSig False a failing HRESULT is raised as an exception and the result arrives as
  ''' the return value.
  ''' </summary>
  <DllImport("dbdui.redirect.dll", PreserveSig:=False)> _
  Friend Function GetTEProductList() As Object
  End Function

  <DllImport("dbdui.redirect.dll", PreserveSig:=False)> _
  Friend Function GetBTProductList() As Object
  End Function

  <DllImport("dbdui.redirect.dll", PreserveSig:=False)> _
  Friend Function GetKAProductList() As Object
  End Function

  ''' <summary>
  ''' These calls report their outcome only through the returned Byte, so callers must check it
  ''' themselves.
  ''' </summary>
  <DllImport("dbdui.redirect.dll")> _
  Friend Function GetProductList(<MarshalAs(UnmanagedType.LPStr)> ByRef ProductList As String, <MarshalAs(UnmanagedType.LPStr)> ByRef ProductType As String) As Byte
  End Function


  ''' <summary>
  ''' The texts travel as strings: VARIANT marshalling of Object arguments is not to be had under
  ''' Mono, so the library (here its stand-in, stubs/dbdui.redirect) takes and returns char*.
  ''' </summary>
  <DllImport("dbdui.redirect.dll")> _
  Friend Function ProcessXML(<MarshalAs(UnmanagedType.LPStr)> ByRef ProductGUID As String, <MarshalAs(UnmanagedType.LPStr)> ByRef Request As String, <MarshalAs(UnmanagedType.LPStr)> ByRef requestData As String, <MarshalAs(UnmanagedType.LPStr)> ByRef response As String, <MarshalAs(UnmanagedType.LPStr)> ByRef responseData As String) As Byte
  End Function

  <DllImport("dbdui.redirect.dll")> _
  Friend Function SendXML(ByRef ProductGUID As Object, ByRef Request As Object, ByRef Response As Object) As Byte
  End Function

  <DllImport("dbdui.redirect.dll")> _
  Friend Function ResetActiveConnections() As Byte
  End Function

  ''' <summary>
  ''' Wenn die Eigenschaften eines <c>System.Xml.XmlNode</c> ausgewertet 
  ''' wird um einen Stringwert zu erhalten, kann es vorkommen, dass 
  ''' kein Wert vorliegt. Dann wird nicht ein leerer String zurückgegeben,
  ''' sondern der Rückgabewert <c>Nothing</c>, der je nach Sprache als 
  ''' interner Wert ein Nothing, Null, oder Empty bedeutet.<br></br>
  ''' Es ist in der Entwicklung aber oft viel komfortabler anstatt auf 
  ''' den Inhalt eines Elements das Element selbst auszuwerten. Dabei würde
  ''' allerdings bei einem nicht vorhandenen Element ein Fehler auftreten,
  ''' da die aufrufende Funktion das <c>System.Xml.XmlNode</c>-Objekt, das 
  ''' gar nicht vorhanden ist, auswerten will.<br></br>
  ''' Diese Funktion macht mittels Übergabeparameter <paramref name="parNode"/>
  ''' die Prüfung, ob ein Objekt zurückgegeben wurde oder eben Nothing, so
  ''' dass die Property <c>InnerText</c> nur unter der Bedingung, dass ein
  ''' <c>System.Xml.XmlNode</c> zurückgegeben wird, ausgewertet wird.
  ''' </summary>
  ''' <param name="parNode">Das Objekt, dessen <c>InnerText</c> ausgewertet 
  ''' werden soll. Wenn Nothing übergeben wird, oder kein Objekt geliefert wird
  ''' (abhängig von der Programmiersprache kann das auch Empty oder Null sein)
  ''' wird, wird "" zurückgegeben.</param>
  ''' <returns>Den Wert von <c>parNode.InnerText</c> oder den 
  ''' Leerstring ("").</returns>
  ''' <remarks>Mitunter ist es übersichtlicher statt 
  ''' <code>
  ''' WerteXML = node.SelectSingleNode(XPath).InnerText
  ''' </code>
  ''' </remarks>
  Friend Function checkNothing(ByVal parNode As Object, ByVal parTakeInnerText As Boolean) As String
    If parNode Is Nothing Then Return ""
    ' Anything other than an XmlNode fails at this conversion, so callers must pass a node or
    ' Nothing.
    Dim xn As XmlNode = parNode
    Select Case xn.NodeType
      Case XmlNodeType.Attribute
        ' Attributes ignore parTakeInnerText and always return their Value.
        Return CType(xn, XmlAttribute).Value
      Case XmlNodeType.Element
        ' For <a>x<b>y</b></a> InnerText gives "xy", while InnerXml gives "x<b>y</b>".
        If parTakeInnerText Then
          Return CType(xn, XmlElement).InnerText
        Else
          Return CType(xn, XmlElement).InnerXml
        End If
      ' Text, CDATA and other node kinds yield "" even when they hold a value.
      Case Else
        Return ""
    End Select
  End Function

End Module
