''' <summary>
''' Maps one record of the TabSplitSummen table, in the same PROJEKT.BP3DB file as cBaseProjekt,
''' onto SingleDBObj through IsDBFieldAttribute properties. Three required integer secondary keys
''' default to 0, followed by text fields and numeric value fields. The database path comes from
''' ModBpIniNET.WinPfad and can be overridden per instance.
''' </summary>
<Qualevia.Allgemein.DB.IsSingleDBObjAttribute()> _
Public Class cBaseTabSplitSummen
    Inherits Qualevia.Allgemein.DB.SingleDBObj

    Private Const databaseName As String = "PROJEKT.BP3DB"
    Private Const tabName As String = "TabSplitSummen"
    ''' <summary>
    ''' Unlike cBaseProjekt there is no shared cache, so WinPfad is called again for every new
    ''' instance; the result must end with a separator, because the file name is appended directly.
    ''' </summary>
    Private mvarFullDatabaseName As String = ModBpIniNET.WinPfad("PROJEKT", False) & databaseName
    Public Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(ByVal Value As String)
            If mvarFullDatabaseName <> Value Then
                mvarFullDatabaseName = Value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            Return tabName
        End Get
    End Property

    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> Public Property ID() As Integer
    ''' <summary>
    ''' ProjektID, LVHeaderID and TabSplitID each carry the same settings: secondary key, required,
    ''' and default 0.
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True, DefaultValue:=0)> Public Property ProjektID() As Integer
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True, DefaultValue:=0)> Public Property LVHeaderID() As Integer
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True, DefaultValue:=0)> Public Property TabSplitID() As Integer
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=25)> Public Property SplitNrGes() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=150)> Public Property SplitBez() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=20)> Public Property KennVon() As String
    ''' <summary>
    ''' WertLV, WertRP and InklMwst default to 0, while WertLA at the end of the class has no
    ''' DefaultValue.
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(DefaultValue:=0)> Public Property WertLV() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(DefaultValue:=0)> Public Property WertRP() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(DefaultValue:=0)> Public Property InklMwst() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property Aktualisierung() As Date
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(DefaultValue:=0)> Public Property Stufe() As Short
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property WertLA() As Double

End Class
