// Stand-in for the dialogs of the outside runtime component bp_Runtime: the error box (bp_Fehler),
// the helpers of bp_Misc (its question box with own buttons and a check box; web pages, info
// screens, registry and ini helpers are plain and do nothing) and the plain bp_bffDialog.
namespace bp_Runtime
{
    using System;
    using System.Drawing;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using Microsoft.VisualBasic;
    using VBA;

    [ProgId("bp_Runtime.bp_Fehler")]
    public class bp_FehlerStandIn : bp_Fehler
    {
        /// <summary>
        /// While set, the next error message is not shown; showing it resets the flag.
        /// </summary>
        public bool NoVisibleNextMsg { get; set; }

        bool _bp_Fehler.get_NoVisibleNextMsg() => NoVisibleNextMsg;

        void _bp_Fehler.set_NoVisibleNextMsg(ref bool p0)
        {
            NoVisibleNextMsg = p0;
        }

        /// <summary>
        /// Shows the error with the text as an error box.
        /// </summary>
        public VbMsgBoxResult EMI(ref object oErr, [Optional] string sMsgText, [Optional] string sMsgTitel)
        {
            return Show(oErr, sMsgText, sMsgTitel, MessageBoxIcon.Error);
        }

        /// <summary>
        /// Shows the error with the text as a warning.
        /// </summary>
        public VbMsgBoxResult EMW(ref object oErr, [Optional] string sMsgText, [Optional] string sMsgTitel)
        {
            return Show(oErr, sMsgText, sMsgTitel, MessageBoxIcon.Warning);
        }

        public void ErrorMsg(ref object oErr, [Optional] string sMsgText, [Optional] string sMsgTitel)
        {
            Show(oErr, sMsgText, sMsgTitel, MessageBoxIcon.Error);
        }

        private VbMsgBoxResult Show(object oErr, string sMsgText, string sMsgTitel, MessageBoxIcon icon)
        {
            if (NoVisibleNextMsg)
            {
                NoVisibleNextMsg = false;
                return VbMsgBoxResult.vbOK;
            }
            string error;
            if (oErr is ErrObject err)
                error = err.Number + ": " + err.Description;
            else if (oErr is Exception ex)
                error = ex.Message;
            else
                error = Convert.ToString(oErr);
            string text = string.IsNullOrEmpty(sMsgText) ? error : sMsgText + Environment.NewLine + Environment.NewLine + error;
            return (VbMsgBoxResult)MessageBox.Show(text, sMsgTitel ?? "", MessageBoxButtons.OK, icon);
        }
    }

    [ProgId("bp_Runtime.bp_Misc")]
    public class bp_MiscStandIn : bp_Misc
    {
        /// <summary>
        /// Shows the text up to its first "#" with one button for each part after a "#" (one OK
        /// button if there is none) and, if txtChkHinweis is given, a check box with that text.
        /// Returns the number of the button pressed, from 1; closing the box presses the last.
        /// </summary>
        public short Message(ref string sText, ref string sTitel, ref VbMsgBoxStyle vbMsgIcon, [Optional, DefaultParameterValue("")] ref string txtChkHinweis, [Optional, DefaultParameterValue(false)] ref bool bChecked)
        {
            string[] parts = (sText ?? "").Split('#');
            string[] buttons = parts.Length > 1 ? parts : new[] { "", "OK" };
            short pressed = (short)(buttons.Length - 1);
            using (var box = new Form { Text = sTitel ?? "", FormBorderStyle = FormBorderStyle.FixedDialog, MinimizeBox = false, MaximizeBox = false, ShowInTaskbar = false, StartPosition = FormStartPosition.CenterScreen, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, Padding = new Padding(12) })
            {
                var layout = new FlowLayoutPanel { FlowDirection = FlowDirection.TopDown, AutoSize = true, Dock = DockStyle.Fill };
                layout.Controls.Add(new Label { Text = parts[0], AutoSize = true, MaximumSize = new Size(480, 0), Margin = new Padding(0, 0, 0, 12) });
                CheckBox check = null;
                if (!string.IsNullOrEmpty(txtChkHinweis))
                {
                    check = new CheckBox { Text = txtChkHinweis, Checked = bChecked, AutoSize = true };
                    layout.Controls.Add(check);
                }
                var row = new FlowLayoutPanel { AutoSize = true };
                for (short i = 1; i < buttons.Length; i++)
                {
                    short number = i;
                    var button = new Button { Text = buttons[i], AutoSize = true };
                    button.Click += (sender, e) =>
                    {
                        pressed = number;
                        box.Close();
                    };
                    row.Controls.Add(button);
                }
                layout.Controls.Add(row);
                box.Controls.Add(layout);
                box.ShowDialog();
                if (check != null) bChecked = check.Checked;
            }
            return pressed;
        }

        public VbMsgBoxResult MsgBoxExt(string sPrompt, [Optional] VbMsgBoxStyle eButtons, [Optional] string sTitle, [Optional] string sHelpFile, [Optional] string sContext, [Optional] bool bModless)
        {
            return (VbMsgBoxResult)Interaction.MsgBox(sPrompt, (MsgBoxStyle)eButtons, sTitle);
        }

        /// <summary>
        /// The vendor's web addresses are held in the component, which is not to be had.
        /// </summary>
        public void GoToWeb(ref enumWWW_Contact eWebAdress, [Optional] ref string OtherWebAdress)
        {
        }

        public void AppInfo_Show(ref object objApp, [Optional] ref int lAppID, [Optional] ref string sAppname)
        {
        }

        public void AppInfo_Unload(ref object objApp)
        {
        }

        public void BootInfo_Show(ref object objApp, [Optional] ref int lAppID, [Optional] ref string sAppname)
        {
        }

        public void BootInfo_Unload()
        {
        }

        public bool Registry_GetKeys(ref enumRegistry_HKEY eHKey, string sPfad, ref Array sKeys, ref int lAnzKeys) => false;

        public bool Registry_DeleteKey(ref enumRegistry_HKEY eHKey, ref string sKeyName) => false;

        public string Registry_GetEntry(ref enumRegistry_HKEY eHKey, string sPfad, string EntryName, [Optional] ref string sDefault) => sDefault;

        public bool Registry_SetEntry(ref enumRegistry_HKEY eHKey, ref string sPfad, ref string EntryName, ref string vValue) => false;

        public bool Registry_CreateKey(ref enumRegistry_HKEY eHKey, string sNewKeyName) => false;

        public bool Registry_GetEntries(ref enumRegistry_HKEY eHKey, string sPfad, ref Array Entries, ref Array Values, ref int AnzEntries) => false;

        public bool Registry_DeleteEntry(ref enumRegistry_HKEY eHKey, string sKeyName, string EntryName) => false;

        public string WinPfad(ref string sKennung) => "";

        public short Calletra_Schreiben(ref string sAppGruppenname, ref string sAppKey, ref object vToSet) => 0;

        public object Calletra_Eintrag(ref string sAppGruppenname, ref string sAppKey, ref object vSetDefault) => vSetDefault;
    }

    [ProgId("bp_Runtime.bp_bffDialog")]
    public class bp_bffDialogStandIn : bp_bffDialog
    {
        public void StartDDDialog()
        {
        }
    }
}
