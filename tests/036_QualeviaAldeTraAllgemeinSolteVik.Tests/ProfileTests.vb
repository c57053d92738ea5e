Imports System.IO
Imports System.Reflection
Imports Qualevia.AldeTra.Allgemein.SolteVik
Imports Xunit

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The grid whose columns and layout come from BP_CONFIG.BP3DB: the configuration, the shared
''' default layout and the layout a user makes, kept for the next start.
''' </summary>
Public Class ProfileTests
    ''' <summary>
    ''' A shared initializer: Prepare runs once for the class, copying AldeTra.INI into a fresh temp
    ''' folder and setting ALDETRA_INI_DIR to it, so both tests use the same folder.
    ''' </summary>
    Private Shared ReadOnly IniFolder As String = Prepare()

    Private Shared Function Prepare() As String
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AldeTra.INI"), Path.Combine(folder, "AldeTra.INI"))
        Environment.SetEnvironmentVariable("ALDETRA_INI_DIR", folder)
        Return folder
    End Function

    Public Sub New()
        ' Reading IniFolder makes sure the shared initializer has run before Make and before any
        ' grid is built.
        Assert.NotNull(IniFolder)
        EleKatDaten.EleKatDaten.Make()
    End Sub

    ''' <summary>
    ''' Each call builds a fresh grid from the schema ElementKatalogTreeGridNeu, so a second call
    ''' shows what the first one kept.
    ''' </summary>
    Private Function Grid() As SolteVik
        Dim flex As New SolteVik
        flex.SolteVikLoadSCHEMA("ElementKatalogTreeGridNeu", "")
        Return flex
    End Function

    <Fact>
    Public Sub TheGridTakesItsColumnsAndTheDefaultLayoutFromTheConfiguration()
        Dim flex As SolteVik = Grid()
        ' FIXED comes first and is the grid's one fixed column.
        Assert.Equal({"FIXED", "Nummer", "Kurztext", "Einheit", "Preis", "GUID"}, flex.Cols.Cast(Of C1.Win.C1FlexGrid.Column).Select(Function(c) c.Name))
        Assert.Equal(1, flex.Cols.Fixed)
        Assert.Equal(160, flex.Cols("Nummer").Width)
        Assert.False(flex.Cols("GUID").Visible)
        Assert.False(flex.Cols("Preis").AllowEditing)
        Assert.Equal("N2", flex.Cols("Preis").Format)
        ' Before any user change, only the shared default profile is listed.
        Assert.Equal({"Standardprofil"}, flex.SolteVikGetAvailableProfileNames("ElementKatalogTreeGridNeu", "SINGLEUSER"))

        ' A layout kept from an older configuration names a column that the configuration no longer has.
        Dim config As New clsSolteVikSerializationClasses.clsFLEXCONFIG With {.Name = "Alt"}
        config.Columns.Add(New clsSolteVikSerializationClasses.clsFLEXCONFIGcolumn With {.Name = "Nummer", .DataType = "System.String", .Caption = "Nummer", .UserVisible = True})
        Dim layout As New clsSolteVikSerializationClasses.clsFLEXPROFILE With {.Name = "$DEFAULT", .associatedCONFIG = "Alt", .DefaultColumnWidth = 100, .DefaultRowHeight = 20}
        ' Rabatt exists in the layout but not in the configuration, and shares index 0 with
        ' Nummer; the grid still loads and Nummer keeps its width of 160.
        layout.Columns.Add(New clsSolteVikSerializationClasses.clsFLEXPROFILEcolumn With {.Name = "Rabatt", .Index = 0, .Width = 50, .Visible = True})
        layout.Columns.Add(New clsSolteVikSerializationClasses.clsFLEXPROFILEcolumn With {.Name = "Nummer", .Index = 0, .Caption = "Nummer", .Width = 160, .Visible = True})
        Dim older As New SolteVik
        older.SolteVikLoadSCHEMA(config, layout)
        Assert.True(older.Visible)
        Assert.Equal(160, older.Cols("Nummer").Width)
    End Sub

    <Fact>
    Public Sub AChangedLayoutIsTheUsersOwnOnTheNextStart()
        Dim flex As SolteVik = Grid()
        flex.Cols("Kurztext").Width = 250
        ' What the grid does when the user has resized a column.
        GetType(SolteVik).GetMethod("SolteVik_AfterResizeColumn", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(flex, {flex, New C1.Win.C1FlexGrid.RowColEventArgs(0, 2)})
        Assert.Equal("Benutzerdefiniert", flex.SolteVikprofileName)

        ' A new grid starts with the user's layout, and the user's profile is listed after the
        ' shared one.
        Dim again As SolteVik = Grid()
        Assert.Equal(250, again.Cols("Kurztext").Width)
        Assert.Equal({"Standardprofil", "Benutzerdefiniert"}, again.SolteVikGetAvailableProfileNames("ElementKatalogTreeGridNeu", "SINGLEUSER"))
        ' The shared default is still there to go back to.
        again.SolteVikChangeProfile("Standardprofil")
        ' The shared default gives Kurztext a width of 420 again, and a grid built after that also
        ' starts with 420, so the choice of profile is kept too.
        Assert.Equal(420, again.Cols("Kurztext").Width)
        Assert.Equal(420, Grid().Cols("Kurztext").Width)
    End Sub
End Class
