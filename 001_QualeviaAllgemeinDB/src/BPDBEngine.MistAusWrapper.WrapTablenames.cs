/*
 * Rewrites the SQL pieces held in shared BPDBEngine fields (tables, fields, conditions, grouping,
 * values) into their mvarOut counterparts, which WrapTablenames fills in a fixed order. It
 * prefixes structure tables with a TMP__ name, adds per-table VID columns and conditions through
 * extract_tablenames_and_append_vid, shortens qualified "x.*" items to their alias, and adds the
 * used VIDs to GROUP BY. Finally it turns #date# literals into quoted yyyyMMdd HH:mm:ss text. The
 * mvarIn fields must be set before the call.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Qualevia.Allgemein.DB
{
	public partial class BPDBEngine
	{
		private partial class clsMistAusWrapper
		{
			/// <summary>
			/// Reports whether the field list uses MIN, MAX, SUM or COUNT, with or without a space
			/// before the parenthesis; the match ignores case because the text is upper-cased
			/// first.
			/// </summary>
			private bool isAggregate(string sqlFelder)
			{
				bool h = false;
				// The leading "(" test rules out lists without any call; all terms are evaluated
				// because | does not short-circuit.
				if (Strings.InStr(sqlFelder, "(", CompareMethod.Binary) > 0 && (Strings.InStr(Strings.UCase(sqlFelder), "MIN(", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(sqlFelder), "MAX(", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(sqlFelder), "SUM(", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(sqlFelder), "COUNT(", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(sqlFelder), "MIN (", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(sqlFelder), "MAX (", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(sqlFelder), "SUM (", CompareMethod.Binary) > 0 | Strings.InStr(Strings.UCase(sqlFelder), "COUNT (", CompareMethod.Binary) > 0))
				{
					h = true;
				}
				return h;
			}

			/// <summary>
			/// Runs seziere_join on each comma-separated table piece and concatenates the results;
			/// modus selects the flavour (0 and 1 for field lists, 2 for conditions, as
			/// WrapTablenames uses them).
			/// </summary>
			private string extract_tablenames_and_append_vid(string sql_teil, long vid, int modus)
			{
				string h;
				string akt_sql_teil_only_table = "";
				string[] aktFelder;
				string locFeldercollected = "";
				int j;
				int offset = 0;
				if (Strings.InStr(sql_teil, ",", CompareMethod.Binary) > 0)
				{
					aktFelder = Strings.Split(sql_teil, ",", -1, CompareMethod.Binary);
				}
				else
				{
					// Without a comma, the single piece goes into slot 1 and offset skips the
					// empty slot 0, so the loop still runs exactly once.
					aktFelder = new string[2]
					{
								"",
								sql_teil
					};
					offset = 1;
				}
				checked
				{
					int forEndVar = Information.UBound(aktFelder, 1);
					for (j = offset; j <= forEndVar; j++)
					{
						string old_sql_teil = aktFelder[j];
						// The result is built only from seziere_join output, so an empty return
						// for every piece leaves an empty string.
						akt_sql_teil_only_table = akt_sql_teil_only_table + seziere_join(aktFelder[j], vid, modus);
						if (modus == 1)
						{
							locFeldercollected = locFeldercollected + aktFelder[j];
							if (j != Information.UBound(aktFelder, 1))
							{
								locFeldercollected += ",";
							}
						}
						aktFelder[j] = old_sql_teil;
					}
					// A non-empty result loses its last two characters for modus below 2 and its
					// last four for modus 2 or higher; an empty result is left as it is.
					if (modus < 2)
					{
						if (Operators.CompareString(akt_sql_teil_only_table, "", TextCompare: false) != 0)
						{
							akt_sql_teil_only_table = ModBpIniNET.Left(akt_sql_teil_only_table, Strings.Len(akt_sql_teil_only_table) - 2);
						}
					}
					else if (Operators.CompareString(akt_sql_teil_only_table, "", TextCompare: false) != 0)
					{
						akt_sql_teil_only_table = ModBpIniNET.Left(akt_sql_teil_only_table, Strings.Len(akt_sql_teil_only_table) - 4);
					}
					if (modus == 1)
					{
						sql_teil = locFeldercollected;
					}
					h = akt_sql_teil_only_table;
					return h;
				}
			}

			/// <summary>
			/// Picks the first table token. "Kunden K, Auftraege A" gives "Kunden K" (text before
			/// the first comma), and "((Kunden K INNER JOIN X" gives "Kunden".
			/// </summary>
			private string sGetFirstTableName(string sTabellenStr)
			{
				string h;
				checked
				{
					string sInnerTabellenStr;
					string locField;
					if (Strings.InStr(sTabellenStr, ",", CompareMethod.Binary) > 0)
					{
						locField = Strings.Trim(ModBpIniNET.Left(sTabellenStr, Strings.InStr(sTabellenStr, ",", CompareMethod.Binary) - 1));
					}
					else if (Strings.InStr(sTabellenStr, " ", CompareMethod.Binary) > 0)
					{
						sInnerTabellenStr = sTabellenStr;
						// Leading "(" and spaces are stripped so that nested join parentheses do
						// not end up in the name.
						while (Operators.CompareString(ModBpIniNET.Left(sInnerTabellenStr, 1), "(", TextCompare: false) == 0 | Operators.CompareString(ModBpIniNET.Left(sInnerTabellenStr, 1), " ", TextCompare: false) == 0)
						{
							sInnerTabellenStr = Strings.Mid(sInnerTabellenStr, 2);
						}
						locField = Strings.Trim(ModBpIniNET.Left(sInnerTabellenStr, Strings.InStr(sInnerTabellenStr, " ", CompareMethod.Binary) - 1));
					}
					else
					{
						locField = Strings.Trim(sTabellenStr);
					}
					h = locField;
					return h;
				}
			}

			/// <summary>
			/// Reads the mvar input fields and writes every mvarOut field; later steps depend on
			/// earlier ones, for example the GROUP BY step uses mvarUsedVIDs set in the field step.
			/// </summary>
			private void WrapTablenames()
			{
				BPDBEngine.mvarOutTabellen = Strings.Trim(BPDBEngine.mvarTabellen);
				BPDBEngine.mvarOutFelder = BPDBEngine.mvarFelder;
				string sAlias;
				string sMIst;
				string sMistID;
				int i;
				checked
				{
					// Structure tables get "TMP__<database>__" in front; otherwise the same prefix
					// is used only when the folder part of mvarName equals the "Strukturen" path.
					if (BPDBEngine.mvarIsStruktur)
					{
						BPDBEngine.mvarOutTabellen = "TMP__" + FunktionenNET.OhnePfad(BPDBEngine.mvarInDatenbank, true) + "__" + BPDBEngine.mvarOutTabellen;
					}
					else
					{
						// locString is the leading part of mvarName that OhnePfad(…, false) does
						// not return.
						string locString = ModBpIniNET.Left(BPDBEngine.mvarName, Strings.Len(BPDBEngine.mvarName) - Strings.Len(FunktionenNET.OhnePfad(BPDBEngine.mvarName, false)));
						string pfadName = "Strukturen";
						bool locbool = false;
						if (Operators.CompareString(locString, ModBpIniNET.WinPfad(ref pfadName, ref locbool), TextCompare: false) == 0)
						{
							// The match is binary, so only an upper-case "TABLE.*" in the field
							// list is renamed along with the table.
							BPDBEngine.mvarOutFelder = Strings.Replace(BPDBEngine.mvarOutFelder, Strings.UCase(BPDBEngine.mvarOutTabellen) + ".*", "TMP__" + FunktionenNET.OhnePfad(BPDBEngine.mvarName, true) + "__" + Strings.UCase(BPDBEngine.mvarOutTabellen) + ".*", 1, -1, CompareMethod.Binary);
							BPDBEngine.mvarOutTabellen = "TMP__" + FunktionenNET.OhnePfad(BPDBEngine.mvarName, true) + "__" + BPDBEngine.mvarOutTabellen;
						}
					}
					if (BPDBEngine.mvarTyp == 1L)
					{
						// The value -66666 disables all VID handling in this method.
						if (locVID_IN != -66666)
						{
							// VID columns are appended only to explicit, non-aggregate lists; for
							// "*" mvarUsedVIDs becomes "VID", for aggregates it becomes empty, and
							// when nowrap is set nothing is changed here.
							if (Operators.CompareString(BPDBEngine.mvarOutFelder, "*", TextCompare: false) != 0 && !isAggregate(BPDBEngine.mvarOutFelder))
							{
								if (!BPDBEngine.nowrap)
								{
									BPDBEngine.mvarOutFelder = BPDBEngine.mvarOutFelder + ", " + extract_tablenames_and_append_vid(BPDBEngine.mvarOutTabellen, locVID_IN, 1);
									// When the extraction returns nothing, the ", " added before
									// it is removed again.
									if (Operators.CompareString(ModBpIniNET.Right(BPDBEngine.mvarOutFelder, 2), ", ", TextCompare: false) == 0)
									{
										BPDBEngine.mvarOutFelder = ModBpIniNET.Left(BPDBEngine.mvarOutFelder, Strings.Len(BPDBEngine.mvarOutFelder) - 2);
									}
									// Modus 0 with VID 0 yields the list of VID columns, which is
									// later reused for GROUP BY.
									BPDBEngine.mvarUsedVIDs = extract_tablenames_and_append_vid(BPDBEngine.mvarOutTabellen, 0L, 0);
									BPDBEngine.mvarOutFelder = resolve_doppelte_namen(BPDBEngine.mvarOutFelder);
								}
							}
							else if (isAggregate(BPDBEngine.mvarOutFelder))
							{
								BPDBEngine.mvarUsedVIDs = "";
							}
							else
							{
								BPDBEngine.mvarUsedVIDs = "VID";
							}
						}
						string sMistRest = BPDBEngine.mvarOutFelder;
						// Each loop pass takes comma items until one holds ".*". For "Kunden K.*,
						// Name" the alias text "Kunden K" has a space, so "K.*" replaces the item
						// and gives "K.*, Name". The loop ends because sMistRest only shrinks.
						while (Strings.InStr(sMistRest, ".*", CompareMethod.Binary) > 0)
						{
							do
							{
								if (Strings.InStr(sMistRest, ",", CompareMethod.Binary) > 0)
								{
									sMIst = Strings.Trim(ModBpIniNET.Left(sMistRest, Strings.InStr(sMistRest, ",", CompareMethod.Binary) - 1));
									sMistRest = Strings.Trim(Strings.Mid(sMistRest, Strings.InStr(sMistRest, ",", CompareMethod.Binary) + 1));
								}
								else
								{
									sMIst = Strings.Trim(sMistRest);
									sMistRest = "";
								}
							}
							while (Strings.InStr(sMIst, ".*", CompareMethod.Binary) <= 0);
							sAlias = ModBpIniNET.Left(sMIst, Strings.InStr(sMIst, ".*", CompareMethod.Binary) - 1);
							string txSELECT = "";
							sMistID = "";
							if (Strings.InStr(Strings.Trim(sAlias), " ", CompareMethod.Binary) > 0)
							{
								sMistID = ModBpIniNET.Left(Strings.Trim(sAlias), Strings.InStr(Strings.Trim(sAlias), " ", CompareMethod.Binary));
								sAlias = Strings.Mid(Strings.Trim(sAlias), Strings.InStr(Strings.Trim(sAlias), " ", CompareMethod.Binary) + 1);
							}
							// Appending ", " and then cutting two characters leaves exactly alias
							// + ".*".
							txSELECT = txSELECT + sAlias + ".*, ";
							txSELECT = ModBpIniNET.Left(txSELECT, Strings.Len(txSELECT) - 2);
							// Replace changes every occurrence of the item, not just the first.
							BPDBEngine.mvarOutFelder = Strings.Replace(BPDBEngine.mvarOutFelder, sMIst, txSELECT, 1, -1, CompareMethod.Binary);
						}
						// resolve_doppelte_namen is applied again because the shortened ".*" items
						// can produce new overlaps.
						BPDBEngine.mvarOutFelder = resolve_doppelte_namen(BPDBEngine.mvarOutFelder);
					}
					BPDBEngine.mvarOutBedingungen = BPDBEngine.mvarBedingungen;
					BPDBEngine.mvarOutSortierung = BPDBEngine.mvarSortierung;
					BPDBEngine.mvarOutWerte = BPDBEngine.mvarWerte;
					// Type 2 gets the VID as an extra column/value pair; all other types get VID
					// conditions ANDed onto the existing WHERE text, which is parenthesised to
					// keep its own OR precedence.
					if (BPDBEngine.mvarTyp != 2L)
					{
						if (locVID_IN != -66666)
						{
							string locLocAlias = sGetFirstTableName(Strings.Trim(BPDBEngine.mvarOutTabellen));
							if (Operators.CompareString(BPDBEngine.mvarOutBedingungen, "", TextCompare: false) != 0)
							{
								BPDBEngine.mvarOutBedingungen = "(" + BPDBEngine.mvarOutBedingungen + ") AND " + extract_tablenames_and_append_vid(BPDBEngine.mvarOutTabellen, locVID_IN, 2);
								// An empty extraction would leave a dangling " AND ", so it is cut
								// off.
								if (Operators.CompareString(ModBpIniNET.Right(BPDBEngine.mvarOutBedingungen, 5), " AND ", TextCompare: false) == 0)
								{
									BPDBEngine.mvarOutBedingungen = ModBpIniNET.Left(BPDBEngine.mvarOutBedingungen, Strings.Len(BPDBEngine.mvarOutBedingungen) - 5);
								}
							}
							else
							{
								BPDBEngine.mvarOutBedingungen = extract_tablenames_and_append_vid(BPDBEngine.mvarOutTabellen, locVID_IN, 2);
							}
						}
					}
					else if (Operators.CompareString(BPDBEngine.mvarOutFelder, "", TextCompare: false) != 0 && locVID_IN != -66666)
					{
						BPDBEngine.mvarOutFelder += ",VID";
						BPDBEngine.mvarOutWerte = BPDBEngine.mvarOutWerte + "," + Conversions.ToString(locVID_IN);
					}
					BPDBEngine.mvarOutIntoTabellen = BPDBEngine.mvarIntoTabellen;
					BPDBEngine.mvarOutGruppierung = BPDBEngine.mvarGruppierung;
					// Grouping needs the VID columns as well, with "_VID" written as ".VID". For
					// example, "K.Nr HAVING COUNT(*)>1" with "K_VID" becomes "K.Nr ,K.VID HAVING
					// COUNT(*)>1".
					if (Operators.CompareString(BPDBEngine.mvarOutGruppierung, "", TextCompare: false) != 0 && locVID_IN != -66666 && Operators.CompareString(BPDBEngine.mvarUsedVIDs, "", TextCompare: false) != 0)
					{
						if (Strings.InStr(Strings.UCase(BPDBEngine.mvarOutGruppierung), "HAVING", CompareMethod.Binary) > 0)
						{
							BPDBEngine.mvarOutGruppierung = ModBpIniNET.Left(BPDBEngine.mvarOutGruppierung, Strings.InStr(Strings.UCase(BPDBEngine.mvarOutGruppierung), "HAVING", CompareMethod.Binary) - 1) + "," + Strings.Replace(BPDBEngine.mvarUsedVIDs, "_VID", ".VID", 1, -1, CompareMethod.Binary) + " " + Strings.Mid(BPDBEngine.mvarOutGruppierung, Strings.InStr(Strings.UCase(BPDBEngine.mvarOutGruppierung), "HAVING", CompareMethod.Binary));
						}
						else
						{
							BPDBEngine.mvarOutGruppierung = BPDBEngine.mvarOutGruppierung + "," + Strings.Replace(BPDBEngine.mvarUsedVIDs, "_VID", ".VID", 1, -1, CompareMethod.Binary);
						}
					}
					// Values take priority: if both values and fields contain "#", only the values
					// are rewritten.
					if (Strings.InStr(BPDBEngine.mvarOutWerte, "#", CompareMethod.Binary) > 0 | Strings.InStr(BPDBEngine.mvarOutFelder, "#", CompareMethod.Binary) > 0)
					{
						string[] aMists;
						if (Strings.InStr(BPDBEngine.mvarOutWerte, "#", CompareMethod.Binary) > 0)
						{
							aMists = Strings.Split(BPDBEngine.mvarOutWerte, ",", -1, CompareMethod.Binary);
						}
						else
						{
							aMists = Strings.Split(BPDBEngine.mvarOutFelder, ",", -1, CompareMethod.Binary);
						}
						string txAusgabe = "";
						int forEndVar = Information.UBound(aMists, 1);
						for (i = 0; i <= forEndVar; i++)
						{
							// Only parts with two "#" are converted; the text before the first "#"
							// and after the second is kept.
							if (Strings.InStr(aMists[i], "#", CompareMethod.Binary) > 0 && Strings.InStr(Strings.InStr(aMists[i], "#", CompareMethod.Binary) + 1, aMists[i], "#", CompareMethod.Binary) > 0)
							{
								sMIst = Strings.Mid(aMists[i], Strings.InStr(aMists[i], "#", CompareMethod.Binary) + 1);
								string sAnfang = Strings.Mid(sMIst, Strings.InStr(sMIst, "#", CompareMethod.Binary) + 1);
								sMIst = ModBpIniNET.Left(sMIst, Strings.InStr(sMIst, "#", CompareMethod.Binary) - 1);
								// A slash date is reordered as characters 4-5, then 1-2, then 7-8,
								// and any text from the first space on is kept. "12/31/24 10:00"
								// becomes "31.12.24 10:00", which a day-first culture reads as
								// 2024-12-31.
								if (Strings.InStr(sMIst, "/", CompareMethod.Binary) > 0)
								{
									sMistID = "";
									sAlias = sMIst;
									if (Strings.InStr(sAlias, " ", CompareMethod.Binary) > 0)
									{
										sMistID = Strings.Mid(sAlias, Strings.InStr(sAlias, " ", CompareMethod.Binary));
										sAlias = ModBpIniNET.Left(sAlias, Strings.InStr(sAlias, " ", CompareMethod.Binary) - 1);
									}
									sAlias = Strings.Mid(sAlias, 4, 2) + "." + ModBpIniNET.Left(sAlias, 2) + "." + Strings.Mid(sAlias, 7, 2);
									sMIst = sAlias + sMistID;
								}
								// Conversions.ToDate parses with the current culture and throws on
								// text it cannot read, so one malformed literal aborts the whole
								// method.
								sMIst = Strings.Format(Conversions.ToDate(sMIst), "yyyyMMdd HH:mm:ss");
								aMists[i] = ModBpIniNET.Left(aMists[i], Strings.InStr(aMists[i], "#", CompareMethod.Binary) - 1) + "'" + sMIst + "'" + sAnfang;
							}
							// The parts are joined again with commas so that the list keeps its
							// original shape.
							if (i > 0)
							{
								txAusgabe = txAusgabe + "," + aMists[i];
							}
							else
							{
								txAusgabe = aMists[i];
							}
						}
						if (Strings.InStr(BPDBEngine.mvarOutWerte, "#", CompareMethod.Binary) > 0)
						{
							BPDBEngine.mvarOutWerte = txAusgabe;
						}
						else
						{
							BPDBEngine.mvarOutFelder = txAusgabe;
						}
					}
				}
			}
		}
	}
}
