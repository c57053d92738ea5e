Imports System.Xml
Imports System.Xml.Linq

''' <summary>
''' Class to create an xElement from an exception to persist the exception to an xDocument (which could then be saved)
''' </summary>
''' <remarks></remarks>
Public Class clsExceptionXElement : Inherits XElement

#Region " State / Data "

    ''' <summary>
    ''' Constructor to create an xElement from an exception to persist an exception to an xDocument
    ''' </summary>
    ''' <param name="parException">exception to persist</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal parException As Exception)
        MyBase.New(transFormExceptionToXElement(parException, False))
    End Sub

    ''' <summary>
    ''' Constructor to create an xElement from an exception to persist an exception to an xDocument
    ''' </summary>
    ''' <param name="parException">exception to persist</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal parException As Exception, ByVal parOmitStackTrace As Boolean)
        MyBase.New(transFormExceptionToXElement(parException, parOmitStackTrace))
    End Sub

#End Region


    Private Shared Function transFormExceptionToXElement(ByVal parException As Exception, ByVal parOmitStackTrace As Boolean) As XElement
        If (parException Is Nothing) Then
            Throw New ArgumentNullException("exception")
        End If

        ' The root element is named after the full exception type name, for example
        ' "System.IO.IOException", with characters not allowed in XML names encoded.
        Dim locExceptionXElement As New XElement(XmlConvert.EncodeLocalName(parException.GetType().ToString()))

        If parException.Message IsNot Nothing Then
            locExceptionXElement.Add(New XElement("Message", parException.Message))
        End If

        If (parOmitStackTrace = False) Then
            If (parException.StackTrace Is Nothing = False) Then
                ' Each CRLF-separated line drops its first six characters, the "   at " prefix, so
                ' "   at A.B()" becomes the frame "A.B()".
                locExceptionXElement.Add(New XElement("StackTrace", _
                     From locFrame As String In parException.StackTrace.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries) _
                       Let prettierFrame = locFrame.Substring(6).Trim() _
                          Select New XElement("Frame", _
                                         prettierFrame)))
            End If
        End If

        ' Each Data key's ToString becomes an element name, with characters not allowed in XML
        ' names encoded.
        If (parException.Data.Count > 0) Then
            locExceptionXElement.Add(New XElement("Data", _
                 From locEntry In parException.Data.Cast(Of DictionaryEntry)() _
                     Let locKey = XmlConvert.EncodeLocalName(locEntry.Key.ToString()) _
                     Let locValue = getValue(locEntry.Value) _
                       Select New XElement(locKey, locValue)))
        End If

        If (parException.InnerException Is Nothing = False) Then
            ' Inner exceptions nest recursively, with the same stack-trace choice applied down the
            ' whole chain.
            locExceptionXElement.Add(New clsExceptionXElement(parException.InnerException, parOmitStackTrace))
        End If

        Return locExceptionXElement
    End Function

    Private Shared Function getValue(ByVal parValue As Object) As String
        ' A null Data value is written as the text "Nothing".
        Dim myValue As String = "Nothing"
        If (parValue Is Nothing = False) Then myValue = parValue.ToString()
        Return myValue
    End Function
End Class
