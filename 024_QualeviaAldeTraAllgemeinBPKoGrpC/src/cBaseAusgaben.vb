' Maps one row of the "Ausgaben" table onto typed properties for the SingleDBObj base.
' TabellenName returns the fixed table name, and the IsDBField attributes carry each column's key,
' required and length settings. No default path is set, so FullDatabaseName stays empty until a
' caller assigns one.
Option Strict Off
Option Explicit On

Imports Qualevia.Allgemein.DB

<IsSingleDBObj()> Public Class cBaseAusgaben
    Inherits SingleDBObj

    Private Const tabName = "Ausgaben"

    ' Daten für die Datenbank
    Private mvarFullDatabaseName As String = ""

    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing as equal to "", so assigning Nothing while the
            ' path is still empty keeps the empty string.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            TabellenName = tabName
        End Get
    End Property
    <IsDBField(IsRequired:=True, IsAutoIncrement:=True, IsPrimeryKey:=True)> Public Property ID() As Integer
    <IsDBField(IsRequired:=True, IsSecondaryKey:=True, LenText:=254)> Public Property Original() As String
    <IsDBField(LenText:=254)> Public Property Uebersetzt2 As String
    <IsDBField(LenText:=50)> Public Property ApplicationName As String
    <IsDBField()> Public Property Aktualisierung As Date
    <IsDBField(LenText:=254)> Public Property Uebersetzt3 As String
    <IsDBField(LenText:=254)> Public Property Uebersetzt4 As String
End Class
