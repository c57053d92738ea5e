Imports Qualevia.Allgemein.DB

''' <summary>
''' Maps table PreisNamen of a master-text LB file: the name of each price column (SpaltenNummer)
''' of table Preise.
''' </summary>
<IsSingleDBObj()> _
Public Class cBasePreisNamen
    Inherits Qualevia.Allgemein.DB.SingleDBObj

    ''' <summary>
    ''' Table name that TabellenName reports for this mapping.
    ''' </summary>
    Private Const tabName As String = "PreisNamen"

    Private mvarFullDatabaseName As String

    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            mvarFullDatabaseName = value
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            TabellenName = tabName
        End Get
    End Property

    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> _
    Public Property ID() As Integer

    ''' <summary>
    ''' Secondary key: the price column that the name belongs to, numbered like SpaltenNummer in
    ''' table Preise.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True)> _
    Public Property SpaltenNummer() As Short

    ''' <summary>
    ''' At most 60 characters per column name (LenText).
    ''' </summary>
    <IsDBField(LenText:=60)> _
    Public Property PreisName() As String

    <IsDBField()> _
    Public Property Aktualisierung() As Date
End Class
