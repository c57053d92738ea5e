// Stand-in for clsSchnelldruck of the outside component bp_Schnelldruck (a VB6 quick print of a
// grid with header, footer and a text before it, not to be had). StarteSchnelldruck lays out
// the header, the text before the grid, the grid's shown rows and columns and the footer, and
// prints them through the printer of this machine; with the preview it first shows them in a
// window whose Drucken prints. The print dialog comes first when bMitDialog is set, and the print
// job is named after sAcrobatFileName (the file a PDF printer writes). The interface GUID is the
// stand-in's own.
namespace bp_Schnelldruck
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Drawing.Printing;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;
    using C1.Win.C1FlexGrid.Classic;

    [ComImport, Guid("9C4F1A36-2B7E-4D85-A0C3-5E8B2F7D1A64"), CoClass(typeof(clsSchnelldruckClass))]
    public interface clsSchnelldruck
    {
        object FlexGrid { get; set; }
        string sKopfZeile { get; set; }
        string sFusszeile { get; set; }
        string sTextVorFlex { get; set; }
        bool bMitDialog { get; set; }
        string sAcrobatFileName { get; set; }
        void StarteSchnelldruck(bool bMitVorschau);
    }

    [ClassInterface(ClassInterfaceType.None)]
    public class clsSchnelldruckClass : clsSchnelldruck
    {
        public object FlexGrid { get; set; }
        public string sKopfZeile { get; set; } = "";
        public string sFusszeile { get; set; } = "";
        public string sTextVorFlex { get; set; } = "";
        public bool bMitDialog { get; set; }
        public string sAcrobatFileName { get; set; } = "";

        public void StarteSchnelldruck(bool bMitVorschau)
        {
            var zeilen = new List<string[]>();
            int kopfzeilen = 0;
            if (FlexGrid is C1FlexGridClassic grid)
            {
                var spalten = new List<int>();
                for (int col = 0; col < grid.Cols; col++)
                {
                    if (!grid.get_ColHidden(col) && grid.get_ColWidth(col) != 0) spalten.Add(col);
                }
                for (int row = 0; row < grid.Rows; row++)
                {
                    if (grid.get_RowHidden(row)) continue;
                    if (row < grid.FixedRows) kopfzeilen++;
                    zeilen.Add(spalten.ConvertAll(col => grid.get_TextMatrix(row, col)).ToArray());
                }
            }
            var druck = new Druck(this, zeilen, kopfzeilen);
            if (bMitVorschau)
            {
                using (var vorschau = new frmSchnelldruckVorschau(druck))
                {
                    vorschau.ShowDialog();
                }
            }
            else
            {
                druck.Drucken();
            }
        }

        /// <summary>
        /// The print job: the texts and the grid's rows (the header rows first) laid out in
        /// columns across the page width, on as many pages as they need.
        /// </summary>
        internal class Druck
        {
            internal readonly clsSchnelldruckClass Auftrag;
            internal readonly List<string[]> Zeilen;
            internal readonly int Kopfzeilen;
            private int naechste;

            internal Druck(clsSchnelldruckClass auftrag, List<string[]> zeilen, int kopfzeilen)
            {
                Auftrag = auftrag;
                Zeilen = zeilen;
                Kopfzeilen = kopfzeilen;
            }

            internal void Drucken()
            {
                using (var document = new PrintDocument())
                {
                    string name = Path.GetFileName((Auftrag.sAcrobatFileName ?? "").Replace('\\', '/'));
                    document.DocumentName = name != "" ? name : Auftrag.sKopfZeile;
                    document.BeginPrint += (s, e) => naechste = Kopfzeilen;
                    document.PrintPage += Seite;
                    if (Auftrag.bMitDialog)
                    {
                        using (var dialog = new PrintDialog { Document = document, UseEXDialog = true })
                        {
                            if (dialog.ShowDialog() != DialogResult.OK) return;
                        }
                    }
                    document.Print();
                }
            }

            private void Seite(object sender, PrintPageEventArgs e)
            {
                using (var schrift = new Font(FontFamily.GenericSansSerif, 9))
                using (var fett = new Font(FontFamily.GenericSansSerif, 9, FontStyle.Bold))
                {
                    RectangleF rand = e.MarginBounds;
                    float y = rand.Top;
                    float zeile = schrift.GetHeight(e.Graphics) + 2;
                    e.Graphics.DrawString(Auftrag.sKopfZeile, fett, Brushes.Black, new RectangleF(rand.Left, y, rand.Width, zeile * 3));
                    y += e.Graphics.MeasureString(Auftrag.sKopfZeile, fett, (int)rand.Width).Height + zeile;
                    if (naechste == Kopfzeilen && Auftrag.sTextVorFlex != "")
                    {
                        e.Graphics.DrawString(Auftrag.sTextVorFlex, schrift, Brushes.Black, new RectangleF(rand.Left, y, rand.Width, rand.Bottom - y));
                        y += e.Graphics.MeasureString(Auftrag.sTextVorFlex, schrift, (int)rand.Width).Height + zeile;
                    }
                    float unten = rand.Bottom - 2 * zeile;
                    for (int kopf = 0; kopf < Kopfzeilen; kopf++)
                    {
                        Zeichne(e.Graphics, Zeilen[kopf], fett, rand, y, zeile);
                        y += zeile;
                    }
                    // A page takes at least one row, so that a page too small for the texts ends.
                    int erste = naechste;
                    while (naechste < Zeilen.Count && (y + zeile <= unten || naechste == erste))
                    {
                        Zeichne(e.Graphics, Zeilen[naechste++], schrift, rand, y, zeile);
                        y += zeile;
                    }
                    e.Graphics.DrawString(Auftrag.sFusszeile, schrift, Brushes.Black, rand.Left, unten + zeile);
                    e.HasMorePages = naechste < Zeilen.Count;
                }
            }

            private static void Zeichne(Graphics graphics, string[] zellen, Font schrift, RectangleF rand, float y, float zeile)
            {
                if (zellen.Length == 0) return;
                float breite = rand.Width / zellen.Length;
                for (int i = 0; i < zellen.Length; i++)
                {
                    graphics.DrawString(zellen[i], schrift, Brushes.Black, new RectangleF(rand.Left + i * breite, y, breite, zeile));
                }
            }
        }
    }

    /// <summary>
    /// The preview: header, text before the grid, the grid's rows and the footer as they are
    /// printed; Drucken prints them.
    /// </summary>
    public class frmSchnelldruckVorschau : Form
    {
        internal frmSchnelldruckVorschau(clsSchnelldruckClass.Druck druck)
        {
            Text = druck.Auftrag.sKopfZeile;
            Width = 800;
            Height = 600;
            var liste = new ListView { Name = "lvwSchnelldruck", Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
            int spalten = druck.Zeilen.Count > 0 ? druck.Zeilen[0].Length : 0;
            for (int i = 0; i < spalten; i++)
            {
                liste.Columns.Add(druck.Kopfzeilen > 0 ? druck.Zeilen[druck.Kopfzeilen - 1][i] : "", 120);
            }
            for (int row = druck.Kopfzeilen; row < druck.Zeilen.Count; row++)
            {
                liste.Items.Add(new ListViewItem(druck.Zeilen[row]));
            }
            var drucken = new Button { Name = "btnDrucken", Text = "Drucken", Dock = DockStyle.Right };
            drucken.Click += (s, e) =>
            {
                druck.Drucken();
                Close();
            };
            var unten = new Panel { Dock = DockStyle.Bottom, Height = 28 };
            unten.Controls.Add(new Label { Name = "lblFusszeile", Text = druck.Auftrag.sFusszeile, Dock = DockStyle.Fill });
            unten.Controls.Add(drucken);
            Controls.Add(liste);
            Controls.Add(new Label { Name = "lblTextVorFlex", Text = druck.Auftrag.sTextVorFlex, Dock = DockStyle.Top, AutoSize = true });
            Controls.Add(unten);
        }
    }
}
