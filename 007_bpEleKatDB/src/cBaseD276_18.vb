' Maps one row of table D276_18 in DPOOL.BP3DB. Its column set matches cBaseD276_06 field for
' field, but it uses explicit backing fields. The SYSTEM folder is looked up once for the type,
' and the constructor joins it with the file name for each instance; FullDatabaseName can then be
' redirected per instance. Getters return by assigning to the property name, which has the same
' effect as Return.
Imports Qualevia.Allgemein.DB

<IsSingleDBObjAttribute>
Public Class cBaseD276_18
    Inherits SingleDBObj

    ''' <summary>
    ''' Runs once at type initialization; passing False keeps WinPfad's message box when the SYSTEM
    ''' entry is missing, after which each instance path is just "DPOOL.BP3DB".
    ''' </summary>
    Private Shared _WinPfad As String = WinPfad("SYSTEM", False)
    Const databaseName = "DPOOL.BP3DB"
    Const tabName = "D276_18"

    ''' <summary>
    ''' Sets the path in the constructor, after the base constructor has run, so every new instance
    ''' starts from the shared folder plus DPOOL.BP3DB.
    ''' </summary>
    Public Sub New()
        MyBase.New
        mvarFullDatabaseName = _WinPfad & databaseName
    End Sub

    Private mvarFullDatabaseName As String

    Public Overrides Property FullDatabaseName As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get

        Set(value As String)
            ' Assigns only when the value differs; no other state changes in either case.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the fixed "D276_18" regardless of FullDatabaseName, so redirecting the file keeps
    ''' the same table name.
    ''' </summary>
    Public Overrides ReadOnly Property TabellenName As String
        Get
            TabellenName = tabName
        End Get
    End Property

    ''' <summary>
    ''' The text lengths declared here (7, 50, 8 and 4) match those in cBaseD276_06, so both tables
    ''' share one layout.
    ''' </summary>
    Private mvarDINNummer As String
    <IsDBFieldAttribute(LenText:=7)>
    Public Property DINNummer() As String
        Get
            DINNummer = mvarDINNummer
        End Get
        Set(ByVal value As String)
            mvarDINNummer = value
        End Set
    End Property

    Private mvarBezeichnung As String
    <IsDBFieldAttribute(LenText:=50)>
    Public Property Bezeichnung() As String
        Get
            Bezeichnung = mvarBezeichnung
        End Get
        Set(ByVal value As String)
            mvarBezeichnung = value
        End Set
    End Property

    ''' <summary>
    ''' Preis0 to Preis5 are LenText 8 text rather than numbers, so any arithmetic needs a
    ''' conversion by the caller; an unset field is Nothing.
    ''' </summary>
    Private mvarPreis0 As String
    <IsDBFieldAttribute(LenText:=8)>
    Public Property Preis0() As String
        Get
            Preis0 = mvarPreis0
        End Get
        Set(ByVal value As String)
            mvarPreis0 = value
        End Set
    End Property

    Private mvarPreis1 As String
    <IsDBFieldAttribute(LenText:=8)>
    Public Property Preis1() As String
        Get
            Preis1 = mvarPreis1
        End Get
        Set(ByVal value As String)
            mvarPreis1 = value
        End Set
    End Property

    Private mvarPreis2 As String
    <IsDBFieldAttribute(LenText:=8)>
    Public Property Preis2() As String
        Get
            Preis2 = mvarPreis2
        End Get
        Set(ByVal value As String)
            mvarPreis2 = value
        End Set
    End Property

    Private mvarPreis3 As String
    <IsDBFieldAttribute(LenText:=8)>
    Public Property Preis3() As String
        Get
            Preis3 = mvarPreis3
        End Get
        Set(ByVal value As String)
            mvarPreis3 = value
        End Set
    End Property

    Private mvarPreis4 As String
    <IsDBFieldAttribute(LenText:=8)>
    Public Property Preis4() As String
        Get
            Preis4 = mvarPreis4
        End Get
        Set(ByVal value As String)
            mvarPreis4 = value
        End Set
    End Property

    Private mvarPreis5 As String
    <IsDBFieldAttribute(LenText:=8)>
    Public Property Preis5() As String
        Get
            Preis5 = mvarPreis5
        End Get
        Set(ByVal value As String)
            mvarPreis5 = value
        End Set
    End Property

    ''' <summary>
    ''' Datum0 to Datum5 are LenText 4 text fields, not Date values, unlike Aktualisierung below.
    ''' </summary>
    Private mvarDatum0 As String
    <IsDBFieldAttribute(LenText:=4)>
    Public Property Datum0() As String
        Get
            Datum0 = mvarDatum0
        End Get
        Set(ByVal value As String)
            mvarDatum0 = value
        End Set
    End Property

    Private mvarDatum1 As String
    <IsDBFieldAttribute(LenText:=4)>
    Public Property Datum1() As String
        Get
            Datum1 = mvarDatum1
        End Get
        Set(ByVal value As String)
            mvarDatum1 = value
        End Set
    End Property

    Private mvarDatum2 As String
    <IsDBFieldAttribute(LenText:=4)>
    Public Property Datum2() As String
        Get
            Datum2 = mvarDatum2
        End Get
        Set(ByVal value As String)
            mvarDatum2 = value
        End Set
    End Property

    Private mvarDatum3 As String
    <IsDBFieldAttribute(LenText:=4)>
    Public Property Datum3() As String
        Get
            Datum3 = mvarDatum3
        End Get
        Set(ByVal value As String)
            mvarDatum3 = value
        End Set
    End Property

    Private mvarDatum4 As String
    <IsDBFieldAttribute(LenText:=4)>
    Public Property Datum4() As String
        Get
            Datum4 = mvarDatum4
        End Get
        Set(ByVal value As String)
            mvarDatum4 = value
        End Set
    End Property

    Private mvarDatum5 As String
    <IsDBFieldAttribute(LenText:=4)>
    Public Property Datum5() As String
        Get
            Datum5 = mvarDatum5
        End Get
        Set(ByVal value As String)
            mvarDatum5 = value
        End Set
    End Property

    ''' <summary>
    ''' MWSt is the only floating-point field, and it is 0 on a new instance.
    ''' </summary>
    Private mvarMWSt As Double
    <IsDBFieldAttribute()>
    Public Property MWSt() As Double
        Get
            MWSt = mvarMWSt
        End Get
        Set(ByVal value As Double)
            mvarMWSt = value
        End Set
    End Property

    ''' <summary>
    ''' ID is the auto-incremented primary key and the only field marked required; a new instance
    ''' holds 0 until a value is assigned.
    ''' </summary>
    Private mvarID As Int32
    <IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property ID() As Int32
        Get
            ID = mvarID
        End Get
        Set(ByVal value As Int32)
            mvarID = value
        End Set
    End Property

    ''' <summary>
    ''' Aktualisierung is a real Date, unlike the Datum text fields, and starts at Date.MinValue on
    ''' a new instance.
    ''' </summary>
    Private mvarAktualisierung As Date
    <IsDBFieldAttribute>
    Public Property Aktualisierung() As Date
        Get
            Aktualisierung = mvarAktualisierung
        End Get
        Set(ByVal value As Date)
            mvarAktualisierung = value
        End Set
    End Property

    ''' <summary>
    ''' LastUser is an Int32 that starts at 0 on a new instance.
    ''' </summary>
    Private mvarLastUser As Int32
    <IsDBFieldAttribute()>
    Public Property LastUser() As Int32
        Get
            LastUser = mvarLastUser
        End Get
        Set(ByVal value As Int32)
            mvarLastUser = value
        End Set
    End Property

End Class
