' Describes one row of TabMasHead as a SingleDBObj. TabellenName is fixed to tabName and
' FullDatabaseName can be set by the caller. The IsDBField attributes on the other properties
' declare an auto-increment primary key, IdMasHead, and a secondary key made of KennVon and IdVon.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()> Public Class cBaseTabMasHead
    Inherits SingleDBObj

    Private Const tabName As String = "TabMasHead"

#Region "Properties"
    Private mvarFullDatabaseName As String
    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
            ' Nothing and "" compare equal here, so assigning an empty string to an unset field is
            ' skipped.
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
<IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> Public Property IdMasHead As Integer
<IsDBField()> Public Property SatzLockKZ As Short

''' <summary>
''' KennVon and IdVon together form the secondary key; both are required, and KennVon is limited to
''' 20 characters.
''' </summary>
<IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=20)> Public Property KennVon As String
<IsDBField(IsSecondaryKey:=True, IsRequired:=True)> Public Property IdVon As Integer

<IsDBField(LenText:=8)> Public Property REBFormel As String
<IsDBField()> Public Property Faktor As Double
<IsDBField(LenText:=5)> Public Property Rundung As String
<IsDBField(LenText:=5)> Public Property ZlRund As String
<IsDBField()> Public Property MasSumme As Double
<IsDBField(DefaultValue:=0)> Public Property MasChanged As Integer
<IsDBField()> Public Property Aktualisierung As DateTime
<IsDBField(DefaultValue:=0)> Public Property LastUser As Integer
<IsDBField()> Public Property VID As Integer
<IsDBField(LenText:=255)> Public Property ExcelDateiName As String
#End Region

End Class
