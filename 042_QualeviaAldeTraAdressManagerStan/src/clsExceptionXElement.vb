''' <summary>
''' Converts an exception into an XML element tree. The root is named after the exception's full
''' type name. Its children are the message, optionally the stack trace with one Frame element per
''' line, the Data entries, and the inner exception as a nested element of this same class, built
''' recursively. Both constructors go through the shared transformer, whose result is handed to the
''' XElement constructor that takes another element.
''' </summary>
Public Class clsExceptionXElement
    Inherits XElement

    Public Sub New(parException As Exception)
        Me.New(parException, False)
    End Sub
    Public Sub New(parException As Exception, parOmitStackTrace As Boolean)
        MyBase.New(transFormExceptionToXElement(parException, parOmitStackTrace))
    End Sub

    Private Shared Function transFormExceptionToXElement(ByVal parException As Exception, ByVal parOmitStackTrace As Boolean) As XElement
        If parException Is Nothing Then
            Throw New ArgumentNullException("exception")
        End If

        ' Type names are encoded because the backtick and brackets in generic type names are not
        ' allowed in XML names. Data keys are encoded the same way below.
        Dim locXElement As New XElement(System.Xml.XmlConvert.EncodeLocalName(parException.GetType().ToString()))
        If parException.Message IsNot Nothing Then
            locXElement.Add(New XElement("Message", parException.Message))
        End If
        If parOmitStackTrace = False Then
            If parException.StackTrace IsNot Nothing Then
                ' Substring(6) drops the leading "   at " of each frame, so "   at A.B()" becomes
                ' "A.B()".
                locXElement.Add(New XElement("StackTrace",
                                             From locFrame As String In parException.StackTrace.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                                             Let prettierFrame = locFrame.Substring(6).Trim
                                             Select New XElement("Frame", prettierFrame)))
            End If
        End If
        If parException.Data.Count > 0 Then
            locXElement.Add(New XElement("Data",
                                         From locEntry As DictionaryEntry In parException.Data
                                         Let locKey = System.Xml.XmlConvert.EncodeLocalName(locEntry.Key.ToString)
                                         Let locValue = getValue(locEntry.Value)
                                         Select New XElement(locKey, locValue)))
        End If
        If parException.InnerException IsNot Nothing Then
            locXElement.Add(New clsExceptionXElement(parException.InnerException, parOmitStackTrace))
        End If
        Return locXElement
    End Function

    Private Shared Function getValue(ByVal parValue As Object) As String
        ' A Nothing value is written as the text "Nothing", so the Data element keeps one child
        ' per entry.
        Dim locValue As String = "Nothing"
        If parValue IsNot Nothing Then
            locValue = parValue.ToString
        End If
        Return locValue
    End Function
End Class
