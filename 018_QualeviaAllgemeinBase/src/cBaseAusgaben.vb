' Maps one row of the "Ausgaben" table to an object for the SingleDBObj base. Each row holds an
' original text, up to three further text columns named Uebersetzt, the owning application's name
' and a date. The IsDBField attributes declare each column's length, key role and whether it is
' required.
Imports Qualevia.Allgemein.DB
<IsSingleDBObj()> Public Class cBaseAusgaben
    Inherits SingleDBObj

    ''' <summary>
    ''' Returned by TabellenName, so every instance names the same table.
    ''' </summary>
    Const tabName As String = "Ausgaben"
    ''' <summary>
    ''' Starts empty and is set from outside through FullDatabaseName.
    ''' </summary>
    Private mvarFullDatabaseName As String = ""
    Private mvarID As Integer  '      Feld-ID: ID           TempID: 1
    Private mvarOriginal As String  '      Feld-ID: Original           TempID: 2
    Private mvarUebersetzt2 As String  '      Feld-ID: Uebersetzt           TempID: 3
    Private mvarApplicationName As String  '      Feld-ID: ApplicationName           TempID: 4
    Private mvarAktualisierung As Date  '      Feld-ID: Aktualisierung           TempID: 5
    Private mvarUebersetzt3 As String  '      Feld-ID: Uebersetzt           TempID: 6
    Private mvarUebersetzt4 As String  '      Feld-ID: Uebersetzt           TempID: 7
    Public Overrides Property FullDatabaseName As String
        Get
            Return Me.mvarFullDatabaseName
        End Get
        Set(value As String)
            ' Setting the same value again is skipped. Either way, the stored value ends up equal
            ' to value.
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
    ''' ID is declared as the required, auto-increment primary key.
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
    ''' Original is required, up to 254 characters, and marked as secondary key.
    ''' </summary>
    <IsDBField(LenText:=254, IsRequired:=True, IsSecondaryKey:=True)> Public Property Original() As String  '      Feld-ID: Original           TempID: 2
        Get
            Return mvarOriginal
        End Get
        Set(ByVal Value As String)     '      Feld-ID: Original           TempID: 2
            mvarOriginal = Value
        End Set
    End Property
    <IsDBField(LenText:=254)> Public Property Uebersetzt2() As String  '      Feld-ID: Uebersetzt           TempID: 3
        Get
            Return mvarUebersetzt2
        End Get
        Set(ByVal Value As String)     '      Feld-ID: Uebersetzt           TempID: 3
            mvarUebersetzt2 = Value
        End Set
    End Property
    ''' <summary>
    ''' ApplicationName is declared here with at most 50 characters.
    ''' </summary>
    <IsDBField(LenText:=50)> Public Property ApplicationName() As String  '      Feld-ID: ApplicationName           TempID: 4
        Get
            Return mvarApplicationName
        End Get
        Set(ByVal Value As String)     '      Feld-ID: ApplicationName           TempID: 4
            mvarApplicationName = Value
        End Set
    End Property
    ''' <summary>
    ''' No length is given, as the column holds a date.
    ''' </summary>
    <IsDBField()> Public Property Aktualisierung() As System.DateTime  '      Feld-ID: Aktualisierung           TempID: 5
        Get
            Return mvarAktualisierung
        End Get
        Set(ByVal Value As System.DateTime)     '      Feld-ID: Aktualisierung           TempID: 5
            mvarAktualisierung = Value
        End Set
    End Property
    <IsDBField(LenText:=254)> Public Property Uebersetzt3() As String  '      Feld-ID: Uebersetzt           TempID: 6
        Get
            Return mvarUebersetzt3
        End Get
        Set(ByVal Value As String)     '      Feld-ID: Uebersetzt           TempID: 6
            mvarUebersetzt3 = Value
        End Set
    End Property
    <IsDBField(LenText:=254)> Public Property Uebersetzt4() As String  '      Feld-ID: Uebersetzt           TempID: 7
        Get
            Return mvarUebersetzt4
        End Get
        Set(ByVal Value As String)     '      Feld-ID: Uebersetzt           TempID: 7
            mvarUebersetzt4 = Value
        End Set
    End Property
End Class
