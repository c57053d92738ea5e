Imports System.Reflection
Imports System.Xml.Linq
Imports bp_BimDataServer
Imports bp_BimDataServerUI
Imports Xunit

''' <summary>
''' BIM quantities of project 4711 through the BIM server stand-in, which holds what evaluating the
''' model Haus.ifc gives (two walls and a slab with their quantities) and the extension Anbau.ifc
''' (one wall). The user's part in the dialogs is played by a timer.
''' </summary>
Public Class BimQuantityTests
    ' IFC GUIDs of the CAD elements and their GUIDs.
    Private Const WandNord As String = "0$AXnEMsrEVugR31qkFqfR", WandNordGuid As String = "3f2a1c4e-5b6d-4e7f-8a9b-0c1d2e3f4a5b"
    ''' <summary>
    ''' Each pair is the element's compressed IFC GUID and the GUID of its CAD link. The IFC GUID is
    ''' what a quantity statement carries as its CadElementKey, and what a refresh looks the element
    ''' up by.
    ''' </summary>
    Private Const WandSued As String = "1ydcPvT2L0tfHBu7$1_Ghd", WandSuedGuid As String = "7c9e6679-7425-40de-944b-e07fc1f90ae7"
    Private Const Decke As String = "2XiiFKvVP7YQlDxm4ZHMU9", DeckeGuid As String = "a1b2c3d4-e5f6-4789-abcd-ef0123456789"
    Private Const WandOst As String = "0FZwrRsSj6dw5bS8PtA9KE", WandOstGuid As String = "0f8fad5b-d9cb-469f-a165-70867728950e"

    ''' <summary>
    ''' These are the texts of every message box that AsUser closed. Each test ends by asserting
    ''' this list: empty where no message may appear, otherwise the exact texts in order.
    ''' </summary>
    Private ReadOnly Messages As New List(Of String)

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the shared SrvStore is emptied and refilled
    ''' before every test. Haus.ifc gives wall 1.1 with L=5 (area 12.5), wall 1.2 with L=4 (area 10)
    ''' and slab 2.1 with area 20 and volume 4. Anbau.ifc gives only wall 3.1 with L=3.
    ''' </summary>
    Public Sub New()
        SrvStore.Projects.Clear()
        SrvStore.Models.Clear()
        Dim haus As New SrvModel With {.CadInterface = TCadInterface.Ifc}
        haus.Topologies.Add(Wall(1, "1.1", "Wand Nord", WandNord, WandNordGuid, 5))
        haus.Topologies.Add(Wall(2, "1.2", "Wand Süd", WandSued, WandSuedGuid, 4))
        Dim slab = Element(3, "2.1", "Decke", Decke, DeckeGuid)
        slab.AddVariable("L", 5, "m", "")
        slab.AddVariable("B", 4, "m", "")
        slab.AddVariable("D", 0.2, "m", "")
        slab.AddVariable("Fläche", 20, "m²", "L*B=")
        slab.AddVariable("Volumen", 4, "m³", "L*B*D=")
        haus.Topologies.Add(slab)
        SrvStore.Models("Haus.ifc") = haus
        Dim anbau As New SrvModel With {.CadInterface = TCadInterface.Ifc}
        anbau.Topologies.Add(Wall(1, "3.1", "Wand Ost", WandOst, WandOstGuid, 3))
        SrvStore.Models("Anbau.ifc") = anbau
    End Sub

    ''' <summary>
    ''' The IFCGUID variable holds no quantity; its formula slot carries the IFC GUID. Every element
    ''' made here links to the drawing Haus.ifc, the wall placed in Anbau.ifc included.
    ''' </summary>
    Private Shared Function Element(id As Integer, code As String, text As String, ifcGuid As String, guid As String) As SrvTopologyData
        Dim topology As New SrvTopologyData(id, code, text) With {.CadLink = New SrvCadLinkGuid With {.Drawing = "Haus.ifc", .GUID = New Guid(guid)}}
        topology.AddVariable("IFCGUID", 0, "", ifcGuid)
        Return topology
    End Function

    Private Shared Function Wall(id As Integer, code As String, text As String, ifcGuid As String, guid As String, length As Double) As SrvTopologyData
        Dim topology = Element(id, code, text, ifcGuid, guid)
        topology.AddVariable("L", length, "m", "")
        topology.AddVariable("H", 2.5, "m", "")
        topology.AddVariable("Fläche", length * 2.5, "m²", "L*H=")
        Return topology
    End Function

    ''' <summary>
    ''' Runs the job while a timer takes the user's steps, one for each window that opens, in order;
    ''' a step that returns False is tried again at the next tick. Message boxes are closed and their
    ''' texts kept in Messages.
    ''' </summary>
    Private Function AsUser(Of T)(job As Func(Of T), ParamArray steps() As Func(Of Form, Boolean)) As T
        ' The steps are used strictly in order. The front step is offered each visible, unmarked
        ' form in turn. Once it returns True it is removed, and the next step may act on the next
        ' form in the same tick.
        Dim pending As New Queue(Of Func(Of Form, Boolean))(steps)
        ' The timer is started before the job and ticks on this thread. Its steps can therefore
        ' only run while the job's dialogs pump messages.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    For Each f In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Visible AndAlso o.Tag Is Nothing).ToList()
                        If f.GetType.Name = "MessageBoxForm" Then
                            ' Setting the Tag marks the box, so a later tick, while the box is
                            ' still closing, neither records it again nor hands it to a step.
                            f.Tag = "handled"
                            ' The box's text is read from its private field, because the box is a
                            ' form without a public text property.
                            Messages.Add(CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                            f.Close()
                        ElseIf pending.Count > 0 AndAlso pending.Peek()(f) Then
                            pending.Dequeue()
                        End If
                    Next
                End Sub
            timer.Start()
            Dim result As T = job()
            ' Steps left over mean that a window never appeared or that a step never succeeded.
            Assert.Empty(pending)
            Return result
        End Using
    End Function

    Private Shared Function Control(Of TControl As Control)(f As Form, name As String) As TControl
        ' The search covers nested controls. Single throws if the name matches no control or more
        ' than one, so a renamed control fails the test at once.
        Return DirectCast(f.Controls.Find(name, True).Single, TControl)
    End Function

    ''' <summary>The user picks project 4711 in the project chooser, once its list is loaded.</summary>
    Private Shared Function PickProject(f As Form) As Boolean
        ' Row 0 is the header and column 1 holds the project number. The step returns False while
        ' the list is still loading, so AsUser tries it again at the next tick.
        Dim grid = Control(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "C1FgProjects")
        For row = 1 To grid.Rows.Count - 1
            If CStr(grid(row, 1)) = "4711" Then
                grid.RowSel = row
                Control(Of Button)(f, "C1BtnOK").PerformClick()
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Each statement becomes its seven fields joined by "|" in the order listed, for example
    ''' 1.1|Wand Nord|Fläche|L*H=|5*2.5=|12.5|&lt;IFC GUID&gt;. A missing field makes .Value throw.
    ''' </summary>
    Private Shared Function Statements(xml As String) As String()
        Return XDocument.Parse(xml).Root.Elements("QuantityStatement").Select(
            Function(s) String.Join("|", {"LktCode", "LktName", "VarName", "VarFormula", "ValFormula", "VarValue", "CadElementKey"}.Select(Function(n) s.Element(n).Value))).ToArray
    End Function

    <Fact>
    Public Sub ThePositionTakesTheQuantitiesOfTheCheckedElementsInItsUnit()
        Using ui As New clsBimDataServerUI
            Assert.True(ui.EvaluateModel("4711", "Haus.ifc"))
            Dim offered As String() = Nothing
            Dim xml As String = ""
            ' With no project given, the chooser opens first (PickProject) and the element dialog
            ' second. Items 0 and 2 are walls 1.1 and 2.1, while wall 1.2 stays unchecked.
            Assert.True(AsUser(Function() ui.GetQuantityData(0, "", "m2", "", xml),
                               AddressOf PickProject,
                               Function(f)
                                   Dim list = Control(Of ListView)(f, "LvTopologies")
                                   list.Items(0).Checked = True
                                   list.Items(2).Checked = True
                                   Dim names = Control(Of ComboBox)(f, "CboVarName")
                                   offered = names.Items.Cast(Of String).ToArray
                                   names.Text = "Fläche"
                                   Control(Of Button)(f, "BtnOK").PerformClick()
                                   Return True
                               End Function))
            ' Only the variables in the position's unit (m² as m2) are offered.
            Assert.Equal({"Fläche"}, offered)
            ' Two statements are produced, one for each checked element, and the variables in the
            ' value formula are replaced by their quantities (L*B= becomes 5*4=).
            Assert.Equal({"1.1|Wand Nord|Fläche|L*H=|5*2.5=|12.5|" & WandNord, "2.1|Decke|Fläche|L*B=|5*4=|20|" & Decke}, Statements(xml))

            ' Cancel in the project chooser picks nothing.
            Assert.False(AsUser(Function() ui.GetQuantityData(0, "", "m2", "", xml),
                                Function(f)
                                    Control(Of Button)(f, "C1BtnCancel").PerformClick()
                                    Return True
                                End Function))
        End Using
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub EachProjectOffersItsOwnElements()
        Using ui As New clsBimDataServerUI
            Assert.True(ui.EvaluateModel("4711", "Haus.ifc"))
            Assert.True(ui.EvaluateModel("4712", "Anbau.ifc"))
            ' The user reads the elements offered and cancels.
            Dim offered As New List(Of String)
            ' The same step serves all four calls: it records the codes listed in the element
            ' dialog and cancels, which makes each call return False.
            Dim readAndCancel = Function(f As Form) As Boolean
                                    offered.Add(String.Join(" ", Control(Of ListView)(f, "LvTopologies").Items.Cast(Of ListViewItem).Select(Function(i) i.Text)))
                                    Control(Of Button)(f, "BtnCancel").PerformClick()
                                    Return True
                                End Function
            Dim xml As String = ""
            For Each project In {"4711", "4712"}
                ' With a project number given, no chooser opens, and the one step acts on the
                ' element dialog.
                Assert.False(AsUser(Function() ui.GetQuantityData(0, project, "m2", "", xml), readAndCancel))
            Next
            For Each model In {"4711|Haus.ifc", "4712|Anbau.ifc"}
                Assert.False(AsUser(Function() ui.GetQuantityDataExtended(0, model.Split("|"c)(0), model.Split("|"c)(1), "m2", "", xml), readAndCancel))
            Next
            ' Haus.ifc's three codes are offered for 4711 and Anbau's single code for 4712, both
            ' with and without the model name.
            Assert.Equal({"1.1 1.2 2.1", "3.1", "1.1 1.2 2.1", "3.1"}, offered)
        End Using
        Assert.Empty(Messages)
    End Sub

    Private Shared Function Field(fragment As String, name As String) As String
        ' The stored entry is a run of sibling elements, so it is wrapped in a root element before
        ' it is parsed.
        Return XElement.Parse("<CADInfo>" & fragment & "</CADInfo>").Element(name).Value
    End Function

    <Fact>
    Public Sub ARefreshedQuantityTellsWhetherTheModelChangedItOrLacksItsElementOrVariable()
        Using ui As New clsBimDataServerUI
            Assert.True(ui.EvaluateModel("4711", "Haus.ifc"))
            Dim refresh = Function(qty As String, varName As String, formula As String, key As String) As String
                              Dim result As String = "", status As Integer
                              ' The stored entry always carries the value formula 5*2.5=, so a
                              ' result that keeps that formula shows that the entry was left
                              ' unchanged.
                              Dim stored = "<P3>1</P3><QTY>" & qty & "</QTY><VARNAME>" & varName & "</VARNAME><VARFORMULA>" & formula & "</VARFORMULA><VALFORMULA>5*2.5=</VALFORMULA><CADELEMKEY>" & key & "</CADELEMKEY>"
                              Assert.True(ui.GetActualQuantityData("4711", stored, result, status))
                              Return status & "|" & Field(result, "QTY") & "|" & Field(result, "VALFORMULA")
                          End Function

            ' Unchanged at three decimals: status 1, the stored entry stays as it was.
            Assert.Equal("1|12.5|5*2.5=", refresh("12.5", "Fläche", "L*H=", WandNord))
            ' 12.5004 and the model's 12.5 agree at three decimals. The status is 1 and the stored
            ' 12.5004 comes back as it was, not 12.5.
            Assert.Equal("1|12.5004|5*2.5=", refresh("12.5004", "Fläche", "L*H=", WandNord))

            ' The wall grew longer in the model: status 2 with the new quantity and its formula, by
            ' the variable's name or by the formula.
            Dim wall = SrvStore.FindProject("4711").TopologyList(0)
            wall.VariableList.Single(Function(v) v.Variable.Name = "L").Variable.Menge = 6
            wall.VariableList.Single(Function(v) v.Variable.Name = "Fläche").Variable.Menge = 15
            Assert.Equal("2|15|6*2.5=", refresh("12.5", "Fläche", "L*H=", WandNord))
            ' The variable name is empty here, so the variable is found through its formula L*H=.
            Assert.Equal("2|15|6*2.5=", refresh("12.5", "", "L*H=", WandNord))

            ' The element is gone (3) or has no such variable (4): quantity 0, no formula.
            Assert.Equal("3|0|", refresh("12.5", "Fläche", "L*H=", WandOst))
            Assert.Equal("4|0|", refresh("12.5", "Volumen", "", WandNord))
        End Using
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub AModelIsEvaluatedChangedAndDeleted()
        Using ui As New clsBimDataServerUI
            Assert.False(ui.IsModelEvaluated("4711", "Haus.ifc"))
            ' The model project is made in the MODEL folder and evaluated.
            Assert.True(ui.EvaluateModel("4711", "Haus.ifc"))
            ' The model project is a folder named after the project number, placed under the
            ' directory that the settings list as MODEL.
            Assert.True(IO.Directory.Exists(IO.Path.Combine(Calletra_Eintrag("Datei Verzeichnisse", "MODEL", ""), "4711")))
            Assert.True(ui.IsModelEvaluated("4711", "Haus.ifc"))

            ' After the change, the new model counts as not evaluated until it is evaluated again.
            ' Repeating the same change returns False.
            Assert.True(ui.ChangeModel("4711", "Haus.ifc", "Anbau.ifc"))
            Assert.False(ui.IsModelEvaluated("4711", "Anbau.ifc"))
            Assert.False(ui.ChangeModel("4711", "Haus.ifc", "Anbau.ifc"))
            Assert.True(ui.EvaluateModel("4711", "Anbau.ifc"))
            Assert.True(ui.IsModelEvaluated("4711", "Anbau.ifc"))
            ' Re-evaluating replaces the project's elements, leaving only Anbau's wall 3.1.
            Assert.Equal({"3.1"}, SrvStore.FindProject("4711").TopologyList.Select(Function(t) t.Topology.Code))

            ' A second delete returns False. Afterwards the refresh below fails and reports the
            ' first message.
            Assert.True(ui.DeleteModelProject("4711"))
            Assert.False(ui.IsModelEvaluated("4711", "Anbau.ifc"))
            Assert.False(ui.DeleteModelProject("4711"))
            ' A deleted model project gives no quantities.
            Assert.False(AsUser(Function() ui.GetActualQuantityData("4711", "<QTY>3</QTY><VARNAME>L</VARNAME><CADELEMKEY>" & WandOst & "</CADELEMKEY>", "", 0)))

            ' A model that the server cannot evaluate is reported.
            Assert.False(AsUser(Function() ui.EvaluateModel("4712", "Unbekannt.ifc")))
        End Using
        Assert.Equal({"Modell Projekt ""4711"" nicht vorhanden", "Modell Auswertung ""Unbekannt.ifc"" abgebrochen"}, Messages)
    End Sub
End Class
