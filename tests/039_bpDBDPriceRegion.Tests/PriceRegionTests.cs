/*
 * Tests the price region dialog and the code/caption lookups. Pick calls GetPriceRegion, which
 * shows the dialog modally and blocks. The first Idle event after the dialog appears passes the
 * form and its tree to a test action, which selects a node and clicks OK or Cancel. The test then
 * asserts on what GetPriceRegion returns.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using bp_DBDPriceRegion;
using Xunit;

namespace bpDBDPriceRegion.Tests
{
    public class PriceRegionTests
    {
        // Shows the dialog through GetPriceRegion and lets the user's part run once it is up.
        static string Pick(string defaultRegion, Action<Form, TreeView> user)
        {
            var regions = new clsDBDPriceRegion();
            // answer is declared before it is assigned so the lambda can refer to itself when
            // unsubscribing.
            EventHandler answer = null;
            answer = (s, e) =>
            {
                // Idle is raised on this thread by the dialog's modal message loop. Idles raised
                // before a modal form is open return without doing anything.
                Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal);
                if (dialog == null) return;
                // Unsubscribing before the action runs makes it run only once, even though the
                // dialog keeps raising Idle until it closes.
                Application.Idle -= answer;
                // Find searches nested controls too, and [0] takes the first control named
                // TreeView1.
                user(dialog, (TreeView)dialog.Controls.Find("TreeView1", true)[0]);
            };
            Application.Idle += answer;
            // Returns only after the action has closed the dialog.
            return regions.GetPriceRegion(defaultRegion);
        }

        [Fact]
        public void OkReturnsThePreselectedOrTheChosenRegion()
        {
            Assert.Equal("DE-NW-R", Pick("DE-NW-R", (dialog, tree) => ((Button)dialog.AcceptButton).PerformClick()));
            Assert.Equal("DE-BY-N", Pick("DE-NW-R", (dialog, tree) =>
            {
                // Nodes.Find matches a node's Name, so nodes are keyed by code; their Text shows
                // the caption, as the last tree test checks.
                tree.SelectedNode = tree.Nodes.Find("DE-BY-N", true).Single();
                ((Button)dialog.AcceptButton).PerformClick();
            }));
        }

        [Fact]
        public void OkWithNoNodeSelectedClosesTheDialogWithoutARegion()
        {
            // As with a definition that has no price region, whose tree stays empty.
            Assert.Null(Pick("DE-NW-R", (dialog, tree) =>
            {
                // With no node selected, OK returns null.
                tree.SelectedNode = null;
                ((Button)dialog.AcceptButton).PerformClick();
            }));
        }

        [Fact]
        public void CancelKeepsTheDefault()
        {
            // Cancel returns the default even after another node was selected.
            Assert.Equal("DE-BE-1", Pick("DE-BE-1", (dialog, tree) =>
            {
                tree.SelectedNode = tree.Nodes.Find("DE-BY-S", true).Single();
                ((Button)dialog.CancelButton).PerformClick();
            }));
        }

        [Fact]
        public void TreeShowsCountriesAndRegionsByCaption()
        {
            string[] countries = null;
            Pick("", (dialog, tree) =>
            {
                // Node 0 is the root. Its children are the countries, listed by caption in this
                // order.
                countries = tree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray();
                ((Button)dialog.CancelButton).PerformClick();
            });
            Assert.Equal(new[] { "Bayern", "Berlin", "Nordrhein-Westfalen" }, countries);
        }

        [Fact]
        public void CodesAndCaptionsTranslateOnEveryLevel()
        {
            var regions = new clsDBDPriceRegion();
            Assert.Equal("Deutschland", regions.CodeToCaption("DE"));
            Assert.Equal("Nordrhein-Westfalen", regions.CodeToCaption("DE-NW"));
            Assert.Equal("Südbayern", regions.CodeToCaption("DE-BY-S"));
            Assert.Equal("DE-NW-W", regions.CaptionToCode("Westfalen"));
            // A caption that names a country and a region gives the country.
            Assert.Equal("DE-BE", regions.CaptionToCode("Berlin"));
            // An unknown code gives an empty string.
            Assert.Equal("", regions.CodeToCaption("XX"));
            // Caption lookup is case sensitive, so "westfalen" finds nothing.
            Assert.Equal("", regions.CaptionToCode("westfalen"));
        }
    }
}
