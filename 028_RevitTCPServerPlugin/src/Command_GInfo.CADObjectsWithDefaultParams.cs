/*
 * Sorts a batch of Revit elements into typed lists, then turns each one into a
 * RevitObjects.GInfoCADObject whose fields are built from a list of requested parameter names. The
 * main entry point works in two passes: it first buckets the elements by runtime type or category
 * id, then walks the buckets in a fixed order and hands each element to a per-kind builder
 * together with that kind's shared parameter-name list. Each builder shown here handles the same
 * way: names found in its default set get hand-built fields, any other name goes through
 * GetGInfoFieldAndValueByParameter, and a BUILDING field taken from m_currentBuildingID is always
 * added last. The two list overloads only copy a List<Element> into an ElementSet before
 * delegating.
 */
#region Namespaces

using System;
using System.Collections.Generic;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;

using Autodesk.Revit.DB.Events;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI.Selection;
using Autodesk.Revit.DB.ExtensibleStorage;
using System.Windows.Interop;
using System.Windows;



using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Mechanical;

using Autodesk.Revit.DB.Plumbing;
using Autodesk.Revit.DB.Electrical;

using Autodesk.Revit.Exceptions;
using System.Linq;
using RTCPS = RevitTCPServerPlugin.RevitTCPServerSettings;

#endregion


namespace RevitTCPServerPlugin
{
    public partial class Command_GInfo : IExternalCommand
    {

        /// <summary>
        /// Returns one CAD object per bucketed element, plus optional design-option and project
        /// entries. An element can land in more than one bucket, because the type tests below are
        /// independent ifs rather than an else chain, and it then produces one object per bucket.
        /// Example: an element in the stair category that is also a FamilyInstance outside the
        /// window and door categories goes into stairs and also into equipment or furnitures. An
        /// empty set still yields the entries that appendProjectData and addDefaultDesignOption ask
        /// for.
        /// </summary>
        private List<RevitObjects.GInfoCADObject> GetGInfoCADObjectsFromRevitElementsWithDefaultParams(UIApplication app, ElementSet revitElements, bool appendProjectData, bool addDefaultDesignOption)
        {
            // Output order follows the order of the foreach blocks after the sorting pass, not the
            // order of revitElements.
            List<RevitObjects.GInfoCADObject> cadObjects = new List<RevitObjects.GInfoCADObject>();

            // These categories are looked up once from the active document, so the loop compares
            // plain integer ids instead of fetching the category for each element.
            Category windowCategory = app.ActiveUIDocument.Document.Settings.Categories.get_Item(BuiltInCategory.OST_Windows);
            Category doorCategory = app.ActiveUIDocument.Document.Settings.Categories.get_Item(BuiltInCategory.OST_Doors);
            Category stairCategory = app.ActiveUIDocument.Document.Settings.Categories.get_Item(BuiltInCategory.OST_Stairs);

            List<Room> rooms = new List<Room>();

            List<FamilyInstance> windows = new List<FamilyInstance>();
            List<FamilyInstance> doors = new List<FamilyInstance>();
            List<Element> stairs = new List<Element>();
            List<Wall> walls = new List<Wall>();

            List<FaceWall> faceWalls = new List<FaceWall>();
            List<FamilyInstance> customWalls = new List<FamilyInstance>();
            List<Floor> floors = new List<Floor>();

            List<FamilyInstance> furnitures = new List<FamilyInstance>();
            List<FamilyInstance> equipment = new List<FamilyInstance>();


            List<Level> levels = new List<Level>();
            List<RoofBase> roofs = new List<RoofBase>();
            List<Phase> phases = new List<Phase>();
            List<DesignOption> designOptions = new List<DesignOption>();
            List<Area> areas = new List<Area>();
            List<Element> materials = new List<Element>();
            List<Element> mepSpaces = new List<Element>();
            List<Element> mepAirSystem = new List<Element>();
            List<Element> mepPipeSystem = new List<Element>();
            List<Element> mepCircuitSystem = new List<Element>();

            List<Element> facadeElements = new List<Element>();

            List<Element> mullions = new List<Element>();

            List<Element> curtainSystems = new List<Element>();

            // First pass: buckets only. No CAD objects are built until every element has been
            // classified.
            foreach (Element e in revitElements)
            {
                if (e is Wall)
                {
                    Wall w = e as Wall;
                    if (w != null)
                    {
                        walls.Add(w);
                    }
                }
                if (e is FaceWall)
                {
                    FaceWall w = e as FaceWall;
                    if (w != null)
                    {
                        faceWalls.Add(w);
                    }
                }
                // Any FamilyInstance whose category id is -2000011 goes to customWalls. The
                // furniture branch below leaves out the same id, so such an instance does not also
                // become furniture.
                if (e is FamilyInstance && (e.Category != null) && e.Category.Id.IntegerValue == -2000011)
                {
                    FamilyInstance fi = e as FamilyInstance;
                    if (fi != null)
                    {
                        customWalls.Add(fi);
                    }
                }
                if (e is Room)
                {
                    Room r = e as Room;
                    if (r != null)
                    {
                        rooms.Add(r);
                    }
                }
                if (e is Floor)
                {
                    Floor f = e as Floor;
                    if (f != null)
                    {
                        floors.Add(f);
                    }
                }

                if (e is Level)
                {
                    Level l = e as Level;
                    if (l != null)
                    {
                        levels.Add(l);
                    }
                }

                if (e is RoofBase)
                {
                    RoofBase rb = e as RoofBase;
                    if (rb != null)
                    {
                        roofs.Add(rb);
                    }
                }

                if (e is Panel)
                {
                    Panel p = e as Panel;
                    if (p != null)
                    {
                        facadeElements.Add(p);
                    }
                }

                // FamilyInstances go to doors, windows, equipment or furnitures. Doors and windows
                // are matched by category id against the categories looked up at the start. Every
                // other instance is then checked with isEquipmentCategory, and only instances that
                // fail that check can fall through to furniture.
                if (e is FamilyInstance)
                {
                    FamilyInstance fi = e as FamilyInstance;
                    if (fi != null)
                    {
                        if ((fi.Category.Id.IntegerValue == windowCategory.Id.IntegerValue) || (fi.Category.Id.IntegerValue == doorCategory.Id.IntegerValue))
                        {
                            if (fi.Category.Id.IntegerValue == doorCategory.Id.IntegerValue)
                            {
                                doors.Add(fi);
                            }
                            if (fi.Category.Id.IntegerValue == windowCategory.Id.IntegerValue)
                            {
                                windows.Add(fi);
                            }
                        }
                        else
                        {
                            if (isEquipmentCategory(fi.Category))
                            {
                                equipment.Add(fi);
                            }
                            else
                            {
                                // Furniture is the leftover group. It leaves out the custom-wall
                                // category id and Mullion and Panel instances, because those have
                                // their own buckets and builders.
                                if ((fi.Category.Id.IntegerValue != -2000011) && (!(e is Mullion)) && (!(e is Panel)))
                                {
                                    furnitures.Add(fi);
                                }
                            }
                        }
                    }
                }
                // Stairs are matched by category alone, whatever their runtime type, so the bucket
                // holds plain Elements.
                if ((e.Category != null) && e.Category.Id.IntegerValue == stairCategory.Id.IntegerValue)
                {
                    stairs.Add(e);
                }
                if (e is Phase)
                {
                    Phase p = e as Phase;
                    if (p != null)
                    {
                        phases.Add(p);
                    }
                }
                if (e is DesignOption)
                {
                    DesignOption dop = e as DesignOption;
                    if (dop != null)
                    {
                        designOptions.Add(dop);
                    }
                }
                if (e is Area)
                {
                    Area a = e as Area;
                    if (a != null)
                    {
                        areas.Add(a);
                    }
                }
                if (e is Material)
                {
                    materials.Add(e);
                }
                if (e is Space)
                {
                    mepSpaces.Add(e);
                }
                // MEP systems are split by category id into three lists. Their position decides
                // the mode passed to GetGInfoCADObjectFromMEPSystemRevitElement further down: ids
                // -2008015, -2008043 and -2008037 go to modes 0, 1 and 2. A system whose category
                // matches none of these ids, or that has no category, is dropped.
                if (e is MEPSystem)
                {
                    if (e.Category != null)
                    {
                        if (e.Category.Id.IntegerValue == -2008015)
                        {
                            mepAirSystem.Add(e);
                        }
                        if (e.Category.Id.IntegerValue == -2008043)
                        {
                            mepPipeSystem.Add(e);
                        }
                        if (e.Category.Id.IntegerValue == -2008037)
                        {
                            mepCircuitSystem.Add(e);
                        }
                    }
                }
                if (e is Mullion)
                {
                    mullions.Add(e);
                }
                if (e is CurtainSystem)
                {
                    curtainSystems.Add(e);
                }
            }

            // Second pass: each bucket is converted with its own field-list member, passed by ref.
            // Every element of one kind therefore shares the same list of requested parameter
            // names.
            foreach (Room r in rooms)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(r, ref roomProps));
            }

            foreach (Wall w in walls)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(w, ref wallProps));
            }

            foreach (FaceWall fw in faceWalls)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(fw, ref faceWallProps));
            }

            foreach (FamilyInstance f in customWalls)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElementCustomWall(f, ref customWallProps));
            }

            foreach (Element e in stairs)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(e, ref stairsProps));
            }
            // The bool argument tells the shared builder overload whether the instance is being
            // converted as a window (true) or a door (false).
            foreach (FamilyInstance f in windows)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(f, true, ref windowProps));
            }
            foreach (FamilyInstance f in doors)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(f, false, ref doorProps));
            }
            foreach (Floor f in floors)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(f, ref floorProps));
            }
            foreach (RoofBase rb in roofs)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(rb, ref roofProps));
            }
            // Equipment and furniture go through the same overload, which also takes app, and both
            // use furnitureProps. They come out with the same requested fields and differ only in
            // where they appear in the output.
            foreach (FamilyInstance f in equipment)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(app, f, ref furnitureProps));
            }
            foreach (FamilyInstance f in furnitures)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(app, f, ref furnitureProps));
            }
            foreach (Level l in levels)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(l, ref levelProps));
            }
            foreach (Phase p in phases)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(p, ref phaseProps));
            }

            // A synthetic base design option (id -1) is put in front of the real design options,
            // but only when at least one DesignOption element was passed in.
            if (designOptions.Count > 0)
            {
                cadObjects.Add(GetBaseDesignOption());
            }
            foreach (DesignOption d in designOptions)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(d, ref designOptionProps));
            }

            foreach (Area a in areas)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(a, ref areaProps));
            }

            foreach (Element e in materials)
            {
                cadObjects.Add(GetGInfoCADObjectFromMaterialRevitElement(e, ref materialProps));
            }

            foreach (Element e in mepSpaces)
            {
                cadObjects.Add(GetGInfoCADObjectFromMEPRoomRevitElement(e, ref mepRoomProps));
            }

            foreach (Element e in mepAirSystem)
            {
                cadObjects.Add(GetGInfoCADObjectFromMEPSystemRevitElement(e, ref mepSystemProps, 0));
            }
            foreach (Element e in mepPipeSystem)
            {
                cadObjects.Add(GetGInfoCADObjectFromMEPSystemRevitElement(e, ref mepSystemProps2, 1));
            }
            foreach (Element e in mepCircuitSystem)
            {
                cadObjects.Add(GetGInfoCADObjectFromMEPSystemRevitElement(e, ref mepSystemProps3, 2));
            }

            // Mullions, panels and curtain systems were stored as plain Element, so they are cast
            // back here to select the matching builder overload.
            foreach (Element e in mullions)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(e as Mullion, ref mullionProps));
            }

            foreach (Element e in facadeElements)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(e as Panel, ref facadeElementProps));
            }

            foreach (Element e in curtainSystems)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(e as CurtainSystem, ref curtainSystemProps));
            }

            // The project entry is built from the document of m_revit rather than from the app
            // parameter.
            if (appendProjectData)
            {
                cadObjects.Add(GetGInfoCADObjectFromRevitElement(m_revit.ActiveUIDocument.Document, ref projectProps));
            }

            // This check is separate from the one above. When design options were passed in and
            // addDefaultDesignOption is true, both paths add a base design-option object.
            if (addDefaultDesignOption)
            {
                cadObjects.Add(GetBaseDesignOption());
            }

            RevitTCPServerPlugin.Log("cadObjects: " + cadObjects.Count);

            return cadObjects;
        }


        /// <summary>
        /// Convenience overload for callers that hold a List&lt;Element&gt;. It logs the input
        /// count, copies the list into a new ElementSet and delegates. The ref list is only read,
        /// never reassigned.
        /// </summary>
        private List<RevitObjects.GInfoCADObject> GetGInfoCADObjectsFromRevitElementsWithDefaultParams(UIApplication app, ref List<Element> elementList, bool appendProjectData, bool addDefaultDesignOption)
        {
            RevitTCPServerPlugin.Log("ElementList: " + elementList.Count);

            // The copy goes through ElementSet.Insert, so the delegated method sees the set's
            // contents rather than the raw list.
            ElementSet elements = new ElementSet();
            foreach (Element e in elementList)
            {
                elements.Insert(e);
            }

            return GetGInfoCADObjectsFromRevitElementsWithDefaultParams(app, elements, appendProjectData, addDefaultDesignOption);
        }



        /// <summary>
        /// Same List-to-ElementSet wrapper as above, but it delegates to the custom-element
        /// overload that takes an ElementSet. It writes no log line.
        /// </summary>
        private List<RevitObjects.GInfoCADObject> GetGInfoCADObjectsFromCustomRevitElementsWithDefaultParams(UIApplication app, ref List<Element> elementList, bool appendProjectData, bool addDefaultDesignOption)
        {
            ElementSet elements = new ElementSet();
            foreach (Element e in elementList)
            {
                elements.Insert(e);
            }
            return GetGInfoCADObjectsFromCustomRevitElementsWithDefaultParams(app, elements, appendProjectData, addDefaultDesignOption);
        }


        /// <summary>
        /// Builds the placeholder design-option object. It uses element id -1, unique id "-1", and
        /// takes its name from RTCPS.baseDesignOption in the shared settings.
        /// </summary>
        private RevitObjects.GInfoCADObject GetBaseDesignOption()
        {
            RevitObjects.GInfoCADObject cObj = new RevitObjects.GInfoCADObject(-1, "-1", "REVITDBDESIGNOPTION", "Entwurfsoption", "Design option", RTCPS.baseDesignOption);
            return cObj;
        }


        /// <summary>
        /// Converts an MEP space. It gathers the name, mark, comment and area up front, then emits
        /// fields in the order of the parameters list. A requested name that is in
        /// defaultMEPRoomParams but matches none of the branches below produces no field. A name
        /// listed twice produces two fields.
        /// </summary>
        private RevitObjects.GInfoCADObject GetGInfoCADObjectFromMEPRoomRevitElement(Element element, ref List<string> parameters)
        {
            RevitObjects.GInfoCADObject cObj = new RevitObjects.GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBMEPROOM", "MEP-Raum", "MEP Space", element.Name);

            List<RevitObjects.GInfoFeld> g = new List<RevitObjects.GInfoFeld>();

            // The literal "Name" is the fallback when the element reports a null name. The object
            // header above still gets the raw element.Name.
            string nameVal = "Name";

            if (element.Name != null)
            {
                nameVal = element.Name;
            }

            // Mark and comment default to the empty string when the element lacks the built-in
            // parameter. When the parameter exists, AsString's result is used as it comes back.
            Parameter p = element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK);
            string number_val = "";
            if (p != null)
            {
                number_val = p.AsString();
            }

            string comment_val = "";
            Parameter p2 = element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS);
            if (p2 != null)
            {
                comment_val = p2.AsString();
            }

            int level_id = -1;
            Level level = RevitTCPServerPlugin.GetLevel(element);
            if (level != null)
            {
                level_id = level.Id.IntegerValue;
            }

            double area_ri = 0;
            double area_m2 = 0;

            // Revit reports area in square feet. Multiplying by 0.09290304 (0.3048 squared) gives
            // square meters, so 100 ft² becomes 9.290304 m². Non-Space elements keep both values
            // at 0.
            if (element is Space)
            {
                area_ri = ((SpatialElement)((Space)element)).Area;
                area_m2 = area_ri * (0.09290304);
            }

            foreach (string param in parameters)
            {
                // Names in the default set are built by hand here. Any other name is resolved as
                // an element parameter, and GetGInfoFieldAndValueByParameter returning null means
                // the name is skipped.
                if (defaultMEPRoomParams.Contains(param))
                {
                    if (param.Equals("NAME"))
                    {
                        g.Add(new RevitObjects.GInfoFeld("NAME", "Name", "Name", "NAME", "STRING", 255, false, nameVal));
                    }
                    if (param.Equals("NUMBER"))
                    {
                        g.Add(new RevitObjects.GInfoFeld("NUMBER", "Nummer", "Number", "NUMMER", "STRING", 255, false, number_val));
                    }
                    if (param.Equals("COMMENT"))
                    {
                        g.Add(new RevitObjects.GInfoFeld("COMMENT", "Kommentare", "Comments", "FREECOMMENT", "STRING", 255, false, comment_val));
                    }
                    if (param.Equals("AREA"))
                    {
                        // isMetric decides whether the AREA field carries the converted m² value
                        // or the raw internal value. The field key and labels stay the same either
                        // way.
                        if (isMetric)
                        {
                            g.Add(new RevitObjects.GInfoFeld("AREA", "Fläche", "MEP Space area", "AREA", "DOUBLE", 0, true, FormatNumber(area_m2)));
                        }
                        else
                        {
                            g.Add(new RevitObjects.GInfoFeld("AREA", "Fläche", "MEP Space area", "AREA", "DOUBLE", 0, true, FormatNumber(area_ri)));
                        }
                    }
                    // BBOX_HEIGHT is handed off to GetBoundingBoxHeightField, which returns a
                    // ready-made field for this element.
                    if (param.Equals("BBOX_HEIGHT"))
                    {
                        g.Add(GetBoundingBoxHeightField(element));
                    }
                }
                else
                {
                    RevitObjects.GInfoFeld gf = GetGInfoFieldAndValueByParameter(element, param);
                    if (gf != null)
                    {
                        g.Add(gf);
                    }
                }
            }

            // BUILDING is added after the loop whatever was requested, so every object carries the
            // current building id. That also means g is never empty when the check below runs.
            g.Add(new RevitObjects.GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));

            if (g.Count > 0)
            {
                cObj.parameters = new RevitObjects.GInfoFeld[g.Count];
                cObj.parameters = g.ToArray();
            }

            return cObj;
        }

        /// <summary>
        /// Material builder. It follows the MEP-space pattern but supports only NAME, NUMBER and
        /// COMMENT from defaultMaterialParams, with no area or bounding-box fields. Any other
        /// requested name is resolved through the generic parameter lookup.
        /// </summary>
        private RevitObjects.GInfoCADObject GetGInfoCADObjectFromMaterialRevitElement(Element element, ref List<string> parameters)
        {
            RevitObjects.GInfoCADObject cObj = new RevitObjects.GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBMATERIAL", "Material", "Material", element.Name);

            List<RevitObjects.GInfoFeld> g = new List<RevitObjects.GInfoFeld>();

            string nameVal = "Name";

            if (element.Name != null)
            {
                nameVal = element.Name;
            }

            Parameter p = element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK);
            string number_val = "";
            if (p != null)
            {
                number_val = p.AsString();
            }

            string comment_val = "";
            Parameter p2 = element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS);
            if (p2 != null)
            {
                comment_val = p2.AsString();
            }
            int level_id = -1;
            Level level = RevitTCPServerPlugin.GetLevel(element);
            if (level != null)
            {
                level_id = level.Id.IntegerValue;
            }

            // Field order follows the caller's parameters list, and the BUILDING field always
            // comes last.
            foreach (string param in parameters)
            {
                if (defaultMaterialParams.Contains(param))
                {
                    if (param.Equals("NAME"))
                    {
                        g.Add(new RevitObjects.GInfoFeld("NAME", "Name", "Name", "NAME", "STRING", 255, false, nameVal));
                    }
                    if (param.Equals("NUMBER"))
                    {
                        g.Add(new RevitObjects.GInfoFeld("NUMBER", "Nummer", "Number", "NUMMER", "STRING", 255, false, number_val));
                    }
                    if (param.Equals("COMMENT"))
                    {
                        g.Add(new RevitObjects.GInfoFeld("COMMENT", "Kommentare", "Comments", "FREECOMMENT", "STRING", 255, false, comment_val));
                    }
                }
                else
                {
                    RevitObjects.GInfoFeld gf = GetGInfoFieldAndValueByParameter(element, param);
                    if (gf != null)
                    {
                        g.Add(gf);
                    }
                }
            }

            g.Add(new RevitObjects.GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));

            if (g.Count > 0)
            {
                cObj.parameters = new RevitObjects.GInfoFeld[g.Count];
                cObj.parameters = g.ToArray();
            }

            return cObj;
        }

        /// <summary>
        /// Builds an MEP system object whose type string, German label and English label depend on
        /// modus: 0 gives the air-system type, 1 the pipe-system type, 2 the circuit type. The
        /// caller picks modus from the category-id bucket the system was sorted into.
        /// </summary>
        private RevitObjects.GInfoCADObject GetGInfoCADObjectFromMEPSystemRevitElement(Element element, ref List<string> parameters, int modus)
        {

            string nameVal = "Name";


            if (element.Name != null)
            {
                nameVal = element.Name;
            }

            // cObj stays null unless modus is 0, 1 or 2. The three callers in this file pass only
            // those values.
            RevitObjects.GInfoCADObject cObj = null;

            if (modus == 0)
            {
                // Unlike the other builders, the header name here is nameVal, so a null element
                // name becomes "Name" in the header too.
                cObj = new RevitObjects.GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBMEPAIRSYSTEM", "MEP-Luftkanal-System", "MEP Air Flow System", nameVal);
            }

            if (modus == 1)
            {
                cObj = new RevitObjects.GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBMEPPIPESYSTEM", "MEP-Rohr-System", "MEP Pipe System", nameVal);
            }

            if (modus == 2)
            {
                cObj = new RevitObjects.GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBMEPCIRCUIT", "MEP-Stromkreis", "MEP Circuit System", nameVal);
            }



            List<RevitObjects.GInfoFeld> g = new List<RevitObjects.GInfoFeld>();


            string comment_val = "";
            Parameter p2 = element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS);
            if (p2 != null)
            {
                comment_val = p2.AsString();
            }


            foreach (string param in parameters)
            {
                if (defaultMEPSystemParams.Contains(param))
                {
                    if (param.Equals("NAME"))
                    {
                        g.Add(new RevitObjects.GInfoFeld("NAME", "Name", "Name", "NAME", "STRING", 255, false, nameVal));
                    }

                    if (param.Equals("COMMENT"))
                    {
                        // The COMMENT field here uses "COMMENT" as its fourth value, whereas the
                        // space and material builders use "FREECOMMENT" in that position.
                        g.Add(new RevitObjects.GInfoFeld("COMMENT", "Kommentare", "Comments", "COMMENT", "STRING", 255, false, comment_val));
                    }
                }
                else
                {
                    RevitObjects.GInfoFeld gf = GetGInfoFieldAndValueByParameter(element, param);
                    if (gf != null)
                    {
                        g.Add(gf);
                    }
                }
            }

            g.Add(new RevitObjects.GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));

            if (g.Count > 0)
            {
                cObj.parameters = new RevitObjects.GInfoFeld[g.Count];
                cObj.parameters = g.ToArray();
            }

            return cObj;
        }

        /// <summary>
        /// Generic builder for custom elements of type REVITDBCOMMON. Besides name, mark and
        /// comment, its default set covers host, level, main material and bounding-box height. Its
        /// comment key is "FREECOMMENT" rather than "COMMENT", so callers must request that name to
        /// get the comment field.
        /// </summary>
        private RevitObjects.GInfoCADObject GetGInfoCADObjectFromCustomRevitElement(Element element, ref List<string> parameters)
        {
            RevitObjects.GInfoCADObject cObj = new RevitObjects.GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBCOMMON", "Freies Objekt", "Custom Object", element.Name);

            List<RevitObjects.GInfoFeld> g = new List<RevitObjects.GInfoFeld>();

            string nameVal = "Name";

            if (element.Name != null)
            {
                nameVal = element.Name;
            }

            Parameter p = element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK);
            string number_val = "";
            if (p != null)
            {
                number_val = p.AsString();
            }

            string comment_val = "";
            Parameter p2 = element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS);
            if (p2 != null)
            {
                comment_val = p2.AsString();
            }
            int level_id = -1;
            Level level = RevitTCPServerPlugin.GetLevel(element);
            if (level != null)
            {
                level_id = level.Id.IntegerValue;
            }

            foreach (string param in parameters)
            {
                if (defaultCustomParams.Contains(param))
                {
                    if (param.Equals("NAME"))
                    {
                        g.Add(new RevitObjects.GInfoFeld("NAME", "Name", "Name", "NAME", "STRING", 255, false, nameVal));
                    }
                    if (param.Equals("NUMBER"))
                    {
                        g.Add(new RevitObjects.GInfoFeld("NUMBER", "Nummer", "Number", "NUMMER", "STRING", 255, false, number_val));
                    }
                    if (param.Equals("FREECOMMENT"))
                    {
                        g.Add(new RevitObjects.GInfoFeld("FREECOMMENT", "Kommentare", "Comments", "FREECOMMENT", "STRING", 255, false, comment_val));
                    }
                    // The host id is -1 for anything that is not a FamilyInstance. Otherwise it
                    // comes from GetHostID, which is called with m_revit.
                    if (param.Equals("HOST_ID"))
                    {
                        int host_id = -1;
                        if (element is FamilyInstance)
                        {
                            FamilyInstance fi = element as FamilyInstance;
                            if (fi != null)
                            {
                                host_id = GetHostID(m_revit, fi);
                            }
                        }
                        g.Add(new RevitObjects.GInfoFeld("HOST_ID", "Host", "Host", "HOST", "INTEGER", 0, true, host_id.ToString()));
                    }
                    // The level is resolved in two steps. The first is GetLevel. If that returns
                    // null, the element parameter named by GetLevelParameter is read as an
                    // ElementId, but only when HasValue is true. If both steps fail the value
                    // stays -1. The field is emitted under the key LEVEL_ID even though the
                    // request name is LEVEL.
                    if (param.Equals("LEVEL"))
                    {
                        int level_val = -1;
                        Level level2 = RevitTCPServerPlugin.GetLevel(element);
                        if (level2 != null)
                        {
                            level_val = level2.Id.IntegerValue;
                        }
                        else
                        {
                            Parameter p_level_val = element.get_Parameter(RevitTCPServerPlugin.GetLevelParameter(element));
                            if (p_level_val != null)
                            {
                                bool test2 = true;
                                test2 = p_level_val.HasValue;
                                if (test2 == true)
                                {
                                    ElementId paramval = p_level_val.AsElementId();
                                    if (paramval != null)
                                    {
                                        level_val = paramval.IntegerValue;
                                    }
                                }
                            }
                        }
                        g.Add(new RevitObjects.GInfoFeld("LEVEL_ID", "Level", "Level", "LEVEL", "INTEGER", 0, true, level_val.ToString()));
                    }
                    // MAIN_MATERIAL_ID and BBOX_HEIGHT are each handed off to a helper that
                    // returns a complete field for this element.
                    if (param.Equals("MAIN_MATERIAL_ID"))
                    {
                        g.Add(GetMainMaterialID(element));
                    }
                    if (param.Equals("BBOX_HEIGHT"))
                    {
                        g.Add(GetBoundingBoxHeightField(element));
                    }
                }
                else
                {
                    RevitObjects.GInfoFeld gf = GetGInfoFieldAndValueByParameter(element, param);
                    if (gf != null)
                    {
                        g.Add(gf);
                    }
                }
            }

            // As in the other builders, BUILDING is always appended after the requested fields and
            // carries m_currentBuildingID.
            g.Add(new RevitObjects.GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));

            if (g.Count > 0)
            {
                cObj.parameters = new RevitObjects.GInfoFeld[g.Count];
                cObj.parameters = g.ToArray();
            }

            return cObj;
        }

    }
}
