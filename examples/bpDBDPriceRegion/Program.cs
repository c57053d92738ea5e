// Example host of 039_bpDBDPriceRegion: translates price-region codes and captions and lets the user
// pick a region, as the outside caller of the COM class would.
// Usage: bpDBDPriceRegion.Example.exe [default region ID] [--ok]   (--ok confirms the dialog unattended)
using System;
using System.Linq;
using System.Windows.Forms;
using bp_DBDPriceRegion;

static class Program
{
    [STAThread]
    static void Main(string[] args)
    {
        string defaultRegion = args.FirstOrDefault(a => !a.StartsWith("--")) ?? "DE-NW-R";
        var regions = new clsDBDPriceRegion();
        Console.WriteLine(defaultRegion + " = " + regions.CodeToCaption(defaultRegion));
        Console.WriteLine("Bayern = " + regions.CaptionToCode("Bayern"));
        if (args.Contains("--ok"))
        {
            Application.Idle += (s, e) =>
            {
                Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal);
                if (dialog != null) ((Button)dialog.AcceptButton).PerformClick();
            };
        }
        Console.WriteLine("chosen: " + regions.GetPriceRegion(defaultRegion));
    }
}
