''' <summary>
''' Holds one set of text values for a COM client: every field is a String with no validation, and
''' each property only reads or writes its backing field by assigning to the property name, the
''' Visual Basic way of returning a value. The ComClass attribute has the compiler expose the public
''' members to COM, and the parameterless New lets COM create the object before the client fills it
''' in property by property. Nothing in the class ties one property to another, so any agreement
''' between values is up to the caller.
''' </summary>
<ComClass()>
Public Class DBDStlbBauIdent

    ''' <summary>
    ''' Numeric-looking fields default to the text "0" and text fields to an empty string, never
    ''' Nothing, so reading any property before it is set still returns a usable String.
    ''' </summary>
    Private _artChrIdent As String = "0"
    'ChIdx Value
    Private _artChIdx As String = "0"
    Private _chVIdent As String = "0"
    Private _textPartItemType As String = ""
    Private _stlbTextPartItemValue As String = ""
    Private _PLANERorBIDDER As String = ""
    ''' <summary>
    ''' Start and end stay text, so callers convert them to numbers themselves, and nothing here
    ''' checks that the start is not past the end.
    ''' </summary>
    Private _StartPosTextergaenzung As String = "0"
    Private _EndPosTextergaenzung As String = "0"
    Private _TextAfterTextergaenzung As String = ""
    Private _TextBeforeTextergaenzung As String = ""

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Property Definition for COM
    ''' </summary>
    Public Property ChVIdent() As String
        Get
            ChVIdent = _chVIdent
        End Get
        Set(ByVal vData As String)
            _chVIdent = vData
        End Set
    End Property
    Public Property ArtChIdx() As String
        Get
            ArtChIdx = _artChIdx
        End Get
        Set(ByVal vData As String)
            _artChIdx = vData
        End Set
    End Property
    Public Property ArtChrIdent() As String
        Get
            ArtChrIdent = _artChrIdent
        End Get
        Set(ByVal vData As String)
            _artChrIdent = vData
        End Set
    End Property
    Public Property STLBTextPartItemValue() As String
        Get
            STLBTextPartItemValue = _stlbTextPartItemValue
        End Get
        Set(ByVal vData As String)
            _stlbTextPartItemValue = vData
        End Set
    End Property
    Public Property TextPartItemType() As String
        Get
            TextPartItemType = _textPartItemType
        End Get
        Set(ByVal vData As String)
            _textPartItemType = vData
        End Set
    End Property
    Public Property PLANERorBIDDER() As String
        Get
            PLANERorBIDDER = _PLANERorBIDDER
        End Get
        Set(ByVal vData As String)
            _PLANERorBIDDER = vData
        End Set
    End Property

    Public Property StartPosTextergaenzung() As String
        Get
            StartPosTextergaenzung = _StartPosTextergaenzung
        End Get
        Set(ByVal vData As String)
            _StartPosTextergaenzung = vData
        End Set
    End Property
    Public Property EndPosTextergaenzung() As String
        Get
            EndPosTextergaenzung = _EndPosTextergaenzung
        End Get
        Set(ByVal vData As String)
            _EndPosTextergaenzung = vData
        End Set
    End Property

    Public Property TextAfterTextergaenzung() As String
        Get
            TextAfterTextergaenzung = _TextAfterTextergaenzung
        End Get
        Set(ByVal vData As String)
            _TextAfterTextergaenzung = vData
        End Set
    End Property

    Public Property TextBeforeTextergaenzung() As String
        Get
            TextBeforeTextergaenzung = _TextBeforeTextergaenzung
        End Get
        Set(ByVal vData As String)
            _TextBeforeTextergaenzung = vData
        End Set
    End Property

End Class
