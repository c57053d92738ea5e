''' <summary>
''' Holds one search hit: a node name and its parent's name, a row object with its row index and
''' column, the search and replacement text, the match mode and the case setting. From these it
''' works out the replaced text. NewText is rebuilt from OriginalText on each read, so callers set
''' OriginalText, SearchBuffer, ErsetzBuffer, MatchTyp and CaseSensitiv before reading it.
''' </summary>
Public Class FoundInfo

    Dim _TreeNodeName As String = ""
    Public Property TreeNodeName() As String
        Get
            Return _TreeNodeName
        End Get
        Set(value As String)
            _TreeNodeName = value
        End Set
    End Property
    Dim _TreeNodeParentName As String = ""
    Public Property TreeNodeParentName() As String
        Get
            Return _TreeNodeParentName
        End Get
        Set(value As String)
            _TreeNodeParentName = value
        End Set
    End Property

    Dim _FlexRowData As Object
    Public Property FlexRowData() As Object
        Get
            Return _FlexRowData
        End Get
        Set(value As Object)
            _FlexRowData = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at -1 until a caller sets a row index.
    ''' </summary>
    Dim _FlexRowIdx As Integer = -1
    Public Property FlexRowIdx() As Integer
        Get
            Return _FlexRowIdx
        End Get
        Set(value As Integer)
            _FlexRowIdx = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at -1 until a caller sets a column.
    ''' </summary>
    Dim _FlexCol As Integer = -1
    Public Property FlexCol() As Integer
        Get
            Return _FlexCol
        End Get
        Set(value As Integer)
            _FlexCol = value
        End Set
    End Property

    Dim _SearchBuffer As String = ""
    Public Property SearchBuffer() As String
        Get
            Return _SearchBuffer
        End Get
        Set(value As String)
            _SearchBuffer = value
        End Set
    End Property

    Dim _ErsetzBuffer As String = ""
    Public Property ErsetzBuffer() As String
        Get
            Return _ErsetzBuffer
        End Get
        Set(value As String)
            _ErsetzBuffer = value
        End Set
    End Property

    ''' <summary>
    ''' By default the whole text must match, and case matters.
    ''' </summary>
    Dim _MatchTyp As EnumMatchTyp = EnumMatchTyp.Whole
    Public Property MatchTyp() As EnumMatchTyp
        Get
            Return _MatchTyp
        End Get
        Set(value As EnumMatchTyp)
            _MatchTyp = value
        End Set
    End Property

    Dim _CaseSensitiv As Boolean = True
    Public Property CaseSensitiv() As Boolean
        Get
            Return _CaseSensitiv
        End Get
        Set(value As Boolean)
            _CaseSensitiv = value
        End Set
    End Property

    Dim _OriginalText As String = ""
    Public Property OriginalText() As String
        Get
            Return _OriginalText
        End Get
        Set(value As String)
            _OriginalText = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing is cached, so a change to any input shows up on the next read.
    ''' </summary>
    Public ReadOnly Property NewText() As String
        Get
            Return getNewText(Me)
        End Get
    End Property

    Private Function getNewText(parFoundInfo As FoundInfo) As String

        Dim vorText As String = parFoundInfo.OriginalText
        Dim OriginalText As String = parFoundInfo.OriginalText
        Dim CaseSensitiv As Boolean = parFoundInfo.CaseSensitiv
        Dim SearchBuffer As String = parFoundInfo.SearchBuffer
        Dim ErsetzBuffer As String = parFoundInfo.ErsetzBuffer

        ' A replacement that is empty or only whitespace returns the original text unchanged,
        ' whatever the match mode.
        If ErsetzBuffer.Trim = "" Then
            Return vorText
        End If

        ' Only the compared copies are upper-cased, so case is ignored in matching but the
        ' returned text keeps the original casing outside the replaced parts.
        If CaseSensitiv = False Then
            SearchBuffer = SearchBuffer.ToUpper
        End If

        Select Case MatchTyp

            Case EnumMatchTyp.mtAnfang
                ' This length check stops Substring from throwing when the text is shorter than
                ' the search. For example, with the search "abc", the replacement "X" and case
                ' ignored, "Abc-12" becomes "X-12".
                If OriginalText.Length >= SearchBuffer.Length Then
                    Dim SubString As String = OriginalText.Substring(0, SearchBuffer.Length)
                    If CaseSensitiv = False Then
                        SubString = SubString.ToUpper
                    End If
                    If SubString = SearchBuffer Then
                        vorText = ErsetzBuffer & OriginalText.Substring(SearchBuffer.Length)
                    End If
                End If

            Case EnumMatchTyp.Whole
                ' The whole text is replaced only when it has the same length and the same content
                ' as the search.
                If OriginalText.Length = SearchBuffer.Length Then
                    Dim SubString As String = OriginalText
                    If CaseSensitiv = False Then
                        SubString = SubString.ToUpper
                    End If
                    If SubString = SearchBuffer Then
                        vorText = ErsetzBuffer
                    End If
                End If

            Case EnumMatchTyp.mtTeil
                ' An empty search is excluded because IndexOf with an empty string returns sp
                ' again, and sp would then never advance.
                If SearchBuffer.Length > 0 AndAlso OriginalText.Length >= SearchBuffer.Length Then
                    Dim vorTextUpper As String = OriginalText
                    If CaseSensitiv = False Then
                        vorTextUpper = vorTextUpper.ToUpper
                    End If
                    Dim sp As Int32 = 0
                    Dim fp As Int32 = -1
                    fp = vorTextUpper.IndexOf(SearchBuffer, sp)
                    If fp >= 0 Then
                        ' The result is rebuilt from scratch, out of slices of OriginalText and
                        ' copies of the replacement.
                        vorText = ""
                    End If
                    ' Each pass copies the unmatched slice before the hit, then the replacement,
                    ' and resumes just after the hit. Hits are therefore replaced left to right
                    ' without overlapping. For example, "abcABC" with the search "abc", the
                    ' replacement "X" and case ignored gives "XX".
                    Do While fp >= 0
                        vorText = vorText & OriginalText.Substring(sp, fp - sp) & ErsetzBuffer
                        sp = fp + SearchBuffer.Length
                        fp = vorTextUpper.IndexOf(SearchBuffer, sp)
                    Loop
                    ' This appends whatever follows the last hit.
                    vorText = vorText & OriginalText.Substring(sp)
                End If
        End Select

        Return vorText

    End Function

End Class
