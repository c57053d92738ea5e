' Maps one row of the LB_Preisteile table as a SingleDBObj record, with every column a public
' property over a private field and marked with IsDBField. Teil_ID is the auto-increment primary
' key, and TabellenName always returns the constant table name. Unlike cBaseLBTabelle there is no
' constructor, so FullDatabaseName starts as Nothing and stays so until a caller assigns the path;
' the class itself never fills it in.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()>
Public Class cBaseLB_Preisteile
    Inherits SingleDBObj


    Const tabName = "LB_Preisteile"

    Private mvarFullDatabaseName As String

    Public Overrides Property FullDatabaseName As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(value As String)
            ' As in cBaseLBTabelle, Nothing and an empty string compare equal here, so setting an
            ' empty string on a new instance leaves the path Nothing.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName As String
        Get
            Return tabName
        End Get
    End Property
    Private mvarTeil_ID As Integer
    ''' <summary>
    ''' Teil_ID is the only key flag in this class; no field here is marked as a secondary key.
    ''' </summary>
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property Teil_ID() As Integer
        Get
            Return mvarTeil_ID
        End Get
        Set(value As Integer)
            mvarTeil_ID = value
        End Set
    End Property
    Private mvarTeil_PosID As Integer
    <IsDBField()>
    Public Property Teil_PosID() As Integer
        Get
            Return mvarTeil_PosID
        End Get
        Set(value As Integer)
            mvarTeil_PosID = value
        End Set
    End Property
    ''' <summary>
    ''' Teil_Nr is a Short, so it holds only -32768 to 32767; a larger value such as 40000 cannot be
    ''' stored and fails on conversion.
    ''' </summary>
    Private mvarTeil_Nr As Short
    <IsDBField()>
    Public Property Teil_Nr() As Short
        Get
            Return mvarTeil_Nr
        End Get
        Set(value As Short)
            mvarTeil_Nr = value
        End Set
    End Property
    Private mvarTeil_Text As String
    ''' <summary>
    ''' Teil_Text, Teil_Formel and Teil_Hinweis share the largest text length in this class, 255
    ''' characters.
    ''' </summary>
    <IsDBField(LenText:=255)>
    Public Property Teil_Text() As String
        Get
            Return mvarTeil_Text
        End Get
        Set(value As String)
            mvarTeil_Text = value
        End Set
    End Property
    Private mvarTeil_Preis As Decimal
    ''' <summary>
    ''' Teil_Preis, Teil_Prozente and Teil_FixPreis are Decimal rather than floating point, so
    ''' values such as 0.1 are held exactly; none of them carries a length or key flag.
    ''' </summary>
    <IsDBField()>
    Public Property Teil_Preis() As Decimal
        Get
            Return mvarTeil_Preis
        End Get
        Set(value As Decimal)
            mvarTeil_Preis = value
        End Set
    End Property
    Private mvarTeil_Prozente As Decimal
    <IsDBField()>
    Public Property Teil_Prozente() As Decimal
        Get
            Return mvarTeil_Prozente
        End Get
        Set(value As Decimal)
            mvarTeil_Prozente = value
        End Set
    End Property
    Private mvarTeil_Formel As String
    <IsDBField(LenText:=255)>
    Public Property Teil_Formel() As String
        Get
            Return mvarTeil_Formel
        End Get
        Set(value As String)
            mvarTeil_Formel = value
        End Set
    End Property
    Private mvarTeil_Hinweis As String
    <IsDBField(LenText:=255)>
    Public Property Teil_Hinweis() As String
        Get
            Return mvarTeil_Hinweis
        End Get
        Set(value As String)
            mvarTeil_Hinweis = value
        End Set
    End Property
    Private mvarTeil_ZeilenNr As Integer
    <IsDBField()>
    Public Property Teil_ZeilenNr() As Integer
        Get
            Return mvarTeil_ZeilenNr
        End Get
        Set(value As Integer)
            mvarTeil_ZeilenNr = value
        End Set
    End Property
    Private mvarTeil_Hauptanteil As Boolean
    ''' <summary>
    ''' Teil_Hauptanteil is a plain Boolean, so a new instance holds False until it is set.
    ''' </summary>
    <IsDBField()>
    Public Property Teil_Hauptanteil() As Boolean
        Get
            Return mvarTeil_Hauptanteil
        End Get
        Set(value As Boolean)
            mvarTeil_Hauptanteil = value
        End Set
    End Property
    Private mvarTeil_Preisspalte As Integer
    <IsDBField()>
    Public Property Teil_Preisspalte() As Integer
        Get
            Return mvarTeil_Preisspalte
        End Get
        Set(value As Integer)
            mvarTeil_Preisspalte = value
        End Set
    End Property

    Private mvarAktualisierung As Date
    ''' <summary>
    ''' Aktualisierung is a Date; a new instance holds Date.MinValue until it is assigned.
    ''' </summary>
    <IsDBField()>
    Public Property Aktualisierung() As Date
        Get
            Return mvarAktualisierung
        End Get
        Set(value As Date)
            mvarAktualisierung = value
        End Set
    End Property
    Private mvarLastUser As Integer
    <IsDBField()>
    Public Property LastUser() As Integer
        Get
            Return mvarLastUser
        End Get
        Set(value As Integer)
            mvarLastUser = value
        End Set
    End Property
    Private mvarVID As Integer
    <IsDBField()>
    Public Property VID() As Integer
        Get
            Return mvarVID
        End Get
        Set(value As Integer)
            mvarVID = value
        End Set
    End Property
    Private mvarTeil_Operator As String
    ''' <summary>
    ''' Teil_Operator is limited to one character, but the setter stores any string, so a longer
    ''' value exceeds the declared length without being rejected here.
    ''' </summary>
    <IsDBField(LenText:=1)>
    Public Property Teil_Operator() As String
        Get
            Return mvarTeil_Operator
        End Get
        Set(value As String)
            mvarTeil_Operator = value
        End Set
    End Property
    Private mvarTeil_Dimension As String
    ''' <summary>
    ''' Teil_Dimension allows up to 6 characters; like the other column setters, it stores the value
    ''' without trimming it or checking it against LenText.
    ''' </summary>
    <IsDBField(LenText:=6)>
    Public Property Teil_Dimension() As String
        Get
            Return mvarTeil_Dimension
        End Get
        Set(value As String)
            mvarTeil_Dimension = value
        End Set
    End Property
    Private mvarTeil_FixPreis As Decimal
    <IsDBField()>
    Public Property Teil_FixPreis() As Decimal
        Get
            Return mvarTeil_FixPreis
        End Get
        Set(value As Decimal)
            mvarTeil_FixPreis = value
        End Set
    End Property

    Private mvarTeil_FixPreisID As Integer
    <IsDBField()>
    Public Property Teil_FixPreisID() As Integer
        Get
            Return mvarTeil_FixPreisID
        End Get
        Set(value As Integer)
            mvarTeil_FixPreisID = value
        End Set
    End Property
    Private mvarTeil_EAN_Nr_DN As String
    ''' <summary>
    ''' The four fields ending in _DN form their own group: an EAN number of up to 18 characters, a
    ''' file name of up to 8, an extension of up to 5, and an Integer ID.
    ''' </summary>
    <IsDBField(LenText:=18)>
    Public Property Teil_EAN_Nr_DN() As String
        Get
            Return mvarTeil_EAN_Nr_DN
        End Get
        Set(value As String)
            mvarTeil_EAN_Nr_DN = value
        End Set
    End Property
    Private mvarTeil_Dateiname_DN As String
    <IsDBField(LenText:=8)>
    Public Property Teil_Dateiname_DN() As String
        Get
            Return mvarTeil_Dateiname_DN
        End Get
        Set(value As String)
            mvarTeil_Dateiname_DN = value
        End Set
    End Property
    Private mvarTeil_Extension_DN As String
    <IsDBField(LenText:=5)>
    Public Property Teil_Extension_DN() As String
        Get
            Return mvarTeil_Extension_DN
        End Get
        Set(value As String)
            mvarTeil_Extension_DN = value
        End Set
    End Property
    Private mvarTeil_ID_DN As Integer
    ''' <summary>
    ''' Teil_ID_DN is a plain Integer field, separate from Teil_ID, and carries no key or
    ''' auto-increment flag.
    ''' </summary>
    <IsDBField()>
    Public Property Teil_ID_DN() As Integer
        Get
            Return mvarTeil_ID_DN
        End Get
        Set(value As Integer)
            mvarTeil_ID_DN = value
        End Set
    End Property
End Class
