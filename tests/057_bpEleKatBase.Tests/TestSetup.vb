Imports System.IO
Imports bpEleKatBase.bpEleKat
Imports bpEleKatDB

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests run on a copy of the default AldeTra.INI in a folder of their own that ALDETRA_INI_DIR
''' names, with the databases and files that the example EleKatDaten makes for an installation.
''' </summary>
Friend Module TestSetup

    Friend ReadOnly IniFolder As String = Prepare()

    Private Function Prepare() As String
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AldeTra.INI"), Path.Combine(folder, "AldeTra.INI"))
        Environment.SetEnvironmentVariable("ALDETRA_INI_DIR", folder)
        EleKatDaten.EleKatDaten.Make()
        Return folder
    End Function

    ''' <summary>
    ''' An empty catalogue (only its root) and no cache, as the templates give them.
    ''' </summary>
    Friend Sub NewCatalogue()
        Xunit.Assert.NotNull(IniFolder)
        File.Copy(WinPfad("STRUKTUREN") & "ELKAT_Net_Struktur.bp3db", New cBaseElementKatalog_Elemente().FullDatabaseName, True)
        File.Copy(WinPfad("STRUKTUREN") & "ELKAT_Net_Cache_Struktur.bp3db", New cBaseElkat_Cache().FullDatabaseName, True)
    End Sub

    ''' <summary>
    ''' The catalogue as the program loads it from the database.
    ''' </summary>
    Friend Function Loaded() As ClassElementKatalog
        Dim kat As New ClassElementKatalog
        kat.LoadElementeFromDB()
        Return kat
    End Function

    Friend Function Child(parent As ClassInnerItem, nummer As String) As ClassContainer
        Return parent.Children.First(Function(c) c.Nummer = nummer)
    End Function

    ''' <summary>
    ''' Runs the Sirados MDI import dialog on the example's MDI file as a user would fill it in.
    ''' </summary>
    Friend Function ImportMdi(kat As ClassElementKatalog, replace As Boolean, Optional preisSpalte As Integer = 2) As DialogResult
        Using form As New FormSiradosMDIImport
            form.ElementKatalog = kat
            form.Show()
            Control(Of TextBox)(form, "TextBoxPath").Text = EleKatDaten.EleKatDaten.MdiFile() & vbCrLf
            Control(Of ComboBox)(form, "ComboBoxName").Text = "Sirados Hochbau"
            Control(Of TextBox)(form, "TextBoxStamm").Text = "HOC"
            Control(Of RadioButton)(form, "RadioButtonUeberschreiben" & If(replace, "2", "1")).Checked = True
            Control(Of RadioButton)(form, "RadioButtonPreis" & preisSpalte).Checked = True
            Control(Of Button)(form, "ButtonOk").PerformClick()
            Return form.DialogResult
        End Using
    End Function

    Friend Function Control(Of T As Windows.Forms.Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function
End Module
