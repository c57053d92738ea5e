' Translates UI and message texts into the language configured in AldeTra.INI, using two tables of
' a language database that are loaded into memory. The constructor reads the language code; when
' it is not 1, it loads the Ausgaben and Beschriftung tables into dictionaries keyed by original
' text. Translate searches both dictionaries in an order set by the caller, falls back to the base
' class, and returns the original when nothing is found. ModTranslation holds one shared instance,
' so the INI read and database load happen once, when the module is first used.
Imports Qualevia.Allgemein.DB


Friend Class clsTranslation
    Inherits clsLanguage

    ' Zur (evtl. mehrfach gleichzeitigen) Suche der Übersetzungen in der Sprach-BPDB, zu Zeiten, als T:-Laufwerk nicht mehr verfügbar war
    ' (Grund z.B. iTrans() kehrt in Umdenk-Situantionen zurück: Explorer-Suche, Lizenz-Abfragen..) zur Beschleunigung, anstatt SQL-Abfragen zu machen.
    Private dictAusgaben As System.Collections.Generic.Dictionary(Of String, String)
    Private dictBeschriftung As System.Collections.Generic.Dictionary(Of String, String)
    Private iTransKZ As Integer
    'Die Sprach-BP-DB wird erst beim ersten Mal Zugriff geladen!
    Private bLanguageDBnotFound As Boolean
    Public Sub New()
        MyBase.New()
        Dim sTemp As String

        ' Passing 1 as the default means a missing entry returns "1" and is also written to the
        ' INI, so the default language needs no configuration.
        sTemp = Bechwin_Eintrag("Programm Version", "Sprache", 1)
        iTransKZ = CInt(sTemp)

        If (iTransKZ <> 1) Then ' Deutsch brauchen wir dann nicht zu tun
            ' WinPfad returns the directory with a trailing separator, so the file name can be
            ' appended directly; the translation column depends on the code, e.g. 3 selects
            ' Uebersetzt3.
            Dim pathDatabase As String = ModBpIniNET.WinPfad("SYSTEM") & ModBpIniNET.Bechwin_Eintrag("Programm Version", "TransFile", "LANGUAGE2.BP3DB")
            Dim cmd1 As String = "SELECT Original,Uebersetzt" & iTransKZ.ToString() & " FROM Ausgaben"
            Dim cmd2 As String = "SELECT Original,Uebersetzt" & iTransKZ.ToString() & " FROM Beschriftung"
            ' With no database file, the dictionaries stay Nothing; Translate checks
            ' bLanguageDBnotFound before touching them.
            If (FunktionenNET.UexistNet(pathDatabase, False, False) = False) Then
                bLanguageDBnotFound = True
                Exit Sub
            End If
            bLanguageDBnotFound = False
            dictAusgaben = New System.Collections.Generic.Dictionary(Of String, String)
            dictBeschriftung = New System.Collections.Generic.Dictionary(Of String, String)

            Dim myList = BPDBEngine.SetUpSELECT(pathDatabase, cmd1)
            For Each item As Hashtable In myList
                ' Dictionary.Add throws when the same Original appears twice in one table.
                dictAusgaben.Add(item("ORIGINAL").ToString(), item("UEBERSETZT" & iTransKZ.ToString()).ToString())
            Next
            myList = BPDBEngine.SetUpSELECT(pathDatabase, cmd2)
            For Each item As Hashtable In myList
                dictBeschriftung.Add(item("ORIGINAL").ToString(), item("UEBERSETZT" & iTransKZ.ToString()).ToString())
            Next
        End If
    End Sub


    ' Allgemeine internationale Übersetzung
    Protected Overrides Function Translate(parOriginalString As String, parFirstSearchTabBeschriftung As Boolean, parFormName As String, parDotNetControl As Boolean) As String
        ' Code 1 needs no translation, and without a database there is nothing to look up.
        If (iTransKZ = 1 Or Me.bLanguageDBnotFound = True) Then
            Return parOriginalString
        End If

        Dim lookupResult As String
        ' The flag only picks which table wins when a text is in both; both are searched either
        ' way.
        If (parFirstSearchTabBeschriftung) Then
            If (dictBeschriftung.ContainsKey(parOriginalString) = True) Then
                lookupResult = dictBeschriftung.Item(parOriginalString)
            ElseIf (dictAusgaben.ContainsKey(parOriginalString) = True) Then
                lookupResult = dictAusgaben.Item(parOriginalString)
            Else
                lookupResult = MyBase.Translate(parOriginalString, parFirstSearchTabBeschriftung, parFormName, parDotNetControl)
            End If
        Else
            If (dictAusgaben.ContainsKey(parOriginalString) = True) Then
                lookupResult = dictAusgaben.Item(parOriginalString)
            ElseIf (dictBeschriftung.ContainsKey(parOriginalString) = True) Then
                lookupResult = dictBeschriftung.Item(parOriginalString)
            Else
                lookupResult = MyBase.Translate(parOriginalString, parFirstSearchTabBeschriftung, parFormName, parDotNetControl)
            End If
        End If
        ' An empty or null translation counts as missing, so the caller never gets a blank text.
        If (String.IsNullOrEmpty(lookupResult) = True) Then
            Return parOriginalString
        Else
            Return lookupResult
        End If
    End Function

    ''' <summary>
    ''' Passing False searches Ausgaben before Beschriftung.
    ''' </summary>
    Public Overloads Function Trt(parOriginal As String, parForDotNetControl As Boolean) As String
        Return Translate(parOriginal, False, "", parForDotNetControl)
    End Function
End Class

Public Module ModTranslation
    ''' <summary>
    ''' A single instance is shared by every Trt and TransForm call.
    ''' </summary>
    Dim trans As clsTranslation = New clsTranslation()

    ' Die internationale Funktion
    Public Function Trt(parOriginal As String) As String
        Return trans.Trt(parOriginal)
    End Function
    Public Function Trt(parOriginal As String, parForDotNetControl As Boolean) As String
        Return trans.Trt(parOriginal, parForDotNetControl)
    End Function

    Public Sub TransForm(parForm As Form)
        trans.TransForm(parForm, Nothing)
    End Sub
End Module
