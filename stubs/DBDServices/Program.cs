// Starts the DBD-BIM stand-in on this machine for a program of the suite that talks to it on its own
// (Kostenplanung's DBD-BIM, whose configuration names the address): the base address and the data
// file. It serves until Enter, or, started without input, until it is ended.
// Usage: DBDServices.exe http://127.0.0.1:47012/bim/ bim.xml
using System;
using System.Threading;

namespace DBDServices
{
    static class Program
    {
        static int Main(string[] args)
        {
            if (args.Length != 2)
            {
                Console.WriteLine("Usage: DBDServices.exe <base address> <data file>");
                return 1;
            }
            using (var server = new BimService(args[0], args[1]))
            {
                Console.WriteLine("DBD-BIM stand-in at " + server.BaseUrl + "soap, data " + args[1]);
                if (Console.ReadLine() == null) Thread.Sleep(Timeout.Infinite);
            }
            return 0;
        }
    }
}
