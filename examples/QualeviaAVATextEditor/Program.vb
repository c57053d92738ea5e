' Example host of the AVA text editor (045), doing the host's part: it installs the databases that the
' editor reads (from the schemas beside it, with two addresses and one letterhead), creates ClassTextEditor,
' sets its properties, opens a file or a new document, sends INIT through bp_Post, prints the editor's
' messages (SAVED, SAVEDUNDER, SAVEDIALOG, CLOSED ...) and ends when the editor is closed. "Adresse" and
' "Adressen auswählen" start the installation's AdressManager.exe, whose choice comes back through the
' post. A new letter that is taken and ended (SAVEDIALOG_EXIT) is kept under its FileName, and the editor
' closed.
' Usage: QualeviaAVATextEditor.Example.exe                    a new letter (Texte\Vorlage_Brief.docx)
'        QualeviaAVATextEditor.Example.exe ava 1|2|3          a new AVA text (Texte\Vorlage_AVA<n>.docx)
'        QualeviaAVATextEditor.Example.exe file [format]      a file; format 1 text, 4 HTML, 5 RTF, 12 DOCX
Imports System.IO
Imports Qualevia.AVA.TextEditor
Imports Qualevia.Allgemein.DB

Module Program

    Private WithEvents Post As bp_Runtime.bp_Post
    Private TextEditor As ClassTextEditor

    Sub Main(args As String())
        Application.EnableVisualStyles()
        Installieren()
        Post = New bp_Runtime.bp_Post

        Dim editor As New ClassTextEditor With {.ReceiverName = "AVA"}
        TextEditor = editor
        If args.Length >= 1 AndAlso args(0) = "ava" Then
            editor.AppName = "AVA"
            editor.NotDisableDataFieldSettings = False
            editor.PosTextArt = If(args.Length > 1, CInt(args(1)), 1)
            editor.FileName = WinPfad("TEXTE") & "Position.rtf"
            editor.InitNewDoc()
        ElseIf args.Length >= 1 Then
            Dim format As Integer = If(args.Length > 1, CInt(args(1)), 5)
            editor.LoadFileFormat = format
            editor.SaveFileFormat = format
            editor.FileName = Path.GetFullPath(args(0))
            editor.Open()
        Else
            editor.AppName = "TEXTE"
            editor.FileName = WinPfad("TEXTE") & "Brief.rtf"
            editor.SaveFileFormat = 5
            editor.InitNewDoc()
        End If

        ' INIT: the document info again, as XML, with the caption and the addresses of the letter.
        Dim info As New ClassDocumentInfo With {.FormCaption = "Beispiel: " & Path.GetFileName(editor.FileName), .FileName = editor.FileName,
            .AppName = editor.AppName, .PosTextArt = editor.PosTextArt, .NotDisableDataFieldSettings = editor.NotDisableDataFieldSettings,
            .LoadFileFormat = editor.LoadFileFormat, .SaveFileFormat = editor.SaveFileFormat, .AdressIds = "1" & Chr(158) & "2"}
        Post.PostSend(bp_Runtime.enumPOST_SenderType.Modul, "AVA", 0, bp_Runtime.enumPOST_ReceiverType.Modul, "AllgTextNetStarter", 0,
            bp_Runtime.enumPOST_MessageType.Request, 0, False, editor.GUID, info.GetXML(), "INIT", bp_Runtime.enumCLIP_StorageArea.Status, False, True)

        Application.Run()
    End Sub

    ''' <summary>The installation's part: the databases that are not there yet, made from their schemas.</summary>
    Private Sub Installieren()
        If Datenbank(WinPfad("ADRESSEN") & "ADRESSEN.BP3DB", "ADRESSEN.sql") Then
            BPDBEngine.SetUpNonSELECT(WinPfad("ADRESSEN") & "ADRESSEN.BP3DB", "INSERT INTO ADR (Suchname,Bezeichnung,Name1,Strasse,PLZ,Ort) VALUES ('MUELLER','Firma','Müller Bau GmbH','Hauptstraße 1','80331','München')")
            BPDBEngine.SetUpNonSELECT(WinPfad("ADRESSEN") & "ADRESSEN.BP3DB", "INSERT INTO ADR (Suchname,Bezeichnung,Name1,Strasse,PLZ,Ort) VALUES ('SCHMIDT','Firma','Schmidt Elektro KG','Ringstraße 5','90402','Nürnberg')")
        End If
        Datenbank(WinPfad("SYSTEM") & "AVAPRESET.BP3DB", "AVAPRESET.sql")
        If Datenbank(WinPfad("SYSTEM") & "DATDRUCK.BP3DB", "DATDRUCK.Kopfzeilen.sql", "DATDRUCK.Print_Felder.sql") Then
            BPDBEngine.SetUpNonSELECT(WinPfad("SYSTEM") & "DATDRUCK.BP3DB", "INSERT INTO ListNamen (ListName, Beschreibung, ListId) SELECT 'Buero', 'Musterstrasse 1, 80331 Muenchen', ID FROM ListHeader WHERE ListTyp = 'Kopfzeilen'")
        End If
    End Sub

    Private Function Datenbank(database As String, ParamArray schemas() As String) As Boolean
        If File.Exists(database) Then Return False
        File.WriteAllBytes(database, New Byte() {})
        For Each schema As String In schemas
            For Each statement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, schema))
                If statement <> "" AndAlso Not statement.StartsWith("--") Then BPDBEngine.SetUpNonSELECT(database, statement)
            Next
        Next
        Return True
    End Function

    ''' <summary>The editor's messages to the host.</summary>
    Private Sub Post_PostReceive(ByRef eSenderType As bp_Runtime.enumPOST_SenderType, ByRef sSenderSubType As String, ByRef lSenderID As Integer, ByRef eReceiverType As bp_Runtime.enumPOST_ReceiverType, ByRef sReceiverSubType As String, ByRef lReceiverID As Integer, ByRef eMessageType As bp_Runtime.enumPOST_MessageType, ByRef lMessageID As Integer, ByRef bMessageToNetwork As Boolean, ByRef sDB_Source As String, ByRef sDB_IDList As String, ByRef vTag As Object, ByRef eCLIP_StorageArea As bp_Runtime.enumCLIP_StorageArea, ByRef bSendBack As Boolean) Handles Post.PostReceive
        If sReceiverSubType = "AVA" Then
            Console.WriteLine("Editor -> AVA: " & CStr(vTag))
            ' A new letter is left to the host to name; this host keeps it under its FileName and ends it.
            If CStr(vTag) = "SAVEDIALOG_EXIT" Then TextEditor.Close()
            If CStr(vTag) = "CLOSED" Then Application.ExitThread()
        End If
    End Sub
End Module
