/*
 * Prints a fixed usage text to the console; ModuleMain calls it for /?, for an unknown argument,
 * for too many arguments, and when no argument is given.
 */
using System;
using System.Xml.Serialization;
using System.Web.Security;
using Microsoft.VisualBasic;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Security.Cryptography;
using System.Web.Script.Serialization;

namespace WindowReset
{
    public class Help
    {
        public Help() : base()
        {
        }

        public void CallHelp()
        {
            // Write adds no trailing newline, so whatever prints next follows the last sentence
            // directly.
            Console.Write("/Formsize: setzt die momentan In der Aldetra.ini gespeicherten Fensterpositionen der AVA zurück.\r\n\r\n/Profile: listet die komplette Aldetra.ini Datei auf.\r\n\r\n/Profile Section: listet den unter Section angegeben Abschnitt der Aldetra.ini auf.\r\n\r\n/Profile Section Key Value: schreibt den Angegebenen Wert In den Key der Angegebenen Section.");
        }
    }
}
