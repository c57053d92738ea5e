/*
 * Declares the COM types for a second component class: the dual interface _clsLbPos, the imported
 * class clsLbPosClass, and clsLbPos, whose CoClass attribute lets code write new clsLbPos() to get
 * a clsLbPosClass. Each member returns a bool from the component, and calls go straight to the COM
 * object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace bpClsStammtext
{
	[ComImport()]
	[Guid("AAB7B188-32DD-4707-92EB-2B31EFED8CE9")]
	[InterfaceType(ComInterfaceType.InterfaceIsDual)]
	[TypeLibType((short)4304)]
	public interface _clsLbPos
	{
		/// <summary>
		/// lId is input only and defaults to -1; dblSelNr is in/out with default -1.0, so the
		/// component may write back to it.
		/// </summary>
		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool bDelete([Optional, DefaultParameterValue(-1), In()] int lId, [In(), Out(), Optional(), DefaultParameterValue(-1d)] ref double dblSelNr);

		/// <summary>
		/// Both arguments are in/out, so the component may replace the caller's values; an omitted
		/// argument is passed as -1.
		/// </summary>
		[DispId(1610809351)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		bool bRead([In(), Out(), Optional(), DefaultParameterValue(-1)] ref int lId, [In(), Out(), Optional(), DefaultParameterValue(-1d)] ref double dblSelNr);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809353)]
		bool bSave();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809354)]
		bool bSaveAsSelNr([In()] double dblSelNr);
	}

	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType((short)2)]
	[ComImport()]
	[Guid("58D8143E-3D32-49CD-BB8A-029F5EDC5EBE")]
	public class clsLbPosClass : _clsLbPos, clsLbPos
	{
		/// <summary>
		/// Members repeat the interface's DispIds and parameter attributes and must stay in step
		/// with them.
		/// </summary>
		[DispId(1610809349)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern bool bDelete([Optional, DefaultParameterValue(-1), In()] int lId, [In(), Out(), Optional(), DefaultParameterValue(-1d)] ref double dblSelNr);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809351)]
		public virtual extern bool bRead([In(), Out(), Optional(), DefaultParameterValue(-1)] ref int lId, [In(), Out(), Optional(), DefaultParameterValue(-1d)] ref double dblSelNr);

		[DispId(1610809353)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern bool bSave();

		[DispId(1610809354)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern bool bSaveAsSelNr([In()] double dblSelNr);
	}

	/// <summary>
	/// new clsLbPos() creates the class named in CoClass and returns it as this interface.
	/// </summary>
	[ComImport()]
	[Guid("CB6EF75C-9E84-47DF-A281-EBEFE29F8B69")]
	[CoClass(typeof(clsLbPosClass))]
	public interface clsLbPos : _clsLbPos
	{
	}
}
