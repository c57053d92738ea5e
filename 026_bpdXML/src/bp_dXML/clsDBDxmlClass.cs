/*
 * Declares the coclass for the COM component. Constructing it with new activates the component
 * through the class GUID. Its virtual extern InternalCall methods forward each call to the
 * component through the runtime's interop layer, using the same DispIds as IDbdXmlCore. No method
 * has a managed body, so every signature and DispId here must agree with the interface and with
 * the component's type library.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace bp_dXML
{
	[ComImport, TypeLibType((short)11), Guid("20BB3461-05F6-47C1-905D-AF0BA2C1BEC2"), ClassInterface(ClassInterfaceType.None)]
	public class clsDBDxmlClass : global::bp_dXML.IDbdXmlCore, global::bp_dXML.IDbdXml
	{
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809548)]
		public virtual extern bool DBD_Wahl();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809550)]
		public virtual extern bool DBD_Wahl_mit_Vorauswahl();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809551)]
		public virtual extern bool DBD_Textergaenzung_einzeln();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809552)]
		public virtual extern bool Auswahl_Katalog();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809556)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object DBD_LogOUT();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809561)]
		public virtual extern bool Auswahl_Alle_Kataloge();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809562)]
		public virtual extern bool Auswahl_Alle_Kataloge_Combo();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809563)]
		public virtual extern bool INI_Mapping();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809567)]
		public virtual extern bool myLogOUT([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sUser_ID, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string welcherKatalog);

		/// <summary>
		/// SpecialName marks this as a property setter. The value is passed as a VARIANT, so a
		/// boxed managed value is converted on the way in.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1745027300), SpecialName]
		public virtual extern void let_ProductGUID([In, MarshalAs(UnmanagedType.Struct)] object p0);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809573)]
		public virtual extern bool DBD_Wahl_V2();

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809575)]
		public virtual extern bool Auswahl_Alle_Kataloge_Combo_V2();

		/// <summary>
		/// bDoComplete is optional, defaults to true and is passed by reference, so the component
		/// can write a new value back into the caller's variable.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809577)]
		public virtual extern bool DBD_Wahl_mit_Vorauswahl_V2([In, Out, Optional, DefaultParameterValue(true)] ref bool bDoComplete);

		[MethodImpl(MethodImplOptions.InternalCall), DispId(1610809578)]
		public virtual extern bool DBD_Textergaenzung_einzeln_V2([In, Out, Optional, DefaultParameterValue(true)] ref bool bDoComplete);
	}
}
