''' <summary>
''' Holds one row of the table tblInhalt in memory as typed properties. Each property is backed by a
''' private field and tagged with an IsDBField attribute that records its column settings: key
''' flags, auto-increment, required flag and maximum text length. The class connects to SingleDBObj
''' by overriding FullDatabaseName and TabellenName, so code working on the base type can ask which
''' database and table an instance belongs to. Apart from the change check in FullDatabaseName,
''' every accessor stores and returns values unchanged. No validation, trimming or length
''' enforcement happens here, and the attribute arguments are the only place the column limits are
''' written down.
''' </summary>
<Qualevia.Allgemein.DB.IsSingleDBObj()>
Public Class cBasetblInhalt
    Inherits Qualevia.Allgemein.DB.SingleDBObj
    ''' <summary>
    ''' TabellenName returns this constant, so every instance reports the same table, and changing
    ''' it moves all instances to another table at once.
    ''' </summary>
    Private Const tabName As String = "tblInhalt"

    ''' <summary>
    ''' This field starts as Nothing, so FullDatabaseName returns Nothing until a caller assigns it.
    ''' </summary>
    Private mvarFullDatabaseName As String
    Public Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(value As String)
            ' VB string inequality treats Nothing and an empty string as equal. For example, a new
            ' instance given "" skips the assignment and still returns Nothing from the getter. In
            ' all other cases the check has the same effect as a plain assignment.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This property is read-only, so the table name cannot be set per instance the way the
    ''' database name can.
    ''' </summary>
    Public Overrides ReadOnly Property TabellenName() As String
        Get
            Return tabName
        End Get
    End Property


    ''' <summary>
    ''' An Integer field defaults to 0, so Id reads 0 on a new instance until a value is assigned.
    ''' </summary>
    Private mvarId As Integer
    <Qualevia.Allgemein.DB.IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property Id() As Integer
        Get
            Return mvarId
        End Get
        Set(value As Integer)
            mvarId = value
        End Set
    End Property

    Private mvarsKenn As String
    ''' <summary>
    ''' LenText 2 lives only in the attribute. The setter accepts longer strings, so a 5-character
    ''' value is kept whole in memory.
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBField(LenText:=2)>
    Public Property sKenn() As String
        Get
            Return mvarsKenn
        End Get
        Set(value As String)
            mvarsKenn = value
        End Set
    End Property
    ''' <summary>
    ''' Hier1 to Hier5 form five identical groups of three properties with the suffixes T, N and B.
    ''' T and N carry LenText 50 and state explicitly that they are neither secondary key nor
    ''' required. B carries LenText 100 with no key flags given. When changing one group, keep the
    ''' other four in step with it.
    ''' </summary>
    Private mvarsHier1T As String
    <Qualevia.Allgemein.DB.IsDBField(IsSecondaryKey:=False, IsRequired:=False, LenText:=50)>
    Public Property sHier1T() As String
        Get
            Return mvarsHier1T
        End Get
        Set(value As String)
            mvarsHier1T = value
        End Set
    End Property
    Private mvarsHier1N As String
    <Qualevia.Allgemein.DB.IsDBField(IsSecondaryKey:=False, IsRequired:=False, LenText:=50)>
    Public Property sHier1N() As String
        Get
            Return mvarsHier1N
        End Get
        Set(value As String)
            mvarsHier1N = value
        End Set
    End Property
    Private mvarsHier1B As String
    ''' <summary>
    ''' Each B member allows twice the length of its T and N partners: 100 characters against 50.
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBField(LenText:=100)>
    Public Property sHier1B() As String
        Get
            Return mvarsHier1B
        End Get
        Set(value As String)
            mvarsHier1B = value
        End Set
    End Property
    Private mvarsHier2T As String
    <Qualevia.Allgemein.DB.IsDBField(IsSecondaryKey:=False, IsRequired:=False, LenText:=50)>
    Public Property sHier2T() As String
        Get
            Return mvarsHier2T
        End Get
        Set(value As String)
            mvarsHier2T = value
        End Set
    End Property
    Private mvarsHier2N As String
    <Qualevia.Allgemein.DB.IsDBField(IsSecondaryKey:=False, IsRequired:=False, LenText:=50)>
    Public Property sHier2N() As String
        Get
            Return mvarsHier2N
        End Get
        Set(value As String)
            mvarsHier2N = value
        End Set
    End Property
    Private mvarsHier2B As String
    <Qualevia.Allgemein.DB.IsDBField(LenText:=100)>
    Public Property sHier2B() As String
        Get
            Return mvarsHier2B
        End Get
        Set(value As String)
            mvarsHier2B = value
        End Set
    End Property
    Private mvarsHier3T As String
    <Qualevia.Allgemein.DB.IsDBField(IsSecondaryKey:=False, IsRequired:=False, LenText:=50)>
    Public Property sHier3T() As String
        Get
            Return mvarsHier3T
        End Get
        Set(value As String)
            mvarsHier3T = value
        End Set
    End Property
    Private mvarsHier3N As String
    <Qualevia.Allgemein.DB.IsDBField(IsSecondaryKey:=False, IsRequired:=False, LenText:=50)>
    Public Property sHier3N() As String
        Get
            Return mvarsHier3N
        End Get
        Set(value As String)
            mvarsHier3N = value
        End Set
    End Property
    Private mvarsHier3B As String
    <Qualevia.Allgemein.DB.IsDBField(LenText:=100)>
    Public Property sHier3B() As String
        Get
            Return mvarsHier3B
        End Get
        Set(value As String)
            mvarsHier3B = value
        End Set
    End Property
    Private mvarsHier4T As String
    <Qualevia.Allgemein.DB.IsDBField(IsSecondaryKey:=False, IsRequired:=False, LenText:=50)>
    Public Property sHier4T() As String
        Get
            Return mvarsHier4T
        End Get
        Set(value As String)
            mvarsHier4T = value
        End Set
    End Property
    Private mvarsHier4N As String
    <Qualevia.Allgemein.DB.IsDBField(IsSecondaryKey:=False, IsRequired:=False, LenText:=50)>
    Public Property sHier4N() As String
        Get
            Return mvarsHier4N
        End Get
        Set(value As String)
            mvarsHier4N = value
        End Set
    End Property
    Private mvarsHier4B As String
    <Qualevia.Allgemein.DB.IsDBField(LenText:=100)>
    Public Property sHier4B() As String
        Get
            Return mvarsHier4B
        End Get
        Set(value As String)
            mvarsHier4B = value
        End Set
    End Property
    Private mvarsHier5T As String
    <Qualevia.Allgemein.DB.IsDBField(IsSecondaryKey:=False, IsRequired:=False, LenText:=50)>
    Public Property sHier5T() As String
        Get
            Return mvarsHier5T
        End Get
        Set(value As String)
            mvarsHier5T = value
        End Set
    End Property
    Private mvarsHier5N As String
    <Qualevia.Allgemein.DB.IsDBField(IsSecondaryKey:=False, IsRequired:=False, LenText:=50)>
    Public Property sHier5N() As String
        Get
            Return mvarsHier5N
        End Get
        Set(value As String)
            mvarsHier5N = value
        End Set
    End Property
    Private mvarsHier5B As String
    <Qualevia.Allgemein.DB.IsDBField(LenText:=100)>
    Public Property sHier5B() As String
        Get
            Return mvarsHier5B
        End Get
        Set(value As String)
            mvarsHier5B = value
        End Set
    End Property
    ''' <summary>
    ''' From here on, each text property carries only a LenText limit, which is 50 characters for
    ''' all of them except sLVBez at 200.
    ''' </summary>
    Private mvarsDeckblatt As String
    <Qualevia.Allgemein.DB.IsDBField(LenText:=50)>
    Public Property sDeckblatt() As String
        Get
            Return mvarsDeckblatt
        End Get
        Set(value As String)
            mvarsDeckblatt = value
        End Set
    End Property
    Private mvarsZus As String
    <Qualevia.Allgemein.DB.IsDBField(LenText:=50)>
    Public Property sZus() As String
        Get
            Return mvarsZus
        End Get
        Set(value As String)
            mvarsZus = value
        End Set
    End Property
    Private mvarsSeite As String
    <Qualevia.Allgemein.DB.IsDBField(LenText:=50)>
    Public Property sSeite() As String
        Get
            Return mvarsSeite
        End Get
        Set(value As String)
            mvarsSeite = value
        End Set
    End Property
    Private mvarsSeiteD As String
    <Qualevia.Allgemein.DB.IsDBField(LenText:=50)>
    Public Property sSeiteD() As String
        Get
            Return mvarsSeiteD
        End Get
        Set(value As String)
            mvarsSeiteD = value
        End Set
    End Property
    Private mvarsSeiteZ As String
    <Qualevia.Allgemein.DB.IsDBField(LenText:=50)>
    Public Property sSeiteZ() As String
        Get
            Return mvarsSeiteZ
        End Get
        Set(value As String)
            mvarsSeiteZ = value
        End Set
    End Property
    Private mvarsLV As String
    <Qualevia.Allgemein.DB.IsDBField(LenText:=50)>
    Public Property sLV() As String
        Get
            Return mvarsLV
        End Get
        Set(value As String)
            mvarsLV = value
        End Set
    End Property
    Private mvarsLVBez As String
    ''' <summary>
    ''' At 200 characters this is the longest text limit in the class, four times the 50 used by its
    ''' neighbours.
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBField(LenText:=200)>
    Public Property sLVBez() As String
        Get
            Return mvarsLVBez
        End Get
        Set(value As String)
            mvarsLVBez = value
        End Set
    End Property
    ''' <summary>
    ''' The backing field's name differs from the property name sSeitenanzahl, so a search for
    ''' either name finds only one half of the pair.
    ''' </summary>
    Private mvarsSeitAnz As String
    <Qualevia.Allgemein.DB.IsDBField(LenText:=50)>
    Public Property sSeitenanzahl() As String
        Get
            Return mvarsSeitAnz
        End Get
        Set(value As String)
            mvarsSeitAnz = value
        End Set
    End Property
End Class
