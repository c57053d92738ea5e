// Stand-in for the project-data control bp_Projekt of the outside ActiveX component bp_Pro (a
// VB6 control that is not to be had). It shows a project's number and description and keeps
// them in the table Projekt of PROJEKT.BP3DB in the project folder that AldeTra.INI names
// ([Datei Verzeichnisse] PROJEKT), through the Jet stand-in: bRead loads a project, lNeu starts
// a new one, bSave writes it and reports ProjektSaved (and, for a changed number, ElementRenamed
// and ProjektNrUpdate), bProjekt_delete deletes one. The address, LV and print functions of the
// control are plain.
namespace bp_Pro
{
    using System;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Text;
    using System.Windows.Forms;
    using OleDbStandIn;

    [ProgId("bp_Pro.bp_Projekt"), ClassInterface(ClassInterfaceType.None)]
    public class bp_ProjektStandIn : UserControl, bp_Projekt
    {
        private readonly TextBox txtProNr = new TextBox { Left = 110, Top = 8, Width = 160 };
        private readonly TextBox txtProBez = new TextBox { Left = 110, Top = 36, Width = 320 };
        private int projId = -1;
        private string savedProNr = "";
        private string savedProBez = "";
        private bool dirty;
        private bool readOnly;
        private bool loading;
        private int lvIdPositioniert;
        private short activTab;
        private int appHutStrukturId;
        private string info = "";

        public event __bp_Projekt_ChangeEventHandler Change;
        public event __bp_Projekt_ErrorLoadEventHandler ErrorLoad;
        public event __bp_Projekt_ErrorSaveEventHandler ErrorSave;
        public event __bp_Projekt_ProjektNrUpdateEventHandler ProjektNrUpdate;
        public event __bp_Projekt_ElementRenamedEventHandler ElementRenamed;
        public event __bp_Projekt_ProjektSavedEventHandler ProjektSaved;

        // The control's own error, outline-sum, key and mouse events: the stand-in raises none.
        event __bp_Projekt_oErrEventHandler __bp_Projekt_Event.oErr { add { } remove { } }
        event __bp_Projekt_SumGliederungEventHandler __bp_Projekt_Event.SumGliederung { add { } remove { } }
        event __bp_Projekt_KeyPressEventHandler __bp_Projekt_Event.KeyPress { add { } remove { } }
        event __bp_Projekt_MouseDownEventHandler __bp_Projekt_Event.MouseDown { add { } remove { } }
        event __bp_Projekt_MouseMoveEventHandler __bp_Projekt_Event.MouseMove { add { } remove { } }
        event __bp_Projekt_MouseUpEventHandler __bp_Projekt_Event.MouseUp { add { } remove { } }

        public bp_ProjektStandIn()
        {
            Controls.Add(new Label { Text = "Projekt-Nr.", Left = 8, Top = 11, Width = 100 });
            Controls.Add(new Label { Text = "Bezeichnung", Left = 8, Top = 39, Width = 100 });
            Controls.Add(txtProNr);
            Controls.Add(txtProBez);
            txtProNr.TextChanged += TextEdited;
            txtProBez.TextChanged += TextEdited;
        }

        /// <summary>
        /// The project database: PROJEKT.BP3DB in the project folder that AldeTra.INI names.
        /// </summary>
        public static string ProjektDatabase()
        {
            var folder = new StringBuilder(1024);
            GetPrivateProfileString("Datei Verzeichnisse", "PROJEKT", "", folder, folder.Capacity, "AldeTra.INI");
            return Path.Combine(folder.ToString(), "PROJEKT.BP3DB");
        }

        [DllImport("kernel32", CharSet = CharSet.Ansi)]
        private static extern int GetPrivateProfileString(string section, string key, string defaultValue, StringBuilder value, int size, string fileName);

        private static OleDbConnection Open()
        {
            var connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + ProjektDatabase());
            connection.Open();
            return connection;
        }

        private static OleDbCommand Command(OleDbConnection connection, string sql, params object[] values)
        {
            var command = new OleDbCommand(sql, connection);
            foreach (object value in values) command.Parameters.AddWithValue("?", value);
            return command;
        }

        private void TextEdited(object sender, EventArgs e)
        {
            if (loading) return;
            dirty = true;
            Change?.Invoke(ref projId);
        }

        private void Show(int id, string proNr, string proBez)
        {
            loading = true;
            projId = id;
            savedProNr = proNr;
            savedProBez = proBez;
            txtProNr.Text = proNr;
            txtProBez.Text = proBez;
            txtProNr.Enabled = id <= 0;
            dirty = false;
            loading = false;
        }

        public int lNeu()
        {
            Show(-1, "", "");
            return projId;
        }

        /// <summary>
        /// Loads the project lProjID, or by its number sProjNum when lProjID is not above 0.
        /// </summary>
        public bool bRead(ref int lProjID, ref string sProjNum)
        {
            try
            {
                using (var connection = Open())
                using (var reader = (lProjID > 0
                    ? Command(connection, "SELECT ID, ProNr, ProBez FROM Projekt WHERE ID = ?", lProjID)
                    : Command(connection, "SELECT ID, ProNr, ProBez FROM Projekt WHERE ProNr = ?", sProjNum ?? "")).ExecuteReader())
                {
                    if (!reader.Read()) return false;
                    Show(Convert.ToInt32(reader["ID"]), Convert.ToString(reader["ProNr"]), Convert.ToString(reader["ProBez"]));
                    return true;
                }
            }
            catch (Exception ex)
            {
                object error = ex;
                ErrorLoad?.Invoke(ref error);
                return false;
            }
        }

        /// <summary>
        /// Writes the shown project: a new one is added, an existing one updated. A project needs
        /// a number.
        /// </summary>
        public bool bSave()
        {
            string proNr = txtProNr.Text.Trim();
            string proBez = txtProBez.Text;
            if (proNr == "") return false;
            bool neu = projId <= 0;
            string oldProNr = savedProNr;
            bool nrChanged = !neu && proNr != oldProNr;
            bool bezChanged = proBez != savedProBez;
            try
            {
                using (var connection = Open())
                {
                    if (neu)
                    {
                        Command(connection, "INSERT INTO Projekt (ProNr, ProBez) VALUES (?, ?)", proNr, proBez).ExecuteNonQuery();
                        projId = Convert.ToInt32(Command(connection, "SELECT MAX(ID) FROM Projekt WHERE ProNr = ?", proNr).ExecuteScalar());
                    }
                    else
                    {
                        Command(connection, "UPDATE Projekt SET ProNr = ?, ProBez = ? WHERE ID = ?", proNr, proBez, projId).ExecuteNonQuery();
                    }
                }
            }
            catch (Exception ex)
            {
                object error = ex;
                ErrorSave?.Invoke(ref error);
                return false;
            }
            Show(projId, proNr, proBez);
            int id = projId;
            string sD = "";
            bool groesseChanged = false;
            ProjektSaved?.Invoke(ref id, ref proNr, ref proBez, ref neu, ref nrChanged, ref bezChanged, ref groesseChanged, ref sD);
            if (nrChanged)
            {
                string typ = "PR";
                ElementRenamed?.Invoke(ref typ, ref oldProNr, ref proNr);
            }
            if (nrChanged || bezChanged) ProjektNrUpdate?.Invoke();
            return true;
        }

        public bool bProjekt_delete(ref int lProjektId)
        {
            int deleted;
            using (var connection = Open())
            {
                deleted = Command(connection, "DELETE FROM Projekt WHERE ID = ?", lProjektId).ExecuteNonQuery();
            }
            if (lProjektId == projId) Show(-1, "", "");
            return deleted > 0;
        }

        public void bSetProNrEnabled(ref bool bTrueOrFalse)
        {
            txtProNr.Enabled = bTrueOrFalse && !readOnly;
        }

        public string get_sProjNum() => txtProNr.Text;

        public void set_sProjNum(ref string p0)
        {
            txtProNr.Text = p0 ?? "";
        }

        public int lProjID => projId;

        public string sProjBez
        {
            get => txtProBez.Text;
            set => txtProBez.Text = value ?? "";
        }

        public bool bDirty
        {
            get => dirty;
            set => dirty = value;
        }

        public bool bReadOnly
        {
            get => readOnly;
            set
            {
                readOnly = value;
                txtProNr.ReadOnly = value;
                txtProBez.ReadOnly = value;
            }
        }

        public int hwnd => Handle.ToInt32();

        public bool bDontAsk_Delete { set { } }
        public bool bIsHandwerker { set { } }
        public string sAdrSortField => "";
        public object oStatusPanel { get; set; }
        public bool bHidePreise { set { } }
        public object bIsEasy { set { } }
        public object sProjWaehrung { get; set; }
        public string sProgKey { get; set; }
        public object oToolbar { get; set; }
        public object oSuch { get; set; }
        public string sFormName { get; set; }
        public bool bClicked_Yes { get; set; }
        public bool bIsRVProjekt { get; set; }

        stdole.StdFont _bp_Projekt.Font { get; set; }

        public int get_lLvId_Positioniert() => lvIdPositioniert;
        public void set_lLvId_Positioniert(ref int p0) => lvIdPositioniert = p0;
        public short get_ActivTab() => activTab;
        public void set_ActivTab(ref short p0) => activTab = p0;
        public int get_lAppHutStrukturId() => appHutStrukturId;
        public void set_lAppHutStrukturId(ref int p0) => appHutStrukturId = p0;
        public string get_sInfo() => info;
        public void set_sInfo(ref string p0) => info = p0 ?? "";

        public int SchnelldruckWanted(ref string sWanted) => 0;
        public void SelAuftraggeberAdr() { }
        public void FillAuftraggeberLabels(ref int lAdrID) { }
        public bool Save_Flex_flPrAdr() => true;
        public bool bSaveAs(ref string sNewProjNum, ref int lProjID2Change) => false;
        public bool Assistent_ActionWanted(ref string sWanted, [Optional] ref string sD) => false;
        public bool bProjDelete(ref int lProjID, ref string sProjNr) => bProjekt_delete(ref lProjID);
        public bool Projekt_File_Scanning(ref string sProjektNr_alt, ref string sProjektNr_neu) => true;
        public bool bProjekt_rename(ref int lProjektId) => false;
        public string GetIDList_ProjAdr() => "";
        public bool bLoeschAllLvs(ref int lProId, [Optional] ref bool bPapierkorb) => false;
        public bool bLoeschLV(ref bp_Databasewrapper.Database DbProOpt, ref bp_Databasewrapper.RecordSet RsProLvOpt, ref int lLvid, [Optional] ref bool bPapierkorb) => false;
        public bool Save_Flex_ProjAdr_KostenTR() => true;
    }
}
