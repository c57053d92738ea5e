' Maps one row of the BKBNetKenngroessen table to an object. The two overrides give SingleDBObj
' the table name and the database path, and the attributes on the properties give each column's
' key role, length and default. No default path is built, so FullDatabaseName stays Nothing until
' a caller sets it.
Imports BPCoreLib.Extensions
Imports Qualevia.Allgemein.DB

<IsSingleDBObjAttribute()> _
Public Class cBaseBKBNetKenngroessen
    Inherits Qualevia.Allgemein.DB.SingleDBObj

    Private Const tabName As String = "BKBNetKenngroessen"

    Private mvarFullDatabaseName As String

    Public Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(ByVal value As String)

            ' VB string comparison treats Nothing and "" as equal, so assigning "" to a path that
            ' was never set leaves it Nothing.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value

            End If

        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            Return tabName
        End Get
    End Property

    <IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True)> Public Property ID As Integer
    ''' <summary>
    ''' Marked as a secondary key together with KoKenngroessenKuerzel, and as a foreign key to the
    ''' ID column of BKBNet.
    ''' </summary>
    <IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True, IsForeignKey:=True, TableNameFK:="BKBNet", FieldNameFK:="ID")> Public Property KoID As Integer
    <IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True, LenText:=10)> Public Property KoKenngroessenKuerzel As String
    <IsDBFieldAttribute(LenText:=255)> Public Property Bezeichnung As String
    <IsDBFieldAttribute(LenText:=6)> Public Property Dimension As String
    <IsDBFieldAttribute()> Public Property SortIndex As Integer
    <IsDBFieldAttribute()> Public Property Menge As Double
    <IsDBFieldAttribute()> Public Property Aktualisierung As DateTime
    <IsDBFieldAttribute()> Public Property LastUser As Integer
    <IsDBFieldAttribute(DefaultValue:=False)> Public Property MengeKZ As Boolean
    <IsDBFieldAttribute()> Public Property VID As Integer
End Class
