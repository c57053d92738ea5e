/*
 * Holds the process-wide static state of the plugin's partial class: TCP server settings, Revit
 * handles, busy and command slots, logging, window and UI automation handles, per-category
 * parameter lists, and identifier strings. It also defines the enums, Win32 interop shapes and
 * supported command names used elsewhere in the class. After the class come three helper types.
 * CustomFilter turns a SelectOptions object into lists of category ids, element types, levels and
 * parameter names, then accepts or rejects each element Revit offers during a pick. DefaultFilter
 * accepts everything, and DefaultFailuresProcessor logs failures and lets the transaction
 * continue.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.Attributes;
using System.Runtime.InteropServices;
using System.Windows.Automation;
using RevitObjects;
using System.Windows;
using System.Data.SqlClient;
using Autodesk.Revit.UI.Selection;
using log4net;
using log4net.Appender;
using log4net.Core;
using log4net.Layout;
using log4net.Filter;
using Autodesk.Revit.Exceptions;
using log4net.Repository.Hierarchy;
using System.Reflection;
using System.Windows.Media;
using View = Autodesk.Revit.DB.View;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
         /// <summary>
         /// Both capitalised and lower-case forms of the English and German labels are listed, so a
         /// caller matching against this list needs no case folding for these entries.
         /// </summary>
         public static List<string> InSessionNames = new List<string> {"<In-Session>","<in-session>", "<In Sitzung>", "<in-sitzung>" };
         /// <summary>
         /// The value is in meters, so code working in Revit internal units has to convert it
         /// before use.
         /// </summary>
         public static double stampWidthDefaultInMeters = 2.0;
        public static bool isStampMode = false;
        public static string defaultUserParam = "QwEr34TzUiOp1377";
        public static int defaultPictureExportSize = 256;

        /// <summary>
        /// These are static, so a single busy flag, pending command and result object are shared by
        /// the whole class. Whatever sets isBusy is responsible for clearing it again.
        /// </summary>
        public static bool isBusy = false;
        public static RevitCommand command = null;
        public static RevitObjects.RevitObjects result = null;

       /// <summary>
       /// These automation elements start as null and stay null until code elsewhere in the class
       /// looks them up and caches them.
       /// </summary>
       private static AutomationElement m_mainWndFromHandle = null;
        private static AutomationElement m_ribbonWnd = null;
        private static bool m_repeatIt = false;



        public static bool isRunning = false;
        public static UIApplication revit = null;
         private static AutomationElement desktopWindow = null;

         public static bool windowCloserIsActive = false;
         public static bool warningWindowCloserIsActive = false;
         public static bool errorCloserIsActive = false;

        public static UIControlledApplication m_revit = null;

        /// <summary>
        /// Default listening port, used unless something else assigns a different value before the
        /// server starts.
        /// </summary>
        public static int portNumber = 3000;
        /// <summary>
        /// Default version and flavour strings, in effect until other code in the class overwrites
        /// them.
        /// </summary>
        public static string pluginVersion = "2012.0.0.0";
        public static string revitVersion = "2012";
        public static string revitBuild = "2012.0.0.0";
        public static string revitFlavour = "Architecture";
        public static TcpServer revitServer = null;
        public static System.Net.Sockets.Socket globalClient = null;
        public static bool isCompleted = false;
        public static int maxRound = 18000;



        public static bool canAcceptCommands = false;
        public static bool isMetric = true;
        public static IAsyncResult res = null;

        /// <summary>
        /// Collects modified element ids grouped per document. It starts empty and is never
        /// replaced, only filled.
        /// </summary>
        public static List<ModifiedElementsPerDocument> modifiedElementIdsPerDocumentContainers = new List<ModifiedElementsPerDocument>();
        

        /// <summary>
        /// The logger is named after the declaring type: GetCurrentMethod inside a static field
        /// initializer refers to the type initializer of this class.
        /// </summary>
        private static readonly ILog tcpServerLog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType);
        private static RollingFileAppender tcpServerLogFile = null;
        public static string tcpServerLogFilePath = "";

        public static PushButton button_gInfo;
        public static bool pending = false;

        /// <summary>
        /// These enums take their integer values from declaration order, starting at 0. Reordering
        /// or inserting members changes any value that has been cast to int or stored.
        /// </summary>
        public enum CommandModus
        {
            Application,
            BothApplicationAndDocument,
            Document
        }
        public enum ViewPlanPreference
        {
            UseAny,
            UseMuM,
            UseIndependent,
            UseDependent
        }
        public enum ViewStandard
        {
            Projection,
            Cut
        }
        public enum HorizontalAlignment
        {
            Left,
            Center,
            Right
        }
        public enum VerticalAlignment
        {
            Top,
            Center,
            Bottom
        }

        public enum PolygonInterSectionMode
        {
            Union,
            Addition,
            Subtraction,
            AndFilter
        }

        public enum AlignMent
        {
            Left ,
            Right,
            Top,
            Bottom
        }

        public enum ViewMode
        {
            Unknown,
            NotPresent,
            PresentButNotOpened,
            BothPresentAndOpened
        }

        /// <summary>
        /// Invalid sits in the middle rather than at either end, so its integer value is 11, not 0
        /// or the highest value.
        /// </summary>
        public enum CriteriaFilterType
        {
            DoesNotEndWith,
            DoesNotBeginWith,
            BeginsWith,
            DoesNotContain,
            LessThanOrEqual,
            LessThan,
            GreaterThanOrEqual,
            GreaterThan,
            NotEqual,
            Equal,
            HasParam,
            Invalid,
            EndsWith,
            Contains
        }

        public enum JoinModus
        {
            TypeA,
            TypeB,
            TypeC,
            Gehrung,
            Kein
        }

        public enum LayerFunction
        {
            None,
            Structure,
            Substrate,
            Insulation,
            Finish1,
            Finish2,
            Membrane,
            StructuralDeck
        }

        /// <summary>
        /// Default command mode and status values. A sync status of -1 means no sync status has
        /// been set yet.
        /// </summary>
        public static CommandModus commandModus = CommandModus.Application;
        public static int currentSyncStatus = -1;
        public static int currentCADshotStatus = 0;
        public static StringBuilder commandBuilder = null;
        private static Document document = null;
        /// <summary>
        /// Starts empty and is filled at runtime. A lookup with an unknown key throws unless
        /// TryGetValue or ContainsKey is used.
        /// </summary>
        public static Dictionary<String, BuiltInCategory> typeToCategoryDict = new Dictionary<String, BuiltInCategory>();
        public static List<RevitElementToBeChangedOrShown> elementsWithErrors = new List<RevitElementToBeChangedOrShown>();
        public static Dictionary<string, List<IntPtr>> windowHandlesPerDocument = new Dictionary<string, List<IntPtr>>();
        public static List<ErrorMessage> errorMessages = new List<ErrorMessage>();
        public static List<String> openFiles = new List<String>();

        #region Window staff

        /// <summary>
        /// Matches the shape of the Win32 EnumWindows callback: it receives one window handle and
        /// the caller's parameter, and returns false to stop the enumeration.
        /// </summary>
        public delegate bool EnumWindowProc(IntPtr hWnd, IntPtr parameter);


        #endregion


        public delegate bool Win32Callback(
        IntPtr hwnd,
        IntPtr lParam);

        /// <summary>
        /// Sequential layout keeps the four 32-bit fields in the order of the Win32 RECT structure,
        /// so it can be marshalled directly to and from native window calls.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        internal struct RECT
        {
            public Int32 Left;
            public Int32 Top;
            public Int32 Right;
            public Int32 Bottom;
        }

        // manual addition of all the known features
        static List<String> featureList = new List<string> {"GET_INFO","LIST_DOCUMENTS","OPEN_FILE","SAVE_FILE","SYNC_FROM_REVIT_TO_DATABASE",
  "SYNC_FROM_DATABASE_TO_REVIT","SHOW_ELEMENTS","CAD_OBJECT_LINK","GET_TREE","GET_LICENSE_MODE","LIST_CHANGED_OBJECTS",
  "SET_ACTIVE_DOCUMENT","CLOSE_FILE_WITH_SAVING","CLOSE_FILE_WITHOUT_SAVING","SAVE_IMAGE_FILE","DISPLAY_DATA_IN_REVIT","DELETE_DIAGRAMS_IN_REVIT",
  "SHOW_ELEMENTS_AND_BLINK","UDL_SYNC_FROM_REVIT_TO_DATABASE",
  "GET_AVAILABLE_EXTERNAL_PARAMS_PER_CATEGORY",
  "GET_ELEMENTS_BY_TYPE","CHECK_ELEMENT_EXISTENCE",
  "GET_PARAMETERNAMES_PER_OBJECT_LINK",
  "GET_FURNITURE_EQUIPMENT_BY_USER_PARAM",
  "GET_SIMILAR_OBJECTS","GET_ELEMENTS_BY_RECTANGULAR_SELECTION",
  "GET_WINDOWS_AND_DOORS_BY_ROOM","GET_INVENTORY_BY_ROOM",
  "GET_LAST_SYNC_TO_REVIT_LOG",
  "GET_LAST_SYNC_FROM_REVIT_LOG",
  "GET_TYPENAMES_PER_OBJECT_LINK",
  "GET_CLASSNAME","GET_CLASSNAME_BY_ID","GET_TYPENAME","GET_CATEGORYNAME",
  "DRAW_INFO_BOXES","DRAW_COLOR_SCHEME","UNDO_COLOR_SCHEME","UNDO_INFO_BOXES",
  "EXPORT_DWF","EXPORT_DXF","EXPORT_JPG","GET_WALL_AREAS","OPEN_FILE_HIDDEN",
  "GET_WALL_TYPES","WRITE_REPORT","GET_REPORT","GET_FLOOR_TYPES","GET_ROOF_TYPES","GET_CEILING_TYPES","GET_BUILDINGPAD_TYPES",
  "GET_ROOM_ROOF_REPORT","CREATE_MUM_VIEW","DELETE_MUM_VIEW","ACTIVATE_MUM_VIEW","GET_LEGEND_HANDLES",
  "UNSELECT_ELEMENTS","GET_CURRENT_VIEW_TYPE","SELECT_ELEMENTS","GET_CURRENT_SCALE","SET_CURRENT_SCALE",
  "PICK_LEGEND_WIDTH","PICK_LEGEND_HEIGHT","PICK_LEGEND","ADJUST_LEGEND_ORIGIN","CLEAR_LEGEND_ORIGIN","SHOW_REVIT_WINDOW","KILLREVIT",
  "TILE_REVIT_WINDOWS","ZOOM_REVIT_WINDOWS","DRAW_LINE_IN_VIEW","DELETE_ELEMENTS","GET_VIEW_HANDLES","ADJUST_STAMP_LEGEND_ORIGIN",
  "CLEAR_STAMP_LEGEND_ORIGIN","ADJUST_STAMP_ORIGIN","CLEAR_STAMP_ORIGIN","CREATE_STAMPS","DELETE_STAMPS","SAVE_ELEMENT_PICS","GET_CATEGORIES_BY_CADOBJECT_OR_FILTER",
  "IS_VALID_PARAMETERNAME","IS_PARAMETER_DEFINITION_ALREADY_PRESENT","ADD_PARAMETER_DEFINITIONS",
  "GET_SHARED_PARAMETER_PATH","SET_SHARED_PARAMETER_PATH","GET_CATEGORY_INFO","EXPORT_ROOMPLAN",
  "SET_VIEW_PLAN","GET_VIEW_PLANS_WITH_ROOMS","SET_THIN_LINES","GET_THIN_LINES","GET_FILE_STATUS","GET_FILE_WORKSHARING_STATUS","GET_FILE_OPENING_STATUS",
  "CAN_FILE_BE_OPENED_BY_CURRENT_REVIT","EXPORT_PDF","CAN_EXPORT_PDF",
  "LIST_VIEWS","LIST_PLANS","GET_ALL_ELEMENTS"};


        // set of values for generating CAD colors from indices:
public static Dictionary<int, Triple> acadColorDict = new Dictionary<int, Triple>();

// are logging data written at all?
private static bool logAtAll = true;

        #region Topmost procedures

        /// <summary>
        /// These are the special window handles that SetWindowPos accepts for z-order placement: -1
        /// means topmost, -2 not topmost, 0 top and 1 bottom.
        /// </summary>
        static readonly IntPtr HWND_TOPMOST = new IntPtr(-1);
        static readonly IntPtr HWND_NOTOPMOST = new IntPtr(-2);
        static readonly IntPtr HWND_TOP = new IntPtr(0);
        static readonly IntPtr HWND_BOTTOM = new IntPtr(1);

        #endregion

        #region EXTERNAL COMMAND INTERFACE

        /// <summary>
        /// One default parameter-name list per element group. All of them start empty, so they hold
        /// names only after code elsewhere in the class fills them.
        /// </summary>
        private static List<String> defaultRoomParams = new List<String>();
        private static List<String> defaultDoorParams = new List<String>();
        private static List<String> defaultWindowParams = new List<String>();
        private static List<String> defaultEquipmentParams = new List<String>();
        private static List<String> defaultFloorParams = new List<String>();
        private static List<String> defaultLevelParams = new List<String>();
        private static List<String> defaultStairParams = new List<String>();
        private static List<String> defaultRoofParams = new List<String>();
        private static List<String> defaultWallParams = new List<String>();
        private static List<String> defaultPhaseParams = new List<String>();
        private static List<String> defaultDesignOptionParams = new List<String>();
        private static List<String> defaultProjectParams = new List<String>();
        private static List<String> defaultAreaParams = new List<String>();
        private static List<String> defaultCustomParams = new List<String>();
        private static List<String> defaultMaterialParams = new List<String>();
        private static List<String> defaultMEPRoomParams = new List<String>();
        private static List<String> defaultMEPSystemParams = new List<String>();


        #region privat elements




        private static List<String>
            doorProps = new List<String>();

        private static List<String> windowProps = new List<String>();
        private static List<String> stairsProps = new List<String>();
        private static List<String> furnitureProps = new List<String>();
        private static List<String> otherProps = new List<String>();
        private static List<String>
            roomProps = new List<String>();

        private static List<String>
            wallProps = new List<String>();

        private static List<String> projectProps = new List<String>();
        private static List<String>
            floorProps = new List<String>();

        private static List<String>
            levelProps = new List<String>();

        private static List<String> roofProps = new List<String>();
        private static List<String> phaseProps = new List<String>();
        private static List<String> designOptionProps = new List<String>();
        private static List<String> areaProps = new List<String>();
        private static List<String> customProps = new List<String>();
        private static List<String> materialProps = new List<String>();
        private static List<String> mepRoomProps = new List<String>();
        private static List<String> mepSystemProps = new List<String>(),
                                    mepSystemProps2 = new List<String>(),
                                    mepSystemProps3 = new List<String>();



        private static List<LevelView> viewsWithLevels = new List<LevelView>();



        /// <summary>
        /// Vendor and application identifiers kept as plain strings alongside the schema
        /// identifiers below.
        /// </summary>
        public static string vendorID = "DRARELIO";
        public static string applicationID = "8A682A68-58A4-41db-A1B2-13C3F099CBD9";
        /// <summary>
        /// The identifiers come in sets of a GUID, a schema name and a field name, one set per kind
        /// of tagged data. Code reading the data back must use the same values it was written with.
        /// </summary>
        public static string curveTextSchemaGUID = "E9DC7EA9-D85D-431E-B96C-A58D78BC73E9";
        public static string schemaNameCurveTextParts = "GInfoTag";
        public static string fieldNameTextNoteTypeID = "GInfoTargetElementID";
        public static string roleSchemaGUID = "DEA9067D-2B50-4314-8287-A24116803523";
        public static string schemaNameRole = "GInfoRole";
        public static string fieldNameRoleString = "GInfoRoleString";
        public static string report = "THEMATIC_REPORT";
        public static string overridden = "OVERRIDDEN";
        public static string legend = "LEGEND";
        public static string stampLegend = "STAMP_LEGEND";
        public static string stamp = "STAMP";

        public static string overrideSchemaGUID = "E7DD6C77-B3BB-4EC8-B74A-806D0EA604F1";
        public static string schemaNameOverride = "GInfoOverride";
        public static string fieldNameOverrideList = "GInfoOverrideList";

        public static string legendPointSchemaGUID = "1902D028-3E28-4990-AF17-7C1B1D383B71";
        public static string schemaNameLegendPoint = "GInfoLegendPoint";
        public static string fieldNameLegendPoint = "GInfoLegendPointCoords";

        public static string stampInsertPointSchemaGUID = "56F8907D-81E5-4D40-89D9-E154F24A5F7D";
        public static string schemaNameStampInsertPoint = "GInfoStampInsertPoint";
        public static string fieldNameStampInsertPoint = "GInfoStampInsertPointCoords";

        public static string stampLegendPointSchemaGUID = "BC550DE9-2401-4000-AC13-3CFC634E4A51";
        public static string schemaNameStampLegendPoint = "GInfoStampLegendPoint";
        public static string fieldNameStampLegendPoint = "GInfoStampLegendPointCoords";

        public static string stampInsertPointPerViewSchemaGUID = "1B9D3E51-ECEE-47BC-A013-18499D8A09B7";
        public static string schemaNameStampInsertPointPerView = "GInfoStampInsertPointPerView";
        public static string fieldNameStampInsertPointPerView = "GInfoStampInsertPointPerViewCoords";


        public static string propertiesForLabelFamiliesSchemaGUID = "FD4041C8-C7E6-42AC-921E-BF8323F8ACAE";
        public static string schemaNameGInfoPropertiesForLabelFamilies = "GInfoPropertiesForLabelFamilies";
        public static string fieldNameGInfoPropertiesForLabelFamilies = "GInfoPropertiesForLabelFamiliesDictionary";
        #endregion

        #endregion

    }

        /// <summary>
        /// Pairs a Revit element with the CAD object string it was matched to. The alternative
        /// string starts empty until someone assigns it.
        /// </summary>
        public class ElementCadObjectContainer
        {
            public Element element;
            public string cadObject = "";
            public string cadObjectAlternative = "";

            /// <summary>
            /// Only the primary CAD object is set here, so cadObjectAlternative stays "" unless it
            /// is assigned afterwards.
            /// </summary>
            public ElementCadObjectContainer(Element element, string cadObject)
            {
                this.element = element;
                this.cadObject = cadObject;
            }
        };

        #region filter

        /// <summary>
        /// Selection filter built from SelectOptions. SetOptions fills the category id, type, level
        /// and parameter lists, and AllowElement checks elements against them. Because SetOptions
        /// only appends, calling it twice on one instance merges both option sets.
        /// </summary>
        public class CustomFilter : ISelectionFilter
        {
            private bool negate = false;
            private List<int> bics = new List<int>();
            private List<System.Type> types = new List<Type>();
            private List<int> levels = new List<int>();
            private List<string> parameters = new List<string>();

            /// <summary>
            /// Level and parameter entries count toward this check, but AllowElement itself
            /// compares only the category ids and types.
            /// </summary>
            private bool HasFiltersAtAll()
            {
                return (bics.Count > 0|| types.Count > 0 || levels.Count > 0 || parameters.Count > 0);
            }
            
            /// <summary>
            /// Each ObjectFilter entry is parsed into a class name, a category name, or both. For
            /// example, "Wall(Walls)" gives class "Wall" and category "OST_Walls".
            /// </summary>
            public void SetOptions(SelectOptions op, bool negate)
            {
                this.negate = negate;
                if (op.ObjectFilter != null)
                {

                    foreach (String ss in op.ObjectFilter)
                    {
                        // Entries with this prefix bypass the local parsing: the helper maps them
                        // to types and category ids directly, and continue skips the rest of the
                        // loop.
                        if (ss.StartsWith("REVITDB"))
                        {
                            List<System.Type> tps = new List<Type>();
                            List<int> bis = new List<int>();
                            RevitTCPServerPlugin.GetTypeAndCategoryStringByCADobjectType(ss, out tps, out bis);
                            types.AddRange(tps);
                            bics.AddRange(bis);
                            continue;
                        }
                        String rvtClass = "";
                        String rvtCategory = "";
                        if (ss != "")
                        {

                            // When there is an opening parenthesis but no closing one, only the
                            // class name before "(" is taken and no category is set.
                            int pos1 = ss.IndexOf("(");
                            int pos2 = ss.IndexOf(")");
                            if (pos1 > -1)
                            {
                                rvtClass = ss.Substring(0, pos1);
                                if (pos2 > -1)
                                    rvtCategory = "OST_" + (ss.Substring(pos1 + 1, pos2 - pos1 - 1));
                            }
                            else
                            {
                                // For a bare name, the category interpretation wins when one
                                // exists. "Doors" becomes "OST_Doors" if that resolves, and
                                // otherwise "Doors" is treated as a class name.
                                BuiltInCategory cat = RevitTCPServerPlugin.GetBuiltInCategoryByName("OST_" + ss);
                                if (cat == BuiltInCategory.INVALID)
                                    rvtClass = ss;
                                else
                                    rvtCategory = "OST_" + ss;
                            }
                        }
                        else if(!negate)
                        {
                            // An empty entry in non-negated mode means "everything": every
                            // category id except INVALID is added, together with the Room
                            // equivalent type. In negated mode an empty entry adds nothing.
                            foreach (BuiltInCategory bic in Enum.GetValues(typeof(BuiltInCategory)))
                            {
                                if (bic != BuiltInCategory.INVALID)
                                    bics.Add((int)bic);
                            }
                            types.Add(RevitTCPServerPlugin.GetEquivalentType(typeof(Autodesk.Revit.DB.Architecture.Room)));
                        }

                        if (rvtClass != "")
                        {
                            Type tp = null;
                            Assembly a = Assembly.GetAssembly(typeof(Autodesk.Revit.DB.Architecture.Room));
                            tp = RevitTCPServerPlugin.GetTypeBySimpleName(a, rvtClass);
                            if (tp != null)
                                types.Add(tp);
                        }

                        // Stairs get two extra types, Element and Stairs, in addition to the
                        // category id, so elements whose runtime type is either one pass the type
                        // test.
                        if (rvtCategory.StartsWith("OST_"))
                        {
                            if (rvtCategory == "OST_Stairs")
                            {
                                types.Add(typeof(Element));
                                types.Add(typeof(Autodesk.Revit.DB.Architecture.Stairs));
                            }
                            BuiltInCategory bic = RevitTCPServerPlugin.GetBuiltInCategoryByName(rvtCategory);
                            if (bic != BuiltInCategory.INVALID)
                                bics.Add((int)bic);
                        }
                    }
                }
                // Layer filter entries are parsed as integers. A non-numeric entry makes
                // Convert.ToInt32 throw a FormatException, which leaves SetOptions with only the
                // entries added so far.
                if (op.LayerFilter != null)
                {
                    foreach (String layer in op.LayerFilter)
                    {
                        levels.Add(Convert.ToInt32(layer));
                    }
                }
                // Parameter names are stored unchanged.
                if (op.ParameterFilter != null)
                {
                    foreach (string p in op.ParameterFilter)
                        parameters.Add(p);
                }
            }

            /// <summary>
            /// Decides whether an element may be picked. If no filter is set, the result is
            /// !negate. An element without a category is allowed only in negated mode. Otherwise
            /// the element's category id and runtime type are checked against the lists.
            /// </summary>
            public bool AllowElement(Element elem)
            {
                if (HasFiltersAtAll())
                {
                    if(elem.Category != null)
                    {
                        bool bicOK = false;
                        bool typeOK = false;
                        bool categoryIsNotNull = true;
                        // In negated mode this flag becomes false, so it adds nothing to the OR
                        // expression below. In normal mode it stays true and adds nothing to the
                        // AND.
                        if(negate)
                            categoryIsNotNull = false;

                        // An empty list counts as a match, so when only types are given, any
                        // category passes.
                        if (bics.Count == 0)
                            bicOK = true;
                        else if ((bics.IndexOf(elem.Category.Id.IntegerValue)) > (-1))
                            bicOK = true;

                        if (types.Count == 0)
                            typeOK = true;
                        else
                        {
                            Type t = elem.GetType();
                            if (types.IndexOf(t) > -1)
                                typeOK = true;
                        }

                        // In negated mode, only non-empty lists can exclude an element. For
                        // example, with bics = {walls} and no types, a wall returns !(false ||
                        // true || false) = false, and a door returns true.
                        if (negate)
                            return (!((types.Count > 0 && typeOK) || (bics.Count > 0 && bicOK) || categoryIsNotNull));

                        return (typeOK && bicOK && categoryIsNotNull);
                    }

                    // Reached only for elements without a category: they are rejected normally and
                    // accepted when negated.
                    return negate;

                }
                // With no filter data at all, a normal filter accepts every element and a negated
                // one rejects every element.
                return (!negate);
            }

            /// <summary>
            /// Always false, so picks that need a reference rather than a whole element find
            /// nothing acceptable under this filter.
            /// </summary>
            public bool AllowReference(Reference reference, XYZ position)
            {
                return false;
            }
        }

        /// <summary>
        /// Accepts every element and every reference, for picks that should not be restricted.
        /// </summary>
        public class DefaultFilter : ISelectionFilter
        {

            public bool AllowElement(Element elem)
            {
               return true;
            }

            public bool AllowReference(Reference reference, XYZ position)
            {
                return true;
            }
        }

        #endregion

        #region failures

        /// <summary>
        /// Failure processor that only logs. It resolves nothing and tells Revit to continue.
        /// </summary>
        public class DefaultFailuresProcessor : Autodesk.Revit.DB.IFailuresProcessor
        {
            /// <summary>
            /// Logs only when both the document and its path are non-null, so a null document is
            /// skipped without an exception.
            /// </summary>
            public void Dismiss(Document document)
            {
                if( ((document != null)) && (document.PathName != null) )
                    RevitTCPServerPlugin.Log("Executing DefaultFailuresProcessor, doc: " + document.PathName);
            }
            /// <summary>
            /// The accessor is passed to the class's logging overload, and Continue is returned so
            /// failure processing goes on with whatever Revit does next.
            /// </summary>
            public FailureProcessingResult ProcessFailures(FailuresAccessor failuresAccessor)
            {
                RevitTCPServerPlugin.Log(failuresAccessor);
                return FailureProcessingResult.Continue;
            }
        }

        #endregion

}
