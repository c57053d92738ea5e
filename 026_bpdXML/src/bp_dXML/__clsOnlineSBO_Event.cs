namespace bp_dXML
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The online SBO class's event: the data requested from the SBO service have arrived, as text.
    /// </summary>
    [ComEventInterface(typeof(__clsOnlineSBO), typeof(__clsOnlineSBO_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __clsOnlineSBO_Event
    {
        event __clsOnlineSBO_SBODataAvaiableEventHandler SBODataAvaiable;
    }

    [ComVisible(false)]
    public delegate void __clsOnlineSBO_SBODataAvaiableEventHandler([In, Out] ref string sD);
}
