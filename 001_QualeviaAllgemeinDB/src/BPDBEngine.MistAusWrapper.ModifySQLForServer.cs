using System.Collections.Generic;
using System.Text.RegularExpressions;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Qualevia.Allgemein.DB
{
    public partial class BPDBEngine
    {
        /// <summary>
        /// Takes a table list (tables separated by commas, or a JOIN expression) apart into its
        /// tables and returns, for each, with its alias where it has one:
        /// modus 0 = "T_VID, " (the names of the VID columns, for GROUP BY),
        /// modus 1 = "T.VID AS T_VID, " (the VID columns for the field list),
        /// modus 2 = "T.VID = vid AND " (the VID conditions),
        /// modus 6 = "T," (the tables as written, without alias).
        /// </summary>
        private static string seziere_join(string sql_teil, long vid, int modus)
        {
            string h = "";
            foreach (string tabellen in Strings.Split(sql_teil, ","))
            {
                // Each JOIN starts the next table; its condition runs from " ON " to the next JOIN.
                foreach (string join in Regex.Split(tabellen, @"\bJOIN\b", RegexOptions.IgnoreCase))
                {
                    string tabelle = join;
                    if (Strings.InStr(Strings.UCase(tabelle), " ON ", CompareMethod.Binary) > 0)
                    {
                        tabelle = ModBpIniNET.Left(tabelle, Strings.InStr(Strings.UCase(tabelle), " ON ", CompareMethod.Binary) - 1);
                    }
                    tabelle = Regex.Replace(tabelle, @"\b(INNER|LEFT|RIGHT|FULL|OUTER|CROSS)\b|[()]", " ", RegexOptions.IgnoreCase).Trim();
                    if (Operators.CompareString(tabelle, "", false) == 0)
                    {
                        continue;
                    }
                    // "T", "T A" or "T AS A": the table is the first word, its name in the statement the last.
                    string[] woerter = Regex.Split(tabelle, @"\s+");
                    string name = woerter[woerter.Length - 1].Replace("[", "").Replace("]", "");
                    switch (modus)
                    {
                        case 0:
                            h = h + name + "_VID, ";
                            break;
                        case 1:
                            h = h + name + ".VID AS " + name + "_VID, ";
                            break;
                        case 2:
                            h = h + name + ".VID = " + Conversions.ToString(vid) + " AND ";
                            break;
                        case 6:
                            h = h + woerter[0] + ",";
                            break;
                    }
                }
            }
            return h;
        }

        private partial class clsMistAusWrapper
        {
            /// <summary>Marks an "IN (SELECT ...)" subquery while the statement around it is rewritten.</summary>
            private const string SubSelectEnclosing = "°§";

            /// <summary>
            /// Rewrites the Jet SQL of a caller for the server database, where all files are rows of
            /// one database told apart by their VID: the VID column and condition for every table
            /// (see WrapTablenames, unless VID is -66666), the prefixes of temporary and structure
            /// tables, and the server's words (CreateSQL). Literals stay as they are. SQL that starts
            /// with "@" is already written for the server: only the "@" is dropped. In Access mode,
            /// and for a statement that AnalyzeSQL cannot take apart, the SQL is returned unchanged.
            /// </summary>
            public string ModifySQLForServer(string sSQL)
            {
                if (Operators.CompareString(ModBpIniNET.Left(sSQL, 1), "@", false) == 0)
                {
                    return Strings.Mid(sSQL, 2);
                }
                if (DBMode < DBSERVER_MSSQL)
                {
                    return sSQL;
                }
                string h = RewriteStatement(HardTrim(Strings.Trim(ExtractLiterals(sSQL))));
                return h == null ? sSQL : RestoreLiterals(h);
            }

            /// <summary>
            /// The same rewrite for the statements that change data (INSERT, UPDATE, DELETE,
            /// SELECT ... INTO); the second argument is empty at every caller.
            /// </summary>
            public string ModifySQLForServerNONSelect(string sSQL, string sZusatz)
            {
                return ModifySQLForServer(sSQL);
            }

            /// <summary>
            /// Rewrites each "IN (SELECT ...)" subquery on its own, without VID columns in its field
            /// list (nowrap), then the statement around it; null when that cannot be taken apart.
            /// </summary>
            private string RewriteStatement(string sSQL)
            {
                List<string> subSelects = new List<string>();
                while (Strings.InStr(Strings.UCase(sSQL), "IN (SELECT ", CompareMethod.Binary) > 0)
                {
                    string sLeft = "";
                    string sInner = "";
                    string sRight = "";
                    split_sql(sSQL, ref sLeft, ref sInner, ref sRight);
                    bool outerNowrap = nowrap;
                    nowrap = true;
                    string sNewInner = RewriteStatement(sInner);
                    nowrap = outerNowrap;
                    subSelects.Add(sNewInner ?? sInner);
                    sSQL = sLeft + SubSelectEnclosing + Conversions.ToString(subSelects.Count) + SubSelectEnclosing + sRight;
                }
                if (!AnalyzeSQL(sSQL))
                {
                    return null;
                }
                string h = CreateSQL();
                for (int i = 1; i <= subSelects.Count; i++)
                {
                    h = Strings.Replace(h, SubSelectEnclosing + Conversions.ToString(i) + SubSelectEnclosing, subSelects[i - 1], 1, -1, CompareMethod.Binary);
                }
                return h;
            }

            /// <summary>
            /// Drops the entries of a field list that stand in it a second time, as the VID columns
            /// of a table that the table list names twice ("A, B, A JOIN B ON ...").
            /// </summary>
            private string resolve_doppelte_namen(string sFelder)
            {
                List<string> felder = new List<string>();
                List<string> gesehen = new List<string>();
                int anzahl = 0;
                int tiefe = 0;
                int start = 0;
                for (int i = 0; i <= sFelder.Length; i++)
                {
                    if (i == sFelder.Length || (sFelder[i] == ',' && tiefe == 0))
                    {
                        string feld = sFelder.Substring(start, i - start);
                        anzahl++;
                        if (!gesehen.Contains(Strings.UCase(Strings.Trim(feld))))
                        {
                            gesehen.Add(Strings.UCase(Strings.Trim(feld)));
                            felder.Add(feld);
                        }
                        start = i + 1;
                    }
                    else if (sFelder[i] == '(')
                    {
                        tiefe++;
                    }
                    else if (sFelder[i] == ')')
                    {
                        tiefe--;
                    }
                }
                // Each entry keeps its own spacing, so a list without doubles comes back as it was.
                return felder.Count < anzahl ? Strings.Join(felder.ToArray(), ",") : sFelder;
            }
        }
    }
}
