using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using bpClsStammtext;

namespace bpClsStammtext
{
    /// <summary>
    /// Shares its Guid with clsBpStamm32 but uses a different DispId set, so members here and there
    /// are not interchangeable.
    /// </summary>
    [ComImport()]
    [TypeLibType((short)16)]
    [Guid("9B2D57E0-53AD-4B31-A78E-673EB06F8040")]
    public interface clsBpStamm32Properties
    {
        /// <summary>
        /// Each property uses the same DispId for get and set, as IDispatch property calls require.
        /// </summary>
        [DispId(0x68030004)]
        bool bIsMainWin {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030004)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030004)]
            [param: In]
            set; }
        [DispId(0x68030003)]
        bool bMitUebernahme {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030003)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030003)]
            [param: In]
            set; }
        /// <summary>
        /// nAnzPos defaults to 1; the string travels as a BSTR both ways.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030005)]
        Array dblGetSelNrExt([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sDbLv, [In][Out] ref double dbZielNr, [In][Out] ref bool bInsAfter, [In][Out][Optional][DefaultParameterValue((short)1)] ref short nAnzPos);
        [DispId(0x68030002)]
        int lPosId {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030002)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030002)]
            [param: In]
            set; }
        /// <summary>
        /// bMitSplash defaults to false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030007)]
        bool bShowLb([In][Out][Optional][DefaultParameterValue(false)] ref bool bMitSplash);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030008)]
        bool bHide();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030009)]
        double dblGetSelNr([In][Out] ref double dbZielNr, [In][Out] ref bool bInsAfter);
        /// <summary>
        /// String properties travel as BSTR in both directions.
        /// </summary>
        [DispId(0x68030001)]
        string sUgUtkey {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030001)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030001)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set; }
        [DispId(0x68030000)]
        string sLvDbName {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030000)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030000)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set; }
        [DispId(0x6803000A)]
        bool bIsEasy {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x6803000A)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x6803000A)]
            [param: In]
            set; }
    }
}
