' Position node of the element tree, holding a price, a status and a reference to a source entry
' given by StammLB, StammTextQuelle and StammId. Its long text and source prices are read from a
' database file named StammLB_StammTextQuelle when that file exists. Setters record changes with
' MarkDirty, and a price change also flags the containers of this position.
Imports bpEleKatDB
Namespace bpEleKat
<Serializable()> _
Public Class ClassInnerPosition : Inherits ClassInnerElement
    Private _Preis As Double
    Private _PosStatus As String

    Private _StammID As String
    Private _StammKey As String
    Private _StammLB As String
    Private _StammSelektionsNr As String
    Private _StammTextQuelle As String
    Private _Langtext As String
    Private _PreisDatum As Date
    Private _ZeitWert As Double

    ''' <summary>
    ''' Flags each container that is already stored or marked deleted; new containers are left
    ''' unchanged.
    ''' </summary>
    Protected Sub MarkDirtyContainer()
        For Each TEMP As ClassContainer In Containers
            If TEMP.IsNew = False Or TEMP.IsDeleted = True Then
                TEMP.IsDirty = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each read reloads the text from the source file when a text source is set. If there is no
    ''' source, no file, no text or no positive SelNr, the last stored value is returned. StammId
    ''' must convert to an integer, or CInt throws.
    ''' </summary>
    Public Overrides Property Langtext() As String
        Get
            ' Note -Select von in langtext gespeichertes Lb und Textquelle
            If _StammTextQuelle > "" Then
                ' In VB a Nothing string compares equal to an empty one, so the lookup runs only
                ' for a non-empty source.
                Dim sqltext As New ClassElementKatalog_DB_Texte
                sqltext.SetDBName(StammLB & "_" & StammTextQuelle)
                If IO.File.Exists(sqltext.FullDatabaseName) = True Then


                    sqltext.ID = CInt(StammId)
                    sqltext.Laden()
                    If sqltext.Langtext IsNot Nothing Then
                        Dim _codierung As System.Text.Encoding = System.Text.Encoding.Default
                        If sqltext.SelNr > 0 Then
                            _Langtext = _codierung.GetString(sqltext.Langtext)
                        End If
                    End If

                End If
            End If
            Return _Langtext
        End Get
        Set(ByVal value As String)
            _Langtext = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the price collection for StammId from the same source file as Langtext. It returns
    ''' Nothing when no text source is set or the file is missing.
    ''' </summary>
    Public Function StammPreise() As Collection
        Dim sql = New ClassElementKatalog_DB_PreisePlusNamen
        If _StammTextQuelle > "" Then
            sql.SetDBName(StammLB & "_" & StammTextQuelle)
            If IO.File.Exists(sql.FullDatabaseName) Then
                Dim sqlColl As Collection = sql.Lade(StammId.ToString())
                Return sqlColl
            End If
        End If
        Return Nothing

    End Function

    Public Overrides Property Preis As Double

        Get
            ' Reads are rounded to two decimals (3.14159 gives 3.14), while the stored value and
            ' the setter's comparison keep full precision.
            Return Math.Round(_Preis, 2, MidpointRounding.AwayFromZero)
        End Get

        Set(ByVal value As Double)
            If _Preis <> value Then

                _Preis = value
                MarkDirty()
                ' Stored containers of this position are flagged as well, so the price change
                ' reaches them.
                MarkDirtyContainer()
            End If


        End Set
    End Property


    Public Overrides Property PreisDatum As Date
        Get
            Return _PreisDatum
        End Get
        Set(value As Date)
            If _PreisDatum <> value Then
                _PreisDatum = value
                MarkDirty()
            End If
        End Set
    End Property

    Public Overrides Property StammSelektionsNr As String
        Get
            Return _StammSelektionsNr
        End Get
        Set(ByVal value As String)
            ' Unlike the Preis and PreisDatum setters, the source setters mark the item dirty even
            ' when the value is unchanged.
            _StammSelektionsNr = value
            MarkDirty()
        End Set
    End Property

    Public Overrides Property StammTextQuelle As String
        Get
            Return _StammTextQuelle
        End Get
        Set(value As String)
            _StammTextQuelle = value
            MarkDirty()
        End Set
    End Property

    Public Overrides Property StammLB As String
        Get
            Return _StammLB
        End Get
        Set(value As String)
            _StammLB = value
            MarkDirty()
        End Set
    End Property

    Public Overrides Property StammId As String
        Get
            Return _StammID
        End Get
        Set(value As String)
            _StammID = value
            MarkDirty()
        End Set
    End Property

    Public Overrides Property StammKey As String
        Get
            Return _StammKey
        End Get
        Set(value As String)
            _StammKey = value
            MarkDirty()
        End Set
    End Property

    Public Overrides Property ZeitWert As Double
        Get
            Return _ZeitWert
        End Get
        Set(ByVal value As Double)
            _ZeitWert = value
            MarkDirty()
        End Set
    End Property

    Public Overrides Property PosStatus() As String
        Get
            Return _PosStatus
        End Get
        Set(ByVal value As String)
            _PosStatus = value
            MarkDirty()
        End Set
    End Property

    Public Overrides ReadOnly Property GarlevikKz() As String
        Get
            Return ClassGarlevikKz.Position
        End Get
    End Property

    Public Overrides Property Preisspalte As Integer
        Get
            ' An unset column (0) is derived from which price the rounded Preis equals. For
            ' example, Preis 10 with VonPreis 8 and MittelPreis 10 gives 2. No match, or a price
            ' of 0 or less, also gives 2. The result is stored without MarkDirty, so later reads
            ' reuse it.
            If _Preisspalte = Nothing Then
                If Preis > 0 Then
                    If Preis = VonPreis Then
                        _Preisspalte = 1
                    Else
                        If Preis = MittelPreis Then
                            _Preisspalte = 2
                        Else
                            If Preis = BisPreis Then
                                _Preisspalte = 3
                            Else : _Preisspalte = 2
                            End If
                        End If
                    End If
                Else : _Preisspalte = 2
                End If
            End If
            Return _Preisspalte
        End Get
        Set(ByVal value As Integer)
            _Preisspalte = value
            MarkDirty()
        End Set
    End Property

    Public Sub New()
        Typ = ClassElementTyp.Position
    End Sub

End Class
End Namespace
