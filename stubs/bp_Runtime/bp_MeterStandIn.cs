// Stand-in for bp_Meter of the outside runtime component bp_Runtime: a plain progress window with
// a caption, a label, a bar and, when asked for, a cancel button that raises Abbruch.
namespace bp_Runtime
{
    using System;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    [ProgId("bp_Runtime.bp_Meter")]
    public class bp_MeterStandIn : bp_Meter
    {
        private Form window;
        private Label label;
        private ProgressBar bar;
        private Button cancel;
        private bool cancelled;
        private int hwnd;

        public event __bp_Meter_AbbruchEventHandler Abbruch;

        public int lAktWert => bar == null ? 0 : bar.Value;

        /// <summary>
        /// Builds the window, hidden, and forgets an earlier cancel.
        /// </summary>
        public void AllgmeterInit()
        {
            AllgmeterEnd();
            window = new Form { FormBorderStyle = FormBorderStyle.FixedDialog, ControlBox = false, ShowInTaskbar = false, StartPosition = FormStartPosition.CenterScreen, ClientSize = new System.Drawing.Size(360, 96) };
            label = new Label { Left = 12, Top = 10, Width = 336 };
            bar = new ProgressBar { Left = 12, Top = 34, Width = 336 };
            cancel = new Button { Text = "Abbrechen", Left = 273, Top = 64, Visible = false };
            cancel.Click += (sender, e) =>
            {
                cancelled = true;
                Abbruch?.Invoke();
            };
            window.Controls.AddRange(new Control[] { label, bar, cancel });
            cancelled = false;
        }

        /// <summary>
        /// Sets caption, label and range, stands the meter at its minimum and shows it.
        /// </summary>
        public bool AllgmeterStart(ref object lParentHwnd, ref string sFormCaption, ref string sBeschriftung, ref int lMinVal, ref int lMaxVal, ref short bShowCancel)
        {
            if (window == null) AllgmeterInit();
            window.Text = sFormCaption;
            label.Text = sBeschriftung;
            // The bar shows no negative values: an empty range (0 to -1) is an empty bar.
            bar.Minimum = Math.Max(0, Math.Min(lMinVal, lMaxVal));
            bar.Maximum = Math.Max(bar.Minimum, Math.Max(lMinVal, lMaxVal));
            bar.Value = bar.Minimum;
            cancel.Visible = bShowCancel != 0;
            Show();
            return true;
        }

        /// <summary>
        /// Moves the meter to the value, held within its range; true once the user has cancelled.
        /// </summary>
        public bool AllgmeterUpdate(ref int lAktVal)
        {
            if (window == null) return cancelled;
            bar.Value = Math.Max(bar.Minimum, Math.Min(bar.Maximum, lAktVal));
            Application.DoEvents();
            return cancelled;
        }

        /// <summary>
        /// As AllgmeterUpdate, with a new label and caption; not 0 once the user has cancelled.
        /// </summary>
        public short AllgMeterUpdateMitLabel(ref int lAktVal, ref string sBeschriftung, ref string sCaption)
        {
            if (window != null)
            {
                label.Text = sBeschriftung;
                window.Text = sCaption;
            }
            return (short)(AllgmeterUpdate(ref lAktVal) ? -1 : 0);
        }

        /// <summary>
        /// Moves the meter one step on, back to the start after its end.
        /// </summary>
        public void AllgmeterLoop()
        {
            if (window == null) return;
            int next = bar.Value < bar.Maximum ? bar.Value + 1 : bar.Minimum;
            AllgmeterUpdate(ref next);
        }

        public void AllgmeterEnd()
        {
            if (window == null) return;
            window.Dispose();
            window = null;
            bar = null;
        }

        public void Show()
        {
            if (window == null) return;
            window.Show();
            Application.DoEvents();
        }

        public void Hide()
        {
            window?.Hide();
        }

        public object bHide()
        {
            Hide();
            return true;
        }

        public void set_lHwnd(ref int p0)
        {
            hwnd = p0;
        }

        public int get_lHwnd() => hwnd;

        /// <summary>
        /// The component's animations are not to be had; the meter shows none.
        /// </summary>
        public void Animation(enumAnimation eAnimation)
        {
        }
    }
}
