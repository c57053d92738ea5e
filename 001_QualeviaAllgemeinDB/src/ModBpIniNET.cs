/*
 * Static helpers for the DB engine: reading and writing keys in AldeTra.INI, resolving configured
 * folders, building temp-file names, and small string, screen and form utilities. Bechwin_Eintrag,
 * WinPfad, LizPfad4USER and bIsNewVers read AldeTra.INI, and Bechwin_Eintrag writes a missing
 * key's non-empty default back through Bechwin_Schreiben. The licence folder and the TestVers
 * entry are cached in static fields. Left and Right never throw.
 */
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.IO;
using System.Threading;
using Qualevia.Allgemein.DB;
namespace Qualevia.Allgemein.DB;

[StandardModule]
	internal sealed partial class ModBpIniNET
	{
		/// <summary>
		/// Licence folder from LizPfad4USER; empty means not found yet, so the next call looks it
		/// up again.
		/// </summary>
		private static string lizPfadCache;

		/// <summary>
		/// Guards the one-time setup of lizPfadCache: State 0 means not started, 2 in progress, 1
		/// done.
		/// </summary>
		private static StaticLocalInitFlag lizPfadInitFlag;

		/// <summary>
		/// Last TestVers value read by bIsNewVers; "NO_TESTVERS" marks an entry read as empty, so
		/// it is not read again.
		/// </summary>
		private static string testVersCache;

		/// <summary>
		/// Reads one key from AldeTra.INI and returns it, or the default when the key is absent;
		/// any exception shows a message box and yields an empty string.
		/// </summary>
		public static string Bechwin_Eintrag(ref string sAppGruppenname, ref string sAppKey, object vSetDefault)
		{
			string sAppWert;
			int nAppLen;
			string sAppInifile;
			string result = "";
			try
			{
				sAppInifile = "AldeTra.INI";
				sAppWert = new string('\0', 2000);
				string sAppNichtGefunden = "Entry Not Found";
				// The buffer holds 2000 characters and is passed as its own size, so a longer
				// value comes back cut short; nAppLen is the count of characters copied.
				nAppLen = KonstantenNET.GetPrivateProfileString(ref sAppGruppenname, ref sAppKey, ref sAppNichtGefunden, ref sAppWert, Strings.Len(sAppWert), ref sAppInifile);
				// A missing key makes the API copy the placeholder "Entry Not Found" into the
				// buffer, so its first nAppLen characters equal it; an empty value (nAppLen 0)
				// counts as missing too.
				if (nAppLen == 0 | Operators.CompareString(ModBpIniNET.Left(sAppWert, nAppLen), "Entry Not Found", false) == 0)
				{
					if (Operators.CompareString(vSetDefault.ToString(), "", false) != 0)
					{
						result = vSetDefault.ToString();
						// The non-empty default is also written to the INI, so the next read gets
						// it from the file.
						nAppLen = ModBpIniNET.Bechwin_Schreiben(ref sAppGruppenname, ref sAppKey, RuntimeHelpers.GetObjectValue(vSetDefault));
					}
					else
					{
						result = "";
					}
				}
				else
				{
					sAppWert = ModBpIniNET.Left(sAppWert, nAppLen);
					result = sAppWert;
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox("ModBpININET.Bechwin_Eintrag -> Exception: " + ex.Message, MsgBoxStyle.OkOnly, null);
				ProjectData.ClearProjectError();
			}
			return result;
		}

		/// <summary>
		/// Writes the value's string form to AldeTra.INI and returns the API result, or 0 when
		/// vToSet is null or an exception occurs.
		/// </summary>
		public static int Bechwin_Schreiben(ref string sAppGruppenname, ref string sAppKey, object vToSet)
		{
			string sAppInifile;
			int result = 0;
			try
			{
				sAppInifile = "AldeTra.INI";
				if (vToSet != null)
				{
					string sWert = vToSet.ToString();
					result = KonstantenNET.WritePrivateProfileString(ref sAppGruppenname, ref sAppKey, ref sWert, ref sAppInifile);
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Interaction.MsgBox("ModBpININET.Bechwin_Schreiben -> Exception: " + ex.Message, MsgBoxStyle.OkOnly, null);
				ProjectData.ClearProjectError();
			}
			return result;
		}

		/// <summary>
		/// The folder that AldeTra.INI names under [Datei Verzeichnisse] for sKennung ("Strukturen",
		/// "PROJEKT" ...), ending in "\", or "" when the entry is missing (with a message unless
		/// bNoMsgIfNotFound is set). The copy of the suite's WinPfad for this engine, which only
		/// compares and joins these folders.
		/// </summary>
		internal static string WinPfad(ref string sKennung, ref bool bNoMsgIfNotFound)
		{
			string result = "";
			try
			{
				string sAppGruppe = "Datei Verzeichnisse";
				// The key is trimmed, so " PROJEKT " finds the PROJEKT entry.
				string sAppSchluessel = Strings.Trim(sKennung);
				string sAppDefault = new string('\0', 255);
				string sAppNichtGefunden = "Entry Not Found";
				string sAppInifile = "AldeTra.INI";
				int nAppLen = KonstantenNET.GetPrivateProfileString(ref sAppGruppe, ref sAppSchluessel, ref sAppNichtGefunden, ref sAppDefault, Strings.Len(sAppDefault), ref sAppInifile);
				// Compared with Left, because a line end can come along with the placeholder.
				if (Operators.CompareString(ModBpIniNET.Left(sAppDefault, nAppLen), "Entry Not Found", false) == 0)
				{
					if (!bNoMsgIfNotFound)
					{
						Interaction.MsgBox("Eintrag '" + sAppSchluessel + "'=.. oder Gruppe [" + sAppGruppe + "] oder Datei '" + sAppInifile + "' Nicht gefunden !", MsgBoxStyle.Critical, "INSTALLATIONS-FEHLER");
					}
				}
				else if (nAppLen > 0)
				{
					// An entry with an empty value skips this branch and yields "" without a
					// message.
					sAppDefault = ModBpIniNET.Left(sAppDefault, nAppLen);
					// A backslash is appended unless the value ends in "\" or ":": "D:\Daten"
					// becomes "D:\Daten\", "D:" stays as it is.
					if (Operators.CompareString(ModBpIniNET.Right(sAppDefault, 1), ":", false) != 0 & Operators.CompareString(ModBpIniNET.Right(sAppDefault, 1), "\\", false) != 0)
					{
						sAppDefault += "\\";
					}
					result = sAppDefault;
				}
			}
			catch (Exception ex)
			{
				// Errors are swallowed without a message and the result stays "".
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			return result;
		}

		/// <summary>
		/// Uses the runtime's default encoding, so the bytes for non-ASCII characters depend on the
		/// runtime and system.
		/// </summary>
		public static byte[] TextStringToByteArray(ref string str)
		{
			return System.Text.Encoding.Default.GetBytes(str);
		}

		public static string GetTempFileName(string sTeilName4Sql = "")
		{
			return ModBpIniNET.sGetTempFileName(false, sTeilName4Sql);
		}

		public static string sGetTempFileName(bool parDontUseWrapper = false, string parTeilName4Sql = "")
		{
			// Buffer for the API-built name; its tail stays NUL and is cut off below.
			string sTempFileName = new string('\0', 255);
			string sTempPfad = Interaction.Environ("tmp");
			string sPrefix = "~Bec";
			KonstantenNET.GetWinApiTempFileName(ref sTempPfad, ref sPrefix, 0, ref sTempFileName);
			checked
			{
				if (Strings.InStr(sTempFileName, "\0", CompareMethod.Binary) > 0)
				{
					sTempFileName = ModBpIniNET.Left(sTempFileName, Strings.InStr(sTempFileName, "\0", CompareMethod.Binary) - 1);
				}
				// For DB modes above DBACCESS, unless parDontUseWrapper is set, the API name is
				// replaced by tmp folder + "~Bec" + yyMMddHHmmss timestamp + parTeilName4Sql or a
				// random number + ".tmp".
				if (BPDBEngine.GETDBMode() > BPDBEngine.DBACCESS & !parDontUseWrapper)
				{
					if (File.Exists(sTempFileName)) File.Delete(sTempFileName);
					VBMath.Randomize();
					sTempFileName = Interaction.Environ("tmp");
					if (Operators.CompareString(ModBpIniNET.Right(sTempFileName, 1), "\\", false) != 0)
					{
						sTempFileName += "\\";
					}
					sTempFileName = sTempFileName + "~Bec" + Strings.Format(DateAndTime.Now, "yyMMddHHmmss");
					if (Operators.CompareString(parTeilName4Sql, "", false) != 0)
					{
						sTempFileName = sTempFileName + parTeilName4Sql + ".tmp";
					}
					else
					{
						sTempFileName = sTempFileName + Strings.Format(VBMath.Rnd() * 10000f, "#####") + ".tmp";
					}
				}
				return sTempFileName;
			}
		}

		/// <summary>
		/// True when the rectangle overlaps the working area, which excludes the taskbar, of at
		/// least one screen.
		/// </summary>
		public static bool IsVisibleOnAnyScreen(System.Drawing.Rectangle Rect)
		{
			System.Windows.Forms.Screen[] allScreens = System.Windows.Forms.Screen.AllScreens;
			for (int i = 0; i < allScreens.Length; i = checked(i + 1))
			{
				if (allScreens[i].WorkingArea.IntersectsWith(Rect))
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Gives "left;top;width;height", e.g. "100;50;800;600"; a maximised form gives its restore
		/// bounds plus ";maximized", keeping its normal size.
		/// </summary>
		public static string BuildSettingsStringOfForm(System.Windows.Forms.Form parForm)
		{
			string result;
			if (parForm.WindowState == System.Windows.Forms.FormWindowState.Maximized)
			{
				result = Conversions.ToString(parForm.RestoreBounds.Left) + ";" + Conversions.ToString(parForm.RestoreBounds.Top) + ";" + Conversions.ToString(parForm.RestoreBounds.Width) + ";" + Conversions.ToString(parForm.RestoreBounds.Height) + ";maximized";
			}
			else
			{
				result = Conversions.ToString(parForm.Left) + ";" + Conversions.ToString(parForm.Top) + ";" + Conversions.ToString(parForm.Width) + ";" + Conversions.ToString(parForm.Height);
			}
			return result;
		}

		/// <summary>
		/// Replaces umlauts and ß with two-letter forms, e.g. "Größe" becomes "Groesse"; the debug
		/// flag shows the text before and after.
		/// </summary>
		public static string ReplaceUmlaute(string parStrOriginal, bool parDoMsgBoxForDebug)
		{
			string text = parStrOriginal;
			if (parDoMsgBoxForDebug)
			{
				Interaction.MsgBox(text, MsgBoxStyle.OkOnly, null);
			}
			if (text.Contains("Ü"))
			{
				text = text.Replace("Ü", "Ue");
			}
			if (text.Contains("ü"))
			{
				text = text.Replace("ü", "ue");
			}
			if (text.Contains("Ä"))
			{
				text = text.Replace("Ä", "Ae");
			}
			if (text.Contains("ä"))
			{
				text = text.Replace("ä", "ae");
			}
			if (text.Contains("Ö"))
			{
				text = text.Replace("Ö", "Oe");
			}
			if (text.Contains("ö"))
			{
				text = text.Replace("ö", "oe");
			}
			if (text.Contains("ß"))
			{
				text = text.Replace("ß", "ss");
			}
			if (parDoMsgBoxForDebug)
			{
				Interaction.MsgBox(text, MsgBoxStyle.OkOnly, null);
			}
			return text;
		}

		/// <summary>
		/// Licence folder from the LIZENZ entry via WinPfad, replaced by LIZENZ_A when set and
		/// existing; bInitStatic clears the cache to force a new lookup.
		/// </summary>
		public static string LizPfad4USER(bool bInitStatic = false)
		{
			var empty = "";
			// One-time cache setup: the flag is created atomically, State 2 under its lock makes a
			// reentrant call during setup throw IncompleteInitialization, and the finally always
			// sets State 1.
			if (ModBpIniNET.lizPfadInitFlag == null)
			{
				Interlocked.CompareExchange(ref ModBpIniNET.lizPfadInitFlag, new StaticLocalInitFlag(), null);
			}
			bool lockTaken = false;
			try
			{
				Monitor.Enter(ModBpIniNET.lizPfadInitFlag, ref lockTaken);
				if (ModBpIniNET.lizPfadInitFlag.State == 0)
				{
					ModBpIniNET.lizPfadInitFlag.State = 2;
					ModBpIniNET.lizPfadCache = "";
				}
				else if (ModBpIniNET.lizPfadInitFlag.State == 2)
				{
					throw new IncompleteInitialization();
				}
			}
			finally
			{
				ModBpIniNET.lizPfadInitFlag.State = 1;
				if (lockTaken)
				{
					Monitor.Exit(ModBpIniNET.lizPfadInitFlag);
				}
			}
			if (bInitStatic)
			{
				ModBpIniNET.lizPfadCache = "";
			}
			// An empty cache, from a first call, a reset or a missing LIZENZ entry, triggers the
			// lookup again.
			if (Operators.CompareString(ModBpIniNET.lizPfadCache, "", false) == 0)
			{
				var text = "LIZENZ";
				bool bAutoCreate = false;
				// bAutoCreate is passed as bNoMsgIfNotFound, so a missing LIZENZ entry shows the
				// installation message.
				ModBpIniNET.lizPfadCache = ModBpIniNET.WinPfad(ref text, ref bAutoCreate);
				text = "Datei Verzeichnisse";
				var text2 = "LIZENZ_A";
				empty = ModBpIniNET.Bechwin_Eintrag(ref text, ref text2, "");
				if (Operators.CompareString(empty, "", false) != 0)
				{
					if (Operators.CompareString(ModBpIniNET.Right(empty, 1), "\\", false) != 0 & Operators.CompareString(ModBpIniNET.Right(empty, 1), ":", false) != 0)
					{
						empty += "\\";
					}
					// LIZENZ_A replaces the LIZENZ folder only when that directory exists.
					if (Directory.Exists(empty))
					{
						ModBpIniNET.lizPfadCache = empty;
					}
				}
			}
			return ModBpIniNET.lizPfadCache;
		}

		/// <summary>
		/// Length is clamped to the text: Left("abc", 5) is "abc"; null text or a negative length
		/// gives "".
		/// </summary>
		public static string Left(string sText, int nLen)
		{
			string result;
			try
			{
				if (sText != null)
				{
					if (nLen > checked(sText.Length))
					{
						nLen = checked(sText.Length);
					}
					result = sText.Substring(0, nLen);
				}
				else
				{
					result = "";
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				result = "";
				ProjectData.ClearProjectError();
			}
			return result;
		}

		/// <summary>
		/// Same clamping: Right("D:\Daten", 1) is "n", Right("ab", 5) is "ab"; null or a negative
		/// length gives "".
		/// </summary>
		public static string Right(string sText, int nLen)
		{
			string result;
			try
			{
				if (sText != null)
				{
					if (nLen > checked(sText.Length))
					{
						nLen = checked(sText.Length);
					}
					result = sText.Substring(checked(sText.Length - nLen));
				}
				else
				{
					result = "";
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				result = "";
				ProjectData.ClearProjectError();
			}
			return result;
		}

		/// <summary>
		/// True when nothing is wanted or INTERN/TestVers equals the wanted text case-sensitively;
		/// with TestVers=B, "B" gives true and "C" false. The value read is cached, an empty one as
		/// "NO_TESTVERS", so the INI is read once.
		/// </summary>
		public static bool bIsNewVers(string sInternTestVers_Wanted = "", bool bSetGlobaleVari = false)
		{
			string text;
			bool result;
			if (Operators.CompareString(sInternTestVers_Wanted, "", false) == 0)
			{
				result = true;
			}
			else
			{
				if (Operators.CompareString(ModBpIniNET.testVersCache, "", false) != 0)
				{
					if (Operators.CompareString(ModBpIniNET.testVersCache, "NO_TESTVERS", false) == 0)
					{
						text = "";
					}
					else
					{
						text = ModBpIniNET.testVersCache;
					}
				}
				else
				{
					var text2 = "INTERN";
					var text3 = "TestVers";
					text = ModBpIniNET.Bechwin_Eintrag(ref text2, ref text3, "");
				}
				if (Operators.CompareString(text, sInternTestVers_Wanted, false) == 0)
				{
					result = true;
				}
				else
				{
					result = false;
				}
				ModBpIniNET.testVersCache = text;
				if (Operators.CompareString(ModBpIniNET.testVersCache, "", false) == 0)
				{
					ModBpIniNET.testVersCache = "NO_TESTVERS";
				}
			}
			return result;
		}
	}
