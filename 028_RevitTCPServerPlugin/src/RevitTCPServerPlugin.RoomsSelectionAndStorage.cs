/*
 * Room geometry, room lookup, drawing and storage helpers for the plugin class. Room boundary
 * points from GetPointsOfRoom feed GetExtends in GetBoxOfRoom, and GetRoomBoxes gathers these
 * boxes for every room. GetElementsRoomDict then maps each family instance to a room: first
 * through the phase-based GetRoom, then GetRoomAtPoint, then a scan of those boxes. Other helpers
 * draw a room's outline as a filled region, export a view as an image, read and set the selection,
 * collect phases and categories, and build Extensible Storage schemas looked up by GUID. Those
 * schemas are created on first use and store an element id or a role string on elements.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Net.Sockets;
using System.Reflection;
using System.Xml;
using System.Xml.Serialization;
using Autodesk.Revit;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.DB.Structure;
using log4net;
using System.Linq;
using Autodesk.Revit.UI.Selection;
using log4net.Appender;
using log4net.Layout;
using log4net.Core;
using Color = Autodesk.Revit.DB.Color;
using Application = Autodesk.Revit.Creation.Application;
using Parameter = Autodesk.Revit.DB.Parameter;
using View = Autodesk.Revit.DB.View;
using System.Diagnostics.Tracing;
using Autodesk.Revit.ApplicationServices;
using static System.Windows.Forms.VisualStyles.VisualStyleElement;
using System.Collections.Concurrent;
using static System.Windows.Forms.LinkLabel;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {        
        #region Utility functions
        /// <summary>
        /// Boundary loops give the points: a line segment adds both endpoints, so a corner shared
        /// by two lines appears twice, and any other curve adds its tessellation points. A
        /// rectangular room of four lines gives 8 points, or 16 when addTopPoints is set. A room
        /// with no Location gives an empty list.
        /// </summary>
        public static List<XYZ> GetPointsOfRoom(UIApplication app, SpatialElementBoundaryOptions options, Room room, bool addTopPoints)
        {
            List<XYZ> points = new List<XYZ>();
            if (room.Location != null)
            {
                IList<IList<BoundarySegment>> boundarySegmentLoops = room.GetBoundarySegments(options);
                if (boundarySegmentLoops != null)
                {
                    foreach (IList<BoundarySegment> seg in boundarySegmentLoops)
                    {
                        foreach (BoundarySegment boundarySegment in seg)
                        {
                            // GetBoundCurve supplies the curve of the segment, and its type
                            // decides between the endpoint and the tessellation branch.
                            Curve curve = GetBoundCurve(boundarySegment);
                            if (curve is Line)
                            {
                                Line line = curve as Line;
                                points.Add(line.get_EndPoint(0));
                                points.Add(line.get_EndPoint(1));
                            }
                            else
                            {
                                // Tessellate returns a polyline that approximates the curve, so
                                // arcs and splines add a variable number of points, including
                                // their ends.
                                points.AddRange(curve.Tessellate());
                            }
                        }
                    }
                }
            }
            if (points.Count > 0)
            {
                // The upper offset is read only when boundary points exist. It is in Revit
                // internal units (feet), so a floor point at Z 0 with an offset of 10 gets a top
                // copy at Z 10.
                double limit = room.get_Parameter(BuiltInParameter.ROOM_UPPER_OFFSET).AsDouble();
                if (addTopPoints)
                {
                    List<XYZ> topPoints = new List<XYZ>();
                    // Top copies go into a separate list and are appended after the loop, because
                    // adding to points while enumerating it would throw.
                    foreach (XYZ p in points)
                    {
                        topPoints.Add(app.Application.Create.NewXYZ(p.X, p.Y, p.Z + limit));
                    }
                    points.AddRange(topPoints);
                }
            }
            return points;
        }

        /// <summary>
        /// Each axis is tested with strict inequalities, so a point lying exactly on a face counts
        /// as outside. Only Min and Max are compared and the box Transform is ignored. For example,
        /// with Min Z 0 and Max Z 10, a point at Z 0 is outside and a point at Z 1 is inside.
        /// </summary>
        public static bool IsInsideBoundingBox(XYZ point, BoundingBoxXYZ box)
        {
            if (point.X > box.Min.X && point.X < box.Max.X)
            {
                if (point.Y > box.Min.Y && point.Y < box.Max.Y)
                {
                    if (point.Z > box.Min.Z && point.Z < box.Max.Z)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Raised top points are included, so the box spans the room's height as well as its
        /// footprint. Returns null when the room gives no boundary points.
        /// </summary>
        public static BoundingBoxXYZ GetBoxOfRoom(UIApplication app, SpatialElementBoundaryOptions options, Room room)
        {
            List<XYZ> points = GetPointsOfRoom(app, options, room, true);
            if (points.Count > 0)
            {
                XYZ xmin, ymin, zmin, xmax;
                XYZ center;
                // The box takes its Max and Min from the xmax and xmin points that GetExtends
                // writes; the ymin, zmin and center outputs are used only as shown below.
                GetExtends(app, ref points, out xmin, out ymin, out zmin, out xmax, out center);
                BoundingBoxXYZ box = new BoundingBoxXYZ();
                box.Enabled = true;
                box.Max = xmax;
                box.Min = xmin;
                Transform transform = null;
                // The transform keeps the world axes and only moves its origin to the center,
                // while IsInsideBoundingBox reads Min and Max directly.
                transform = Transform.Identity;
                transform.Origin = center;
                transform.set_Basis(0, XYZ.BasisX);
                transform.set_Basis(1, XYZ.BasisY);
                transform.set_Basis(2, XYZ.BasisZ);
                box.Transform = transform;
                return box;
            }
            return null;
        }

        /// <summary>
        /// Returns an empty string when no element has the given integer id.
        /// </summary>
        public static string GetGUIDById(Document doc, int idValue)
        {
            Element el = RevitTCPServerPlugin.GetElement(doc, new ElementId(idValue));
            if (null != el)
            {
                return el.UniqueId;
            }
            return "";
        }

        /// <summary>
        /// Returns -1 when no element matches the unique id string.
        /// </summary>
        public static int GetIdByGUID(Document doc, string guidValue)
        {
            Element el = RevitTCPServerPlugin.GetElement(doc, guidValue);
            if (null != el)
            {
                return el.Id.IntegerValue;
            }
            return -1;
        }

        /// <summary>
        /// Boundaries are taken at the finish face. Rooms without a Location, or whose box comes
        /// out null, are left out. Keys are room integer ids.
        /// </summary>
        public static Dictionary<int, BoundingBoxXYZ> GetRoomBoxes(UIApplication app, Document doc)
        {
            Dictionary<int, BoundingBoxXYZ> dict = new Dictionary<int, BoundingBoxXYZ>();
            SpatialElementBoundaryOptions options = new SpatialElementBoundaryOptions();
            options.StoreFreeBoundaryFaces = true;
            options.SpatialElementBoundaryLocation = SpatialElementBoundaryLocation.Finish;
            foreach (Element e in GetRooms(doc))
            {
                Room room = e as Room;
                if (room != null && room.Location != null)
                {
                    BoundingBoxXYZ box = GetBoxOfRoom(app, options, room);
                    if (null != box)
                    {
                        dict.Add(room.Id.IntegerValue, box);
                    }
                }
            }
            return dict;
        }

        /// <summary>
        /// Only when GetRoom finds no room is a point returned: a point-based instance gives a copy
        /// of its point, and a curve-based one gives the midpoint of its curve at normalized
        /// parameter 0.5. When a room is found, or the location is of another kind, the result is
        /// null.
        /// </summary>
        public static XYZ GetLocationPoint(UIApplication app, FamilyInstance famInst, ref List<Phase> phases)
        {
            if (famInst != null)
            {
                Room room = GetRoom(famInst, phases);
                if (room == null) // fallback...
                {
                    //try at location
                    LocationPoint locPoint = famInst.Location as LocationPoint;
                    if (locPoint != null)
                    {
                        return app.Application.Create.NewXYZ(locPoint.Point.X, locPoint.Point.Y, locPoint.Point.Z);
                    }
                    LocationCurve locCurve = famInst.Location as LocationCurve;
                    if (locCurve != null)
                    {
                        XYZ position2 = locCurve.Curve.Evaluate(0.5d, true);
                        return app.Application.Create.NewXYZ(position2.X, position2.Y, position2.Z);
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Element ids are mapped to room ids in three steps, each run only while no room has been
        /// found: phase-based GetRoom, then the document's room at a raised test point, then the
        /// first precomputed room box that holds that point. Ids that are not family instances, or
        /// for which no room is found, are left out. Boxes and phases are computed once, before the
        /// loop, and reused for every element.
        /// </summary>
        public static Dictionary<int, int> GetElementsRoomDict(UIApplication app, Document doc, List<ElementId> elements)
        {
            Dictionary<int, int> dict = new Dictionary<int, int>();
            Dictionary<int, BoundingBoxXYZ> boxDict = GetRoomBoxes(app, doc);
            List<Phase> phases = GetPhases(doc);
            foreach (ElementId id in elements)
            {
                FamilyInstance famInst = GetElement(doc, id) as FamilyInstance;
                if (null != famInst)
                {
                    XYZ locPoint = GetLocationPoint(app, famInst, ref phases);
                    // Offset the Z-axis up by 1 unit
                    var upHeight = 1;
                    XYZ testPoint = null;
                    if (locPoint != null)
                    {
                        testPoint = app.Application.Create.NewXYZ(locPoint.X, locPoint.Y, locPoint.Z + upHeight);
                    }
                    // testPoint is only non-null when GetLocationPoint found no room, so the point
                    // fallbacks below run only for instances that GetRoom cannot place.
                    Room r = GetRoom(famInst, phases);
                    if (r == null && testPoint != null)
                    {
                        r = doc.GetRoomAtPoint(testPoint);
                    }
                    if (r == null && testPoint != null) //fallback...
                    {
                        // Boxes are checked in dictionary order and the first box holding the
                        // point wins, so overlapping boxes resolve to whichever room was added
                        // first.
                        foreach (KeyValuePair<int, BoundingBoxXYZ> pair in boxDict)
                        {
                            BoundingBoxXYZ box = pair.Value;
                            if (box != null && IsInsideBoundingBox(testPoint, box))
                            {
                                if (GetElement(doc, new ElementId(pair.Key)) is Room room)
                                {
                                    r = room;
                                    break;
                                }
                            }
                        }
                    }
                    if (r != null)
                    {
                        int idValue = id.IntegerValue;
                        // If the input list repeats an id, only the first mapping is stored.
                        if (!dict.ContainsKey(idValue))
                        {
                            dict.Add(idValue, r.Id.IntegerValue);
                        }
                    }
                }
            }
            // O.K., we have a dictionary between element and room.
            return dict;
        }

        /// <summary>
        /// The point is projected onto the curve and the distance to the projected point is
        /// returned. For example, a point 3 units above a horizontal line gives 3. Returns -1 when
        /// no projection result is available.
        /// </summary>
        public static double GetProjectedDistance(UIApplication app, XYZ point, Curve c)
        {
            IntersectionResult result = c.Project(point);
            if (null != result)
            {
                if (null != result.XYZPoint)
                {
                    return result.XYZPoint.DistanceTo(point);
                }
            }
            return -1;
        }

        /// <summary>
        /// The first fill pattern element with a non-empty name whose pattern is a solid fill is
        /// used. Returns null when no such pattern exists, so no region type is looked up or made.
        /// </summary>
        public static FilledRegionType GetFilledRegionType(UIApplication app, Document doc, string colorString, string typeName)
        {
            // First search for a solid fill fp
            FillPatternElement fpElem = null;
            List<FillPatternElement> fpElems = GetElements<FillPatternElement>(app, doc);
            foreach (FillPatternElement elem in fpElems)
            {
                if (elem.Name != "")
                {
                    FillPattern fp = elem.GetFillPattern();
                    if (fp != null)
                    {
                        if (fp.IsSolidFill)
                        {
                            fpElem = elem;
                            break;
                        }
                    }
                }
            }
            if (fpElem != null)
            {
                return GetFilledRegionType(app, fpElem, colorString, typeName);
            }
            return null;
        }

        /// <summary>
        /// An existing type whose name equals typeName is reused; if several match, the last one
        /// found wins. Otherwise the first type found is duplicated under typeName, and its fill
        /// pattern and foreground color are set. Existing types keep their own pattern and color.
        /// Duplicating changes the document, so an open transaction is required.
        /// </summary>
        public static FilledRegionType GetFilledRegionType(UIApplication app, FillPatternElement fpElem, string colorString, string typeName)
        {
            FilledRegionType frType = null;
            List<FilledRegionType> frTypes = GetElements<FilledRegionType>(app, app.ActiveUIDocument.Document);
            List<string> alreadyExistingNames = new List<string>();
            foreach (FilledRegionType type in frTypes)
            {
                alreadyExistingNames.Add(type.Name);
                if (type.Name == typeName)
                {
                    frType = type;
                }
            }
            if (frType == null)
            {
                frType = frTypes[0].Duplicate(typeName) as FilledRegionType;
                frType.get_Parameter(GetPatternParameter()).Set(fpElem.Id);
                frType.ForegroundPatternColor = GetRevitColorFromString(colorString);
            }
            return frType;
        }

        /// <summary>
        /// Only the boundary ring chosen by GetMaximumRingIndex is filled, so any other ring, such
        /// as an inner hole, is not drawn. The region is created in the given view and brought to
        /// the front of the detail draw order. Returns null when the room gives no boundary loops.
        /// A transaction must be open.
        /// </summary>
        public static FilledRegion DrawRoomArea(Document doc, Room room, View viewPlan, ElementId filledRegionTypeId)
        {
            CurveArrArray curvesArray = GetCurvesFromRoom(room, SpatialElementBoundaryLocation.Finish, true);
            if (curvesArray.Size > 0) // we need at least one contour
            {
                int maxIndex = GetMaximumRingIndex(ref curvesArray);
                CurveArray maxCurveArray = curvesArray[maxIndex];
                IList<CurveLoop> loop = new List<CurveLoop>();
                CurveLoop cl = new CurveLoop();
                foreach (Curve item in maxCurveArray)
                {
                    cl.Append(item);
                }
                loop.Add(cl);
                FilledRegion filledRegion = FilledRegion.Create(doc, filledRegionTypeId, viewPlan.Id, loop);
                DetailElementOrderUtils.BringToFront(doc, viewPlan, filledRegion.Id);
                return filledRegion;
            }
            return null;
        }
        /// <summary>
        /// All three JPEG quality settings share ".jpg"; any unlisted type falls back to ".png".
        /// </summary>
        public static string GetExtensionByImageFileType(ImageFileType imageFileType)
        {
            switch (imageFileType)
            {
                case ImageFileType.BMP:
                    return ".bmp";
                case ImageFileType.JPEGLossless:
                case ImageFileType.JPEGMedium:
                case ImageFileType.JPEGSmallest:
                    return ".jpg";
                case ImageFileType.PNG:
                    return ".png";
                case ImageFileType.TARGA:
                    return ".tga";
                case ImageFileType.TIFF:
                    return ".tif";
                default:
                    return ".png";
            }
        }
        /// <summary>
        /// The extension is replaced only when fileName already has one; a path without an
        /// extension is passed on as given. The view is exported at 300 DPI, fitted to the page
        /// vertically, at the given pixel size. Export failures are logged and reported as false
        /// instead of being thrown.
        /// </summary>
        public static bool ExportImage(Document doc, View view, string fileName, int picSize, ImageFileType imageFileType)
        {
            ImageExportOptions imageOptions = new ImageExportOptions();
            if (Path.HasExtension(fileName))
            {
                fileName = Path.ChangeExtension(fileName, GetExtensionByImageFileType(imageFileType));
            }
            imageOptions.FilePath = fileName;
            imageOptions.ImageResolution = ImageResolution.DPI_300;
            imageOptions.ZoomType = ZoomFitType.FitToPage;
            imageOptions.FitDirection = FitDirectionType.Vertical;
            imageOptions.PixelSize = picSize;
            imageOptions.ExportRange = ExportRange.SetOfViews;
            IList<ElementId> viewList = new List<ElementId>();
            viewList.Add(view.Id);
            imageOptions.SetViewsAndSheets(viewList);
            imageOptions.ViewName = fileName;
            imageOptions.ShadowViewsFileType = imageFileType;
            imageOptions.HLRandWFViewsFileType = imageFileType;
            try
            {
                doc.ExportImage(imageOptions);
                return true;
            }
            catch (Exception e)
            {
                Log("Error", e);
                return false;
            }
        }
        /// <summary>
        /// A file counts as readable when the running version number is at least the file's format
        /// number; a file whose format number is one higher gives false. If extraction or number
        /// parsing throws, the error is logged and false is returned.
        /// </summary>
        public static bool IsFileReadableWithThisRevit(string filePath)
        {
            bool readable = true;
            try
            {
                BasicFileInfo bfi = BasicFileInfo.Extract(filePath);
                int CadVersion = Convert.ToInt32(revitVersion);
                int FormatVersion = CADVersion;
                FormatVersion = Convert.ToInt32(bfi.Format);
                readable = (CadVersion >= FormatVersion);
            }
            catch (Exception e)
            {
                Log("Document " + filePath + " may be saved with Revit 2019 or newer, cannot be opened with " + revitVersion, e);
                readable = false;
            }
            return readable;
        }
        #endregion
        #region Helper functions

        /// <summary>
        /// The family's symbols are copied into a new list, so callers can change it without
        /// touching the family.
        /// </summary>
        public static List<FamilySymbol> GetSymbols(Family family)
        {
            List<FamilySymbol> symbols = new List<FamilySymbol>();
            symbols.AddRange(family.GetSymbols());
            return symbols;
        }
        /// <summary>
        /// The current selection is copied into a plain list of elements.
        /// </summary>
        public static List<Element> GetSelection(UIDocument uiDoc)
        {
            List<Element> es = new List<Element>();
            foreach (Element e in uiDoc.Selection.GetElements(uiDoc.Document))
            {
                es.Add(e);
            }
            return es;
        }

        /// <summary>
        /// The whole current selection is replaced by these elements' ids, and an empty list clears
        /// it.
        /// </summary>
        public static void SetSelection(UIDocument uiDoc, List<Element> elements)
        {
            List<ElementId> ids = new List<ElementId>();
            foreach (Element e in elements)
            {
                ids.Add(e.Id);
            }
            uiDoc.Selection.SetElementIds(ids);
        }
        /// <summary>
        /// This overload wraps one element in a list and uses the list overload, so the selection
        /// becomes exactly that element.
        /// </summary>
        public static void SetSelection(UIDocument uiDoc, Element element)
        {
            List<Element> list = new List<Element>();
            list.Add(element);
            SetSelection(uiDoc, list);
        }

        /// <summary>
        /// Null entries from the phase collection are skipped, so only real phase ids are returned.
        /// </summary>
        public static List<ElementId> GetPhasesIds(Document doc)
        {
            List<ElementId> ids = new List<ElementId>();
            List<Phase> list = GetElements<Phase>(doc);
            foreach (Phase phase in list)
            {
                if (phase != null)
                {
                    ids.Add(phase.Id);
                }
            }
            return ids;
        }
        /// <summary>
        /// Like GetPhasesIds, but this returns the Phase objects themselves for the room lookups
        /// below.
        /// </summary>
        public static List<Phase> GetPhases(Document doc)
        {
            List<Phase> phases = new List<Phase>();
            List<Phase> list = GetElements<Phase>(doc);
            foreach (Phase phase in list)
            {
                if (phase != null)
                {
                    phases.Add(phase);
                }
            }
            return phases;
        }
        /// <summary>
        /// Phases are tried in list order and the first non-null ToRoom is returned. An exception
        /// in one phase is logged and the next phase is tried. When phases is null, all document
        /// phases are collected on each call; passing a list avoids that.
        /// </summary>
        public static Room GetToRoom(FamilyInstance famInst, List<Phase> phases = null)
        {
            if (null != famInst)
            {
                if (phases == null)
                {
                    phases = GetPhases(famInst.Document);
                }
                foreach (Phase phase in phases)
                {
                    try
                    {
                        Room room = famInst.get_ToRoom(phase);
                        if (room != null)
                        {
                            return room;
                        }
                    }
                    catch (Exception e)
                    {
                        Log("Cannot get Room in phase", e);
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Same search as GetToRoom, using each phase's FromRoom.
        /// </summary>
        public static Room GetFromRoom(FamilyInstance famInst, List<Phase> phases = null)
        {
            if (null != famInst)
            {
                if (phases == null)
                {
                    phases = GetPhases(famInst.Document);
                }
                foreach (Phase phase in phases)
                {
                    try
                    {
                        Room room = famInst.get_FromRoom(phase);
                        if (room != null)
                        {
                            return room;
                        }
                    }
                    catch (Exception e)
                    {
                        Log("Cannot get Room in phase", e);
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Same search using each phase's Room. GetLocationPoint and GetElementsRoomDict rely on it
        /// as their first lookup.
        /// </summary>
        public static Room GetRoom(FamilyInstance famInst, List<Phase> phases = null)
        {
            if (null != famInst)
            {
                if (phases == null)
                {
                    phases = GetPhases(famInst.Document);
                }
                foreach (Phase phase in phases)
                {
                    try
                    {
                        Room room = famInst.get_Room(phase);
                        if (room != null)
                        {
                            return room;
                        }
                    }
                    catch (Exception e)
                    {
                        Log("Cannot get Room in phase", e);
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// The method body is empty, so calling it has no effect.
        /// </summary>
        public static void SetStatusText(string text)
        {
        }
        /// <summary>
        /// The filter passes elements in any category returned by GetModelCategories with the same
        /// flag.
        /// </summary>
        public static ElementMulticategoryFilter GetModelCategoryFilter(Document doc, bool addAlso2DElements)
        {
            List<ElementId> catIds = GetModelCategories(doc, addAlso2DElements);
            ElementMulticategoryFilter filter = new ElementMulticategoryFilter(catIds);
            return filter;
        }
        /// <summary>
        /// With addAlso2DElements, both model and annotation categories are taken. Without it, only
        /// model categories are taken, and Lines, Views and Materials ids are excluded.
        /// Subcategories are tested on their own, whether or not their parent was added. If nothing
        /// qualifies, the list holds only the Rooms category, so the filter is never built from an
        /// empty list.
        /// </summary>
        public static List<ElementId> GetModelCategories(Document doc, bool addAlso2DElements)
        {
            List<ElementId> catIds = new List<ElementId>();
            List<int> catIdInts = new List<int>();
            catIdInts.Add((int)BuiltInCategory.OST_Lines);
            catIdInts.Add((int)BuiltInCategory.OST_Views);
            catIdInts.Add((int)BuiltInCategory.OST_Materials);
            if (doc.Settings != null && doc.Settings.Categories != null)
            {
                foreach (Category c in doc.Settings.Categories)
                {
                    if (addAlso2DElements)
                    {
                        if (c.CategoryType == CategoryType.Model || c.CategoryType == CategoryType.Annotation)
                        {
                            catIds.Add(c.Id);
                        }
                    }
                    else
                    {
                        if (c.CategoryType == CategoryType.Model && catIdInts.IndexOf(c.Id.IntegerValue) == -1)
                        {
                            catIds.Add(c.Id);
                        }
                    }
                    if (c.SubCategories != null)
                    {
                        foreach (Category subCat in c.SubCategories)
                        {
                            if (addAlso2DElements)
                            {
                                if (subCat.CategoryType == CategoryType.Model || subCat.CategoryType == CategoryType.Annotation)
                                {
                                    catIds.Add(subCat.Id);
                                }
                            }
                            else
                            {
                                if (subCat.CategoryType == CategoryType.Model && catIdInts.IndexOf(subCat.Id.IntegerValue) == -1)
                                {
                                    catIds.Add(subCat.Id);
                                }
                            }
                        }
                    }
                }
            }
            if (catIds.Count == 0)
            {
                catIds.Add(new ElementId(BuiltInCategory.OST_Rooms));
            }
            return catIds;
        }
        /// <summary>
        /// Returns the Revit main window handle from the running UI application.
        /// </summary>
        public static IntPtr GetMainWindowHandle(UIApplication app)
        {
            IntPtr mainWindowHandle = IntPtr.Zero;
            mainWindowHandle = app.MainWindowHandle;
            return mainWindowHandle;
        }
        /// <summary>
        /// The same handle, taken from the startup-time UIControlledApplication.
        /// </summary>
        public static IntPtr GetMainWindowHandle(UIControlledApplication capp)
        {
            IntPtr mainWindowHandle = IntPtr.Zero;
            mainWindowHandle = capp.MainWindowHandle;
            return mainWindowHandle;
        }
        #endregion

        #region Storage functions

        /// <summary>
        /// The schema is found through the session-wide Schema.Lookup and built only when it is not
        /// yet registered, so repeated calls return the same schema.
        /// </summary>
        public static Schema GetTextSchema()
        {
            Schema schema = GetCurrentTextSchema();
            if (schema == null)
            {
                schema = GetNewlyCreatedTextSchema();
            }
            return schema;
        }
        public static Schema GetCurrentTextSchema()
        {
            Schema schema = Schema.Lookup(new Guid(curveTextSchemaGUID));
            return schema;
        }
        public static Schema GetNewlyCreatedTextSchema()
        {
            // Any add-in may read this schema, but only code running with the matching vendor id
            // may write it. It has a single ElementId field.
            SchemaBuilder builder = new SchemaBuilder(new Guid(curveTextSchemaGUID));
            builder.SetReadAccessLevel(AccessLevel.Public);
            builder.SetWriteAccessLevel(AccessLevel.Vendor);
            builder.SetVendorId(vendorID);
            FieldBuilder fieldBuilder = builder.AddSimpleField(fieldNameTextNoteTypeID, typeof(ElementId));
            fieldBuilder.SetDocumentation("GInfo Target Element ID");
            builder.SetSchemaName(schemaNameCurveTextParts);
            builder.SetApplicationGUID(new Guid(applicationID));
            Schema schema = builder.Finish();
            return schema;
        }

        /// <summary>
        /// Any existing entity of this schema is deleted first, so the element keeps at most one
        /// stored target id. Writing an entity changes the document and needs an open transaction;
        /// exceptions are logged and give false.
        /// </summary>
        public static bool SetGInfoTargetTagID(Element element, ElementId targetElementID)
        {
            try
            {
                Schema schema = GetTextSchema();
                element.DeleteEntity(schema);
                Entity entity = new Entity(schema);
                if (entity != null)
                {
                    Field field = schema.GetField(fieldNameTextNoteTypeID);
                    // ElementId fields have no unit, so DUT_UNDEFINED is passed as the unit.
                    entity.Set<ElementId>(field, targetElementID, DisplayUnitType.DUT_UNDEFINED);
                    element.SetEntity(entity);
                    return true;
                }
                return false;
            }
            catch (Exception e)
            {
                Log("Error", e);
                return false;
            }
        }
        /// <summary>
        /// An element with no such entity yields an invalid entity, and IsValid screens that case
        /// out. InvalidElementId is returned both for a missing entity and after a logged
        /// exception.
        /// </summary>
        public static ElementId GetGInfoTargetTagID(Element element)
        {
            try
            {
                Schema schema = GetTextSchema();
                Entity entity = element.GetEntity(schema);
                if (entity != null && entity.IsValid())
                {
                    return entity.Get<ElementId>(schema.GetField(fieldNameTextNoteTypeID), DisplayUnitType.DUT_UNDEFINED);
                }
                return ElementId.InvalidElementId;
            }
            catch (Exception e)
            {
                Log("Error", e);
                return ElementId.InvalidElementId;
            }
        }

        /// <summary>
        /// Same lookup-then-create pattern as GetTextSchema, for the schema that stores a role
        /// string.
        /// </summary>
        public static Schema GetRoleSchema()
        {
            Schema schema = GetCurrentRoleSchema();
            if (schema == null)
            {
                schema = GetNewlyCreatedRoleSchema();
            }
            return schema;
        }
        public static Schema GetCurrentRoleSchema()
        {
            Schema schema = Schema.Lookup(new Guid(roleSchemaGUID));
            return schema;
        }
        /// <summary>
        /// Built like the text schema, with public read, vendor-only write and a single string
        /// field.
        /// </summary>
        public static Schema GetNewlyCreatedRoleSchema()
        {
            SchemaBuilder builder = new SchemaBuilder(new Guid(roleSchemaGUID));
            builder.SetReadAccessLevel(AccessLevel.Public);
            builder.SetWriteAccessLevel(AccessLevel.Vendor);
            builder.SetVendorId(vendorID);
            FieldBuilder fieldBuilder = builder.AddSimpleField(fieldNameRoleString, typeof(string));
            fieldBuilder.SetDocumentation("GInfo Role");
            builder.SetSchemaName(schemaNameRole);
            builder.SetApplicationGUID(new Guid(applicationID));
            Schema schema = builder.Finish();
            return schema;
        }

        /// <summary>
        /// Any previous role entity is replaced. The value is written by field name rather than
        /// through the fetched Field object. This needs an open transaction; errors are logged and
        /// give false.
        /// </summary>
        public static bool SetGInfoRole(Element element, string role)
        {
            try
            {
                Schema schema = GetRoleSchema();
                element.DeleteEntity(schema);
                Entity entity = new Entity(schema);
                if (entity != null)
                {
                    Field field = schema.GetField(fieldNameRoleString);
                    entity.Set<string>(fieldNameRoleString, role, DisplayUnitType.DUT_UNDEFINED);
                    element.SetEntity(entity);
                    return true;
                }
                return false;
            }
            catch (Exception e)
            {
                Log("Error", e);
                return false;
            }
        }
        /// <summary>
        /// Returns an empty string when the element has no role entity or when reading fails.
        /// </summary>
        public static string GetGInfoRole(Element element)
        {
            try
            {
                Schema schema = GetRoleSchema();
                Entity entity = element.GetEntity(schema);
                if (entity != null && entity.IsValid())
                {
                    return entity.Get<string>(schema.GetField(fieldNameRoleString), DisplayUnitType.DUT_UNDEFINED);
                }
                return "";
            }
            catch (Exception e)
            {
                Log("Error", e);
                return "";
            }
        }
        /// <summary>
        /// Same lookup-then-create pattern, for the override schema keyed by overrideSchemaGUID.
        /// </summary>
        public static Schema GetOverrideSchema()
        {
            Schema schema = GetCurrentOverrideSchema();
            if (schema == null)
            {
                schema = GetNewlyCreatedOverrideSchema();
            }
            return schema;
        }
        /// <summary>
        /// Returns null when no override schema is registered in this session.
        /// </summary>
        public static Schema GetCurrentOverrideSchema()
        {
            Schema schema = Schema.Lookup(new Guid(overrideSchemaGUID));
            return schema;
        }
        #endregion

    }
}
