Imports Qualevia.Allgemein.DB

''' <summary>
''' Maps table LBInfo of a master-text LB file: the one header row of the LB, with its name, its
''' currency, the price column to use (PreisSpalte) and the names of the price parts.
''' </summary>
<IsSingleDBObj()> _
Public Class cBaseLBInfo
    Inherits Qualevia.Allgemein.DB.SingleDBObj

    ''' <summary>
    ''' Returned by TabellenName; names the table in the LB file that this class reads and writes.
    ''' </summary>
    Private Const tabName As String = "LBInfo"

    ''' <summary>
    ''' Backing field for FullDatabaseName, set per instance, so several objects can each point to a
    ''' different LB file.
    ''' </summary>
    Private mvarFullDatabaseName As String

    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            mvarFullDatabaseName = value
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            TabellenName = tabName
        End Get
    End Property

    ''' <summary>
    ''' Key that the database fills on insert (auto-increment), so it is not assigned when a row is
    ''' created.
    ''' </summary>
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> _
    Public Property ID() As Integer

    <IsDBField(LenText:=255)> _
    Public Property LBBezeichnung() As String

    <IsDBField(LenText:=10)> _
    Public Property Version() As String

    <IsDBField()> _
    Public Property AnlageDatum() As Date

    <IsDBField()> _
    Public Property MitAKS() As Short

    ''' <summary>
    ''' The number of the price column the LB uses; it is a Short, like SpaltenNummer in Preise and
    ''' PreisNamen, so the values can be compared directly.
    ''' </summary>
    <IsDBField()> _
    Public Property PreisSpalte() As Short

    <IsDBField()> _
    Public Property SatzlockKZ() As Short

    <IsDBField(LenText:=10)> _
    Public Property LbWaehrung() As String

    ''' <summary>
    ''' Preis1Bez to Preis7Bez hold the names of price parts 1 to 7, each at most 50 characters
    ''' (LenText).
    ''' </summary>
    <IsDBField(LenText:=50)> _
    Public Property Preis1Bez() As String

    <IsDBField(LenText:=50)> _
    Public Property Preis2Bez() As String

    <IsDBField(LenText:=50)> _
    Public Property Preis3Bez() As String

    <IsDBField(LenText:=50)> _
    Public Property Preis4Bez() As String

    <IsDBField(LenText:=50)> _
    Public Property Preis5Bez() As String

    <IsDBField(LenText:=50)> _
    Public Property Preis6Bez() As String

    <IsDBField(LenText:=50)> _
    Public Property Preis7Bez() As String

    <IsDBField(LenText:=255)> _
    Public Property CDInfo() As String

    ''' <summary>
    ''' Stored as a BLOB of raw bytes; this class does not decode it into text.
    ''' </summary>
    <IsDBField(IsBLOB:=True)> _
    Public Property Hinweistext() As Byte()

    <IsDBField()> _
    Public Property Aktualisierung() As Date
End Class
