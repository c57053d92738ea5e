/*
 * Defines the COM event interface with its three dispatch members, the delegate types for them,
 * and the sink object a connection point calls. The event provider creates one sink helper per
 * subscription and sets one delegate field on it. When the COM source raises an event, the
 * matching method passes its by-ref argument on to that delegate, so any change the handler makes
 * goes back to the source.
 */
using bp_Runtime;
using Microsoft.Win32;
using Microsoft.Win32.SafeHandles;
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace bpClsStammtext
{
	#region Sinkhelper for clsBpStamm

	/// <summary>
	/// Hidden from type libraries and given no class interface, so COM reaches it only through
	/// __clsBpStamm32.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
	public sealed class __clsBpStamm32_SinkHelper : __clsBpStamm32
	{
		internal __clsBpStamm32_SinkHelper()
		{
			m_dwCookie = 0;
			m_SchliessenDelegate = null;
			m_bUeberDelegate = null;
			m_TakeDataDelegate = null;
		}

		/// <summary>
		/// Does nothing when this helper was made for another event, since its field for this event
		/// stays null.
		/// </summary>
		public void Schliessen(ref bool bChanged)
		{
			if (this.m_SchliessenDelegate != null)
			{
				this.m_SchliessenDelegate(ref bChanged);
				return;
			}
		}

		public void bUeber(ref Array bClip)
		{
			if (this.m_bUeberDelegate != null)
			{
				this.m_bUeberDelegate(ref bClip);
				return;
			}
		}

		public void TakeData(ref bp_Runtime.enumCLIP_StorageArea OLE_Bereich)
		{
			if (this.m_TakeDataDelegate != null)
			{
				this.m_TakeDataDelegate(ref OLE_Bereich);
				return;
			}
		}

		public __clsBpStamm32_SchliessenEventHandler m_SchliessenDelegate;
		public __clsBpStamm32_bUeberEventHandler m_bUeberDelegate;
		public __clsBpStamm32_TakeDataEventHandler m_TakeDataDelegate;
		/// <summary>
		/// Set from Advise, and handed back to Unadvise when the subscription ends.
		/// </summary>
		public int m_dwCookie;
	}

	/// <summary>
	/// Dispatch-only: calls arrive through IDispatch by the DispIds below, so these must match the
	/// numbers the source raises.
	/// </summary>
	[ComImport, TypeLibType((short)4240), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[Guid("9f5fef0d-565a-4b58-866d-02bd4ccb28ed")]
	public interface __clsBpStamm32
	{
		[DispId(1), MethodImpl(MethodImplOptions.InternalCall)]
		[PreserveSig]
		void Schliessen([In, Out] ref bool bChanged);

		[PreserveSig, MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
		void bUeber([In, Out] ref Array bClip);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(3), PreserveSig]
		void TakeData([In, Out] ref bp_Runtime.enumCLIP_StorageArea OLE_Bereich);
	}

	[ComVisible(false)]
	public delegate void __clsBpStamm32_SchliessenEventHandler([In, Out] ref bool bChanged);

	[ComVisible(false)]
	public delegate void __clsBpStamm32_TakeDataEventHandler([In, Out] ref bp_Runtime.enumCLIP_StorageArea OLE_Bereich);

	[ComVisible(false)]
	public delegate void __clsBpStamm32_bUeberEventHandler([In, Out] ref Array bClip);
	#endregion
}
