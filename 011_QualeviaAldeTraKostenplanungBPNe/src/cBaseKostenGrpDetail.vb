' Maps one row of the KostenGrpDetail table in DPOOL.BP3DB as a SingleDBObj record. HeadID and
' DINNummer are both marked as required secondary keys. ParentDINNummer has the same 50-character
' limit as DINNummer, so any value that fits one fits the other. As in the other records, the
' constructor combines a shared folder with the file name, and the overridden properties give the
' base class the file path and table name.
Imports Qualevia.Allgemein

<Qualevia.Allgemein.DB.IsSingleDBObjAttribute()>
Public Class cBaseKostenGrpDetail
    Inherits Qualevia.Allgemein.DB.SingleDBObj

    ''' <summary>
    ''' Evaluated once, on first use of the class, and shared by every instance. It must end in a
    ''' path separator because the constructor appends the file name directly.
    ''' </summary>
    Private Shared _WinPfad As String = Qualevia.BPNetKPLBase.ModBpIniNET.WinPfad("SYSTEM", False)
    Private Const databaseName As String = "DPOOL.BP3DB"

    '// Tabellenname in der Datenbank
    Private Const tabName As String = "KostenGrpDetail"
    Private mvarFullDatabaseName As String

    Public Sub New()

        mvarFullDatabaseName = cBaseKostenGrpDetail._WinPfad & databaseName
    End Sub

    Public Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            ' The comparison only skips assigning an equal value; either way the field holds the
            ' new path afterwards, for this instance only.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            Return cBaseKostenGrpDetail.tabName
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
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True)>
    Public Property HeadID() As Integer
        Get
            ' HeadID is an Integer like the ID of cBaseKostenGrpHead, so it can hold that record's
            ' ID value.
            Return mvarHeadID
        End Get
        Set(ByVal Value As Integer)
            mvarHeadID = Value
        End Set
    End Property
    Dim mvarHeadID As Integer
    '// SecondaryKey in der Datenbank
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True, LenText:=50)>
    Public Property DINNummer() As String
        Get
            Return mvarDINNummer
        End Get
        Set(ByVal Value As String)
            mvarDINNummer = Value
        End Set
    End Property
    Dim mvarDINNummer As String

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
    Public Property MWSt() As Double
        Get
            ' MWSt is a Double with no default in its attribute, so a new instance starts at 0
            ' until it is set.
            Return mvarMWSt
        End Get
        Set(ByVal Value As Double)
            mvarMWSt = Value
        End Set
    End Property
    Dim mvarMWSt As Double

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

    <Qualevia.Allgemein.DB.IsDBFieldAttribute()>
    Public Property Stufe() As Short
        Get
            ' Stufe is a Short, which limits stored values to the range -32768 through 32767.
            Return mvarStufe
        End Get
        Set(ByVal Value As Short)
            mvarStufe = Value
        End Set
    End Property
    Dim mvarStufe As Short

    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=255)>
    Public Property Hinweis() As String
        Get
            Return mvarHinweis
        End Get
        Set(ByVal Value As String)
            mvarHinweis = Value
        End Set
    End Property
    Dim mvarHinweis As String

        <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=50)>
    Public Property ParentDINNummer() As String
        Get
            Return mvarParentDINNummer
        End Get
        Set(ByVal Value As String)
            mvarParentDINNummer = Value
        End Set
    End Property
    Dim mvarParentDINNummer As String

    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=40)>
    Public Property KostenGrpDetail_GUID() As String
        Get
            Return mvarKostenGrpDetail_GUID
        End Get
        Set(ByVal Value As String)
            mvarKostenGrpDetail_GUID = Value
        End Set
    End Property
    Dim mvarKostenGrpDetail_GUID As String

End Class
