/*
 * Builds one SELECT, INSERT, UPDATE or DELETE statement from the mvarOut parts held by the nested
 * wrapper class, then rewrites it for the server dialect. Boolean words become -1 and 0, reserved
 * names get brackets, IIF becomes CASE, TRIM becomes LTRIM(RTRIM()), STRING( is expanded and * in
 * the first LIKE literal becomes %. For temporary sets, CreateSQL first puts a prefix derived from
 * mvarName before every table name and every table qualifier in fields, conditions, sorting and
 * grouping. CreateSQL overwrites the shared mvarOut fields it reads. ExtractLiterals and
 * RestoreLiterals share the Literals collection: quoted text is swapped for numbered markers and
 * later put back.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Windows.Forms;
using static Qualevia.Allgemein.DB.FunktionenNET;
using static Qualevia.Allgemein.DB.ModBpIniNET;

namespace Qualevia.Allgemein.DB
{
    public partial class BPDBEngine
    {
        private partial class clsMistAusWrapper
        {
            /// <summary>
            /// Cuts sSQL around the first "IN (SELECT " subquery. For "SELECT a FROM t WHERE x IN
            /// (SELECT id FROM u) ORDER BY a" the results are "SELECT a FROM t WHERE x IN (",
            /// "SELECT id FROM u" and ") ORDER BY a".
            /// </summary>
            private void split_sql(string sSQL, ref string sSQLOuterLeft, ref string sSQLInner, ref string sSQLOuterRight)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
                try
                {
                    // InStr is 1-based, so adding 3 points i at the "(" and Left keeps the text up
                    // to and including it.
                    int i = Strings.InStr(Strings.UCase(sSQL), "IN (SELECT ", CompareMethod.Binary) + 3;
                    sSQLOuterLeft = Left(sSQL, i);
                    string sRest = Strings.Mid(sSQL, i + 1);
                    sSQLInner = sRest;
                    long depth = 1L;
                    // The parenthesis depth starts at 1 for the opening "(" already
                    // consumed. Each pass jumps past the next "(" or ")", whichever comes first.
                    // The loop stops when the matching ")" has been passed, so sRest then holds
                    // what follows it.
                    while (true && depth > 0)
                    {
                        int posOpen = Strings.InStr(sRest, "(", CompareMethod.Binary);
                        int posClose = Strings.InStr(sRest, ")", CompareMethod.Binary);
                        // The else branch covers both a ")" coming first and no "(" being left at
                        // all.
                        if (posOpen > 0 & posOpen < posClose)
                        {
                            depth++;
                            sRest = Strings.Mid(sRest, posOpen + 1);
                        }
                        else
                        {
                            depth--;
                            sRest = Strings.Mid(sRest, posClose + 1);
                        }
                    }
                    // sRest is the text after the matching ")", so the outer right part starts
                    // with that ")".
                    sSQLOuterRight = ")" + Left(sRest, Strings.Len(sRest));
                    // Drops the tail and its ")" from the inner text, leaving only the subquery.
                    sSQLInner = Left(sSQLInner, Strings.Len(sSQLInner) - Strings.Len(sRest) - 1);
                }
                catch (Exception projectError)
                {
                    // Any error is recorded and cleared at once; the ref outputs keep whatever was
                    // assigned before the failure.
                    Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(projectError);
                    Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
                }
            }
            private string CreateSQL()
            {
                string tablePrefix = "";

                // Temporary sets: the UPDATE join list is split off, then each table name is
                // prefixed.
                if (mvarIsTemp)
                {
                    mvarOutJoins = "";
                    // An UPDATE whose table list contains " JOIN " keeps its plain tables in
                    // mvarOutTabellen and moves the join text to mvarOutJoins.
                    if (mvarTyp == 3L & Strings.InStr(mvarOutTabellen, " JOIN ", CompareMethod.Binary) > 0)
                    {
                        if (Strings.InStr(mvarOutTabellen, ",", CompareMethod.Binary) > 0)
                        {
                            string[] array = Strings.Split(Strings.UCase(mvarOutTabellen), ",", -1, CompareMethod.Binary);
                            // Only the first two comma items stay as the table list; both are
                            // upper-cased by the split.
                            mvarOutTabellen = array[0] + "," + array[1];
                            int num = Information.UBound(array, 1);
                            // If several items contain " JOIN ", the last one wins.
                            for (int i = 1; i <= num; i++)
                            {
                                if (Strings.InStr(array[i], " JOIN ", CompareMethod.Binary) > 0)
                                {
                                    mvarOutJoins = array[i];
                                    tablePrefix = Strings.Mid(OhnePfad(mvarName, true), 2);
                                }
                            }
                            int num2 = Information.UBound(array, 1);
                            for (int j = 1; j <= num2; j++)
                            {
                                // Every item name found in the join text is given the set-name
                                // prefix and "_".
                                mvarOutJoins = Strings.Replace(SmartUcase(mvarOutJoins), Strings.Trim(array[j]), tablePrefix + "_" + Strings.Trim(array[j]));
                            }
                        }
                        else
                        {
                            mvarOutJoins = mvarOutTabellen;
                            // Without commas, the whole text becomes the join and only its first
                            // word stays as the table.
                            mvarOutTabellen = Left(mvarOutTabellen, Strings.InStr(mvarOutTabellen, " ", CompareMethod.Binary) - 1);
                        }
                    }
                    if (Strings.InStr(mvarOutTabellen, " JOIN ", CompareMethod.Binary) > 0)
                    {
                        // The result of seziere_join is split at commas below just like a plain
                        // table list.
                        tablePrefix = seziere_join(mvarOutTabellen, 0L, 6);
                    }
                    else
                    {
                        tablePrefix = mvarOutTabellen;
                    }
                    string[] array2 = Strings.Split(Strings.UCase(tablePrefix), ",", -1, CompareMethod.Binary);
                    // From here tablePrefix holds the set-name prefix, not the table list.
                    tablePrefix = Strings.Mid(OhnePfad(mvarName, true), 2);

                    var upperBound2 = array2.Length - 1;
                    for (int k = 0; k <= upperBound2; k++)
                    {
                        if (Strings.Trim(array2[k]) != "")
                        {
                            var str = Strings.Trim(array2[k]);
                            // Brackets are dropped only from the name that gets inserted; the
                            // search still uses the trimmed name as written.
                            if (str.StartsWith("[")) str = str.Substring(1);
                            if (str.EndsWith("]")) str = str.Substring(0, str.Length - 1);
                            // With prefix T1 and table ART, "ART" becomes "T1_ART". Text that
                            // already held "T1_ART" turns into "T1_T1_ART" and the next line folds
                            // it back. In a name after a dot, such as "DBO.ART", the line after
                            // that turns "DBO.T1_ART" back into "DBO.ART".
                            mvarOutTabellen = Strings.Replace(SmartUcase(mvarOutTabellen), Strings.Trim(array2[k]), Strings.UCase(tablePrefix) + "_" + str);
                            mvarOutTabellen = Strings.Replace(mvarOutTabellen, Strings.UCase(tablePrefix) + "_" + Strings.UCase(tablePrefix) + "_", Strings.UCase(tablePrefix) + "_");
                            mvarOutTabellen = Strings.Replace(mvarOutTabellen, "." + Strings.UCase(tablePrefix) + "_", ".");
                            mvarOutJoins = Strings.Replace(SmartUcase(mvarOutJoins), Strings.Trim(array2[k]), Strings.UCase(tablePrefix) + "_" + str);
                            mvarOutJoins = Strings.Replace(mvarOutJoins, Strings.UCase(tablePrefix) + "_" + Strings.UCase(tablePrefix) + "_", Strings.UCase(tablePrefix) + "_");
                            mvarOutJoins = Strings.Replace(mvarOutJoins, "." + Strings.UCase(tablePrefix) + "_", ".");
                            // In fields, conditions, sorting and grouping only "name." qualifiers
                            // are replaced, and each whole text is upper-cased, literals included.
                            mvarOutFelder = Strings.Replace(Strings.UCase(mvarOutFelder), Strings.Trim(array2[k]) + ".", Strings.UCase(tablePrefix) + "_" + str + ".");
                            mvarOutFelder = Strings.Replace(Strings.UCase(mvarOutFelder), Strings.UCase(tablePrefix) + "_" + Strings.UCase(tablePrefix) + "_", Strings.UCase(tablePrefix) + "_");
                            mvarOutBedingungen = Strings.Replace(Strings.UCase(mvarOutBedingungen), Strings.Trim(array2[k]) + ".", Strings.UCase(tablePrefix) + "_" + str + ".");
                            mvarOutBedingungen = Strings.Replace(Strings.UCase(mvarOutBedingungen), Strings.UCase(tablePrefix) + "_" + Strings.UCase(tablePrefix) + "_", Strings.UCase(tablePrefix) + "_");
                            mvarOutSortierung = Strings.Replace(Strings.UCase(mvarOutSortierung), Strings.Trim(array2[k]) + ".", Strings.UCase(tablePrefix) + "_" + str + ".");
                            mvarOutSortierung = Strings.Replace(Strings.UCase(mvarOutSortierung), Strings.UCase(tablePrefix) + "_" + Strings.UCase(tablePrefix) + "_", Strings.UCase(tablePrefix) + "_");
                            mvarOutGruppierung = Strings.Replace(Strings.UCase(mvarOutGruppierung), Strings.Trim(array2[k]) + ".", Strings.UCase(tablePrefix) + "_" + str + ".");
                            mvarOutGruppierung = Strings.Replace(Strings.UCase(mvarOutGruppierung), Strings.UCase(tablePrefix) + "_" + Strings.UCase(tablePrefix) + "_", Strings.UCase(tablePrefix) + "_");
                        }
                    }
                    // An UPDATE that has both a join and several tables keeps only the first table
                    // after UPDATE.
                    if (mvarTyp == 3L && (Strings.InStr(mvarOutTabellen, ",", CompareMethod.Binary) > 0 & Operators.CompareString(mvarOutJoins, "", false) != 0))
                    {
                        array2 = Strings.Split(Strings.UCase(mvarOutTabellen), ",", -1, CompareMethod.Binary);
                        mvarOutTabellen = array2[0];
                    }
                    // Trims each INTO table name, rejoins them with commas, then removes the
                    // trailing comma.
                    array2 = Strings.Split(mvarOutIntoTabellen, ",", -1, CompareMethod.Binary);
                    mvarOutIntoTabellen = "";
                    int num3 = Information.UBound(array2, 1);
                    for (int l = 0; l <= num3; l++)
                    {
                        mvarOutIntoTabellen = mvarOutIntoTabellen + Strings.Trim(array2[l]) + ",";
                    }
                    if (Operators.CompareString(mvarOutIntoTabellen, "", false) != 0)
                    {
                        mvarOutIntoTabellen = Left(mvarOutIntoTabellen, Strings.Len(mvarOutIntoTabellen) - 1);
                    }
                }
                else
                {
                    // Non-temporary sets get the same join split, without any prefixing.
                    mvarOutJoins = "";
                    if (mvarTyp == 3L & Strings.InStr(mvarOutTabellen, " JOIN ", CompareMethod.Binary) > 0)
                    {
                        if (Strings.InStr(mvarOutTabellen, ",", CompareMethod.Binary) > 0)
                        {
                            string[] array3 = Strings.Split(Strings.UCase(mvarOutTabellen), ",", -1, CompareMethod.Binary);
                            mvarOutTabellen = array3[0] + "," + array3[1];
                            int num4 = Information.UBound(array3, 1);
                            for (int m = 1; m <= num4; m++)
                            {
                                if (Strings.InStr(array3[m], " JOIN ", CompareMethod.Binary) > 0)
                                {
                                    mvarOutJoins = array3[m];
                                }
                            }
                        }
                        else
                        {
                            mvarOutJoins = mvarOutTabellen;
                            mvarOutTabellen = Left(mvarOutTabellen, Strings.InStr(mvarOutTabellen, " ", CompareMethod.Binary) - 1);
                        }
                    }
                }
                // For a SELECT listed as "A,B,A INNER JOIN B ON ..." (three items, the third
                // starting with the first or second name and a space), only the third item, the
                // join, is kept.
                if (mvarTyp == 1L & Strings.InStr(mvarOutTabellen, " JOIN ", CompareMethod.Binary) > 0)
                {
                    string[] tables = Strings.Split(Strings.UCase(mvarOutTabellen), ",", -1, CompareMethod.Binary);
                    if (Information.UBound(tables, 1) == 2 && (Operators.CompareString(tables[0] + " ", Left(Strings.Trim(tables[2]), Strings.Len(tables[0]) + 1), false) == 0 | Operators.CompareString(tables[1] + " ", Left(Strings.Trim(tables[2]), Strings.Len(tables[1]) + 1), false) == 0))
                    {
                        mvarOutTabellen = tables[2];
                    }
                }
                // Binary compare, so only upper-case "NULL" after "<>" is rewritten.
                mvarOutBedingungen = Strings.Replace(mvarOutBedingungen, "<> NULL", "is not NULL", 1, -1, CompareMethod.Binary);
                mvarOutBedingungen = Strings.Replace(mvarOutBedingungen, "<>NULL", "is not NULL", 1, -1, CompareMethod.Binary);
                string sSQL = "";
                // mvarTyp 1 to 4 choose SELECT, INSERT, UPDATE and DELETE.
                switch (mvarTyp)
                {
                    case 1L:
                        sSQL = "SELECT " + mvarOutFelder;
                        if (Operators.CompareString(mvarOutIntoTabellen, "", false) != 0)
                        {
                            sSQL = sSQL + " Into " + mvarOutIntoTabellen;
                        }
                        sSQL = sSQL + " FROM " + mvarOutTabellen;
                        if (Operators.CompareString(mvarOutBedingungen, "", false) != 0)
                        {
                            sSQL = sSQL + " WHERE " + mvarOutBedingungen;
                        }
                        // Whether GROUP BY and ORDER BY are added depends on mvarGruppierung and
                        // mvarSortierung, while the appended text comes from the Out fields.
                        if (Operators.CompareString(mvarGruppierung, "", false) != 0)
                        {
                            sSQL = sSQL + " GROUP BY " + mvarOutGruppierung;
                        }
                        if (Operators.CompareString(mvarSortierung, "", false) != 0)
                        {
                            sSQL = sSQL + " ORDER BY " + mvarOutSortierung;
                        }
                        break;
                    case 2L:
                        sSQL = "INSERT INTO " + mvarOutTabellen;
                        sSQL = sSQL + " (" + mvarOutFelder + ") ";
                        sSQL = sSQL + " VALUES (" + mvarOutWerte + ") ";
                        break;
                    case 3L:
                        sSQL = "UPDATE " + mvarOutTabellen;
                        sSQL = sSQL + " SET " + mvarOutFelder;
                        // For an UPDATE, the join text split off above becomes the FROM clause.
                        if (Operators.CompareString(mvarOutJoins, "", false) != 0)
                        {
                            sSQL = sSQL + " FROM " + mvarOutJoins;
                        }
                        if (Operators.CompareString(mvarOutBedingungen, "", false) != 0)
                        {
                            sSQL = sSQL + " WHERE " + mvarOutBedingungen;
                        }
                        break;
                    case 4L:
                        sSQL = "DELETE FROM " + mvarOutTabellen;
                        if (Operators.CompareString(mvarOutBedingungen, "", false) != 0)
                        {
                            sSQL = sSQL + " WHERE " + mvarOutBedingungen;
                        }
                        break;
                }
                sSQL = SmartUcase(sSQL);
                // A sentinel ")" lets the patterns below that end in ")" also match at the very
                // end of the statement; it is removed again further down.
                sSQL += ")";
                sSQL = Strings.Replace(sSQL, " DISTINCTROW ", " DISTINCT ", 1, -1, CompareMethod.Binary);
                // The patterns are upper case and compared case-sensitively, so they match only
                // text that SmartUcase left in upper case.
                sSQL = Strings.Replace(sSQL, "=YES ", "=-1 ", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, "=YES)", "=-1)", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, " YES ", " -1 ", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, " YES)", " -1)", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, "=NO ", "=0 ", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, "=NO)", "=0)", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, " NO ", " 0 ", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, " NO)", " 0)", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, "=TRUE ", "=-1 ", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, "=TRUE)", "=-1)", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, " TRUE", " -1", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, "=FALSE ", "=0 ", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, "=FALSE)", "=0)", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, " FALSE", " 0", 1, -1, CompareMethod.Binary);
                // These reserved words used as table or column names are put in brackets.
                sSQL = Strings.Replace(sSQL, " USER.", " [USER].", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, " TOP.", " [TOP].", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, " LEFT.", " [LEFT].", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, ".KEY ", ".[KEY] ", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, " KEY)", " [KEY])", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, ".KEY,", ".[KEY],", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, " KEY,", " [KEY],", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, ",KEY,", ",[KEY],", 1, -1, CompareMethod.Binary);
                sSQL = Strings.Replace(sSQL, "UCASE(", "Upper(", 1, -1, CompareMethod.Binary);
                // TRIM becomes LTRIM(RTRIM(...)); existing LTRIM and RTRIM calls are kept.
                sSQL = TrimToServer(sSQL);
                // Drops a comma directly before ")", including one before the sentinel.
                sSQL = Strings.Replace(sSQL, ",)", ")", 1, -1, CompareMethod.Binary);
                // Removes the sentinel ")" appended above.
                sSQL = Left(sSQL, Strings.Len(sSQL) - 1);
                // Only the first "LIKE '" literal is rewritten; its * wildcards become %, so LIKE
                // 'AB*' becomes LIKE 'AB%'.
                if (Strings.InStr(sSQL, "LIKE '", CompareMethod.Binary) > 0)
                {
                    // sBefore ends with the opening quote, sInner runs to the next quote, and
                    // sAfter starts with that closing quote.
                    string sBefore = Left(sSQL, Strings.InStr(sSQL, "LIKE '", CompareMethod.Binary) + 5);
                    string sInner = Strings.Mid(sSQL, Strings.InStr(sSQL, "LIKE '", CompareMethod.Binary) + 6);
                    string sAfter = Strings.Mid(sInner, Strings.InStr(sInner, "'", CompareMethod.Binary));
                    sInner = Left(sInner, Strings.InStr(sInner, "'", CompareMethod.Binary) - 1);
                    sInner = Strings.Replace(sInner, "*", "%", 1, -1, CompareMethod.Binary);
                    sSQL = sBefore + sInner + sAfter;
                }
                // Turns IIF(c,a,b) into (CASE WHEN c THEN a ELSE b END). The arguments run to the
                // matching ")" and are split at the commas outside parentheses. Each pass removes
                // one "IIF(", so the loop ends.
                while (Strings.InStr(sSQL, "IIF(", CompareMethod.Binary) > 0)
                {
                    string sBefore = Left(sSQL, Strings.InStr(sSQL, "IIF(", CompareMethod.Binary) - 1);
                    string sInner = Strings.Mid(sSQL, Strings.InStr(sSQL, "IIF(", CompareMethod.Binary) + 4);
                    // If k is the result of IndexOfClosingParen, the first k characters are the
                    // arguments and character k+1, the closing parenthesis, is skipped.
                    string sAfter = Strings.Mid(sInner, IndexOfClosingParen(sInner) + 2);
                    sInner = Left(sInner, IndexOfClosingParen(sInner));
                    string[] args = SplitTopLevel(sInner);
                    // IIF(A=1,'X','Y') becomes (CASE WHEN A=1 THEN 'X' ELSE 'Y' END). An IIF
                    // nested in an argument is copied into the CASE and converted on a later pass.
                    sSQL = sBefore + "(CASE WHEN " + args[0] + " THEN " + args[1] + " ELSE " + args[2] + " END)" + sAfter;
                }
                // STRING(n,'c') is replaced by a literal of c repeated n times. The arguments end
                // at the first ")" and are split at every comma.
                while (Strings.InStr(sSQL, "STRING(", CompareMethod.Binary) > 0)
                {
                    string sBefore = Left(sSQL, Strings.InStr(sSQL, "STRING(", CompareMethod.Binary) - 1);
                    string sInner = Strings.Mid(sSQL, Strings.InStr(sSQL, "STRING(", CompareMethod.Binary) + 7);
                    string sAfter = Strings.Mid(sInner, Strings.InStr(sInner, ")", CompareMethod.Binary) + 1);
                    sInner = Left(sInner, Strings.InStr(sInner, ")", CompareMethod.Binary) - 1);
                    string[] args = Strings.Split(sInner, ",", -1, CompareMethod.Binary);
                    // STRING(3,'0') gives args "3" and "'0'"; the first and last characters of the
                    // second argument are dropped, so the result is '000'.
                    sSQL = sBefore + "'" + DupString(Conversions.ToInteger(args[0]), Strings.Mid(args[1], 2, Strings.Len(args[1]) - 2)) + "'" + sAfter;
                }
                // MID becomes SUBSTRING only now, so the STRING( search above cannot meet it.
                sSQL = FixMidForSQLServer(sSQL);
                return sSQL;
            }
            /// <summary>
            /// Concatenates parStrToDuplicate parHowManyTimes times; a count of zero or less
            /// returns "".
            /// </summary>
            private string DupString(int parHowManyTimes, string parStrToDuplicate)
            {
                string sResult = "";
                checked
                {
                    for (int i = 1; i <= parHowManyTimes; i++)
                    {
                        sResult += parStrToDuplicate;
                    }
                    return sResult;
                }
            }
            /// <summary>
            /// Replaces each quoted text with a numbered marker and stores the text in Literals for
            /// RestoreLiterals. Literals is recreated on every call, so a text without quotes
            /// leaves it empty. The quotes themselves stay in the output.
            /// </summary>
            private string ExtractLiterals(string s)
            {
                Literals = new Collection();
                if (Strings.InStr(s, "'", CompareMethod.Binary) > 0)
                {
                    string[] teile = Strings.Split(s, "'", -1, CompareMethod.Binary);
                    string sOut = "";
                    int nLiteral = 0;
                    int nLast = Information.UBound(teile, 1);
                    for (int i = 0; i <= nLast; i++)
                    {
                        if (i > 0)
                        {
                            sOut += "'";
                        }
                        // Splitting at "'" puts the text inside quotes at the odd indexes. With
                        // 'O''Brien' the pieces are "", O, "", Brien and "", so O and Brien become
                        // markers 1 and 2, and the doubled quote survives between them.
                        if (i % 2 != 0)
                        {
                            Literals.Add(teile[i], null, null, null);
                            nLiteral = checked(nLiteral + 1);
                            // The marker is LiteralEnclosing, the 1-based count and
                            // LiteralEnclosing again; it matches the key used by RestoreLiterals.
                            sOut = sOut + LiteralEnclosing + Conversions.ToString(nLiteral) + LiteralEnclosing;
                        }
                        else
                        {
                            sOut += teile[i];
                        }
                    }
                    s = sOut;
                }
                return s;
            }
            /// <summary>
            /// Collapses every run of spaces to a single space; one leading or trailing space
            /// remains.
            /// </summary>
            private string HardTrim(string s)
            {
                while (Strings.InStr(s, "  ", CompareMethod.Binary) > 0)
                {
                    s = Strings.Replace(s, "  ", " ", 1, -1, CompareMethod.Binary);
                }
                return s;
            }
            /// <summary>
            /// Puts back the literals stored by the latest ExtractLiterals call; if Literals is
            /// null, s is returned unchanged.
            /// </summary>
            private string RestoreLiterals(string s)
            {
                string sOut = s;
                checked
                {
                    if (Literals != null)
                    {
                        long count = Literals.Count;
                        for (long nLiteral = 1L; nLiteral <= count; nLiteral += 1L)
                        {
                            // Because the number is enclosed on both sides, the marker for 1
                            // cannot match inside the marker for 11.
                            sOut = Strings.Replace(sOut, LiteralEnclosing + Conversions.ToString(nLiteral) + LiteralEnclosing, Literals[(object)nLiteral].ToString(), 1, -1, CompareMethod.Binary);
                        }
                    }
                    return sOut;
                }
            }
            /// <summary>
            /// Lists the output column names of mvarFelder joined with ", ". Items are split at
            /// every comma, so "a.x AS X1, b.y Y2" gives "X1, Y2".
            /// </summary>
            private string GetAllColumns()
            {
                string[] felder = Strings.Split(mvarFelder, ",", -1, CompareMethod.Binary);
                string sColumns = "";
                int nLast = Information.UBound(felder, 1);
                for (int i = 0; i <= nLast; i++)
                {
                    if (Operators.CompareString(sColumns, "", false) != 0)
                    {
                        sColumns += ", ";
                    }
                    // With " AS " (any case), the text after it, the alias, is used.
                    if (Strings.InStr(Strings.UCase(felder[i]), " AS ", CompareMethod.Binary) > 0)
                    {
                        sColumns += Strings.Mid(felder[i], Strings.InStr(Strings.UCase(felder[i]), " AS ", CompareMethod.Binary) + 4);
                    }
                    else
                    {
                        // Otherwise the text after the first inner space is used, and items
                        // without one are appended untrimmed.
                        if (Strings.InStr(Strings.Trim(felder[i]), " ", CompareMethod.Binary) > 0)
                        {
                            felder[i] = Strings.Mid(Strings.Trim(felder[i]), Strings.InStr(Strings.Trim(felder[i]), " ", CompareMethod.Binary) + 1);
                        }
                        sColumns += felder[i];
                    }
                }
                return sColumns;
            }
        }
        /// <summary>TRIM(x) becomes LTRIM(RTRIM(x)) for the server; LTRIM and RTRIM calls stay as they are.</summary>
        private static string TrimToServer(string s)
        {
            // Binary compare, so only upper-case "TRIM(" is found.
            int i = Strings.InStr(s, "TRIM(", CompareMethod.Binary);
            while (i > 0)
            {
                // A preceding L or R marks an existing LTRIM or RTRIM, which is left alone.
                string before = i > 1 ? Strings.Mid(s, i - 1, 1) : "";
                if (before != "L" && before != "R")
                {
                    int depth = 1;
                    int j = i + 5;
                    // Scans to the ")" matching this TRIM; j ends one past it. For "TRIM(A)", i =
                    // 1 and j ends at 8.
                    while (j <= Strings.Len(s) && depth > 0)
                    {
                        string c = Strings.Mid(s, j, 1);
                        if (c == "(") depth++;
                        else if (c == ")") depth--;
                        j++;
                    }
                    if (depth == 0)
                    {
                        // The argument runs from i+5 up to just before the ")". With i = 1 and j =
                        // 8 this is Mid(s, 6, 1) = "A", so the result is "LTRIM(RTRIM(A))".
                        s = Left(s, i - 1) + "LTRIM(RTRIM(" + Strings.Mid(s, i + 5, j - 1 - (i + 5)) + "))" + Strings.Mid(s, j);
                    }
                    else
                    {
                        // Without a matching ")", the call is only renamed to LTRIM(.
                        s = Left(s, i - 1) + "LTRIM(" + Strings.Mid(s, i + 5);
                    }
                }
                // The search resumes at i+5. In an inserted "LTRIM(RTRIM(" the next hit is
                // preceded by R and skipped, while a TRIM inside the argument is converted on a
                // later pass.
                i = Strings.InStr(i + 5, s, "TRIM(", CompareMethod.Binary);
            }
            return s;
        }
    }
}
