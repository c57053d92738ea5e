' Maps one row of the KoKenngroessen table in DPOOL.BP3DB. The file path is fixed at construction,
' and the overridden properties return it and the table name to the SingleDBObj base. Kuerzel is
' the required secondary key of up to ten characters. Dimension holds up to six characters, the
' same length as the Dimension key of the Dimensionen record. Stored columns are properties over
' private fields marked with IsDBFieldAttribute.
Imports Qualevia.Allgemein
<Qualevia.Allgemein.DB.IsSingleDBObjAttribute()>
Public Class cBaseKoKenngroessen
    Inherits Qualevia.Allgemein.DB.SingleDBObj


    Private Const databaseName As String = "DPOOL.BP3DB"
    Private Const tabName As String = "KoKenngroessen"

    Private mvarFullDatabaseName As String

    Public Sub New()

        ' The folder comes from Qualevia.Allgemein.Base.ModBpIniNET rather than from a shared
        ' field, so WinPfad is called on every construction. The file name is appended without a
        ' separator.
        mvarFullDatabaseName = Qualevia.Allgemein.Base.ModBpIniNET.WinPfad("SYSTEM", False) & databaseName
    End Sub

    Public Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            ' The comparison only skips assigning an equal value; either way the field ends up
            ' holding the new path for this instance only.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            Return cBaseKoKenngroessen.tabName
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
    ''' <summary>
    ''' ID, SortIndex and LastUser are Integer here, whereas the Dimensionen record uses Long for ID
    ''' and LastUser.
    ''' </summary>
    Dim mvarID As Integer

        '// SecondaryKey in der Datenbank
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True, LenText:=10)>
    Public Property Kuerzel() As String
        Get
            Return mvarKuerzel
        End Get
        Set(ByVal Value As String)
            mvarKuerzel = Value
        End Set
    End Property

    Dim mvarKuerzel As String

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

    <Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=6)>
    Public Property Dimension() As String
        Get
            Return mvarDimension
        End Get
        Set(ByVal Value As String)
            mvarDimension = Value
        End Set
    End Property
    Dim mvarDimension As String

    <Qualevia.Allgemein.DB.IsDBFieldAttribute()>
    Public Property SortIndex() As Integer
        Get
            Return mvarSortIndex
        End Get
        Set(ByVal Value As Integer)
            mvarSortIndex = Value
        End Set
    End Property
    Dim mvarSortIndex As Integer

    ''' <summary>
    ''' Left unset, this date keeps the Date default of 1 January of year 1, and the numeric columns
    ''' stay at zero.
    ''' </summary>
    Private mvarAktualisierung As Date
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()>
    Public Property Aktualisierung() As Date
        Set(ByVal Value As Date)
            mvarAktualisierung = Value
        End Set
        Get
            Aktualisierung = mvarAktualisierung
        End Get
    End Property

    Private mvarLastUser As Integer
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()>
    Public Property LastUser() As Integer
        Set(ByVal Value As Integer)
            mvarLastUser = Value
        End Set
        Get
            LastUser = mvarLastUser
        End Get
    End Property

End Class
