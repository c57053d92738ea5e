/*
 * Declares the instance state of the Command_GInfo command and the Win32 interop types it can use.
 * Each field starts in a known state: the string lists, the LevelView list, the area list and the
 * hosting dictionary are created empty, the two integer ids hold negative starting values, and the
 * global transform is the identity. Because no list starts out null, code in the class can add to
 * them at once. The interop part supplies the window-long index enum, the z-order handles used
 * with SetWindowPos, two enumeration callback delegates and a WINDOWPLACEMENT struct whose Default
 * property fills in the length field.
 */
#region Namespaces
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Forms;
using System.Runtime.InteropServices;

using log4net;
using log4net.Config;
using log4net.Repository.Hierarchy;
using log4net.Appender;
using log4net.Layout;

using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Mechanical;
using Autodesk.Revit.DB.Electrical;
using Autodesk.Revit.DB.Events;


using static log4net.Appender.RollingFileAppender;
using System.Windows.Media;
using Autodesk.Revit.Exceptions;
using System.Windows.Automation;
#endregion

namespace RevitTCPServerPlugin
{
	public partial class Command_GInfo : IExternalCommand
	{
		/// <summary>
		/// Starts at -1; it is public, so code outside the class can read or overwrite it.
		/// </summary>
		public int idcurrent_CID = -1;
		/// <summary>
		/// Created empty with the command object, so each new instance starts with no entries.
		/// </summary>
		private List<LevelView> viewsWithLevels = new List<LevelView>();
		private List<String> defaultRoomParams = new List<string>();
		private List<String> defaultDoorParams = new List<string>();
		private List<String> defaultWindowParams = new List<string>();
		private List<String> defaultEquipmentParams = new List<string>();
		private List<String> defaultFloorParams = new List<string>();
		private List<String> defaultLevelParams = new List<string>();
		private List<String> defaultStairParams = new List<string>();
		private List<String> defaultRoofParams = new List<string>();
		private List<String> defaultWallParams = new List<string>();
		private List<String> defaultFaceWallParams = new List<string>();
		private List<String> defaultCustomWallParams = new List<string>();
		private List<String> defaultPhaseParams = new List<string>();
		private List<String> defaultDesignOptionParams = new List<string>();
		private List<String> defaultProjectParams = new List<string>();		
		private List<String> defaultAreaParams = new List<string>();
		private List<String> defaultCustomParams = new List<string>();
		private List<String> defaultMaterialParams = new List<string>();
		private List<String> defaultMEPRoomParams = new List<string>();
		private List<String> defaultMEPSystemParams = new List<string>();
		private List<String> defaultMullionParams = new List<string>();
		private List<String> defaultFacadeElementParams = new List<string>();
		private List<String> defaultCurtainSystemParams = new List<string>();

		/// <summary>
		/// These lists are empty until filled elsewhere in the class.
		/// </summary>
		private List<String> doorProps = new List<string>();
		private List<String> windowProps = new List<string>();
		private List<String> stairsProps = new List<string>();
		private List<String> furnitureProps = new List<string>();
		private List<String> otherProps = new List<string>();
		private List<String> roomProps = new List<string>();
		private List<String> wallProps = new List<string>();
		private List<String> faceWallProps = new List<string>();
		private List<String> customWallProps = new List<string>();
		private List<String> projectProps = new List<string>();
		private List<String> floorProps = new List<string>();
		private List<String> levelProps = new List<string>();
		private List<String> roofProps = new List<string>();
		private List<String> phaseProps = new List<string>();
		private List<String> designOptionProps = new List<string>();
		private List<String> areaProps = new List<string>();
		private List<String> customProps = new List<string>();
		private List<String> materialProps = new List<string>();
		private List<String> mepRoomProps = new List<string>();
		private List<String> mepSystemProps = new List<string>();
		private List<String> mepSystemProps2 = new List<string>();
		private List<String> mepSystemProps3 = new List<string>();
		private List<String> mullionProps = new List<string>();
		private List<String> facadeElementProps = new List<string>();
		private List<String> curtainSystemProps = new List<string>();
		/// <summary>
		/// Holds the 26 uppercase letters in order, so letterstring[0] is 'A' and letterstring[25]
		/// is 'Z'; an index of 26 or more throws IndexOutOfRangeException.
		/// </summary>
		private string letterstring = "ABCDEFGHIJKLMNOPQRSTUVWXYZ";

		private List<int> m_selectedElementIDs = new List<int>();
		/// <summary>
		/// Starts at -1000000, a different start value from the -1 used by idcurrent_CID.
		/// </summary>
		private int m_currentBuildingID = -1000000;
		private List<Autodesk.Revit.DB.Area> m_allAreas = new List<Autodesk.Revit.DB.Area>();
		/// <summary>
		/// Transform.Identity maps every point to itself, so applying this transform changes
		/// nothing until another transform is assigned.
		/// </summary>
		private Autodesk.Revit.DB.Transform m_globalTransform = Autodesk.Revit.DB.Transform.Identity;
		

		/// <summary>
		/// Maps an int key to a list of ints; each list must be created before adding to it, and
		/// Add with a key already present throws ArgumentException.
		/// </summary>
		Dictionary<int, List<int>> hostingDict = new Dictionary<int, List<int>>();

		/// <summary>
		/// These are the Win32 GetWindowLong/SetWindowLong index values; the negative offsets
		/// select system window data, not extra window bytes.
		/// </summary>
		public enum GWL
		{
			GWL_WNDPROC = (-4),
			GWL_HINSTANCE = (-6),
			GWL_HWNDPARENT = (-8),
			GWL_STYLE = (-16),
			GWL_EXSTYLE = (-20),
			GWL_USERDATA = (-21),
			GWL_ID = (-12)
		}

		/// <summary>
		/// Matches the callback shape of EnumWindows and EnumChildWindows: return true to keep
		/// enumerating, false to stop.
		/// </summary>
		public delegate bool EnumWindowProc(IntPtr hWnd, IntPtr parameter);

		/// <summary>
		/// Win32 SetWindowPos insert-after handles: -1 places the window above all non-topmost
		/// windows, -2 removes topmost status, 0 moves it to the top and 1 moves it to the bottom.
		/// </summary>
		static readonly IntPtr HWND_TOPMOST = new IntPtr(-1);
		static readonly IntPtr HWND_NOTOPMOST = new IntPtr(-2);
		static readonly IntPtr HWND_TOP = new IntPtr(0);
		static readonly IntPtr HWND_BOTTOM = new IntPtr(1);

		/// <summary>
		/// Sequential layout keeps the fields in their declared order when the struct is marshaled
		/// to native code.
		/// </summary>
		[StructLayout(LayoutKind.Sequential)]
		public struct WINDOWPLACEMENT
		{
			/// <summary>
			/// The length of the structure, in bytes. 
			/// Before calling the GetWindowPlacement or SetWindowPlacement functions, set this member to sizeof(WINDOWPLACEMENT).
			/// <para>
			/// GetWindowPlacement and SetWindowPlacement fail if this member is not set correctly.
			/// </para>
			/// </summary>
			public int length;

			/// <summary>
			/// Specifies flags that control the position of the minimized window and the method by which the window is restored.
			/// </summary>
			public int flags;

			/// <summary>
			/// The current show state of the window.
			/// </summary>
			public int showCmd;

			/// <summary>
			/// The coordinates of the window's upper-left corner when the window is minimized.
			/// </summary>
			public System.Drawing.Point ptMinPosition;

			/// <summary>
			/// The coordinates of the window's upper-left corner when the window is maximized.
			/// </summary>
			public System.Drawing.Point ptMaxPosition;

			/// <summary>
			/// The window's coordinates when the window is in the restored position.
			/// </summary>
			public System.Drawing.Rectangle rcNormalPosition;

			/// <summary>
			/// Gets the default (empty) value.
			/// </summary>
			public static WINDOWPLACEMENT Default
			{
				// A new struct has all fields set to zero, so only length needs setting; each read
				// returns a new copy, and changing it does not affect later reads.
				get
				{
					WINDOWPLACEMENT result = new WINDOWPLACEMENT();
					result.length = Marshal.SizeOf(result);
					return result;
				}
			}
		}

		/// <summary>
		/// Has the same signature as EnumWindowProc.
		/// </summary>
		public delegate bool Win32Callback(IntPtr hwnd, IntPtr lParam);

		

	}
}
