/*
 * Converts a Revit door or window family instance into a GInfoCADObject whose parameters array
 * holds typed GInfoFeld fields, chosen by a caller-supplied list of parameter names. The converter
 * reads size, rooms, mark, comments and level once. It then walks the name list, emitting built-in
 * fields for names found in defaultWindowParams or defaultDoorParams and delegating any other name
 * to GetGInfoFieldAndValueByParameter. It reads shared class state (isMetric, m_revit, m_v3d,
 * hostingDict, m_currentBuildingID). The co-host helpers sort the per-element id lists held in
 * hostingDict in place, so every later reader sees the distance order.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;
using Autodesk.Revit.Attributes;

using RevitObjects;
using Autodesk.Revit.DB.Architecture;
using log4net;
using Autodesk.Revit.DB.Structure;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using System.Xml;

namespace RevitTCPServerPlugin
{
    public partial class Command_GInfo : IExternalCommand
    {
        // ------------------------------------------------------------------------------
        // --- convert to GInfoCADObject ---
        private GInfoCADObject GetGInfoCADObjectFromRevitElement(FamilyInstance element, bool isWindow, ref List<string> parameters)
        {
            // The object is built first with fixed type codes and bilingual labels; its parameters
            // array is filled only at the end, after all fields are collected.
            GInfoCADObject gICADObject = null;

            if (isWindow) gICADObject = new GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBWINDOW", "Fenster", "Window", element.Name);
            else gICADObject = new GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBDOOR", "Tür", "Door", element.Name);

            double height = 0.0;
            double width = 0.0;

            // Revit stores lengths in feet, so multiplying by 0.3048 gives metres: a 3 ft width
            // becomes 0.9144. These metric values are used only when isMetric is set; the feet
            // branches below re-read the raw value instead.
            height = GetHeightOrWidthFromObject(element, isWindow, false) * 0.3048;    // for correct calculation of roomHeights we need meters 
            width = GetHeightOrWidthFromObject(element, isWindow, true) * 0.3048;

            // -- try to find toRoom-parameter
            int toRoomID = -1;
            // Each lookup sits in its own try block so that a failure in one leaves its default
            // (-1 or empty string) and does not stop the other fields from being built.
            try
            {
                // The room lookup is called with null as its second argument; a null result is
                // only logged, and toRoomID stays -1 in the output field.
                Autodesk.Revit.DB.Architecture.Room toRoom = RevitTCPServerPlugin.GetToRoom(element, null);
                if (toRoom != null) toRoomID = toRoom.Id.IntegerValue;
                else RevitTCPServerPlugin.Log("Element has no toRoom property: " + element.Id.IntegerValue);
            }
            catch (Exception e)
            {
                RevitTCPServerPlugin.Log("Error", e);
            }

            // -- try to find fromRoom-parameter
            int fromRoomID = -1;
            try
            {
                // This mirrors the toRoom lookup; a missing room is reported as -1 rather than
                // omitted, so TOROOM and FROMROOM fields are always emitted when requested.
                Autodesk.Revit.DB.Architecture.Room fromRoom = RevitTCPServerPlugin.GetFromRoom(element, null);
                if (fromRoom != null) fromRoomID = fromRoom.Id.IntegerValue;
                else RevitTCPServerPlugin.Log("Element has no fromRoom property: " + element.Id.IntegerValue);
            }
            catch (Exception e)
            {
                RevitTCPServerPlugin.Log("Error", e);
            }

            // -- try to find name-parameter
            string mark = "";
            try
            {
                // If the element has no mark parameter, get_Parameter yields null and the
                // dereference throws; the catch then logs it and mark keeps its empty default.
                mark = element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).AsString();
            }
            catch (Exception e)
            {
                RevitTCPServerPlugin.Log("Error", e);
            }

            // -- try to find comment-parameter
            string comments = "";
            try
            {
                // This follows the same pattern as mark: an absent comments parameter is caught
                // and logged, and comments stays empty.
                comments = element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).AsString();
            }
            catch (Exception e)
            {
                RevitTCPServerPlugin.Log("Error", e);
            }

            // -- try to find level-parameter
            int levelID = -1;
            // The level lookup is not wrapped in a try block, so an exception here leaves this
            // method instead of defaulting levelID; a null level only leaves it at -1.
            Autodesk.Revit.DB.Level tmpLevel = RevitTCPServerPlugin.GetLevel(element);
            if (tmpLevel != null)
            {
                levelID = tmpLevel.Id.IntegerValue;
            }

            // Fields are added in the order of the requested names, and a name listed twice
            // produces two fields. Matching uses case-sensitive string equality.
            List<GInfoFeld> gInfoList = new List<GInfoFeld>();
            foreach (string pName in parameters)
            {

                // --- DEFAULT ---
                if (isWindow)
                {
                    // Only names in the default set get the hard-coded handling below. Any other
                    // name is treated as a user-defined Revit parameter.
                    if (defaultWindowParams.Contains(pName))
                    {
                        if (pName.Equals("WIDTH"))
                        {
                            // in Meter
                            if (isMetric)
                            {
                                // The metric width is the precomputed metre value, formatted with
                                // a dot separator, for example 0.9144 gives "0.9144".
                                gInfoList.Add(new GInfoFeld("WIDTH", "Breite", "Width", "BREITE", "DOUBLE", 0, true, FormatNumber(width)));
                            }
                            // in Feet
                            else
                            {
                                // In imperial mode the width is fetched again in raw feet, with no
                                // conversion, so the same field name carries feet here and metres
                                // above.
                                gInfoList.Add(new GInfoFeld("WIDTH", "Breite", "Width", "BREITE", "DOUBLE", 0, true, FormatNumber(GetHeightOrWidthFromObject(element, isWindow, true))));
                            }
                        }

                        if (pName.Equals("HEIGHT"))
                        {
                            // in Meter
                            if (isMetric)
                            {
                                gInfoList.Add(new GInfoFeld("HEIGHT", "Höhe", "Height", "HOEHE", "DOUBLE", 0, true, FormatNumber(height)));
                            }
                            // in Feet
                            else
                            {
                                gInfoList.Add(new GInfoFeld("HEIGHT", "Höhe", "Height", "HOEHE", "DOUBLE", 0, true, FormatNumber(GetHeightOrWidthFromObject(element, isWindow, false))));
                            }
                        }

                        if (pName.Equals("TOROOM"))
                        {
                            // Room ids are sent as integer strings, with -1 meaning no room was
                            // found.
                            gInfoList.Add(new GInfoFeld("TOROOM", "Zu Raum", "To room", "ROOM", "INTEGER", 0, true, toRoomID + ""));
                        }

                        if (pName.Equals("FROMROOM"))
                        {
                            gInfoList.Add(new GInfoFeld("FROMROOM", "Von Raum", "From room", "ROOM", "INTEGER", 0, true, fromRoomID + ""));
                        }

                        if (pName.Equals("WINDOWNUMBER"))
                        {
                            gInfoList.Add(new GInfoFeld("WINDOWNUMBER", "Fensternummer", "Window number", "FENSTERNUMMER", "STRING", 255, false, mark));
                        }

                        if (pName.Equals("WINDOWCOMMENT"))
                        {
                            gInfoList.Add(new GInfoFeld("WINDOWCOMMENT", "Kommentare", "Comments", "KOMMENTARE", "STRING", 255, false, comments));
                        }

                        if (pName.Equals("LEVEL"))
                        {
                            gInfoList.Add(new GInfoFeld("LEVEL", "Geschoss", "Level", "LEVEL", "INTEGER", 0, true, levelID + ""));
                        }

                        if (pName.Equals("PHASE"))
                        {
                            // The created phase is looked up by id; if the document has no element
                            // for that id, no PHASE field is emitted at all.
                            if (element.Document.GetElement(element.CreatedPhaseId) != null)
                            {
                                gInfoList.Add(new GInfoFeld("PHASE", "Phase", "Phase", "PHASE", "STRING", 255, true, element.Document.GetElement(element.CreatedPhaseId).Name));
                            }
                        }

                        if (pName.Equals("DESIGN_OPTION"))
                        {
                            // Instances outside any design option have a null DesignOption, so the
                            // field is skipped instead of sent empty.
                            if (element.DesignOption != null)
                            {
                                gInfoList.Add(new GInfoFeld("DESIGN_OPTION", "Entwurfsoption", "Design Option", "ENTWURFSOPTION", "STRING", 255, true, element.DesignOption.Name));
                            }
                        }

                        if (pName.Equals("HOST_ID"))
                        {
                            // The host is the instance's Revit Host, and -1 is returned when there
                            // is none.
                            int hostId = GetHostID(m_revit, element);
                            gInfoList.Add(new GInfoFeld("HOST_ID", "Host", "Host", "HOST", "INTEGER", 0, true, hostId + ""));
                        }

                        if (pName.Equals("CO_HOST_ID"))
                        {
                            // Co-hosts come from hostingDict, sorted by distance from this
                            // element's bounding-box centre. The ids are then serialised into one
                            // string by GetList.
                            List<int> coHostIDs = GetCoHostIDs(m_revit, element);
                            gInfoList.Add(new GInfoFeld("CO_HOST_ID", "CoHost", "CoHost", "COHOST", "STRING", 255, true, RevitTCPServerPlugin.GetList(ref coHostIDs)));
                        }

                        if (pName.Equals("MAIN_MATERIAL_ID"))
                        {
                            // This field is produced only on the window path. The door branch
                            // below has no case for MAIN_MATERIAL_ID, CO_HOST_ID or BBOX_HEIGHT.
                            gInfoList.Add(GetMainMaterialID(element));
                        }

                        if (pName.Equals("BBOX_HEIGHT"))
                        {
                            gInfoList.Add(GetBoundingBoxHeightField(element));
                        }
                    }
                    else // --- USER DEFINED ---
                    {
                        // A null result means no matching parameter was found on the element, and
                        // the name is then silently dropped.
                        GInfoFeld tmpField = GetGInfoFieldAndValueByParameter(element, pName);
                        if (tmpField != null) gInfoList.Add(tmpField);
                    }
                }
                else // (isWindow == false)
                {
                    // The door branch repeats the window cases with DOORNUMBER and DOORCOMMENT in
                    // place of the window names. A door name that is in defaultDoorParams but has
                    // no case here adds nothing.
                    if (defaultDoorParams.Contains(pName))
                    {
                        if (pName.Equals("WIDTH"))
                        {
                            // in Meter
                            if (isMetric)
                            {
                                gInfoList.Add(new GInfoFeld("WIDTH", "Breite", "Width", "BREITE", "DOUBLE", 0, true, FormatNumber(width)));
                            }
                            // in Feet
                            else
                            {
                                gInfoList.Add(new GInfoFeld("WIDTH", "Breite", "Width", "BREITE", "DOUBLE", 0, true, FormatNumber(GetHeightOrWidthFromObject(element, isWindow, true))));
                            }
                        }

                        if (pName.Equals("HEIGHT"))
                        {
                            // in Meter
                            if (isMetric)
                            {
                                gInfoList.Add(new GInfoFeld("HEIGHT", "Höhe", "Height", "HOEHE", "DOUBLE", 0, true, FormatNumber(height)));
                            }
                            // in Feet
                            else
                            {
                                gInfoList.Add(new GInfoFeld("HEIGHT", "Höhe", "Height", "HOEHE", "DOUBLE", 0, true, FormatNumber(GetHeightOrWidthFromObject(element, isWindow, false))));
                            }
                        }

                        if (pName.Equals("TOROOM"))
                        {
                            gInfoList.Add(new GInfoFeld("TOROOM", "Zu Raum", "To room", "ROOM", "INTEGER", 0, true, toRoomID + ""));
                        }

                        if (pName.Equals("FROMROOM"))
                        {
                            gInfoList.Add(new GInfoFeld("FROMROOM", "Von Raum", "From room", "ROOM", "INTEGER", 0, true, fromRoomID + ""));
                        }

                        if (pName.Equals("DOORNUMBER"))
                        {
                            gInfoList.Add(new GInfoFeld("DOORNUMBER", "Türnummer", "Door number", "TUERNUMMER", "STRING", 255, false, mark));
                        }

                        if (pName.Equals("DOORCOMMENT"))
                        {
                            gInfoList.Add(new GInfoFeld("DOORCOMMENT", "Kommentare", "Comments", "KOMMENTARE", "STRING", 255, false, comments));
                        }

                        if (pName.Equals("LEVEL"))
                        {
                            gInfoList.Add(new GInfoFeld("LEVEL", "Geschoss", "Level", "LEVEL", "INTEGER", 0, true, levelID + ""));
                        }

                        if (pName.Equals("PHASE"))
                        {
                            if (element.Document.GetElement(element.CreatedPhaseId) != null)
                            {
                                gInfoList.Add(new GInfoFeld("PHASE", "Phase", "Phase", "PHASE", "STRING", 255, true, element.Document.GetElement(element.CreatedPhaseId).Name));
                            }
                        }

                        if (pName.Equals("DESIGN_OPTION"))
                        {
                            if (element.DesignOption != null)
                            {
                                gInfoList.Add(new GInfoFeld("DESIGN_OPTION", "Entwurfsoption", "Design Option", "ENTWURFSOPTION", "STRING", 255, true, element.DesignOption.Name));
                            }
                        }

                        if (pName.Equals("HOST_ID"))
                        {
                            int hostId = GetHostID(m_revit, element);
                            gInfoList.Add(new GInfoFeld("HOST_ID", "Host", "Host", "HOST", "INTEGER", 0, true, hostId + ""));
                        }
                    }
                    else // --- USER DEFINED ---
                    {
                        // This is the same fallback as for windows: the parameter is looked up by
                        // name on the instance and added only if found.
                        GInfoFeld tmpField = GetGInfoFieldAndValueByParameter(element, pName);
                        if (tmpField != null) gInfoList.Add(tmpField);
                    }
                }
            }

            // BUILDING PARAMETER
            gInfoList.Add(new RevitObjects.GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));

            // The BUILDING field is always appended just above, so this count is at least one and
            // parameters is always assigned.
            if (gInfoList.Count > 0)
            {
                gICADObject.parameters = new GInfoFeld[gInfoList.Count];
                gICADObject.parameters = gInfoList.ToArray();
            }

            return gICADObject;
        }

        /// <summary>
        /// Picks the material covering the largest area of the element and wraps its id in a
        /// MAIN_MATERIAL_ID field, or -1 when the element has no materials.
        /// </summary>
        private GInfoFeld GetMainMaterialID(Element element)
        {
            int matID = -1;

            List<Autodesk.Revit.DB.Material> mats = RevitTCPServerPlugin.GetMaterials(m_revit, element);
            if (mats.Count > 0)
            {
                // The sort is descending by material area because the comparison is reversed (m2
                // against m1). With areas 2.0 and 5.0, the 5.0 material comes first and is taken.
                mats.Sort(delegate(Autodesk.Revit.DB.Material m1, Autodesk.Revit.DB.Material m2) 
                {
                    // Areas are recomputed on every comparison, because the delegate asks the
                    // element each time two materials are compared.
                    double m1Area = element.GetMaterialArea(m1.Id, true);
                    double m2Area = element.GetMaterialArea(m2.Id, true);
                    return m2Area.CompareTo(m1Area);
                });

                matID = mats[0].Id.IntegerValue;
            }

            return new GInfoFeld("MAIN_MATERIAL_ID", "Haupt-Material-ID", "Main Material ID", "MAIN_MATERIAL_ID", "INTEGER", 0, true, matID + "");
        }

        // # get width or height from element #
        public double GetHeightOrWidthFromObject(FamilyInstance tmpInst, bool isWindow, bool isWidth)
        {
            // Both values start at zero, and zero doubles as the "not found" marker that triggers
            // the type-level fallback below.
            double width = 0;
            double height = 0;

            // for windows get width-params 
            if (isWindow)
            {
                // Instance-level WINDOW_WIDTH and WINDOW_HEIGHT are read first, because an
                // instance value overrides its type.
                if (tmpInst.get_Parameter(BuiltInParameter.WINDOW_WIDTH) != null)
                {
                    Parameter tmpParamW = tmpInst.get_Parameter(BuiltInParameter.WINDOW_WIDTH);
                    if (tmpParamW != null) width = tmpParamW.AsDouble();

                    Parameter tmpParamH = tmpInst.get_Parameter(BuiltInParameter.WINDOW_HEIGHT);
                    if (tmpParamH != null) height = tmpParamH.AsDouble();
                }

                // An exact zero means the instance had no usable value, so the family type
                // (Symbol) is asked next. If neither has the parameter, 0 is returned.
                if (width.Equals(0.0))
                {
                    Parameter tmpParamW = tmpInst.Symbol.get_Parameter(BuiltInParameter.WINDOW_WIDTH);
                    if (tmpParamW != null) width = tmpParamW.AsDouble();
                }

                if (height.Equals(0.0))
                {
                    Parameter tmpParamH = tmpInst.Symbol.get_Parameter(BuiltInParameter.WINDOW_HEIGHT);
                    if (tmpParamH != null) height = tmpParamH.AsDouble();
                }
            }
            // for doors get width-params 
            else
            {
                // For doors the guard checks the type's WINDOW_WIDTH while the reads inside take
                // the instance's values. Any zero left afterwards is filled from the type, as for
                // windows.
                if (tmpInst.Symbol.get_Parameter(BuiltInParameter.WINDOW_WIDTH) != null)
                {
                    Parameter tmpParamW = tmpInst.get_Parameter(BuiltInParameter.WINDOW_WIDTH);
                    if (tmpParamW != null) width = tmpParamW.AsDouble();

                    Parameter tmpParamH = tmpInst.get_Parameter(BuiltInParameter.WINDOW_HEIGHT);
                    if (tmpParamH != null) height = tmpParamH.AsDouble();
                }


                if (width.Equals(0.0))
                {
                    Parameter tmpParamW = tmpInst.Symbol.get_Parameter(BuiltInParameter.WINDOW_WIDTH);
                    if (tmpParamW != null) width = tmpParamW.AsDouble();
                }

                if (height.Equals(0.0))
                {
                    Parameter tmpParamH = tmpInst.Symbol.get_Parameter(BuiltInParameter.WINDOW_HEIGHT);
                    if (tmpParamH != null) height = tmpParamH.AsDouble();
                }
            }

            // Both dimensions are computed on every call, but only the one selected by isWidth is
            // returned. The callers above therefore call this once per dimension.
            if (isWidth) return width;
            else return height;
        }

        // # returns data-type #
        private string DisplayDataType(Parameter param)
        {
            // Maps a Revit parameter's storage type to the type name used in GInfoFeld. Unknown
            // storage types fall back to STRING, and StorageType.None becomes NULL.
            string dataType = "";

            switch (param.StorageType)
            {
                case StorageType.String:
                    dataType = "STRING";
                    break;
                case StorageType.Integer:
                    dataType = "INTEGER";
                    break;
                case StorageType.Double:
                    dataType = "DOUBLE";
                    break;
                case StorageType.ElementId:
                    dataType = "ELEMENTID";
                    break;
                case StorageType.None:
                    dataType = "NULL";
                    break;
                default:
                    dataType = "STRING";
                    break;
            }

            if (dataType == "") dataType = "NULL";

            return dataType;
        }

        // # formats double to string by importing -> space sign and comma #
        public static string FormatNumber(double d)
        {
            // Rounding to 8 places matches the eight optional digits of the format string.
            // Trailing zeros are dropped, so 3.0 gives "3" and 2.50 gives "2.5".
            double number = Math.Round(d, 8);

            // The format uses the current culture's decimal separator and adds no grouping
            // separators. Under a comma-decimal culture, 0.9144 prints as "0,9144".
            string s = string.Format("{0:0.########}", number);

            // Replacing commas makes the output culture-independent with a dot separator. The
            // example above becomes "0.9144".
            return s.Replace(",", ".");
        }

        private bool hasLinkedFiles(UIApplication app, Document doc)
        {
            // The document counts as having linked files when at least one element of the
            // Revit-links category is returned.
            List<Element> collector = GetLinkedInstances(doc, BuiltInCategory.OST_RvtLinks);
            if (collector.Count() > 0) return true;
            return false;
        }

        private int GetHostID(UIApplication app, FamilyInstance famInst)
        {
            // Returns the Revit host element's integer id, or -1 when the instance is unhosted.
            if (famInst.Host != null)
            {
                return famInst.Host.Id.IntegerValue;
            }

            return -1;
        }

        private int GetCoHostID(UIApplication app, FamilyInstance famInst)
        {
            // Returns the single nearest candidate host for the instance from hostingDict, or -1
            // when the instance has no entry or its list is empty.
            Document doc = famInst.Document;

            // hostingDict is keyed by the instance's integer id and holds candidate host ids,
            // which are gathered outside this method.
            if (hostingDict.ContainsKey(famInst.Id.IntegerValue))
            {
                // Distance sorting needs the 3D view m_v3d and a bounding box. Without either, the
                // list is used in its current order.
                if (m_v3d != null)
                {
                    BoundingBoxXYZ bbox = famInst.get_BoundingBox(m_v3d);

                    if (bbox != null)
                    {
                        // sort hostElements by distance to doorCenter - take element with smallest distance as host
                        XYZ bCenter = RevitTCPServerPlugin.GetCenterOfBox(m_revit, bbox);
                        // The sort runs in place on the list stored in hostingDict, so the shared
                        // list keeps this order after the call.
                        hostingDict[famInst.Id.IntegerValue].Sort(delegate(int a, int b)
                        {
                            Element aElement = RevitTCPServerPlugin.GetElement(doc, new ElementId(a));
                            Element bElement = RevitTCPServerPlugin.GetElement(doc, new ElementId(b));

                            BoundingBoxXYZ aBBox = aElement.get_BoundingBox(m_v3d);
                            BoundingBoxXYZ bBBox = bElement.get_BoundingBox(m_v3d);

                            // Candidates with no bounding box in the view compare as larger, so
                            // they sink to the end. Two such candidates compare as equal.
                            if (aBBox == null)
                            {
                                if (bBBox == null) return 0;
                                else return 1;
                            }

                            if (bBBox == null)
                            {
                                if (aBBox == null) return 0;
                                else return -1;
                            }

                            XYZ aCenter = RevitTCPServerPlugin.GetCenterOfBox(m_revit, aBBox);
                            XYZ bCenter2 = RevitTCPServerPlugin.GetCenterOfBox(m_revit, bBBox);

                            double distA = bCenter.DistanceTo(aCenter);
                            double distB = bCenter.DistanceTo(bCenter2);

                            // A closer candidate sorts first. For example, box centres 1.0 and 4.0
                            // feet away put the 1.0 candidate at index 0.
                            return distA.CompareTo(distB);
                        }
                        );
                    }
                }

                if (hostingDict[famInst.Id.IntegerValue].Count > 0)
                {
                    // After sorting, index 0 is the closest candidate with a bounding box, or the
                    // first unsorted entry when no sort could run.
                    return hostingDict[famInst.Id.IntegerValue][0];
                }
            }

            return -1;
        }

        /// <summary>
        /// Returns the full candidate-host list for the instance, nearest first when sorting is
        /// possible, or a new empty list when there is no entry.
        /// </summary>
        private List<int> GetCoHostIDs(UIApplication app, FamilyInstance famInst)
        {
            Document doc = famInst.Document;

            if (hostingDict.ContainsKey(famInst.Id.IntegerValue))
            {
                if (m_v3d != null)
                {
                    BoundingBoxXYZ bbox = famInst.get_BoundingBox(m_v3d);

                    if (bbox != null)
                    {
                        // sort hostElements by distance to doorCenter - take element with smallest distance as host
                        XYZ bCenter = RevitTCPServerPlugin.GetCenterOfBox(m_revit, bbox);
                        // This is the same in-place distance sort as in GetCoHostID. The order
                        // written back to hostingDict is shared with any later lookup.
                        hostingDict[famInst.Id.IntegerValue].Sort(delegate(int a, int b)
                        {
                            Element aElement = RevitTCPServerPlugin.GetElement(doc, new ElementId(a));
                            Element bElement = RevitTCPServerPlugin.GetElement(doc, new ElementId(b));

                            BoundingBoxXYZ aBBox = aElement.get_BoundingBox(m_v3d);
                            BoundingBoxXYZ bBBox = bElement.get_BoundingBox(m_v3d);

                            // Candidates without a bounding box are pushed to the end, keeping
                            // those with measurable distance at the front.
                            if (aBBox == null)
                            {
                                if (bBBox == null) return 0;
                                else return 1;
                            }

                            if (bBBox == null)
                            {
                                if (aBBox == null) return 0;
                                else return -1;
                            }

                            XYZ aCenter = RevitTCPServerPlugin.GetCenterOfBox(m_revit, aBBox);
                            XYZ bCenter2 = RevitTCPServerPlugin.GetCenterOfBox(m_revit, bBBox);

                            // Distances are taken from the instance's box centre to each
                            // candidate's box centre, in Revit internal units (feet).
                            double distA = bCenter.DistanceTo(aCenter);
                            double distB = bCenter.DistanceTo(bCenter2);

                            return distA.CompareTo(distB);
                        }
                        );
                    }
                }

                if (hostingDict[famInst.Id.IntegerValue].Count > 0)
                {
                    // This returns the list stored in hostingDict itself, not a copy, so a caller
                    // that changes it changes the shared entry.
                    return hostingDict[famInst.Id.IntegerValue];
                }
            }

            return new List<int>();
        }

        // --- ACE 12.0 driver installed? e.g. "C:\Program Files\Common Files\Microsoft Shared\OFFICE12" ---
        private bool CheckAceDriverInstalled()
        {
            // The ACE 12.0 check only tests whether the OFFICE12 folder exists under Common
            // Program Files. It does not check any registration of the driver.
            string folder = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles);
            folder = Path.Combine(folder, "Microsoft Shared\\OFFICE12");
            // Directory.Exists returns false for a missing folder or one that cannot be accessed,
            // so both cases read as not installed.
            return Directory.Exists(folder);
        }

        private bool Is64BitProcess()
        {
            // A pointer size of 8 bytes means the process runs as 64-bit; 4 bytes means 32-bit.
            return IntPtr.Size == 8;
        }
    }
}
