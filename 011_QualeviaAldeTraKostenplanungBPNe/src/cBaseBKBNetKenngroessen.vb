' Maps one row of the "BKBNetKenngroessen" table, which holds named quantities (abbreviation,
' label, unit, amount) attached to a BKBNet row through KoID. SortIndex sets their display order.
' The IsDBField attributes declare keys and lengths for the SingleDBObj base, and FullDatabaseName
' must be set by callers because it starts as Nothing.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj>
Public Class cBaseBKBNetKenngroessen
    Inherits SingleDBObj

    Private Const tabName As String = "BKBNetKenngroessen"
    Private mvarFullDatabaseName As String
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True)>
    Property ID() As Integer
    ''' <summary>
    ''' KoID and KoKenngroessenKuerzel (at most 10 characters) together form the required secondary
    ''' key.
    ''' </summary>
    <IsDBField(IsForeignKey:=True, TableNameFK:="BKBNet", FieldNameFK:="ID", IsSecondaryKey:=True, IsRequired:=True)>
    Property KoID() As Integer
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=10)>
    Property KoKenngroessenKuerzel() As String
    <IsDBField(LenText:=255)>
    Property Bezeichnung() As String
    <IsDBField(LenText:=6)>
    Property Dimension() As String
    <IsDBField()>
    Property SortIndex() As Integer
    <IsDBField()>
    Public Property Menge() As Double
    <IsDBField(DefaultValue:=False)>
    Public Property MengeKZ() As Boolean
    <IsDBField()>
    Public Property Aktualisierung() As Date
    <IsDBField()>
    Public Property LastUser() As Integer
    <IsDBField()>
    Public Property VID() As Integer
    Public Overrides Property FullDatabaseName As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
            ' Writes only on change; Nothing and "" compare equal under VB string rules.
            If (mvarFullDatabaseName <> value) Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName As String
        Get
            TabellenName = tabName
        End Get
    End Property

End Class
