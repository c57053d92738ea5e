/*
 * Static helpers on the plugin class that sit between CAD-style requests and the Revit model. They
 * map CAD object type names to Revit classes and categories and pick a selection filter. They read
 * element details such as materials, mullion or panel hosts, mullion angles and whether a wall is
 * gabled. They convert colours to and from nine-digit strings and build filled region types named
 * after those strings, and they place text notes and find or create text note types. They also
 * compute element extents and find, name, create and activate floor plan views per level. The only
 * shared state is the Revit document passed in, so helpers that create or change elements run
 * inside whatever transaction the caller has open.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Mechanical;
using Autodesk.Revit.DB.Electrical;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB.Plumbing;
using Autodesk.Revit.Attributes;
using System.Runtime.InteropServices;
using System.IO;
using System.Drawing;
using RTCPS = RevitTCPServerPlugin.RevitTCPServerSettings;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        /// <summary>
        /// Translates a CAD object type keyword into the Revit element classes and the built-in
        /// category ids (as ints) that identify such elements. Both out lists are always created
        /// fresh, so callers never get null. A keyword with no case, and REVITDBCOMMON, leave both
        /// lists empty. Window, door and equipment keywords fill only categories, so matching for
        /// them rests on category alone.
        /// </summary>
        public static void GetTypeAndCategoryStringByCADobjectType(
              string cadObjectType, out List<Type> objectTypes, out List<int> builtInCategories)
        {
            objectTypes = new List<Type>();
            builtInCategories = new List<int>();
            // The match is exact and case-sensitive; for example "REVITDBWall" hits no case and
            // returns two empty lists.
            switch (cadObjectType)
            {
                case "REVITDBPROJECT":
                    objectTypes.Add(typeof(ProjectInfo));
                    builtInCategories.Add((int)BuiltInCategory.OST_ProjectInformation);
                    break;
                case "REVITDBWINDOW":
                    builtInCategories.Add((int)BuiltInCategory.OST_Windows);
                    break;
                case "REVITDBDOOR":
                    builtInCategories.Add((int)BuiltInCategory.OST_Doors);
                    break;
                case "REVITDBFLOOR":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.Floor));
                    builtInCategories.Add((int)BuiltInCategory.OST_Floors);
                    break;
                case "REVITDBLEVEL":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.Level));
                    builtInCategories.Add((int)BuiltInCategory.OST_Levels);
                    break;
                case "REVITDBSTAIR":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.Architecture.Stairs));
                    builtInCategories.Add((int)BuiltInCategory.OST_Stairs);
                    break;
                case "REVITDBROOF":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.RoofBase));
                    builtInCategories.Add((int)BuiltInCategory.OST_Roofs);
                    break;
                case "REVITDBROOM":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.Architecture.Room));
                    builtInCategories.Add((int)BuiltInCategory.OST_Rooms);
                    break;
                case "REVITDBWALL":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.Wall));
                    builtInCategories.Add((int)BuiltInCategory.OST_Walls);
                    break;
                // The three wall keywords share the walls category and differ only in the class
                // added, so the class list is what separates a face wall or a family-instance wall
                // from a standard wall.
                case "REVITDBFACEWALL":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.FaceWall));
                    builtInCategories.Add((int)BuiltInCategory.OST_Walls);
                    break;
                case "REVITDBCUSTOMWALL":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.FamilyInstance));
                    builtInCategories.Add((int)BuiltInCategory.OST_Walls);
                    break;
                case "REVITDBPHASE":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.Phase));
                    builtInCategories.Add((int)BuiltInCategory.OST_Phases);
                    break;
                case "REVITDBDESIGNOPTION":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.DesignOption));
                    builtInCategories.Add((int)BuiltInCategory.OST_DesignOptions);
                    break;
                case "REVITDBAREA":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.Area));
                    builtInCategories.Add((int)BuiltInCategory.OST_Areas);
                    break;
                case "REVITDBMEPROOM":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.Mechanical.Space));
                    builtInCategories.Add((int)BuiltInCategory.OST_MEPSpaces);
                    break;
                case "REVITDBMEPAIRSYSTEM":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.Mechanical.MechanicalSystem));
                    builtInCategories.Add((int)BuiltInCategory.OST_MechanicalEquipment);
                    break;
                case "REVITDBMEPPIPESYSTEM":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.Plumbing.PipingSystem));
                    builtInCategories.Add((int)BuiltInCategory.OST_PipingSystem);
                    break;
                case "REVITDBMEPCIRCUIT":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.Electrical.ElectricalSystem));
                    builtInCategories.Add((int)BuiltInCategory.OST_ElectricalEquipment);
                    break;
                case "REVITDBMATERIAL":
                    objectTypes.Add(typeof(Autodesk.Revit.DB.Material));
                    builtInCategories.Add((int)BuiltInCategory.OST_Materials);
                    break;
                // Left empty on purpose of the switch: no class and no category, the same result
                // as an unknown keyword.
                case "REVITDBCOMMON":
                    break;
                // Twelve categories and no class, so every element in any of these categories
                // counts as equipment regardless of its class.
                case "REVITDBEQUIPMENT":
                    builtInCategories.Add((int)BuiltInCategory.OST_Furniture);
                    builtInCategories.Add((int)BuiltInCategory.OST_FurnitureSystems);
                    builtInCategories.Add((int)BuiltInCategory.OST_Entourage);
                    builtInCategories.Add((int)BuiltInCategory.OST_PlumbingFixtures);
                    builtInCategories.Add((int)BuiltInCategory.OST_ElectricalEquipment);
                    builtInCategories.Add((int)BuiltInCategory.OST_ElectricalFixtures);
                    builtInCategories.Add((int)BuiltInCategory.OST_LightingDevices);
                    builtInCategories.Add((int)BuiltInCategory.OST_LightingFixtures);
                    builtInCategories.Add((int)BuiltInCategory.OST_MechanicalEquipment);
                    builtInCategories.Add((int)BuiltInCategory.OST_SpecialityEquipment);
                    builtInCategories.Add(-2000150);
                    builtInCategories.Add((int)BuiltInCategory.OST_Planting);
                    break;
            }
        }

        /// <summary>
        /// Chooses the selection filter for a set of select options. A DefaultFilter is returned
        /// when all three option filters are null, or when the first object filter entry is
        /// REVITDBCOMMON, empty or null; in those cases negate is not used. Every other combination
        /// gets a CustomFilter configured with the options and negate.
        /// </summary>
        public static ISelectionFilter GetFilterBySelectOptions(SelectOptions op, bool negate)
        {
            if (op.ObjectFilter == null && op.LayerFilter == null && op.ParameterFilter == null)
            {
                return new DefaultFilter();
            }
            else if (op.ObjectFilter != null && op.ObjectFilter.Length != 0)
            {
                // Only the first entry is checked, so {"REVITDBCOMMON", "REVITDBWALL"} still
                // yields the default filter, and so do options whose layer or parameter filters
                // are set.
                if (op.ObjectFilter[0] == "REVITDBCOMMON" || op.ObjectFilter[0] == "" || op.ObjectFilter[0] == null)
                {
                    return new DefaultFilter();
                }
            }
            // Reached also when ObjectFilter is an empty array and the other filters are null,
            // because the first test needs ObjectFilter itself to be null.
            CustomFilter customFilter = new CustomFilter();
            customFilter.SetOptions(op, negate);
            return customFilter;
        }

        /// <summary>
        /// Collects the Material elements whose ids Revit reports for the element; ids that do not
        /// resolve to a Material are skipped, so the list can be empty but never null.
        /// </summary>
        public static List<Material> GetMaterials(UIApplication app, Element element)
        {
            List<Material> materials = new List<Material>();
            Document doc = element.Document;
            // Passing true asks Revit for the materials applied to faces with the Paint tool
            // rather than those of the element's own geometry.
            ICollection<ElementId> ids = element.GetMaterialIds(true);
            foreach (ElementId materialId in ids)
            {
                Material m = doc.GetElement(materialId) as Material;
                if (m != null)
                {
                    materials.Add(m);
                }
            }
            return materials;
        }

        /// <summary>
        /// Reads the host of a mullion or curtain panel from its HOST_ID_PARAM and returns the host
        /// id as an int, or -1 when there is no valid host. The hostType out value is
        /// "CURTAINSYSTEM", "WALL" or "ROOF" by the host's class, checked in that order. It stays
        /// "NULL" when there is no host or the host is some other kind, and the other-kind case is
        /// also logged.
        /// </summary>
        public static int GetHostId(UIApplication app, Element mullion, out string hostType)
        {
            hostType = "NULL";
            ElementId hostId = mullion.get_Parameter(BuiltInParameter.HOST_ID_PARAM).AsElementId();
            if (hostId != null)
            {
                int hostIdInt = hostId.IntegerValue;
                int invIdInt = ElementId.InvalidElementId.IntegerValue;
            }
            // A null id and the invalid id are treated alike; both skip classification and fall
            // through to the -1 result.
            if (hostId != null && hostId.IntegerValue != ElementId.InvalidElementId.IntegerValue)
            {
                
                Element hostElem = GetElement(mullion.Document, hostId);
                CurtainSystem curtainSystem = hostElem as CurtainSystem;
                if (curtainSystem != null)
                {
                    hostType = "CURTAINSYSTEM";
                }
                else
                {
                    Wall wall = hostElem as Wall;
                    if (wall != null)
                    {
                        hostType = "WALL";
                    }
                    else
                    {
                        RoofBase roof = hostElem as RoofBase;
                        if (roof != null)
                        {
                            hostType = "ROOF";
                        }
                        else
                        {
                            Log(new Exception("GetHostId for mullion or panel id: " + mullion.Id.ToString() + ", name: " + mullion.Name + " is unknown, " +
                                "mullion or panel id: " + hostElem.Id.ToString() + ", name: " + hostElem.Name));
                        }
                    }
                }
            }
            if (hostId != null && hostId.IntegerValue != ElementId.InvalidElementId.IntegerValue)
            {
                return hostId.IntegerValue;
            }
            return -1;
        }

        /// <summary>
        /// Returns the angle in degrees between the mullion's transform Z basis and the vector
        /// GetPoint2D derives from it. When that derived vector is within 0.001 of zero in all
        /// axes, 90 is returned directly, which also keeps AngleTo from being given a zero-length
        /// vector.
        /// </summary>
        public static double GetMullionAngleInDegrees(UIApplication app, Mullion mullion)
        {
            Transform trans = mullion.GetTransform();
            XYZ rX = trans.BasisZ;
            XYZ pz = GetPoint2D(app, rX, 0);
            if (isAlmostEqualIn3D(pz, XYZ.Zero, 0.001))
            {
                return 90;
            }
            double angle = rX.AngleTo(pz);
            return GetDegreesFromRadians(angle);
        }

        /// <summary>
        /// Decides whether a wall counts as gabled by inspecting its top faces, with exactTop set
        /// to true. A face qualifies when one of its edges has both end points at the wall's
        /// bounding box top (within 0.0001) and the face is not horizontal. Its derived normal must
        /// also be neither parallel nor opposite to the wall orientation (within 0.01). The first
        /// qualifying face returns true; no qualifying face, or any exception (which is logged),
        /// returns false.
        /// </summary>
        public static bool isGableWall(UIApplication app, Wall wall, View3D v3d)
        {
            try
            {
                bool exactTop = true;
                List<PlanarFace> topFaces = GetTopFacesFromWall(app, wall, exactTop);

                XYZ v1 = wall.Orientation;
                XYZ v2 = GetPoint2D(app, v1, 0).Normalize();
                BoundingBoxXYZ bbox = wall.get_BoundingBox(v3d);
                // The top is taken from the bounding box in the given 3D view, so the edge test
                // compares against the highest point visible there.
                double maxZ = bbox.Max.Z;
                double dotlimit = 0.01;
                foreach (PlanarFace pf in topFaces)
                {
                    // The normal is sampled at the face's UV midpoint; for a planar face it is the
                    // same everywhere, so one sample is enough.
                    XYZ faceNormal = pf.ComputeNormal(new UV(0.5, 0.5));
                    XYZ v3 = GetPoint2D(app, faceNormal, 0).Normalize();

                    CurveArray curves = GetCurvesFromFace(app, pf, false);
                    bool lineIsParallelToCenterline = false;
                    foreach (Curve curve in curves)
                    {
                        // Only edges lying entirely at the top height count; an edge that rises to
                        // the top at just one end does not set the flag.
                        if (AlmostEqual(GetEndPoint(curve, 0).Z, maxZ, 0.0001) && AlmostEqual(GetEndPoint(curve, 1).Z, maxZ, 0.0001))
                        {
                            lineIsParallelToCenterline = true;
                            break;
                        }
                    }

                    // A normal Z near 1 means a flat top, which is excluded. Comparing against
                    // both v2 and its negation rejects faces whose derived normal points along the
                    // wall orientation in either direction.
                    if (lineIsParallelToCenterline && !AlmostEqual(faceNormal.Z, 1, 0.0001)
                        && !AlmostEqual(v2, v3, dotlimit) && !AlmostEqual(v2.Negate(), v3, dotlimit))
                    {
                        return true;
                    }
                }
            }
            catch (Exception e)
            {
                Log("Error", e);
            }
            return false;
        }

        /// <summary>
        /// Packs a System.Drawing colour into nine digits, three per channel with leading zeros;
        /// for example R 10, G 200, B 5 becomes "010200005". Alpha is dropped.
        /// </summary>
        public static string GetStringFromSysColor(System.Drawing.Color color)
        {
            string r = string.Format("{0:000}", color.R);
            string g = string.Format("{0:000}", color.G);
            string b = string.Format("{0:000}", color.B);
            string colorString = r + g + b;
            return colorString;
        }

        /// <summary>
        /// Same nine-digit packing for a Revit colour, so both colour kinds produce strings that
        /// GetColorFromString reads back.
        /// </summary>
        public static string GetStringFromColor(Autodesk.Revit.DB.Color color)
        {
            string r = string.Format("{0:000}", (Int32)color.Red);
            string g = string.Format("{0:000}", (Int32)color.Green);
            string b = string.Format("{0:000}", (Int32)color.Blue);
            string colorString = r + g + b;
            return colorString;
        }

        /// <summary>
        /// Parses a nine-digit "RRRGGGBBB" string into a Revit colour. Channels parsed before a
        /// failure keep their values and the rest stay 0. For example "12345" gives red 123, then
        /// Substring(3, 3) throws and is logged, so the result is (123, 0, 0).
        /// </summary>
        public static Autodesk.Revit.DB.Color GetColorFromString(string colorString)
        {
            Int32 r = 0, g = 0, b = 0;
            try
            {
                r = Convert.ToInt32(colorString.Substring(0, 3));
                g = Convert.ToInt32(colorString.Substring(3, 3));
                b = Convert.ToInt32(colorString.Substring(6, 3));
            }
            catch(Exception e)
            {
                Log("Error", e);
            }
            Autodesk.Revit.DB.Color color = new Autodesk.Revit.DB.Color((Byte)r, (Byte)g, (Byte)b);
            return color;
        }

        /// <summary>
        /// Always yields the fill pattern parameter of a filled region; GetFilledRegionType uses it
        /// to point a new type at the requested pattern.
        /// </summary>
        public static BuiltInParameter GetPatternParameter()
        {
            BuiltInParameter param;
            param = BuiltInParameter.INVALID;
            param = BuiltInParameter.FILLED_REGION_FILL_PATTERN_PARAM;
            return param;
        }

        /// <summary>
        /// True only when all three channels are exactly 0.
        /// </summary>
        public static bool IsBlackColor(Autodesk.Revit.DB.Color color)
        {
            return color.Red == 0 && color.Green == 0 && color.Blue == 0;
        }

        /// <summary>
        /// Returns the filled region type named patternName + "_" + the nine-digit colour, creating
        /// it when missing. The AutoCAD colour value is turned into a system colour and then
        /// round-tripped through the nine-digit string into a Revit colour. A new type is
        /// duplicated from the first filled region type in the document, given the pattern and
        /// colour, and returned. Creating it changes the document, so the caller needs an open
        /// transaction.
        /// </summary>
        public static FilledRegionType GetFilledRegionType(UIApplication app, Document doc, FillPatternElement fpElem, string patternName, int colorValue)
        {
            FilledRegionType filledRegion = null;
            System.Drawing.Color sysColor = RevitTCPServerPlugin.GetSystemColorFromAutoCADColor(colorValue);
            Autodesk.Revit.DB.Color color = RevitTCPServerPlugin.GetColorFromString(RevitTCPServerPlugin.GetStringFromSysColor(sysColor));
            // Pure black is replaced with the colour read from "001001001", so a black request
            // produces a name ending in "_001001001", not "_000000000".
            if (IsBlackColor(color))
            {
                color = RevitTCPServerPlugin.GetRevitColorFromString("001001001");
            }
            string stringColor = RevitTCPServerPlugin.GetStringFromColor(color);
            string filledRegionName = patternName + "_" + stringColor;
            List<FilledRegionType> filledRegionTypes = RevitTCPServerPlugin.GetElements<FilledRegionType>(app, doc);
            List<string> filledRegionTypeNames = new List<string>();
            // Every type is scanned without stopping, so if several share the name the last one
            // seen is used.
            foreach (FilledRegionType frt in filledRegionTypes)
            {
                filledRegionTypeNames.Add(frt.Name);
                if (frt.Name == filledRegionName)
                {
                    filledRegion = frt;
                }
            }
            if (filledRegion == null)
            {
                string name = filledRegionName;
                // Duplicating index 0 requires at least one filled region type in the document;
                // with none, the indexer throws.
                filledRegion = filledRegionTypes[0].Duplicate(name) as FilledRegionType;
                Parameter paramFilledRegionPatternElem = RevitTCPServerPlugin.GetParameterByName(filledRegion, RevitTCPServerPlugin.GetPatternParameter());
                paramFilledRegionPatternElem.Set(fpElem.Id);
                
                // Foreground and background both get the same colour. If Revit rejects it, the
                // alternative colour from GetAlternativeRevitColorFromString is tried. If that
                // fails too, the type is still returned with the colours it had when it was
                // duplicated.
                try
                {
                    filledRegion.ForegroundPatternColor = RevitTCPServerPlugin.GetRevitColorFromString(stringColor);
                    filledRegion.BackgroundPatternColor = RevitTCPServerPlugin.GetRevitColorFromString(stringColor);
                }
                catch (Exception e)
                {
                    RevitTCPServerPlugin.Log("Cannot set color " + stringColor + " to filled region type, so use similar color", e);
                    try
                    {
                        filledRegion.ForegroundPatternColor = RevitTCPServerPlugin.GetAlternativeRevitColorFromString(stringColor);
                        filledRegion.BackgroundPatternColor = RevitTCPServerPlugin.GetAlternativeRevitColorFromString(stringColor);
                    }
                    catch (Exception e2)
                    {
                        RevitTCPServerPlugin.Log("Cannot set alternative color to " + stringColor + " to filled region type, so use similar color", e2);
                    }
                }
            }
            return filledRegion;
        }

        /// <summary>
        /// Creates a text note in the view and moves it so that the centre of its bounding box
        /// lands on the given point. Null or whitespace-only text becomes "." so the note always
        /// has content. The note type is applied, the document is regenerated, and the note is
        /// shifted by its own coordinate minus its box centre. After a second regeneration,
        /// horizontal alignment and the text are set.
        /// </summary>
        public static TextNote PlaceText(UIApplication app, Document doc, View view, XYZ point, string text, TextNoteType tnt)
        {
            TextNote textElement = null;
            if (text == null)
            {
                text = ".";
            }
            if (text.Trim() == "")
            {
                text = ".";
            }
            XYZ arrowheadRightDirection = view.RightDirection;
            XYZ arrowheadUpDirection = view.UpDirection;

            TextNoteOptions options = new TextNoteOptions();
            options.TypeId = tnt.Id;
            options.HorizontalAlignment = HorizontalTextAlignment.Left;
            options.Rotation = 0;
            options.KeepRotatedTextReadable = false;
            
            // Width factor 1 is passed at creation; the TEXT_WIDTH_SCALE parameter is then set
            // separately below.
            textElement = TextNote.Create(doc, view.Id, new XYZ(point.X, point.Y, point.Z), 1, text, options);
            // Width grows with character count: "Hello" has 5 characters, so 5 * 1.1 / 250 = 0.022
            // in Revit internal length units.
            textElement.Width = (text.ToCharArray().Length * 1.1) / 250;

            Parameter paramWidthFactor = RevitTCPServerPlugin.GetParameterByName(textElement, BuiltInParameter.TEXT_WIDTH_SCALE);
            paramWidthFactor.Set(0);
            
            if (tnt != null)
            {
                textElement.TextNoteType = tnt;
            }

            // The regeneration makes the bounding box reflect the new width and type before it is
            // read.
            doc.Regenerate();
            BoundingBoxXYZ boundingbox = textElement.get_BoundingBox(view);
            XYZ center = RevitTCPServerPlugin.GetCenter(app, boundingbox);
            // Moving by coordinate minus centre shifts the box centre onto the old coordinate. For
            // example, coordinate (10, 5, 0) with box centre (10.2, 4.9, 0) gives a move of (-0.2,
            // 0.1, 0), which puts the centre at (10, 5, 0).
            XYZ centerToTextCoord = app.Application.Create.NewXYZ(textElement.Coord.Subtract(center));
            ElementTransformUtils.MoveElement(doc, textElement.Id, centerToTextCoord);
            doc.Regenerate();
            // The text is written again after the move and alignment change, so the note ends with
            // the text that was finally chosen, including the "." placeholder.
            RevitTCPServerPlugin.GetParameterByName(textElement, BuiltInParameter.TEXT_ALIGN_HORZ).Set(128);
            RevitTCPServerPlugin.GetParameterByName(textElement, BuiltInParameter.TEXT_TEXT).Set(text);
            return textElement;
        }

        /// <summary>
        /// Legend variant of PlaceText: the note keeps the given point as its insertion coordinate
        /// without re-centring. Text is used as given, with no "." substitute for null or blank
        /// input.
        /// </summary>
        public static TextNote PlaceLegendText(UIApplication app, Document doc, View view, XYZ point, string text, TextNoteType tnt)
        {
            XYZ arrowheadRightDirection = view.RightDirection;
            XYZ arrowheadUpDirection = view.UpDirection;

            TextNote textElement = null;
            TextNoteOptions options = new TextNoteOptions();
            options.TypeId = tnt.Id;
            options.HorizontalAlignment = HorizontalTextAlignment.Left;
            options.Rotation = 0;
            options.KeepRotatedTextReadable = false;

            // The same width rule as PlaceText follows, so the note width is 1.1 / 250 per
            // character.
            textElement = TextNote.Create(doc, view.Id, point, 1, text, options);
            textElement.Width = (text.ToCharArray().Length * 1.1) / 250;
            
            Parameter param3 = RevitTCPServerPlugin.GetParameterByName(textElement, BuiltInParameter.TEXT_WIDTH_SCALE);
            param3.Set(0);

            if (tnt != null)
            {
                textElement.TextNoteType = tnt;
            }
            doc.Regenerate();
            Parameter param2 = RevitTCPServerPlugin.GetParameterByName(textElement, BuiltInParameter.TEXT_TEXT);
            param2.Set(text);
            return textElement;
        }


        /// <summary>
        /// Returns the text note type named textStyleName, creating it when none exists. An
        /// existing match is returned after its LEADER_OFFSET_SHEET is set to 0, so even the lookup
        /// path changes the document. Otherwise only the first type in the list is duplicated,
        /// because the loop breaks after one pass. With no text note types at all the result is
        /// null.
        /// </summary>
        public static TextNoteType GetTextNoteTypeBySizeAndName(Document doc, int sizeInPoint, string textStyleName, bool isBold = false, bool isItalic = false, bool isUnderLine = false)
        {
            List<TextNoteType> types = GetTextNoteTypes(doc);
            TextNoteType tnt = null;
            System.Drawing.Font font = new System.Drawing.Font("Arial", 10, FontStyle.Regular);
            List<string> textStyleNames = new List<string>();
            foreach (TextNoteType type in types)
            {
                textStyleNames.Add(type.Name);
                if (type.Name == textStyleName)
                {
                    Parameter paramX = RevitTCPServerPlugin.GetParameterByName(type, BuiltInParameter.LEADER_OFFSET_SHEET);
                    paramX.Set(0);
                    return type;
                }
            }
            // The bold, italic and underline flags are written as integer parameters, 1 for true
            // and 0 for false.
            foreach (TextNoteType type in types)
            {
                ElementType dupElemType = type.Duplicate(textStyleName);
                Int32 boldParam = 0;
                if (isBold)
                {
                    boldParam = 1;
                }
                Int32 italicParam = 0;
                if (isItalic)
                {
                    italicParam = 1;
                }
                //per default textnotes are noUnderLine
                Int32 underlineParam = 0;
                if (isUnderLine)
                {
                    underlineParam = 1;
                }
                // New types always get black text and the font from the local Arial 10-point
                // object, whatever sizeInPoint says.
                Int32 textColor = GetRevitTextColorFromSystemColor(System.Drawing.Color.Black);

                if (dupElemType is TextNoteType)
                {
                    tnt = dupElemType as TextNoteType;
                    Parameter param1 = RevitTCPServerPlugin.GetParameterByName(tnt, BuiltInParameter.TEXT_FONT);
                    param1.Set(font.Name);
                    Parameter paramBold = RevitTCPServerPlugin.GetParameterByName(tnt, BuiltInParameter.TEXT_STYLE_BOLD);
                    paramBold.Set(boldParam);
                    Parameter paramItalics = RevitTCPServerPlugin.GetParameterByName(tnt, BuiltInParameter.TEXT_STYLE_ITALIC);
                    paramItalics.Set(italicParam);
                    Parameter paramUnderline = RevitTCPServerPlugin.GetParameterByName(tnt, BuiltInParameter.TEXT_STYLE_UNDERLINE);
                    paramUnderline.Set(underlineParam);
                    Parameter paramTextColor = RevitTCPServerPlugin.GetParameterByName(tnt, BuiltInParameter.TEXT_COLOR);
                    paramTextColor.Set(textColor);
                    Parameter param2 = RevitTCPServerPlugin.GetParameterByName(tnt, BuiltInParameter.TEXT_SIZE);
                    // The size is the font's point size divided by 4320.0; for 10 points that is
                    // 10 / 4320 ≈ 0.002315.
                    param2.Set((Double)font.SizeInPoints / 4320.0);
                    Parameter paramX = RevitTCPServerPlugin.GetParameterByName(tnt, BuiltInParameter.LEADER_OFFSET_SHEET);
                    paramX.Set(0);
                }
                // Reached after the first type whether or not the duplicate was a TextNoteType; in
                // that case tnt stays null and is returned.
                break;
            }
            return tnt;
        }

        /// <summary>
        /// Gathers the bounding box corners of every element in the view, adds the extra points,
        /// and hands all of them to the point-based GetExtends for min, max and centre. Elements
        /// without a box in this view are skipped, so the extra points alone can decide the result.
        /// </summary>
        public static void GetExtends(UIApplication app, View view, ref List<Element> elements, out XYZ min,
            out XYZ max, out XYZ center, bool flattenToZeroZ, List<XYZ> additionalPoints)
        {
            List<XYZ> points = new List<XYZ>();
            foreach (Element e in elements)
            {
                BoundingBoxXYZ box = e.get_BoundingBox(view);
                if (box != null)
                {
                    points.Add(box.Min);
                    points.Add(box.Max);
                }

            }
            points.AddRange(additionalPoints);
            GetExtends(app, points, out min, out max, out center, flattenToZeroZ);
        }

        /// <summary>
        /// Same corner gathering without extra points, and the result reports whether any box was
        /// found. The point-based GetExtends is called even for an empty list, so callers should
        /// check the returned flag before using min, max or centre.
        /// </summary>
        public static bool GetExtends(UIApplication app, View view, ref List<Element> elements, out XYZ min,
            out XYZ max, out XYZ center, bool flattenToZeroZ)
        {
            List<XYZ> points = new List<XYZ>();
            foreach (Element e in elements)
            {
                BoundingBoxXYZ box = e.get_BoundingBox(view);
                if (box != null)
                {
                    points.Add(box.Min);
                    points.Add(box.Max);
                }

            }
            RevitTCPServerPlugin.GetExtends(app, points, out min, out max, out center, flattenToZeroZ);
            if (points.Count > 0)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Returns the levels that have a location and at least one non-template floor plan view
        /// generated from them, sorted by elevation from lowest to highest. Levels and views are
        /// matched on integer element ids. A level with several such plans appears only once.
        /// </summary>
        public static List<Level> GetLevelsWithViewPlans(UIApplication app, Document doc)
        {
            List<Level> levelList = new List<Level>();
            List<Level> levels = RevitTCPServerPlugin.GetElements<Level>(app, doc);
            List<ViewPlan> viewPlans = new List<ViewPlan>();
            FilteredElementCollector viewPlanCollector = new FilteredElementCollector(doc);
            ICollection<Element> viewPlanElements = viewPlanCollector.OfClass(typeof(ViewPlan)).ToElements();
            // Views with no generating level are dropped here, so the later GenLevel lookup cannot
            // hit a null.
            foreach (Element element in viewPlanElements)
            {
                if (element is ViewPlan)
                {
                    ViewPlan viewPlanX = element as ViewPlan;
                    if (viewPlanX != null)
                    {
                        if (!viewPlanX.IsTemplate)
                        {
                            if (viewPlanX.ViewType == ViewType.FloorPlan)
                            {
                                if (viewPlanX.GenLevel != null)
                                {
                                    viewPlans.Add(viewPlanX);
                                }
                            }
                        }
                    }
                }
            }

            foreach (Level level in levels)
            {
                if (level.Location != null)
                {
                    List<ViewPlan> matchingViews = new List<ViewPlan>();
                    foreach (ViewPlan viewPlan in viewPlans)
                    {
                        if (viewPlan.GenLevel.Id.IntegerValue == level.Id.IntegerValue)
                        {
                            matchingViews.Add(viewPlan);
                        }
                    }
                    if (matchingViews.Count > 0)
                    {
                        levelList.Add(level);
                    }
                }
            }
            levelList.Sort((l1, l2) => l1.Elevation.CompareTo(l2.Elevation));
            return levelList;
        }

        /// <summary>
        /// Builds a plan view name from the mumView setting, an underscore, and the level elevation
        /// in feet multiplied by mdMeterPerFeet and formatted by Format with 2.
        /// </summary>
        public static string GetMuMViewPlanName(UIApplication app, Document doc, Level level)
        {
            return RTCPS.mumView + "_" + Format(level.Elevation * RevitTCPServerPlugin.mdMeterPerFeet, 2);
        }

        /// <summary>
        /// Returns the first ViewFamilyType in collector order whose family is floor plan, or null
        /// when the document has none.
        /// </summary>
        public static ViewFamilyType GetViewFamilyTypeForFloors(Document doc)
        {
            List<ViewPlan> viewPlans = new List<ViewPlan>();
            FilteredElementCollector viewPlanCollector = new FilteredElementCollector(doc);
            ICollection<Element> viewPlanElements = viewPlanCollector.OfClass(typeof(ViewFamilyType)).ToElements();
            foreach (Element element in viewPlanElements)
            {
                if (element is ViewFamilyType)
                {
                    ViewFamilyType viewFamilyType = element as ViewFamilyType;
                    if (viewFamilyType != null)
                    {
                        if (viewFamilyType.ViewFamily == ViewFamily.FloorPlan)
                        {
                            return viewFamilyType;
                        }
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Finds the open UI view of the active document that shows the given view id. The result
        /// is null when that view is not open.
        /// </summary>
        public static UIView GetUIViewByMuMView(UIApplication app, ElementId viewPlanId)
        {
            UIDocument uidoc = app.ActiveUIDocument;
            IList<UIView> openViews = uidoc.GetOpenUIViews();
            foreach (UIView uiview in openViews)
            {
                if (uiview.ViewId == viewPlanId)
                {
                    return uiview;
                }
            }
            return null;
        }

        /// <summary>
        /// Creates a floor plan on the level using the first floor plan view family type and names
        /// it. When no such type exists, the failure is logged and null is returned. The name is
        /// written to VIEWER_NAME when that parameter exists and then again through the Name
        /// property.
        /// </summary>
        public static ViewPlan CreateViewPlan(UIApplication app, Document doc, Level level, string name)
        {
            ViewPlan viewPlan = null;
            ViewFamilyType viewFamilyType = GetViewFamilyTypeForFloors(doc);
            if (viewFamilyType != null)
            {
                viewPlan = ViewPlan.Create(doc, viewFamilyType.Id, level.Id);
                Parameter paramName = RevitTCPServerPlugin.GetParameterByName(viewPlan, BuiltInParameter.VIEWER_NAME);
                if (paramName != null)
                {
                    paramName.Set(name);
                }
                viewPlan.Name = name;
            }
            else
            {
                Log(new Exception("There is no ViewFamilyType in document."));
            }
            return viewPlan;
        }

        /// <summary>
        /// Makes the view active in the active UI document. It returns false when there is no
        /// active UI document or when the assignment throws; the exception is wrapped and logged
        /// rather than passed on.
        /// </summary>
        public static bool SetActiveView(UIApplication app, Autodesk.Revit.DB.View view)
        {
            try
            {
                UIDocument uidoc = app.ActiveUIDocument;
                if (uidoc != null)
                {
                    uidoc.ActiveView = view;
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                Log(new Exception("Cannot SetActiveView.", ex));
                return false;
            }
        }
    }
}
