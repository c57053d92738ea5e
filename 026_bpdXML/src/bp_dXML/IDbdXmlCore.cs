/*
 * Declares the COM interface through which managed code calls the component. Each method is bound
 * to the COM object by its DispId, so the DispIds must match the component's type library; method
 * names and declaration order do not decide the binding. InternalCall marks every method as
 * carried out by the runtime's interop layer rather than by a managed body.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace bp_dXML
{
	[ComImport, TypeLibType((short)4304), Guid("AA250F27-D47B-4532-AB9E-F3BD4C5BCDB0")]
	public interface IDbdXmlCore
	{
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809548)]
		bool DBD_Wahl();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809550)]
		bool DBD_Wahl_mit_Vorauswahl();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809551)]
		bool DBD_Textergaenzung_einzeln();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809552)]
		bool Auswahl_Katalog();

		/// <summary>
		/// The result comes back as a VARIANT and arrives as a boxed managed object, so callers
		/// must check its runtime type before casting it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809556)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object DBD_LogOUT();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809561)]
		bool Auswahl_Alle_Kataloge();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809562)]
		bool Auswahl_Alle_Kataloge_Combo();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809563)]
		bool INI_Mapping();

		/// <summary>
		/// Both strings are passed by reference as BSTRs in and out, so the component may replace
		/// them and the caller sees the new values after the call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809567)]
		bool myLogOUT([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUser_ID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string welcherKatalog);

		[MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(1745027300)]
		void let_ProductGUID([In, MarshalAs(UnmanagedType.Struct)] object p0);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809573)]
		bool DBD_Wahl_V2();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809575)]
		bool Auswahl_Alle_Kataloge_Combo_V2();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809577)]
		bool DBD_Wahl_mit_Vorauswahl_V2([In, Out, Optional, DefaultParameterValue(true)] ref bool bDoComplete);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809578)]
		bool DBD_Textergaenzung_einzeln_V2([In, Out, Optional, DefaultParameterValue(true)] ref bool bDoComplete);
	}
}
