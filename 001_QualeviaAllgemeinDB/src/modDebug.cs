/*
 * Returns true only while a debugger is attached to the process; it does not check for design
 * mode.
 */
using System.Diagnostics;
using Microsoft.VisualBasic.CompilerServices;
using System.ComponentModel.Design;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Qualevia.Allgemein.DB;
namespace Qualevia.Allgemein.DB;

	[StandardModule]
	internal sealed class modDebug
	{
		public static bool IsDesignNET()
		{
			return Debugger.IsAttached;
		}
	}
