' Turns the JSON text of an export or drag-start callback into event data with two values that
' callers can read but not set. The constructor reads the text into the private `ExportParams`
' contract, then maps its source string to an `AdeExportSource` through
' `GetExportSourceCallbackValue` and copies the position unchanged.
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Json
Imports Qualevia.AldeTra.Allgemein.bp_AdeApi.AdeApi

Public Class AdeApiCallbackExportEventArgs
    Inherits EventArgs

    <DataContract()>
    Private Class ExportParams

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The `DataMember` names must match the JSON keys exactly; a missing "position" key leaves
        ''' `Position` at 0, and a missing "source" key passes Nothing to the mapping call.
        ''' </summary>
        <DataMember(Name:="source")>
        Public Property Source As String
        <DataMember(Name:="position")>
        Public Property Position As Integer
    End Class

    Public Sub New(jsonString As String)
        ' `DataContractJsonSerializer` reads from a stream, so the text is first encoded as UTF-8
        ' bytes; malformed JSON makes `ReadObject` throw, and no object is created.
        Using stream = New IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(jsonString))
            Dim ser As New DataContractJsonSerializer(GetType(ExportParams))
            Dim param = DirectCast(ser.ReadObject(stream), ExportParams)
            ExportSource = GetExportSourceCallbackValue(param.Source)
            Position = param.Position
        End Using
    End Sub

    Private m_ExportSource As AdeExportSource

    Public Property ExportSource As AdeExportSource
        Get
            Return m_ExportSource
        End Get
        Private Set(value As AdeExportSource)
            m_ExportSource = value
        End Set
    End Property

    Private m_Position As Integer

    Public Property Position As Integer
        Get
            Return m_Position
        End Get
        Private Set(value As Integer)
            m_Position = value
        End Set
    End Property
End Class
