// Stand-in for the chart class bp_ChartCls of the outside component bp_Chart (a VB6 charting
// program that is not to be had). Plain: it holds the chart's settings and the grid it charts,
// and ShowChart opens a window with the chart's title, axis titles and footer.
namespace bp_Chart
{
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    [ProgId("bp_Chart.bp_ChartCls"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class bp_ChartCls
    {
        private object dataMember;

        public bool bFlexVisible { get; set; }
        public string sDiagrammFusstext { get; set; } = "";
        public string sDiagrammTitel { get; set; } = "";
        public string sTitelAchseX { get; set; } = "";
        public string sTitelAchseY { get; set; } = "";
        public bool bReihenAlsSpalten { get; set; }
        public int DiagrammTyp { get; private set; }
        public int Projektion { get; private set; }

        public void Set3DView(int nRotation, int nElevation)
        {
        }

        public void SetDiagrammTyp(int nTyp)
        {
            DiagrammTyp = nTyp;
        }

        public void SetProjektion(int nProjektion)
        {
            Projektion = nProjektion;
        }

        /// <summary>
        /// The grid whose rows are the chart's data.
        /// </summary>
        public void SetDataMember(object oData)
        {
            dataMember = oData;
        }

        public void ShowChart()
        {
            var form = new Form { Text = sDiagrammTitel, Width = 600, Height = 400 };
            form.Controls.Add(new Label { Dock = DockStyle.Fill, Text = sTitelAchseY + " / " + sTitelAchseX, TextAlign = System.Drawing.ContentAlignment.MiddleCenter });
            form.Controls.Add(new Label { Dock = DockStyle.Bottom, Text = sDiagrammFusstext });
            form.Show();
        }
    }
}
