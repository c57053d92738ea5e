/*
 * Parses the command line and dispatches to one of three actions: clearing stored window sizes,
 * printing help, or reading and writing the INI file. The static fields carry the chosen section,
 * key, value and file path to Profile and Formsize, which read them directly, so they must be set
 * before those calls. Missing arguments are detected by catching the exceptions thrown when
 * indexing past the end of the argument array.
 */
using System;
using System.Xml.Serialization;
using System.Web.Security;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;

namespace WindowReset
{
    internal static class ModuleMain
    {
        public static string sSection;
        public static string sKey;
        public static string sValue;
        /// <summary>
        /// A file name without a directory makes the Win32 profile functions look for the file in
        /// the Windows directory.
        /// </summary>
        public static string sPath = "aldetra.ini";

        [STAThread()]
        public static void Main()
        {
            var obj_Formsize = new Formsize();
            var obj_Profile = new Profile();
            var obj_Help = new Help();
            string[] CmdArgs = Environment.GetCommandLineArgs();
            // Element 0 is the program path, so more than five elements means more than four user
            // arguments.
            if ((CmdArgs.Length > 5))
            {
                Console.WriteLine("Zuviele Parameter.\r\n");
                obj_Help.CallHelp();
            }

            else
            {
                try
                {
                    // CompareString treats null as an empty string, so each first test only
                    // rejects an empty argument. With no arguments the index itself throws, and
                    // the outer catch prints the help.
                    if (Operators.CompareString(CmdArgs[1], null, false) != 0 & Operators.CompareString(Strings.UCase(CmdArgs[1]), "/FORMSIZE", false) == 0)
                    {
                        obj_Formsize.Size();
                    }

                    else if (Operators.CompareString(CmdArgs[1], null, false) != 0 & Operators.CompareString(CmdArgs[1], "/?", false) == 0)
                    {
                        obj_Help.CallHelp();
                    }

                    else if (Operators.CompareString(CmdArgs[1], null, false) != 0 & Operators.CompareString(Strings.UCase(CmdArgs[1]), "/PROFILE", false) == 0)
                    {
                        // Indexing past the supplied arguments throws and is swallowed here,
                        // leaving the remaining fields null; for example, /Profile Main sets only
                        // sSection.
                        try
                        {
                            if (Operators.CompareString(CmdArgs[2], null, false) != 0)
                            {
                                sSection = CmdArgs[2];
                            }

                            if (Operators.CompareString(CmdArgs[3], null, false) != 0)
                            {
                                sKey = CmdArgs[3];
                            }

                            if (Operators.CompareString(CmdArgs[4], null, false) != 0)
                            {
                                sValue = CmdArgs[4];
                            }
                        }

                        catch (Exception ex)
                        {
                        }

                        // A key without a value only prints this prompt and then falls through to
                        // showing the section, since sSection is always set whenever sKey is.
                        if (Operators.CompareString(sValue, null, false) == 0 & Operators.CompareString(sKey, null, false) != 0)
                        {
                            Console.WriteLine("Bitte geben sie einen Wert ein.");
                        }

                        if (Operators.CompareString(sValue, null, false) != 0 & Operators.CompareString(sKey, null, false) != 0)
                        {
                            obj_Profile.Change();
                        }

                        else if (Operators.CompareString(sSection, null, false) != 0)
                        {
                            obj_Profile.ShowSection();
                        }

                        else
                        {
                            obj_Profile.Show();
                        }
                    }

                    else
                    {
                        obj_Help.CallHelp();
                    }
                }

                catch (Exception ex)
                {
                    Console.WriteLine("Keine Parameter angegeben.\r\n");
                    obj_Help.CallHelp();
                }
            }
        }
    }
}
