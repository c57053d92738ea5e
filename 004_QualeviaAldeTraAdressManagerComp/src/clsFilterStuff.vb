''' <summary>
''' Builds SQL fragments for filtering address records. Each filter class derives from cFilterBase
''' and supplies a display name, a FROM expression and a WHERE condition. All but one filter name
''' the ADR table as their FROM expression; AuftragnehmerNewSQL returns caller-supplied SQL as its
''' WHERE condition with an empty FROM. cColorFilter computes its condition once in its constructor,
''' while the other filters rebuild theirs each time SqlWhereExpression is read. cDbFilterEntry is a
''' separate holder for an entry's ID, parent ID, key, text and tag, compared field by field and
''' copied through Clone.
''' </summary>
Friend Class ASadrFilter
    Inherits cFilterBase

    Private _Name As String

    Public Overrides ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property

    Public Overrides ReadOnly Property SqlFromExpression() As String
        Get
            Return "ADR "
        End Get
    End Property

    Public Overrides ReadOnly Property SqlWhereExpression() As String
        Get
            Return CreateSqlWhereExpression()
        End Get
    End Property

    ''' <summary>
    ''' Single quotes in Name are doubled so a value like O'Brien yields ASGewerk='O''Brien'; a
    ''' Nothing or empty Name concatenates as empty text, giving ASGewerk=''.
    ''' </summary>
    Private Function CreateSqlWhereExpression() As String
        If String.IsNullOrEmpty(Me.Name) Then
            Return "ASGewerk='" + Name + "'"
        End If
        Return "ASGewerk='" + Name.Replace("'", "''") + "'"
    End Function

    Public Sub New(ByVal parName As String)
        _Name = parName
    End Sub

End Class

Friend Class AuftragnehmerFilter
    Inherits cFilterBase

    Private _Name As String

    Public Overrides ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property

    Public Overrides ReadOnly Property SqlFromExpression() As String
        Get
            Return "ADR "
        End Get
    End Property

    Public Overrides ReadOnly Property SqlWhereExpression() As String
        Get
            Return CreateSqlWhereExpression()
        End Get
    End Property

    ''' <summary>
    ''' Name is inserted unchanged inside the parentheses, so it must already be a comma-separated
    ''' list of IDs; for example "3,7" yields ID IN (3,7).
    ''' </summary>
    Private Function CreateSqlWhereExpression() As String
        If String.IsNullOrEmpty(Me.Name) Then
            Return "ID IN (" + Name + ")"
        End If
        Return "ID IN (" + Name + ")"
    End Function

    Public Sub New(ByVal parName As String)
        _Name = parName
    End Sub

End Class

Friend Class AuftragnehmerNewSQL
    Inherits cFilterBase

    ''' <summary>
    ''' Caller-supplied SQL condition, returned verbatim as the WHERE expression.
    ''' </summary>
    Private _SQL As String

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Auftragnehmer_"
        End Get
    End Property

    Public Overrides ReadOnly Property SqlFromExpression() As String
        Get
            ' No FROM text of its own; the whole condition comes from the SQL given to the
            ' constructor.
            Return ""
        End Get
    End Property

    Public Overrides ReadOnly Property SqlWhereExpression() As String
        Get
            Return CreateSqlWhereExpression()
        End Get
    End Property

    ''' <summary>
    ''' Returns the constructor's SQL unchanged whatever Name holds.
    ''' </summary>
    Private Function CreateSqlWhereExpression() As String
        If String.IsNullOrEmpty(Me.Name) Then

        End If
        Dim res As String = _SQL
        Return res
    End Function

    Public Sub New(ByVal parSQL As String)
        _SQL = parSQL
    End Sub

End Class

Friend Class cColorFilter
    Inherits cFilterBase

    ''' <summary>
    ''' Each value is turned into a one-letter colour code by CreateSqlWhereExpression.
    ''' </summary>
    Public Enum ColorFilterEnum
        RED = 1
        GREEN = 2
        BLUE = 3
        YELLOW = 4
        ORANGE = 5
    End Enum

    Private _Name As String
    Private _SqlWhereExpression As String

    Public Overrides ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property

    Public Overrides ReadOnly Property SqlWhereExpression() As String
        Get
            Return _SqlWhereExpression
        End Get
    End Property

    Public Overrides ReadOnly Property SqlFromExpression() As String
        Get
            Return "ADR"
        End Get
    End Property

    Public Sub New(ByVal Name As String, color As ColorFilterEnum)
        _Name = Name
        ' Computed once here, so SqlWhereExpression returns the same string for the object's whole
        ' lifetime.
        _SqlWhereExpression = CreateSqlWhereExpression(color)
    End Sub

    ''' <summary>
    ''' BLUE, for example, gives ADR.FARBKENNUNG LIKE 'B'; with no wildcard the pattern matches only
    ''' that exact letter. A value outside the enum, such as 0, matches no Case and leaves the text
    ''' ending at LIKE with no pattern.
    ''' </summary>
    Private Function CreateSqlWhereExpression(color As ColorFilterEnum) As String
        Dim sql As String = "ADR.FARBKENNUNG LIKE "
        Select Case color
            Case ColorFilterEnum.RED : sql = sql + "'" + "R" + "'"
            Case ColorFilterEnum.GREEN : sql = sql + "'" + "G" + "'"
            Case ColorFilterEnum.BLUE : sql = sql + "'" + "B" + "'"
            Case ColorFilterEnum.YELLOW : sql = sql + "'" + "Y" + "'"
            Case ColorFilterEnum.ORANGE : sql = sql + "'" + "O" + "'"
        End Select
        Return sql
    End Function



End Class

Partial Friend Class cDbFilterEntry
    Implements ICloneable


    Private _ID As Integer
    Private _ParentID As Integer
    Private _Key As String
    Private _Text As String
    Private _Tag As String

    Public Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal Value As Integer)
            _ID = Value
        End Set
    End Property

    Public Property ParentID() As Integer
        Get
            Return _ParentID
        End Get
        Set(ByVal Value As Integer)
            _ParentID = Value
        End Set
    End Property

    ''' <summary>
    ''' Has no setter, so only the five-argument constructor assigns Key; an entry made with the
    ''' parameterless constructor keeps Key as Nothing.
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            Return _Key
        End Get
    End Property

    Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal Value As String)
            _Text = Value
        End Set
    End Property

    Public Property Tag() As String
        Get
            Return _Tag
        End Get
        Set(ByVal Value As String)
            _Tag = Value
        End Set
    End Property

    Sub New()

    End Sub

    Public Sub New(ByVal ID As Integer, ParentID As Integer, Key As String, Text As String, Tag As String)
        Me._ID = ID
        Me._ParentID = ParentID
        Me._Key = Key
        Me._Text = Text
        Me._Tag = Tag
    End Sub

    ''' <summary>
    ''' Requires the exact same runtime type and all five properties equal; And evaluates every
    ''' comparison rather than stopping at the first mismatch. VB string = treats Nothing and "" as
    ''' equal.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If Not Me.[GetType]().Equals(obj.[GetType]()) Then Return False
        Dim other As cDbFilterEntry = CType(obj, cDbFilterEntry)
        Return ID = other.ID And _
          ParentID = other.ParentID And _
          Key = other.Key And _
          Text = other.Text And _
          Tag = other.Tag
    End Function

    ''' <summary>
    ''' Builds a new entry from the five properties; they are integers and immutable strings, so the
    ''' copy shares no mutable state with the original.
    ''' </summary>
    Private Function ICloneableClone() As Object Implements ICloneable.Clone
        Return New cDbFilterEntry(Me.ID, Me.ParentID, Me.Key, Me.Text, Me.Tag)

    End Function

    ''' <summary>
    ''' Typed wrapper over the private ICloneable.Clone so callers get a cDbFilterEntry without
    ''' casting.
    ''' </summary>
    Public Function Clone() As cDbFilterEntry
        Return CType(Me.ICloneableClone(), cDbFilterEntry)

    End Function
End Class
