' Describes one row of TabMasFormel as a SingleDBObj. TabellenName always returns the tabName
' constant, and FullDatabaseName holds a string the caller sets. Every other public property
' carries an IsDBField attribute with key, length or default metadata. The class has no methods of
' its own, so how rows are read and written depends on the inherited base and on these attributes.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj()> Public Class cBaseTabMasFormel
    Inherits SingleDBObj

    ''' <summary>
    ''' The table name is kept in this one constant, so changing it here changes what TabellenName
    ''' reports.
    ''' </summary>
    Private Const tabName As String = "TabMasFormel"

#Region "Properties"
    Private mvarFullDatabaseName As String
    Public Overrides Property FullDatabaseName() As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
            ' VB string equality treats Nothing and "" as equal, so assigning "" while the field
            ' is still Nothing leaves it Nothing.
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
''' This is the only property in the class with key flags: it is marked as primary key,
''' auto-increment and required.
''' </summary>
<IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)> Public Property IdFormel As Integer

<IsDBField()> Public Property FRebId1 As Integer

''' <summary>
''' sVar1 through sVar30 all declare LenText 21, so a change to that length should be made on all
''' thirty together.
''' </summary>
<IsDBField(LenText:=21)> Public Property sVar1 As String

<IsDBField(LenText:=21)> Public Property sVar2 As String

<IsDBField(LenText:=21)> Public Property sVar3 As String

<IsDBField(LenText:=21)> Public Property sVar4 As String

<IsDBField(LenText:=21)> Public Property sVar5 As String

<IsDBField(LenText:=21)> Public Property sVar6 As String

<IsDBField(LenText:=21)> Public Property sVar7 As String

<IsDBField(LenText:=21)> Public Property sVar8 As String

<IsDBField(LenText:=21)> Public Property sVar9 As String

<IsDBField(LenText:=21)> Public Property sVar10 As String

<IsDBField(LenText:=21)> Public Property sVar11 As String

<IsDBField(LenText:=21)> Public Property sVar12 As String

<IsDBField(LenText:=21)> Public Property sVar13 As String

<IsDBField(LenText:=21)> Public Property sVar14 As String

<IsDBField(LenText:=21)> Public Property sVar15 As String

<IsDBField(LenText:=21)> Public Property sVar16 As String

<IsDBField(LenText:=21)> Public Property sVar17 As String

<IsDBField(LenText:=21)> Public Property sVar18 As String

<IsDBField(LenText:=21)> Public Property sVar19 As String

<IsDBField(LenText:=21)> Public Property sVar20 As String

<IsDBField(LenText:=21)> Public Property sVar21 As String

<IsDBField(LenText:=21)> Public Property sVar22 As String

<IsDBField(LenText:=21)> Public Property sVar23 As String

<IsDBField(LenText:=21)> Public Property sVar24 As String

<IsDBField(LenText:=21)> Public Property sVar25 As String

<IsDBField(LenText:=21)> Public Property sVar26 As String

<IsDBField(LenText:=21)> Public Property sVar27 As String

<IsDBField(LenText:=21)> Public Property sVar28 As String

<IsDBField(LenText:=21)> Public Property sVar29 As String

<IsDBField(LenText:=21)> Public Property sVar30 As String

<IsDBField(LenText:=9)> Public Property FRebNrArt As String
''' <summary>
''' Unlike the text properties around it, FormelMemo declares no LenText.
''' </summary>
<IsDBField()> Public Property FormelMemo As String
<IsDBField(LenText:=1)> Public Property FD1 As String
<IsDBField()> Public Property bIsTemp As Boolean
<IsDBField()> Public Property Aktualisierung As DateTime
<IsDBField(DefaultValue:=0)> Public Property LastUser As Integer

<IsDBField> Public Property VID As Integer

#End Region

End Class
