Imports Qualevia.Allgemein.DB

''' <summary>
''' Maps one row of the "Beschriftung" table to an object for the SingleDBObj base. It has the same
''' columns as the "Ausgaben" mapping, plus a FormName column. Column lengths and key roles come
''' from the IsDBField attributes on the properties, and the base class reads those attributes.
''' </summary>
<IsSingleDBObj()> Public Class cBaseBeschriftung
    Inherits SingleDBObj

    ''' <summary>
    ''' The fixed table name is what TabellenName reports for every instance.
    ''' </summary>
    Const tabName As String = "Beschriftung"
    ''' <summary>
    ''' Empty until a caller assigns it through FullDatabaseName.
    ''' </summary>
    Private mvarFullDatabaseName As String = ""

    Private mvarID As Integer  '      Feld-ID: ID           TempID: 1
    Private mvarOriginal As String  '      Feld-ID: Original           TempID: 2
    Private mvarFormName As String  '      Feld-ID: FormName           TempID: 3
    Private mvarApplicationName As String  '      Feld-ID: ApplicationName           TempID: 4
    Private mvarUebersetzt2 As String  '      Feld-ID: Uebersetzt           TempID: 5
    Private mvarAktualisierung As Date  '      Feld-ID: Aktualisierung           TempID: 6
    Private mvarUebersetzt3 As String  '      Feld-ID: Uebersetzt           TempID: 7
    Private mvarUebersetzt4 As String  '      Feld-ID: Uebersetzt           TempID: 8

    Public Overrides Property FullDatabaseName As String
        Get
            Return Me.mvarFullDatabaseName
        End Get
        Set(value As String)
            ' Returning early on an equal value leaves the state unchanged, just as the assignment
            ' would.
            If Me.mvarFullDatabaseName = value Then Return
            Me.mvarFullDatabaseName = value
        End Set
    End Property
    Public Overrides ReadOnly Property TabellenName As String
        Get
            Return tabName
        End Get
    End Property

    ''' <summary>
    ''' ID is declared as required, primary key and auto-increment.
    ''' </summary>
    <IsDBField(IsRequired:=True, IsPrimeryKey:=True, IsAutoIncrement:=True)> Public Property ID() As Integer  '      Feld-ID: ID           TempID: 1
        Get
            Return mvarID
        End Get
        Set(ByVal Value As Integer)     '      Feld-ID: ID           TempID: 1

            mvarID = Value
        End Set
    End Property
    ''' <summary>
    ''' Original is the required secondary key with up to 254 characters.
    ''' </summary>
    <IsDBField(LenText:=254, IsRequired:=True, IsSecondaryKey:=True)> Public Property Original() As String  '      Feld-ID: Original           TempID: 2
        Get
            Return mvarOriginal
        End Get
        Set(ByVal Value As String)     '      Feld-ID: Original           TempID: 2

            mvarOriginal = Value
        End Set
    End Property
    ''' <summary>
    ''' FormName allows at most 30 characters, and it is not declared required.
    ''' </summary>
    <IsDBField(LenText:=30)> Public Property FormName() As String  '      Feld-ID: FormName           TempID: 3
        Get
            Return mvarFormName
        End Get
        Set(ByVal Value As String)     '      Feld-ID: FormName           TempID: 3

            mvarFormName = Value
        End Set
    End Property
    ''' <summary>
    ''' In this table ApplicationName allows 30 characters, unlike the 50 declared in the "Ausgaben"
    ''' mapping.
    ''' </summary>
    <IsDBField(LenText:=30)> Public Property ApplicationName() As String  '      Feld-ID: ApplicationName           TempID: 4
        Get
            Return mvarApplicationName
        End Get
        Set(ByVal Value As String)     '      Feld-ID: ApplicationName           TempID: 4

            mvarApplicationName = Value
        End Set
    End Property
    ''' <summary>
    ''' The three Uebersetzt properties each allow 254 characters. Only their TempID numbers differ.
    ''' </summary>
    <IsDBField(LenText:=254)> Public Property Uebersetzt2() As String  '      Feld-ID: Uebersetzt           TempID: 5
        Get
            Return mvarUebersetzt2
        End Get
        Set(ByVal Value As String)     '      Feld-ID: Uebersetzt           TempID: 5

            mvarUebersetzt2 = Value
        End Set
    End Property
    ''' <summary>
    ''' Declared without length or key flags, since it holds a date.
    ''' </summary>
    <IsDBField()> Public Property Aktualisierung() As System.DateTime  '      Feld-ID: Aktualisierung           TempID: 6
        Get
            Return mvarAktualisierung
        End Get
        Set(ByVal Value As System.DateTime)     '      Feld-ID: Aktualisierung           TempID: 6

            mvarAktualisierung = Value
        End Set
    End Property
    <IsDBField(LenText:=254)> Public Property Uebersetzt3() As String  '      Feld-ID: Uebersetzt           TempID: 7
        Get
            Return mvarUebersetzt3
        End Get
        Set(ByVal Value As String)     '      Feld-ID: Uebersetzt           TempID: 7

            mvarUebersetzt3 = Value
        End Set
    End Property
    <IsDBField(LenText:=254)> Public Property Uebersetzt4() As String  '      Feld-ID: Uebersetzt           TempID: 8
        Get
            Return mvarUebersetzt4
        End Get
        Set(ByVal Value As String)     '      Feld-ID: Uebersetzt           TempID: 8

            mvarUebersetzt4 = Value
        End Set
    End Property

       
End Class
