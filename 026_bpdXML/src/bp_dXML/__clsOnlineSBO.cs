/*
 * Declares the dispatch-only callback interface the component raises events on; its one method
 * receives a BSTR by reference, so handlers may change it.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace bp_dXML
{
	[ComImport, TypeLibType((short)4240), Guid("C30774AD-368F-43A6-9D34-6CCE119A3AE8"), InterfaceType((short)2)]
	public interface __clsOnlineSBO
	{
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)]
		void SBODataAvaiable([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sD);
	}
}
