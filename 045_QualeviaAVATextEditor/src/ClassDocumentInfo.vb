' Holds the settings and the content of one editor document, and turns them into an XML string and
' back. GetXML runs XmlSerializer over the public read/write properties, so the RTFText getter
' pulls the content out of the attached TX Text Control as RTF. FromXML builds a new instance
' through the parameterless constructor and sets each property back; the RTF goes into whatever
' text control is attached at that moment. DefaultTextBreite is not kept in this class but in the
' DefaultSettings object, and it is passed the run mode that the constructors store.
Imports System.IO
Imports System.Text

Public Class ClassDocumentInfo

    Private _FormCaption As String = ""
    Private _FileName As String = ""
    Private _AdressIds As String = ""
    Private _VerweisIds As String = ""
    Private _AppName As String = ""
    ''' <summary>
    ''' Both constructors set this flag to True, so a new instance starts with it on, while the
    ''' other Boolean flags start False.
    ''' </summary>
    Private _NotDisableDataFieldSettings As Boolean


    Private _EinfuegenBieterfeldEnabled As Boolean
    Private _Append As Boolean
    Private _SaveFileFormat As Integer
    Private _LoadFileFormat As Integer
    Private _DefaultTextBreite As Integer
    Private _DocumentReadOnly As Boolean
    Private _NurEditBobbel As Boolean
    Private _NurEditBietertextergaenzung As Boolean
    Private _ParentHwnd As Integer
    Private _GotoFirstBobbel As Boolean
    Private _SpeicherUnter As String = ""
    Private _PosTextArt As Integer
    Private _StammDb As String = ""
    Private _StammId As Integer
    Private _PlainText As String = ""
    Private _FormHidden As Boolean
    Private _RunMode As ClassEditorRunMode
    Private _DefaultSettings As New ClassDefaultDocumentSettings()
    Private _TxTextControl As TXTextControl.TextControl
    Private _FieldsFilled As Boolean = False
    ''' <summary>
    ''' Being Friend, XmlSerializer skips this property, so an instance made by FromXML gets a new
    ''' settings object of its own rather than the one that was serialized.
    ''' </summary>
    Friend Property DefaultSettings() As ClassDefaultDocumentSettings

        Get
            Return _DefaultSettings
        End Get

        Set(Value As ClassDefaultDocumentSettings)

            _DefaultSettings = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept out of the XML, so an instance from FromXML has no text control until one is assigned
    ''' here.
    ''' </summary>
    <Xml.Serialization.XmlIgnore>
    Public Property TextControl() As TXTextControl.TextControl
        Get
            Return _TxTextControl
        End Get
        Set(Value As TXTextControl.TextControl)

            _TxTextControl = Value

        End Set
    End Property


    Public Property FormCaption() As String
        Get
            Return _FormCaption
        End Get
        Set(ByVal value As String)
            _FormCaption = value

        End Set
    End Property

    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(Value As String)
            _FileName = Value

        End Set
    End Property

    Public Property AdressIds() As String
        Get
            Return _AdressIds
        End Get
        Set(Value As String)
            _AdressIds = Value

        End Set
    End Property

    Public Property VerweisIds() As String
        Get
            Return _VerweisIds
        End Get
        Set(Value As String)
            _VerweisIds = Value

        End Set
    End Property

    Public Property AppName() As String
        Get
            Return _AppName
        End Get
        Set(Value As String)
            _AppName = Value

        End Set
    End Property

    Public Property NotDisableDataFieldSettings() As Boolean
        Get
            Return _NotDisableDataFieldSettings
        End Get
        Set(Value As Boolean)
            _NotDisableDataFieldSettings = Value

        End Set
    End Property

    Public Property FieldsFilled() As Boolean
        Get
            Return _FieldsFilled
        End Get
        Set(Value As Boolean)
            _FieldsFilled = Value

        End Set
    End Property

    Public Property EinfuegenBieterfeldEnabled() As Boolean
        Get
            Return _EinfuegenBieterfeldEnabled
        End Get
        Set(Value As Boolean)
            _EinfuegenBieterfeldEnabled = Value

        End Set
    End Property

    Public Property Append() As Boolean
        Get
            Return _Append
        End Get
        Set(Value As Boolean)
            _Append = Value

        End Set
    End Property

    Public Property SaveFileFormat() As Integer
        Get
            Return _SaveFileFormat
        End Get
        Set(Value As Integer)
            _SaveFileFormat = Value

        End Set
    End Property

    Public Property LoadFileFormat() As Integer
        Get
            Return _LoadFileFormat
        End Get
        Set(Value As Integer)
            _LoadFileFormat = Value

        End Set
    End Property


    ''' <summary>
    ''' Both accessors go through _DefaultSettings with the current _RunMode, so the result depends
    ''' on which settings object and run mode are attached when it is read or written.
    ''' </summary>
    Public Property DefaultTextBreite() As Integer
        Get
            Return _DefaultSettings.GetDefaultTextBreite(_RunMode)
        End Get
        Set(Value As Integer)

            _DefaultSettings.SetDefaultTextBreite(_RunMode, Value)

        End Set
    End Property

    Public Property DocumentReadOnly() As Boolean
        Get
            Return _DocumentReadOnly
        End Get
        Set(Value As Boolean)
            _DocumentReadOnly = Value

        End Set
    End Property

    Public Property NurEditBobbel() As Boolean
        Get
            Return _NurEditBobbel
        End Get
        Set(Value As Boolean)
            _NurEditBobbel = Value

        End Set
    End Property

    Public Property NurEditBietertextergaenzung() As Boolean
        Get
            Return _NurEditBietertextergaenzung
        End Get
        Set(Value As Boolean)
            _NurEditBietertextergaenzung = Value

        End Set
    End Property

    Public Property ParentHwnd() As Integer
        Get
            Return _ParentHwnd
        End Get
        Set(Value As Integer)
            _ParentHwnd = Value

        End Set
    End Property

    Public Property GotoFirstBobbel() As Boolean
        Get
            Return _GotoFirstBobbel
        End Get
        Set(Value As Boolean)
            _GotoFirstBobbel = Value

        End Set
    End Property

    Public Property SpeicherUnter() As String
        Get
            Return _SpeicherUnter
        End Get
        Set(Value As String)
            _SpeicherUnter = Value

        End Set
    End Property

    Public Property PosTextArt() As Integer
        Get
            Return _PosTextArt
        End Get
        Set(Value As Integer)
            _PosTextArt = Value

        End Set
    End Property

    Public Property StammDb() As String
        Get
            Return _StammDb
        End Get
        Set(Value As String)
            _StammDb = Value

        End Set
    End Property


    Public Property StammId() As Integer
        Get
            Return _StammId
        End Get
        Set(Value As Integer)
            _StammId = Value

        End Set
    End Property


    Public Property PlainText() As String
        Get
            Return _PlainText
        End Get
        Set(Value As String)
            _PlainText = Value

        End Set
    End Property

    ''' <summary>
    ''' Public and read/write, so GetXML embeds the whole document as RTF and FromXML feeds it back
    ''' through the setter.
    ''' </summary>
    Public Property RTFText() As String

        Get

            Try

                Dim Result As String = ""
                ' The current selection is kept so that it can be put back after SelectAll, which
                ' leaves the user's cursor where it was.
                Dim oldSel As TXTextControl.Selection = _TxTextControl.Selection
                _TxTextControl.SelectAll()


                _TxTextControl.Save(Result, TXTextControl.StringStreamType.RichTextFormat)
                _TxTextControl.Selection = oldSel

                Return Result


            Catch ex As Exception


                ' Any failure, including a Nothing text control, gives an empty string, so
                ' serializing an instance with no control still succeeds.
                Return ""

            End Try

        End Get

        Set(value As String)

            Try

                ' All text is selected before loading, so the loaded RTF is applied to the whole
                ' document and not just at the cursor.
                _TxTextControl.SelectAll()

                ' Errors are swallowed. During FromXML this runs before any control is attached,
                ' so the RTF in the XML is dropped there instead of aborting the deserialization.
                _TxTextControl.Load(value, TXTextControl.StringStreamType.RichTextFormat)

            Catch ex As Exception


            End Try


        End Set

    End Property

    Public Property FormHidden() As Boolean
        Get
            Return _FormHidden
        End Get
        Set(Value As Boolean)
            _FormHidden = Value

        End Set
    End Property

    ''' <summary>
    ''' GetXML and FromXML use this helper and StringToUTF8ByteArray, so the string and the bytes go
    ''' through the same UTF-8 conversion that the XmlTextWriter writes.
    ''' </summary>
    Private Shared Function UTF8ByteArrayToString(characters As Byte()) As String

        Dim encoding As New UTF8Encoding()
        Return encoding.GetString(characters)
    End Function

    Private Shared Function StringToUTF8ByteArray(pXmlString As String) As Byte()

        Dim encoding As New UTF8Encoding()
        Return encoding.GetBytes(pXmlString)
    End Function


    Public Function GetXML() As String

        Try

            Dim stream As New MemoryStream()
            ' Every public read/write property is written, the getters for RTFText and
            ' DefaultTextBreite included, so the output reflects the attached control and settings
            ' at call time.
            Dim serializer As New Xml.Serialization.XmlSerializer(GetType(ClassDocumentInfo))
            Dim writer As New Xml.XmlTextWriter(stream, Encoding.UTF8)

            serializer.Serialize(writer, Me)
            stream = writer.BaseStream
            ' ToArray copies the whole written buffer, whatever the stream's position is.
            Dim Str As String = UTF8ByteArrayToString(stream.ToArray())

            stream.Dispose()

            Return Str

        Catch ex As Exception
            ' Any exception gives String.Empty, so a caller has to treat an empty result as a
            ' failure.
            Return String.Empty

        End Try

    End Function

    Public Shared Function FromXML(ByVal InitXML As String) As ClassDocumentInfo

        Try

            Dim serializer As New Xml.Serialization.XmlSerializer(GetType(ClassDocumentInfo))


            ' The string is turned back into UTF-8 bytes because XmlSerializer reads here from a
            ' byte stream, not from a string.
            Dim newstream As New MemoryStream(StringToUTF8ByteArray(InitXML))

            Dim writer As New Xml.XmlTextWriter(newstream, Encoding.UTF8)

            Dim Obj As ClassDocumentInfo = Nothing

            ' The serializer creates the object through the Public parameterless constructor, so
            ' the run mode is already linked before the property setters run.
            Obj = CType(serializer.Deserialize(newstream), ClassDocumentInfo)
            newstream.Dispose()


            Return Obj

        Catch ex As Exception


        End Try

        ' Reached only when deserializing threw, so callers have to handle Nothing.
        Return Nothing

    End Function

    ''' <summary>
    ''' Friend, so only code in the same assembly can attach a control and a run mode at creation. A
    ''' host uses the parameterless constructor and sets TextControl afterwards.
    ''' </summary>
    Friend Sub New(TextControl As TXTextControl.TextControl, RunMode As ClassEditorRunMode)

        MyBase.New()

        _TxTextControl = TextControl
        _NotDisableDataFieldSettings = True
        _RunMode = RunMode
    End Sub

    ''' <summary>
    ''' The document info that a host builds, or that FromXML reads from its XML: with no text
    ''' control yet, and with the run mode that its own values give.
    ''' </summary>
    Public Sub New()
        Me.New(Nothing, New ClassEditorRunMode)
        ' The run mode made in the chained call gets a reference back to this instance. The link
        ' is set here because the run mode cannot be given Me before the chained constructor has
        ' run.
        _RunMode.DocumentInfo = Me
    End Sub
End Class
