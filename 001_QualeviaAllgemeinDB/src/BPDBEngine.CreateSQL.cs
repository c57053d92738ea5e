/*
 * Builds one SQL statement from the engine's static mvarOut* fragments and provides the string
 * helpers around it. CreateSQL rewrites those shared fields in place. For temp queries it first
 * prefixes every table name with a stem taken from mvarName and carries that rename into fields,
 * conditions, sorting and grouping. It then picks the statement form from mvarTyp, normalises
 * boolean literals and reserved names, and rewrites IIF, STRING and LIKE wildcards for the server.
 * ExtractLiterals and RestoreLiterals share the static Literals collection and are used as a pair,
 * extract first. GetAllColumns and GetConstantColumns derive lists from mvarFelder.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Qualevia.Allgemein.DB
{
	public partial class BPDBEngine
	{

		#region Methods

		//Erstellt ein verständliches SQL-Statement
		private static string CreateSQL()
		{
			string createSQLRet = "";
			int i = 0, j = 0;
			string[] splitStr;
			string o = "";
			string literalStr;
			string postLiteralStr;
			string tmpStr;
			int ubnd = 0, ubnd2 = 0, ubnd3 = 0;
			string tmpName = "";
			int ubnd4 = 0, ubnd5 = 0;

			// Temp queries rename every table to stem + "_" + name; the other branch only
			// separates the UPDATE join part from the target table.
			if (mvarIsTemp) {
				//Tabellen
				mvarOutJoins = "";
				// For an UPDATE with a JOIN, the comma-separated pieces split into the table list,
				// made of the first two pieces, and mvarOutJoins, which is the last later piece
				// containing " JOIN " and is emitted as UPDATE ... FROM joins.
				if (mvarTyp == 3 & mvarOutTabellen.IndexOf(" JOIN ") >= 0) {
					//Falls Komma vorhanden ist select aufteilen ( Special join )
					if (mvarOutTabellen.IndexOf(",") >= 0) {
						splitStr = mvarOutTabellen.ToUpper().Split(',');
						mvarOutTabellen = splitStr[0] + "," + splitStr[1];
						for (i = 1, ubnd = splitStr.GetUpperBound(0); i <= ubnd; i++) {
							if (splitStr[i].IndexOf(" JOIN ") >= 0) {
								mvarOutJoins = splitStr[i];
								// The stem is everything from the second character of OhnePfad's
								// result.
								o = Strings.Mid(FunktionenNET.OhnePfad(mvarName, true), 2);
							}
						}

						//Bearbeite die einzelnen Joins
						for (j = 1, ubnd2 = splitStr.GetUpperBound(0); j <= ubnd2; j++) {
							mvarOutJoins = Strings.Replace(SmartUcase(mvarOutJoins), splitStr[j].Trim(), o + "_" + splitStr[j].Trim());
						}
					} else {
						mvarOutJoins = mvarOutTabellen;
						// Without commas the whole text becomes the join and the target table is
						// the text before the first space, e.g. "A INNER JOIN B ON ..." gives
						// table "A".
						mvarOutTabellen = ModBpIniNET.Left(mvarOutTabellen, mvarOutTabellen.IndexOf(" "));
					}
				}
				if (mvarOutTabellen.IndexOf(" JOIN ") >= 0) {
					// seziere_join reduces a join expression to the table names it uses, so the
					// rename loop sees plain names.
					o = seziere_join(mvarOutTabellen, 0, 6);
				} else {
					o = mvarOutTabellen;
				}
				splitStr = o.ToUpper().Split(',');
				o = Strings.Mid(FunktionenNET.OhnePfad(mvarName, true), 2);
				//Tabellen umbenennen
				for (i = 0, ubnd3 = splitStr.GetUpperBound(0); i <= ubnd3; i++) {
					if (Strings.Trim(splitStr[i]) != "") {
						//Ersetze Tabelle
						tmpName = splitStr[i].Trim();
						if (tmpName.StartsWith("[")) {
							// Brackets are stripped only for the new name, e.g. stem "TMP" and
							// "[KUNDE]" give "TMP_KUNDE".
							tmpName = tmpName.Substring(1);
						}
						if (tmpName.EndsWith("]")) {
							tmpName = tmpName.Substring(0, tmpName.Length - 1);
						}
						mvarOutTabellen = SmartUcase(mvarOutTabellen).Replace(splitStr[i].Trim(), o.ToUpper() + "_" + tmpName);
						mvarOutTabellen = mvarOutTabellen.Replace(o.ToUpper() + "_" + o.ToUpper() + "_", o.ToUpper() + "_");
						mvarOutTabellen = mvarOutTabellen.Replace("." + o.ToUpper() + "_", ".");
						//Ersetze OutJoin
						mvarOutJoins = SmartUcase(mvarOutJoins).Replace(splitStr[i].Trim(), o.ToUpper() + "_" + tmpName);
						mvarOutJoins = mvarOutJoins.Replace(o.ToUpper() + "_" + o.ToUpper() + "_", o.ToUpper() + "_");
						mvarOutJoins = mvarOutJoins.Replace("." + o.ToUpper() + "_", ".");
						//Ersetze OutField
						mvarOutFelder = mvarOutFelder.ToUpper().Replace(splitStr[i].Trim() + ".", o.ToUpper() + "_" + tmpName + ".");
						mvarOutFelder = mvarOutFelder.ToUpper().Replace(o.ToUpper() + "_" + o.ToUpper() + "_", o.ToUpper() + "_");
						//Ersetze OutBedingungen
						mvarOutBedingungen = mvarOutBedingungen.ToUpper().Replace(splitStr[i].Trim() + ".", o.ToUpper() + "_" + tmpName + ".");
						mvarOutBedingungen = mvarOutBedingungen.ToUpper().Replace(o.ToUpper() + "_" + o.ToUpper() + "_", o.ToUpper() + "_");
						//Ersetze OutSortierung
						mvarOutSortierung = mvarOutSortierung.ToUpper().Replace(splitStr[i].Trim() + ".", o.ToUpper() + "_" + tmpName + ".");
						mvarOutSortierung = mvarOutSortierung.ToUpper().Replace(o.ToUpper() + "_" + o.ToUpper() + "_", o.ToUpper() + "_");
						//Ersetze OutGruppierung
						mvarOutGruppierung = mvarOutGruppierung.ToUpper().Replace(splitStr[i].Trim() + ".", o.ToUpper() + "_" + tmpName + ".");
						mvarOutGruppierung = mvarOutGruppierung.ToUpper().Replace(o.ToUpper() + "_" + o.ToUpper() + "_", o.ToUpper() + "_");
					}
				}
				//Falls komma am ende ist ist der join am ende falsch geworden ( join ganz aussen ) und muss entfernt werden
				if (mvarTyp == 3 && mvarOutTabellen.IndexOf(",") >= 0 & mvarOutJoins != "") {
					splitStr = mvarOutTabellen.ToUpper().Split(',');
					mvarOutTabellen = splitStr[0];
				}
				//Falls mehr als eine Ziel-Tabelle
				splitStr = mvarOutIntoTabellen.Split(',');
				mvarOutIntoTabellen = "";
				for (i = 0, ubnd4 = splitStr.GetUpperBound(0); i <= ubnd4; i++) {
					mvarOutIntoTabellen = mvarOutIntoTabellen + splitStr[i].Trim() + ",";
				}
				if (mvarOutIntoTabellen != "") {
					mvarOutIntoTabellen = ModBpIniNET.Left(mvarOutIntoTabellen, mvarOutIntoTabellen.Length - 1);
				}
				//bereits übergebene aktionsquerrys
			} else {
				mvarOutJoins = "";
				if (mvarTyp == 3 & mvarOutTabellen.IndexOf(" JOIN ") >= 0) {
					//Falls Komma vorhanden ist select aufteilen ( Special join )
					if (mvarOutTabellen.IndexOf(",") >= 0) {
						splitStr = mvarOutTabellen.ToUpper().Split(',');
						mvarOutTabellen = splitStr[0] + "," + splitStr[1];
						for (i = 1, ubnd5 = splitStr.GetUpperBound(0); i <= ubnd5; i++) {
							if (splitStr[i].IndexOf(" JOIN ") >= 0) {
								mvarOutJoins = splitStr[i];
							}
						}
					} else {
						mvarOutJoins = mvarOutTabellen;
						mvarOutTabellen = ModBpIniNET.Left(mvarOutTabellen, mvarOutTabellen.IndexOf(" "));
					}
				}
			}

			//Bereinigungen
			if (mvarTyp == 1 & mvarOutTabellen.IndexOf(" JOIN ") >= 0) {
				splitStr = mvarOutTabellen.ToUpper().Split(',');
				if (splitStr.GetUpperBound(0) == 2) {
					if (splitStr[0] + " " == ModBpIniNET.Left(splitStr[2].Trim(), splitStr[0].Length + 1) | splitStr[1] + " " == ModBpIniNET.Left(splitStr[2].Trim(), splitStr[1].Length + 1)) {
						mvarOutTabellen = splitStr[2];
					}
				}
			}
			mvarOutBedingungen = mvarOutBedingungen.Replace("<> NULL", "is not NULL");
			mvarOutBedingungen = mvarOutBedingungen.Replace("<>NULL", "is not NULL");

			//Statementaufbau
			switch (mvarTyp) {
				// mvarTyp selects the statement: 1 SELECT (optionally INTO), 2 INSERT, 3 UPDATE
				// with optional FROM joins, 4 DELETE; any other value returns an empty statement
				// before cleanup.
				case 1:
					createSQLRet = "SELECT " + mvarOutFelder;
					if (mvarOutIntoTabellen != "") {
						createSQLRet = createSQLRet + " Into " + mvarOutIntoTabellen;
					}
					createSQLRet = createSQLRet + " FROM " + mvarOutTabellen;
					if (mvarOutBedingungen != "") {
						createSQLRet = createSQLRet + " WHERE " + mvarOutBedingungen;
					}
					if (mvarGruppierung != "") {
						createSQLRet = createSQLRet + " GROUP BY " + mvarOutGruppierung;
					}
					if (mvarSortierung != "") {
						createSQLRet = createSQLRet + " ORDER BY " + mvarOutSortierung;
					}
					break;
				case 2:
					createSQLRet = "INSERT INTO " + mvarOutTabellen;
					createSQLRet = createSQLRet + " (" + mvarOutFelder + ") ";
					createSQLRet = createSQLRet + " VALUES (" + mvarOutWerte + ") ";
					break;
				case 3:
					createSQLRet = "UPDATE " + mvarOutTabellen;
					createSQLRet = createSQLRet + " SET " + mvarOutFelder;
					if (mvarOutJoins != "") {
						createSQLRet = createSQLRet + " FROM " + mvarOutJoins;
					}
					if (mvarOutBedingungen != "") {
						createSQLRet = createSQLRet + " WHERE " + mvarOutBedingungen;
					}
					break;
				case 4:
					createSQLRet = "DELETE FROM " + mvarOutTabellen;
					if (mvarOutBedingungen != "") {
						createSQLRet = createSQLRet + " WHERE " + mvarOutBedingungen;
					}
					break;
			}


			//Statementbereinigung
			createSQLRet = SmartUcase(createSQLRet);

			// A temporary ")" at the end lets the patterns ending in ")" also match a word at the
			// very end. It is removed again after the replacements, and together with ",)" below
			// it drops a trailing comma.
			createSQLRet = createSQLRet + ")";
			createSQLRet = createSQLRet.Replace(" DISTINCTROW ", " DISTINCT ");
			// Boolean words become numbers, YES/TRUE to -1 and NO/FALSE to 0. The patterns are
			// uppercase, so they match only text that SmartUcase left in uppercase.
			createSQLRet = createSQLRet.Replace("=YES ", "=-1 ");
			createSQLRet = createSQLRet.Replace("=YES)", "=-1)");
			createSQLRet = createSQLRet.Replace(" YES ", " -1 ");
			createSQLRet = createSQLRet.Replace(" YES)", " -1)");
			createSQLRet = createSQLRet.Replace("=NO ", "=0 ");
			createSQLRet = createSQLRet.Replace("=NO)", "=0)");
			createSQLRet = createSQLRet.Replace(" NO ", " 0 ");
			createSQLRet = createSQLRet.Replace(" NO)", " 0)");
			createSQLRet = createSQLRet.Replace("=TRUE ", "=-1 ");
			createSQLRet = createSQLRet.Replace("=TRUE)", "=-1)");
			createSQLRet = createSQLRet.Replace(" TRUE", " -1");
			createSQLRet = createSQLRet.Replace("=FALSE ", "=0 ");
			createSQLRet = createSQLRet.Replace("=FALSE)", "=0)");
			createSQLRet = createSQLRet.Replace(" FALSE", " 0");
			// USER, TOP, LEFT and KEY are bracketed where they appear as a qualifier or column, so
			// the server does not read them as keywords.
			createSQLRet = createSQLRet.Replace(" USER.", " [USER].");
			createSQLRet = createSQLRet.Replace(" TOP.", " [TOP].");
			createSQLRet = createSQLRet.Replace(" LEFT.", " [LEFT].");
			createSQLRet = createSQLRet.Replace(".KEY ", ".[KEY] ");
			createSQLRet = createSQLRet.Replace(" KEY)", " [KEY])");
			createSQLRet = createSQLRet.Replace(".KEY,", ".[KEY],");
			createSQLRet = createSQLRet.Replace(" KEY,", " [KEY],");
			createSQLRet = createSQLRet.Replace(",KEY,", ",[KEY],");
			createSQLRet = createSQLRet.Replace("UCASE(", "Upper(");
			// TRIM becomes LTRIM(RTRIM(...)); LTRIM and RTRIM calls stay as they are.
			createSQLRet = TrimToServer(createSQLRet);
			createSQLRet = createSQLRet.Replace(",)", ")");

			createSQLRet = ModBpIniNET.Left(createSQLRet, createSQLRet.Length - 1);

			//Zwischenschritte
			//Like-Platzhalter umwandeln
			if (createSQLRet.IndexOf("LIKE '") >= 0) {
				// Only the literal after the first "LIKE '" is processed; its "*" wildcards become
				// "%", e.g. LIKE 'AB*' becomes LIKE 'AB%'.
				string tmpStrBefore = createSQLRet.Substring(0, createSQLRet.IndexOf("LIKE '") + 6);
				string tmpStrPointer = createSQLRet.Substring(createSQLRet.IndexOf("LIKE '") + 6);
				string tmpStrRest = tmpStrPointer.Substring(tmpStrPointer.IndexOf("'"));
				tmpStrPointer = tmpStrPointer.Substring(0, tmpStrPointer.IndexOf("'"));
				tmpStrPointer = tmpStrPointer.Replace("*", "%");
				createSQLRet = tmpStrBefore + tmpStrPointer + tmpStrRest;
			}
			//IIF = inline if Behebung
			while (createSQLRet.IndexOf("IIF(") >= 0) {
				literalStr = createSQLRet.Substring(0, createSQLRet.IndexOf("IIF("));
				tmpStr = createSQLRet.Substring(createSQLRet.IndexOf("IIF(") + 4);
				postLiteralStr = tmpStr.Substring(IndexOfClosingParen(tmpStr) + 1);
				tmpStr = tmpStr.Substring(0, IndexOfClosingParen(tmpStr));
				splitStr = SplitTopLevel(tmpStr);
				createSQLRet = literalStr + "(CASE WHEN " + splitStr[0] + " THEN " + splitStr[1] + " ELSE " + splitStr[2] + " END)" + postLiteralStr;
			}
			//STRING durch wiederholten Ausdruck ersetzen
			while (createSQLRet.IndexOf("STRING(") >= 0) {
				literalStr = createSQLRet.Substring(0, createSQLRet.IndexOf("STRING("));
				tmpStr = createSQLRet.Substring(createSQLRet.IndexOf("STRING(") + 7);
				postLiteralStr = tmpStr.Substring(tmpStr.IndexOf(")") + 1);
				tmpStr = tmpStr.Substring(0, tmpStr.IndexOf(")"));
				splitStr = tmpStr.Split(',');
				// The second argument loses its first and last character, its quotes, e.g.
				// STRING(3,'-') becomes '---'.
				createSQLRet = literalStr + "'" + DupString(Conversions.ToInteger(splitStr[0]), splitStr[1].Substring(1, splitStr[1].Length - 2)) + "'" + postLiteralStr;
			}
			// MID wird erst jetzt zu SUBSTRING, damit die STRING(-Suche oben es nicht trifft
			createSQLRet = FixMidForSQLServer(createSQLRet);

			return createSQLRet;
		}

		//Sucht die passende schließende Klammer
		private static int IndexOfClosingParen(string s)
		{
			// s starts just after an opening parenthesis; the depth counter skips nested pairs,
			// e.g. "A(1),B)X" returns 6. Without a matching one the result is -1.
			int depth = 0;
			for (int k = 0; k < s.Length; k++) {
				if (s[k] == '(') {
					depth++;
				} else if (s[k] == ')') {
					if (depth == 0) {
						return k;
					}
					depth--;
				}
			}
			return -1;
		}

		//Teilt an Kommas außerhalb von Klammern
		private static string[] SplitTopLevel(string s)
		{
			// Commas inside parentheses are kept, e.g. "A=1,F(X,Y),0" gives "A=1", "F(X,Y)" and
			// "0"; an empty string gives one empty part.
			System.Collections.Generic.List<string> parts = new System.Collections.Generic.List<string>();
			int depth = 0, start = 0;
			for (int k = 0; k < s.Length; k++) {
				if (s[k] == '(') {
					depth++;
				} else if (s[k] == ')') {
					depth--;
				} else if (s[k] == ',' && depth == 0) {
					parts.Add(s.Substring(start, k - start));
					start = k + 1;
				}
			}
			parts.Add(s.Substring(start));
			return parts.ToArray();
		}

		//Wiederholt einen Ausdruck mehrmals
		private static string DupString(int parHowManyTimes, string parStrToDuplicate)
		{
			string suggestedRet = "";

			// A count of zero or less returns an empty string.
			for (int i = 1, loopTo = parHowManyTimes; i <= loopTo; i++) {
				suggestedRet += parStrToDuplicate;
			}
			return suggestedRet;
		}

		//Ersetzt Literale durch nummerierte Platzhalter
		private static string ExtractLiterals(string s)
		{
			// Each call starts a new collection, so placeholders from an earlier call can no
			// longer be restored.
			Literals = new Collection();
			string suggestedRet;
			int i;
			string tmpStr;
			string[] splitStr;
			int litCount = 0;

			if (Strings.InStr(s, "'") > 0) {
				splitStr = s.Split('\'');
				tmpStr = "";
				for (i = 0; i <= splitStr.GetUpperBound(0); i++) {
					if (i > 0) {
						tmpStr += "'";
					}
					// Splitting on apostrophes puts quoted text at odd indexes. The quotes stay
					// and only their content becomes the numbered marker, so "A='x' AND B='y'"
					// keeps markers 1 and 2 inside the quotes.
					if (i % 2 != 0) {
						Literals.Add(splitStr[i]);
						litCount += 1;
						tmpStr = tmpStr + LiteralEnclosing + litCount + LiteralEnclosing;
					} else {
						tmpStr += splitStr[i];
					}
				}
				suggestedRet = tmpStr;
			} else {
				suggestedRet = s;
			}
			return suggestedRet;
		}


		/// <summary>
		/// Ersetzt mehrfache Leerzeichen innerhalb des übergebenen Strings durch einfache Leerzeichen.
		/// </summary>
		private static string HardTrim(string s)
		{
			// One Replace pass can leave double spaces, e.g. four spaces become two, so it repeats
			// until none remain.
			while (Strings.InStr(s, "  ") > 0) {
				s = s.Replace("  ", " ");
			}
			string suggestedRet = s;
			return suggestedRet;
		}

		//Setzt die Literale wieder ein
		private static string RestoreLiterals(string s)
		{
			string suggestedRet;
			long i;
			string tmpStr = s;

			if (Literals != null) {
				// The Collection is 1-based, matching the numbers ExtractLiterals counted from 1.
				for (i = 1; i <= Literals.Count; i++) {
					tmpStr = Strings.Replace(tmpStr, LiteralEnclosing + i + LiteralEnclosing, Literals[(object)i].ToString());
				}
			}
			suggestedRet = tmpStr;
			return suggestedRet;
		}

		//trägt alle Felder zusammen
		private static string GetAllColumns()
		{
			string suggestedRet = "";
			string[] splitStr;
			int i;

			splitStr = mvarFelder.Split(',');
			for (i = 0; i <= splitStr.GetUpperBound(0); i++) {
				if (suggestedRet != "") {
					suggestedRet += ", ";
				}
				// Each field contributes its alias, the text after " AS ", or else the text after
				// its first space; e.g. "X.NAME AS N, DISTINCT Y" gives "N, Y".
				if (splitStr[i].ToUpper().IndexOf(" AS ") >= 0) {
					suggestedRet += splitStr[i].Substring(splitStr[i].ToUpper().IndexOf(" AS ") + 4);
				} else {
					if (splitStr[i].Trim().IndexOf(" ") >= 0) {
						splitStr[i] = splitStr[i].Trim().Substring(splitStr[i].Trim().IndexOf(" ") + 1);
					}
					suggestedRet += splitStr[i];
				}
			}

			return suggestedRet;
		}

		//stellt alle Konstanten zusammen
		private static string GetConstantColumns()
		{
			string suggestedRet;
			string[] splitStr;
			int i;
			string tmpStr = "";
			string tmpStr2;

			if (mvarFelder.ToUpper().IndexOf(" AS ") >= 0) {
				splitStr = mvarFelder.Split(',');
				for (i = 0; i <= splitStr.GetUpperBound(0); i++) {
					if (splitStr[i].ToUpper().IndexOf(" AS ") >= 0) {
						// The expression before " AS " counts as a constant when it is numeric,
						// contains a quote or contains "+".
						tmpStr2 = (splitStr[i].Substring(0, splitStr[i].ToUpper().IndexOf(" AS ") + 1)).TrimEnd().Trim();
						if (Information.IsNumeric(tmpStr2) | tmpStr2.IndexOf("'") >= 0 | tmpStr2.IndexOf("+") >= 0) {
							if (tmpStr != "") {
								tmpStr += ",";
							}
							tmpStr += splitStr[i].Substring(splitStr[i].ToUpper().IndexOf(" AS ") + 4);
							// Each alias gets a type letter: V when the expression contains a
							// quote, otherwise N, e.g. "'abc' AS CODE, 5 AS NR" gives "CODEV,NRN".
							if (tmpStr2.IndexOf("'") >= 0) {
								tmpStr += "V";
							} else {
								tmpStr += "N";
							}
						}
					}
				}
			}
			suggestedRet = tmpStr;
			return suggestedRet;
		}
		#endregion
	}
}
