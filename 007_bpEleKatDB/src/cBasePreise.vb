Imports Qualevia.Allgemein.DB

''' <summary>
''' Maps table Preise of a master-text LB file: one price of one position (POSID) in one price
''' column (SpaltenNummer). The file is given through FullDatabaseName; Laden finds the row by POSID
''' and SpaltenNummer.
''' </summary>
<IsSingleDBObj()> _
Public Class cBasePreise
    Inherits Qualevia.Allgemein.DB.SingleDBObj

    Private Const tabName As String = "Preise"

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

    <IsDBField(IsSecondaryKey:=True)> _
    Public Property POSID() As Integer

    <IsDBField(IsSecondaryKey:=True)> _
    Public Property SpaltenNummer() As Short

    <IsDBField()> _
    Public Property Preis() As Decimal

    <IsDBField()> _
    Public Property PreisTeil1() As Decimal

    <IsDBField()> _
    Public Property PreisTeil2() As Decimal

    <IsDBField()> _
    Public Property PreisTeil3() As Decimal

    <IsDBField()> _
    Public Property KalkEP() As Boolean

    <IsDBField()> _
    Public Property Datum() As Date

    <IsDBField()> _
    Public Property Aktualisierung() As Date
End Class
