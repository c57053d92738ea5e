/*
 * Prints and edits the INI file named by ModuleMain.sPath. Show walks every section name and
 * prints each section. ShowSection prints the section named in ModuleMain.sSection, and Change
 * writes ModuleMain.sValue to sKey in sSection. All three are thin entries into private helpers
 * that call Win32 profile functions, whose string buffers are marshalled so the API can fill them
 * in place.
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
    public class Profile
    {
        [DllImport("Kernel32", CharSet = CharSet.Auto, SetLastError = true)]
        private static extern int GetPrivateProfileString([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpAppName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpKeyName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpDefault, StringBuilder lpReturnedString, int nSize, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);
        [DllImport("kernel32.dll", EntryPoint = "GetPrivateProfileSectionA", CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern int GetPrivateProfileSection([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpAppName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpReturnedString, int nSize, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);
        [DllImport("kernel32.dll", EntryPoint = "GetPrivateProfileSectionNamesA", CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern int GetPrivateProfileSectionNames([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpszReturnBuffer, int nSize, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);
        [DllImport("kernel32.dll", EntryPoint = "WritePrivateProfileStringA", CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private static extern int WritePrivateProfileString([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpApplicationName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpKeyName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpString, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);

        public Profile() : base()
        {
        }

        public void Show()
        {
            Get_PrivateProfileSectionNames();
        }

        public void ShowSection()
        {
            Get_Section(ModuleMain.sSection);
        }

        public void Change()
        {
            Write_Section();
        }

        private void Get_PrivateProfileSectionNames()
        {
            string Daten = Strings.Space(32768);
            // Names come back at the front of the space-filled buffer, separated by nulls and
            // closed by a double null.
            GetPrivateProfileSectionNames(ref Daten, 32768, ref ModuleMain.sPath);
            // Trimming only the padding spaces leaves the nulls, so A\0B\0\0 splits into A, B and
            // two empty strings, which the check below skips.
            Daten = Daten.Trim(' ');
            string[] DatenSections = Strings.Split(Daten, "\0");
            {
                var lastIndex = Information.UBound(DatenSections, 1);
                long i = 0L;
                while (i <= lastIndex)
                {
                    if (Operators.CompareString(DatenSections[(int)i], "", false) != 0)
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
            // The return is the count of characters copied. Zero, whether the section is absent or
            // has no entries, is reported as not found, and nothing else is printed.
            int n = GetPrivateProfileSection(ref sAppName, ref Daten, 32768, ref ModuleMain.sPath);
            if (n == 0)
            {
                Console.WriteLine("Angegebene Section nicht gefunden.");
                return;
            }

            // Only spaces are trimmed, so the null terminators stay and the split ends with empty
            // pieces, which are printed as blank lines.
            Daten = Daten.Trim(' ');
            string[] DatenSections = Strings.Split(Daten, "\0");
            {
                var lastIndex = Information.UBound(DatenSections, 1);
                long i = 0L;
                while (i <= lastIndex)
                {
                    Console.WriteLine(DatenSections[(int)i]);
                    checked { ++i; }
                }
            }
        }

        private void Write_Section()
        {
            // The fields are passed by reference straight from ModuleMain. Main calls this only
            // when sKey and sValue are non-empty, and sSection is then set too.
            int n = WritePrivateProfileString(ref ModuleMain.sSection, ref ModuleMain.sKey, ref ModuleMain.sValue, ref ModuleMain.sPath);
            // Only a return of exactly 1 counts as success; any other value prints the failure
            // message.
            if (n == 1)
            {
                Console.WriteLine("Value von '" + ModuleMain.sKey + "' in '" + ModuleMain.sSection + "' wurde erfolgreich geändert.");
            }

            else
            {
                Console.WriteLine("Es gab ein Problem beim ändern des Datensatzes");
            }
        }
    }
}
