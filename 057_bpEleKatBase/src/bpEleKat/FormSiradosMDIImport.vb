' Imports MDI files into an element catalog and saves the result to the database. The user picks
' either a folder of MDI files or individual files, a display name and a price option. Picking
' files or a folder sets _ImportDir and fills the name list. On OK the inputs are validated
' through CheckValues and the target heading is chosen or created. The files are then imported
' into a temporary root, merged under that heading, and the caches are rebuilt before saving. The
' catalog can be handed in through ElementKatalog, and CopySkizzen and SkizzenPfad expose the
' sketch settings.
Imports System.IO
Imports System.Text.RegularExpressions
Imports BPCoreLib
Namespace bpEleKat
Public Class FormSiradosMDIImport

    ''' <summary>
    ''' True when TextBoxPath holds one selected folder. False, which is also the initial value,
    ''' when it holds a CrLf-separated list of chosen files. It decides how OK validates and
    ''' imports.
    ''' </summary>
    Dim _ImportDir As Boolean
    Dim _ElementKatalog As ClassElementKatalog
    Public ReadOnly Property CopySkizzen As Boolean
        Get
            Return CheckBoxSkizzen.Checked
        End Get
    End Property

    Public ReadOnly Property SkizzenPfad As String
        Get
            Return TextBoxSkizzenPfad.Text
        End Get
    End Property
    ''' <summary>
    ''' Hidden from designer serialization. In overwrite mode OK replaces it with a new instance, so
    ''' it should be read again after the dialog closes.
    ''' </summary>
    <ComponentModel.DesignerSerializationVisibilityAttribute(
              System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property ElementKatalog As ClassElementKatalog
        Get
            Return _ElementKatalog
        End Get
        Set(value As ClassElementKatalog)
            _ElementKatalog = value
        End Set
    End Property

    Private Sub FillComboName(pathname As String)
        Dim kurztext As String
        kurztext = ComboBoxName.Text
        ComboBoxName.Items.Clear()
        ' The suggested name comes from the folder above Elemente\MDI. For
        ' C:\Daten\V12\Elemente\MDI\a.MDI the group captures V12 and gives "Sirados V12". A name
        ' the user already typed is kept; only an empty box is filled.
        If Regex.IsMatch(pathname, "\\[\w-\s]+\\Elemente\\MDI") Then
            Dim myMatch As Match
            myMatch = Regex.Match(pathname, "\\([\w-\s]+)\\Elemente\\MDI")
            ComboBoxName.Items.Add("Sirados " & myMatch.Groups(1).Value)
            If kurztext = "" Then ComboBoxName.Text = "Sirados " & myMatch.Groups(1).Value
        End If
        ' Existing top-level headings are offered too, so an import can target one of them by
        ' choosing its name.
        If _ElementKatalog IsNot Nothing Then
            If _ElementKatalog.StartElement IsNot Nothing Then
                For Each element As ClassContainer In _ElementKatalog.StartElement.children
                    ComboBoxName.Items.Add(element.Kurztext)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows a message and returns False when nothing importable is chosen or no name is given.
    ''' Folder mode needs at least one *.MDI file in the folder; file mode only needs a non-empty
    ''' path list. Any exception, such as GetFiles failing on a missing folder, is reported with the
    ''' same no-files message.
    ''' </summary>
    Private Function CheckValues() As Boolean
        Try
            If _ImportDir Then
                Dim d As DirectoryInfo
                d = New DirectoryInfo(TextBoxPath.Text)
                If d.GetFiles("*.MDI").Count < 1 Then
                    MsgBox("Keine MDI-Files zum Importiern im gewählten Verzeichnis!",
                           MsgBoxStyle.Critical)
                    Return False
                End If
            Else
                If TextBoxPath.Text = "" Then
                    MsgBox("Keine MDI-Files zum Importiern im gewählten Verzeichnis!",
                           MsgBoxStyle.Critical)
                    Return False
                End If

            End If
            If ComboBoxName.Text = "" Then
                MsgBox("Bitte geben Sie einen Anzeigename für den Katalog ein oder wählen Sie einen Namen aus!",
                       MsgBoxStyle.Critical)
                Return False
            End If
        Catch
            MsgBox("Keine MDI-Files zum Importiern im gewählten Verzeichnis!",
                   MsgBoxStyle.Critical)
            Return False
        End Try
        Return True
    End Function
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        Dim nettopreisselected As Integer
        If CheckValues() Then
            Me.Cursor = Cursors.WaitCursor
            Dim ueberNode As ClassContainer = Nothing
            If RadioButtonUeberschreiben2.Checked Then ' alten Katalog löschen auwählt

                ' Overwrite mode builds a fresh catalog in memory that holds the named heading and
                ' an "Eigene" heading numbered 0.
                _ElementKatalog = New ClassElementKatalog(True)
                _ElementKatalog.StartElement.IsNew = True
                ueberNode = _ElementKatalog.AddNewUeberschriftToKatalog(_ElementKatalog.StartElement.Item, Nothing)
                ueberNode.Kurztext = ComboBoxName.Text
                ueberNode.Typ = ClassElementTyp.Katalog
                ' Überschrift Eigene anfügen
                Dim eigene As ClassContainer = _ElementKatalog.AddNewUeberschriftToKatalog(_ElementKatalog.StartElement.Item, Nothing)
                eigene.Kurztext = "Eigene"
                eigene.Nummer = "0"
                eigene.Typ = ClassElementTyp.Katalog

                ' The stored elements are deleted only after the import has run, right before the
                ' rebuilt catalog is written back at SaveElementeToDB.


            Else
                ' Merge mode loads the stored catalog when none was passed in. A top-level heading
                ' whose Kurztext equals the chosen name is reused, and a new heading is added only
                ' if none matches.
                If _ElementKatalog Is Nothing Then

                    _ElementKatalog = New ClassElementKatalog()
                    _ElementKatalog.LoadElementeFromDB(Nothing, 0, 100)

                End If
                Dim eigene As ClassContainer = Nothing
                For Each dbElement As ClassContainer In _ElementKatalog.StartElement.children
                    If dbElement.Kurztext = ComboBoxName.Text Then
                        ueberNode = dbElement
                    End If
                    ' After the loop, eigene refers to the last child whose Kurztext is not
                    ' "Eigene". It is passed as the second argument when the new heading is added.
                    If dbElement.Kurztext <> "Eigene" Then
                        eigene = dbElement
                    End If
                Next
                If ueberNode Is Nothing Then
                    ueberNode = _ElementKatalog.AddNewUeberschriftToKatalog(_ElementKatalog.StartElement.Item, eigene)
                    ueberNode.Kurztext = ComboBoxName.Text
                End If


            End If
            ' If no price option is checked, the value stays 0, the Integer default.
            If RadioButtonPreis1.Checked Then
                nettopreisselected = 1
            ElseIf RadioButtonPreis2.Checked Then
                nettopreisselected = 2
            ElseIf RadioButtonPreis3.Checked Then
                nettopreisselected = 3
            End If
            ' Files are imported into this separate root first and merged under ueberNode
            ' afterwards, so import and merge are separate steps.
            Dim root As New ClassInnerUeberschrift
            If _ImportDir Then
                _ElementKatalog.ImportFromMDIFiles(TextBoxPath.Text, root, nettopreisselected, TextBoxStamm.Text)

            Else
                Dim array() As String
                ' The path box holds one path per line with a trailing CrLf, so Split yields a
                ' final empty entry, which the loop skips.
                array = Split(TextBoxPath.Text, vbCrLf)
                ' One number-keyed cache is built before the loop and shared by every file import.
                Dim elementCache As Collection = _ElementKatalog.CreateElementCacheByNumber
                For Each filename As String In array
                    If filename = "" Then
                    Else
                        _ElementKatalog.ImportFromMDIFile(elementCache, filename, root, nettopreisselected, TextBoxStamm.Text)
                    End If
                Next

            End If
            ' ueberNode is set by both branches above, so it is not Nothing here.
            _ElementKatalog.MergeElements(ueberNode.Item, root)
            _ElementKatalog.FixEmptyElements(ueberNode.Item)
            Dim mdiImport As New ClassSiradosMDIImport
            mdiImport.GetStammtexteForAllElements(_ElementKatalog.CreateElementCacheByNumber, TextBoxStamm.Text)
            ' The caches are rebuilt after merging and the Stammtexte lookup so that they reflect
            ' the final tree before saving.
            _ElementKatalog.CreateElementCache(_ElementKatalog.StartElement)
            _ElementKatalog.CreateContainerCache()
            If RadioButtonUeberschreiben2.Checked Then
                _ElementKatalog.DeleteAllElementeFromDb()
            End If
            _ElementKatalog.SaveElementeToDB()

            Me.DialogResult = DialogResult.OK
            Me.Close()

        End If
        ' Reached on both outcomes; a failed check leaves the dialog open with a normal cursor.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ButtonDatei_Click(sender As Object, e As EventArgs) Handles ButtonDatei.Click

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim pathname As String
            pathname = Nothing
            TextBoxPath.Text = ""
            For Each pathname In OpenFileDialog1.FileNames
                TextBoxPath.Text &= pathname & vbCrLf
            Next
            ' Passing the joined list lets the regex suggest a name from the first path that lies
            ' under ...\Elemente\MDI.
            FillComboName(TextBoxPath.Text)
            _ImportDir = False
        End If

    End Sub

    Private Sub ButtonVerzeichnis_Click(sender As Object, e As EventArgs) Handles ButtonVerzeichnis.Click
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim rtfpath As String
            TextBoxPath.Text = FolderBrowserDialog1.SelectedPath
            ' Any path containing \MDI, which includes \MDIRTF, triggers a search for a "skizzen"
            ' folder beside the chosen one. The sketch path is set only when exactly one such
            ' sibling exists.
            If TextBoxPath.Text.ToUpper.Contains("\MDIRTF") Or TextBoxPath.Text.ToUpper.Contains("\MDI") Then
                rtfpath = TextBoxPath.Text

                Dim di As New System.IO.DirectoryInfo(TextBoxPath.Text)

                Dim skizzendirs() As DirectoryInfo = di.Parent.GetDirectories("skizzen")
                If skizzendirs.Count = 1 Then
                    TextBoxSkizzenPfad.Text = skizzendirs(0).FullName
                End If
            End If
            _ImportDir = True
            FillComboName(TextBoxPath.Text)
        End If
    End Sub

    Private Sub FormSiradosMDIImport_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' With an empty path the regex cannot match, so only the catalog's existing headings are
        ' listed.
        FillComboName("")

    End Sub

    ''' <summary>
    ''' Lets the user override the sketch folder that may have been suggested from the MDI folder.
    ''' </summary>
    Private Sub ButtonSkizzenPfad_Click(sender As Object, e As EventArgs) Handles ButtonSkizzenPfad.Click
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TextBoxSkizzenPfad.Text = FolderBrowserDialog1.SelectedPath

        End If
    End Sub
End Class
End Namespace
