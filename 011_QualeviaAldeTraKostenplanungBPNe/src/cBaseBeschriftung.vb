' Maps one row of the "Beschriftung" table, the same shape as the Ausgaben mapping with an added
' FormName column. ApplicationName is limited to 30 characters here instead of 50. The required
' Original text is the secondary key, and Uebersetzt2 to Uebersetzt4 hold text alongside it. The
' database path starts empty and is supplied by callers.
Imports Qualevia.Allgemein.DB

<IsSingleDBObj>
Public Class cBaseBeschriftung
    Inherits SingleDBObj

    Private Const tabName As String = "Beschriftung"
    Private mvarFullDatabaseName As String = ""
    <IsDBField(IsPrimeryKey:=True, IsAutoIncrement:=True, IsRequired:=True)>
    Public Property ID() As Integer
    <IsDBField(IsSecondaryKey:=True, IsRequired:=True, LenText:=254)>
    Public Property Original() As String
    ''' <summary>
    ''' At most 30 characters, as declared by LenText.
    ''' </summary>
    <IsDBField(LenText:=30)>
    Public Property FormName() As String
    <IsDBField(LenText:=30)>
    Public Property ApplicationName() As String
    <IsDBField(LenText:=254)>
    Public Property Uebersetzt2() As String
    <IsDBField()>
    Public Property Aktualisierung() As Date
    <IsDBField(LenText:=254)>
    Public Property Uebersetzt3() As String
    <IsDBField(LenText:=254)>
    Public Property Uebersetzt4() As String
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

    ''' <summary>
    ''' Returns the constant, so every instance targets the Beschriftung table.
    ''' </summary>
    Public Overrides ReadOnly Property TabellenName As String
        Get
            TabellenName = tabName
        End Get
    End Property

End Class
