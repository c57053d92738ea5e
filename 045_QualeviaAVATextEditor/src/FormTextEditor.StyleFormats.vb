' Moves formatting styles between the document's _TextControl and the TextControlVorlage template
' control, and swaps in a custom image entry on the text context menu. ExportStyles works from the
' user's choices in FormStylesSelection: it removes template styles from the template and copies
' document styles into it, then saves the template. SetStyleFormat goes the other way: it brings a
' template style into the document and can select it as the input format. CompareObjects and
' AreArraysEqual decide by reflection whether two styles with the same name already match.
' FormattingStyleListChanged is called after each change to a style list.
Imports BPCoreLib.Extensions.Strings.TXTextControl
Imports bpBase.ClassCommandUtilities
Imports bpBase.Classes.ClassCommand
Imports bpTextEditor.bpTextEditor.modTextEditor
Imports Qualevia.AVA.TextEditor.ClassTextEditor
Imports bpTextEditor.ClassTXVorlagen
Imports C1.Win.C1Ribbon
Imports C1.Win.C1Themes
Imports System.Drawing.Printing
Imports Qualevia.AVA.TextEditor.FormStylesSelection.SelectedStyle
Imports System.Reflection
Imports System.Net.Mail
Imports BPCoreLib.Extensions
Imports BPCoreLib.Extensions.Strings
Imports BPCoreLib.Extensions.Strings.TXTextControl.TXTextControlEditor
Imports BPCoreLib.Classes.ImportFiles
Imports bpTextEditor.XMLVerarbeitung
Imports BPCoreLib
Imports bpTextEditor.FormTextFields
Imports TXTextControl

Partial Class FormTextEditor
    Inherits C1RibbonForm


    ''' <summary>
    ''' Nothing changes unless the Export dialog returns OK, and the selection is read only after
    ''' the dialog closes.
    ''' </summary>
    Private Sub ExportStyles()
        Dim x = New FormStylesSelection(FormStylesSelection.WindowType.Export, _TextControl, TextControlVorlage)
        Dim res = x.ShowDialog()

        If res = DialogResult.OK Then
            Dim list = x.GetSelectedStyles


            For Each item In list

                ' Unchecked items of type 3 or higher are removed from the template, type 3 from
                ' paragraph styles and anything above from inline styles. A failed Remove is
                ' swallowed, so one missing name does not stop the loop.
                If item.Type >= 3 And item.Checked = False Then
                    Try

                        If item.Type = 3 Then
                            TextControlVorlage.ParagraphStyles.Remove(item.Name)
                        Else
                            TextControlVorlage.InlineStyles.Remove(item.Name)
                        End If
                    Catch ex As Exception

                    End Try
                End If

                ' A checked type 1 item copies the document's paragraph style into the template. A
                ' template style with the same name is removed first so that Add does not meet a
                ' duplicate, and a failing GetItem counts as "not present".
                If item.Type = 1 And item.Checked = True Then
                    Dim s = _TextControl.ParagraphStyles.GetItem(item.Name)

                    Dim style As New TXTextControl.ParagraphStyle(s)
                    Dim cv As TXTextControl.FormattingStyle = Nothing

                    Try
                        cv = TextControlVorlage.ParagraphStyles.GetItem(item.Name)
                    Catch
                    End Try
                    If cv IsNot Nothing Then
                        TextControlVorlage.ParagraphStyles.Remove(item.Name)
                    End If

                    TextControlVorlage.ParagraphStyles.Add(style)

                ElseIf item.Type = 2 And item.Checked = True Then
                    Dim s = _TextControl.InlineStyles.GetItem(item.Name)


                    Dim style As New TXTextControl.InlineStyle(s)
                    Dim cv As TXTextControl.FormattingStyle = Nothing

                    Try
                        cv = TextControlVorlage.InlineStyles.GetItem(item.Name)
                    Catch
                    End Try
                    If cv IsNot Nothing Then
                        TextControlVorlage.InlineStyles.Remove(item.Name)
                    End If

                    TextControlVorlage.InlineStyles.Add(style)

                End If

            Next
            ' The template is saved once, after every item has been handled, and then the style
            ' lists are refreshed.
            Document.SaveVorlage(TextControlVorlage)
            FormattingStyleListChanged()
        End If

    End Sub

    ''' <summary>
    ''' A Type of 2 or less only sets the input style name, so that style must already exist in the
    ''' document. Type 3 imports a paragraph style from the template and Type 4 imports an inline
    ''' style, while other values do nothing. Passing SetStyle False imports the style without
    ''' changing the current input format.
    ''' </summary>
    Public Sub SetStyleFormat(StyleName As String, Optional Type As Integer = 1, Optional SetStyle As Boolean = True)
        If Type <= 2 Then

            If SetStyle = True Then
                _TextControl.InputFormat.StyleName = StyleName
            End If

        ElseIf Type = 3 Then
            Dim StyleVorlage As TXTextControl.FormattingStyle = Nothing
            Dim StyleText As TXTextControl.FormattingStyle = Nothing
            ' Each lookup is wrapped so that a name which is not found leaves the variable as
            ' Nothing instead of throwing.
            Try
                StyleVorlage = TextControlVorlage.ParagraphStyles.GetItem(StyleName)
            Catch ex As Exception

            End Try

            Try
                StyleText = _TextControl.ParagraphStyles.GetItem(StyleName)
            Catch ex As Exception
            End Try

            ' If the document lacks the style, a ParagraphStyle built from the template style is
            ' added and the style list is refreshed before the name is applied.
            If StyleText Is Nothing Then
                Dim newstyle = New ParagraphStyle(StyleVorlage)
                _TextControl.ParagraphStyles.Add(newstyle)
                FormattingStyleListChanged()

                If SetStyle = True Then
                    _TextControl.InputFormat.StyleName = StyleName
                End If

            Else

                Dim sd As New Stopwatch
                ' If the two styles match property by property, the existing document style is
                ' used without asking the user.
                If CompareObjects(StyleVorlage, StyleText) = True Then
                    If SetStyle = True Then
                        _TextControl.InputFormat.StyleName = StyleName
                    End If
                    Exit Sub
                End If

                ' Yes copies only Baseline, FontName and FontSize onto the document style and then
                ' calls Apply, so its other properties stay as they were. No adds a copy named
                ' with "_copy", for example "Heading" becomes "Heading_copy", and selects it.
                ' Cancel leaves everything unchanged.
                Dim s = MsgBox("Es existiert bereits eine Formatvorlage im Dokument mit dem Namen " & StyleName & " " & vbNewLine &
                               "Möchten Sie die Formatvorlage überschreiben (Ja) oder eine neue Formatvorlage erstellen (Nein)?", MsgBoxStyle.YesNoCancel)
                If s = MsgBoxResult.Yes Then
                    StyleText.Baseline = StyleVorlage.Baseline
                    StyleText.FontName = StyleVorlage.FontName
                    StyleText.FontSize = StyleVorlage.FontSize
                    StyleText.Apply()
                    If SetStyle = True Then
                        _TextControl.InputFormat.StyleName = StyleName
                    End If

                ElseIf s = MsgBoxResult.No Then

                    Dim newstyle = New ParagraphStyle(StyleVorlage)
                    newstyle.Name = StyleName & "_copy"
                    _TextControl.ParagraphStyles.Add(newstyle)
                    FormattingStyleListChanged()
                    If SetStyle = True Then
                        _TextControl.InputFormat.StyleName = newstyle.Name
                    End If

                End If
            End If

        ElseIf Type = 4 Then
            ' This branch mirrors the Type 3 branch for inline styles, using the InlineStyles
            ' collections of both controls.
            Dim StyleVorlage As TXTextControl.FormattingStyle = Nothing
            Dim StyleText As TXTextControl.FormattingStyle = Nothing
            Try
                StyleVorlage = TextControlVorlage.InlineStyles.GetItem(StyleName)
            Catch ex As Exception

            End Try

            Try
                StyleText = _TextControl.InlineStyles.GetItem(StyleName)
            Catch ex As Exception
            End Try

            If StyleText Is Nothing Then
                Dim newstyle = New InlineStyle(StyleVorlage)
                _TextControl.InlineStyles.Add(newstyle)
                FormattingStyleListChanged()

                If SetStyle = True Then
                    _TextControl.InputFormat.StyleName = StyleName
                End If
            Else


                Dim sd As New Stopwatch
                If CompareObjects(StyleVorlage, StyleText) = True Then
                    If SetStyle = True Then
                        _TextControl.InputFormat.StyleName = StyleName
                    End If
                    Exit Sub
                End If


                Dim s = MsgBox("Es existiert bereits eine Formatvorlage im Dokument mit dem Namen " & StyleName & " " & vbNewLine &
                               "Möchten Sie die Formatvorlage überschreiben (Ja) oder eine neue Formatvorlage erstellen (Nein)?", MsgBoxStyle.YesNoCancel)

                If s = MsgBoxResult.Yes Then

                    StyleText.Baseline = StyleVorlage.Baseline
                    StyleText.FontName = StyleVorlage.FontName
                    StyleText.FontSize = StyleVorlage.FontSize
                    StyleText.Apply()

                    If SetStyle = True Then
                        _TextControl.InputFormat.StyleName = StyleName
                    End If

                ElseIf s = MsgBoxResult.No Then

                    Dim newstyle = New InlineStyle(StyleVorlage)
                    newstyle.Name = StyleName & "_copy"
                    _TextControl.InlineStyles.Add(newstyle)
                    FormattingStyleListChanged()
                    If SetStyle = True Then
                        _TextControl.InputFormat.StyleName = newstyle.Name
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compares two objects by reflection. The type names must match, and then each public property
    ''' is read from both objects, returning False at the first difference. Depth grows by one for
    ''' each level of nested complex properties.
    ''' </summary>
    Private Function CompareObjects(Object1 As Object, Object2 As Object, Optional Depth As Integer = 1) As Boolean

        Dim Type1 As String = ""
        Dim Type2 As String = ""

        If Object1 IsNot Nothing Then Type1 = Object1.GetType.ToString
        If Object2 IsNot Nothing Then Type2 = Object2.GetType.ToString


        ' Nesting deeper than three levels triggers Debugger.Break when a debugger is attached;
        ' the comparison still carries on.
        If Depth > 3 AndAlso Debugger.IsAttached Then
            Debugger.Break()
        End If

        If Type1 = Type2 Then

            For Each PropInfo As PropertyInfo In Object1.GetType.GetProperties()
                Dim value1 As Object = PropInfo.GetValue(Object1, Nothing)
                Dim value2 As Object = PropInfo.GetValue(Object2, Nothing)

                ' A property that is Nothing on both sides counts as equal, and one that is
                ' Nothing on only one side does not.
                If value1 Is Nothing OrElse value2 Is Nothing Then
                    If value1 IsNot value2 Then
                        Return False
                    End If
                    Continue For
                End If

                ' Colors are compared through ToArgb, so a named color and an unnamed color with
                ' the same ARGB value count as equal.
                If value1.GetType = GetType(Color) Then

                    If Not value1.toargb = value2.toargb Then
                        Return False
                    End If
                ElseIf value1.GetType.IsPrimitive Or value1.GetType.IsEnum Or value1.GetType = GetType(Decimal) Or ((value1.GetType = GetType(String)) And (value1.GetType.IsArray = False)) Then
                    ' Numeric types (Integer, Double, Decimal, etc.), enums and strings are handled here.
                    If value1 <> value2 Then
                        Return False
                    End If
                ElseIf value1.GetType.IsArray Then
                    ' Compare arrays.
                    If Not AreArraysEqual(value1, value2) Then
                        Return False
                    End If
                Else
                    ' For complex types, recursively compare their properties.
                    If Not CompareObjects(value1, value2, Depth + 1) Then
                        Return False
                    End If
                End If
            Next
        Else
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Both arguments are late-bound. Two Nothing values are equal, while one Nothing or a length
    ''' mismatch means unequal.
    ''' </summary>
    Private Function AreArraysEqual(a As Object, b As Object) As Boolean

        If a Is Nothing AndAlso b Is Nothing Then
            Return True
        ElseIf a Is Nothing Or b Is Nothing Then
            Return False
        ElseIf a.Length <> b.Length Then
            Return False
        End If

        ' Only indices up to GetUpperBound(0) are walked, and each pair of elements is compared
        ' with Equals rather than with CompareObjects.
        For i As Integer = 0 To a.GetUpperBound(0)
            If Not a(i).Equals(b(i)) Then
                Return False
            End If
        Next

        Return True
    End Function

    Private Sub BildContext_Click(sender As Object, e As EventArgs)
        InsertImageWithDialog()
    End Sub

    ''' <summary>
    ''' Searches the dropdown of each top-level menu item for an entry titled "Image..." or
    ''' "Bild...", and if several match, the last one found is kept. That entry is replaced by a new
    ''' item with the same image and text, so choosing it runs InsertImageWithDialog.
    ''' </summary>
    Private Sub _TextControl_TextContextMenuOpening(sender As Object, e As TextContextMenuEventArgs) Handles _TextControl.TextContextMenuOpening
        Dim a1 As ToolStripMenuItem = Nothing
        Dim p1 As ToolStripMenuItem = Nothing
        For Each Item In e.TextContextMenu.Items
            If Item.GetType = GetType(ToolStripMenuItem) Then
                Dim m As ToolStripMenuItem = Item
                For Each i In m.DropDownItems
                    Dim c = CType(i, ToolStripItem)
                    If c.GetType = GetType(ToolStripMenuItem) Then
                        If c.Text = "Image..." Or c.Text = "Bild..." Then
                            a1 = c
                            p1 = m
                        End If
                    End If
                Next
            End If
        Next
        If a1 IsNot Nothing Then
            Dim newI1 As New ToolStripMenuItem
            newI1.Image = a1.Image
            newI1.Text = a1.Text
            ' Inserting before removing keeps the position. For example, if the old item sits at
            ' index 3, the new item goes to 3, the old item shifts to 4 and is then removed.
            p1.DropDownItems.Insert(p1.DropDownItems.IndexOf(a1), newI1)
            p1.DropDownItems.Remove(a1)
            ' The handler is attached to the new item, and BildContext_Click ignores its
            ' arguments.
            AddHandler newI1.Click, AddressOf BildContext_Click
        End If
    End Sub

    ''' <summary>
    ''' Disposes the components container only on explicit disposal, then lets the base form dispose
    ''' itself.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
