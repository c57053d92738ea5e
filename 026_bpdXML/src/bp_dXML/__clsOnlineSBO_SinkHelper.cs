/*
 * Acts as the COM event sink: the component calls SBODataAvaiable on it, and the string is
 * forwarded by reference to the stored delegate so a handler's change reaches the caller. The
 * stored cookie lets the provider Unadvise the sink.
 */
namespace bp_dXML
{
	[global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None), global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
	public sealed class __clsOnlineSBO_SinkHelper : global::bp_dXML.__clsOnlineSBO
	{
		public __clsOnlineSBO_SBODataAvaiableEventHandler m_SBODataAvaiableDelegate;

		public int m_dwCookie;

		public void SBODataAvaiable(ref string data)
		{
			if (this.m_SBODataAvaiableDelegate != null)
			{
				this.m_SBODataAvaiableDelegate.Invoke(ref data);
			}
		}

		internal __clsOnlineSBO_SinkHelper()
		{
			this.m_dwCookie = 0;
			this.m_SBODataAvaiableDelegate = null;
		}
	}
}
