// Stand-in for the letterhead renderer cKopf2bmp of the outside component bp_Kopf2BMP (a VB6
// program that is not to be had). It renders a header's text to a real bitmap file: the name and
// description of the header (table ListNamen of DATDRUCK.BP3DB in the SYSTEM folder of
// AldeTra.INI, through the Jet stand-in), drawn across a header 170 mm wide at nZoom pixels a
// millimetre, and gives back the header's extent in millimetres.
namespace bp_Kopf2BMP
{
    using System;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Text;
    using OleDbStandIn;

    [ProgId("bp_Kopf2BMP.cKopf2bmp"), ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class cKopf2bmp
    {
        private const int WidthMillimetres = 170;

        [DllImport("kernel32", CharSet = CharSet.Ansi)]
        private static extern int GetPrivateProfileString(string section, string key, string defaultValue, StringBuilder value, int size, string fileName);

        public bool erzeugeBitmap(int lKopfId, string sBmpDatei, ref int lLinks, ref int lRechts, ref int lOben, ref int lUnten, int nZoom = 4, bool bFuss = false)
        {
            string text = HeaderText(lKopfId);
            int zoom = Math.Max(1, nZoom);
            using (var font = new Font(FontFamily.GenericSansSerif, 2.5f * zoom, GraphicsUnit.Pixel))
            {
                int width = WidthMillimetres * zoom;
                int height;
                using (var measure = new Bitmap(1, 1))
                using (Graphics graphics = Graphics.FromImage(measure))
                {
                    height = Math.Max(zoom, (int)Math.Ceiling(graphics.MeasureString(text, font, width).Height));
                }
                using (var bitmap = new Bitmap(width, height))
                using (Graphics graphics = Graphics.FromImage(bitmap))
                {
                    graphics.Clear(Color.White);
                    graphics.DrawString(text, font, Brushes.Black, new RectangleF(0, 0, width, height));
                    bitmap.Save(sBmpDatei, ImageFormat.Bmp);
                }
                lLinks = 0;
                lOben = 0;
                lRechts = WidthMillimetres;
                lUnten = (height + zoom - 1) / zoom;
            }
            return true;
        }

        /// <summary>
        /// The header's name and, on a second line, its description; "" for an unknown header.
        /// </summary>
        private static string HeaderText(int lKopfId)
        {
            var folder = new StringBuilder(1024);
            GetPrivateProfileString("Datei Verzeichnisse", "SYSTEM", "", folder, folder.Capacity, "AldeTra.INI");
            string database = Path.Combine(folder.ToString(), "DATDRUCK.BP3DB");
            if (!File.Exists(database)) return "";
            using (var connection = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + database))
            {
                connection.Open();
                var command = new OleDbCommand("SELECT ListName, Beschreibung FROM ListNamen WHERE ID = ?", connection);
                command.Parameters.AddWithValue("?", lKopfId);
                using (var reader = command.ExecuteReader())
                {
                    if (!reader.Read()) return "";
                    string name = Convert.ToString(reader[0]), description = Convert.ToString(reader[1]);
                    return description == "" ? name : name + Environment.NewLine + description;
                }
            }
        }
    }
}
