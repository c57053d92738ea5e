/*
 * Runs the GXMLMerger entry point Module1.Main on a GAEB tender holding one item with entity ID
 * 4711 and two TextComplement elements, then reads the tender back. Run writes the merge text to a
 * new file for each round and then rewrites 12| to 14| and 1.234,5 to 7,25, so a second round
 * shows whether values replace the earlier ones or pile up.
 */
using System.IO;
using System.Xml;
using Xunit;

namespace GXMLMerger.Tests
{
    public class MergeTests
    {
        const string Tender = "<GAEB xmlns=\"http://www.gaeb.de/GAEB_DA_XML/200407\" xmlns:BP=\"BP\"><Item><BP:Entity ID=\"4711\"/>"
            + "<Description><CompleteText><DetailTxt>"
            + "<TextComplement MarkLbl=\"01\"><ComplBody>...</ComplBody></TextComplement>"
            + "<TextComplement MarkLbl=\"02\"><ComplBody>...</ComplBody></TextComplement>"
            + "</DetailTxt></CompleteText></Description></Item></GAEB>";

        static XmlDocument Run(string merge, int times)
        {
            // Every run gets its own folder, so tender and merge files never clash between tests.
            string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;
            string xml = Path.Combine(dir, "tender.xml");
            File.WriteAllText(xml, Tender);
            for (int i = 0; i < times; i++)
            {
                string txt = Path.Combine(dir, "merge" + i + ".txt");
                File.WriteAllText(txt, merge);
                Module1.Main(new[] { xml, txt });
                merge = merge.Replace("12|", "14|").Replace("1.234,5", "7,25");
            }
            XmlDocument doc = new XmlDocument();
            doc.Load(xml);
            return doc;
        }

        static XmlElement Complement(XmlDocument doc, int index) =>
            (XmlElement)doc.GetElementsByTagName("TextComplement")[index];

        [Fact]
        public void MergeWritesIdentsAndGermanNumbersAsGaebDecimals()
        {
            // The German number 1.234,5 is expected as the GAEB decimal 1234.5, in a new first
            // child ahead of ComplBody. The text line Beton adds no child, and the malformed last
            // line is skipped without failing the merge.
            XmlDocument doc = Run("4711|12|-1|1.234,5\r\n4711|13|0|Beton\r\nbroken line", 1);
            Assert.Equal("12", Complement(doc, 0).GetAttribute("ArtChrIdent"));
            Assert.Equal("1234.5", ((XmlElement)Complement(doc, 0).FirstChild).GetAttribute("Value"));
            Assert.Equal("ComplBody", Complement(doc, 0).LastChild.LocalName);
            Assert.Equal("13", Complement(doc, 1).GetAttribute("ArtChrIdent"));
            Assert.Equal(1, Complement(doc, 1).ChildNodes.Count);
        }

        [Fact]
        public void SecondMergeOfTheSameFileReplacesTheValues()
        {
            XmlDocument doc = Run("4711|12|-1|1.234,5", 2);
            Assert.Equal("14", Complement(doc, 0).GetAttribute("ArtChrIdent"));
            // After two rounds there is still exactly one ComplBodyDec, now holding the second
            // round's value.
            Assert.Single(Complement(doc, 0).GetElementsByTagName("ComplBodyDec"));
            Assert.Equal("7.25", ((XmlElement)Complement(doc, 0).FirstChild).GetAttribute("Value"));
        }

        [Fact]
        public void WrongArgumentCountLeavesTheFileAlone()
        {
            string xml = Path.GetTempFileName();
            File.WriteAllText(xml, Tender);
            // With only one argument, Main must return without touching the tender.
            Module1.Main(new[] { xml });
            Assert.Equal(Tender, File.ReadAllText(xml));
        }
    }
}
