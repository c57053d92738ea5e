' Wraps one editor window and one document object behind a single facade. Most properties hold
' nothing themselves and read or write the document's DocumentInfo, so values set before Open or
' InitNewDoc are already in place when the document loads or initializes. Open and InitNewDoc
' first call CreateFormDocumentConnection, which replaces a disposed window with a new one and
' links window and document, and then show the window and hand control to the document. Save, Hide
' and Close act on whatever window and document are current. The constructor registers a named
' theme and reports a failure only in the design environment.
Imports C1.Themes
Imports Qualevia.Allgemein
Imports Qualevia.Allgemein.Base
Imports C1.Win

Public Class ClassTextEditor

    ''' <summary>
    ''' Created up front, but a closed window can end up disposed, so CreateFormDocumentConnection
    ''' checks it before every Open or InitNewDoc.
    ''' </summary>
    Private _FormTextEditor As FormTextEditor = New FormTextEditor
    ''' <summary>
    ''' One document lives as long as this object, created with three Nothing arguments; because the
    ''' settings sit in its DocumentInfo, they survive when the window is replaced.
    ''' </summary>
    Private _Document As ClassDocument = New ClassDocument(Nothing, Nothing, Nothing)

    ''' <summary>
    ''' This and the following pass-through properties forward to DocumentInfo without caching, so a
    ''' read returns whatever the document currently holds, including changes the document made
    ''' itself.
    ''' </summary>
    Public Property FieldsFilled() As Boolean
        Get
            FieldsFilled = _Document.DocumentInfo.FieldsFilled
        End Get
        Set(ByVal Value As Boolean)
            _Document.DocumentInfo.FieldsFilled = Value
        End Set
    End Property
    Public Property FormCaption() As String
        Get
            FormCaption = _Document.DocumentInfo.FormCaption
        End Get
        Set(ByVal Value As String)
            _Document.DocumentInfo.FormCaption = Value
        End Set
    End Property
    Public Property FileName() As String
        Get
            FileName = _Document.DocumentInfo.FileName
        End Get
        Set(ByVal Value As String)
            _Document.DocumentInfo.FileName = Value
        End Set
    End Property
    Public Property AdressIds() As String
        Get
            AdressIds = _Document.DocumentInfo.AdressIds
        End Get
        Set(ByVal Value As String)
            _Document.DocumentInfo.AdressIds = Value
        End Set
    End Property
    Public Property VerweisIds() As String
        Get
            VerweisIds = _Document.DocumentInfo.VerweisIds
        End Get
        Set(ByVal Value As String)
            _Document.DocumentInfo.VerweisIds = Value
        End Set
    End Property
    Public Property AppName() As String
        Get
            AppName = _Document.DocumentInfo.AppName
        End Get
        Set(ByVal Value As String)
            _Document.DocumentInfo.AppName = Value
        End Set
    End Property
    Public Property NotDisableDataFieldSettings() As Boolean
        Get
            NotDisableDataFieldSettings = _Document.DocumentInfo.NotDisableDataFieldSettings
        End Get
        Set(ByVal Value As Boolean)
            _Document.DocumentInfo.NotDisableDataFieldSettings = Value
        End Set
    End Property
    Public Property EinfuegenBieterfeldEnabled() As Boolean
        Get
            EinfuegenBieterfeldEnabled = _Document.DocumentInfo.EinfuegenBieterfeldEnabled
        End Get
        Set(ByVal Value As Boolean)
            _Document.DocumentInfo.EinfuegenBieterfeldEnabled = Value
        End Set
    End Property
    Public Property Append() As Boolean
        Get
            Append = _Document.DocumentInfo.Append
        End Get
        Set(ByVal Value As Boolean)
            _Document.DocumentInfo.Append = Value
        End Set
    End Property
    Public Property SaveFileFormat() As Integer
        Get
            SaveFileFormat = _Document.DocumentInfo.SaveFileFormat
        End Get
        Set(ByVal Value As Integer)
            _Document.DocumentInfo.SaveFileFormat = Value
        End Set
    End Property
    Public Property LoadFileFormat() As Integer
        Get
            LoadFileFormat = _Document.DocumentInfo.LoadFileFormat
        End Get
        Set(ByVal Value As Integer)
            _Document.DocumentInfo.LoadFileFormat = Value
        End Set
    End Property
    Public Property DefaultTextBreite() As Integer
        Get
            DefaultTextBreite = _Document.DocumentInfo.DefaultTextBreite
        End Get
        Set(ByVal Value As Integer)
            _Document.DocumentInfo.DefaultTextBreite = Value
        End Set
    End Property
    Public Property DocumentReadOnly() As Boolean
        Get
            DocumentReadOnly = _Document.DocumentInfo.DocumentReadOnly
        End Get
        Set(ByVal Value As Boolean)
            _Document.DocumentInfo.DocumentReadOnly = Value
        End Set
    End Property
    Public Property NurEditBobbel() As Boolean
        Get
            NurEditBobbel = _Document.DocumentInfo.NurEditBobbel
        End Get
        Set(ByVal Value As Boolean)
            _Document.DocumentInfo.NurEditBobbel = Value
        End Set
    End Property
    Public Property NurEditBietertextergaenzung() As Boolean
        Get
            NurEditBietertextergaenzung = _Document.DocumentInfo.NurEditBietertextergaenzung
        End Get
        Set(ByVal Value As Boolean)
            _Document.DocumentInfo.NurEditBietertextergaenzung = Value
        End Set
    End Property
    ''' <summary>
    ''' Changed is read-only and comes from DocumentChanged, while Dirty maps to the separate
    ''' DocumentDirty flag and can be reset by the caller; clearing Dirty does not touch Changed.
    ''' </summary>
    Public ReadOnly Property Changed() As Boolean
        Get
            Return _Document.DocumentChanged
        End Get
    End Property
    Public Property Dirty() As Boolean
        Get
            Dirty = _Document.DocumentDirty
        End Get
        Set(ByVal Value As Boolean)
            _Document.DocumentDirty = Value
        End Set
    End Property
    Public Property ParentHwnd() As Integer
        Get
            ParentHwnd = _Document.DocumentInfo.ParentHwnd
        End Get
        Set(ByVal Value As Integer)
            _Document.DocumentInfo.ParentHwnd = Value
        End Set
    End Property
    ''' <summary>
    ''' Read by Open after the file is loaded: when True, the document's text fields are asked to
    ''' position at the next field.
    ''' </summary>
    Public Property GotoFirstBobbel() As Boolean
        Get
            Return _Document.DocumentInfo.GotoFirstBobbel
        End Get
        Set(ByVal Value As Boolean)
            _Document.DocumentInfo.GotoFirstBobbel = Value
        End Set
    End Property
    Public Property SpeicherUnter() As String
        Get
            Return _Document.DocumentInfo.SpeicherUnter
        End Get
        Set(ByVal Value As String)
            _Document.DocumentInfo.SpeicherUnter = Value
        End Set
    End Property
    Public Property PosTextArt() As Integer
        Get
            Return _Document.DocumentInfo.PosTextArt
        End Get
        Set(ByVal Value As Integer)
            _Document.DocumentInfo.PosTextArt = Value
        End Set
    End Property
    Public Property StammDb() As String
        Get
            Return _Document.DocumentInfo.StammDb
        End Get
        Set(ByVal Value As String)
            _Document.DocumentInfo.StammDb = Value
        End Set
    End Property
    Public Property StammId() As Integer
        Get
            Return _Document.DocumentInfo.StammId
        End Get
        Set(ByVal Value As Integer)
            _Document.DocumentInfo.StammId = Value
        End Set
    End Property
    Public Property PlainText() As String
        Get
            Return _Document.DocumentInfo.PlainText
        End Get
        Set(ByVal Value As String)
            _Document.DocumentInfo.PlainText = Value
        End Set
    End Property
    Public Property RTFText() As String
        Get
            Return _Document.DocumentInfo.RTFText
        End Get
        Set(ByVal Value As String)
            _Document.DocumentInfo.RTFText = Value
        End Set
    End Property
    Public Property FormHidden() As Boolean
        Get
            Return _Document.DocumentInfo.FormHidden
        End Get
        Set(ByVal Value As Boolean)
            _Document.DocumentInfo.FormHidden = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept on this class rather than in DocumentInfo, so it reaches the window only when
    ''' CreateFormDocumentConnection runs; setting it after Open leaves the open window unchanged
    ''' until the next Open or InitNewDoc.
    ''' </summary>
    Private _ReceiverName As String
    Public Property ReceiverName() As String
        Get
            Return _ReceiverName
        End Get
        Set(ByVal Value As String)
            _ReceiverName = Value
        End Set
    End Property

    ''' <summary>
    ''' Comes from the single document instance, so it stays the same across repeated Open calls on
    ''' this object.
    ''' </summary>
    Public ReadOnly Property GUID() As String
        Get
            Return _Document.GUID
        End Get
    End Property

    ''' <summary>
    ''' Links the same document to the window in both directions: the form receives Document and
    ''' ReceiverName, and the document receives the form as parent. A disposed form cannot be shown
    ''' again, which is why it is replaced by a new instance instead of reused.
    ''' </summary>
    Private Sub CreateFormDocumentConnection()
        If Not _FormTextEditor Is Nothing Then
            If _FormTextEditor.IsDisposed Then
                'nicht vernichten sondern neue instanz erzeugen
                _FormTextEditor = New FormTextEditor
            End If
        Else
            _FormTextEditor = New FormTextEditor
        End If

        _FormTextEditor.Document = _Document
        _FormTextEditor.ReceiverName = _ReceiverName

        ' Runs after the form check, so the document is always given the instance that will
        ' actually be shown.
        _Document.SetParentForm(_FormTextEditor)
    End Sub

    '[interface procedures]
    Public Sub Open(Optional ByVal FileName As String = "", Optional ByVal bNewFile As Boolean = False)
        CreateFormDocumentConnection()
        ' Clears the text control before showing and loading, so a window kept from an earlier
        ' Open does not carry old content into the new file.
        _FormTextEditor.TextControl.ResetContents()
        _FormTextEditor.Show()
        ' FileName and bNewFile are passed through unchanged; the load happens after Show, so the
        ' window already exists while the document opens.
        _Document.Open(FileName, bNewFile)
        ' Uses the GotoFirstBobbel setting at the time of this call, after the load has finished.
        If GotoFirstBobbel Then _Document.TextFelder.PositionNextTextFeld()
    End Sub
    Public Sub InitNewDoc()
        CreateFormDocumentConnection()
        _FormTextEditor.Show()
        ' InitNewDoc applies DocumentInfo with False before initializing the new document; Open
        ' does not make this call.
        _Document.ApplyDocumentInfo(False)
        _Document.InitNewDoc()
    End Sub
    Public Sub Save()
        ' Acts only on the document and does not check the window, so it relies on the document's
        ' own state after Open or InitNewDoc.
        _Document.Save(False)
    End Sub
    Public Sub Find()

    End Sub
    ''' <summary>
    ''' Closes the window instead of hiding it; a modeless form normally disposes on Close, after
    ''' which Hidden returns True and the next Open creates a fresh window.
    ''' </summary>
    Public Sub Hide()
        _FormTextEditor.Close()
    End Sub
    ''' <summary>
    ''' A disposed window is skipped; otherwise the form's own CloseForm is used rather than a plain
    ''' Close.
    ''' </summary>
    Public Sub Close()
        If Not _FormTextEditor.IsDisposed Then
            _FormTextEditor.CloseForm()
        End If
    End Sub
    ''' <summary>
    ''' True both when no window exists and when it is not visible, which also covers a disposed
    ''' form.
    ''' </summary>
    Public ReadOnly Property Hidden() As Boolean
        Get
            If _FormTextEditor Is Nothing Then Return True
            Return Not _FormTextEditor.Visible
        End Get
    End Property

    ''' <summary>
    ''' RegisterTheme returns whether the theme named QualeviaTXTEditor could be registered; the
    ''' result only decides whether the message below is shown.
    ''' </summary>
    Public Sub New()
        Dim boolSuccess As Boolean
        boolSuccess = RegisterTheme("QualeviaTXTEditor")

        If boolSuccess = False Then
            ' The hint about the missing or misnamed theme file is shown only when IsDesignNET
            ' returns True; otherwise a failed registration passes without notice.
            If modDebug.IsDesignNET() Then
                MsgBox("Beim Laden des passenden Themes zum TextEditor ist ein Feher aufgetreten." + _
                    vbCrLf + "Möglicherweise fehlt die datei ""QualeviaTXTEditor.c1theme"" im PROGRAMM-Pfad" + _
                    " Unterverzeichnis ""Styles""." + _
                    vbCrLf + "Oder der Name des Themes in der XML-Datei ""QualeviaTXTEditor.c1theme""" + _
                    " differiert von ""QualeviaTXTEditor"".", MsgBoxStyle.Information, ModAllgTranNet.Trt("bpTextEditor.4.5.2"))
            End If
        End If
    End Sub
End Class
