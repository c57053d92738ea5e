' Maps one row of the Dimensionen table in the DPOOL.BP3DB database file as a SingleDBObj record.
' The constructor builds the file path from a shared folder value, and the two overridden
' properties give the base class that path and the table name. Each stored column is a property
' over a private backing field, and its IsDBFieldAttribute carries that column's key, required,
' text length and default settings.
Imports Qualevia.Allgemein

<Qualevia.Allgemein.DB.IsSingleDBObjAttribute()>
Public Class cBaseDimensionen
    Inherits Qualevia.Allgemein.DB.SingleDBObj

    ''' <summary>
    ''' Shared, so WinPfad runs once when the class is first used, and every later instance reuses
    ''' that folder even if the value WinPfad returns changes afterwards.
    ''' </summary>
    Private Shared _WinPfad As String = Qualevia.BPNetKPLBase.ModBpIniNET.WinPfad("SYSTEM", False)
    Private Const databaseName As String = "DPOOL.BP3DB"

    '// Tabellenname in der Datenbank
    Private Const tabName As String = "Dimensionen"

		Private mvarFullDatabaseName As String

    Public Sub New()

        ' Folder and file name are joined with no separator added, so the folder value must
        ' already end in one; a folder ending in a backslash gives that folder followed by
        ' DPOOL.BP3DB.
        mvarFullDatabaseName = cBaseDimensionen._WinPfad & databaseName
    End Sub

    ''' <summary>
    ''' Setting this points only this instance at another database file; the default comes from the
    ''' constructor.
    ''' </summary>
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
            Return cBaseDimensionen.tabName
        End Get
    End Property

    '// PrimeryKey in der Datenbank
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsPrimeryKey:=True, IsAutoIncrement:=True)>
    Public Property ID() As Long
				Get

						Return mvarID
				End Get
				Set(ByVal Value As Long)
						mvarID = Value
				End Set
		End Property
		Dim mvarID As Long

    '// SecondaryKey in der Datenbank
    <Qualevia.Allgemein.DB.IsDBFieldAttribute(IsSecondaryKey:=True, IsRequired:=True, LenText:=6)>
    Public Property Dimension() As String
				Get

						Return mvarDimension
				End Get
				Set(ByVal Value As String)
						mvarDimension = Value
				End Set
		End Property
		Dim mvarDimension As String
		<Qualevia.Allgemein.DB.IsDBFieldAttribute(LenText:=15)>
    Public Property DimBez() As String
				Get

						Return mvarDimBez
				End Get
				Set(ByVal Value As String)
						mvarDimBez = Value
				End Set
		End Property
		Dim mvarDimBez As String
		''' <summary>
		''' Rounding is kept as text of up to five characters with a default of "3", not as a
		''' number.
		''' </summary>
		<Qualevia.Allgemein.DB.IsDBFieldAttribute(DefaultValue:="3", LenText:=5)>
    Public Property Rundung() As String
				Get

						Return mvarRundung
				End Get
				Set(ByVal Value As String)
						mvarRundung = Value
				End Set
		End Property
		Dim mvarRundung As String
		Private mvarAktualisierung As Date
    <Qualevia.Allgemein.DB.IsDBFieldAttribute>
    Public Property Aktualisierung() As Date
        Get
            Return mvarAktualisierung
        End Get
        Set(ByVal Value As Date)
            mvarAktualisierung = Value
        End Set
    End Property
    Private mvarLastUser As Long
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()>
    Public Property LastUser() As Long
        Get
            ' ID and LastUser are Long here, while the other record classes use Integer for the
            ' same columns.
            LastUser = mvarLastUser
        End Get
        Set(ByVal Value As Long)
            mvarLastUser = Value
        End Set
    End Property

    Private mvarShowInKo As Boolean
    <Qualevia.Allgemein.DB.IsDBFieldAttribute()>
    Public Property ShowInKo() As Boolean
        Get
            ShowInKo = mvarShowInKo
        End Get
        Set(ByVal Value As Boolean)
            mvarShowInKo = Value
        End Set
    End Property
End Class
