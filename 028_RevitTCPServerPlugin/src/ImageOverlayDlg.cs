using System.Drawing;
using System.Windows.Forms;

namespace RevitTCPServerPlugin
{
    /// <summary>
    /// Makes the selected elements blink: a borderless window over Revit's view that shows the
    /// view with and without the selection in turn, then closes itself.
    /// </summary>
    public class ImageOverlayDlg : Form
    {
        private readonly Image imageWithSelection;
        private readonly Image imageWithoutSelection;
        private readonly Timer timer = new Timer();
        private int remainingSwitches;
        private bool showsSelection = true;

        public ImageOverlayDlg(Rectangle bounds, Image imageWithSelection, Image imageWithoutSelection, int widthReduction, int heightReduction, int interval, int blinkCount)
        {
            this.imageWithSelection = imageWithSelection;
            this.imageWithoutSelection = imageWithoutSelection;
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            TopMost = true;
            StartPosition = FormStartPosition.Manual;
            Bounds = bounds;
            BackgroundImage = imageWithSelection;
            BackgroundImageLayout = ImageLayout.None;
            remainingSwitches = blinkCount * 2;
            timer.Interval = interval;
            timer.Tick += (sender, e) =>
            {
                if (--remainingSwitches <= 0)
                {
                    timer.Stop();
                    Close();
                    return;
                }
                showsSelection = !showsSelection;
                BackgroundImage = showsSelection ? this.imageWithSelection : this.imageWithoutSelection;
            };
            Shown += (sender, e) => timer.Start();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                timer.Dispose();
            }
            base.Dispose(disposing);
        }
    }

    /// <summary>
    /// The images of the ribbon button.
    /// </summary>
    internal static class Images
    {
        /// <summary>
        /// The GInfo button icon (a blank placeholder).
        /// </summary>
        public static Bitmap GInfo
        {
            get { return new Bitmap(32, 32); }
        }
    }
}
