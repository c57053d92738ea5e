' Describes one row of TabMasInfo as a SingleDBObj. Apart from the fixed TabellenName and the
' settable FullDatabaseName, its members are IsDBField-tagged properties, most of them Boolean
' MasRund_ flags.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()> Public Class cBaseTabMasInfo
    Inherits SingleDBObj

    Private Const tabName As String = "TabMasInfo"

#Region "Properties"
    Private mvarFullDatabaseName As String
    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
            ' The guard only skips a redundant write. After any assignment the stored value
            ' matches what a plain assignment would give, except that "" never replaces Nothing.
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
''' <summary>
''' MaxAdrNr and DBExtension both carry the primary and secondary key flags, so the key spans these
''' two text properties rather than an auto-increment number.
''' </summary>
<IsDBField(IsPrimeryKey:=True, IsSecondaryKey:=True, IsRequired:=True, LenText:=12)> Public Property MaxAdrNr As String
<IsDBField()> Public Property Aktualisierung As DateTime
<IsDBField(DefaultValue:=0)> Public Property LastUser As Integer
<IsDBField()> Public Property VID As Integer
<IsDBField()> Public Property MasRund_LV As Boolean
<IsDBField()> Public Property MasRund_RP As Boolean
<IsDBField()> Public Property MasRund_RPA As Boolean
<IsDBField()> Public Property MasRund_EKM As Boolean
<IsDBField()> Public Property MasRund_EKF As Boolean
<IsDBField()> Public Property MasRund_RB_F As Boolean
<IsDBField()> Public Property MasRund_RB_P As Boolean
<IsDBField(LenText:=6)> Public Property MaxREBAdrProLV As String
<IsDBField()> Public Property MasRund_KSDETAIL As Boolean
<IsDBField()> Public Property MasRund_KSPARAM As Boolean
<IsDBField(IsPrimeryKey:=True, IsSecondaryKey:=True, IsRequired:=True, LenText:=10)> Public Property DBExtension As String
<IsDBField()> Public Property MasRund_KSELEFAKTOR As Boolean
#End Region

End Class
