/*
 * Declares the COM types for the component's main class: the dual interface _clsBpStamm32, the
 * imported class clsBpStamm32Class, and the interface clsBpStamm32 that C# code instantiates with
 * new. None of these members has a managed body; runtime interop sends every call to the COM
 * object. The class repeats each member of _clsBpStamm32 with the same DispId and marshaling. It
 * also implements __clsBpStamm32_Event, the same interface the event provider implements, and
 * names __clsBpStamm32 as its event source.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using bpClsStammtext;

namespace bpClsStammtext
{
	[ComImport()]
	[Guid("2786A08b-4d75-4E42-A288-e12017ede2c6")]
	[InterfaceType(ComInterfaceType.InterfaceIsDual)]
	[TypeLibType((short)4304)]
	public interface _clsBpStamm32
	{
		/// <summary>
		/// The component may rewrite all four in/out arguments; sDbLv travels as a BSTR, and an
		/// omitted nAnzPos is passed as 1.
		/// </summary>
		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		Array dblGetSelNrExt([In(), MarshalAs(UnmanagedType.BStr), Out()] ref string sDbLv, [In(), Out()] ref double dbZielNr, [In(), Out()] ref bool bInsAfter, [In(), Out(), Optional(), DefaultParameterValue((short)1)] ref short nAnzPos);

		/// <summary>
		/// An omitted bMitSplash is passed as false, and the component may write back to it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809351)]
		bool bShowLb([In(), Out(), Optional(), DefaultParameterValue(false)] ref bool bMitSplash);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809352)]
		bool bHide();

		/// <summary>
		/// Both arguments are in/out, so the caller's target number and insert flag may come back
		/// changed.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809353)]
		double dblGetSelNr([In(), Out()] ref double dbZielNr, [In(), Out()] ref bool bInsAfter);
		/// <summary>
		/// Property DispIds must match those the component declares, because a dual interface may
		/// also be called late-bound through IDispatch by these numbers.
		/// </summary>
		[DispId(0x68030004)]
		bool bIsMainWin { get; set; }

		[DispId(0x68030003)]
		bool bMitUebernahme { get; set; }

		[DispId(0x68030002)]
		int lPosId { get; set; }

		/// <summary>
		/// Both accessors marshal the string as a BSTR in each direction.
		/// </summary>
		[DispId(0x68030001)]
		string sUgUtkey { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x68030000)]
		string sLvDbName { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x6803000A)]
		bool bIsEasy { get; set; }
	}

	/// <summary>
	/// The string is in the null-separated list form that ComSourceInterfaces takes, and it names
	/// __clsBpStamm32 as the only event source interface.
	/// </summary>
	[ComSourceInterfaces("bpClsStammtext.__clsBpStamm32\0\0")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType((short)2)]
	[Guid("460B1202-DEA5-45C6-AFDA-1499A37E5F95")]
	[ComImport()]
	public class clsBpStamm32Class : _clsBpStamm32, clsBpStamm32, __clsBpStamm32_Event
	{
		/// <summary>
		/// Each member repeats the DispId and parameter attributes of its _clsBpStamm32
		/// counterpart; keep the two identical when either changes.
		/// </summary>
		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern Array dblGetSelNrExt([In(), MarshalAs(UnmanagedType.BStr), Out()] ref string sDbLv, [In(), Out()] ref double dbZielNr, [In(), Out()] ref bool bInsAfter, [In(), Out(), Optional(), DefaultParameterValue((short)1)] ref short nAnzPos);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809351)]
		public virtual extern bool bShowLb([In(), Out(), Optional(), DefaultParameterValue(false)] ref bool bMitSplash);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809352)]
		public virtual extern bool bHide();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809353)]
		public virtual extern double dblGetSelNr([In(), Out()] ref double dbZielNr, [In(), Out()] ref bool bInsAfter);
		[DispId(0x68030004)]
		public virtual extern bool bIsMainWin { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }

		[DispId(0x68030003)]
		public virtual extern bool bMitUebernahme { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }

		[DispId(0x68030002)]
		public virtual extern int lPosId { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }

		[DispId(0x68030001)]
		public virtual extern string sUgUtkey { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x68030000)]
		public virtual extern string sLvDbName { [MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: MarshalAs(UnmanagedType.BStr)] set; }

		[DispId(0x6803000A)]
		public virtual extern bool bIsEasy { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }

		/// <summary>
		/// These events have no managed add or remove bodies here; subscriptions go through
		/// __clsBpStamm32_Event.
		/// </summary>
		public virtual extern event __clsBpStamm32_SchliessenEventHandler Schliessen;
		public virtual extern event __clsBpStamm32_bUeberEventHandler bUeber;
		public virtual extern event __clsBpStamm32_TakeDataEventHandler TakeData;
	}

	/// <summary>
	/// Lets callers write new clsBpStamm32() and get the class that CoClass names through this
	/// interface: here the stand-in in stubs/bpClsStammtext, since the registered component is
	/// not to be had.
	/// </summary>
	[ComImport()]
	[Guid("9B2D57E0-53AD-4B31-A78E-673EB06F8040")]
	[CoClass(typeof(clsBpStamm32StandIn))]
	public interface clsBpStamm32 : _clsBpStamm32, __clsBpStamm32_Event
	{
	}
}
