' Maps one row of the Ele_Inhalte table in the ELKAT.BP3DB file to a typed object for the
' SingleDBObj base class, which gets the table name and database path from the two overridden
' properties. The path is built once per process from the shared WinPfad prefix plus the fixed
' file name, and each instance may then be pointed elsewhere through FullDatabaseName. The
' attributed auto-properties describe the columns, and their attribute arguments carry text
' lengths and key flags.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()> _
Public Class cBaseEle_Inhalte
    Inherits Qualevia.Allgemein.DB.SingleDBObj
    '           ========== Datenbankbezogende Programmteile

    '           Datenbankbezogene Konstanten
    Private Shared _WinPfad As String = WinPfad("ELEMENTE", False)

    Private Const databaseName As String = "ELKAT.BP3DB"
    Private Const tabName As String = "Ele_Inhalte"

    '           Datenbankbezogene Variablen
    Private mvarFullDatabaseName As String

    '           Konstruktor der Klasse
    '           ----------------------
    Public Sub New()
        ' The file name is appended with no separator, so the prefix must already end with one.
        mvarFullDatabaseName = _WinPfad + databaseName
    End Sub


    '           Abstrakte Eigenschaften, die implementiert werden müssen!
    '           ---------------------------------------------------------
    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(ByVal value As String)
            ' The comparison only skips an identical assignment; a different value redirects just
            ' this instance, and other instances keep the default path.
            If mvarFullDatabaseName <> value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName() As String
        Get
            TabellenName = tabName
        End Get
    End Property

    '           Eigenschaften
    '           =============
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> _
    Public Property Inh_ID() As Integer

    <IsDBField(LenText:=50)> _
    Public Property Inh_ParentEleNr() As String

    <IsDBField(LenText:=50)> _
    Public Property Inh_ChildNr() As String

    <IsDBField()> _
    Public Property Inh_Preis() As Decimal

    <IsDBField(LenText:=3)> _
    Public Property Inh_PosStatus() As String

    <IsDBField()> _
    Public Property Inh_M_Faktor() As Double

    <IsDBField()> _
    Public Property Inh_P_Faktor() As Double

    <IsDBField(LenText:=10)> _
    Public Property Inh_KG() As String

    <IsDBField()> _
    Public Property Inh_GesPreis() As Decimal

    <IsDBField(LenText:=20)> _
    Public Property Inh_GarlevikKZ() As String

    <IsDBField()> _
    Public Property Inh_DetailID() As Integer

    <IsDBField()> _
    Public Property Inh_Sortnumber() As Integer

    <IsDBField(LenText:=1)> _
    Public Property Inh_M_MassenKZ() As String

    <IsDBField(LenText:=1)> _
    Public Property Inh_P_MassenKZ() As String

    <IsDBField()> _
    Public Property Inh_PreisSpalte() As Integer

    <IsDBField()> _
    Public Property Aktualisierung() As Date

    <IsDBField()> _
    Public Property LastUser() As Integer

    <IsDBField()> _
    Public Property VID() As Integer

    ''' <summary>
    ''' Inh_KG06 has the same 10-character limit as Inh_KG.
    ''' </summary>
    <IsDBField(LenText:=10)> _
    Public Property Inh_KG06() As String
End Class
