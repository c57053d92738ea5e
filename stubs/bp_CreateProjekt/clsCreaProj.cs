// Stand-in for clsCreaProj of the outside component bp_CreateProjekt (a VB6 dialog that creates a
// project in a structure, not to be had). Its dialog holds the project control of bp_Pro (its
// stand-in): the user gives the new project's number and description, OK saves the project as that
// control does and puts it, open, into the structure given; the answer is its id, and its call
// parameters are those the project tree hands on. Cancel creates none (0). No rights are set. The
// interface GUID is the stand-in's own.
namespace bp_CreateProjekt
{
    using System.Drawing;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using OleDbStandIn;

    [ComImport, Guid("4A1D7E52-8F3B-4C69-9E04-7B2C5D8A3F15"), CoClass(typeof(clsCreaProjClass))]
    public interface clsCreaProj
    {
        int StrukFilterID { get; set; }

        /// <summary>
        /// Whether the new project's rights were put into the rights table of the caller.
        /// </summary>
        bool bSetBerechtigungenInDic { get; }

        /// <summary>
        /// Creates a project in the structure; its id, or 0 when none was created.
        /// </summary>
        int CreateProjekt(int lStrukFilterID);

        /// <summary>
        /// The call parameters of the project created last, for the caller to hand on.
        /// </summary>
        string OutAufrufparameter { get; }
    }

    [ClassInterface(ClassInterfaceType.None)]
    public class clsCreaProjClass : clsCreaProj
    {
        public int StrukFilterID { get; set; }

        public bool bSetBerechtigungenInDic => false;

        public string OutAufrufparameter { get; private set; } = "";

        public int CreateProjekt(int lStrukFilterID)
        {
            int id;
            string proNr;
            using (var dialog = new Form { Text = "Projekt anlegen", ClientSize = new Size(450, 110), StartPosition = FormStartPosition.CenterScreen })
            {
                var projekt = new bp_Pro.bp_ProjektStandIn { Dock = DockStyle.Fill };
                var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 34, FlowDirection = FlowDirection.RightToLeft };
                buttons.Controls.Add(new Button { Text = "Abbrechen", DialogResult = DialogResult.Cancel });
                buttons.Controls.Add(new Button { Text = "OK", DialogResult = DialogResult.OK });
                dialog.Controls.Add(projekt);
                dialog.Controls.Add(buttons);
                projekt.lNeu();
                if (dialog.ShowDialog() != DialogResult.OK || !projekt.bSave()) return 0;
                id = projekt.lProjID;
                proNr = projekt.get_sProjNum().Trim();
            }
            using (var connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + bp_Pro.bp_ProjektStandIn.ProjektDatabase()))
            using (var command = new OleDbCommand("UPDATE Projekt SET StrukturId = ?, Projektstatus = ? WHERE ID = ?", connection))
            {
                connection.Open();
                command.Parameters.AddWithValue("?", lStrukFilterID);
                command.Parameters.AddWithValue("?", true);
                command.Parameters.AddWithValue("?", id);
                command.ExecuteNonQuery();
            }
            // "#0", the structure (when there is one), the project's id and number, separated by
            // Chr(158) as the callers split them.
            char separator = Microsoft.VisualBasic.Strings.Chr(158);
            OutAufrufparameter = "#0" + separator + (lStrukFilterID > 0 ? "STRUKTURID:" + lStrukFilterID + separator : "") + "PRJID:" + id + separator + "PRJ:" + proNr;
            return id;
        }
    }
}
