' Lets the user work on cost groups in frmMain and reports which group names were added meanwhile.
' Start reads all names from KostenGrpHead before and after the modal dialog and compares the two
' sets. The new names and their count come out through read-only properties. InKGToEdit is passed
' to the form, so set it before Start. When at least one name is new,
' modBPKoGrpCreaPost.PostViaRuntime_KGNew runs.
Imports Qualevia.Allgemein.DB
Public Class clsBPKoGrpCrea
    Private MainForm As frmMain

    Private mvarOutNewCreatedKGsSepBySemikolon As String = ""
    Private mvarOutAnzCreatedKGs As Integer = 0
    Private mvarInKGToEdit As String = ""
    Public ReadOnly Property OutNewCreatedKGsSepBySemikolon As String
        Get
            OutNewCreatedKGsSepBySemikolon = mvarOutNewCreatedKGsSepBySemikolon
        End Get
    End Property
    Public ReadOnly Property OutAnzCreatedKGs As Integer
        Get
            OutAnzCreatedKGs = mvarOutAnzCreatedKGs
        End Get
    End Property
    Public Property InKGToEdit As String
        Get
            InKGToEdit = mvarInKGToEdit
        End Get
        Set(value As String)
            mvarInKGToEdit = value
        End Set
    End Property
    Public Sub Start()

        Dim DB As New cKoKostenGrpHead

        Dim stSelect As String
        Dim ds As List(Of Hashtable)

        stSelect = "SELECT Name FROM KostenGrpHead ORDER BY Name"

        ds = BPDBEngine.SetUpSELECT(DB.FullDatabaseName, stSelect)

        ' Names are used as Collection keys, and VB Collection keys compare without regard to
        ' case, so names differing only in case count as the same key.
        Dim ColOfNamesVORHER As New Collection
        For Each ht As Hashtable In ds
            ColOfNamesVORHER.Add(ht("Name".ToUpper()), ht("Name".ToUpper()).ToString)
        Next

        MainForm = New frmMain(mvarInKGToEdit)
        Try
            MainForm.ShowDialog()
        Finally
            MainForm.Dispose()
        End Try


        ds = BPDBEngine.SetUpSELECT(DB.FullDatabaseName, stSelect)

        Dim ColOfNamesJETZT As New Collection
        For Each ht As Hashtable In ds
            ColOfNamesJETZT.Add(ht("Name".ToUpper()), ht("Name".ToUpper()).ToString)
        Next

        ' Only names missing from the earlier set are reported, so a renamed group appears as new.
        ' For example, {A,B} before and {A,B,C} after give "C" and a count of 1.
        For Each NeuKG As String In ColOfNamesJETZT
            If ColOfNamesVORHER.Contains(NeuKG) = False Then
                mvarOutNewCreatedKGsSepBySemikolon += NeuKG & ";"
                mvarOutAnzCreatedKGs += 1
            End If
        Next


        ' Drops the ";" added after the last name.
        If mvarOutNewCreatedKGsSepBySemikolon.EndsWith(";") Then
            mvarOutNewCreatedKGsSepBySemikolon = mvarOutNewCreatedKGsSepBySemikolon.Substring(0, mvarOutNewCreatedKGsSepBySemikolon.Length - 1)
        End If

        If mvarOutAnzCreatedKGs > 0 Then
            'beim werden ggf. Kosten angelegt
            modBPKoGrpCreaPost.PostViaRuntime_KGNew()
        End If

    End Sub

End Class
