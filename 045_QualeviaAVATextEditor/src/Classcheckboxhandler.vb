' Converts Wingdings check characters in a TX Text Control document into form check box fields and
' toggles those fields when they are clicked. TransFormCheckboxFields scans the whole document
' with painting suspended, while TransformInsertedCharacter handles one newly typed character.
' Both pass the selected character to TransformCharacter, which replaces it with a field. Each
' field gets a StatusText tag that fixes its glyph pair, either Chr(253) and "q" or "x" and "o".
' ApplicationFieldActivate reads this tag to pick the right glyph after toggling.
Imports TXTextControl.DocumentServer
Imports TXTextControl
Friend Class ClassCheckboxHandler

    Const Checked = 253
    Const UnChecked = 113
    Const Checked2 = 120
    Const UnChecked2 = 111

    ''' <summary>
    ''' Ankreuzfeld transformieren
    ''' </summary>
    Private Shared Sub TransformCharacter(ByVal _TextControl As TextControl, ByVal CheckChar As Char)
        ' Characters in any other font stay as plain text, and the font name comparison ignores
        ' case.
        If _TextControl.Selection.FontName.ToUpper() = "WINGDINGS" Then
            _TextControl.Selection.Text = ""
            Dim myField = New DocumentServer.Fields.FormCheckBox()
            ' Chr(253) and "x" start checked, while "q" and "o" start unchecked.
            myField.Checked = CheckChar = Chr(Checked) Or CheckChar = "x"
            myField.Text = CheckChar
            If CheckChar = Chr(Checked) Or CheckChar = "q" Then
                myField.StatusText = "CheckType1"
            Else
                myField.StatusText = "CheckType2"
            End If
            ' The field can be deleted as a whole, but its text cannot be edited directly.
            myField.ApplicationField.Deleteable = True
            myField.ApplicationField.Editable = False
            myField.ApplicationField.DoubledInputPosition = True
            _TextControl.ApplicationFields.Add(myField.ApplicationField)
        End If
    End Sub

    ''' <summary>
    ''' Ist ein String eingegeben, der transformiert werden muss ?
    ''' </summary>
    Public Shared Sub TransformInsertedCharacter(ByVal _TextControl As TextControl)
        Dim ListofChars =
                New Char() _
                {Chr(Checked), "q", "x", "o"}
        If _TextControl.Selection.Length = 1 Then
            Dim InsertChar = CType(_TextControl.Selection.Text, Char)
            If ListofChars.Contains(InsertChar) Then
                TransformCharacter(_TextControl, InsertChar)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Transformiert alle Ankreuzfelder
    ''' </summary>
    Public Shared Sub TransFormCheckboxFields(ByVal _TextControl As TextControl)
        ClassApiFunctions.SuspendPaint(_TextControl)
        Try

            Dim DocumentContainsCheckBoxes = False
            Dim CopyStream As String = ""
            _TextControl.Save(CopyStream, StringStreamType.RichTextFormat)

            ' Saving to RTF and searching for the font name is a quick test that skips the
            ' character-by-character scan when the document has no Wingdings text.
            If CopyStream.ToUpper.Contains("WINGDINGS") Then
                DocumentContainsCheckBoxes = True
            End If

            If DocumentContainsCheckBoxes Then
                Dim ListofChars =
                        New Char() _
                        {Chr(Checked), "q", "x", "o"}
                For Each cUncheck In ListofChars
                    Dim stPos As Integer = _TextControl.Find(cUncheck, 0, FindOptions.NoHighlight Or FindOptions.NoMessageBox)
                    ' Find returns a negative position once there is no further match, which ends
                    ' the loop.
                    While stPos >= 0
                        _TextControl.Select(stPos, 1)
                        TransformCharacter(_TextControl, cUncheck)
                        stPos = _TextControl.Find(cUncheck, stPos + 2, FindOptions.NoMessageBox)
                    End While
                Next
                _TextControl.Select(1, 0)
            End If

        Catch : End Try
        ClassApiFunctions.ResumePaint(_TextControl)
    End Sub

    ''' <summary>
    ''' Prüfe, ob ein Ankreuzfeld geklickt wurde, wenn ja wechselt Status
    ''' </summary>
    Public Shared Sub ApplicationFieldActivate(ByVal _TextControl As TextControl, ByVal ApplicationField As TXTextControl.ApplicationField)
        _TextControl.Controls.Clear()
        Dim FormFieldAdapter = New DocumentServer.Fields.FormCheckBox(ApplicationField)
        FormFieldAdapter.Checked = Not FormFieldAdapter.Checked
        If FormFieldAdapter.Checked Then
            ' For example, a CheckType1 field shows Chr(253) when checked and "q" when unchecked,
            ' while CheckType2 uses "x" and "o". This matches the mapping in TransformCharacter.
            If FormFieldAdapter.StatusText = "CheckType1" Then
                FormFieldAdapter.Text = Chr(Checked)
            Else
                FormFieldAdapter.Text = "x"
            End If
        Else
            If FormFieldAdapter.StatusText = "CheckType1" Then
                FormFieldAdapter.Text = "q"
            Else
                FormFieldAdapter.Text = "o"
            End If
        End If
    End Sub
End Class
