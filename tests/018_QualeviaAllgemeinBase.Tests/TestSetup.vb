Imports System.IO

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests run on a copy of the default AldeTra.INI beside them, in a folder of their own that
''' ALDETRA_INI_DIR names, with language 2 set before the modules first read it; the language
''' database is a new LANGUAGE2.BP3DB made from config/LANGUAGE2.sql in the SYSTEM folder.
''' </summary>
Friend Module TestSetup

    Friend ReadOnly IniFolder As String = PrepareIni()
    Friend ReadOnly LanguageDB As String = NewLanguageDB()

    Private Function PrepareIni() As String
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.WriteAllText(Path.Combine(folder, "AldeTra.INI"),
            File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AldeTra.INI")) &
            vbCrLf & "[Programm Version]" & vbCrLf & "Sprache=2" & vbCrLf)
        Environment.SetEnvironmentVariable("ALDETRA_INI_DIR", folder)
        Return folder
    End Function

    ''' <summary>
    ''' The installation's part: an empty database file with the schema, and the translations the
    ''' tests look up.
    ''' </summary>
    Private Function NewLanguageDB() As String
        Dim database As String = NewSystemDB("LANGUAGE2")
        AddText(New cBaseAusgaben, database, "Datei", "File")
        AddText(New cBaseAusgaben, database, "Ausschreibung", "Tender")
        AddText(New cBaseBeschriftung, database, "Adresse", "Address")
        AddText(New cBaseBeschriftung, database, "Speichern", "Save")
        Return database
    End Function

    ''' <summary>An empty database file NAME.BP3DB in the SYSTEM folder with the schema of config/NAME.sql.</summary>
    Friend Function NewSystemDB(name As String) As String
        Dim database As String = WinPfad("SYSTEM") & name & ".BP3DB"
        File.WriteAllBytes(database, New Byte() {})
        For Each statement As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name & ".sql"))
            If Not statement.StartsWith("--") Then Qualevia.Allgemein.DB.BPDBEngine.SetUpNonSELECT(database, statement)
        Next
        Return database
    End Function

    Private Sub AddText(row As Object, database As String, original As String, english As String)
        row.FullDatabaseName = database
        row.Original = original
        row.Uebersetzt2 = english
        row.Speichern()
    End Sub

    ''' <summary>
    ''' Runs the action and closes every message box it shows, giving back their texts (Mono's
    ''' message box keeps its text in the field msgbox_text).
    ''' </summary>
    Friend Function MessagesOf(action As Action) As List(Of String)
        Dim messages As New List(Of String)
        Using closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick,
                Sub()
                    For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                        Dim text = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        messages.Add(If(text Is Nothing, box.Text, CStr(text.GetValue(box))))
                        box.Close()
                    Next
                End Sub
            closer.Start()
            action()
        End Using
        Return messages
    End Function
End Module
