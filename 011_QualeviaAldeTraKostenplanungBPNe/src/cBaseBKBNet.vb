' Maps one row of the "BKBNet" table, a child of the Projekt table through ProjektID. Unlike the
' sibling row classes, it derives a default database path when the type is first used. A shared
' folder value from WinPfad is joined to the fixed file name "PROJEKT.BP3DB". The IsDBField
' attributes declare keys, text lengths and defaults for the SingleDBObj base. FullDatabaseName
' and TabellenName supply the file and table it works on.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj>
Public Class cBaseBKBNet
    Inherits SingleDBObj
    ''' <summary>
    ''' Shared, so WinPfad runs once per type and every instance starts from the same folder; shared
    ''' fields initialise before instance fields, so it is ready for mvarFullDatabaseName.
    ''' </summary>
    Private Shared _WinPfad As String = WinPfad("PROJEKT", False)

    Private Const databaseName As String = "PROJEKT.BP3DB"
    Private Const tabName As String = "BKBNet"
    ''' <summary>
    ''' Joined with no separator added, so any path separator has to come from the _WinPfad value
    ''' itself.
    ''' </summary>
    Private mvarFullDatabaseName As String = _WinPfad & databaseName

    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True)>
    Public Property ID() As Integer
    ''' <summary>
    ''' The foreign key to Projekt.ID, together with NachLBoderDIN, bVergl and LfdNr, makes up the
    ''' secondary key; all four are required.
    ''' </summary>
    <IsDBField(IsForeignKey:=True, TableNameFK:="Projekt", FieldNameFK:="ID", IsSecondaryKey:=True, IsRequired:=True)>
    Public Property ProjektID() As Integer
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=20)>
    Public Property NachLBoderDIN() As String
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True)>
    Public Property bVergl() As Short
    ''' <summary>
    ''' A Double, so sequence numbers can fall between existing ones, e.g. 1.5 between 1 and 2.
    ''' </summary>
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True)>
    Public Property LfdNr() As Double
    <IsDBField()>
    Public Property Erstellungsdatum() As Date
    <IsDBField(LenText:=255)>
    Public Property Bezeichnung() As String
    <IsDBField()>
    Public Property Aktualisierung() As Date
    <IsDBField()>
    Public Property LastUser() As Integer
    <IsDBField(DefaultValue:=False)>
    Public Property GesGeschaetztFix() As Boolean
    <IsDBField(DefaultValue:=False)>
    Public Property BruttoFlag() As Boolean
    <IsDBField()>
    Public Property MWStLosBauFre() As Double
    <IsDBField(LenText:=3)>
    Public Property Waehrung() As String
    <IsDBField(DefaultValue:=False)>
    Public Property GPBudgetGesperrt() As Boolean
    <IsDBField()>
    Public Property VGLSchaetzSpalten() As String
    <IsDBField(DefaultValue:=False)>
    Public Property PSP_Imported() As Boolean
    <IsDBField(DefaultValue:=False)>
    Public Property AktiveSchaetzung() As Boolean
    <IsDBField(DefaultValue:=False)>
    Public Property Abgeschlossen() As Boolean
    <IsDBField()>
    Public Property PSP_Export_Dat() As Date
    ''' <summary>
    ''' Defaults to True, unlike the other flags here, which default to False.
    ''' </summary>
    <IsDBField(DefaultValue:=True)>
    Public Property ShowInUebersicht() As Boolean
    <IsDBField(DefaultValue:=0)>
    Public Property Phase() As Integer      'Phase (Kostenschätzung, Kostenberechnung, Kostenanschlag), oder Bauphase
    <IsDBField()>
    Public Property IndexDatum() As Date
    Public Overrides Property FullDatabaseName As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
            ' Writes only on change; Nothing and "" compare equal under VB string rules.
            If (mvarFullDatabaseName <> value) Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName As String
        Get
            TabellenName = tabName
        End Get
    End Property

End Class
