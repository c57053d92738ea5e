Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Json

''' <summary>
''' The portal's locationchanged callback: its JSON payload {"location":"..."} as an AdeLocation.
''' </summary>
Public Class AdeApiCallbackLocationEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Maps the JSON key "location" onto Location for DataContractJsonSerializer.
    ''' </summary>
    <DataContract()>
    Private Class LocationParams
        <DataMember(Name:="location")>
        Public Property Location As String
    End Class

    ''' <summary>
    ''' Reads the UTF-8 JSON payload, and malformed JSON makes ReadObject throw. A missing key hands
    ''' Nothing to GetLocationCallbackValue.
    ''' </summary>
    Public Sub New(jsonString As String)
        Using stream = New IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(jsonString))
            Dim ser As New DataContractJsonSerializer(GetType(LocationParams))
            Location = AdeApi.GetLocationCallbackValue(DirectCast(ser.ReadObject(stream), LocationParams).Location)
        End Using
    End Sub

    ''' <summary>
    ''' Set only by the constructor.
    ''' </summary>
    Public ReadOnly Property Location As AdeLocation
End Class
