Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Print and reports of the estimate, run from frmStart's menus.
''' </summary>
Public Class PrintTests

    ''' <summary>
    ''' Grafische Darstellung: the positions of the estimate are handed to the chart program
    ''' (bp_Chart, outside: its stand-in opens a window with the chart's title and footer).
    ''' </summary>
    <Fact>
    Public Sub ChartShowsThePositionsOfTheEstimate()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(330, "G-33", 3300)
        Position(kg, "0010", "Fenster", 6, 700D)
        Dim diagramm As Form = Nothing
        MitSchaetzung(330, 3300,
            Sub(form, grid)
                MitDialog(Of frmDiagramme)(
                    Sub(dialog)
                        TestSetup.Find(Of RadioButton)(dialog, "rabPosEle").Checked = True
                        TestSetup.Find(Of Button)(dialog, "btnOk").PerformClick()
                        diagramm = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text.StartsWith("Projekt: G-33"))
                        dialog.Close()
                    End Sub,
                    Sub() Klick(form, "mnuGrafischeDarstellung"))
            End Sub)
        Assert.NotNull(diagramm)
        Assert.Contains("Schätzung G-33", diagramm.Text)
        Assert.Contains(diagramm.Controls.Cast(Of Control), Function(c) c.Text.Contains("4,200.00") OrElse c.Text.Contains("4.200,00"))
    End Sub

    ''' <summary>Kosten DIN 276 (KostenDIN276.exe, outside) reports from an element calculation: a project without one is told so.</summary>
    <Fact>
    Public Sub KostenDin276NeedsAnElementCalculation()
        NeuesProjekt(370, "G-37", 3700)
        Dim messages = MitSchaetzung(370, 3700, Sub(form, grid) Klick(form, "RibbonButtonKostenDIN276StartReports"))
        Assert.Contains(messages, Function(m) m.Contains("keine Elementkalkulation"))
    End Sub
End Class
