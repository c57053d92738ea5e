using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using log4net;
using log4net.Appender;
using log4net.Layout;
using log4net.Repository.Hierarchy;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using RevitObjects;
using System.Linq;
using System.Diagnostics;
using Autodesk.Revit.Exceptions;
using ArgumentException = Autodesk.Revit.Exceptions.ArgumentException;
using Autodesk.Revit.ApplicationServices;
using System.Net.Sockets;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        /// <summary>
        /// Get all wall "intersections" by using the end points, returns dictionary with ids and other ids that intersect
        /// </summary>
        /// <param name="app">Revit API object</param>
        /// <param name="doc">Revit Document or Family Document object</param>
        /// <returns>Dictionary with "connections"; id: current wall id, value: list of wall ids sharing the end points</returns>
        public static Dictionary<int, List<int>> GetGlobalSideConnections(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.Document doc)
        {
            // The result inverts the end-connection map: wall A lists every key whose
            // end-connection list contains A.
            Dictionary<int, List<int>> endConnections = GetGlobalEndConnections(app, doc);
            Dictionary<int, List<int>> result = new Dictionary<int, List<int>>();
            // Every wall gets an entry, even one that appears in no end-connection list, so
            // callers can index any wall id without checking first.
            List<Wall> walls = GetElements<Wall>(app, doc);
            foreach (Wall wall in walls)
            {
                int id = wall.Id.IntegerValue;
                List<int> otherEnds = new List<int>();
                foreach (KeyValuePair<int, List<int>> con in endConnections)
                {
                    // Checking otherEnds first keeps each connecting wall id only once for this
                    // wall.
                    if (con.Value.IndexOf(id) > -1 && otherEnds.IndexOf(con.Key) == -1)
                    {
                        otherEnds.Add(con.Key);
                    }
                }
                // Dictionary.Add throws if the same wall id comes up twice in the wall list.
                result.Add(id, otherEnds);
            }
            return result;
        }


        /// <summary>
        /// Get all walls that share a boundary location of a room
        /// </summary>
        /// <param name="app">Revit API object</param>
        /// <param name="room">Revit Room object</param>
        /// <returns>List of wall ids, sharing a part of a boundary location</returns>
        public static List<int> GetTouchingWalls(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.Architecture.Room room)
        {
            List<int> touchingWallIds = new List<int>();
            bool includeAllWalls = true;
            // Boundaries are taken at the wall centre line, and free boundary faces are kept so
            // that walls bounding only part of the room are also found.
            SpatialElementBoundaryLocation bl = SpatialElementBoundaryLocation.Center;
            SpatialElementBoundaryOptions options = new SpatialElementBoundaryOptions
            {
                SpatialElementBoundaryLocation = bl,
                StoreFreeBoundaryFaces = includeAllWalls
            };
            IList<IList<BoundarySegment>> segments = room.GetBoundarySegments(options);
            // A room that is not placed or not enclosed can give no segments, and then the result
            // is an empty list.
            if (segments != null)
            {
                foreach (IList<BoundarySegment> segList in segments)
                {
                    CurveArray rmLoop = new CurveArray();
                    foreach (BoundarySegment seg in segList)
                    {
                        Element segElem = GetBoundElement(room.Document, seg);
                        // Boundary segments can come from non-wall elements such as separation
                        // lines, and those are skipped, so only wall ids are returned.
                        if (segElem != null && segElem is Wall)
                        {
                            int segElemId = segElem.Id.IntegerValue;
                            // A wall can bound the room in several segments or loops but is listed
                            // once, in the order it is first met.
                            if (touchingWallIds.IndexOf(segElemId) == -1)
                            {
                                touchingWallIds.Add(segElemId);
                            }
                        }
                    }
                }
            }
            return touchingWallIds;
        }


        /// <summary>
        /// Gets the ending type for a global point by index of a wall
        /// </summary>
        /// <param name="app">Revit API object</param>
        /// <param name="wall">Revit Wall object</param>
        /// <param name="index">Index of wall endpoint</param>
        /// <returns></returns>
        public static int GetEndingType(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.Wall wall, int index)
        {
            Autodesk.Revit.DB.LocationCurve curve = wall.Location as Autodesk.Revit.DB.LocationCurve;
            // index selects the curve end, 0 for the start and 1 for the end; the join type enum
            // is returned as its integer value.
            return (int)curve.get_JoinType(index);
        }

        /// <summary>
        /// Gets the level id at a certain elevation, -1 if no Level could be found
        /// </summary>
        /// <param name="doc">Revit Document object</param>
        /// <param name="elevation">Elevation (Z-Value)</param>
        /// <returns>Level id at elevation or -1</returns>
        public static int GetLevelAtElevation(Autodesk.Revit.DB.Document doc, double elevation)
        {
            List<Level> levels = GetLevels(doc);
            // The exact pass runs before the loose pass, so a level within 0.0001 always wins over
            // a nearer-listed level that only fits within 0.1. With levels at 10.05 and 10.0, an
            // elevation of 10.0 returns the 10.0 level, not the first one listed.
            foreach (Level level in levels)
            {
                if (isAlmostEqual(elevation, level.Elevation, 0.0001))
                {
                    return level.Id.IntegerValue;
                }
            }
            // Within each pass the first matching level in GetLevels order is returned, so two
            // levels closer together than 0.1 can both match here.
            foreach (Level level in levels)
            {
                if (isAlmostEqual(elevation, level.Elevation, 0.1))
                {
                    return level.Id.IntegerValue;
                }
            }
            // -1 is the "not found" value used by every level lookup below.
            return -1;
        }


        /// <summary>
        /// Returns an upper level
        /// </summary>
        /// <param name="app">Revit API object</param>
        /// <param name="wall">Revit FamilyInstance object (Curtain Wall)</param>
        /// <returns>Id of the Level  as int, Returns -1 if nothing is found. Can be converted into an ElementId via new ElementId(int id)</returns>
        public static int GetUpperLevel(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.FamilyInstance wall)
        {
            // A null view asks for the model bounding box; an element with no geometry gives null
            // and the method returns -1.
            BoundingBoxXYZ bb = wall.get_BoundingBox(null);
            if (bb != null)
            {
                // The top of the bounding box must lie on a level elevation, within 0.1, to find a
                // level here.
                return GetLevelAtElevation(wall.Document, bb.Max.Z);
            }
            return -1;
        }


        /// <summary>
        /// Returns an upper level
        /// </summary>
        /// <param name="app">Revit API object</param>
        /// <param name="wall">Revit FaceWall object</param>
        /// <returns>Id of the Level  as int, Returns -1 if nothing is found. Can be converted into an ElementId via new ElementId(int id)</returns>
        public static int GetUpperLevel(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.FaceWall wall)
        {
            BoundingBoxXYZ bb = wall.get_BoundingBox(null);
            if (bb != null)
            {
                return GetLevelAtElevation(wall.Document, bb.Max.Z);
            }
            return -1;
        }


        /// <summary>
        /// Returns an upper level
        /// </summary>
        /// <param name="app">Revit API object</param>
        /// <param name="wall">Revit Wall object</param>
        /// <returns>Id of the Level  as int, Returns -1 if nothing is found. Can be converted into an ElementId via new ElementId(int id)</returns>
        public static int GetUpperLevel(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.Wall wall)
        {
            // The top constraint parameter holds a level id, or the invalid id when the wall has
            // an unconnected height, which is reported as -1.
            Autodesk.Revit.DB.Parameter levelParameter = wall.get_Parameter((BuiltInParameter)BuiltInParameter.WALL_HEIGHT_TYPE);
            if (levelParameter != null)
            {
                ElementId levelId = levelParameter.AsElementId();
                if (levelId != null && levelId.IntegerValue != Autodesk.Revit.DB.ElementId.InvalidElementId.IntegerValue)
                {
                    return levelId.IntegerValue;
                }
            }
            return -1;
        }


        /// <summary>
        /// Returns a lower level
        /// </summary>
        /// <param name="app">Revit API object</param>
        /// <param name="wall">Revit FamilyInstance object (Curtain Wall)</param>
        /// <returns>Id of the Level  as int, Returns -1 if nothing is found. Can be converted into an ElementId via new ElementId(int id)</returns>
        public static int GetLowerLevel(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.FamilyInstance wall)
        {
            int levelId = -1;
            // The base level parameter is read first; the bounding box bottom is only a fallback
            // when it is missing or invalid.
            Autodesk.Revit.DB.Parameter levelParameter = wall.get_Parameter((BuiltInParameter)BuiltInParameter.FAMILY_BASE_LEVEL_PARAM);
            if (levelParameter != null)
            {
                ElementId id = levelParameter.AsElementId();
                if (id != null && id.IntegerValue != Autodesk.Revit.DB.ElementId.InvalidElementId.IntegerValue)
                {
                    levelId = id.IntegerValue;
                }
            }

            // Without a valid base level parameter, the level is matched from the bottom of the
            // bounding box, within 0.1.
            if (levelId == -1)
            {
                BoundingBoxXYZ bb = wall.get_BoundingBox(null);
                if (bb != null)
                {
                    levelId = GetLevelAtElevation(wall.Document, bb.Min.Z);
                }
            }
            return levelId;
        }


        /// <summary>
        /// Gets the lower level of an Faceed wall
        /// </summary>
        /// <param name="app">Revit API object</param>
        /// <param name="wall">Revit Faceed wall object</param>
        /// <returns>Id (int) of the level; Create a level object from it via new ElementId(int id) or return -1 if id is not valid</returns>
        public static int GetLowerLevel(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.FaceWall wall)
        {
            // The parameter is looked up by a raw built-in number; the invalid id or a missing
            // parameter gives -1.
            Autodesk.Revit.DB.Parameter levelParameter = wall.get_Parameter((BuiltInParameter)(-1001715));
            if (levelParameter != null)
            {
                ElementId levelId = levelParameter.AsElementId();
                if (levelId != null && levelId.IntegerValue != Autodesk.Revit.DB.ElementId.InvalidElementId.IntegerValue)
                {
                    return levelId.IntegerValue;
                }
            }
            return -1;
        }


        /// <summary>
        /// Gets the lower level of an In-Place wall
        /// </summary>
        /// <param name="app">Revit API object</param>
        /// <param name="wall">Revit In-Place wall object</param>
        /// <returns>Id (int) of the level; Create a level object from it via new ElementId(int id) or return -1 if id is not valid</returns>
        public static int GetLowerLevel(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.Wall wall)
        {
            // The base constraint of a wall always holds a level id; -1 means the parameter or its
            // value was absent.
            Autodesk.Revit.DB.Parameter levelParameter = wall.get_Parameter((BuiltInParameter)BuiltInParameter.WALL_BASE_CONSTRAINT);
            if (levelParameter != null)
            {
                ElementId levelId = levelParameter.AsElementId();
                if (levelId != null && levelId.IntegerValue != Autodesk.Revit.DB.ElementId.InvalidElementId.IntegerValue)
                {
                    return levelId.IntegerValue;
                }
            }
            return -1;
        }


        /// <summary>
        /// Gets the element type id of a host object
        /// </summary>
        /// <param name="app">Revit API object</param>
        /// <param name="host">Revit host object</param>
        /// <returns>Return type id as int (can be converted into ElementId via new ElementId(int id)) or -1 if an error occurred</returns>
        public static int GetElementTypeID(Autodesk.Revit.UI.UIApplication app, Autodesk.Revit.DB.HostObject host)
        {
            if (host != null)
            {
                // Elements without a type return the invalid id, so its integer value comes back
                // rather than -1.
                Autodesk.Revit.DB.ElementId typeId = host.GetTypeId();
                if (typeId != null)
                {
                    return typeId.IntegerValue;
                }
            }
            return -1;
        }


        /// <summary>
        /// Gets the build-in level parameter according to the element category, returns -1001352 (Base Level) as default value
        /// </summary>
        /// <param name="element">Revit element object</param>
        /// <returns>Build-in level parameter of the element category</returns>
        public static BuiltInParameter GetLevelParameter(Autodesk.Revit.DB.Element element)
        {
            // Categories not listed, and elements with no category, fall back to the family base
            // level parameter.
            BuiltInParameter biNumber = (BuiltInParameter)BuiltInParameter.FAMILY_BASE_LEVEL_PARAM;
            if (element.Category != null)
            {
                // Only built-in categories match a case; user categories have ids outside the enum
                // and take the default.
                BuiltInCategory biCategory = (BuiltInCategory)element.Category.Id.IntegerValue;
                switch (biCategory)
                {
                    case BuiltInCategory.OST_Walls:
                        biNumber = (BuiltInParameter)BuiltInParameter.WALL_BASE_CONSTRAINT;
                        break;
                    case BuiltInCategory.OST_Floors:
                        biNumber = (BuiltInParameter)(-1001952);
                        break;
                    case BuiltInCategory.OST_Roofs:
                        biNumber = (BuiltInParameter)(-1001708);
                        break;
                    case BuiltInCategory.OST_Stairs:
                        biNumber = (BuiltInParameter)(-1007200);
                        break;
                    case BuiltInCategory.OST_Rooms:
                    case BuiltInCategory.OST_Areas:
                    case BuiltInCategory.OST_MEPSpaces:
                        biNumber = BuiltInParameter.ROOM_LEVEL_ID;
                        break;
                    case BuiltInCategory.OST_StructuralFraming:
                        biNumber = (BuiltInParameter)(-1001383);
                        break;
                    case BuiltInCategory.OST_LightingFixtures:
                    case BuiltInCategory.OST_ElectricalFixtures:
                        biNumber = (BuiltInParameter)(-1001365);
                        break;
                    case BuiltInCategory.OST_DuctCurves:
                    case BuiltInCategory.OST_PipeCurves:
                        biNumber = (BuiltInParameter)(-1114000);
                        break;
                    case (BuiltInCategory)(-2009600):
                        biNumber = (BuiltInParameter)(-1140709);
                        break;
                    default:
                        break;
                }
            }

            return biNumber;
        }

        /// <summary>
        /// Get Revit product short name, e.g. RST for Revit Structures
        /// </summary>
        /// <returns>Product short as string, e.g. RVT for Revit</returns>
        public static string GetProductShort()
        {
            // Unknown product values fall back to "RAC", the same as value 0.
            switch ((int)m_revit.ControlledApplication.Product)
            {
                case 0:
                    return "RAC";
                case 1:
                    return "RST";
                case 2:
                    return "MEP";
                case 3:
                    return "RVT";
                default:
                    return "RAC";
            }
        }


        /// <summary>
        /// Get the Revit product details, e.g. RST for Revit Structures
        /// </summary>
        /// <returns>Product Details as string, e.g. "RST 2014"</returns>
        public static string GetProductDetails()
        {
            // The version number is appended after a space, e.g. "RST 2014"; this string also
            // names the dummy file and the program data folder.
            return GetProductShort() + " " + m_revit.ControlledApplication.VersionNumber;
        }


        public static string GetRevitProgramDataDirectory()
        {
            string revitProgramDataDirectory = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
            // For example, the common application data folder followed by "\Autodesk\RST 2014".
            revitProgramDataDirectory = revitProgramDataDirectory + "\\Autodesk\\" + GetProductDetails();
            return revitProgramDataDirectory;
        }


        public static void CloseDummyFile()
        {
            string dummyFile = GetRevitTempFilePath();
            // The document is closed before deletion, since Revit keeps an open file in use and
            // the delete would fail.
            if (documentIsAlreadyOpenedInRevit(dummyFile))
            {
                CloseFileViaUIAutomation(false);
            }
            if (File.Exists(dummyFile))
            {
                // A failed delete is logged and swallowed, so closing never throws for a locked or
                // missing file.
                try
                {
                    File.Delete(dummyFile);
                }
                catch (Exception ex)
                {
                    Log("Error", ex);
                }
            }
        }


        public static string GetDummyFilePath()
        {
            // The dummy project lives in the user's documents folder and is named after the
            // product and version, e.g. "Dummy RST 2014.rvt".
            return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Dummy " + GetProductDetails() + ".rvt");
        }


        public static void GetDummyFileCopy(string source, string destination)
        {
        }


        public static void OpenDummyFile()
        {
            string dummyFile = GetDummyFilePath();
            // Process.Start opens the .rvt through its shell file association, which starts a new
            // load; an already open file is activated instead, so it is not opened twice.
            if (!documentIsAlreadyOpenedInRevit(dummyFile))
            {
                Process.Start(dummyFile);
            }
            else
            {
                SetActiveDocument(dummyFile);
            }
        }


        public static void LogException(string text)
        {
            // The text is wrapped in an exception so it is logged at error level with an exception
            // object attached.
            tcpServerLog.Error("Error", new Exception(text));
        }

        public static void Log(Autodesk.Revit.DB.Document doc)
        {
            // A document that was never saved has an empty PathName, so this branch can still log
            // an empty path.
            if (doc != null && doc.PathName != null)
            {
                Log("Document path: " + doc.PathName);
            }
            else
            {
                Log("Document is null or pathname is empty -> not yet saved");
            }
        }

        public static void Log(Autodesk.Revit.DB.FailureMessageAccessor fma)
        {
            Log("Executing PreprocessFailures, FMA: " + fma.GetDescriptionText());
            List<ErrorElement> errorElements = new List<ErrorElement>();

            foreach (ElementId elementId in fma.GetFailingElementIds())
            {
                Log("Executing PreprocessFailures, FailingElementId: " + elementId.IntegerValue);
            }
        }


        public static void Log(Autodesk.Revit.DB.FailuresAccessor failuresAccessor)
        {
            Autodesk.Revit.DB.Document doc = failuresAccessor.GetDocument();
            if (doc != null && doc.PathName != null)
            {
                Log("Executing PreprocessFailures, doc: " + doc.PathName);
            }

            FailureSeverity failureSeverity = failuresAccessor.GetSeverity();
            Log("Executing PreprocessFailures, severity: " + failureSeverity.ToString());

            // Only error or corruption severity reads the error messages alone; any other severity
            // logs all failure messages.
            if (failureSeverity == FailureSeverity.Error || failureSeverity == FailureSeverity.DocumentCorruption)
            {
                IList<FailureMessageAccessor> fmas = failuresAccessor.GetFailureMessages(FailureSeverity.Error);
                Log("Executing PreprocessFailures, getting FailureMessageAccessors of FailureSeverity.Error, FMA count: " + fmas.Count);

                if (fmas.Count > 0)
                {
                    // The shared error message list is replaced with an empty one whenever errors
                    // are present.
                    errorMessages = new List<ErrorMessage>();
                    foreach (FailureMessageAccessor fma in fmas)
                    {
                        Log(fma);
                    }
                }
            }
            else
            {
                IList<FailureMessageAccessor> fmas = failuresAccessor.GetFailureMessages();
                Log("Executing PreprocessFailures, getting FailureMessageAccessors of FailureSeverity.Warning, FMA count: " + fmas.Count);
                foreach (FailureMessageAccessor fma in fmas)
                {
                    Log(fma);
                }
            }
        }

        public static void Log(string text)
        {
            // logAtAll only gates info output; the error paths below write through tcpServerLog
            // regardless.
            if (logAtAll)
            {
                tcpServerLog.Info(text);
            }
        }


        public static void Log(string text, Wall wall)
        {
            if (logAtAll)
            {
                Log(wall, text);
            }
        }


        /// <summary>
        /// Doesn't log since it's a type and thus not his fault when a mistake happens.
        /// Only logs the mistake then.
        /// </summary>
        /// <param name="text">Text to log</param>
        /// <param name="walltype">Wall type object which info is logged</param>
        public static void Log(string text, Autodesk.Revit.DB.WallType walltype)
        {
            // A null wall type is logged as an error whether or not logAtAll is set.
            if (walltype == null)
            {
                Log("Error", new Exception(text + " - walltype is null"));
                return;
            }
            if (logAtAll)
            {
                Log("WallType info: " + walltype.Id.IntegerValue + ", Name: " + walltype.Name + ", Width in feet: " + walltype.Width);
            }
        }


        public static void Log(Autodesk.Revit.DB.Wall wall, string text = null)
        {
            // A null wall is reported as an error only when logAtAll is set.
            if (wall == null)
            {
                if (logAtAll)
                {
                    if (text != null)
                    {
                        Log("Error", new Exception(text + " - wall is null"));
                    }
                    else
                    {
                        Log("Error", new Exception("wall is null"));
                    }
                }
            }
            else
            {
                if (text != null)
                {
                    Log(text + " - Wall info: " + wall.Id.IntegerValue + ", Name: " + wall.Name);
                }
                else
                {                    
                    Log("Wall info: " + wall.Id.IntegerValue + ", Name: " + wall.Name);
                }
            }
        }


        public static void Log(string text, Autodesk.Revit.DB.XYZ vector)
        {
            // A null vector is always logged as an error, and the text is dropped.
            if (vector == null)
            {
                Log("Error", new Exception("XYZ is null"));
                return;
            }
            Log(text + " - info: " + Format(vector, 8.0));
        }


        public static void Log(string text, double value)
        {
            if (logAtAll)
            {
                Log(text + " - " + value);
            }
        }


        public static void Log(System.Exception ex)
        {
            Log("Error", ex);
        }


        public static void Log(string text, System.Exception ex)
        {
            // Revit API exceptions carry the failing function and line, so they are logged with
            // those instead of the message and stack trace.
            Autodesk.Revit.Exceptions.ApplicationException aex = ex as Autodesk.Revit.Exceptions.ApplicationException;
            if (aex == null)
            {
                tcpServerLog.Error(text + " - " + ex.Message + " - " + ex.StackTrace, ex);
            }
            else
            {
                Autodesk.Revit.Exceptions.OperationCanceledException oex = ex as Autodesk.Revit.Exceptions.OperationCanceledException;
                // A user cancel is logged as info, but the error line below is still written for
                // it.
                if (oex != null)
                {
                    tcpServerLog.Info("Abort by user, not an exception at all.");
                }
                tcpServerLog.Error(text + " - Function: " + aex.FunctionId.Function + ", Line: " + aex.FunctionId.Line, ex);
                Autodesk.Revit.Exceptions.ArgumentException arex = ex as Autodesk.Revit.Exceptions.ArgumentException;
                // Revit argument exceptions get an extra error line naming the offending
                // parameter.
                if (arex != null)
                {
                    tcpServerLog.Error(text + " - Param: " + arex.ParamName, ex);
                }
            }
        }


        public static void Log(Socket client)
        {
            if (client != null)
            {
                // The socket handle identifies the client in the log; a null client logs nothing.
                Log("Client " + client.Handle.ToString() + " connected: " + client.Connected.ToString());
            }
        }


        public static bool IsSolidBoundary(Autodesk.Revit.DB.Element element)
        {
            // Model lines such as room separation lines bound a space without being solid; null
            // counts as not solid.
            if (element == null || element is Autodesk.Revit.DB.ModelCurve)
            {
                return false;
            }
            return true;
        }


        public static string ImageToBase64String(System.Drawing.Image image)
        {
            // JPEG is the default format.
            return ImageToBase64String(image, System.Drawing.Imaging.ImageFormat.Jpeg);
        }

        public static string ImageToBase64String(System.Drawing.Image image, System.Drawing.Imaging.ImageFormat format)
        {
            // The stream is read with ToArray after Save, so the whole encoded image becomes one
            // base64 string.
            MemoryStream ms = new MemoryStream();
            image.Save(ms, format);
            string result;
            result = Convert.ToBase64String(ms.ToArray());
            ms.Close();
            ms.Dispose();
            return result;
        }

        public static void GetExtends2D(Autodesk.Revit.UI.UIApplication app, ref List<XYZ> points, out XYZ min, out XYZ max, out XYZ center)
        {
            // The seeds are ±1000000, so an empty list gives min (1000000, 1000000), max
            // (-1000000, -1000000) and center (0, 0).
            double minX = 1000000;
            double maxX = -1000000;
            double minY = 1000000;
            double maxY = -1000000;
            foreach (XYZ point in points)
            {
                if (point.X < minX)
                {
                    minX = point.X;
                }
                if (point.X > maxX)
                {
                    maxX = point.X;
                }
                if (point.Y < minY)
                {
                    minY = point.Y;
                }
                if (point.Y > maxY)
                {
                    maxY = point.Y;
                }
            }
            // Z is always 0; only the plan extents are kept.
            min = app.Application.Create.NewXYZ(minX, minY, 0);
            max = app.Application.Create.NewXYZ(maxX, maxY, 0);
            // The center is the midpoint of the box, e.g. X from 2 to 10 gives 6.
            center = app.Application.Create.NewXYZ(minX + (maxX - minX) / 2, minY + (maxY - minY) / 2, 0);
        }


        public static void GetExtends(Autodesk.Revit.UI.UIApplication app, ref List<Line> lines, out XYZ min, out XYZ max, out XYZ center)
        {
            // The same seeds as GetExtends2D apply, so an empty list gives the same inverted box
            // and a (0, 0) center.
            double minX = 1000000;
            double maxX = -1000000;
            double minY = 1000000;
            double maxY = -1000000;
            // Both endpoints of each line are counted; bulges between the ends of a curve are not,
            // since only the two endpoints are read.
            foreach (Line line in lines)
            {
                if (line.get_EndPoint(0).X < minX)
                {
                    minX = line.get_EndPoint(0).X;
                }
                if (line.get_EndPoint(0).X > maxX)
                {
                    maxX = line.get_EndPoint(0).X;
                }
                if (line.get_EndPoint(0).Y < minY)
                {
                    minY = line.get_EndPoint(0).Y;
                }
                if (line.get_EndPoint(0).Y > maxY)
                {
                    maxY = line.get_EndPoint(0).Y;
                }
                if (line.get_EndPoint(1).X < minX)
                {
                    minX = line.get_EndPoint(1).X;
                }
                if (line.get_EndPoint(1).X > maxX)
                {
                    maxX = line.get_EndPoint(1).X;
                }
                if (line.get_EndPoint(1).Y < minY)
                {
                    minY = line.get_EndPoint(1).Y;
                }
                if (line.get_EndPoint(1).Y > maxY)
                {
                    maxY = line.get_EndPoint(1).Y;
                }
            }
            min = app.Application.Create.NewXYZ(minX, minY, 0);
            max = app.Application.Create.NewXYZ(maxX, maxY, 0);
            center = app.Application.Create.NewXYZ(minX + (maxX-minX)/2, minY + (maxY-minY)/2, 0);
        }
        
    }
}
