using System.Runtime.InteropServices;
namespace Qualevia.Allgemein.DB;

/// <summary>
/// The Windows functions that this engine calls (ini files and temporary file names), declared as
/// the suite's KonstantenNET module declares them.
/// </summary>
internal static class KonstantenNET
{
	[DllImport("kernel32", EntryPoint = "GetTempFileNameA", ExactSpelling = true, SetLastError = true, CharSet = CharSet.Ansi)]
	public static extern int GetWinApiTempFileName([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpszPath, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpPrefixString, int wUnique, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpTempFileName);

	/// <summary>
	/// nSize must not exceed the length of lpReturnedString; the return value is the number of
	/// characters copied.
	/// </summary>
	[DllImport("kernel32", EntryPoint = "GetPrivateProfileStringA", ExactSpelling = true, SetLastError = true, CharSet = CharSet.Ansi)]
	public static extern int GetPrivateProfileString([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpApplicationName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpKeyName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpDefault, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpReturnedString, int nSize, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);

	[DllImport("kernel32", EntryPoint = "WritePrivateProfileStringA", ExactSpelling = true, SetLastError = true, CharSet = CharSet.Ansi)]
	public static extern int WritePrivateProfileString([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpApplicationName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpKeyName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpString, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);
}
