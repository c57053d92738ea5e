/*
 * Connects managed event handlers to the COM component's outgoing SBODataAvaiable notifications.
 * The constructor only stores the connection point container, and the first handler added looks up
 * the connection point. Each added handler gets its own sink advised on that point, and its cookie
 * is kept in the list. Removing the last handler, or calling Dispose, unadvises the sinks and
 * releases the connection point, so a later add starts again with a fresh lookup. Add, remove and
 * Dispose all lock on the provider instance.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Threading;

namespace bp_dXML
{
	internal sealed class __clsOnlineSBO_EventProvider : global::bp_dXML.__clsOnlineSBO_Event, global::System.IDisposable
	{
		private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

		private global::System.Collections.ArrayList m_aEventSinkHelpers;

		private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

		private void Init()
		{
			global::System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
			// This is the interface ID used to look up the connection point; FindConnectionPoint
			// receives it by ref as its key into the container.
			global::System.Guid iIDPrivate = new global::System.Guid(new byte[]
			{
				173,
				116,
				7,
				195,
				143,
				54,
				166,
				67,
				157,
				52,
				108,
				206,
				17,
				154,
				58,
				232
			});
			this.m_ConnectionPointContainer.FindConnectionPoint(ref iIDPrivate, out connectionPoint);
			this.m_ConnectionPoint = connectionPoint;
			this.m_aEventSinkHelpers = new global::System.Collections.ArrayList();
		}

		/// <summary>
		/// Adding the same handler twice advises two sinks, so the handler runs twice for each
		/// notification until it has been removed twice.
		/// </summary>
		public void add_SBODataAvaiable(global::bp_dXML.__clsOnlineSBO_SBODataAvaiableEventHandler handler)
		{
			bool lockTaken = false;
			try
			{
				Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				global::bp_dXML.__clsOnlineSBO_SinkHelper sinkHelper = new global::bp_dXML.__clsOnlineSBO_SinkHelper();
				int cookie = 0;
				// The delegate is set only after Advise returns, so a notification that arrives in
				// between reaches a sink with a null delegate, and the sink ignores it.
				this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
				sinkHelper.m_dwCookie = cookie;
				sinkHelper.m_SBODataAvaiableDelegate = handler;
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

		public void remove_SBODataAvaiable(global::bp_dXML.__clsOnlineSBO_SBODataAvaiableEventHandler handler)
		{
			bool lockTaken = false;
			try
			{
				Monitor.Enter(this, ref lockTaken);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int index = 0; index < count; index++)
					{
						global::bp_dXML.__clsOnlineSBO_SinkHelper sinkHelper = (global::bp_dXML.__clsOnlineSBO_SinkHelper)this.m_aEventSinkHelpers[index];
						// Only the first sink whose delegate equals the handler is removed. A
						// handler that matches nothing leaves the state unchanged.
						if (sinkHelper.m_SBODataAvaiableDelegate != null && sinkHelper.m_SBODataAvaiableDelegate.Equals(handler))
						{
							this.m_aEventSinkHelpers.RemoveAt(index);
							this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
							// count was read before RemoveAt, so a value of 1 means the list is
							// now empty. Setting the connection point to null makes the next add
							// call Init again.
							if (count <= 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
							}
							break;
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

		event global::bp_dXML.__clsOnlineSBO_SBODataAvaiableEventHandler global::bp_dXML.__clsOnlineSBO_Event.SBODataAvaiable
		{
			add { this.add_SBODataAvaiable(value); }
			remove { this.remove_SBODataAvaiable(value); }
		}

		public __clsOnlineSBO_EventProvider(object connectionPointContainer)
		{
			this.m_ConnectionPointContainer = (global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)connectionPointContainer;
		}

		/// <summary>
		/// A second call finds the connection point null and does nothing.
		/// </summary>
		public void Dispose()
		{
			bool lockTaken = false;
			try
			{
				Monitor.Enter(this, ref lockTaken);
				if (this.m_ConnectionPoint != null)
				{
					if (this.m_aEventSinkHelpers != null)
					{
						foreach (global::bp_dXML.__clsOnlineSBO_SinkHelper sinkHelper in this.m_aEventSinkHelpers)
						{
							this.m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
						}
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
			global::System.GC.SuppressFinalize(this);
		}
	}
}
