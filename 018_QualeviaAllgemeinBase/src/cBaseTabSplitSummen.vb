' Maps one row of the TabSplitSummen table to a typed object whose attributes carry the column
' metadata, such as keys, text lengths and default values. The table lives in the same
' PROJEKT.BP3DB file as cBaseTabSplit. Its path and table name come from the overridden
' FullDatabaseName and TabellenName properties, which follow the same pattern as in cBaseTabSplit.
Imports System.ComponentModel
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()>
Public Class cBaseTabSplitSummen
    Inherits SingleDBObj

    Private Const databaseName As String = "PROJEKT.BP3DB"
    Private Const tabName As String = "TabSplitSummen"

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

    Public Overrides ReadOnly Property TabellenName As String
        Get
            Return tabName
        End Get
    End Property


#Region "Datenbankrelevante Felder"
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property ID As Integer
    ''' <summary>
    ''' ProjektID, LVHeaderID and TabSplitID are required secondary keys that default to 0. Unlike
    ''' ProjektId in cBaseTabSplit, none of them is marked as a foreign key.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, DefaultValue:=0)>
    Public Property ProjektID As Integer
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, DefaultValue:=0)>
    Public Property LVHeaderID As Integer
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, DefaultValue:=0)>
    Public Property TabSplitID As Integer
    ''' <summary>
    ''' Its length of 25, and the length of 150 for SplitBez, match HierNrGes and Bezeichnung in
    ''' cBaseTabSplit, so values from those columns fit these fields.
    ''' </summary>
    <IsDBField(LenText:=25)>
    Public Property SplitNrGes As String
    <IsDBField(LenText:=150)>
    Public Property SplitBez As String
    <IsDBField(LenText:=20)>
    Public Property KennVon As String
    <IsDBField(DefaultValue:=0)>
    Public Property WertLV As Double
    <IsDBField(DefaultValue:=0)>
    Public Property WertRP As Double
    <IsDBField(DefaultValue:=0)>
    Public Property InklMwst As Double
    <IsDBField()>
    Public Property Aktualisierung As DateTime
    <IsDBField(DefaultValue:=0)>
    Public Property Stufe As Short
    <IsDBField()>
    Public Property WertLA As Double
#End Region

End Class
