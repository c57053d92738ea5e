/*
 * Command-line entry that, given exactly two arguments naming existing files, reads the whole
 * second file as merge-info text and merges it into the first file.
 */
using Microsoft.VisualBasic;
using System;
using Microsoft.VisualBasic.CompilerServices;

namespace GXMLMerger
{
    static class Module1
    {
        [STAThread]
        public static void Main(string[] sArgs)
        {
            if(sArgs.Length == 2)
            {
                clsMerger iMMerger = new clsMerger();
                if(System.IO.File.Exists(sArgs[0]) & System.IO.File.Exists(sArgs[1]))
                {
                    System.IO.StreamReader iReader = new System.IO.StreamReader(sArgs[1]);
                    iMMerger.MergeStlbBauItems(sArgs[0], iReader.ReadToEnd());
                }
            }
        }
    }
}
