Imports System.IO
Imports Qualevia.AVA.TextEditor
Imports TXTextControl
Imports Xunit

''' <summary>Inserting symbols, images, breaks, tables, dates, fields, text modules and letterheads.</summary>
Public Class EinfuegenTests

    ''' <summary>
    ''' This helper gives each test a fresh environment and a plain-text file (format 1), with the
    ''' cursor at the start. bieterfeld switches on the command for the bidder field.
    ''' </summary>
    Private Shared Function Editor(Optional text As String = "", Optional bieterfeld As Boolean = False) As FormTextEditor
        NeueUmgebung()
        Dim e As New ClassTextEditor With {.LoadFileFormat = 1, .EinfuegenBieterfeldEnabled = bieterfeld}
        Assert.Empty(MitAntworten(Sub() e.Open(Datei("text.txt", text, StreamType.PlainText))))
        Formular().TextControl.Select(0, 0)
        Return Formular()
    End Function

    ''' <summary>
    ''' Each field becomes its ID followed by its text, e.g. "9[Datum]".
    ''' </summary>
    Private Shared Function Felder(f As FormTextEditor) As String()
        Return f.TextControl.TextFields.Cast(Of TextField).Select(Function(t) t.ID & t.Text).ToArray()
    End Function

    <Fact>
    Public Sub A_symbol_from_the_gallery_is_inserted_and_kept_in_the_ini_as_the_last_used()
        Dim f As FormTextEditor = Editor()
        ' Choosing a gallery item inserts it, and the symbol button then inserts the last one used
        ' again, hence two W characters.
        Klick(f, f.RibbonGalleryItem6)
        Klick(f, f.RibbonSymbol)
        Assert.Equal("WW", f.TextControl.Text.TrimEnd())
        ' The entry holds the font name and the character code, and 87 is the code of W.
        Assert.Equal("Symbol;87", Calletra_Eintrag("HighEdit", "Sonderzeichen0", ""))
        Assert.Equal("Symbol", Calletra_Eintrag("HighEdit", "SonderZeichenSchrift", ""))
    End Sub

    <Fact>
    Public Sub An_image_is_inserted()
        Dim f As FormTextEditor = Editor("Bild:")
        Dim png As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".png")
        Using bmp As New Bitmap(40, 30)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.Magenta)
            End Using
            bmp.Save(png, Imaging.ImageFormat.Png)
        End Using
        ' The file that the dialog of "Bild" hands on.
        Assert.Empty(MitAntworten(Sub() f.InsertImage(png)))
        Assert.Equal(1, f.TextControl.Images.Count)
        ' Inserting an image marks the document as changed.
        Assert.True(f.Document.DocumentDirty)
        ' The picture is seen in the text area, at the place of its character.
        Assert.Equal(Color.Magenta.ToArgb(), AmBildschirm(f.TextControl, 0, New Point(20, 15)).ToArgb())
    End Sub

    <Fact>
    Public Sub An_image_file_that_cannot_be_loaded_reports_its_load_error()
        Dim f As FormTextEditor = Editor("Bild:")
        Dim png As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".png")
        File.WriteAllText(png, "kein Bild")
        ' The expected text is whatever Bitmap.FromFile raises for the same file, so the editor
        ' must pass that load error on unchanged.
        Dim loadError As String = Record.Exception(Function() Bitmap.FromFile(png)).Message
        Assert.Equal(loadError, Record.Exception(Function() f.InsertImage(png)).Message)
        ' A failed load leaves no image behind.
        Assert.Equal(0, f.TextControl.Images.Count)
    End Sub

    <Fact>
    Public Sub Page_break_and_table()
        Dim f As FormTextEditor = Editor("Seite")
        ' Position 5 is the end of "Seite".
        f.TextControl.Select(5, 0)
        Klick(f, f.RibbonInsertPageBreak)
        ' In Text the page break shows as the form-feed character 12.
        Assert.Contains(ChrW(12).ToString(), f.TextControl.Text)
        Assert.Empty(MitAntworten(Sub() Klick(f, f.RibbonTable),
            Sub(dialog)
                ' The row and column counts are set on the dialog's own controls, and OK closes
                ' it.
                Dim table = CType(dialog, FormInsertTable)
                table._numUpDownRows.Value = 3
                table._numUpDownColumns.Value = 2
                table.DialogResult = DialogResult.OK
            End Sub))
        Assert.Equal(1, f.TextControl.Tables.Count)
        Dim inserted As Table = f.TextControl.Tables.Cast(Of Table).Single()
        Assert.Equal({3, 2}, {inserted.Rows.Count, inserted.Columns.Count})
    End Sub

    <Fact>
    Public Sub Date_date_field_and_input_fields()
        Dim f As FormTextEditor = Editor(bieterfeld:=True)
        Klick(f, f.RibbonDatum)
        ' Datum types the current date as plain text in the form dd.MM.yyyy.
        Assert.Equal(Now.ToString("dd.MM.yyyy"), f.TextControl.Text.TrimEnd())
        Klick(f, f.RibbonInsertDatum)
        Klick(f, f.RibbonInsertFeld)
        Klick(f, f.RibbonInsertBieterFeld)
        ' The fields are listed in insertion order: the date field with ID 9, then the fields with
        ' IDs 2000 and 4000.
        Assert.Equal({"9[Datum]", "2000[]", "4000'.............................'"}, Felder(f))
        ' A full stop typed at the date field leaves the field in place.
        f.TextControl.Select(f.TextControl.TextFields.Cast(Of TextField).First(Function(t) t.ID = 9).Start, 0)
        ' OnKeyPress is protected, so reflection is used to deliver the full stop as if it were
        ' typed.
        Dim onKeyPress = GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        onKeyPress.Invoke(f.TextControl, New Object() {New KeyPressEventArgs("."c)})
        Assert.Equal({"9[Datum]", "2000[]", "4000'.............................'"}, Felder(f))
    End Sub

    <Fact>
    Public Sub A_data_field_is_taken_from_the_catalogue_window()
        Dim f As FormTextEditor = Editor()
        Klick(f, f.RibbonInsertDatenFeld)
        Dim window As FormDatenFelder = Application.OpenForms.OfType(Of FormDatenFelder).Single()
        ' The catalogue's top level holds just these two groups; Ort lies under Adresse.
        Assert.Equal({"Adresse", "System"}, window.TreeViewFelder.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        window.TreeViewFelder.SelectedNode = window.TreeViewFelder.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Ort")
        window.ButtonEinfuegen.PerformClick()
        Assert.Equal({"7[Ort]"}, Felder(f))
        ' The catalogue window stays open after inserting a field.
        Assert.True(window.Visible)
    End Sub

    ''' <summary>A text module in AVAPRESET.BP3DB, stored as the module dialog stores it: RTF.</summary>
    Private Shared Sub Textbaustein(kurztext As String, text As String, kurzkennung As String, tastenkennung As String)
        ' The text is turned into RTF bytes through a TextControl before it is stored as Langtext.
        Dim rtf As Byte() = Nothing
        Using control As New TextControl
            control.Load(text, StringStreamType.PlainText)
            control.Save(rtf, BinaryStreamType.RichTextFormat)
        End Using
        Dim modul As New cBaseTextbausteine With {.Kurztext = kurztext, .Langtext = rtf, .Kurzkennung = kurzkennung, .Tastenkennung = tastenkennung, .Modulart = 2}
        modul.Speichern()
    End Sub

    Private Shared Sub Taste(f As FormTextEditor, key As Keys)
        ' OnKeyDown is protected, so reflection delivers the key as if the user pressed it.
        Dim onKeyDown = GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        onKeyDown.Invoke(f.TextControl, New Object() {New KeyEventArgs(key)})
    End Sub

    <Fact>
    Public Sub Text_modules_by_short_word_by_Shift_F_key_and_from_the_dialog()
        Dim f As FormTextEditor = Editor("Gruss mfg")
        Textbaustein("Gruß", "Mit freundlichen Grüßen", "mfg", "")
        Textbaustein("Ort", "München, den", "", "SHIFT+F2")
        ' "Gruss mfg" has nine characters, so position 9 puts the cursor right after the short
        ' word mfg.
        f.TextControl.Select(9, 0)
        Taste(f, Keys.F12)
        ' F12 replaces the word before the cursor with the module whose Kurzkennung matches it.
        Assert.Equal("Gruss Mit freundlichen Grüßen", f.TextControl.Text.TrimEnd())
        f.TextControl.Select(0, 0)
        ' Shift+F2 inserts the module whose Tastenkennung is SHIFT+F2, here at the start.
        Taste(f, Keys.F2 Or Keys.Shift)
        Assert.StartsWith("München, den", f.TextControl.Text)
        f.TextControl.Select(f.TextControl.Text.TrimEnd().Length, 0)
        Assert.Empty(MitAntworten(Sub() Klick(f, f.RibbonTextBausteine),
            Sub(dialog)
                Dim list As FormTextBausteine = CType(dialog, FormTextBausteine)
                ' FindRow looks up Ort in the KURZTEXT column, starting from row 1.
                list.FlexAuswahl.Row = list.FlexAuswahl.FindRow("Ort", 1, list.FlexAuswahl.Cols("KURZTEXT").Index, False, True, False)
                list.btnOk.PerformClick()
            End Sub))
        ' The module is inserted straight after the existing text, with no space added.
        Assert.EndsWith("Grüßen" & "München, den", f.TextControl.Text.TrimEnd())
        ' A separator right after the short word stays.
        f.TextControl.Select(f.TextControl.Text.TrimEnd().Length, 0)
        f.TextControl.Selection.Text = " mfg."
        ' The cursor goes just before the full stop, so mfg lies directly before it.
        f.TextControl.Select(f.TextControl.Text.TrimEnd().Length - 1, 0)
        Taste(f, Keys.F12)
        Assert.EndsWith("den Mit freundlichen Grüßen.", f.TextControl.Text.TrimEnd())
    End Sub

    <Fact>
    Public Sub A_letterhead_is_rendered_into_the_header_and_kept_as_the_default()
        Dim f As FormTextEditor = Editor("Brief")
        ' The new letterhead must belong to the list header of type Kopfzeilen in DATDRUCK.
        Dim listId As Integer = CInt(Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(WinPfad("SYSTEM") & "DATDRUCK.BP3DB", "SELECT ID FROM ListHeader WHERE ListTyp = 'Kopfzeilen'")(0)("ID"))
        Dim kopf As New cBaseListNamen With {.ListName = "Buero Sued", .Beschreibung = "Musterstraße 1, 80331 München", .ListId = listId}
        kopf.Speichern()
        Assert.Empty(MitAntworten(Sub() Klick(f, f.RibbonFormularKopf),
            Sub(dialog)
                Dim list As FormKopfFussWahl = CType(dialog, FormKopfFussWahl)
                list.FlexAuswahl.Row = 1
                list.btnOk.PerformClick()
            End Sub))
        Assert.NotNull(f.ActiveHeader)
        ' The letterhead arrives in the document as one image.
        Assert.Equal(1, f.TextControl.Images.Count)
        ' The ini keeps the chosen letterhead's name as the default.
        Assert.Equal("Buero Sued", Calletra_Eintrag("Allg-Opts", "DruckKopf", ""))
    End Sub
End Class
