Option Strict Off
Option Explicit On

Imports Qualevia.Allgemein.DB

''' <summary>
''' Head of a project's SAP work breakdown (PSP) as the import keeps it: one row per project in the
''' table PSPHEADER of PROJEKT.BP3DB, found by PSPH_ProjektID, with the catalogue that its cost
''' groups go to and the data of the last import.
''' </summary>
<IsSingleDBObj()> _
Public Class cBasePSPHeader
    Inherits SingleDBObj

    Private Const databaseName = "PROJEKT.BP3DB"
    Private Const tabName = "PSPHEADER"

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

    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True)> Public Property PSPH_ID() As Integer
    <IsDBField(IsRequired:=True, IsSecondaryKey:=True)> Public Property PSPH_ProjektID() As Integer
    <IsDBField(LenText:=20)> Public Property PSPH_KostenName() As String
    <IsDBField(LenText:=20)> Public Property PSPH_ImportKennung() As String
    <IsDBField()> Public Property PSPH_ImportDatum() As Date
    <IsDBField(LenText:=255)> Public Property PSPH_ImportDatei() As String
    <IsDBField(LenText:=50)> Public Property PSPH_ImportUser() As String
    <IsDBField(LenText:=50)> Public Property PSPH_ImportStatus() As String
    <IsDBField(LenText:=12)> Public Property PSPH_ProErfasser() As String
    <IsDBField(LenText:=8)> Public Property PSPH_ProErfassDat() As String
    <IsDBField(LenText:=25)> Public Property PSPH_Projektleiter() As String
End Class
