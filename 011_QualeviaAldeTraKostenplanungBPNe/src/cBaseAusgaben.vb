' Maps one row of the "Ausgaben" table onto typed properties that the SingleDBObj base reads
' through their IsDBField attributes. ID is an auto-increment primary key, and Original (at most
' 254 characters) is the required secondary key. Uebersetzt2 to Uebersetzt4 hold text of the same
' length. The database path starts empty and is set only by callers through FullDatabaseName.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj>
Public Class cBaseAusgaben
    Inherits SingleDBObj

    Private Const tabName As String = "Ausgaben"
    Private mvarFullDatabaseName As String = ""
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property ID() As Integer
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=254)>
    Public Property Original() As String
    <IsDBField(LenText:=254)>
    Public Property Uebersetzt2() As String
    <IsDBField(LenText:=50)>
    Public Property ApplicationName() As String
    <IsDBField()>
    Public Property Aktualisierung() As Date
    <IsDBField(LenText:=254)>
    Public Property Uebersetzt3() As String
    <IsDBField(LenText:=254)>
    Public Property Uebersetzt4() As String

    Public Overrides Property FullDatabaseName As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
            ' Writes only on change; VB string comparison treats Nothing and "" as equal, so
            ' assigning Nothing over "" leaves the field as it was.
            If (mvarFullDatabaseName <> value) Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the constant, so every instance targets the same table whatever database file is
    ''' set.
    ''' </summary>
    Public Overrides ReadOnly Property TabellenName As String
        Get
            TabellenName = tabName
        End Get
    End Property

End Class
