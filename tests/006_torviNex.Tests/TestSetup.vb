Imports System.IO
Imports System.Reflection
Imports bpEleKatBase.bpEleKat
Imports bpEleKatDB
Imports torviNex

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests run on a copy of the default AldeTra.INI in a folder of their own that ALDETRA_INI_DIR
''' names, with the databases and files that the example EleKatDaten makes for an installation, and
''' drive the catalogue window as a user would: its controls, menus and dialogs.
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
    ''' The catalogue of the example's Sirados MDI file, as the import makes it, and no cache.
    ''' </summary>
    Friend Sub SiradosCatalogue()
        Xunit.Assert.NotNull(IniFolder)
        File.Copy(WinPfad("STRUKTUREN") & "ELKAT_Net_Struktur.bp3db", New cBaseElementKatalog_Elemente().FullDatabaseName, True)
        File.Copy(WinPfad("STRUKTUREN") & "ELKAT_Net_Cache_Struktur.bp3db", New cBaseElkat_Cache().FullDatabaseName, True)
        Using form As New FormSiradosMDIImport
            form.Show()
            Control(Of TextBox)(form, "TextBoxPath").Text = EleKatDaten.EleKatDaten.MdiFile() & vbCrLf
            Control(Of ComboBox)(form, "ComboBoxName").Text = "Sirados Hochbau"
            Control(Of TextBox)(form, "TextBoxStamm").Text = "HOC"
            Control(Of Button)(form, "ButtonOk").PerformClick()
        End Using
    End Sub

    Friend Function Loaded() As ClassElementKatalog
        Dim kat As New ClassElementKatalog
        kat.LoadElementeFromDB()
        Return kat
    End Function

    ''' <summary>
    ''' Opens the catalogue window as bpEleStarter does and waits until it has loaded the catalogue.
    ''' </summary>
    Friend Function Open(Optional prepare As Action(Of FormElementKatalog) = Nothing) As FormElementKatalog
        Dim form As New FormElementKatalog
        If prepare IsNot Nothing Then prepare(form)
        form.Show()
        WaitFor(Function() Tree(form).Rows.Count > 1 AndAlso Not CType(Field(form, "_ProgressBar"), Control).Visible)
        Return form
    End Function

    Friend Sub WaitFor(condition As Func(Of Boolean))
        Dim until As Date = Now.AddSeconds(30)
        While Not condition()
            If Now > until Then Throw New TimeoutException()
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Application.DoEvents()
    End Sub

    Friend Function Tree(form As FormElementKatalog) As EleTreeGrid
        Return CType(Field(form, "BechFlexTree"), EleTreeGrid)
    End Function

    Friend Function Detail(form As FormElementKatalog) As EleDetailGrid
        Return CType(Field(form, "BechFlexDetail"), EleDetailGrid)
    End Function

    ''' <summary>
    ''' The row of the tree or detail grid that shows the item with this number.
    ''' </summary>
    Friend Function RowOf(grid As ElementKatalogGrid, nummer As String) As Integer
        For i As Integer = 1 To grid.Rows.Count - 1
            If CStr(grid(i, grid.GetCol("Nummer"))) = nummer Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The rows of a grid below its header as "number text" (a heading has no number).
    ''' </summary>
    Friend Function Rows(grid As ElementKatalogGrid) As List(Of String)
        Dim result As New List(Of String)
        For i As Integer = 1 To grid.Rows.Count - 1
            result.Add(Trim(CStr(grid(i, grid.GetCol("Nummer"))) & " " & CStr(grid(i, grid.GetCol("Kurztext")))))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Puts the cursor on a row, as a click does.
    ''' </summary>
    Friend Sub SelectRow(grid As ElementKatalogGrid, row As Integer)
        grid.Select(row, grid.GetCol("Nummer"))
        grid.Row = row
        grid.Rows(row).Selected = True
        Application.DoEvents()
    End Sub

    Friend Function Field(target As Object, name As String) As Object
        Dim type As Type = target.GetType()
        While type IsNot Nothing
            Dim p As PropertyInfo = type.GetProperty(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(target, Nothing)
            Dim f As FieldInfo = type.GetField(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(target)
            type = type.BaseType
        End While
        Throw New MissingMemberException(target.GetType().Name, name)
    End Function

    ''' <summary>
    ''' Clicks a button, ribbon button or menu item of the window by its name.
    ''' </summary>
    Friend Sub Click(target As Object, name As String)
        Dim item As Object = Field(target, name)
        ' What a click raises, also for a menu item whose menu is not open: the window's handler.
        Dim handler As MethodInfo = target.GetType().GetMethod(name & "_Click", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If handler IsNot Nothing Then
            handler.Invoke(target, {item, EventArgs.Empty})
        Else
            item.GetType().GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {GetType(EventArgs)}, Nothing).Invoke(item, {EventArgs.Empty})
        End If
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Calls a method of the object or of one of its base classes, e.g. an event handler.
    ''' </summary>
    Friend Function Invoke(target As Object, name As String, ParamArray args As Object()) As Object
        Dim type As Type = target.GetType()
        While type.GetMethod(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly) Is Nothing
            type = type.BaseType
        End While
        Return type.GetMethod(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly).Invoke(target, args)
    End Function

    Friend Function Control(Of T As Windows.Forms.Control)(form As Form, name As String) As T
        Return CType(form.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>
    ''' Runs the action; every dialog or message box it opens is handed to the answer, which fills it
    ''' in and closes it (Mono's message box keeps its text in the field msgbox_text). Gives back the
    ''' texts of the message boxes.
    ''' </summary>
    Friend Function WithDialogs(action As Action, answer As Action(Of Form)) As List(Of String)
        Dim seen As New List(Of Form)
        Dim messages As New List(Of String)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If open.Modal AndAlso Not seen.Contains(open) AndAlso open.Visible Then
                            seen.Add(open)
                            Dim text = open.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                            If text IsNot Nothing Then messages.Add(CStr(text.GetValue(open)))
                            answer(open)
                        End If
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Application.DoEvents()
        Return messages
    End Function

    ''' <summary>
    ''' Answers every message box with the result and closes every other dialog with OK.
    ''' </summary>
    Friend Function Answering(result As DialogResult) As Action(Of Form)
        Return Sub(dialog) dialog.DialogResult = If(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance) IsNot Nothing, result, DialogResult.OK)
    End Function
End Module
