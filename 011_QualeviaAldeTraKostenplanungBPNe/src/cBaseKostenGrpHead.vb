' Maps one row of the KostenGrpHead table in DPOOL.BP3DB. Rows are keyed by an auto-increment ID
' and by Name, a required secondary key of up to twenty characters. The folder path is read once
' into a shared field and combined with the file name in the constructor, and the overrides pass
' the file path and table name to the SingleDBObj base. After the descriptive columns, the last
' three properties hold project settings, and Separator is the only property with logic in its
' getter.
Imports Qualevia.Allgemein
<Qualevia.Allgemein.DB.IsSingleDBObjAttribute()>
Public Class cBaseKostenGrpHead
    Inherits Qualevia.Allgemein.DB.SingleDBObj

    ''' <summary>
    ''' Set when the class is first used, so a later change in what WinPfad returns does not reach
    ''' new instances.
    ''' </summary>
    Private Shared _WinPfad As String = Qualevia.BPNetKPLBase.ModBpIniNET.WinPfad("SYSTEM", False)
    Private Const databaseName As String = "DPOOL.BP3DB"

    '// Tabellenname in der Datenbank
    Private Const tabName As String = "KostenGrpHead"
    Private mvarFullDatabaseName As String

    Public Sub New()

        ' The file name is appended with no separator, so the folder value must already end in
        ' one.
        mvarFullDatabaseName = cBaseKostenGrpHead._WinPfad & databaseName
    End Sub
    Public Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            Return cBaseKostenGrpHead.tabName
        End Get
    End Property
    '// PrimeryKey in der Datenbank
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True)>
    Public Property ID() As Integer
        Get
            Return mvarID
        End Get
        Set(ByVal Value As Integer)
            mvarID = Value
        End Set
    End Property
    Dim mvarID As Integer

    '// SecondaryKey in der Datenbank
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True, LenText:=20)>
    Public Property Name() As String
        Get
            Return mvarName
        End Get
        Set(ByVal Value As String)
            mvarName = Value
        End Set
    End Property
    Dim mvarName As String

    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=255)>
    Public Property Bezeichnung() As String
        Get
            Return mvarBezeichnung
        End Get
        Set(ByVal Value As String)
            mvarBezeichnung = Value
        End Set
    End Property
    Dim mvarBezeichnung As String

    <Qualevia.Allgemein.DB.IsDBFieldAttribute()>
    Public Property StrukTiefe() As Integer
        Get
            ' StrukTiefe has no range check here; a new instance holds zero until it is set.
            Return mvarStrukTiefe
        End Get
        Set(ByVal Value As Integer)
            mvarStrukTiefe = Value
        End Set
    End Property
    Dim mvarStrukTiefe As Integer

    <Qualevia.Allgemein.DB.IsDBFieldAttribute()>
    Public Property VonKunde() As Boolean
        Get
            Return mvarVonKunde
        End Get
        Set(ByVal Value As Boolean)
            mvarVonKunde = Value
        End Set
    End Property
    Dim mvarVonKunde As Boolean

    Private mvarAktualisierung As Date
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()>
    Public Property Aktualisierung() As Date
        Get
            Aktualisierung = mvarAktualisierung
        End Get
        Set(ByVal Value As Date)
            mvarAktualisierung = Value
        End Set
    End Property

    Private mvarLastUser As Integer
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()>
    Public Property LastUser() As Integer
        Get
            LastUser = mvarLastUser
        End Get
        Set(ByVal Value As Integer)
            mvarLastUser = Value
        End Set
    End Property

    '// Attribute für das Project

    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=20)>
    Public Property ProjektSpezialKG() As String
        Get
            Return mvarProjektSpezialKG
        End Get
        Set(ByVal Value As String)
            mvarProjektSpezialKG = Value
        End Set
    End Property
    Dim mvarProjektSpezialKG As String

    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=3)>
    Public Property KostenGrpHead_Coop() As String
        Get
            ' Limited to three characters, while ProjektSpezialKG allows twenty, the same length
            ' as Name.
            Return mvarKostenGrpHead_Coop
        End Get
        Set(ByVal Value As String)
            mvarKostenGrpHead_Coop = Value
        End Set
    End Property
    Dim mvarKostenGrpHead_Coop As String
		''' <summary>
		''' The attribute gives this column a text length of one character.
		''' </summary>
		<Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=1)>
    Public Property Separator() As String
        Get
            ' A separator that is unset or set to Nothing becomes an empty string and is stored
            ' back, so the getter never returns Nothing. For example, setting Nothing and then
            ' reading returns "", and the field then holds "".
            If mvarSeparator Is Nothing Then
                mvarSeparator = ""
            End If
            Return mvarSeparator
        End Get
        Set(ByVal Value As String)
            mvarSeparator = Value
        End Set
    End Property
    Dim mvarSeparator As String

End Class
