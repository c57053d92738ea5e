' Maps one row of the TabSplit table in the PROJEKT.BP3DB project database file to a typed object
' derived from SingleDBObj. The attributes on each property carry the column metadata, such as key
' flags, auto-increment and maximum text lengths. The file path and table name are supplied
' through the overridden FullDatabaseName and TabellenName properties.
Imports System.ComponentModel
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()>
Public Class cBaseTabSplit
    Inherits SingleDBObj

    Private Const databaseName As String = "PROJEKT.BP3DB"
    Private Const tabName As String = "TabSplit"

    ''' <summary>
    ''' Evaluated once per instance when it is constructed. The file name is appended directly to
    ''' the result of WinPfad("PROJEKT", False), with no separator inserted, and the setter lets a
    ''' caller point a single instance at another file.
    ''' </summary>
    Private mvarFullDatabaseName As String = WinPfad("PROJEKT", False) & databaseName
    Public Overrides Property FullDatabaseName As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(value As String)
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Returns the same constant for every instance, so unlike the file path the table cannot be
    ''' redirected.
    ''' </summary>
    Public Overrides ReadOnly Property TabellenName As String
        Get
            Return tabName
        End Get
    End Property


#Region "Datenbankrelevante Felder"
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property Id As Integer
    <IsDBField(IsSecondaryKey:=True, LenText:=5)>
    Public Property Hier1Nr As String
    <IsDBField(IsSecondaryKey:=True, LenText:=5)>
    Public Property Hier2Nr As String
    <IsDBField(IsSecondaryKey:=True, LenText:=5)>
    Public Property Hier3Nr As String
    <IsDBField(IsSecondaryKey:=True, LenText:=5)>
    Public Property Hier4Nr As String
    <IsDBField(LenText:=150)>
    Public Property Bezeichnung As String
    <IsDBField(IsSecondaryKey:=True, LenText:=1)>
    Public Property SplitKZ As String
    <IsDBField(LenText:=25)>
    Public Property HierNrGes As String
    <IsDBField(LenText:=1)>
    Public Property StrukHKZ As String
    <IsDBField()>
    Public Property Summe As Double
    ''' <summary>
    ''' This is the only property in this class marked as a foreign key, and it points to the
    ''' Projekt table.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsForeignKey:=True, TableNameFK:="Projekt")>
    Public Property ProjektId As Integer
    <IsDBField()>
    Public Property Aktualisierung As DateTime
    <IsDBField()>
    Public Property LastUser As Integer
    ' Zuschlagsname und Zuschlagsschlüssel
    <IsDBField(LenText:=20)>
    Public Property KatName As String
    <IsDBField(LenText:=100)>
    Public Property KatSchl As String

#End Region


End Class
