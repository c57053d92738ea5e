''' <summary>
''' Holds one row of tblLeistMeld as typed properties, each backed by a private field and tagged
''' with IsDBField metadata. The class ties itself to SingleDBObj through the FullDatabaseName and
''' TabellenName overrides. lID is declared as the auto-incremented primary key and sKG as a
''' required secondary key. The remaining members carry either a text length or no attribute
''' arguments at all, and every setter stores values as given.
''' </summary>
<Qualevia.Allgemein.DB.IsSingleDBObj()>
Public Class cBasetblLeistMeld
    Inherits Qualevia.Allgemein.DB.SingleDBObj
    Private Const tabName As String = "tblLeistMeld"

    Private mvarFullDatabaseName As String
    Public Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(value As String)
            ' VB compares Nothing and "" as equal here, so assigning an empty string to a
            ' still-unset name leaves it Nothing.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            Return tabName
        End Get
    End Property
    Private mvarlID As Integer
    <Qualevia.Allgemein.DB.IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property lID() As Integer
        Get
            Return mvarlID
        End Get
        Set(value As Integer)
            mvarlID = value
        End Set
    End Property
    Private mvarlIDAuftrag As Integer
    ''' <summary>
    ''' This IsDBField has no arguments, so no key, required or length settings are given for
    ''' lIDAuftrag. It reads 0 until set.
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property lIDAuftrag() As Integer
        Get
            Return mvarlIDAuftrag
        End Get
        Set(value As Integer)
            mvarlIDAuftrag = value
        End Set
    End Property
    Private mvarsHeader As String
    <Qualevia.Allgemein.DB.IsDBField(LenText:=50)>
    Public Property sHeader() As String
        Get
            Return mvarsHeader
        End Get
        Set(value As String)
            mvarsHeader = value
        End Set
    End Property
    Private mvarsKG As String
    ''' <summary>
    ''' sKG is the only member in this class marked both secondary key and required. It starts as
    ''' Nothing, so a new instance holds no value in it until one is assigned.
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=50)>
    Public Property sKG() As String
        Get
            Return mvarsKG
        End Get
        Set(value As String)
            mvarsKG = value
        End Set
    End Property
    Private mvarsKGText As String
    <Qualevia.Allgemein.DB.IsDBField(LenText:=50)>
    Public Property sKGText() As String
        Get
            Return mvarsKGText
        End Get
        Set(value As String)
            mvarsKGText = value
        End Set
    End Property
    ''' <summary>
    ''' Decimal keeps base-10 fractions such as 0.1 exact, which binary Single or Double values
    ''' cannot.
    ''' </summary>
    Private mvarcyBudget As Decimal
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property cyBudget() As Decimal
        Get
            Return mvarcyBudget
        End Get
        Set(value As Decimal)
            mvarcyBudget = value
        End Set
    End Property
    Private mvarsPA As String
    <Qualevia.Allgemein.DB.IsDBField(LenText:=50)>
    Public Property sPA() As String
        Get
            Return mvarsPA
        End Get
        Set(value As String)
            mvarsPA = value
        End Set
    End Property
    Private mvarcyAktKos As Decimal
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property cyAktKos() As Decimal
        Get
            Return mvarcyAktKos
        End Get
        Set(value As Decimal)
            mvarcyAktKos = value
        End Set
    End Property
    ''' <summary>
    ''' Short limits this member to -32768 through 32767. Converting a larger Integer such as 40000
    ''' with CShort or an implicit conversion throws OverflowException.
    ''' </summary>
    Private mvarnASasProz As Short
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property nASasProz() As Short
        Get
            Return mvarnASasProz
        End Get
        Set(value As Short)
            mvarnASasProz = value
        End Set
    End Property
    Private mvarcyASStand As Decimal
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property cyASStand() As Decimal
        Get
            Return mvarcyASStand
        End Get
        Set(value As Decimal)
            mvarcyASStand = value
        End Set
    End Property
    Private mvarcyAGKosten As Decimal
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property cyAGKosten() As Decimal
        Get
            Return mvarcyAGKosten
        End Get
        Set(value As Decimal)
            mvarcyAGKosten = value
        End Set
    End Property
End Class
