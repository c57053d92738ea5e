' Maps one row of the "Beschriftung" table onto typed properties for the SingleDBObj base, with a
' fixed table name and a database path left empty until a caller sets FullDatabaseName. The
' columns match the Ausgaben mapping plus a 30-character FormName, and ApplicationName is limited
' here to 30 characters instead of 50.
Option Strict Off
Option Explicit On

Imports Qualevia.Allgemein.DB

<IsSingleDBObj()> Public Class cBaseBeschriftung
    Inherits SingleDBObj

    Private Const tabName = "Beschriftung"

    ' Daten für die Datenbank
    Private mvarFullDatabaseName As String = ""

    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            ' Equal strings, and Nothing against "", skip the assignment.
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
    ''' <summary>
    ''' Apart from the auto-increment key ID, only Original is flagged as secondary key.
    ''' </summary>
    <IsDBField(IsRequired:=True, IsAutoIncrement:=True, IsPrimeryKey:=True)> Public Property ID() As Integer
    <IsDBField(IsRequired:=True, IsSecondaryKey:=True, LenText:=254)> Public Property Original() As String
    <IsDBField(LenText:=30)> Public Property FormName() As String
    <IsDBField(LenText:=30)> Public Property ApplicationName() As String
    <IsDBField(LenText:=254)> Public Property Uebersetzt2() As String
    <IsDBField()> Public Property Aktualisierung As Date
    <IsDBField(LenText:=254)> Public Property Uebersetzt3 As String
    <IsDBField(LenText:=254)> Public Property Uebersetzt4 As String
End Class
