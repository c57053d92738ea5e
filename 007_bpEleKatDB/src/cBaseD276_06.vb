' Maps one row of D276_06 through the IsDBField attributes on its auto-properties: a
' seven-character DINNummer, a 50-character Bezeichnung, six 8-character Preis texts, six
' 4-character Datum texts, MWSt as Double, and ID, Aktualisierung and LastUser. The database path
' is built per instance from a shared SYSTEM folder that is looked up once.
Imports Qualevia.Allgemein.DB


''' <summary>
''' Row of table D276_06 in DPOOL.BP3DB in the SYSTEM folder. cBaseD276_18 declares the same fields
''' for the same file.
''' </summary>
<IsSingleDBObj()> Public Class cBaseD276_06
    Inherits SingleDBObj

    ''' <summary>
    ''' Computed once when the type is first used; a missing SYSTEM entry shows WinPfad's message
    ''' then and leaves the path as the bare "DPOOL.BP3DB".
    ''' </summary>
    Private Shared _WinPfad As String = WinPfad("SYSTEM")
    Const databaseName As String = "DPOOL.BP3DB"
    Const tabName As String = "D276_06"
    Dim mvarFullDatabaseName As String = _WinPfad & databaseName

    Overrides Property FullDatabaseName() As String
        Get
            Return mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            If (Me.mvarFullDatabaseName <> value) Then
                Me.mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            Return tabName
        End Get
    End Property

    <IsDBField(lenText:=7)> Public Property DINNummer As String

    <IsDBField(lenText:=50)> Public Property Bezeichnung As String

    <IsDBField(lenText:=8)> Public Property Preis0 As String

    <IsDBField(lenText:=8)> Public Property Preis1 As String

    <IsDBField(lenText:=8)> Public Property Preis2 As String

    <IsDBField(lenText:=8)> Public Property Preis3 As String

    <IsDBField(lenText:=8)> Public Property Preis4 As String

    <IsDBField(lenText:=8)> Public Property Preis5 As String

    <IsDBField(lenText:=4)> Public Property Datum0 As String

    <IsDBField(lenText:=4)> Public Property Datum1 As String

    <IsDBField(lenText:=4)> Public Property Datum2 As String

    <IsDBField(lenText:=4)> Public Property Datum3 As String

    <IsDBField(lenText:=4)> Public Property Datum4 As String

    <IsDBField(lenText:=4)> Public Property Datum5 As String

    <IsDBField()> Public Property MWSt As Double

    ''' <summary>
    ''' ID is the auto-incremented primary key and the only field marked required.
    ''' </summary>
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> Public Property ID As Integer

    <IsDBField()> Public Property Aktualisierung As DateTime

    <IsDBField()> Public Property LastUser As Integer


End Class
