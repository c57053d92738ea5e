' Maps one row of the "BKBNetDetail" table, a position belonging to a BKBNet row through KoID.
' Rows nest through ParentID, which points into the same table. Most fields are plain
' attribute-mapped properties, but three keep their own backing fields to normalise values.
' GPSchaetz is rounded to cents on assignment. EPFaktor turns a stored 0 back into 1 when EP and
' GPSchaetz are both positive. EPZuschlag derives itself from EP and EPFaktor when set to 0.
' Because of this, the order in which EP, GPSchaetz and EPZuschlag are assigned changes the stored
' results.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj>
Public Class cBaseBKBNetDetail
    Inherits SingleDBObj

    Private Const tabName As String = "BKBNetDetail"
    ''' <summary>
    ''' No initializer, so the path is Nothing until a caller assigns FullDatabaseName.
    ''' </summary>
    Private mvarFullDatabaseName As String
    Private mvarGPSchaetz As Decimal
    ''' <summary>
    ''' Starts at 1 to match the DefaultValue:=1 on EPFaktor.
    ''' </summary>
    Private mvarEPFaktor As Double = 1
    Private mvarEPZuschlag As Decimal
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True)>
    Public Property ID() As Integer
    <IsDBField(IsForeignKey:=True, TableNameFK:="BKBNet", FieldNameFK:="ID", IsSecondaryKey:=True, IsRequired:=True)>
    Public Property KoID() As Integer
    ''' <summary>
    ''' Self-reference: ParentID holds the ID of another row in this same table, and together with
    ''' HierStufe it places a position in the hierarchy.
    ''' </summary>
    <IsDBField(IsForeignKey:=True, TableNameFK:="BKBNetDetail", FieldNameFK:="ID", IsSecondaryKey:=True, IsRequired:=True)>
    Public Property ParentID As Integer
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=5)>
    Public Property Kennung As String
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=255)>
    Public Property Nr As String
    <IsDBField(LenText:=255)>
    Public Property Bezeichnung As String
    <IsDBField(LenText:=6)>
    Public Property Dimension As String
    <IsDBField()>
    Public Property DimIsKenngroesse As Boolean
    <IsDBField()>
    Public Property Menge As Double
    <IsDBField()>
    Public Property EP As Decimal
    <IsDBField()>
    Public Property HierStufe As Integer
    <IsDBField()>
    Public Property Hide As Boolean
    <IsDBField()>
    Public Property Aktualisierung As Date
    <IsDBField()>
    Public Property LastUser As Integer
    <IsDBField()>
    Public Property VID() As Integer
    <IsDBField(DefaultValue:=False)>
    Public Property MengeKZ As Boolean
    <IsDBField()>
    Public Property MWSt As Double
    <IsDBField(LenText:=255)>
    Public Property Bemerkung As String
    <IsDBField(LenText:=20)>
    Public Property FRENRTyp As String
    ''' <summary>
    ''' Stored as a BLOB, as are the ELE text fields; the bytes are kept exactly as given.
    ''' </summary>
    <IsDBField(IsBLOB:=True)>
    Public Property Langtext As Byte()
    <IsDBField(LenText:=10)>
    Public Property LBNr As String
    <IsDBField(LenText:=50)>
    Public Property DIN81Nr As String
    <IsDBField(LenText:=50)>
    Public Property DIN93Nr As String
    <IsDBField(LenText:=50)>
    Public Property DIN06Nr As String
    <IsDBField(LenText:=50)>
    Public Property AKSNr As String
    <IsDBField(LenText:=50)>
    Public Property TextQuelle As String
    <IsDBField(LenText:=10)>
    Public Property PosTyp As String
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True)>
    Public Property LfdNr As Double
    <IsDBField()>
    Public Property GPBudget As Decimal
    <IsDBField()>
    Public Property GPSchaetz As Decimal
        Set(value As Decimal)
            ' Rounds to two decimals with midpoint away from zero, e.g. 12.345 becomes 12.35 and
            ' -12.345 becomes -12.35, where banker's rounding would give 12.34.
            mvarGPSchaetz = Math.Round(value, 2, MidpointRounding.AwayFromZero)
        End Set
        Get
            GPSchaetz = mvarGPSchaetz
        End Get
    End Property
    <IsDBField()>
    Public Property GPBudgetErrechnet() As Boolean
    <IsDBField()>
    Public Property GPSchaetzErrechnet() As Boolean
    <IsDBField(DefaultValue:=0)>
    Public Property Status() As Short
    <IsDBField()>
    Public Property TextQuelleHistory() As String
    <IsDBField(LenText:=50)>
    Public Property DINFreiNr() As String
    <IsDBField(IsBLOB:=True)>
    Public Property ELEPreishinweis() As Byte()
    <IsDBField(IsBLOB:=True)>
    Public Property ELEKomplexbeschreibung() As Byte()
    <IsDBField(IsBLOB:=True)>
    Public Property ELEHinweistext() As Byte()
    <IsDBField(LenText:=20)>
    Public Property ELENRTyp() As String
    <IsDBField(DefaultValue:=0)>
    Public Property ELEFaktor() As Double
    <IsDBField(DefaultValue:=False)>
    Public Property ELEEingebunden() As Boolean
    <IsDBField(DefaultValue:=False)>
    Public Property ELEFaktorKZ() As Boolean
    <IsDBField()>
    Public Property ELEPreis() As Decimal
    <IsDBField(LenText:=50)>
    Public Property FarbeRGB() As String
    <IsDBField(LenText:=50)>
    Public Property LVNr() As String
    <IsDBField(DefaultValue:=1)>
    Public Property EPFaktor As Double
        Get
            ' A stored 0 is changed to 1 and kept whenever EP and GPSchaetz are both above 0; e.g.
            ' EP 10, GPSchaetz 50 gives 1. With EP 0 the factor stays 0.
            If mvarEPFaktor = 0 Then
                If EP > 0 And GPSchaetz > 0 Then
                    mvarEPFaktor = 1
                End If
            End If
            EPFaktor = mvarEPFaktor
        End Get
        Set(value As Double)
            mvarEPFaktor = value
        End Set
    End Property
    <IsDBField(DefaultValue:=0)>
    Public Property EPFaktorKZ As Boolean
    <IsDBField(DefaultValue:=0)>
    Public Property EPZuschlag As Decimal
        Set(value As Decimal)
            mvarEPZuschlag = value
            ' When 0 is assigned, EPZuschlag is replaced by EP times EPFaktor, computed as Double
            ' and converted back to Decimal; e.g. EP 12.50 with EPFaktor 1.2 gives 15. EP must
            ' already be set, or no value is derived. Reading EPFaktor here can itself reset a 0
            ' factor to 1.
            If value = 0 Then
                If EP > 0 And EPFaktor <> 0 Then
                    mvarEPZuschlag = Convert.ToDouble(EP) * EPFaktor
                End If
            End If
        End Set
        Get
            EPZuschlag = mvarEPZuschlag
        End Get
    End Property
    <IsDBField(LenText:=50)>
    Public Property DIN18Nr() As String
    Public Overrides Property FullDatabaseName As String
        Get
            FullDatabaseName = mvarFullDatabaseName
        End Get
        Set(value As String)
            ' Writes only on change; Nothing and "" compare equal under VB string rules.
            If (mvarFullDatabaseName <> value) Then
                mvarFullDatabaseName = value
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property TabellenName As String
        Get
            TabellenName = tabName
        End Get
    End Property
End Class
