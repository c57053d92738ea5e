''' <summary>
''' Maps each database to its file path. The paths are built once, in the shared constructor, from
''' folder entries in AldeTra.INI.
''' </summary>
Public Class DbPath
    Public Enum DatabaseEnum As Integer
        'DB = Database
        'PLZ = Postleitzahl
        'ADR = Adresse
        DB_ADRESSEN = 1     ' = C:\Verz-Datenbank\ADRESSEN.(BP3)DB
        DB_AdrConfig = 2    ' = System:\Programm\AdrConfig.BP3DB
        DB_AdrVorgabe = 3   ' = C:\Verz-Datenbank\AdrVorgabe.BP3DB
        DB_LBINHALT = 4     ' = C:\Verz-Datenbank\LBINHALT.BP3DB
        DB_PLZ_Ort = 5      ' = C:\Verz-Datenbank\PLZ.BP3DB
        DB_BLZ_Bank = 6     ' = C:\Verz-Datenbank\BLZ.BP3DB
        DB_Projekt = 7      ' = C:\Verz-Datenbank\PROJEKT.BP3DB
        DB_bpConfig = 8     ' = C:\Verz-Datenbank\BP_Config.BP3DB
    End Enum

    'Dictionary mit Datenbank-Pfaden
    'kann bei Bedarf via ChangeDbPath (auf Wunsch des Kunden) geändert werden
    Private Shared dictDbPaths As Dictionary(Of DatabaseEnum, String)

    'Konstruktor
    Shared Sub New()
        Dim sPf As String = "Adress-Manager\AdrList"
        Dim sKennung As String
        'Verzeichnis Datenbank
        sKennung = "System"
        ' WinPfad returns "" for a missing key, after an error message. The path then reduces to
        ' the bare file name, e.g. "PLZ.BP3DB".
        Dim sDbPath As String = WinPfad(sKennung) 'Verzeichnis Datenbank

        dictDbPaths = New Dictionary(Of DatabaseEnum, String)

        sKennung = "Adressen"
        dictDbPaths.Add(DatabaseEnum.DB_ADRESSEN, WinPfad(sKennung) & "ADRESSEN.BP3DB")

        'Conditional Add
        sKennung = "ConfigInProgPath"
        ' The INI text is converted to Boolean, so "0" is False and other numbers are True. On
        ' first run the default "0" is also written. Non-numeric text other than True/False
        ' throws, which fails this shared constructor.
        If Calletra_Eintrag(sPf, sKennung, "0") Then
            'Programmverzeichnis
            sKennung = "Programm"
            dictDbPaths.Add(DatabaseEnum.DB_AdrConfig, WinPfad(sKennung) & "AdrConfig.BP3DB")
        Else
            dictDbPaths.Add(DatabaseEnum.DB_AdrConfig, sDbPath & "AdrConfig.BP3DB")
        End If

        dictDbPaths.Add(DatabaseEnum.DB_AdrVorgabe, sDbPath & "AdrVorgabe.BP3DB")
        dictDbPaths.Add(DatabaseEnum.DB_PLZ_Ort, sDbPath & "PLZ.BP3DB")
        dictDbPaths.Add(DatabaseEnum.DB_BLZ_Bank, sDbPath & "BLZ.BP3DB")
        sKennung = "LB"
        dictDbPaths.Add(DatabaseEnum.DB_LBINHALT, WinPfad(sKennung) & "LBINHALT.BP3DB")
        sKennung = "Projekt"
        dictDbPaths.Add(DatabaseEnum.DB_Projekt, WinPfad(sKennung) & "PROJEKT.BP3DB")
        dictDbPaths.Add(DatabaseEnum.DB_bpConfig, sDbPath & "BP_Config.BP3DB")
    End Sub


    Public Shared Function GetDbPath(db As DatabaseEnum) As String
        Dim path As String = Nothing
        ' Every enum value is added in the constructor, so Nothing comes back only for values
        ' outside the enum.
        If dictDbPaths.TryGetValue(db, path) Then
            Return path
        Else
            Return Nothing
        End If
    End Function

    Public Shared Sub ChangeDbPath(db As DatabaseEnum, path As String)
        ' Unknown keys are ignored and no new entry is added. The change affects only later
        ' GetDbPath calls.
        If dictDbPaths.ContainsKey(db) Then
            dictDbPaths(db) = path
        End If
    End Sub
End Class
