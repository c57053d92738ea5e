/*
 * Connects .NET delegates to the events of a COM object through its connection point, with one
 * sink helper per subscribed delegate. The constructor only stores the object as an
 * IConnectionPointContainer. The first add call runs Init, which looks up the connection point and
 * creates the helper list. Each add advises a new helper and keeps its cookie. Each remove finds
 * the matching helper and unadvises it; when that was the last helper, it releases the connection
 * point, so the next add starts over with Init. Dispose unadvises every remaining helper. Every
 * add, remove and Dispose call holds a lock on the instance, so these calls never interleave.
 */
using bp_Runtime;
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Threading;

namespace bpClsStammtext
{
	#region Events for bpClsStamm

	/// <summary>
	/// Events for bpClsStammtext
	/// </summary>
	internal sealed partial class __clsBpStamm32_EventProvider : __clsBpStamm32_Event, IDisposable
	{
		/// <summary>
		/// The add methods call this under the lock when m_ConnectionPoint is null; it starts a
		/// fresh empty helper list, so nothing from before a full release is carried over.
		/// </summary>
		private void Init ()
		{
			IConnectionPoint ppCP = null;
			// Identifies the outgoing interface whose connection point is requested;
			// FindConnectionPoint takes it by ref, as its COM signature requires.
			Guid riid = new Guid(new byte[] { 0xd, 0xef, 0x5f, 0x9f, 90, 0x56, 0x58, 0x4b, 0x86, 0x6d, 2, 0xbd, 0x4c, 0xcb, 40, 0xed });
			// If the container has no such connection point the call throws, and the add that
			// triggered it fails with nothing stored.
			this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out ppCP);
			this.m_ConnectionPoint = ppCP;
			this.m_aEventSinkHelpers = new ArrayList();
		}

		/// <summary>
		/// Each call advises a separate sink helper, so adding the same delegate twice makes two
		/// COM subscriptions, and each remove call takes away one of them.
		/// </summary>
		public void add_Schliessen (__clsBpStamm32_SchliessenEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				// lockTaken tells whether Enter really acquired the lock, so the finally block
				// releases only a lock this call holds.
				Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				__clsBpStamm32_SinkHelper sinkHelper = new __clsBpStamm32_SinkHelper();
				int dwCookie = 0;
				// Advise hands the helper to the COM source and returns the cookie that Unadvise
				// needs later; if it throws, the helper is never listed.
				this.m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
				sinkHelper.m_dwCookie = dwCookie;
				sinkHelper.m_SchliessenDelegate = value;
				this.m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					Monitor.Exit(this);
				}
			}
		}

		public void remove_Schliessen (__clsBpStamm32_SchliessenEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				Monitor.Enter(this, ref lockTaken);
				// The list is null before the first add and after the last remove or Dispose; then
				// there is nothing to remove.
				if (this.m_aEventSinkHelpers != null)
				{
					// count is taken before removal and later tells whether this was the last
					// helper of any event kind. Example: with helpers for Schliessen and TakeData,
					// count is 2, so removing Schliessen keeps the connection point; removing
					// TakeData afterwards sees count 1 and releases it.
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						__clsBpStamm32_SinkHelper sinkHelper = (__clsBpStamm32_SinkHelper)this.m_aEventSinkHelpers[i];
						// Helpers created for the other events leave this field null and are
						// skipped; only the first match is removed.
						if (sinkHelper.m_SchliessenDelegate != null)
						{
							if (sinkHelper.m_SchliessenDelegate.Equals(value))
							{
								this.m_aEventSinkHelpers.RemoveAt(i);
								this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
								if (count > 1)
								{
									break;
								}
								// With the last helper gone, the connection point is released and
								// both fields are nulled, so the next add runs Init again.
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Works like add_Schliessen, but fills the helper's bUeber field.
		/// </summary>
		public void add_bUeber (__clsBpStamm32_bUeberEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				__clsBpStamm32_SinkHelper sinkHelper = new __clsBpStamm32_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
				sinkHelper.m_dwCookie = dwCookie;
				sinkHelper.m_bUeberDelegate = value;
				this.m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Works like remove_Schliessen, matching on the helper's bUeber field.
		/// </summary>
		public void remove_bUeber (__clsBpStamm32_bUeberEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						__clsBpStamm32_SinkHelper sinkHelper = (__clsBpStamm32_SinkHelper)this.m_aEventSinkHelpers[i];
						if (sinkHelper.m_bUeberDelegate != null)
						{
							if (sinkHelper.m_bUeberDelegate.Equals(value))
							{
								this.m_aEventSinkHelpers.RemoveAt(i);
								this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
								if (count > 1)
								{
									break;
								}
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Works like add_Schliessen, but fills the helper's TakeData field.
		/// </summary>
		public void add_TakeData (__clsBpStamm32_TakeDataEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				__clsBpStamm32_SinkHelper sinkHelper = new __clsBpStamm32_SinkHelper();
				int dwCookie = 0;
				this.m_ConnectionPoint.Advise(sinkHelper, out dwCookie);
				sinkHelper.m_dwCookie = dwCookie;
				sinkHelper.m_TakeDataDelegate = value;
				this.m_aEventSinkHelpers.Add(sinkHelper);
			}
			finally
			{
				if (lockTaken)
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// Works like remove_Schliessen, matching on the helper's TakeData field.
		/// </summary>
		public void remove_TakeData (__clsBpStamm32_TakeDataEventHandler value)
		{
			bool lockTaken = false;
			try
			{
				Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						__clsBpStamm32_SinkHelper sinkHelper = (__clsBpStamm32_SinkHelper)this.m_aEventSinkHelpers[i];
						if (sinkHelper.m_TakeDataDelegate != null)
						{
							if (sinkHelper.m_TakeDataDelegate.Equals(value))
							{
								this.m_aEventSinkHelpers.RemoveAt(i);
								this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
								if (count > 1)
								{
									break;
								}
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
						}
					}
				}
			}
			finally
			{
				if (lockTaken)
				{
					Monitor.Exit(this);
				}
			}
		}

		/// <summary>
		/// The cast throws InvalidCastException if rcw lacks IConnectionPointContainer; no
		/// connection is made until the first add.
		/// </summary>
		public __clsBpStamm32_EventProvider (object rcw)
		{
			this.m_ConnectionPointContainer = (IConnectionPointContainer)rcw;
		}

		public void Dispose ()
		{
			bool lockTaken = false;
			try
			{
				Monitor.Enter(this, ref lockTaken);
				// A null connection point means no subscription is active, so a repeated Dispose
				// does nothing.
				if (this.m_ConnectionPoint != null)
				{
					foreach (__clsBpStamm32_SinkHelper sinkHelper in this.m_aEventSinkHelpers)
					{
						this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
					}
					Marshal.ReleaseComObject(this.m_ConnectionPoint);
					this.m_ConnectionPoint = null;
					this.m_aEventSinkHelpers = null;
				}
			}
			finally
			{
				if (lockTaken)
				{
					Monitor.Exit(this);
				}
			}
			GC.SuppressFinalize(this);
		}

		private IConnectionPointContainer m_ConnectionPointContainer;
		/// <summary>
		/// Holds one helper per subscribed delegate across all three events; it is null whenever
		/// m_ConnectionPoint is null.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;
		private IConnectionPoint m_ConnectionPoint;
	}
	#endregion
}
