Imports Qualevia.Allgemein.DB

''' <summary>
''' Maps one row of table Kalk_Ele of an element calculation of the former version 4.x
''' (KALKULATION\&lt;ProNr&gt;.BP3EK): an element (BechKZ "E"), position ("P"), heading ("T"), work
''' package ("HA_") or building part ("HB_") of the calculation KalkulationsID. HierKey names the
''' row, HierParentKey its parent ("PRJ" &amp; ProNr at the top); Sortnumber orders the rows of one
''' parent. The caller gives the file through FullDatabaseName.
''' </summary>
<IsSingleDBObj()>
Public Class cBaseKalk_Ele
    Inherits SingleDBObj

    Private Const tabName As String = "Kalk_Ele"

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

    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True)> Public Property ID() As Integer
    <IsDBField(IsSecondaryKey:=True)> Public Property KalkulationsID() As Integer
    <IsDBField(IsSecondaryKey:=True, LenText:=50)> Public Property HierKey() As String
    <IsDBField(LenText:=50)> Public Property HierParentKey() As String
    <IsDBField()> Public Property Sortnumber() As Double
    <IsDBField(LenText:=10)> Public Property BechKZ() As String
    <IsDBField(LenText:=50)> Public Property ElementTyp() As String
    <IsDBField(LenText:=50)> Public Property Nummer() As String
    <IsDBField(LenText:=255)> Public Property Kurztext() As String
    <IsDBField(IsBLOB:=True)> Public Property Komplexbeschreibung() As Byte()
    <IsDBField(IsBLOB:=True)> Public Property HinweisText() As Byte()
    <IsDBField(IsBLOB:=True)> Public Property PreisHinweis() As Byte()
    <IsDBField(LenText:=20)> Public Property Einheit() As String
    <IsDBField()> Public Property Menge() As Double
    <IsDBField()> Public Property M_Faktor() As Double
    <IsDBField()> Public Property P_Faktor() As Double
    <IsDBField(LenText:=1)> Public Property M_MassenKZ() As String
    <IsDBField()> Public Property Preis() As Decimal
    <IsDBField()> Public Property VonPreis() As Decimal
    <IsDBField()> Public Property MittelPreis() As Decimal
    <IsDBField()> Public Property BisPreis() As Decimal
    <IsDBField()> Public Property PreisSpalte() As Short
    <IsDBField(LenText:=20)> Public Property PosStatus() As String
    <IsDBField()> Public Property Zeitwert() As Double
    <IsDBField(LenText:=20)> Public Property Bereich() As String
    <IsDBField(LenText:=255)> Public Property Stammkennung() As String
    <IsDBField(LenText:=255)> Public Property StlbBauIdent() As String
    <IsDBField(LenText:=255)> Public Property StlbBauIdentZUSATZ() As String
    <IsDBField(LenText:=50)> Public Property StmKey() As String
    <IsDBField(LenText:=20)> Public Property StmLBNr() As String
    <IsDBField()> Public Property StmPosID() As Integer
    <IsDBField()> Public Property StmSelektion() As Double
    <IsDBField(LenText:=50)> Public Property StmTextQuelle() As String
    <IsDBField(LenText:=50)> Public Property KG276() As String
    <IsDBField(LenText:=50)> Public Property KG276_06() As String
    <IsDBField(LenText:=50)> Public Property KG276alt() As String
End Class
