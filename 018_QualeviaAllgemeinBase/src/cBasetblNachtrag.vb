''' <summary>
''' Holds one row of tblNachtrag as typed properties, each backed by a private field and tagged with
''' IsDBField metadata. The class ties itself to SingleDBObj through the FullDatabaseName and
''' TabellenName overrides. lIDAuf and nNachtragNr are both marked secondary key and required.
''' lIDNach is the auto-incremented primary key, declared in the middle of the member list rather
''' than first. Amounts prefixed cy are Decimal and members prefixed sg are Single. No member is
''' computed from another, so any relation among the amounts must be kept by the caller.
''' </summary>
<Qualevia.Allgemein.DB.IsSingleDBObj()>
Public Class cBasetblNachtrag
    Inherits Qualevia.Allgemein.DB.SingleDBObj

    ''' <summary>
    ''' TabellenName returns this constant for every instance.
    ''' </summary>
    Private Const tabName As String = "tblNachtrag"
    Private mvarFullDatabaseName As String
    Public Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(value As String)
            ' VB treats Nothing and "" as equal in this comparison, so assigning an empty string
            ' while the field is still Nothing keeps it Nothing.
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


    Private mvarlIDAuf As Integer
    <Qualevia.Allgemein.DB.IsDBField(IsSecondaryKey:=True, IsRequired:=True)>
    Public Property lIDAuf() As Integer
        Get
            Return mvarlIDAuf
        End Get
        Set(value As Integer)
            mvarlIDAuf = value
        End Set
    End Property
    Private mvarsNachtragBez As String
    <Qualevia.Allgemein.DB.IsDBField(LenText:=50)>
    Public Property sNachtragBez() As String
        Get
            Return mvarsNachtragBez
        End Get
        Set(value As String)
            mvarsNachtragBez = value
        End Set
    End Property
    ''' <summary>
    ''' DatNt and Aktualisierung are DateTime value types, so they can never be Nothing. An unset
    ''' one holds DateTime.MinValue.
    ''' </summary>
    Private mvarDatNt As DateTime
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property DatNt() As DateTime
        Get
            Return mvarDatNt
        End Get
        Set(value As DateTime)
            mvarDatNt = value
        End Set
    End Property

    Private mvarcyNtBetrag As Decimal
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property cyNtBetrag() As Decimal
        Get
            Return mvarcyNtBetrag
        End Get
        Set(value As Decimal)
            mvarcyNtBetrag = value
        End Set
    End Property
    ''' <summary>
    ''' Single is binary floating point with about seven significant digits, so a value like 0.1 is
    ''' stored only approximately. In VB, arithmetic mixing a Single with a Decimal yields a Single.
    ''' Assigning that result back to a Decimal member therefore needs a conversion under Option
    ''' Strict On, and the result carries the Single's rounding.
    ''' </summary>
    Private mvarsgNtMWST As Single
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property sgNtMWST() As Single
        Get
            Return mvarsgNtMWST
        End Get
        Set(value As Single)
            mvarsgNtMWST = value
        End Set
    End Property
    Private mvarcyNtAbgDM As Decimal
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property cyNtAbgDM() As Decimal
        Get
            Return mvarcyNtAbgDM
        End Get
        Set(value As Decimal)
            mvarcyNtAbgDM = value
        End Set
    End Property
    Private mvarsgNtAbg As Single
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property sgNtAbg() As Single
        Get
            Return mvarsgNtAbg
        End Get
        Set(value As Single)
            mvarsgNtAbg = value
        End Set
    End Property
    Private mvarcyNtSkoDM As Decimal
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property cyNtSkoDM() As Decimal
        Get
            Return mvarcyNtSkoDM
        End Get
        Set(value As Decimal)
            mvarcyNtSkoDM = value
        End Set
    End Property
    Private mvarlIDNach As Integer
    ''' <summary>
    ''' This field defaults to 0 until a value is assigned, even though the attribute marks it as
    ''' the auto-incremented key.
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property lIDNach() As Integer
        Get
            Return mvarlIDNach
        End Get
        Set(value As Integer)
            mvarlIDNach = value
        End Set
    End Property
    Private mvarnNachtragNr As Short
    ''' <summary>
    ''' Together with lIDAuf, this is one of the two members marked secondary key and required. As a
    ''' Short it cannot exceed 32767, so CShort(40000) throws OverflowException.
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBField(IsSecondaryKey:=True, IsRequired:=True)>
    Public Property nNachtragNr() As Short
        Get
            Return mvarnNachtragNr
        End Get
        Set(value As Short)
            mvarnNachtragNr = value
        End Set
    End Property
    Private mvarsgNtSko As Single
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property sgNtSko() As Single
        Get
            Return mvarsgNtSko
        End Get
        Set(value As Single)
            mvarsgNtSko = value
        End Set
    End Property
    Private mvarcyNtNetto As Decimal
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property cyNtNetto() As Decimal
        Get
            Return mvarcyNtNetto
        End Get
        Set(value As Decimal)
            mvarcyNtNetto = value
        End Set
    End Property
    Private mvarcyNTMwst As Decimal
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property cyNTMwst() As Decimal
        Get
            Return mvarcyNTMwst
        End Get
        Set(value As Decimal)
            mvarcyNTMwst = value
        End Set
    End Property

    Private mvarlIDBemerkung As Integer
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property lIDBemerkung() As Integer
        Get
            Return mvarlIDBemerkung
        End Get
        Set(value As Integer)
            mvarlIDBemerkung = value
        End Set
    End Property
    Private mvarcyNtBrutto As Decimal
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property cyNtBrutto() As Decimal
        Get
            Return mvarcyNtBrutto
        End Get
        Set(value As Decimal)
            mvarcyNtBrutto = value
        End Set
    End Property
    Private mvarsWaehrung As String
    ''' <summary>
    ''' LenText 3 is the tightest text limit in this class. Like the others, the setter does not
    ''' enforce it, so a longer string is kept as given.
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBField(LenText:=3)>
    Public Property sWaehrung() As String
        Get
            Return mvarsWaehrung
        End Get
        Set(value As String)
            mvarsWaehrung = value
        End Set
    End Property
    ''' <summary>
    ''' bNachAVA and bNachtragExtern are Short, so they accept any value from -32768 to 32767.
    ''' Nothing in this class narrows them to a smaller set.
    ''' </summary>
    Private mvarbNachAVA As Short
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property bNachAVA() As Short
        Get
            Return mvarbNachAVA
        End Get
        Set(value As Short)
            mvarbNachAVA = value
        End Set
    End Property
    Private mvarAktualisierung As DateTime
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property Aktualisierung() As DateTime
        Get
            Return mvarAktualisierung
        End Get
        Set(value As DateTime)
            mvarAktualisierung = value
        End Set
    End Property
    ''' <summary>
    ''' LastUser and VID are plain Integer members with no key flags, and both read 0 until
    ''' assigned.
    ''' </summary>
    Private mvarLastUser As Integer
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property LastUser() As Integer
        Get
            Return mvarLastUser
        End Get
        Set(value As Integer)
            mvarLastUser = value
        End Set
    End Property
    Private mvarVID As Integer
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property VID() As Integer
        Get
            Return mvarVID
        End Get
        Set(value As Integer)
            mvarVID = value
        End Set
    End Property
    Private mvarsGMSNachtrag As String
    ''' <summary>
    ''' sGMSNachtrag declares LenText 25, but like every setter here it stores the string unchanged.
    ''' </summary>
    <Qualevia.Allgemein.DB.IsDBField(LenText:=25)>
    Public Property sGMSNachtrag() As String
        Get
            Return mvarsGMSNachtrag
        End Get
        Set(value As String)
            mvarsGMSNachtrag = value
        End Set
    End Property
    Private mvarbNachtragExtern As Short
    <Qualevia.Allgemein.DB.IsDBField()>
    Public Property bNachtragExtern() As Short
        Get
            Return mvarbNachtragExtern
        End Get
        Set(value As Short)
            mvarbNachtragExtern = value
        End Set
    End Property
End Class
