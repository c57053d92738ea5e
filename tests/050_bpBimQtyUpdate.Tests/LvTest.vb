Imports System.IO
Imports Qualevia.Allgemein.Base
Imports Qualevia.Allgemein.DB

''' <summary>
''' A new LV of project P1 (ID 7, constant HOEHE = 3) in the LV and PROJEKT folders that AldeTra.INI
''' names, with its quantity estimations (heads and lines).
''' </summary>
Public MustInherit Class LvTest
    ''' <summary>
    ''' Shared by every test instance, so that when test classes run at the same time only one of
    ''' them checks for and creates the project database.
    ''' </summary>
    Private Shared ReadOnly ProjectLock As New Object
    ''' <summary>
    ''' A random file name with its dot removed gives each test its own LV number and so its own LV
    ''' file, e.g. "abcd1234.xyz" becomes "abcd1234xyz".
    ''' </summary>
    Protected ReadOnly LvNr As String = Path.GetRandomFileName.Replace(".", "")
    Protected ReadOnly LvFile As String

    Protected Sub New()
        ' The LV file of project P1 is named "P1__" plus the LV number in the LV folder, and is
        ' written as an empty file before any head or line is stored in it.
        LvFile = WinPfad("LV", False) & "P1__" & LvNr & ".BP3LV"
        File.WriteAllBytes(LvFile, {})
        Dim projekt = WinPfad("PROJEKT", False) & "PROJEKT.BP3DB"
        SyncLock ProjectLock
            ' Only the first test on a machine creates PROJEKT.BP3DB; later tests reuse its
            ' project ID 7 and its constant HOEHE = 3, which formulas read as @HOEHE (e.g.
            ' #A1*@HOEHE with A1 = 5 gives 15).
            If Not File.Exists(projekt) Then
                File.WriteAllBytes(projekt, {})
                BPDBEngine.SetUpNonSELECT(projekt, "CREATE TABLE Projekt (ID LONG, ProNr TEXT(20))")
                BPDBEngine.SetUpNonSELECT(projekt, "CREATE TABLE TabKons (ProjektId LONG, Konstante TEXT(50), KonstWert DOUBLE)")
                BPDBEngine.SetUpNonSELECT(projekt, "INSERT INTO Projekt (ID, ProNr) VALUES (7, 'P1')")
                BPDBEngine.SetUpNonSELECT(projekt, "INSERT INTO TabKons (ProjektId, Konstante, KonstWert) VALUES (7, 'HOEHE', 3)")
            End If
        End SyncLock
    End Sub

    Protected Sub Head(idVon As Integer, Optional faktor As Double = 1)
        Call New cBaseTabMasHead With {.FullDatabaseName = LvFile, .KennVon = "LV", .IdVon = idVon, .Faktor = faktor, .Rundung = "3"}.Speichern()
    End Sub

    Protected Sub Line(idVon As Integer, masZl As Integer, rechenText As String, zlSum As Double, Optional masAdr As String = "", Optional kz As String = "", Optional cadInfo As String = "")
        Call New cBaseTabMassen With {.FullDatabaseName = LvFile, .KennVon = "LV", .IdVon = idVon, .MasZl = masZl, .RechenText = rechenText, .ZlSum = zlSum, .MasAdr = masAdr, .KZ = kz, .CadInfo = cadInfo}.Speichern()
    End Sub

    ''' <summary>
    ''' Callers read the columns of each row under upper-case keys such as "ZLSUM".
    ''' </summary>
    Protected Function Rows(sql As String) As List(Of Hashtable)
        Return BPDBEngine.SetUpSELECT(LvFile, sql)
    End Function
End Class
