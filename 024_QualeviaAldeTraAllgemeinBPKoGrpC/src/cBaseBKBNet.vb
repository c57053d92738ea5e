' Maps one row of the "BKBNet" table onto typed properties for the SingleDBObj base. The default
' database path is the folder that ModBpIniNET.WinPfad returns for "PROJEKT", followed by
' PROJEKT.BP3DB. That folder is read once per type and copied into each new instance's
' FullDatabaseName, which callers may overwrite per object. The IsDBField attributes carry each
' column's key, required, default and length settings.
Option Strict Off
Option Explicit On


Imports Qualevia.Allgemein.DB

<IsSingleDBObj()> _
Public Class cBaseBKBNet
    Inherits SingleDBObj

    Private Const databaseName = "PROJEKT.BP3DB"
    ''' <summary>
    ''' The shared initializer runs once, before the first instance field initializer. Every
    ''' instance built afterwards starts from this same folder, and the folder is not read again.
    ''' </summary>
    Private Shared _WinPfad As String = ModBpIniNET.WinPfad("PROJEKT", False)

    Private Const tabName = "BKBNet"

    ' Daten für die Datenbank
    Private mvarFullDatabaseName As String = _WinPfad & databaseName

    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            ' Under the default binary Option Compare the check is case-sensitive, so a path that
            ' differs only in letter case is still stored.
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

    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True)> Public Property ID() As Integer
    ''' <summary>
    ''' ProjektID is declared as referencing Projekt.ID. Together with NachLBoderDIN, bVergl and
    ''' LfdNr, it makes up the fields flagged as secondary key.
    ''' </summary>
    <IsDBField(IsRequired:=True, IsSecondaryKey:=True, IsForeignKey:=True, TableNameFK:="Projekt", FieldNameFK:="ID")> Public Property ProjektID() As Integer
    <IsDBField(IsRequired:=True, IsSecondaryKey:=True, LenText:=20)> Public Property NachLBoderDIN() As String
    <IsDBField(IsRequired:=True, IsSecondaryKey:=True)> Public Property bVergl() As Short
    <IsDBField(IsRequired:=True, IsSecondaryKey:=True)> Public Property LfdNr() As Double
    <IsDBField()> Public Property Erstellungsdatum() As Date
    <IsDBField(LenText:=255)> Public Property Bezeichnung() As String
    <IsDBField()> Public Property Aktualisierung() As Date
    <IsDBField()> Public Property LastUser() As Integer
    <IsDBField(DefaultValue:=False)> Public Property GesGeschaetztFix() As Boolean
    <IsDBField(DefaultValue:=False)> Public Property BruttoFlag() As Boolean
    <IsDBField()> Public Property MWStLosBauFre() As Double
    <IsDBField(LenText:=3)> Public Property Waehrung() As String
    <IsDBField(DefaultValue:=False)> Public Property GPBudgetGesperrt() As Boolean
    <IsDBField()> Public Property VGLSchaetzSpalten() As String
    <IsDBField(DefaultValue:=False)> Public Property PSP_Imported() As Boolean
    <IsDBField(DefaultValue:=False)> Public Property AktiveSchaetzung() As Boolean
    <IsDBField(DefaultValue:=False)> Public Property Abgeschlossen() As Boolean
    <IsDBField()> Public Property PSP_Export_Dat() As Date
    ''' <summary>
    ''' Unlike the other Boolean flags here, ShowInUebersicht declares True as its default.
    ''' </summary>
    <IsDBField(DefaultValue:=True)> Public Property ShowInUebersicht() As Boolean
    <IsDBField(DefaultValue:=0)> Public Property Phase() As Integer
    <IsDBField()> Public Property IndexDatum() As Date
End Class
