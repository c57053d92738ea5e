' Marks checkbox fields in a TX Text Control document and lets callers switch AutoText off and
' back on around checkbox work. TransFormCheckboxFields walks every text part and each of its
' formatted texts and passes each one to IsCheckboxField, which sets CheckBoxEnd on the field of a
' checkbox part. DisableTextInCheckboxFields saves the control's ApplyAutotext into shared state
' that EnableTextInCheckboxFields restores, so the two are called as a pair, Disable first.
Imports BPCoreLib.ModulConstants
Imports TXTextControl
Imports BPCoreLib
Imports Qualevia.AVA.TextEditor.Document.Interfaces

Public Class ClassCheckboxHandler
#Region "Checkboxfields verhindern"
    Public Shared Sub DisableTextInCheckboxFields(myTextControl As TextControl)

        myAutoTextInCBF = myTextControl.ApplyAutotext

        'Checkboxfeld prüfen AutoText deaktivieren 

        myTextControl.ApplyAutotext = False
    End Sub
    ''' <summary>
    ''' Shared by all controls and holds only the last value saved by Disable, so Enable without an
    ''' earlier Disable sets ApplyAutotext to False, and two Disables in a row leave False saved.
    ''' </summary>
    Private Shared myAutoTextInCBF As Boolean

    Public Shared Sub EnableTextInCheckboxFields(myTextControl As TextControl)
        myTextControl.ApplyAutotext = myAutoTextInCBF
    End Sub

#End Region

    Public Shared Function IsCheckboxField(myFormattedText As dxFormattedText) As Boolean

        ' Any exception, such as a part without a collection, gives False instead of reaching the
        ' caller.
        Try

            If myFormattedText.Collection.TextPart.Field Is Nothing Then
                Return False
            End If

            If myFormattedText.Collection.TextPart.Field.IsCheckboxField Then
                Dim startPos As Integer
                Dim endPos As Integer
                Dim len As Integer

                Dim myField1 = myFormattedText.Collection.TextPart.Field

                myField1.CheckBoxEnd = 0

                'Wenn nach dem Checkboxfeld der Feldinhalt gelöscht wird, dann kommt eine Fehlermeldung
                If Not myFormattedText Is Nothing Then

                    startPos = myFormattedText.Collection.TextPart.Field.Start
                    endPos = lenBezeichner
                    len = 1
                    ' CheckBoxEnd is reset to 0 and then set to 1 here, so a checkbox field ends
                    ' with CheckBoxEnd 1 however often this runs.
                    myFormattedText.Collection.TextPart.Field.CheckBoxEnd = len

                End If

            End If

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Shared Sub TransFormCheckboxFields(textControl As TextControl)
#Region "Checkboxfields"
        Dim formattedText As dxFormattedText
        Dim myTEXTPART2 As dxTextPart
        For Each myTEXTPART2 In textControl.TextParts

            For Each formattedText In myTEXTPART2.FormattedTexts
                ' The return value is ignored; the call is made only for its effect on checkbox
                ' fields.
                IsCheckboxField(formattedText)

            Next
        Next
#End Region


    End Sub

    Private Shared lenBezeichner As Integer

End Class
