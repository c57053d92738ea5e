// Stand-in for the Revit API enumerations (see Types.cs). Category values that the plug-in compares as
// raw integers carry those integers; the others are distinct negative numbers.
namespace Autodesk.Revit.DB
{
    /// <summary>
    /// Holds only a small subset of Revit's categories, so a Revit category integer with no member
    /// here casts to an unnamed value.
    /// </summary>
    public enum BuiltInCategory
    {
        INVALID = -1,
        OST_Areas = -2100001,
        OST_Casework = -2100002,
        OST_Ceilings = -2100003,
        OST_CurtaSystem = -2100004,
        OST_CurtainWallMullions = -2100005,
        OST_CurtainWallPanels = -2100006,
        OST_CurtainWalls = -2100007,
        OST_DesignOptions = -2100008,
        OST_DetailComponents = -2100009,
        OST_Doors = -2000023,
        OST_DuctAccessory = -2100010,
        OST_DuctCurves = -2100011,
        OST_DuctFitting = -2100012,
        OST_DuctSystem = -2100013,
        OST_DuctTerminal = -2100014,
        OST_Electrical = -2100015,
        OST_ElectricalCircuit = -2100016,
        OST_ElectricalEquipment = -2100017,
        OST_ElectricalFixtures = -2100018,
        OST_Entourage = -2100019,
        OST_FabricationHangers = -2100020,
        OST_Floors = -2100021,
        OST_Furniture = -2100022,
        OST_FurnitureSystems = -2100023,
        OST_GenericAnnotation = -2100024,
        OST_GenericModel = -2100025,
        OST_IOSDetailGroups = -2100026,
        OST_Levels = -2100027,
        OST_LightingDevices = -2100028,
        OST_LightingFixtures = -2100029,
        OST_Lines = -2100030,
        OST_MEPSpaces = -2100031,
        OST_Materials = -2100032,
        OST_MechanicalEquipment = -2100033,
        OST_Phases = -2100034,
        OST_PipeAccessory = -2100035,
        OST_PipeCurves = -2100036,
        OST_PipeFitting = -2100037,
        OST_PipingSystem = -2100038,
        OST_Planting = -2100039,
        OST_PlumbingFixtures = -2100040,
        OST_ProjectInformation = -2100041,
        OST_RasterImages = -2100042,
        OST_Roofs = -2100043,
        OST_Rooms = -2100044,
        OST_RvtLinks = -2100045,
        OST_SpecialityEquipment = -2100046,
        OST_Stairs = -2000120,
        OST_StairsLandings = -2100047,
        OST_StairsRailing = -2100048,
        OST_StairsRuns = -2100049,
        OST_StairsStringers = -2100050,
        OST_StructuralFraming = -2100051,
        OST_TextNotes = -2100052,
        OST_Views = -2100053,
        OST_Walls = -2000011,
        OST_Windows = -2000014,
    }
    /// <summary>
    /// Like BuiltInCategory, this is only a small subset of Revit's parameters, so an integer from
    /// Revit need not match any member here.
    /// </summary>
    public enum BuiltInParameter
    {
        ALL_MODEL_INSTANCE_COMMENTS = -1100001,
        ALL_MODEL_MARK = -1100002,
        CURVE_ELEM_LENGTH = -1100003,
        ELEM_DESIGN_OPTION_ID = -1100004,
        FAMILY_BASE_LEVEL_PARAM = -1100005,
        FAMILY_LEVEL_PARAM = -1100006,
        FILLED_REGION_FILL_PATTERN_PARAM = -1100007,
        FLOOR_ATTR_DEFAULT_THICKNESS_PARAM = -1100008,
        GENERIC_HEIGHT = -1100009,
        GENERIC_WIDTH = -1100010,
        HOST_AREA_COMPUTED = -1100011,
        HOST_ID_PARAM = -1100012,
        HOST_VOLUME_COMPUTED = -1100013,
        INSTANCE_SCHEDULE_ONLY_LEVEL_PARAM = -1100014,
        INVALID = -1,
        LEADER_OFFSET_SHEET = -1100015,
        LEVEL_IS_BUILDING_STORY = -1100016,
        LEVEL_PARAM = -1100017,
        LINE_COLOR = -1100018,
        OPTION_SET_PARAM = -1100019,
        PLAN_VIEW_RANGE = -1100020,
        PROJECT_NAME = -1100021,
        PROJECT_NUMBER = -1100022,
        PROJECT_STATUS = -1100023,
        ROOF_BASE_LEVEL_PARAM = -1100024,
        ROOF_CONSTRAINT_LEVEL_PARAM = -1100025,
        ROOM_DEPARTMENT = -1100026,
        ROOM_FINISH_BASE = -1100027,
        ROOM_FINISH_CEILING = -1100028,
        ROOM_FINISH_FLOOR = -1100029,
        ROOM_FINISH_WALL = -1100030,
        ROOM_LEVEL_ID = -1006916,
        ROOM_LOWER_OFFSET = -1100032,
        ROOM_NAME = -1100033,
        ROOM_NUMBER = -1100034,
        ROOM_OCCUPANCY = -1100035,
        ROOM_PERIMETER = -1100036,
        ROOM_PHASE_ID = -1100037,
        ROOM_UPPER_LEVEL = -1100038,
        ROOM_UPPER_OFFSET = -1100039,
        STAIRSTYPE_MINIMUM_RUN_WIDTH = -1100040,
        STAIRS_ACTUAL_NUM_RISERS = -1100041,
        STAIRS_ACTUAL_RISER_HEIGHT = -1100042,
        STAIRS_ACTUAL_TREAD_DEPTH = -1100043,
        STAIRS_ATTR_TREAD_WIDTH = -1100044,
        STAIRS_BASE_LEVEL_PARAM = -1100045,
        TEXT_ALIGN_HORZ = -1100046,
        TEXT_ALIGN_VERT = -1100047,
        TEXT_BOX_VISIBILITY = -1100048,
        TEXT_COLOR = -1100049,
        TEXT_FONT = -1100050,
        TEXT_SIZE = -1100051,
        TEXT_STYLE_BOLD = -1100052,
        TEXT_STYLE_ITALIC = -1100053,
        TEXT_STYLE_UNDERLINE = -1100054,
        TEXT_TEXT = -1100055,
        TEXT_WIDTH_SCALE = -1100056,
        VIEWER_NAME = -1100057,
        WALL_BASE_CONSTRAINT = -1100058,
        WALL_BASE_OFFSET = -1100059,
        WALL_HEIGHT_TYPE = -1100060,
        WALL_TOP_OFFSET = -1100061,
        WALL_USER_HEIGHT_PARAM = -1100062,
        WINDOW_HEIGHT = -1100063,
        WINDOW_WIDTH = -1100064,
    }
}
namespace Autodesk.Revit.DB
{
    public enum StorageType { None, Integer, Double, String, ElementId }
    public enum ParameterType { Invalid, Text, Integer, Number, Length, Area, Volume, Angle, URL, Material, YesNo, Currency, Slope, FamilyType }
    public enum UnitType { UT_Undefined = -2, UT_Length = 0, UT_Area, UT_Volume, UT_Angle }
    public enum DisplayUnitType { DUT_UNDEFINED = -2, DUT_METERS = 0, DUT_CENTIMETERS, DUT_MILLIMETERS, DUT_DECIMAL_FEET, DUT_SQUARE_METERS, DUT_CUBIC_METERS }
    public enum DisplayUnit { IMPERIAL, METRIC }
    public enum ViewType
    {
        Undefined, FloorPlan, CeilingPlan, Elevation, ThreeD, Schedule, DrawingSheet, ProjectBrowser, Report,
        DraftingView, Legend, EngineeringPlan, AreaPlan, Section, Detail, CostReport, LoadsReport, PresureLossReport,
        ColumnSchedule, PanelSchedule, Walkthrough, Rendering, Internal
    }
    public enum ViewFamily { Invalid, FloorPlan, CeilingPlan, Elevation, ThreeDimensional, Section, Drafting, Legend }
    public enum ViewDetailLevel { Undefined, Coarse, Medium, Fine }
    public enum ImageResolution { DPI_72, DPI_150, DPI_300, DPI_600 }
    public enum ZoomFitType { FitToPage, Zoom }
    public enum FitDirectionType { Horizontal, Vertical }
    public enum ExportRange { VisibleRegionOfCurrentView, CurrentView, SetOfViews }
    public enum ImageFileType { BMP, JPEGLossless, JPEGMedium, JPEGSmallest, PNG, TARGA, TIFF }
    public enum TransactionStatus { Uninitialized, Started, RolledBack, Committed, Pending, Error, Proceed }
    public enum FailureSeverity { None, Warning, Error, DocumentCorruption }
    public enum FailureProcessingResult { Continue, ProceedWithCommit, ProceedWithRollBack, WaitForUserInput }
    public enum MaterialFunctionAssignment { None, Structure, Substrate, Insulation, Finish1, Finish2, Membrane, StructuralDeck }
    public enum SpatialElementBoundaryLocation { Finish, Center, CoreBoundary, CoreCenter }
    public enum ShellLayerType { Exterior, Interior }
    public enum WallKind { Unknown = -1, Basic, Curtain, Stacked }
    public enum ExportPaperFormat { Default, ISO_A0, ISO_A1, ISO_A2, ISO_A3, ISO_A4 }
    public enum DWFImageFormat { Lossless, Lossy }
    public enum DWFImageQuality { Default, Low, Medium, High }
    public enum HorizontalTextAlignment { Left, Center, Right }
}
