' Resolves a project number to its project ID in PROJEKT.BP3DB and reads named constant values
' from TabKons for that project.
Imports Qualevia.Allgemein.DB

Public Class clsConstants

    Private _DatabaseNameProj As String

    Private ReadOnly Property DatabaseNameProj As String
        Get
            If String.IsNullOrEmpty(_DatabaseNameProj) Then
                _DatabaseNameProj = WinPfad("PROJEKT", False) & "PROJEKT" & ".BP3DB"
            End If
            Return _DatabaseNameProj
        End Get
    End Property

    ''' <summary>
    ''' -1 means no resolved project; DoGetValueForName returns Nothing while it holds.
    ''' </summary>
    Private _PrjID As Integer = -1

    Public Property PrjID() As Integer
        Get
            Return _PrjID
        End Get
        Set(ByVal Value As Integer)
            _PrjID = Value
        End Set
    End Property

    Public Sub New()

    End Sub

    Public Sub New(APrjNr As String)
        PrjID = PrjNrToPrjID(APrjNr)
    End Sub

    Public Sub New(APrjID As Integer)
        PrjID = APrjID
    End Sub

    Public Function GetValueForName(AConstName As String) As Object
        GetValueForName = DoGetValueForName(AConstName)
    End Function

    Private Function PrjNrToPrjID(APrjNr As String) As Integer
        Dim iRet As Integer = -1

        Dim sSQL As String = "SELECT * FROM Projekt WHERE ProNr = '" & Replace(APrjNr, "'", "''") & "'"
        Dim liHashTable As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DatabaseNameProj, sSQL)
        ' Exactly one matching project row is required; none or several leave the ID at -1. Column
        ' keys are read in upper case.
        If liHashTable.Count = 1 Then
            iRet = CInt(liHashTable(0)("ID".ToUpper))
        End If

        PrjNrToPrjID = iRet
    End Function

    Private Function DoGetValueForName(AConstName As String) As Object
        DoGetValueForName = Nothing

        If PrjID <> -1 Then
            ' The name is upper-cased and its quotes doubled, so "abc" and "ABC" query the same
            ' constant; a value is returned only when exactly one row matches.
            Dim sSQL As String = "SELECT * FROM TabKons WHERE ProjektId = " & PrjID & " AND Konstante = '" & Replace(AConstName.ToUpper.ToString, "'", "''") & "'"

            Dim liHashTable As List(Of Hashtable) = BPDBEngine.SetUpSELECT(DatabaseNameProj, sSQL)
            If liHashTable.Count = 1 Then
                DoGetValueForName = liHashTable(0)("KonstWert".ToUpper)
            End If

        End If 'If PrjID <> -1 Then
    End Function

End Class ' clsConstants
