Option Strict Off
Option Explicit On

Imports Qualevia.Allgemein.DB

''' <summary>
''' One element of a project's SAP work breakdown (PSP): a row of the table PSPDETAIL in
''' PROJEKT.BP3DB, found by its head and its PSP number, with the short text, level and system
''' status of the file line, the building part (BT) and the cost group (KG) taken from the number,
''' and the mark of the last import ("OK" for every element the file still holds).
''' </summary>
<IsSingleDBObj()> _
Public Class cBasePSPDetail
    Inherits SingleDBObj

    Private Const databaseName = "PROJEKT.BP3DB"
    Private Const tabName = "PSPDETAIL"

    Private mvarFullDatabaseName As String = ModBpIniNET.WinPfad("PROJEKT", False) & databaseName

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

    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True)> Public Property PSPD_ID() As Integer
    <IsDBField(IsRequired:=True, IsSecondaryKey:=True)> Public Property PSPD_HeaderID() As Integer
    <IsDBField(IsRequired:=True, IsSecondaryKey:=True, LenText:=24)> Public Property PSPD_Nr() As String
    <IsDBField(LenText:=40)> Public Property PSPD_Kt() As String
    <IsDBField()> Public Property PSPD_Stufe() As Short
    <IsDBField(LenText:=40)> Public Property PSPD_Status() As String
    <IsDBField(LenText:=50)> Public Property PSPD_ImportStatus() As String
    <IsDBField(LenText:=24)> Public Property PSPD_BT() As String
    <IsDBField(LenText:=50)> Public Property PSPD_KG() As String
End Class
