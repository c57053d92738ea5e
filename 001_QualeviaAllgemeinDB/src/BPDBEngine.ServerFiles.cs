/*
 * Rewrites Access-style SQL into SQL Server syntax. When the mode is not DBACCESS, it also moves
 * whole disk files in and out of the BPFiles table as DateiBLOB rows, keyed by the file name
 * without its path plus a Dateityp value. Storing reads the file into memory, fetches the matching
 * row through a data adapter, and lets a command builder issue the UPDATE or INSERT; extracting
 * selects the row and writes its bytes back to disk. Other methods check for rows in BPFiles or
 * Vorlagen, match a file name against ProNr in PROJEKT.BP3DB, and copy table contents between
 * databases; the copy falls back to the BPFiles round trip when no table list exists. SQL text is
 * built by concatenation with values passed through EscapeSqlText, and most failures are caught,
 * shown only in development mode, and turned into false or an empty result.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data;
using OleDbStandIn;

namespace Qualevia.Allgemein.DB
{
	public partial class BPDBEngine
	{
		//keywords For SQLserver

		private static string FixKeywordsForSQLServer(string CreateSQL)
		{
			// The replacements run in order, so exact forms such as "=YES " are converted before
			// the looser " YES " forms; for example "WHERE A=YES AND B= NO)" becomes "WHERE A=-1
			// AND B= 0)".
			string FixKeywordsForSQLServer;

			// Each replacement is case-sensitive, so only upper-case
			// keywords with exactly this surrounding punctuation are rewritten; lower-case or
			// differently spaced SQL passes through unchanged.
			CreateSQL = Strings.Replace(CreateSQL, " DISTINCTROW ", " DISTINCT ", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, "=YES ", "=-1 ", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, "=YES)", "=-1)", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, " YES ", " -1 ", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, " YES)", " -1)", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, "=NO ", "=0 ", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, "=NO)", "=0)", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, " NO ", " 0 ", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, " NO)", " 0)", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, "=TRUE ", "=-1 ", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, "=TRUE)", "=-1)", 1, -1, CompareMethod.Binary);
			// " TRUE" and " FALSE" need no trailing character, so they also catch occurrences the
			// spaced and bracketed forms above left over, such as "= TRUE" at the very end of the
			// text.
			CreateSQL = Strings.Replace(CreateSQL, " TRUE", " -1", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, "=FALSE ", "=0 ", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, "=FALSE)", "=0)", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, " FALSE", " 0", 1, -1, CompareMethod.Binary);
			// User, Top, Left, Key
			CreateSQL = Strings.Replace(CreateSQL, " USER.", " [USER].", 1, -1, CompareMethod.Binary);
			// Only forms followed by "." or ",", or preceded by "." or ",", are bracketed, so
			// "SELECT TOP 5" is untouched while " TOP," becomes " [TOP],".
			CreateSQL = Strings.Replace(CreateSQL, " TOP.", " [TOP].", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, " LEFT.", " [LEFT].", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, " TOP,", " [TOP],", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, " LEFT,", " [LEFT],", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, ".KEY ", ".[KEY] ", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, " KEY)", " [KEY])", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, ".KEY,", ".[KEY],", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, " KEY,", " [KEY],", 1, -1, CompareMethod.Binary);
			CreateSQL = Strings.Replace(CreateSQL, ",KEY,", ",[KEY],", 1, -1, CompareMethod.Binary);
			// functions
			CreateSQL = Strings.Replace(CreateSQL, "UCASE(", "Upper(", 1, -1, CompareMethod.Binary);
			// TRIM(x) becomes LTRIM(RTRIM(x)); existing LTRIM( and RTRIM( calls are left as they are.
			CreateSQL = TrimToServer(CreateSQL);
			// MID calls become SUBSTRING; a two-argument call gets the text's DATALENGTH as length.
			CreateSQL = FixMidForSQLServer(CreateSQL);
			FixKeywordsForSQLServer = CreateSQL;

			return FixKeywordsForSQLServer;
		}

		/// <summary>
		/// Scans the text once, copying characters, and replaces each case-sensitive "MID(" with
		/// "SUBSTRING(". It finds the matching closing parenthesis by counting nesting depth, and
		/// counts commas only at depth 1 so that commas inside nested calls don't change the
		/// argument count. The inner text is converted recursively, so nested MID calls are
		/// rewritten too.
		/// </summary>
		private static string FixMidForSQLServer(string sql)
		{
			var sb = new System.Text.StringBuilder();
			int i = 0;
			while (i < sql.Length)
			{
				if (string.CompareOrdinal(sql, i, "MID(", 0, 4) == 0)
				{
					// depth starts at 1 for the opening parenthesis already matched; the loop
					// leaves j just past the parenthesis that brings depth back to 0.
					int depth = 1, j = i + 4, commas = 0, firstComma = -1;
					while (j < sql.Length && depth > 0)
					{
						char c = sql[j];
						if (c == '(') depth++;
						else if (c == ')') depth--;
						else if (c == ',' && depth == 1) { commas++; if (firstComma < 0) firstComma = j; }
						j++;
					}
					if (depth == 0)
					{
						// For "MID(Name, 3)" the arguments "Name, 3" are copied; because commas is
						// 1, the first argument is reused, giving "SUBSTRING(Name, 3,
						// DATALENGTH(Name))". "MID(a,2,5)" becomes "SUBSTRING(a,2,5)". The length
						// j - 1 - (i + 4) leaves out the closing parenthesis.
						sb.Append("SUBSTRING(").Append(FixMidForSQLServer(sql.Substring(i + 4, j - 1 - (i + 4))));
						if (commas == 1)
							sb.Append(", DATALENGTH(").Append(FixMidForSQLServer(sql.Substring(i + 4, firstComma - (i + 4)))).Append(")");
						sb.Append(")");
						i = j;
						continue;
					}
					// With no matching closing parenthesis, only the keyword is replaced and
					// scanning resumes right after "MID(", so the rest of the text is still
					// copied.
					sb.Append("SUBSTRING(");
					i += 4;
					continue;
				}
				sb.Append(sql[i]);
				i++;
			}
			return sb.ToString();
		}

		/// <summary>
		/// Returns true when the value counts as empty: a numeric value that converts to 0 as a
		/// long (including the string "0"), or any other value whose text is "". The conversion
		/// rounds, so 0.4 counts as empty while 0.6 does not.
		/// </summary>
		private static bool hasInitialValue(object parObj)
		{
			bool hasInitialValue = false;

			if (Versioned.IsNumeric(parObj))
			{
				if (Conversions.ToLong(parObj) == 0)
					hasInitialValue = true;
			}
			else if (Operators.CompareString(parObj.ToString(), "", false) == 0)
				hasInitialValue = true;

			return hasInitialValue;
		}

		/// <summary>
		/// Maps a type name, upper-cased on both sides so the match ignores case, to a boxed zero
		/// of exactly that type. Boolean gives false, String and Char give "", and Date and
		/// DateTime give the current date and time. Any other name yields null.
		/// </summary>
		private static object getInitialValue(string parDataTypeName)
		{
			object getInitialValue;

			var switchVar1 = parDataTypeName.ToUpper();

			if (Operators.CompareString(switchVar1, "Byte".ToUpper(), false) == 0)
				getInitialValue = (byte)0;
			else if (Operators.CompareString(switchVar1, "Decimal".ToUpper(), false) == 0)
				getInitialValue = (decimal)0;
			else if (Operators.CompareString(switchVar1, "Double".ToUpper(), false) == 0)
				getInitialValue = (double)0;
			else if (Operators.CompareString(switchVar1, "Int16".ToUpper(), false) == 0)
				getInitialValue = (short)0;
			else if (Operators.CompareString(switchVar1, "Int32".ToUpper(), false) == 0)
				getInitialValue = 0;
			else if (Operators.CompareString(switchVar1, "Int64".ToUpper(), false) == 0)
				getInitialValue = (long)0;
			else if (Operators.CompareString(switchVar1, "SByte".ToUpper(), false) == 0)
				getInitialValue = (sbyte)0;
			else if (Operators.CompareString(switchVar1, "Single".ToUpper(), false) == 0)
				getInitialValue = (float)0;
			else if (Operators.CompareString(switchVar1, "UInt16".ToUpper(), false) == 0)
				getInitialValue = (ushort)0;
			else if (Operators.CompareString(switchVar1, "UInt32".ToUpper(), false) == 0)
				getInitialValue = (uint)0;
			else if (Operators.CompareString(switchVar1, "UInt64".ToUpper(), false) == 0)
				getInitialValue = (ulong)0;
			else if (Operators.CompareString(switchVar1, "Boolean".ToUpper(), false) == 0)
				getInitialValue = false;
			else if (Operators.CompareString(switchVar1, "String".ToUpper(), false) == 0 || Operators.CompareString(switchVar1, "Char".ToUpper(), false) == 0)
				getInitialValue = "";
			else if (Operators.CompareString(switchVar1, "Date".ToUpper(), false) == 0 || Operators.CompareString(switchVar1, "DateTime".ToUpper(), false) == 0)
				getInitialValue = DateAndTime.Now;
			else
			{
				// "Byte[]" gets null silently; any other unknown name is reported in development
				// mode before null is returned.
				if (Operators.CompareString(parDataTypeName.ToUpper(), "Byte[]".ToUpper(), false) != 0)
				{
					if (FunktionenNET.bIstEntwicklungNET())
						Interaction.MsgBox("getInitialValue Error Typename muß in die Routine aufgenommen werden: " + parDataTypeName, MsgBoxStyle.OkOnly);
				}
				getInitialValue = null;
			}

			return getInitialValue;

		}

		/// <summary>
		/// Produces the BinaryFormatter byte image of parObj, which bin_Deserialize turns back into
		/// an object; Serialize throws if the object graph is not serializable.
		/// </summary>
		private static byte[] bin_Serialize(object parObj)
		{
			var bnFmt = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
			var strm = new System.IO.MemoryStream();

			// Serialize the object into the MemoryStream
			bnFmt.Serialize(strm, parObj);

			// Close the MemoryStream and read its contents into a byte array
			strm.Close();
			// MemoryStream.ToArray still returns the written bytes after Close, so closing first
			// loses nothing.
			return strm.ToArray();
		}

		// Deserializing

		private static object bin_Deserialize(byte[] parByteArr)
		{
			var bnFmt = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
			// The stream wraps the given array, and Deserialize reads the object from position 0.
			var strm = new System.IO.MemoryStream(parByteArr);

			// Deserialize the bytes into an object
			object obj = bnFmt.Deserialize(strm);

			strm.Close();
			return obj;
		}




		/// <summary>
		/// Stores a disk file in BPFiles under parNewName, or under the file's own name without its
		/// path when parNewName is empty, with Dateityp parDateiTyp. Returns true only after the
		/// adapter update succeeds. In DBACCESS mode, when the file is missing, or after any
		/// exception, it returns false. With parKillQuellDatei the source file is deleted, but only
		/// after the update.
		/// </summary>
		public static bool Server_FileEinlagern(string parDateiname, string parDateiTyp, string parNewName = "", bool parKillQuellDatei = false)
		{
			bool functionReturnValue;

			bool result1 = false;
			string strSql;
			System.IO.FileStream fsQue;
			byte[] tilBytes;
			int Dummy;
			OleDbConnection dbsDB;
			OleDbCommand objDBCommand;
			DataSet dsNorm;
			OleDbDataAdapter dadNorm;
			OleDbCommandBuilder objCB_Tabredit;

			try
			{
				if (DBMode != DBACCESS)
				{
					if (!System.IO.File.Exists(parDateiname))
					{
						if (FunktionenNET.bIstEntwicklungNET())
							Interaction.MsgBox("BPDBEngine -> Server_FileEinlagern -> File nix da!", MsgBoxStyle.SystemModal, "bIstEntwicklungNET");
						functionReturnValue = result1;
						return functionReturnValue;
					}

					if (FunktionenNET.bIstEntwicklungNET() && Operators.CompareString(parDateiTyp, "", false) == 0)
						Interaction.MsgBox("BPDBEngine -> Server_FileEinlagern - Dateityp ist leer!", MsgBoxStyle.SystemModal, "bIstEntwicklungNET");
					if (FunktionenNET.bIstEntwicklungNET() && Operators.CompareString(Strings.UCase(ModBpIniNET.Left(parNewName, 4)), "~BEC", false) == 0)
						Interaction.MsgBox("Server_FileEinlagern - temporäre Datei???!", MsgBoxStyle.SystemModal, "bIstEntwicklungNET");

					if (Operators.CompareString(parNewName, "", false) == 0)
						parNewName = FunktionenNET.OhnePfad(parDateiname, false);

					fsQue = new System.IO.FileStream(parDateiname, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read);
					// The array size works out to exactly the file length, and the single Read
					// call below fills it.
					tilBytes = new byte[(int)(fsQue.Length - 1) + 1];
					fsQue.Read(tilBytes, 0, (int)fsQue.Length);
					fsQue.Close();

					Dummy = 0;
					dbsDB = getConnection("DUMMY.BP3DB", ref Dummy);
					strSql = "SELECT ID, Dateiname, Dateityp, DateiBLOB FROM BPFiles ";
					// Name and type are escaped, so a quote in a name such as "it's.pdf" stays
					// inside the literal.
					strSql = strSql + "WHERE Dateiname = '" + EscapeSqlText(parNewName) + "' ";
					strSql = strSql + "AND Dateityp = '" + EscapeSqlText(parDateiTyp) + "' ";

					objDBCommand = new OleDbCommand(strSql, dbsDB);
					dsNorm = new DataSet();
					dadNorm = new OleDbDataAdapter(objDBCommand);

					// The SELECT includes ID so the command builder can derive UPDATE and INSERT
					// commands from it; the brackets quote the generated column names.
					objCB_Tabredit = new OleDbCommandBuilder(dadNorm) { QuotePrefix = "[", QuoteSuffix = "]" };
					dadNorm.Fill(dsNorm);

					System.Data.DataTable dtbNorm = dsNorm.Tables[0];
					DataRow drwNormRow;
					// If several rows share name and type, only the first gets the new bytes.
					if (dtbNorm.Rows.Count >= 1)
					{
						drwNormRow = dtbNorm.Rows[0];
						drwNormRow["DateiBLOB"] = tilBytes;
					}
					else
					{
						drwNormRow = dtbNorm.NewRow();
						drwNormRow["Dateiname"] = parNewName;
						drwNormRow["Dateityp"] = parDateiTyp;
						drwNormRow["DateiBLOB"] = tilBytes;
						dtbNorm.Rows.Add(drwNormRow);
					}

					// Sends either the changed BLOB or the new row, depending on which branch ran
					// above.
					dadNorm.Update(dtbNorm);

					dbsDB.Close();

					result1 = true;
					if (parKillQuellDatei)
						System.IO.File.Delete(parDateiname);
				}
			}
			catch (Exception ex)
			{
				if (FunktionenNET.bIstEntwicklungNET())
					Interaction.MsgBox("BPDBEngine -> Server_FileEinlagern -> Exception " + ex.Message, MsgBoxStyle.SystemModal, "bIstEntwicklung");
				result1 = false;
			}

			functionReturnValue = result1;

			return functionReturnValue;
		}


		/// <summary>
		/// Writes the BLOB stored under parDateiname's file name (path removed) and parDateiTyp to
		/// disk, at parNewName if given, otherwise at parDateiname including its path. Returns the
		/// byte count as text, for example "2048". Returns "" in DBACCESS mode, when no row
		/// matches, when the BLOB is empty, or after an exception.
		/// </summary>
		public static string Server_FileAuslagern(string parDateiname, string parDateiTyp, string parNewName = "")
		{
			string functionReturnValue;

			string strFinalSize = "";
			string strSql;

			if (DBMode != DBACCESS)
			{
				try
				{
					if (FunktionenNET.bIstEntwicklungNET() && Operators.CompareString(parDateiTyp, "", false) == 0)
						Interaction.MsgBox("Server_FileAuslagern - Dateityp ist leer!", MsgBoxStyle.SystemModal, "bIstEntwicklung");
					strSql = "@SELECT * FROM BPFiles WHERE Dateiname = '" + EscapeSqlText(FunktionenNET.OhnePfad(parDateiname, false)) + "' AND Dateityp = '" + EscapeSqlText(parDateiTyp) + "'";
					var col = SetUpSELECT("DUMMY.BP3DB", strSql);
					if (col.Count > 0)
					{
						if (Operators.CompareString(parNewName, "", false) != 0)
							parDateiname = parNewName;
						
						byte[] Bytes = null;
						// Rows from SetUpSELECT are indexed here by upper-case column name.
						Bytes = (byte[])col[0]["DateiBLOB".ToUpper()];
						// Any existing file at the target is removed first, then FileMode.Create
						// writes the bytes from the start.
						if (System.IO.File.Exists(parDateiname))
							System.IO.File.Delete(parDateiname);
						System.IO.FileStream sw = new System.IO.FileStream(parDateiname, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.Write);
						sw.Write(Bytes, 0, Bytes.Length);

						// An empty BLOB still creates an empty file but leaves the result "", so
						// callers cannot tell it apart from no match.
						if (Bytes.Length != 0)
							strFinalSize = Bytes.Length.ToString();
						sw.Close();
					}
				}
				catch (Exception ex)
				{
					if (FunktionenNET.bIstEntwicklungNET())
						Interaction.MsgBox("BPDBEngine -> Server_FileAuslagern -> Exception " + ex.Message, MsgBoxStyle.SystemModal, "bIstEntwicklung");
				}
			}
			functionReturnValue = strFinalSize;
			return functionReturnValue;
		}

		/// <summary>
		/// Unlike the methods above, this one tests DBMode &gt; DBACCESS. It returns true when at
		/// least one BPFiles row has the path-free name and the Dateityp. Otherwise it returns
		/// false; in development mode it also shows a message and breaks into the debugger.
		/// </summary>
		public static bool Server_FileExistsInBPFiles(string parDateiname, string parDateiTyp)
		{
			bool functionReturnValue = false;
			string strSql;
			string strDateiname;

			if (DBMode > DBACCESS)
			{
				if (FunktionenNET.bIstEntwicklungNET() && Operators.CompareString(parDateiTyp.Trim(), "", false) == 0)
					Interaction.MsgBox("Server_FileExistsInBPFiles - Dateityp ist leer!", MsgBoxStyle.SystemModal, "bIstEntwicklungNET");

				strDateiname = FunktionenNET.OhnePfad(parDateiname, false);

				strSql = "@SELECT * FROM BPFiles where Dateiname = '" + EscapeSqlText(strDateiname) + "' AND Dateityp = '" + EscapeSqlText(parDateiTyp) + "'";
				if (SetUpSELECT("DUMMY.BP3DB", strSql).Count > 0)
					functionReturnValue = true;
			}
			else
			{
				if (FunktionenNET.bIstEntwicklungNET())
				{
					Interaction.MsgBox("Sollte hier nicht drüberlaufen - Server_FileExistsInBPFiles", MsgBoxStyle.SystemModal, "bIstEntwicklung");
					System.Diagnostics.Debugger.Break();
				}
			}

			return functionReturnValue;
		}

		

		/// <summary>
		/// Decides from path, name and extension whether a file's data lives in the database. Files
		/// directly in the "Strukturen" folder count as present. For the listed extensions, the
		/// file name is taken as ProNr and looked up in PROJEKT.BP3DB, and a few fixed names count
		/// as present. Any other extension is tested by opening a connection for the file.
		/// </summary>
		public static bool Server_File_Exists_in_DB(string sFName)
		{
			bool functionReturnValue;

			bool bReturn = false;
			int lngVerbindung = 0;
			string strPfad;
			string strDatei;
			string strExtNam;
			string strProNr = "";
			bool blnInDBProjs;
			bool blnStruktur = false;
			string strSql;
			string strWinPfadName;
			bool blnWinPfadOption;

			try
			{
				strPfad = System.IO.Path.GetDirectoryName(sFName); // ohne '\' am Ende
				if (strPfad.EndsWith(@"\"))
					strPfad = strPfad.Substring(0, strPfad.Length - 1);

				strDatei = System.IO.Path.GetFileNameWithoutExtension(sFName);
				strExtNam = System.IO.Path.GetExtension(sFName);
				if (strExtNam.StartsWith("."))
					strExtNam = strExtNam.Substring(1);

				// The file name without extension becomes ProNr; for example, "4711.BP3KO" is
				// looked up as ProNr '4711' in BKB joined with Projekt.
				strProNr = EscapeSqlText(strDatei);

				strWinPfadName = "Strukturen";
				blnWinPfadOption = false;
				// GetDirectoryName gives no trailing backslash, so one is added before the
				// case-insensitive comparison with the folder path from WinPfad.
				if (Operators.CompareString(Strings.UCase(strPfad + @"\"), Strings.UCase(ModBpIniNET.WinPfad(ref strWinPfadName, ref blnWinPfadOption)), false) == 0)
				{
					blnStruktur = true;
					functionReturnValue = true;
					return functionReturnValue;
				}

				// The dot removed above is added back and the whole string upper-cased, so
				// extensions "bp3ko" and "BP3KO" both match ".BP3KO".
				switch (Strings.UCase(@"." + strExtNam))
				{
					case ".BP3OB":
						{
							if (Operators.CompareString(Strings.UCase(strDatei), "OBJFIN", false) == 0 | Operators.CompareString(Strings.UCase(strDatei), "OBJKTOINH", false) == 0 | Operators.CompareString(Strings.UCase(strDatei), "OPTIONEN", false) == 0 | Operators.CompareString(Strings.UCase(strDatei), "OBJBEM", false) == 0 | blnStruktur)
							{
								functionReturnValue = true;
								return functionReturnValue;
							}
							blnInDBProjs = false;
							strSql = "SELECT DISTINCT LIDPROJ FROM TBPROJOBJ, Projekt WHERE ProNr='" + strProNr + "' AND LIDPROJ = Projekt.Id";
							strWinPfadName = "PROJEKT";
							blnWinPfadOption = false;
							var cSet = SetUpSELECT(ModBpIniNET.WinPfad(ref strWinPfadName, ref blnWinPfadOption) + "PROJEKT.BP3DB", strSql);
							if (cSet != null && cSet.Count > 0)
								blnInDBProjs = true;

							functionReturnValue = blnInDBProjs;
							return functionReturnValue;
						}
					case ".BP3KO":
					case ".BP3AB":
						{
							blnInDBProjs = false;
							strSql = "SELECT DISTINCT ProjektId FROM BKB, Projekt WHERE ProNr='" + strProNr + "' AND ProjektID = Projekt.Id";
							strWinPfadName = "PROJEKT";
							blnWinPfadOption = false;
							var cSet = SetUpSELECT(ModBpIniNET.WinPfad(ref strWinPfadName, ref blnWinPfadOption) + "PROJEKT.BP3DB", strSql);
							if (cSet != null && cSet.Count > 0)
								blnInDBProjs = true;
							functionReturnValue = blnInDBProjs;
							return functionReturnValue;
						}
					case ".BP3KS":
						{
							blnInDBProjs = false;
							strSql = "SELECT DISTINCT ProjektId FROM BKBNet, Projekt WHERE ProNr='" + strProNr + "' AND ProjektID = Projekt.Id";
							strWinPfadName = "PROJEKT";
							blnWinPfadOption = false;
							var cSet = SetUpSELECT(ModBpIniNET.WinPfad(ref strWinPfadName, ref blnWinPfadOption) + "PROJEKT.BP3DB", strSql);
							if (cSet != null && cSet.Count > 0)
								blnInDBProjs = true;
							functionReturnValue = blnInDBProjs;
							return functionReturnValue;
						}
					case ".BP3RB":
						{
							if (Operators.CompareString(Strings.UCase(strDatei), "RB_ALLG", false) == 0 | Operators.CompareString(Strings.UCase(strDatei), "RB_DBDRU", false) == 0)
							{
								functionReturnValue = true;
								return functionReturnValue;
							}
							blnInDBProjs = false;
							strSql = "SELECT DISTINCT ProjektId FROM TabProRb inner join Projekt on ProjektID = Projekt.ID WHERE ProNr='" + strProNr + "'";
							strWinPfadName = "PROJEKT";
							blnWinPfadOption = false;
							var cSet = SetUpSELECT(ModBpIniNET.WinPfad(ref strWinPfadName, ref blnWinPfadOption) + "PROJEKT.BP3DB", strSql);
							if (cSet != null && cSet.Count > 0)
								blnInDBProjs = true;
							functionReturnValue = blnInDBProjs;
							return functionReturnValue;
						}
					case ".BP3EK":
						{
							blnInDBProjs = false;
							strSql = "SELECT DISTINCT ProjektId FROM Kalkulation, Projekt WHERE ProNr='" + strProNr + "' AND Kalkulation.ProjektID = Projekt.Id";
							strWinPfadName = "PROJEKT";
							blnWinPfadOption = false;
							var cSet = SetUpSELECT(ModBpIniNET.WinPfad(ref strWinPfadName, ref blnWinPfadOption) + "PROJEKT.BP3DB", strSql);
							if (cSet != null && cSet.Count > 0)
								blnInDBProjs = true;
							functionReturnValue = blnInDBProjs;
							return functionReturnValue;
						}
					default:
						{
							// For other extensions, existence means getConnection set
							// lngVerbindung to a non-zero value; the check after the try decides
							// the result.
							getConnection(sFName, ref lngVerbindung);
							break;
						}
				}
			}
			catch (Exception ex)
			{
				if (FunktionenNET.bIstEntwicklungNET())
					Interaction.MsgBox("BPDBEngine -> Server_File_Exists_in_DB fehlgeschlagen beim getConnection", MsgBoxStyle.OkOnly);
				bReturn = false;
			}

			// Reached by the default branch and after any exception; a non-zero lngVerbindung is
			// the only way to get true here.
			if (lngVerbindung != 0)
				bReturn = true;
			else
				bReturn = false;

			functionReturnValue = bReturn;

			return functionReturnValue;

		}

		/// <summary>
		/// Copies the database content belonging to the source file into the target. An empty or
		/// "..." source returns false. When GetTables_4SQL lists no tables but returns a Dateityp,
		/// the file is round-tripped through BPFiles via a temp file. Otherwise, for each listed
		/// table, the target rows are deleted and the source rows copied with SELECT INTO ... IN
		/// target, both limited by AddWhereToMassenSQL.
		/// </summary>
		public static bool Server_UFileCopy_4SQL(string parQuelle, ref string parZiel)
		{
			bool functionReturnValue;


			bool bReturn = false;
			string strTO;
			string[] arrTR;
			string strSql;
			int lngi;
			string strTabAfterWhere;

			try
			{
				if (Operators.CompareString(parQuelle, "", false) == 0 | Operators.CompareString(parQuelle, "...", false) == 0)
				{
					functionReturnValue = bReturn;
					return functionReturnValue;
				}
				strTabAfterWhere = "";
				strTO = GetTables_4SQL(parQuelle, ref strTabAfterWhere);
				if (Operators.CompareString(strTO, "", false) == 0)
				{
					if (Operators.CompareString(strTabAfterWhere, "", false) != 0)
					{
						// The stored file is extracted to the temp folder under its own name. Only
						// if that yields a non-empty size is it stored again under the target's
						// file name with the same type; passing true deletes the temp copy.
						if (Operators.CompareString(Server_FileAuslagern(System.IO.Path.GetFileName(parQuelle), strTabAfterWhere, System.IO.Path.GetTempPath() + System.IO.Path.GetFileName(parQuelle)), "", false) != 0)
						{
							Server_FileEinlagern(System.IO.Path.GetTempPath() + System.IO.Path.GetFileName(parQuelle), strTabAfterWhere, System.IO.Path.GetFileName(parZiel), true);
							bReturn = true;
						}
					}

					functionReturnValue = bReturn;
					return functionReturnValue;
				}

				// A target path containing "\~BE" (compared upper-case) is not copied, and false
				// is returned.
				if (Strings.InStr(Strings.UCase(parZiel), @"\~BE", CompareMethod.Binary) > 0)
				{
					if (Strings.InStr(Strings.UCase(parQuelle), ".BP3", CompareMethod.Binary) > 0 & Strings.InStr(Strings.UCase(parQuelle), @"\~BE", CompareMethod.Binary) == 0)
						parZiel = ""; // geht sonst schief, dann machen wir es im programm nachher auf

					bReturn = false;

					functionReturnValue = bReturn;
					return functionReturnValue;
				}

				bReturn = true;

				if (Operators.CompareString(GetTablesRef_4SQL(parQuelle), "", false) == 0)
				{
					// The loop stops one before UBound, so a list such as "A;B;" splits into "A",
					// "B" and "" and copies only A and B.
					arrTR = Strings.Split(strTO, ";");
					for (lngi = 0; lngi <= Information.UBound(arrTR, 1) - 1; lngi++)
					{
						// Target rows are removed before inserting, so the copy replaces the
						// target's data rather than adding to it.
						strSql = "DELETE * FROM " + arrTR[lngi];
						strSql = AddWhereToMassenSQL(parZiel, strSql);
						SetUpNonSELECT(parZiel, strSql);
						// The statement runs against the source database and pushes rows into the
						// file named by IN; the target path is escaped because it sits in a string
						// literal.
						strSql = "SELECT * INTO " + arrTR[lngi] + " IN '" + EscapeSqlText(parZiel) + "' FROM " + arrTR[lngi];
						strSql = AddWhereToMassenSQL(parQuelle, strSql);
						SetUpNonSELECT(parQuelle, strSql);
					}

				}
				else
				{
					// With a reference key, the table names come from the SavTables rows whose
					// Kennung equals that key, not from the semicolon list.
					strSql = "SELECT * FROM SavTables WHERE Kennung = '" + EscapeSqlText(GetTablesRef_4SQL(parQuelle)) + "'";
					var cSetBlobSub = SetUpSELECT("DUMMY.BP3DB", strSql);
					if (cSetBlobSub.Count > 0)
					{
						foreach (var ROGetData in cSetBlobSub)
						{
							strSql = "DELETE * FROM " + ROGetData["TabName".ToUpper()].ToString();
							strSql = AddWhereToMassenSQL(parZiel, strSql);
							SetUpNonSELECT(parZiel, strSql);
							strSql = "SELECT * INTO " + ROGetData["TabName".ToUpper()].ToString() + " IN '" + EscapeSqlText(parZiel) + "' FROM " + ROGetData["TabName".ToUpper()].ToString();
							strSql = AddWhereToMassenSQL(parQuelle, strSql);
							SetUpNonSELECT(parQuelle, strSql);
						}
					}
				}

			}
			catch (Exception ex)
			{
				if (FunktionenNET.bIstEntwicklungNET())
					Interaction.MsgBox("BPDBEngine -> UFileCopy_4SQL fehlgeschlagen: " + ex.Message, MsgBoxStyle.SystemModal, "UFileCopy_4SQL bIstEntwicklung");
			}
			functionReturnValue = bReturn;

			return functionReturnValue;

		}

		/// <summary>
		/// Returns true when Vorlagen has a row whose Filename equals the name; it returns false in
		/// DBACCESS mode, when nothing matches, or on error. It reads the mode through GETDBMode()
		/// rather than the DBMode field.
		/// </summary>
		public static bool Server_SicherungVorhanden(string parSicherungsName)
		{
			string strSql;

			//Vorlagen
			bool functionReturnValue = false;
			try
			{
				if (GETDBMode() > DBACCESS)
				{
					strSql = "SELECT * FROM Vorlagen WHERE Filename = '" + EscapeSqlText(parSicherungsName) + "'";
					if (SetUpSELECT("DUMMY.BP3DB", strSql).Count > 0)
						functionReturnValue = true;
				}
			}
			catch (Exception ex)
			{
				functionReturnValue = false;
				if (FunktionenNET.bIstEntwicklungNET())
					Interaction.MsgBox("BPDBEngine -> Server_SicherungVorhanden fehlgeschlagen: " + ex.Message, MsgBoxStyle.SystemModal, "Server_SicherungVorhanden bIstEntwicklung");
			}

			return functionReturnValue;
		}

		// doubles single quotes so that a value can be placed inside a SQL string literal
		private static string EscapeSqlText(string parText)
		{
			// A null stays null; concatenated into SQL it becomes empty, so "'" + null + "'"
			// yields ''.
			if (parText == null)
				return null;
			return parText.Replace("'", "''");
		}
	}
}
