' Serves both as loader and as row type. SetDBName fixes the .BP3LB file, then Lade queries prices
' joined with their names for one position and fills Contents with new instances of this same
' class, one per column number. Only the four SpezialFields carry data in those row instances, and
' their path field stays empty. The tabName text mirrors the join that Lade writes out inline.
Imports Qualevia.Allgemein.DB

Public Class ClassElementKatalog_DB_PreisePlusNamen
    Const tabName As String = "Preise INNER JOIN PreisNamen ON Preise.Spaltennummer = PreisNamen.Spaltennummer"
    Private mvarFullDatabaseName As String
    Property Contents As Collection

    Sub SetDBName(ByVal name As String)
        ' WinPfad ends the LB folder in a backslash or colon, so folder "C:\LB\" and name "Kat"
        ' give "C:\LB\Kat.BP3LB"; if the LB entry is missing, the result is the bare "Kat.BP3LB".
        mvarFullDatabaseName = WinPfad("LB") & name & ".BP3LB"
    End Sub
    Function FullDatabaseName() As String
        Return mvarFullDatabaseName
    End Function
    Function TabellenName() As String
        Return tabName
    End Function

    Function Lade(ByVal posID As String) As Collection
        Dim sql As String
        Dim result As List(Of Hashtable) = Nothing
        Dim nPosID As Long

        ' A fresh collection is made per call, so a collection returned by an earlier call keeps
        ' its items.
        Contents = New Collection

        ' A posID that is not a whole number, such as "" or "12a", yields the empty collection
        ' without querying; parsing to Long also means only a formatted number reaches the SQL
        ' text.
        If Not Long.TryParse(posID, nPosID) Then
            Return Contents
        End If

        sql = "SELECT PreisName, Preis, Preise.Spaltennummer as Spaltennummer, Datum FROM Preise INNER JOIN PreisNamen ON Preise.Spaltennummer = PreisNamen.Spaltennummer Where POSID=" & nPosID.ToString()
        result = BPDBEngine.SetUpSELECT(FullDatabaseName, sql)
        If result.Count > 0 Then
            ' A DBNull column leaves the matching property at its default, and any exception while
            ' building a row skips just that row.
            For Each element As Hashtable In result
                Try
                    Dim ret As New ClassElementKatalog_DB_PreisePlusNamen
                    If IsDBNull(element("PREISNAME")) = False Then
                        ret.Preisname = element("PREISNAME")
                    End If
                    If IsDBNull(element("PREIS")) = False Then
                        ret.Preis = element("PREIS")
                    End If
                    If IsDBNull(element("DATUM")) = False Then
                        ret.Datum = element("DATUM")
                    End If
                    If IsDBNull(element("SPALTENNUMMER")) = False Then
                        ret.SpaltenNummer = element("SPALTENNUMMER")
                    End If
                    ' Rows are keyed by column number, so with duplicate numbers the first row
                    ' returned wins and later ones are dropped.
                    If Not Contents.Contains(element("SPALTENNUMMER")) Then
                        Contents.Add(ret, element("SPALTENNUMMER"))
                    End If
                Catch
                End Try
            Next
        End If
        Return Contents
    End Function


#Region "SpezialFields"
    <IsDBField(LenText:=60)> _
    Public Property Preisname() As String
        Get
            Return mvarPreisName
        End Get
        Set(ByVal value As String)
            mvarPreisName = value
        End Set
    End Property
    Dim mvarPreisName As String

    <IsDBField()> _
    Public Property Preis() As Decimal
        Get
            Return mvarPreis
        End Get
        Set(ByVal value As Decimal)
            mvarPreis = value
        End Set
    End Property
    Dim mvarPreis As Decimal

    <IsDBField()> _
    Public Property SpaltenNummer() As Short
        Get
            Return mvarSpaltenNummer
        End Get
        Set(ByVal value As Short)
            mvarSpaltenNummer = value
        End Set
    End Property
    Dim mvarSpaltenNummer As Short

    <IsDBField()> _
    Public Property Datum() As Date
        Get
            Return mvarDatum
        End Get
        Set(ByVal value As Date)
            mvarDatum = value
        End Set
    End Property
    Dim mvarDatum As Date

#End Region

End Class
