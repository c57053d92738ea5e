' Renders a nested element description tree as indented plain text, as RTF, or as a single-line
' short text. Each public As* method uses its argument when given and otherwise the description
' from the constructor, and returns an empty string when both are Nothing. The private builders
' walk ElementDescriptions recursively, indenting deeper levels further.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms

<ComClass(TFormatBPBIMDescription.ClassId, TFormatBPBIMDescription.InterfaceId, TFormatBPBIMDescription.EventsId)>
Public Class TFormatBPBIMDescription

    Public Const ClassId As String = "22ec7909-3208-4ed7-bff5-12d2eba377f3"
    Public Const InterfaceId As String = "517f7437-f7e2-4c24-b5dd-224575f064c9"
    Public Const EventsId As String = "221020b3-2697-4f0c-b65b-b9a0d3a35617"

    Private _Description As IBPBIMElementDescription = Nothing

    ''' <summary>
    ''' COM clients create the object through this parameterless constructor, which leaves
    ''' _Description Nothing, so they must pass a description to each As* call.
    ''' </summary>
    Public Sub New()
        ' dummy
    End Sub
    Public Sub New(ADescription As IBPBIMElementDescription)
        _Description = ADescription
    End Sub

    Public Function AsString(Optional ADescription As IBPBIMElementDescription = Nothing) As String

        AsString = String.Empty
        Dim LData As IBPBIMElementDescription = ADescription
        If IsNothing(LData) Then LData = _Description
        If Not IsNothing(LData) Then
            AsString = GetAsString(LData)
        End If

    End Function
    Public Function AsRtf(Optional ADescription As IBPBIMElementDescription = Nothing) As String

        AsRtf = String.Empty

        Dim LData As IBPBIMElementDescription = ADescription
        If IsNothing(LData) Then LData = _Description
        If Not IsNothing(LData) Then
            AsRtf = GetAsRtf(LData)
        End If

    End Function
    Public Function AsShortDescription(Optional ADescription As IBPBIMElementDescription = Nothing) As String

        AsShortDescription = String.Empty
        Dim LData As IBPBIMElementDescription = ADescription
        If IsNothing(LData) Then LData = _Description
        If Not IsNothing(LData) Then
            AsShortDescription = GetAsShortDescription(LData)
        End If

    End Function

    Private Function GetAsString(LData As IBPBIMElementDescription) As String

        Dim LMessage As StringBuilder = New StringBuilder
        AddDescriptionToString(ABuilder:=LMessage, AData:=LData, ALevel:=0)
        GetAsString = LMessage.ToString
    End Function
    Private Function GetAsRtf(LData As IBPBIMElementDescription) As String

        ' The RichTextBox serves only as an RTF builder. Its Rtf is read inside the Using block,
        ' before the control is disposed.
        Using LMessage As RichTextBox = New RichTextBox
            LMessage.SelectionBullet = True
            AddDescriptionToRtf(ARtf:=LMessage, AData:=LData, ALevel:=0)
            GetAsRtf = LMessage.Rtf
        End Using
    End Function
    ''' <summary>
    ''' Example: at level 1 with caption "Wall", the output is a line break, then "   +Wall", then "
    ''' _" plus ShortText, and each feature as six spaces plus " -Feature: Value".
    ''' </summary>
    Private Sub AddDescriptionToString(ABuilder As StringBuilder, AData As IBPBIMElementDescription, ALevel As Integer)

        If IsNothing(AData) Then Return
        Dim LString As String = String.Empty
        ' Lines written earlier already end with a newline, so this leaves an empty line before
        ' each nested element.
        If ALevel > 0 Then ABuilder.AppendLine()

        LString = LString.PadLeft(ALevel * 3, " ")
        LString += String.Format("+{0}", AData.Caption)
        ABuilder.Append(LString)
        ABuilder.AppendLine()

        LString = String.Empty
        LString = LString.PadLeft(ALevel * 3, " ")
        LString += String.Format("_{0}", AData.ShortText)
        ABuilder.Append(LString)
        ABuilder.AppendLine()

        For Each lFeatureValue In AData.FeatureValues
            LString = String.Empty
            LString = LString.PadLeft((ALevel * 3) + 3, " ")
            LString += String.Format(" -{0}: {1}", lFeatureValue.FeatureCaption, lFeatureValue.ValueCaption)
            ABuilder.Append(LString)
            ABuilder.AppendLine()
        Next

        For Each lDescription In AData.ElementDescriptions
            AddDescriptionToString(ABuilder, lDescription, ALevel + 1)
        Next

    End Sub
    Private Sub AddDescriptionToRtf(ARtf As RichTextBox, AData As IBPBIMElementDescription, ALevel As Integer)

        ' A Nothing child switches bullets off so that the following text is not bulleted.
        If IsNothing(AData) Then
            ARtf.SelectionBullet = False
            Return
        End If
        Dim LString As String = String.Empty
        ' Nested levels start on a new line and turn bullets back on. The top level relies on the
        ' bullet set in GetAsRtf.
        If ALevel > 0 Then
            ARtf.SelectedText = vbCrLf
            ARtf.SelectionBullet = True
        End If
        ' SelectionIndent is in pixels and steps 24 per level, with ShortText 8 and features 16
        ' further in; at level 2 that gives 48, 56 and 64.
        ARtf.SelectionIndent = ALevel * 24
        LString = String.Format("{0}", AData.Caption)
        ARtf.SelectedText = LString & vbCrLf

        ARtf.SelectionIndent = (ALevel * 24) + 8
        LString = String.Empty
        LString = String.Format("{0}", AData.ShortText)
        ARtf.SelectedText = LString & vbCrLf

        ARtf.SelectionIndent = (ALevel * 24) + 16
        For Each lFeatureValue In AData.FeatureValues
            LString = String.Empty
            LString = String.Format("{0}: {1}", lFeatureValue.FeatureCaption, lFeatureValue.ValueCaption)
            ARtf.SelectedText = LString & vbCrLf
        Next
        ' Bullets are turned off after the features; each child turns them on again when it
        ' starts.
        ARtf.SelectionBullet = False

        For Each lDescription In AData.ElementDescriptions
            AddDescriptionToRtf(ARtf, lDescription, ALevel + 1)
        Next

    End Sub

    Private Function GetAsShortDescription(LData As IBPBIMElementDescription) As String

        Dim LMessage As StringBuilder = New StringBuilder
        AddShortDescriptionToString(ABuilder:=LMessage, AData:=LData)
        ' TrimEnd removes the space that follows the last ShortText.
        GetAsShortDescription = LMessage.ToString.TrimEnd
    End Function


    Private Sub AddShortDescriptionToString(ABuilder As StringBuilder, AData As IBPBIMElementDescription)

        If IsNothing(AData) Then Return

        Dim LString As String = String.Empty

        ' Depth-first order: a parent's ShortText comes before its children's, each followed by
        ' one space, so "A" with child "B" yields "A B" after trimming.
        LString = String.Format("{0} ", AData.ShortText)
        ABuilder.Append(LString)

        For Each lDescription In AData.ElementDescriptions
            AddShortDescriptionToString(ABuilder, lDescription)
        Next

    End Sub

End Class
