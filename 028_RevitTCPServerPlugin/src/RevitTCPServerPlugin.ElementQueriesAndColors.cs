/*
 * Static helpers shared across the plugin class. They resolve Revit element classes from a simple
 * class name, collect instances from the active document, and filter them by category, class,
 * level, design option and phase while skipping nested family instances. They also convert colours
 * between nine-digit strings, ARGB integers, System.Drawing and Revit, turn room and space
 * boundaries into curve loops, format numbers and id lists as text, and find neighbouring walls.
 * The query overloads pass work down a chain: a class name is resolved by GetTypeBySimpleName, a
 * broader collector overload gathers candidates, and per-element rules then accept or drop each
 * one.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB.Mechanical;
using Autodesk.Revit.DB.Electrical;
using Autodesk.Revit.DB.Plumbing;
using Autodesk.Revit.UI;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.Attributes;
using System.Xml.Serialization;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        #region helper functions

        /// <summary>
        /// Returns the text after the last dot, e.g. "Autodesk.Revit.DB.Wall" gives "Wall"; a name
        /// with no dot gives an empty string rather than the input.
        /// </summary>
        public static string GetShortName(string typeName)
        {
            int index = typeName.LastIndexOf(".");
            if (index > -1)
            {
                string result = typeName.Substring(index + 1);
                return result;
            }
            return "";
        }

        /// <summary>
        /// Only the direct base class is checked, so a class one step below DetailCurve or
        /// ModelCurve (such as DetailLine or ModelLine) is widened to that base; any other type,
        /// including Element itself, comes back unchanged.
        /// </summary>
        public static Type GetReplacementCurveType(Type type)
        {
            if (type.BaseType != null)
            {
                if (type.BaseType == typeof(DetailCurve))
                {
                    return typeof(DetailCurve);
                }
                else
                {
                    if (type.BaseType == typeof(ModelCurve))
                    {
                        return typeof(ModelCurve);
                    }

                }
            }

            return type;
        }

        /// <summary>
        /// simple name e.g. RoomSeparationLine
        /// </summary>
        /// <param name="assembly"></param>
        /// <param name="typeString"></param>
        /// <returns></returns>
        public static Type GetTypeBySimpleName(System.Reflection.Assembly assembly, string typeString)
        {
            // Scans every type in the assembly, but only concrete, non-enum classes deriving from
            // Element are compared. The part after the last dot of FullName must equal typeString
            // exactly, with case counted.
            Type[] Types = assembly.GetTypes();
            Type type = null;
            List<Type> Names = new List<Type>();
            Type aType = typeof(Element);
            foreach (Type t in Types)
            {
                if (t != null && !t.IsAbstract && t.IsClass && !t.IsEnum)
                {
                    if (t.IsSubclassOf(aType))
                    {
                        Names.Add(t);
                        string fullName = t.FullName;
                        int index = fullName.LastIndexOf(".");
                        if (index > -1)
                        {
                            string result = fullName.Substring(index + 1);
                            // No break here, so if several classes share the simple name, the last
                            // one met in GetTypes order wins.
                            if (result == typeString)
                            {
                                type = t;
                            }
                        }
                    }
                }
            }

            // An unknown name falls back to Element, so the result is never null and a misspelt
            // name widens the query rather than emptying it.
            if (type == null)
            {
                type = typeof(Element);
            }

            return GetReplacementCurveType(type);
        }

        /// <summary>
        /// Filters the result of the category/class overload. Nested family instances are dropped,
        /// and -10 as LevelId means no level filter. Otherwise an element is kept only when
        /// GetLevel finds a level whose id equals LevelId, so elements without a level are dropped.
        /// Any exception is logged and the elements gathered so far are returned.
        /// </summary>
        public static List<Element> GetElements(UIApplication app, BuiltInCategory builtInCategory, Type objectType, int LevelId)
        {
            List<Element> elements = new List<Element>();
            try
            {
                List<Element> EPElements = GetElements(app, builtInCategory, objectType);
                foreach (Element element in EPElements)
                {
                    bool accept = false;
                    // A FamilyInstance with a SuperComponent is nested inside another family
                    // instance; only top-level instances are accepted, while all other element
                    // kinds pass.
                    FamilyInstance aDoor = element as FamilyInstance;
                    if (aDoor != null)
                    {
                        if (aDoor.SuperComponent == null)
                        {
                            accept = true;
                        }
                    }
                    else
                    {
                        accept = true;
                    }
                    if (accept)
                    {
                        if (LevelId == -10)
                        {
                            elements.Add(element);
                        }
                        else
                        {
                            Level level = GetLevel(element);
                            if (level != null)
                            {
                                if (level.Id.IntegerValue == LevelId)
                                {
                                    elements.Add(element);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                Log("Error", exc);
            }
            
            return elements;
        }

        /// <summary>
        /// Same filtering as the level overload, but the class is resolved from its simple name and
        /// the "all levels" marker here is -10000000, not -10.
        /// </summary>
        public static List<Element> GetElements(UIApplication app, String typeString, int LevelId, int designOptionId, int phaseId)
        {
            List<Element> elements = new List<Element>();
            try
            {
                Type type = null;
                // Looks the name up in the assembly that defines Room, so only classes from that
                // assembly can match.
                Assembly assembly = System.Reflection.Assembly.GetAssembly(typeof(Autodesk.Revit.DB.Architecture.Room));
                type = GetTypeBySimpleName(assembly, typeString);
                if (type != null)
                {
                    List<Element> EPElements = GetElements(app, type);
                    foreach (Element element in EPElements)
                    {
                        bool accept = false;
                        FamilyInstance aDoor = element as FamilyInstance;
                        if (aDoor != null)
                        {
                            if (aDoor.SuperComponent == null)
                            {
                                accept = true;
                            }
                        }
                        else
                        {
                            accept = true;
                        }
                        if (accept)
                        {
                            if (LevelId == -10000000)
                            {
                                elements.Add(element);
                            }
                            else
                            {
                                Level level = GetLevel(element);
                                
                                if (level != null)
                                {
                                    if (level.Id.IntegerValue == LevelId)
                                    {
                                        elements.Add(element);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                Log("Error", exc);
            }
            
            return elements;
        }

        /// <summary>
        /// Resolves the class from typeString and the category from ost_categoryString, then
        /// applies up to three independent rules. The level and phase rules apply only when their
        /// id resolves to a Level or Phase in the given document. An id that resolves to nothing or
        /// to another kind of element switches that rule off instead of rejecting everything.
        /// Candidates themselves come from the category/class overload, which takes its elements
        /// via app.
        /// </summary>
        public static List<Element> GetElements(UIApplication app, Document document, string ost_categoryString, String typeString, int LevelId, int designOptionId, int phaseId)
        {
            List<Element> elements = new List<Element>();
            Level level = (GetElement(document, new ElementId(LevelId)) as Level);
            DesignOption designOption = (GetElement(document, new ElementId(designOptionId)) as DesignOption);
            Phase phase = (GetElement(document, new ElementId(phaseId)) as Phase);

            try
            {
                Type type = null;
                Assembly assembly = System.Reflection.Assembly.GetAssembly(typeof(Autodesk.Revit.DB.Architecture.Room));
                type = GetTypeBySimpleName(assembly, typeString);
                if (type != null)
                {
                    bool isCategory = true;
                    // An unrecognised category name yields INVALID, and then nothing is collected
                    // and the list stays empty.
                    BuiltInCategory builtInCategory = GetBuiltInCategoryByName(ost_categoryString);
                    if (builtInCategory == BuiltInCategory.INVALID)
                    {
                        isCategory = false;
                    }

                    if (isCategory)
                    {
                        List<Element> EPElements = GetElements(app, builtInCategory, type);
                        foreach (Element element in EPElements)
                        {
                            bool accept = false;
                            FamilyInstance aDoor = element as FamilyInstance;
                            if (aDoor != null)
                            {
                                if (aDoor.SuperComponent == null)
                                {
                                    accept = true;
                                }
                            }
                            else
                            {
                                accept = true;
                            }
                            if (accept)
                            {
                                // Example: LevelId resolving to a Level with id 311 keeps only
                                // elements whose GetLevelIDValue is 311; an unresolved LevelId
                                // leaves rule1 true for every element.
                                bool rule1 = true;
                                if (level != null)
                                {
                                    rule1 = GetLevelIDValue(element) == level.Id.IntegerValue;
                                }

                                bool rule2 = true;
                                // When designOptionId does not resolve to a DesignOption, -1 is a
                                // special value: only elements whose GetDesignOptionIDValue also
                                // returns -1 pass. Any other unresolved id disables the rule.
                                if (designOption != null)
                                {
                                    rule2 = GetDesignOptionIDValue(element) == designOption.Id.IntegerValue;
                                }
                                else if (designOptionId == -1)
                                {
                                    rule2 = GetDesignOptionIDValue(element) == designOptionId;
                                }

                                bool rule3 = true;
                                if (phase != null)
                                {
                                    rule3 = GetPhaseIDValue(element) == phase.Id.IntegerValue;
                                }

                                if ((rule1) && (rule2) && (rule3))
                                {
                                    elements.Add(element);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                Log("Error", exc);
            }
            return elements;
        }

        /// <summary>
        /// Walks the set from the start and returns the first entry that is an Element, or null for
        /// an empty set or one with no Element entries.
        /// </summary>
        public static Element GetFirst(ElementSet eleSet)
        {
            
            ElementSetIterator i = eleSet.ForwardIterator();
            i.Reset();
            while (i.MoveNext())
            {
                object o = i.Current;
                Element first = o as Element;
                if (first != null)
                {
                    return first;
                }
            }
            return null;
        }
        #endregion

        #region log
        public static void SaveCommandToFile()
        {
        }

        public static void SaveResultToFile()
        {
        }
        #endregion
        #region hosted

        /// <summary>
        /// Collects every FamilyInstance in the given document that reports a host; unhosted
        /// instances are left out. Order follows the collector.
        /// </summary>
        public static List<FamilyInstance> GetHostedElements(UIApplication app, Document document)
        {
            List<FamilyInstance> eleList = new List<FamilyInstance>();

            FilteredElementCollector collector = new FilteredElementCollector(document);
            ICollection<Element> elements = collector.OfClass(typeof(FamilyInstance)).ToElements();


            foreach (Element element in elements)
            {
                if (element is FamilyInstance)
                {
                    FamilyInstance aFamilyInstance = element as FamilyInstance;
                    if (aFamilyInstance != null)
                    {
                        if (aFamilyInstance.Host != null)
                        {
                            eleList.Add(aFamilyInstance);
                        }
                    }
                }
            }

            return eleList;

        }
        #endregion

        /// <summary>
        /// Uses the active document of the UI session and drops ElementType entries, so only placed
        /// instances of the category remain.
        /// </summary>
        public static List<Element> GetElements(UIApplication app, Category category)
        {
            Document document = app.ActiveUIDocument.Document;
            List<Element> elements = new List<Element>();
            FilteredElementCollector collector = new FilteredElementCollector(document);
            ICollection<Element> eCol = collector.OfCategoryId(category.Id).ToElements();

            foreach (Element element in eCol)
            {
                if (!(element is ElementType))
                {
                    elements.Add(element);
                }
            }
            return elements;
        }

        /// <summary>
        /// Category counterpart of the string-based query: instances of builtInCategory in the
        /// active document pass the same level, design option and phase rules. Unresolvable level
        /// and phase ids switch their rule off, and an unresolved designOptionId of -1 requires
        /// elements with design option value -1.
        /// </summary>
        public static List<Element> GetElements(UIApplication app, BuiltInCategory builtInCategory, int levelIDValue, int designOptionId, int phaseId)
        {

            Document document = app.ActiveUIDocument.Document;
            Level level = (GetElement(document, new ElementId(levelIDValue)) as Level);
            DesignOption designOption = (GetElement(document, new ElementId(designOptionId)) as DesignOption);
            Phase phase = (GetElement(document, new ElementId(phaseId)) as Phase);
            List<Element> elements = new List<Element>();
            FilteredElementCollector collector = new FilteredElementCollector(document);
            ICollection<Element> eCol = collector.OfCategory(builtInCategory).ToElements();

            foreach (Element element in eCol)
            {
                if (!(element is ElementType))
                {
                    bool rule1 = true;
                    if (level != null)
                    {
                        rule1 = GetLevelIDValue(element) == level.Id.IntegerValue;
                    }

                    bool rule2 = true;
                    if (designOption != null)
                    {
                        rule2 = GetDesignOptionIDValue(element) == designOption.Id.IntegerValue;
                    }
                    else if (designOptionId == -1)
                    {
                        rule2 = GetDesignOptionIDValue(element) == designOptionId;
                    }

                    bool rule3 = true;
                    if (phase != null)
                    {
                        rule3 = GetPhaseIDValue(element) == phase.Id.IntegerValue;
                    }

                    if ((rule1) && (rule2) && (rule3))
                    {
                        elements.Add(element);
                    }
                }
            }
            return elements;
        }

        /// <summary>
        /// Unfiltered base for the category queries: every non-type element of the category in the
        /// active document, in collector order.
        /// </summary>
        public static List<Element> GetElements(UIApplication app, BuiltInCategory builtInCategory)
        {

            Document document = app.ActiveUIDocument.Document;
            List<Element> elements = new List<Element>();
            FilteredElementCollector collector = new FilteredElementCollector(document);
            ICollection<Element> eCol = collector.OfCategory(builtInCategory).ToElements();

            foreach (Element element in eCol)
            {
                if (!(element is ElementType))
                {
                    elements.Add(element);
                }
            }
            return elements;
        }


        #region color

        /// <summary>
        /// Expects three three-digit decimal fields, e.g. "000200255" gives r=0, g=200, b=255. If
        /// parsing fails, the fields read before the failure are kept and the rest stay 0; e.g.
        /// "012034" gives r=12, g=34, b=0, and the exception is logged.
        /// </summary>
        public static Autodesk.Revit.DB.Color GetRevitColorFromString(string colorString)
        {
            int r = 0;
            int g = 0;
            int b = 0;
            Color color;
            try
            {
                r = Convert.ToInt32(colorString.Substring(0, 3));
                g = Convert.ToInt32(colorString.Substring(3, 3));
                b = Convert.ToInt32(colorString.Substring(6, 3));

            }
            catch (Exception exc)
            {
                Log("Error", exc);
            }
            color = new Color((Byte)r, (Byte)g, (Byte)b);
            return color;
        }
        //special version to avoid pure white and black when searching
        public static Autodesk.Revit.DB.Color GetAlternativeRevitColorFromString(string colorString)
        {
            //colorString like 000200255/
            int r = 0;
            int g = 0;
            int b = 0;
            Color color;

            try
            {
                // Parses like GetRevitColorFromString, then nudges each channel off the extremes:
                // 0 becomes 1 and 255 becomes 254, so "000200255" gives (1, 200, 254). Only the
                // exact values 0 and 255 are changed.
                r = Convert.ToInt32(colorString.Substring(0, 3));
                g = Convert.ToInt32(colorString.Substring(3, 3));
                b = Convert.ToInt32(colorString.Substring(6, 3));

            }
            catch (Exception exc)
            {
                Log("Error", exc);
            }
            //for searches in Revit avoid pure black, because Revit reduces colors from rgb to 0000000 and selects all elements without color
            if (r == 0)
            {
                r++;
            }
            if (g == 0)
            {
                g++;
            }
            if (b == 0)
            {
                b++;
            }
            //avoid pure white, because Revit enlarges colors from rgb to 0xffffffff and selects all elements without color
            if (r == 255)
            {
                r--;
            }
            if (g == 255)
            {
                g--;
            }
            if (b == 255)
            {
                b--;
            }

            color = new Color((Byte)r, (Byte)g, (Byte)b);
            return color;
        }

        /// <summary>
        /// The integer is read as 0xAARRGGBB and alpha is discarded, e.g. 0x00FF8000 gives R=255,
        /// G=128, B=0.
        /// </summary>
        public static Autodesk.Revit.DB.Color GetRevitColorFromColor(int value)
        {
            System.Drawing.Color systemColor = System.Drawing.Color.FromArgb(value);
            return new Color(systemColor.R, systemColor.G, systemColor.B);
        }
        public static Autodesk.Revit.DB.Color GetRevitColorFromColor(System.Drawing.Color inputColor)
        {
            return new Color(inputColor.R, inputColor.G, inputColor.B);
        }

        /// <summary>
        /// Integer division truncates, so 50 percent gives 127 and 100 gives 255. FromArgb throws
        /// ArgumentException for alpha outside 0–255, so alphaInPercent must lie in 0–100; 101
        /// already gives 257.
        /// </summary>
        public static System.Drawing.Color GetSystemColorFromRevitColor(Autodesk.Revit.DB.Color revitColor, int alphaInPercent)
        {
            // Alpha is taken from alphaInPercent, scaled from 0-100 to 0-255.
            return System.Drawing.Color.FromArgb(alphaInPercent * 255 / 100, revitColor.Red, revitColor.Green, revitColor.Blue);
        }



        #endregion


        /// <summary>
        /// Category-object variant of the level filter: nested family instances are dropped, -10
        /// means any level, and otherwise GetLevel must return a level with the given id. Failures
        /// are logged, and the elements gathered so far are returned.
        /// </summary>
        public static List<Element> GetElements(UIApplication app, Category cat, int LevelId)
        {
            List<Element> elements = new List<Element>();
            try
            {

                List<Element> EPElements = GetElements(app, cat);

                foreach (Element element in EPElements)
                {
                    bool accept = false;
                    FamilyInstance aDoor = element as FamilyInstance;
                    if (aDoor != null)
                    {
                        if (aDoor.SuperComponent == null)
                        {
                            accept = true;
                        }
                    }
                    else
                    {
                        accept = true;
                    }
                    if (accept)
                    {
                        if (LevelId == -10)
                        {
                            elements.Add(element);
                        }
                        else
                        {
                            Level level = GetLevel(element);
                            if (level != null)
                            {
                                if (level.Id.IntegerValue == LevelId)
                                {
                                    elements.Add(element);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                Log("Error", exc);
            }

            return elements;
        }
        #region curves
        /// <summary>
        /// Builds one CurveArray per boundary loop of the space, with each segment converted by
        /// GetBoundCurve in segment order. If Revit returns no segment list, the result is an empty
        /// CurveArrArray.
        /// </summary>
        public static CurveArrArray GetCurvesFromSpace(Space room, SpatialElementBoundaryLocation location, bool includeFreeFaces)
        {
            CurveArrArray curveArrArray = new CurveArrArray();
            SpatialElementBoundaryOptions boundaryOptions = new SpatialElementBoundaryOptions();
            boundaryOptions.SpatialElementBoundaryLocation = (SpatialElementBoundaryLocation)location;
            boundaryOptions.StoreFreeBoundaryFaces = includeFreeFaces;
            IList<IList<BoundarySegment>> boundSegList = room.GetBoundarySegments(boundaryOptions);
            if (boundSegList != null)
            {
                foreach (IList<BoundarySegment> boundSegs in boundSegList)
                {
                    CurveArray curveArray = new CurveArray();
                    foreach (BoundarySegment sourceSeg in boundSegs)
                    {
                        Curve curve = GetBoundCurve(sourceSeg);
                        curveArray.Append(curve);
                    }
                    curveArrArray.Append(curveArray);
                }
            }
            return curveArrArray;
        }

        /// <summary>
        /// Same loop-to-CurveArray conversion as GetCurvesFromSpace, applied to a Room; the options
        /// decide which wall face bounds the room and whether free boundary faces are kept.
        /// </summary>
        public static CurveArrArray GetCurvesFromRoom(Room room, SpatialElementBoundaryLocation location, bool includeFreeFaces)
        {
            CurveArrArray curveArrArray = new CurveArrArray();
            SpatialElementBoundaryOptions boundaryOptions = new SpatialElementBoundaryOptions();
            boundaryOptions.SpatialElementBoundaryLocation = (SpatialElementBoundaryLocation)location;
            boundaryOptions.StoreFreeBoundaryFaces = includeFreeFaces;
            IList<IList<BoundarySegment>> boundSegList = room.GetBoundarySegments(boundaryOptions);
            if (boundSegList != null)
            {
                foreach (IList<BoundarySegment> boundSegs in boundSegList)
                {
                    CurveArray curveArray = new CurveArray();
                    foreach (BoundarySegment sourceSeg in boundSegs)
                    {
                        Curve curve = GetBoundCurve(sourceSeg);
                        curveArray.Append(curve);
                    }
                    curveArrArray.Append(curveArray);
                }
            }

            return curveArrArray;
        }

        /// <summary>
        /// Flattens all boundary loops, measured at the finish face with free faces included, into
        /// one list, so loop membership is lost. With moveToZero, each curve is passed through the
        /// transform GetTranslation builds from the minimum point that GetExtends reports.
        /// </summary>
        public static List<Curve> GetBoundaryCurvesFromRoom(UIApplication app, Room room, bool moveToZero)
        {
            List<Curve> curves = new List<Curve>();
            CurveArrArray curveArrArray = new CurveArrArray();
            bool includeFreeFaces = true;

            curveArrArray = GetCurvesFromRoom(room, SpatialElementBoundaryLocation.Finish, includeFreeFaces);
            if (moveToZero)
            {
                XYZ minPoint = app.Application.Create.NewXYZ();
                XYZ maxPoint = app.Application.Create.NewXYZ();
                XYZ transPoint = app.Application.Create.NewXYZ();
                XYZ sizePoint = app.Application.Create.NewXYZ(transPoint.Subtract(minPoint));
                XYZ newMaxPoint = app.Application.Create.NewXYZ(sizePoint.Add(transPoint));
                // The points created above are overwritten here through the out parameters; only
                // minPoint is used afterwards.
                GetExtends(app, curveArrArray, out minPoint, out maxPoint, out transPoint, false);

                Transform translation = GetTranslation(minPoint);
                foreach (CurveArray curveArray in curveArrArray)
                {
                    foreach (Curve curve in curveArray)
                    {
                        curves.Add(GetTransformed(curve, translation));
                    }
                }
            }
            else
            {
                foreach (CurveArray curveArray in curveArrArray)
                {
                    foreach (Curve curve in curveArray)
                    {
                        curves.Add(curve);
                    }
                }

            }
            return curves;
        }

        /// <summary>
        /// Sums the curve lengths of one loop; an empty loop gives 0.
        /// </summary>
        public static double GetRingLength(CurveArray ring)
        {
            double length = 0;
            foreach (Curve curve in ring)
            {
                length += curve.Length;
            }
            return length;
        }

        /// <summary>
        /// Returns the zero-based index of the longest loop by total length. Lengths 10, 25, 25
        /// give 1, because only a strictly greater length replaces the best. An empty array, or one
        /// where every loop has length 0, gives -1.
        /// </summary>
        public static int GetMaximumRingIndex(ref CurveArrArray rings)
        {
            double maxLength = 0;
            int index = -1;
            int currIndex = -1;
            foreach (CurveArray ring in rings)
            {
                currIndex++;
                double length = GetRingLength(ring);
                if (length > maxLength)
                {
                    maxLength = length;
                    index = currIndex;
                }
            }
            return index;
        }

        #endregion

        #region string functions
        /// <summary>
        /// Produces sampleText followed by a number not yet in existingNames. Starting from 1, it
        /// takes the largest number found after sampleText in any name containing it, then counts
        /// up while the candidate exists. Example: "Wall" with {"Wall", "Wall1", "Wall3"} gives max
        /// 3; "Wall3" exists, so the result is "Wall4".
        /// </summary>
        public static string GetNewName(string sampleText, ref List<string> existingNames)
        {
            string name = "";
            int max = 1;
            foreach (string s in existingNames)
            {
                if (s.Contains(sampleText))
                {
                    // Takes everything after the first occurrence of sampleText; a name like
                    // "Wall" (nothing after) or "Wall2a" fails Convert.ToInt32, is logged and
                    // ignored.
                    string endString = s.Substring(s.IndexOf(sampleText) + sampleText.Length);
                    try
                    {
                        int nameNumber = Convert.ToInt32(endString);
                        if (nameNumber > max)
                        {
                            max = nameNumber;
                        }
                    }
                    catch (Exception exc)
                    {
                        Log("Error", exc);
                    }
                    
                }
            }

            // The while loop guarantees that the returned name is not already in the list, even
            // when the highest number comes from a name that only contains sampleText inside a
            // longer string.
            while (existingNames.Contains(sampleText + max))
            {
                max++;
            }

            name = sampleText + max;

            return name;
        }

        /// <summary>
        /// Scales each coordinate by factor and joins them as "(x/y/z)" using the fixed-digit
        /// number format below.
        /// </summary>
        public static string Format(XYZ point, double factor, int digits)
        {
            return "(" + Format(point.X * factor, digits) + "/" + Format(point.Y * factor, digits) + "/" + Format(point.Z * factor, digits) + ")";
        }

        /// <summary>
        /// Same "(x/y/z)" layout, but each scaled coordinate is rendered by Show instead of a fixed
        /// digit count.
        /// </summary>
        public static string Format(XYZ point, double factor)
        {
            return "(" + Show(point.X * factor) + "/" + Show(point.Y * factor) + "/" + Show(point.Z * factor) + ")";
        }

        /// <summary>
        /// Values within 1e-8 of zero print as "0", so tiny negatives never appear as "-0". Only
        /// digits of 2, 4, 6, 8 or 10 select a pattern; any other count leaves the text empty.
        /// Example: 1.5 with 2 digits gives "1.50", even in a culture that would print "1,50".
        /// </summary>
        public static string Format(double d, int digits)
        {
            string text = "";
            if (Math.Abs(d) < 0.00000001)
            {
                //avoid -0 for in and out geometry
                d = 0;
                text = string.Format("{0:0}", d);
            }
            else
            {
                if (digits == 2)
                {
                    text = string.Format("{0:0.00}", d);
                }
                if (digits == 4)
                {
                    text = string.Format("{0:0.0000}", d);
                }
                if (digits == 6)
                {
                    text = string.Format("{0:0.000000}", d);
                }
                if (digits == 8)
                {
                    text = string.Format("{0:0.00000000}", d);
                }
                if (digits == 10)
                {
                    text = string.Format("{0:0.0000000000}", d);
                }
                //the English format with dot is essential for better geometry comparison
                //the culture may format with a comma, so it must be translated back
                text = text.Replace(",", ".");
            }
            return text;

        }
        #endregion

        #region geometry analysis
        /// <summary>
        /// Builds a closed profile from an arc through centre−radius·Z, centre+radius·Z and
        /// centre+radius·X, closed by a line between the arc's two ends. The profile is revolved
        /// through a full turn, 0 to 2π, about the frame placed at centre.
        /// </summary>
        public static Solid GetSphereAt(UIApplication app, XYZ centre, double radius)
        {
            Frame currPlane = new Frame(centre, XYZ.BasisX, XYZ.BasisY, XYZ.BasisZ);
            Arc arc = CreateArc(app, centre - radius * XYZ.BasisZ, centre + radius * XYZ.BasisZ, centre + radius * XYZ.BasisX);
            
            // The line joins the arc's end back to its start so the CurveLoop is closed, which
            // CreateRevolvedGeometry requires.
            Line line = CreateLine(app, GetEndPoint(arc, 1), GetEndPoint(arc, 0));
            
            CurveLoop curveLoop = new CurveLoop();
            curveLoop.Append(arc);
            curveLoop.Append(line);
            List<CurveLoop> curveLoops = new List<CurveLoop>(1);
            curveLoops.Add(curveLoop);
            return GeometryCreationUtilities.CreateRevolvedGeometry(currPlane, curveLoops, 0, 2 * Math.PI);
        }

        /// <summary>
        /// index selects an end of the wall's location curve (0 or 1). The ids of all walls joined
        /// there are returned, with the wall itself removed and non-wall elements ignored. Throws
        /// if the wall's location is not a LocationCurve.
        /// </summary>
        public static List<int> GetElementsAtJoin(UIApplication app, Autodesk.Revit.DB.Wall wall, int index)
        {
            List<int> neighborIDs = new List<int>();
            Autodesk.Revit.DB.Document document = app.ActiveUIDocument.Document;
            double VerticalOffset = wall.WallType.Width;
            LocationCurve locCurve = wall.Location as LocationCurve;

            ElementArray connectedWalls = locCurve.get_ElementsAtJoin(index);
            foreach (Element e in connectedWalls)
            {
                Autodesk.Revit.DB.Wall connectedWall = e as Autodesk.Revit.DB.Wall;
                if (connectedWall != null)
                {
                    if (connectedWall.Id.IntegerValue != wall.Id.IntegerValue)
                    {
                        neighborIDs.Add(connectedWall.Id.IntegerValue);
                    }
                }
            }
            return neighborIDs;
        }

        /// <summary>
        /// Joins element ids with commas and no trailing comma, e.g. ids 5, 7, 9 give "5,7,9"; an
        /// empty list gives an empty string.
        /// </summary>
        public static string GetList(ref List<FamilyInstance> indices)
        {
            string str = "";
            if (indices.Count == 0)
            {
                return str;
            }
            int i = 0;
            foreach (FamilyInstance index in indices)
            {
                int pId = index.Id.IntegerValue;
                str += pId.ToString();

                if (i != indices.Count - 1)
                {
                    str += ",";
                }
                i++;
            }
            return str;
        }

        /// <summary>
        /// Same comma-joined layout as the FamilyInstance overload, taking the integer value of
        /// each ElementId.
        /// </summary>
        public static string GetList(ref List<ElementId> indices)
        {
            string str = "";
            if (indices.Count == 0)
            {
                return str;
            }
            int i = 0;
            foreach (ElementId index in indices)
            {
                int pId = index.IntegerValue;
                str += pId.ToString();

                if (i != indices.Count - 1)
                {
                    str += ",";
                }
                i++;
            }
            return str;
        }

        /// <summary>
        /// Same comma-joined layout for plain integers, e.g. [3, 4] gives "3,4".
        /// </summary>
        public static string GetList(ref List<int> indices)
        {
            string str = "";
            if (indices.Count == 0)
            {
                return str;
            }
            int i = 0;
            foreach (int index in indices)
            {
                str += index.ToString();

                if (i != indices.Count - 1)
                {
                    str += ",";
                }
                i++;
            }
            return str;
        }

        /// <summary>
        /// Union of the walls joined at end 0 and end 1, with end 0 first and each id kept once,
        /// e.g. end 0 {12, 15} and end 1 {15, 20} give [12, 15, 20].
        /// </summary>
        public static List<int> GetNeighborsAtEnds(UIApplication app, Autodesk.Revit.DB.Wall wall)
        {
            List<int> neighborIDs = new List<int>();

            //analyze ends of wall
            List<int> neighborIDs0 = GetElementsAtJoin(app, wall, 0);
            foreach (int id in neighborIDs0)
            {
                if (neighborIDs.IndexOf(id) == -1)
                {
                    neighborIDs.Add(id);
                }
            }
            List<int> neighborIDs1 = GetElementsAtJoin(app, wall, 1);
            foreach (int id in neighborIDs1)
            {
                if (neighborIDs.IndexOf(id) == -1)
                {
                    neighborIDs.Add(id);
                }
            }
            return neighborIDs;

        }

        /// <summary>
        /// Finds walls whose end is joined to this wall somewhere other than its own ends, i.e.
        /// T-style joins along its side. Candidates are walls whose bounding box meets this wall's
        /// box scaled by 2. A wall without a bounding box gives an empty list.
        /// </summary>
        public static List<int> GetNeighborsAtSides(UIApplication app, Autodesk.Revit.DB.Wall wall)
        {
            List<int> neighborIDs = new List<int>();
            int currID = wall.Id.IntegerValue;

            Autodesk.Revit.DB.Document document = app.ActiveUIDocument.Document;

            BoundingBoxXYZ BBox = wall.get_BoundingBox(null);
            if (BBox != null)
            {
                Outline outline = new Outline(BBox.Min, BBox.Max);
                outline.Scale(2);
                BoundingBoxIntersectsFilter bboxFilter =
              new BoundingBoxIntersectsFilter(outline);

                // Combine with class filter:

                ElementFilter classFilter = new ElementClassFilter(typeof(Autodesk.Revit.DB.Wall));

                LogicalAndFilter levelFilter = new LogicalAndFilter(bboxFilter, classFilter);

                FilteredElementCollector toolCollector = new FilteredElementCollector(document)
                  .Excluding(new List<ElementId> { wall.Id })
                  .WherePasses(levelFilter);

                // Walls already joined at this wall's ends are skipped, so an end-to-end neighbour
                // is not also counted as a side neighbour.
                List<int> neighborIDsEnd = GetNeighborsAtEnds(app, wall);

                foreach (Element currElement in toolCollector)
                {
                    if (neighborIDsEnd.IndexOf(currElement.Id.IntegerValue) == -1)
                    {
                        // Each candidate's own end joins are queried, which costs two join lookups
                        // per candidate; the candidate counts only if this wall appears among
                        // them.
                        List<int> neighborIDs2 = GetNeighborsAtEnds(app, currElement as Autodesk.Revit.DB.Wall);
                        if (neighborIDs2.IndexOf(currID) > -1)
                        {
                            neighborIDs.Add(currElement.Id.IntegerValue);
                        }
                    }
                }
            }
            return neighborIDs;
        }

        /// <summary>
        /// Table-based version of the side search: returns every wall whose end-join list in
        /// connections contains this wall. Unlike GetNeighborsAtSides it does not exclude this
        /// wall's own end neighbours, so {1:[2], 2:[1,3], 3:[]} gives [2] for wall 1.
        /// </summary>
        public static List<int> GetNeighborsAtTheSides(UIApplication app, Autodesk.Revit.DB.Wall wall, ref Dictionary<int, List<int>> connections)
        {
            List<int> neighborIDs = new List<int>();
            foreach (KeyValuePair<int, List<int>> kvp in connections)
            {
                if (kvp.Key != wall.Id.IntegerValue)
                {
                    if (kvp.Value.IndexOf(wall.Id.IntegerValue) > -1)
                    {
                        neighborIDs.Add(kvp.Key);
                    }
                }

            }
            return neighborIDs;

        }
        /// <summary>
        /// Builds the table used by GetNeighborsAtTheSides, mapping each wall id to the ids joined
        /// at its two ends; Dictionary.Add throws if the same id comes twice.
        /// </summary>
        public static Dictionary<int, List<int>> GetGlobalEndConnections(UIApplication app, Document doc)
        {
            Dictionary<int, List<int>> connections = new Dictionary<int, List<int>>();

            List<Autodesk.Revit.DB.Wall> walls = GetElements<Autodesk.Revit.DB.Wall>(app, doc);
            foreach (Autodesk.Revit.DB.Wall wall in walls)
            {
                int currID = wall.Id.IntegerValue;
                List<int> neighborIDs = GetNeighborsAtEnds(app, wall);
                connections.Add(currID, neighborIDs);
            }
            return connections;
        }
        #endregion


    }
}
