' Describes one row of TabMassen as a SingleDBObj. TabellenName returns tabName, FullDatabaseName
' is a plain settable string, and every other property is tagged with IsDBField metadata. The
' primary key IdMas is auto-increment. KennVon, IdVon and MasZl are declared as a required
' secondary key, with KennVon and IdVon typed and sized as in the class for TabMasHead.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()> Public Class cBaseTabMassen
    Inherits SingleDBObj

    Private Const tabName As String = "TabMassen"

#Region "Properties"
    Private mvarFullDatabaseName As String
    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
            If Not mvarFullDatabaseName = value Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property
    Public Overrides ReadOnly Property TabellenName() As String
        Get
            TabellenName = tabName
        End Get
    End Property

<IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> Public Property IdMas As Integer

<IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=20)> Public Property KennVon As String
<IsDBField(IsSecondaryKey:=True, IsRequired:=True)> Public Property IdVon As Integer
''' <summary>
''' MasZl is the third required part of the secondary key, after KennVon and IdVon.
''' </summary>
<IsDBField(IsSecondaryKey:=True, IsRequired:=True)> Public Property MasZl As Integer

<IsDBField()> Public Property ZlSum As Double
<IsDBField()> Public Property RechenText As String
<IsDBField(DefaultValue:=0)> Public Property IdFormel1 As Integer
<IsDBField(LenText:=25)> Public Property sSplit1 As String
<IsDBField(LenText:=25)> Public Property sSplit2 As String
<IsDBField(LenText:=25)> Public Property sSplit3 As String
''' <summary>
''' GP is the only Decimal property here, and its default of 0 is given as an integer literal in the
''' attribute.
''' </summary>
<IsDBField(DefaultValue:=0)> Public Property GP As Decimal
<IsDBField(DefaultValue:=0)> Public Property IdDigi As Integer
<IsDBField(DefaultValue:=0)> Public Property IdRbPos As Integer
''' <summary>
''' IsBLOB marks this Byte array as binary data rather than text, and it declares no LenText.
''' </summary>
<IsDBField(IsBLOB:=True)> Public Property MasBinary As Byte()

<IsDBField(LenText:=255)> Public Property ZlKenn As String
<IsDBField(DefaultValue:=0)> Public Property ZlFaktor As Double
<IsDBField(LenText:=20)> Public Property BlattNr As String
<IsDBField(LenText:=50)> Public Property KZ As String
<IsDBField(LenText:=12)> Public Property MasAdr As String
<IsDBField()> Public Property MasAdrUsed As Boolean
<IsDBField()> Public Property MasAdrHas As Boolean
<IsDBField()> Public Property Aktualisierung As DateTime
<IsDBField(DefaultValue:=0)> Public Property LastUser As Integer
<IsDBField()> Public Property VID As Integer
<IsDBField(DefaultValue:=0)> Public Property LV_ZlSum As Double
<IsDBField(LenText:=56)> Public Property Erlaeuterung As String
<IsDBField()> Public Property AdrInfo As String
<IsDBField()> Public Property CadInfo As String

#End Region

End Class
