/*
 * Parses pattern definition text into a list of PatternDefinition objects, one per header line
 * starting with '*'. Both constructors run the same line-by-line scan: the list-based one reads
 * lines already in memory, while the file-based one stores the file names and index and then reads
 * the file through ReadPatternFile. Each header starts a new definition, and ';%' comment lines
 * containing TYPE set its type. A comment line holding a fixed marker phrase sets isPXBIM. Every
 * non-blank line that starts with neither '*' nor ';' becomes a LineDefinition of the current
 * definition.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace RevitTCPServerPlugin
{
    class MultiPatternDefinition
    {
        /// <summary>
        /// Index handed in by the file-based constructor; this class only stores it.
        /// </summary>
        public int fileInfoIndex;
        /// <summary>
        /// Full path opened by ReadPatternFile and passed to every LineDefinition built from that
        /// file.
        /// </summary>
        public string fileName = "";
        public string fileNameShort = "";
        public string fileNameShortWithExtension = "";
        public List<PatternDefinition> patternDefinitions = new List<PatternDefinition>();

        /// <summary>
        /// Parses an in-memory list of lines in the same format as ReadPatternFile; the file name
        /// fields keep their initial values here.
        /// </summary>
        public MultiPatternDefinition(List<string> lines)
        {
            int index = 0;
            patternDefinitions.Clear();

            try
            {
                // Line numbers start at 1 and also advance on blank and comment lines, so each
                // LineDefinition gets its real position in the source.
                int lineNumber = 0;
                lineNumber++;

                // Placeholder that collects any lines before the first '*' header; it is pushed
                // when the first header arrives and removed by RemoveAt(0) after the loop, so such
                // lines are dropped.
                PatternDefinition patternDefinition = new PatternDefinition();
                foreach (string line in lines)
                {
                    if (line.Length > 0) //ignore blank lines
                    {
                        if (line[0] == '*')
                        {
                            //start of new pattern definition: store the previous one before creating the new one
                            patternDefinitions.Add(patternDefinition);

                            patternDefinition = new PatternDefinition();

                            // Only the first comma splits: '*BRICK, Running bond, red' gives name
                            // 'BRICK' and description 'Running bond, red'. A header with no comma,
                            // or with the comma as its last character such as '*NAME,', keeps the
                            // whole text, comma included, as the name and an empty description.
                            string nameAndDesc = line.Substring(1, line.Length - 1).Trim();

                            string name = nameAndDesc;
                            int firstCommaPos = nameAndDesc.IndexOf(',');
                            string desc = "";

                            if(firstCommaPos > -1 && firstCommaPos != nameAndDesc.Length - 1)
                            {
                                name = nameAndDesc.Substring(0, firstCommaPos).Trim();
                                desc = nameAndDesc.Substring(firstCommaPos + 1).Trim();
                            }

                            patternDefinition.name = name.Trim();
                            patternDefinition.description = desc.Trim();

                            index++;
                        }
                        else if (line[0] == ';') //comment line
                        {
                            if(line.Length > 1)
                            {
                                // Only ';%' lines are checked for a TYPE setting; other comment
                                // lines of two or more characters are checked only for the marker
                                // phrase that sets isPXBIM, and the rest are ignored.
                                if(line[1] == '%')
                                {
                                    // The test is case-sensitive, so 'Type' is not matched; the
                                    // value is everything after the last '=', so ';%TYPE=MODEL'
                                    // sets type to 'MODEL'.
                                    if(line.Contains("TYPE") || line.Contains("type"))
                                    {
                                        int equalSignPos = line.LastIndexOf('=');
                                        if(equalSignPos > -1)
                                        {
                                            patternDefinition.type = line.Substring(equalSignPos + 1).Trim();
                                        }
                                    }                                    
                                }
                                else if (line.Contains("Palladio X BIM"))
                                    patternDefinition.isPXBIM = true;
                            }
                                
                        }
                        else
                        {
                            // Before the first header these rows go into the placeholder and are
                            // discarded with it.
                            patternDefinition.lines.Add(new LineDefinition(line, lineNumber,fileName));
                        }
                    }
                    lineNumber++;
                }

                //add the last one when end of file is reached
                patternDefinitions.Add(patternDefinition);

                // With no header in the input the only entry is the placeholder itself, so the
                // result is an empty list.
                if(patternDefinitions.Count>0)
                    patternDefinitions.RemoveAt(0);
            }
            catch (Exception ex)
            {
                // The exception is logged and swallowed, so the constructor still returns with
                // whatever had been added so far.
                RevitTCPServerPlugin.Log(ex);
            }
        }

        public MultiPatternDefinition(string fileName, string fileNameShort, string fileNameShortWithExtension, int fileInfoIndex)
        {
            this.fileName = fileName;
            this.fileNameShort = fileNameShort;
            this.fileInfoIndex = fileInfoIndex;
            this.fileNameShortWithExtension = fileNameShortWithExtension;
            ReadPatternFile();
        }

        /// <summary>
        /// Same parse as the list-based constructor, but reading fileName line by line through a
        /// StreamReader with UTF-7 encoding.
        /// </summary>
        private void ReadPatternFile()
        {
            int index = 0;
            patternDefinitions.Clear();

            string line = "";

            try
            {
                int lineNumber = 0;
                lineNumber++;
                
                // A missing or unreadable file throws into the catch below before anything is
                // added, leaving patternDefinitions empty.
                StreamReader z = new StreamReader(fileName, Encoding.UTF7);
                PatternDefinition patternDefinition = new PatternDefinition();
                // ReadLine returns null at end of file, ending the loop; lines arrive without
                // their terminators.
                while ((line = z.ReadLine()) != null)
                {
                    if (line.Length > 0) //ignore blank lines
                    {
                        if (line[0] == '*')
                        {
                            //start of new pattern definition: store the previous one before creating the new one
                            patternDefinitions.Add(patternDefinition);

                            patternDefinition = new PatternDefinition();

                            string nameAndDesc = line.Substring(1, line.Length - 1).Trim();

                            string name = nameAndDesc;
                            int firstCommaPos = nameAndDesc.IndexOf(',');
                            string desc = "";

                            if(firstCommaPos > -1 && firstCommaPos != nameAndDesc.Length - 1)
                            {
                                name = nameAndDesc.Substring(0, firstCommaPos).Trim();
                                desc = nameAndDesc.Substring(firstCommaPos + 1).Trim();
                            }

                            patternDefinition.name = name.Trim();
                            patternDefinition.description = desc.Trim();

                            index++;
                        }
                        else if (line[0] == ';') //comment line
                        {
                            if (line.Length > 1)
                            {
                                if (line[1] == '%')
                                {
                                    if (line.Contains("TYPE") || line.Contains("type"))
                                    {
                                        int equalSignPos = line.LastIndexOf('=');
                                        if (equalSignPos > -1)
                                        {
                                            patternDefinition.type = line.Substring(equalSignPos + 1).Trim();
                                        }
                                    }
                                }
                                else if (line.Contains("Palladio X BIM"))
                                    patternDefinition.isPXBIM = true; 
                            }
                        }
                        else
                        {
                            patternDefinition.lines.Add(new LineDefinition(line, lineNumber, fileName));
                        }
                    }
                    lineNumber++;
                }

                //add the last one when end of file is reached
                patternDefinitions.Add(patternDefinition);

                z.Close(); //close the file

                if(patternDefinitions.Count>0)
                    patternDefinitions.RemoveAt(0);
            }
            catch (Exception ex)
            {
                RevitTCPServerPlugin.Log(ex);
            }
        }
    }
}
