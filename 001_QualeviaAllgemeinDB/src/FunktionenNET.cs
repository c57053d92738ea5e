using System;
using System.IO;
using Microsoft.VisualBasic;
namespace Qualevia.Allgemein.DB;

/// <summary>
/// The members of the suite's FunktionenNET module that this engine calls. The module lives in the
/// Visual Basic parts above this one, so the engine holds its own copy of just these.
/// </summary>
internal static class FunktionenNET
{
	private static bool bAlreadyLookedFor;

	private static bool bIstEntwicklungFound;

	/// <summary>
	/// True on a development machine, one with Calletra32.lic in the Windows folder. The file is
	/// looked for once per process.
	/// </summary>
	public static bool bIstEntwicklungNET()
	{
		try
		{
			if (!bAlreadyLookedFor)
			{
				string strWinPath = Environment.ExpandEnvironmentVariables("%windir%");
				if (!strWinPath.EndsWith("\\"))
				{
					strWinPath += "\\";
				}
				bIstEntwicklungFound = File.Exists(strWinPath + "Calletra32.lic");
				bAlreadyLookedFor = true;
			}
			return bIstEntwicklungFound;
		}
		catch (Exception)
		{
			return false;
		}
	}

	/// <summary>
	/// The file name of a path, without its extension when parOhneExt is set; "" for "" or a path
	/// that cannot be parsed.
	/// </summary>
	public static string OhnePfad(string parDateiMitPfad, bool parOhneExt)
	{
		string strRet = "";
		try
		{
			if (parDateiMitPfad != "")
			{
				strRet = parOhneExt ? Path.GetFileNameWithoutExtension(parDateiMitPfad) : Path.GetFileName(parDateiMitPfad);
			}
		}
		catch (Exception)
		{
		}
		return strRet;
	}

	/// <summary>
	/// Searches sSuch from the right in sGanzString without its last lStartRechts characters and
	/// returns the text after the last hit (or, with bReturnLeftPart, the text before it). Without a
	/// hit it returns "" when bLeerIfNixDa is set, else the searched text.
	/// </summary>
	public static string ParseStringRueck(int lStartRechts, string sGanzString, string sSuch, bool bLeerIfNixDa, bool bReturnLeftPart = false)
	{
		if (Strings.Len(sGanzString) < lStartRechts)
		{
			return "";
		}
		string sString = Strings.Left(sGanzString, Strings.Len(sGanzString) - lStartRechts);
		if (Strings.Len(sString) < Strings.Len(sSuch))
		{
			return "";
		}
		// Each pass keeps the previous hit in lPos2, so when InStr finally returns 0, lPos2 holds
		// the 1-based start of the last hit.
		int lPos = 0;
		int lPos2;
		do
		{
			lPos2 = lPos;
			lPos = Strings.InStr(lPos2 + 1, sString, sSuch, CompareMethod.Binary);
		}
		while (lPos != 0);
		if (lPos2 == 0)
		{
			return bLeerIfNixDa ? "" : sString;
		}
		return !bReturnLeftPart ? Strings.Mid(sString, lPos2 + Strings.Len(sSuch)) : Strings.Mid(sString, 1, lPos2 - 1);
	}
}
