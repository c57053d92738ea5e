''' <summary>
''' Describes one record of the Projekt table in the PROJEKT.BP3DB database as a SingleDBObj
''' subclass. Each auto-implemented property carries an IsDBFieldAttribute, and its named arguments
''' hold key, required, text-length, BLOB and default settings. The file location is resolved once
''' per type through ModBpIniNET.WinPfad("PROJEKT", False). Each new instance starts with that
''' location, and FullDatabaseName can then redirect it, while TabellenName stays fixed. The class
''' adds no logic of its own, so loading and saving these fields depends on how the SingleDBObj base
''' reads these overrides and attributes.
''' </summary>
<Qualevia.Allgemein.DB.IsSingleDBObjAttribute()> _
Public Class cBaseProjekt
    Inherits Qualevia.Allgemein.DB.SingleDBObj

    Private Const databaseName As String = "PROJEKT.BP3DB"
    Private Const tabName As String = "Projekt"
    ''' <summary>
    ''' Shared, so WinPfad is called only once for the class, in its type initializer, before any
    ''' instance exists; a later change to the configured path is not picked up by new objects.
    ''' </summary>
    Private Shared _WinPfad As String = ModBpIniNET.WinPfad("PROJEKT", False)
    ''' <summary>
    ''' The directory and file name are joined with no separator added, so the string returned by
    ''' WinPfad must already end with one; for a directory C:\Daten\ this gives
    ''' C:\Daten\PROJEKT.BP3DB.
    ''' </summary>
    Private mvarFullDatabaseName As String = _WinPfad & databaseName

    ''' <summary>
    ''' Per-instance override of the base location, so one object can be pointed at another project
    ''' database after construction without affecting other instances or the shared directory.
    ''' </summary>
    Public Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(ByVal Value As String)
            ' Assigning the value the property already holds changes nothing; any other value,
            ' including Nothing, replaces the stored path.
            If mvarFullDatabaseName <> Value Then
                mvarFullDatabaseName = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read-only and constant, so every instance targets the same table whatever FullDatabaseName
    ''' holds.
    ''' </summary>
    Public Overrides ReadOnly Property TabellenName() As String
        Get
            Return tabName
        End Get
    End Property

    ''' <summary>
    ''' Marked as both primary key and auto-increment, so a new record does not need to supply this
    ''' value.
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True)> Public Property ID() As Integer
    ''' <summary>
    ''' The only field marked as secondary key; it is required and limited to 30 characters.
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True, LenText:=30)> Public Property ProNr() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsRequired:=True, LenText:=60)> Public Property ProBez() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property AdrBauHerr() As Integer
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property BauBeginn() As Date
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property BauEnde() As Date
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=1)> Public Property Konjunktur() As String

    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=1)> Public Property RegionalKonjunktur() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=1)> Public Property BauStandard() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=3)> Public Property Land() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=20)> Public Property Kreis() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=1)> Public Property VergabeArt() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property HNF() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property NNF() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property FF() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property VF() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property BGF() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property BRI() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property NRI() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=15)> Public Property DinTabelleName() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property DinKZ() As Short
    ''' <summary>
    ''' The only field flagged IsBLOB, held as raw bytes; Bemerkung_Text further down stores text
    ''' with no LenText limit.
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsBLOB:=True)> Public Property Bemerkung() As Byte()
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property LetzteSicherung() As Date
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property Gesichert() As Boolean
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property SatzLockKZ() As Short
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=50)> Public Property Dummy() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property Projektstatus() As Boolean
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=50)> Public Property FlurNr() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=50)> Public Property FlurStueckNr() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=50)> Public Property Gemeinde() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=50)> Public Property Gemarkung() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=50)> Public Property ProStrasse() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=50)> Public Property ProLand() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=8)> Public Property ProPlz() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=50)> Public Property ProOrt() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property Verfahrensart() As Short
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property WF() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=4)> Public Property ProWaehrung() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=255)> Public Property ProBez2() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property GesSchaetzSumme() As Decimal
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property Aktualisierung() As Date
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property LastUser() As Integer 'User

    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property BudgetNetto() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property BudgetBrutto() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property SchaetzNetto() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property SchaetzBrutto() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property ObjNetto() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property ObjBrutto() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property StrukturId() As Integer
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property AuftraggeberID() As Integer 'BauHerr
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property EasyKalkKZ() As Short
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property IsRVProj() As Boolean
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property AuswertungGU() As Boolean
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property Bemerkung_Text() As String
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=21)> Public Property KGFrei_Name1() As String 'Kostengruppenname
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=21)> Public Property KGFrei_Name2() As String 'Kostengruppenname
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property ProjektDir() As String
    ''' <summary>
    ''' The only field of this class given an explicit DefaultValue of 0.
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(DefaultValue:=0)> Public Property Archiviert() As Short
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=40)> Public Property Projekt_GUID() As String 'GUID Projekt

    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=3)> Public Property Projekt_Coop() As String 'Projekt Coop
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property ProMwst() As Double
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()> Public Property AktSumNetto() As Double


    ''' <summary>
    ''' Adds nothing beyond the base constructor; field initializers, including
    ''' mvarFullDatabaseName, run as part of this constructor after MyBase.New returns.
    ''' </summary>
    Public Sub New()
        MyBase.New()

    End Sub

End Class
