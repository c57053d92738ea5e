' Shows a grid for choosing a reference from any bound Data. HashBereich supplies two
' comma-separated lists: DBFELDER names the columns to show, and FELDER gives their captions in
' the same order. SetVisibility shows, captions and reorders only those columns.
Imports Qualevia.Allgemein.Base.ModAllg
Imports C1.Win.C1FlexGrid

Partial Friend Class FormVerweisAuswahl
    Inherits FormAllg

    Private _HashBereich As Hashtable

    Public Property HashBereich() As Hashtable
        Get
            Return _HashBereich
        End Get
        Set(ByVal value As Hashtable)
            _HashBereich = value
        End Set
    End Property

    Public Overrides Sub DoFillFlex()
        Me.FlexAuswahl.AutoGenerateColumns = True
        Me.FlexAuswahl.DataSource = Me.Data
        ' With no data, the grid's rows are cleared so no old rows remain.
        If Me.Data Is Nothing Then
            Me.FlexAuswahl.Rows.Count = 0
        End If

    End Sub

    Sub New()
        InitializeComponent()
    End Sub

    Public Overrides Sub SetVisibility()
        If Me.HashBereich IsNot Nothing Then
            ' Both lists are paired by position. For example, DBFELDER "nr, name" with FELDER
            ' "Nummer, Bezeichnung" captions NR as "Nummer".
            Dim dbfelder As List(Of String) = Split(UCase(Replace(CStr(Me.HashBereich("DBFELDER")), ", ", ",")), ",").ToList
            Dim neue_Caption As List(Of String) = Split(Replace(CStr(Me.HashBereich("FELDER")), ", ", ","), ",").ToList

            ' Column names that have no caption are dropped, so they are hidden.
            If dbfelder.Count > neue_Caption.Count Then
                dbfelder.RemoveRange(neue_Caption.Count, dbfelder.Count - neue_Caption.Count)
            End If

            Dim i As Integer = -1
            For Each clm As Column In Me.FlexAuswahl.Cols
                i = -1
                If dbfelder.Contains(UCase(clm.Name)) Then
                    clm.Visible = True
                    i = dbfelder.IndexOf(UCase(clm.Name))

                ElseIf clm.Name <> "" Then
                    clm.Visible = False
                End If
                If i > -1 Then
                    Try
                        clm.Caption = neue_Caption(i)
                    Catch ex As Exception
                    End Try
                End If
            Next
            ' Each listed column is moved to the end in list order, so they end up last in
            ' DBFELDER order.
            For Each DbFeldName As String In dbfelder
                If Me.FlexAuswahl.Cols.IndexOf(DbFeldName) > -1 Then
                    Me.FlexAuswahl.Cols.Move(Me.FlexAuswahl.Cols.IndexOf(DbFeldName), Me.FlexAuswahl.Cols.Count - 1)
                End If
            Next
            If dbfelder.Count > 0 Then
                ' The current column is placed on the first listed field.
                Me.FlexAuswahl.Col = FlexAuswahl.Cols.IndexOf(dbfelder.FirstOrDefault)
            End If
        End If
    End Sub

End Class
