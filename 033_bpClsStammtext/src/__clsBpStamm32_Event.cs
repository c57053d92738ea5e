using System;
using System.Runtime.InteropServices;

namespace bpClsStammtext
{
	/// <summary>
	/// The .NET events of the master-text browser's source interface: the browser closes, hands
	/// over a selection, or has put the chosen positions into a clip storage area. On a COM object
	/// the event provider connects a handler through the connection point; a managed class
	/// implements the events itself.
	/// </summary>
	[ComEventInterface(typeof(__clsBpStamm32), typeof(__clsBpStamm32_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
	public interface __clsBpStamm32_Event
	{
		event __clsBpStamm32_SchliessenEventHandler Schliessen;
		event __clsBpStamm32_bUeberEventHandler bUeber;
		event __clsBpStamm32_TakeDataEventHandler TakeData;
	}

	internal sealed partial class __clsBpStamm32_EventProvider
	{
		event __clsBpStamm32_SchliessenEventHandler __clsBpStamm32_Event.Schliessen { add { add_Schliessen(value); } remove { remove_Schliessen(value); } }
		event __clsBpStamm32_bUeberEventHandler __clsBpStamm32_Event.bUeber { add { add_bUeber(value); } remove { remove_bUeber(value); } }
		event __clsBpStamm32_TakeDataEventHandler __clsBpStamm32_Event.TakeData { add { add_TakeData(value); } remove { remove_TakeData(value); } }
	}
}
