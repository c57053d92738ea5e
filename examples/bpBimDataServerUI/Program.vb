Imports System.Xml.Linq
Imports bp_BimDataServer

' Example host of 044_bpBimDataServerUI: first does the BIM server's part, filling its stand-in with
' what evaluating the model Haus.ifc gives (two walls with length, height and area). Then it does the
' AVA program's part: evaluates the model for project 4711, asks the user for the BIM quantities of a
' position in m² (project chooser, then elements and variable), prints them, lets the north wall grow
' in the model and refreshes each stored quantity, printing its status (1 same, 2 changed).
' Usage: bpBimDataServerUI.Example.exe
Module Program
    Private Function Wall(id As Integer, code As String, text As String, ifcGuid As String, guid As String, length As Double) As SrvTopologyData
        Dim topology As New SrvTopologyData(id, code, text) With {.CadLink = New SrvCadLinkGuid With {.Drawing = "Haus.ifc", .GUID = New Guid(guid)}}
        topology.AddVariable("IFCGUID", 0, "", ifcGuid)
        topology.AddVariable("L", length, "m", "")
        topology.AddVariable("H", 2.5, "m", "")
        topology.AddVariable("Fläche", length * 2.5, "m²", "L*H=")
        Return topology
    End Function

    <STAThread>
    Function Main() As Integer
        Dim model As New SrvModel With {.CadInterface = TCadInterface.Ifc}
        model.Topologies.Add(Wall(1, "1.1", "Wand Nord", "0$AXnEMsrEVugR31qkFqfR", "3f2a1c4e-5b6d-4e7f-8a9b-0c1d2e3f4a5b", 5))
        model.Topologies.Add(Wall(2, "1.2", "Wand Süd", "1ydcPvT2L0tfHBu7$1_Ghd", "7c9e6679-7425-40de-944b-e07fc1f90ae7", 4))
        SrvStore.Models("Haus.ifc") = model

        Using ui As New bp_BimDataServerUI.clsBimDataServerUI
            Console.WriteLine("evaluated: " & ui.EvaluateModel("4711", "Haus.ifc"))
            Dim xml As String = ""
            If Not ui.GetQuantityData(0, "", "m2", "Fläche", xml) Then
                Console.WriteLine("nothing picked")
                Return 1
            End If
            Console.WriteLine(xml)

            model.Topologies(0).VariableList(1).Variable.Menge = 6
            model.Topologies(0).VariableList(3).Variable.Menge = 15
            For Each statement In XDocument.Parse(xml).Root.Elements("QuantityStatement")
                Dim stored As String = String.Format("<P3>1</P3><QTY>{0}</QTY><VARNAME>{1}</VARNAME><VARFORMULA>{2}</VARFORMULA><VALFORMULA>{3}</VALFORMULA><CADELEMKEY>{4}</CADELEMKEY>",
                    statement.Element("VarValue").Value, statement.Element("VarName").Value, statement.Element("VarFormula").Value, statement.Element("ValFormula").Value, statement.Element("CadElementKey").Value)
                Dim result As String = "", status As Integer
                ui.GetActualQuantityData("4711", stored, result, status)
                Console.WriteLine(statement.Element("LktCode").Value & ": status " & status & " " & result)
            Next
        End Using
        Return 0
    End Function
End Module
