/*
 * Empties the values of the keys in each INI section whose name begins with FORMSIZE, in the file
 * named by ModuleMain.sPath. Size reads all section names into a space-padded buffer and passes
 * each matching name to Get_Section. Get_Section reads that section's key=value entries, prints
 * each one, blanks its value and prints a success or error word per key. The Win32 profile
 * functions are declared here with string buffers that the API fills in place.
 */
using System;
using System.Text;
using System.Xml.Serialization;
using System.Web.Security;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Data.SqlClient;

namespace WindowReset
{
    public class Formsize
    {
        [DllImport("kernel32.dll", EntryPoint = "GetPrivateProfileSectionA", CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern int GetPrivateProfileSection([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpAppName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpReturnedString, int nSize, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);
        [DllImport("kernel32.dll", EntryPoint = "GetPrivateProfileSectionNamesA", CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern int GetPrivateProfileSectionNames([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpszReturnBuffer, int nSize, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);
        [DllImport("kernel32.dll", EntryPoint = "GetPrivateProfileString", SetLastError = true)]
        private static extern int GetPrivateProfileString(string lpAppName, string lpKeyName, string lpDefault, StringBuilder lpReturnedString, int nSize, string lpFileName);
        [DllImport("kernel32.dll", EntryPoint = "WritePrivateProfileStringA", SetLastError = true)]
        private static extern bool WritePrivateProfileStringA(string lpAppName, string lpKeyName, string lpString, string lpFileName);

        public Formsize() : base()
        {
        }

        public void Size()
        {
            string sAppName = "FORMSIZE*";
            string Daten = Strings.Space(32768);
            // The API fills the front of the 32768-space buffer with names separated by nulls and
            // ending in a double null; the rest stays spaces.
            int n = GetPrivateProfileSectionNames(ref Daten, 32768, ref ModuleMain.sPath);
            string[] DatenSections = Strings.Split(Daten, "\0");
            {
                var lastIndex = Information.UBound(DatenSections, 1);
                long i = 0L;
                while (i <= lastIndex)
                {
                    // Like with a binary comparison is case-sensitive and * matches any tail, so
                    // FORMSIZE and FORMSIZE_Main match but FormSize does not; the untrimmed
                    // padding pieces never match, so no trimming is needed here.
                    if (LikeOperator.LikeString(DatenSections[(int)i], sAppName, CompareMethod.Binary))
                    {
                        Get_Section(DatenSections[(int)i]);
                    }

                    checked { ++i; }
                }
            }
        }

        private void Get_Section(string sAppName)
        {
            string Daten = Strings.Space(32768);
            Console.WriteLine(Strings.StrDup(120, '-'));
            Console.WriteLine(sAppName);
            Console.WriteLine("");
            int n = GetPrivateProfileSection(ref sAppName, ref Daten, 32768, ref ModuleMain.sPath);
            // Stripping both spaces and nulls from the ends removes the padding and the
            // terminators, so the split yields no trailing empty entries after the last key=value
            // pair.
            Daten = Daten.Trim(' ', '\0');
            string[] sKeys;
            string[] DatenSections = Strings.Split(Daten, "\0");
            {
                var lastIndex = Information.UBound(DatenSections, 1);
                long i = 0L;
                while (i <= lastIndex)
                {
                    if (Operators.CompareString(DatenSections[(int)i], "=", false) != 0)
                    {
                        Console.WriteLine(DatenSections[(int)i]);
                        // Only the text before the first = is used as the key name, so an entry
                        // like Left=120 is written back to key Left.
                        sKeys = Strings.Split(DatenSections[(int)i], "=");
                        // An empty string rather than null keeps the key in the file with an empty
                        // value, so Left=120 becomes Left=.
                        if (WritePrivateProfileStringA(sAppName, sKeys[0], "", ModuleMain.sPath) == true)
                        {
                            Console.WriteLine("Zurückgesetzt");
                        }

                        else
                        {
                            Console.WriteLine("Fehler");
                        }
                    }

                    checked { ++i; }
                }
            }
        }
    }
}
