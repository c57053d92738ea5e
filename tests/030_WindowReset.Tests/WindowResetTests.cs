/*
 * Runs WindowReset.exe under mono as a separate process for each call and checks what it does to
 * an ini file and what it prints. Each test writes the shared sample ini into its own temporary
 * folder, runs one or more switches through Run, and asserts on the file and on standard output.
 * The switches covered are /formsize, /profile in several forms, and an unknown switch.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using Xunit;

namespace WindowReset.Tests
{
    // WindowReset reads its arguments from the process command line, so each test runs the program
    // itself, on an ini file of its own that ALDETRA_INI_DIR points the kernel32 stand-in at.
    public class WindowResetTests
    {
        /// <summary>
        /// Two FORMSIZE\ sections, a FormSize2 section with different case, and a Preview key with
        /// spaces around '=', all with CRLF line ends.
        /// </summary>
        const string Ini = "[Allg-Opts]\r\nDB_Mode=1\r\n\r\n[FORMSIZE\\KOSTENPLANUNG]\r\nfrmStart=10;20;800;600\r\n"
            + "frmLB=1;2;3;4;maximized\r\n\r\n[FormSize2]\r\nfrmStart=5;5;5;5\r\n[FORMSIZE\\DRUCK]\r\nPreview = 5;5;100;100\r\n";

        /// <summary>
        /// xUnit builds a new instance for each test, so every test gets its own folder and ini
        /// file.
        /// </summary>
        readonly string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;

        string IniFile => Path.Combine(folder, "AldeTra.INI");

        string Run(params string[] arguments)
        {
            var start = new ProcessStartInfo("mono")
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
                StandardOutputEncoding = Encoding.UTF8,
            };
            start.SetArguments(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WindowReset.exe"), arguments);
            start.EnvironmentVariables["ALDETRA_INI_DIR"] = folder;
            // Pairs with StandardOutputEncoding so that umlauts in the program's German messages
            // decode correctly.
            start.EnvironmentVariables["LANG"] = "C.UTF-8";
            using (var process = Process.Start(start))
            {
                // Standard output is read to the end before WaitForExit, so a full pipe buffer
                // cannot leave both processes waiting on each other.
                string output = process.StandardOutput.ReadToEnd();
                process.WaitForExit();
                return output;
            }
        }

        [Fact]
        public void FormsizeEmptiesTheKeysOfEveryFormsizeSection()
        {
            File.WriteAllText(IniFile, Ini);
            string output = Run("/formsize");
            string ini = File.ReadAllText(IniFile);
            // Keys stay in the file with empty values. "Preview = 5;5;100;100" is rewritten as
            // "Preview=" with no spaces.
            Assert.Contains("[FORMSIZE\\KOSTENPLANUNG]\r\nfrmStart=\r\nfrmLB=\r\n", ini);
            Assert.Contains("[FORMSIZE\\DRUCK]\r\nPreview=\r\n", ini);
            // The section pattern is case sensitive, and other sections stay as they were.
            Assert.Contains("[FormSize2]\r\nfrmStart=5;5;5;5\r\n", ini);
            Assert.Contains("DB_Mode=1", ini);
            // The values that were removed appear in the program's output.
            Assert.Contains("frmLB=1;2;3;4;maximized", output);
        }

        [Fact]
        public void ProfileWritesAValueAndListsTheSection()
        {
            File.WriteAllText(IniFile, Ini);
            // The section and key match regardless of case, and the file keeps its own spelling
            // "[Allg-Opts]" and "DB_Mode".
            Run("/PROFILE", "allg-opts", "db_mode", "2");
            Assert.StartsWith("[Allg-Opts]\r\nDB_Mode=2\r\n\r\n[FORMSIZE", File.ReadAllText(IniFile));
            string[] listing = Run("/profile", "Allg-Opts").Split('\n');
            Assert.Equal("Allg-Opts", listing[1]);
            Assert.Equal("DB_Mode=2", listing[3]);
            Assert.Contains("Angegebene Section nicht gefunden.", Run("/PROFILE", "Fehlt"));
            // Without a section name, every section is listed, and entries appear as stored,
            // spaces included.
            Assert.Contains("FORMSIZE\\DRUCK\n\nPreview = 5;5;100;100", Run("/PROFILE"));
        }

        [Fact]
        public void AnUnknownSwitchShowsTheHelpAndLeavesTheIniAlone()
        {
            File.WriteAllText(IniFile, Ini);
            string output = Run("/RESET");
            Assert.Contains("/Profile Section Key Value:", output);
            // The file must match the original text exactly.
            Assert.Equal(Ini, File.ReadAllText(IniFile));
        }
    }

    static class StartInfoExtensions
    {
        // net48's ProcessStartInfo takes one argument string: each argument is quoted.
        public static void SetArguments(this ProcessStartInfo start, string program, string[] arguments)
        {
            // The program path comes first because mono takes the assembly to run as its first
            // argument.
            var line = new StringBuilder("\"" + program + "\"");
            foreach (string argument in arguments)
                line.Append(" \"").Append(argument.Replace("\\", "\\\\").Replace("\"", "\\\"")).Append('"');
            start.Arguments = line.ToString();
        }
    }
}
