/*
 * Converts Revit walls, curtain mullions and curtain panels into GInfoCADObject records, each
 * carrying one GInfoFeld per requested parameter name. Each of the three overloads first reads the
 * element's standard values (mark, comments, level, and geometry or host). It then walks the
 * caller's parameter list in order: names in the type's default set (defaultWallParams,
 * defaultMullionParams, defaultFacadeElementParams) map to built-in fields, and any other name
 * goes through GetGInfoFieldAndValueByParameter. Lengths come in Revit's internal feet and are
 * converted to metres by 0.3048 (squared for areas, cubed for volumes) only when the shared
 * isMetric flag is set. Every result ends with a BUILDING field taken from m_currentBuildingID.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System;
using System.Net.Sockets;
using System.Xml;
using System.Xml.Xsl;
using System.Xml.XPath;
using Autodesk.Revit;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;
using Autodesk.Revit.DB.IFC;
using Autodesk.Revit.Attributes;
using System.Xml.Serialization;
using Microsoft.Win32;
using System.Windows;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB.Architecture;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Runtime.Remoting.Lifetime;

using RevitTCPServerPlugin;
using RevitObjects;

namespace RevitTCPServerPlugin
{
    #region Get building info
    public partial class Command_GInfo : IExternalCommand
    {
        /// <summary>
        /// Konvertiert ein Revit Wand-Element in ein internes C# Wand-Element
        /// </summary>
        /// <param name="element">Das Original-Revit Wand-Element</param>
        /// <param name="parameters">Die Liste der anzufragenden Parameter</param>
        /// <returns>Das erzeugte C# Wand-Element</returns>
        private GInfoCADObject GetGInfoCADObjectFromRevitElement(Wall element, ref List<string> parameters)
        {

            // The record is keyed by the element's integer id and UniqueId, with the type tag
            // "REVITDBWALL" and German/English labels.
            GInfoCADObject cadObject = new GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBWALL", "Wand", "Wall", element.Name);
            // Fields are appended in the order the names appear in the request. A name requested
            // twice produces two identical fields, because the checks below are separate ifs with
            // no de-duplication.
            List<GInfoFeld> list = new List<GInfoFeld>();

            #region Standardparameters

            #region Dimentions
            // WALL_USER_HEIGHT_PARAM is read in feet and kept in both units. For example, 10 ft
            // gives height 3.048 and heightRaw 10, and isMetric later picks one of them.
            double width = 0, length = 0, radius = 0, radiusRaw = 0, height = element.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble() * 0.3048, heightRaw = element.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble();


            // Walls without a curve location keep length, nLength and radius at 0.
            LocationCurve lineLocCurve = element.Location as LocationCurve;
            double nLength = 0;

            if (lineLocCurve != null)
            {
                length = lineLocCurve.Curve.Length * 0.3048;
                nLength = lineLocCurve.Curve.Length;
                // Only arc-based walls get a radius. Straight walls and curves that are neither
                // lines nor arcs report 0.
                if (!(lineLocCurve.Curve is Line))
                {
                    Arc ar = lineLocCurve.Curve as Arc;
                    if (ar != null)
                    {
                        radius = ar.Radius * 0.3048;
                        radiusRaw = ar.Radius;
                    }
                }


            }

            // Width comes from the wall type, not the instance, so all walls of one type report
            // the same thickness.
            width = element.WallType.Width * 0.3048;
            #endregion


            // Mark and instance comments are read once, before the loop, whether or not WALLNUMBER
            // or WALLCOMMENT is requested.
            string wallNumber = element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).AsString();
            string wallComment = element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).AsString();
            // -1 is the level value reported when GetLevel finds no level for the wall.
            int level = -1;
            Level l = RevitTCPServerPlugin.GetLevel(element);
            if (l != null) level = l.Id.IntegerValue;
            double miterRitter1 = 0;
            double miterRitter2 = 0;


            // Miter angles are computed only when both END_ANGLE_1 and END_ANGLE_2 are in the
            // request. If just one of them is requested, it is reported from the initial value 0.
            if (parameters.IndexOf("END_ANGLE_1") > -1 && parameters.IndexOf("END_ANGLE_2") > -1)
                RevitTCPServerPlugin.GetMiterValues(m_revit, element, out miterRitter1, out miterRitter2);


            double miterRitter1Neighbor = 0;
            double miterRitter2Neighbor = 0;

            // The same rule holds for the neighbour angles. These values also feed NET_LENGTH, so
            // they are computed as well whenever NET_LENGTH is in the request.
            if ((parameters.IndexOf("END_ANGLE_NEIGHBOR_1") > -1 && parameters.IndexOf("END_ANGLE_NEIGHBOR_2") > -1) || parameters.IndexOf("NET_LENGTH") > -1)
                RevitTCPServerPlugin.GetMiterValuesEvenIfAbut(m_revit, element, out miterRitter1Neighbor, out miterRitter2Neighbor);
            #endregion Standardparameters

            // Each requested name is tested against every branch below. Names in defaultWallParams
            // that match no branch add nothing.
            foreach (string param in parameters)
            {
                if (defaultWallParams.Contains(param))
                {
                    // In imperial mode the wall type width is formatted directly in feet, instead
                    // of using the metric copy computed above.
                    if (param.Equals("WIDTH"))
                    {
                        if (isMetric)
                            list.Add(new GInfoFeld("WIDTH", "Wandstärke", "Wall width", "WANDSTAERKE", "DOUBLE", 0, true, FormatNumber(width)));
                        else
                            list.Add(new GInfoFeld("WIDTH", "Wandstärke", "Wall width", "WANDSTAERKE", "DOUBLE", 0, true, FormatNumber(element.WallType.Width)));
                    }
                    if (param.Equals("LENGTH"))
                    {
                        if (isMetric)
                            list.Add(new GInfoFeld("LENGTH", "Wandlänge", "Wall length", "WANDLAENGE", "DOUBLE", 0, true, FormatNumber(length)));
                        else
                            list.Add(new GInfoFeld("LENGTH", "Wandlänge", "Wall length", "WANDLAENGE", "DOUBLE", 0, true, FormatNumber(nLength)));
                    }
                    if (param.Equals("HEIGHT"))
                    {
                        if (isMetric)
                            list.Add(new GInfoFeld("HEIGHT", "Wandhöhe", "Wall height", "WANDHOEHE", "DOUBLE", 0, true, FormatNumber(height)));
                        else
                            list.Add(new GInfoFeld("HEIGHT", "Wandhöhe", "Wall height", "WANDHOEHE", "DOUBLE", 0, true, FormatNumber(heightRaw)));
                    }
                    if (param.Equals("RADIUS"))
                    {
                        if (isMetric)
                            list.Add(new GInfoFeld("RADIUS", "Wandradius", "Wall radius", "WANDRADIUS", "DOUBLE", 0, true, FormatNumber(radius)));
                        else
                            list.Add(new GInfoFeld("RADIUS", "Wandradius", "Wall radius", "WANDRADIUS", "DOUBLE", 0, true, FormatNumber(radiusRaw)));
                    }
                    if (param.Equals("WALLNUMBER"))
                    {
                        list.Add(new GInfoFeld("WALLNUMBER", "Wandnummer", "Wall number", "WANDNUMMER", "STRING", 255, false, wallNumber));
                    }
                    if (param.Equals("WALLCOMMENT"))
                    {
                        list.Add(new GInfoFeld("WALLCOMMENT", "Kommentare", "Comments", "KOMMENTARE", "STRING", 255, false, wallComment));
                    }
                    // LEVEL is the level element's integer id, or -1 when no level was found.
                    if (param.Equals("LEVEL"))
                    {
                        list.Add(new GInfoFeld("LEVEL", "Geschoss", "Level", "LEVEL", "INTEGER", 0, true, level.ToString()));

                    }
                    // PHASE is left out entirely, rather than sent empty, when the created-phase
                    // id does not resolve to an element in the document.
                    if (param.Equals("PHASE"))
                    {
                        if (element.Document.GetElement(element.CreatedPhaseId) != null)
                            list.Add(new GInfoFeld("PHASE", "Phase", "Phase", "PHASE", "STRING", 255, true, element.Document.GetElement(element.CreatedPhaseId).Name));
                    }
                    // DESIGN_OPTION is likewise omitted for walls that belong to no design option.
                    if (param.Equals("DESIGN_OPTION"))
                    {
                        if (element.DesignOption != null)
                            list.Add(new GInfoFeld("DESIGN_OPTION", "Entwurfsoption", "Design Option", "ENTWURFSOPTION", "STRING", 255, true, element.DesignOption.Name));
                    }
                    // The third argument selects the wall end: 0 for the first end here and 1 for
                    // the second in ENDING_TYPE_2.
                    if (param.Equals("ENDING_TYPE_1"))
                    {
                        int endingType = RevitTCPServerPlugin.GetEndingType(m_revit, element, 0);
                        list.Add(new GInfoFeld("ENDING_TYPE_1", "Wandende 1", "Wall ending 1", "WANDENDE_1", "INTEGER", 0, true, endingType.ToString()));
                    }
                    if (param.Equals("ENDING_TYPE_2"))
                    {
                        int endingType = RevitTCPServerPlugin.GetEndingType(m_revit, element, 1);
                        list.Add(new GInfoFeld("ENDING_TYPE_2", "Wandende 2", "Wall ending 2", "WANDENDE_2", "INTEGER", 0, true, endingType.ToString()));
                    }
                    // Neighbour element ids are flattened into one string field through GetList.
                    if (param.Equals("NEIGHBOURS_AT_ENDS"))
                    {
                        List<int> neighbors = RevitTCPServerPlugin.GetNeighborsAtEnds(m_revit, element);
                        list.Add(new GInfoFeld("NEIGHBOURS_AT_ENDS", "Anstossende Waende", "Neighbors at ends", "ANSTOSSENDEWAENDE", "STRING", 255, true, RevitTCPServerPlugin.GetList(ref neighbors)));
                    }
                    if (param.Equals("NEIGHBOURS_AT_THE_SIDES"))
                    {
                        List<int> neighbors = RevitTCPServerPlugin.GetNeighborsAtSides(m_revit, element);
                        list.Add(new GInfoFeld("NEIGHBOURS_AT_THE_SIDES", "Einbindende Waende", "Neighbors at the sides", "EINBINDENDEWAENDE", "STRING", 255, true, RevitTCPServerPlugin.GetList(ref neighbors)));
                    }
                    // Upper and lower levels are sent as integers produced by the shared helpers.
                    if (param.Equals("UPPER_LEVEL"))
                    {
                        int upperLevel = RevitTCPServerPlugin.GetUpperLevel(m_revit, element);
                        list.Add(new GInfoFeld("UPPER_LEVEL", "Obere Ebene", "Upper level", "OBEREEBENE", "INTEGER", 0, true, upperLevel.ToString()));
                    }
                    if (param.Equals("LOWER_LEVEL"))
                    {
                        int lowerLevel = RevitTCPServerPlugin.GetLowerLevel(m_revit, element);
                        list.Add(new GInfoFeld("LOWER_LEVEL", "Untere Ebene", "Lower level", "UNTEREEBENE", "INTEGER", 0, true, lowerLevel.ToString()));
                    }
                    if (param.Equals("WALL_TYPE_ID"))
                    {
                        int wid = RevitTCPServerPlugin.GetElementTypeID(m_revit, element);
                        list.Add(new GInfoFeld("WALL_TYPE_ID", "Wandtyp-ID", "Wall type ID", "WANDTYPID", "INTEGER", 0, true, wid.ToString()));
                    }
                    // GetMainMaterialID builds the complete field itself, so its labels and type
                    // are defined there.
                    if (param.Equals("MAIN_MATERIAL_ID"))
                    {
                        list.Add(GetMainMaterialID(element));
                    }
                    // Angles are formatted through RevitTCPServerPlugin.Format with argument 8,
                    // not FormatNumber like the length fields.
                    if (param.Equals("END_ANGLE_1"))
                    {
                        list.Add(new GInfoFeld("END_ANGLE_1", "Wandendwinkel1", "Wall end angle 1", "WANDENDWINKEL1", "DOUBLE", 0, true, RevitTCPServerPlugin.Format(miterRitter1, 8)));
                    }
                    if (param.Equals("END_ANGLE_2"))
                    {
                        list.Add(new GInfoFeld("END_ANGLE_2", "Wandendwinkel2", "Wall end angle 2", "WANDENDWINKEL2", "DOUBLE", 0, true, RevitTCPServerPlugin.Format(miterRitter2, 8)));
                    }
                    // These neighbour angles were filled before the loop only if both neighbour
                    // angles or NET_LENGTH were requested. Otherwise they are still 0.
                    if (param.Equals("END_ANGLE_NEIGHBOR_1"))
                    {
                        list.Add(new GInfoFeld("END_ANGLE_NEIGHBOR_1", "Wandendnachbarwinkel1", "Wall end neighbor angle 1", "WANDENDNACHBARWINKEL1", "DOUBLE", 0, true, RevitTCPServerPlugin.Format(miterRitter1Neighbor, 8)));
                    }
                    if (param.Equals("END_ANGLE_NEIGHBOR_2"))
                    {
                        list.Add(new GInfoFeld("END_ANGLE_NEIGHBOR_2", "Wandendnachbarwinkel2", "Wall end neighbor angle 2", "WANDENDNACHBARWINKEL2", "DOUBLE", 0, true, RevitTCPServerPlugin.Format(miterRitter2Neighbor, 8)));
                    }
                    #region bounding box
                    // The bounding-box height field is built entirely by
                    // GetBoundingBoxHeightField.
                    if (param.Equals("BBOX_HEIGHT"))
                    {
                        list.Add(GetBoundingBoxHeightField(element));
                    }
                    #endregion bounding box                                       
                    // The gable test also receives the 3D view m_v3d, and the boolean result is
                    // sent as 1 or 0.
                    if (param.Equals("ISGABLEWALL"))
                    {
                        int b = 0;
                        if (RevitTCPServerPlugin.isGableWall(m_revit, element, m_v3d))
                            b = 1;
                        list.Add(new GInfoFeld("ISGABLEWALL", "Giebel", "Gable", "ISTGIEBELLWAND", "INTEGER", 0, true, b.ToString()));
                    }
                    // Net length starts from the full curve length and subtracts part of the
                    // joined wall's thickness at each end. It does this separately for end 0 and
                    // end 1.
                    if (param.Equals("NET_LENGTH"))
                    {
                        // The deductions are done in feet. Conversion to metres happens only after
                        // both ends are processed.
                        double net_length = nLength;

                        // Only the first element found at each join is used for the deduction.
                        List<int> elementsAtJoin0 = RevitTCPServerPlugin.GetElementsAtJoin(m_revit, element, 0);
                        List<int> elementsAtJoin1 = RevitTCPServerPlugin.GetElementsAtJoin(m_revit, element, 1);

                        bool bElementsAtJoin0 = elementsAtJoin0.Count > 0;
                        bool bElementsAtJoin1 = elementsAtJoin1.Count > 0;

                        // An end with nothing joined keeps the full length.
                        if (bElementsAtJoin0)
                        {
                            // Example: length 20 ft, joined wall width 1 ft at 90 degrees gives 20
                            // - 0.5 = 19.5. At 30 degrees it gives 20 - sin(30°)·0.5 = 19.75. At 0
                            // degrees nothing is subtracted.
                            double angle = Math.Abs(miterRitter1Neighbor);
                            Wall wallAtJoin = RevitTCPServerPlugin.GetElement(element.Document, new ElementId(elementsAtJoin0[0])) as Wall;
                            double otherWallWidth = wallAtJoin.WallType.Width;
                            // An angle that isAlmostEqual treats as 0 (tolerance argument 0.001)
                            // is a straight continuation, so no thickness is deducted.
                            if (!RevitTCPServerPlugin.isAlmostEqual(angle, 0, 0.001))
                            {
                                // At 90 degrees the full half-width is subtracted, which equals
                                // the sine formula below since sin 90° is 1.
                                if (RevitTCPServerPlugin.isAlmostEqual(angle, 90, 0.001))
                                {
                                    net_length = net_length - (otherWallWidth / 2);
                                }
                                else
                                {
                                    // Degrees are converted to radians for Math.Sin. The deduction
                                    // grows from 0 toward half the other wall's width as the angle
                                    // approaches 90.
                                    net_length = net_length - Math.Sin(angle * Math.PI / 180) * (otherWallWidth / 2);
                                }
                            }
                        }

                        // The second end mirrors the first one, using the joins at index 1 and
                        // miterRitter2Neighbor.
                        if (bElementsAtJoin1)
                        {
                            double angle = Math.Abs(miterRitter2Neighbor);
                            Wall wallAtJoin = RevitTCPServerPlugin.GetElement(element.Document, new ElementId(elementsAtJoin1[0])) as Wall;
                            double otherWallWidth = wallAtJoin.WallType.Width;
                            if (!RevitTCPServerPlugin.isAlmostEqual(angle, 0, 0.001))
                            {
                                if (RevitTCPServerPlugin.isAlmostEqual(angle, 90, 0.001))
                                {
                                    net_length = net_length - (otherWallWidth / 2);
                                }
                                else
                                {
                                    net_length = net_length - Math.Sin(angle * Math.PI / 180) * (otherWallWidth / 2);
                                }
                            }
                        }

                        // A single factor of 0.3048 converts the net length from feet to metres.
                        if (isMetric)
                        {
                            list.Add(new GInfoFeld("NET_LENGTH", "Nettolänge", "Net length", "NETTOLAENGE", "DOUBLE", 0, true, FormatNumber(net_length * 0.3048)));
                        }
                        else
                        {
                            list.Add(new GInfoFeld("NET_LENGTH", "Nettolänge", "Net length", "NETTOLAENGE", "DOUBLE", 0, true, FormatNumber(net_length)));
                        }
                    }
                    // Walls returned by GetCoWalls are sent as one string of ids, like the
                    // neighbour lists.
                    if (param.Equals("CO_WALLS"))
                    {
                        List<int> cowalls = RevitTCPServerPlugin.GetCoWalls(m_revit, element);
                        list.Add(new GInfoFeld("CO_WALLS", "Gruppenwände", "Group walls", "GRUPPENWAENDE", "STRING", 255, true, RevitTCPServerPlugin.GetList(ref cowalls)));
                    }
                    if (param.Equals("WALL_BASE_OFFSET"))
                    {
                        // A missing base-offset parameter is reported as 0 rather than omitted.
                        double value = 0;
                        Parameter parameter = element.get_Parameter(BuiltInParameter.WALL_BASE_OFFSET);
                        if (parameter != null)
                            value = parameter.AsDouble();
                        // Offsets are converted only in metric mode; otherwise the raw feet value
                        // is sent.
                        if (isMetric) value *= 0.3048;
                        list.Add(new GInfoFeld("WALL_BASE_OFFSET", "Versatz unten", "Wall base offset", "VERSATZUNTEN", "DOUBLE", 0, true, FormatNumber(value)));
                    }
                    if (param.Equals("WALL_TOP_OFFSET"))
                    {
                        double value = 0;
                        Parameter parameter = element.get_Parameter(BuiltInParameter.WALL_TOP_OFFSET);
                        if (parameter != null)
                            value = parameter.AsDouble();
                        if (isMetric) value *= 0.3048;
                        list.Add(new GInfoFeld("WALL_TOP_OFFSET", "Versatz oben", "Wall top offset", "VERSATZOBEN", "DOUBLE", 0, true, FormatNumber(value)));
                    }
                    // ISPROFILEDWALL is 1 when the IFC exporter utility reports an elevation
                    // profile (an edited wall profile), and 0 otherwise.
                    if (param.Equals("ISPROFILEDWALL"))
                    {
                        int b = 0;
                        if(ExporterIFCUtils.HasElevationProfile(element))
                            b = 1;
                        list.Add(new GInfoFeld("ISPROFILEDWALL", "Profiliert", "Profiled", "ISTPROFILIERTEWAND", "INTEGER", 0, true, b.ToString()));
                    }
                    // Only Basic walls get a computed area. Other wall kinds report 0.
                    if (param.Equals("CONSTRUCTION_AREA"))
                    {
                        double area = 0;
                        if (element.WallType.Kind == WallKind.Basic)
                            area = RevitTCPServerPlugin.GetWallGroundArea(m_revit, element);
                        // Square feet become square metres by 0.3048², about 0.0929. For example,
                        // 100 ft² gives about 9.29 m².
                        if(isMetric) 
                            area = area * 0.3048 * 0.3048;
                        list.Add(new GInfoFeld("CONSTRUCTION_AREA", "Konstruktionsfläche", "Construction area", "KONSTRUKTIONSFLAECHE", "DOUBLE", 0, true, FormatNumber(area)));
                    }
                }
                else
                {
                    // Names outside the default set are treated as shared or project parameters.
                    // If the lookup returns null, the name is silently skipped.
                    GInfoFeld field = GetGInfoFieldAndValueByParameter(element, param);
                    if (field != null)
                        list.Add(field);
                }
            }

            // BUILDING is always appended last, whether or not it was requested, and carries the
            // building id held in m_currentBuildingID.
            list.Add(new GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));
            if (list.Count > 0)
            {
                cadObject.parameters = new GInfoFeld[list.Count];

                cadObject.parameters = list.ToArray();
            }
            return cadObject;
        }

        /// <summary>
        /// Konvertiert ein Revit Mullion-Element in ein internes C# Mullion-Element
        /// </summary>
        /// <param name="element">Das Original-Revit Mullion-Element</param>
        /// <param name="parameters">Die Liste der anzufragenden Parameter</param>
        /// <returns>Das erzeugte C# Mullion-Element</returns>
        private GInfoCADObject GetGInfoCADObjectFromRevitElement(Mullion element, ref List<string> parameters)
        {
            // Mullions use the same record shape with the type tag "REVITDBMULLION". The LENGTH
            // field below reuses the wall labels.
            GInfoCADObject cadObject = new GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBMULLION", "Pfosten", "Mullion", element.Name);
            List<GInfoFeld> list = new List<GInfoFeld>();


            #region Standardparameters

            // Mark and comments are read unconditionally before the loop, as for walls.
            string mullionNumber = element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).AsString();
            string mullionComment = element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).AsString();
            // The mullion's curve length is kept in feet and converted only when LENGTH is emitted
            // in metric mode.
            double length = element.get_Parameter(BuiltInParameter.CURVE_ELEM_LENGTH).AsDouble();
            int level = -1;
            Level l = RevitTCPServerPlugin.GetLevel(element);
            if (l != null) level = l.Id.IntegerValue;

            string type = "NULL";
            // GetHostId returns the host element id and writes the host's type name into type, for
            // HOST_ID and HOST_TYPE.
            int id = RevitTCPServerPlugin.GetHostId(m_revit, element, out type);

            // A null element name becomes an empty string, so NAME always carries a string value.
            string n = "";
            if (element.Name != null)
                n = element.Name;
            #endregion Standardparameters

            foreach (string param in parameters)
            {

                // Mullion names are checked against defaultMullionParams rather than the wall set,
                // so only the branches in this method apply.
                if (defaultMullionParams.Contains(param))//Param is a default mullion param
                {
                    if (param.Equals("LENGTH"))
                    {
                        // Example: a 3 ft mullion is reported as 0.9144 in metric mode and as 3
                        // otherwise.
                        if (isMetric)
                            list.Add(new GInfoFeld("LENGTH", "Wandlänge", "Wall length", "WANDLAENGE", "DOUBLE", 0, true, FormatNumber(length * 0.3048)));
                        else
                            list.Add(new GInfoFeld("LENGTH", "Wandlänge", "Wall length", "WANDLAENGE", "DOUBLE", 0, true, FormatNumber(length)));
                    }
                    if (param.Equals("NAME"))
                    {
                        // NAME is sent with a length of 255 like the other string fields.
                        list.Add(new GInfoFeld("NAME", "Name", "Name","NAME", "STRING", 255, true, n));
                    }
                    if (param.Equals("NUMBER"))
                    {
                        list.Add(new GInfoFeld("NUMBER", "Nummer", "Number", "NUMMER", "STRING", 255, false, mullionNumber));
                    }
                    if (param.Equals("COMMENT"))
                    {
                        list.Add(new GInfoFeld("COMMENT", "Kommentare", "Comments", "KOMMENTARE", "STRING", 255, false, mullionComment));
                    }
                    if (param.Equals("LEVEL"))
                    {
                        list.Add(new GInfoFeld("LEVEL", "Geschoss", "Level", "LEVEL", "INTEGER", 0, true, level.ToString()));
                    }
                    if (param.Equals("HOST_ID"))
                    {
                        // Host id and host type come from the single GetHostId call made before
                        // the loop.
                        list.Add(new GInfoFeld("HOST_ID", "Host", "Host", "HOST", "INTEGER", 0, true, id.ToString()));
                    }
                    if (param.Equals("HOST_TYPE"))
                    {
                        list.Add(new GInfoFeld("HOST_TYPE", "Hosttyp", "Host type", "HOSTTYP", "STRING", 255, true, type));
                    }
                    if (param.Equals("PHASE"))
                    {
                        if (element.Document.GetElement(element.CreatedPhaseId) != null)
                            list.Add(new GInfoFeld("PHASE", "Phase", "Phase", "PHASE", "STRING", 255, true, element.Document.GetElement(element.CreatedPhaseId).Name));
                    }
                    if (param.Equals("DESIGN_OPTION"))
                    {
                        if (element.DesignOption != null)
                            list.Add(new GInfoFeld("DESIGN_OPTION", "Entwurfsoption", "Design Option", "ENTWURFSOPTION", "STRING", 255, true, element.DesignOption.Name));
                    }
                    if (param.Equals("MAIN_MATERIAL_ID"))
                    {
                        list.Add(GetMainMaterialID(element));
                    }
                    // The angle helper already returns degrees, so only formatting through Format
                    // with argument 8 is applied.
                    if (param.Equals("MULLION_ANGLE"))
                    {
                        double angle = RevitTCPServerPlugin.GetMullionAngleInDegrees(m_revit, element); 
                        list.Add(new GInfoFeld("MULLION_ANGLE", "Winkel", "Angle", "WINKEL", "DOUBLE", 0, true, RevitTCPServerPlugin.Format(angle, 8)));
                    }
                    #region bounding box
                    if (param.Equals("BBOX_HEIGHT"))
                    {
                        list.Add(GetBoundingBoxHeightField(element));
                    }
                    #endregion bounding box                        
                }
                else//Param is a custom shared or project param
                {
                    // Unknown names fall back to the shared or project parameter lookup, and null
                    // results are dropped.
                    GInfoFeld field = GetGInfoFieldAndValueByParameter(element, param);
                    if (field != null)
                        list.Add(field);
                }
            }
            // As for walls, BUILDING is added unconditionally at the end of the list.
            list.Add(new GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));
            if (list.Count > 0)
            {
                cadObject.parameters = new GInfoFeld[list.Count];

                cadObject.parameters = list.ToArray();
            }
            return cadObject;
        }


        /// <summary>
        /// Konvertiert ein Revit Panel-Element in ein internes C# Panel-Element
        /// </summary>
        /// <param name="element">Das Original-Revit Panel-Element</param>
        /// <param name="parameters">Die Liste der anzufragenden Parameter</param>
        /// <returns>Das erzeugte C# Panel-Element</returns>
        private GInfoCADObject GetGInfoCADObjectFromRevitElement(Autodesk.Revit.DB.Panel element, ref List<string> parameters)
        {

            // Curtain panels are tagged "REVITDBFACADEELEMENT". Unlike walls, none of their
            // geometric values are precomputed; each is read inside its own branch.
            GInfoCADObject cadObject = new GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBFACADEELEMENT", "Fassadenelement", "Panel", element.Name);
            List<GInfoFeld> list = new List<GInfoFeld>();


            #region Standardparameters

            string number = element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).AsString();
            string comment = element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).AsString();
            int level = -1;
            Level l = RevitTCPServerPlugin.GetLevel(element);
            if (l != null)
                level = l.Id.IntegerValue;

            string type = "NULL";
            int id = RevitTCPServerPlugin.GetHostId(m_revit, element, out type);

            string name = "";
            if (element.Name != null) name = element.Name;

            // The literal string "NULL" is sent when the panel has no category or the category has
            // no name.
            string category = "NULL";
            if(element.Category != null && element.Category.Name != null)
            {
                category = element.Category.Name;
            }
            #endregion Standardparameters

            foreach (string param in parameters)
            {
                if (defaultFacadeElementParams.Contains(param))//Param is a default facade element param
                {
                    if (param.Equals("WIDTH"))
                    {
                        // Width, height, area and volume each default to 0 when their built-in
                        // parameter is missing, so the field is still emitted.
                        double width = 0;
                        Parameter parameter = element.get_Parameter(BuiltInParameter.GENERIC_WIDTH);
                        if (parameter != null)
                            width = parameter.AsDouble();
                        if (isMetric)
                            list.Add(new GInfoFeld("WIDTH", "Breite", "Width", "BREITE", "DOUBLE", 0, true, FormatNumber(width * 0.3048)));
                        else
                            list.Add(new GInfoFeld("WIDTH", "Breite", "Width", "BREITE", "DOUBLE", 0, true, FormatNumber(width)));
                    }
                    if (param.Equals("HEIGHT"))
                    {
                        double height = 0;
                        Parameter parameter = element.get_Parameter(BuiltInParameter.GENERIC_HEIGHT);
                        if (parameter != null)
                            height = parameter.AsDouble();
                        if (isMetric)
                            list.Add(new GInfoFeld("HEIGHT", "Höhe", "Height", "HOEHE", "DOUBLE", 0, true, FormatNumber(height * 0.3048)));
                        else
                            list.Add(new GInfoFeld("HEIGHT", "Höhe", "Height", "HOEHE", "DOUBLE", 0, true, FormatNumber(height)));
                    }
                    // HOST_AREA_COMPUTED is in square feet and is converted by 0.3048² in metric
                    // mode.
                    if (param.Equals("AREA"))
                    {
                        double area = 0;
                        Parameter parameter = element.get_Parameter(BuiltInParameter.HOST_AREA_COMPUTED);
                        if (parameter != null)
                            area = parameter.AsDouble();
                        if (isMetric)
                            list.Add(new GInfoFeld("AREA", "Fläche", "Area", "FLAECHE", "DOUBLE", 0, true, FormatNumber(area * 0.3048 * 0.3048)));
                        else
                            list.Add(new GInfoFeld("AREA", "Fläche", "Area", "FLAECHE", "DOUBLE", 0, true, FormatNumber(area)));
                    }
                    // Volume uses the cubic factor 0.3048³. For example, 10 ft³ becomes about
                    // 0.283 m³.
                    if (param.Equals("VOLUME"))
                    {
                        double volume = 0;
                        Parameter parameter = element.get_Parameter(BuiltInParameter.HOST_VOLUME_COMPUTED);
                        if (parameter != null)
                            volume = parameter.AsDouble();
                        if (isMetric)
                            list.Add(new GInfoFeld("VOLUME", "Volumen", "Volume", "VOLUMEN", "DOUBLE", 0, true, FormatNumber(volume * 0.3048 * 0.3048 * 0.3048)));
                        else
                            list.Add(new GInfoFeld("VOLUME", "Volumen", "Volume", "VOLUMEN", "DOUBLE", 0, true, FormatNumber(volume)));
                    }
                    // CATEGORY sends the name resolved before the loop, which may be the "NULL"
                    // placeholder.
                    if (param.Equals("CATEGORY"))
                    {
                        list.Add(new GInfoFeld("CATEGORY", "Kategorie", "Category", "KATEGORIE", "STRING", 255, true, category));
                    }
                    if (param.Equals("NAME"))
                    {
                        list.Add(new GInfoFeld("NAME", "Name", "Name", "NAME", "STRING", 255, true, name));
                    }
                    if (param.Equals("NUMBER"))
                    {
                        list.Add(new GInfoFeld("NUMBER", "Nummer", "Number", "NUMMER", "STRING", 255, false, number));
                    }
                    if (param.Equals("COMMENT"))
                    {
                        list.Add(new GInfoFeld("COMMENT", "Kommentare", "Comments", "KOMMENTARE", "STRING", 255, false, comment));
                    }
                    if (param.Equals("LEVEL"))
                    {
                        list.Add(new GInfoFeld("LEVEL", "Geschoss", "Level", "LEVEL", "INTEGER", 0, true, level.ToString()));
                    }
                    if (param.Equals("HOST_ID"))
                    {
                        list.Add(new GInfoFeld("HOST_ID", "Host", "Host", "HOST", "INTEGER", 0, true, id.ToString()));
                    }
                    if (param.Equals("HOST_TYPE"))
                    {
                        list.Add(new GInfoFeld("HOST_TYPE", "Hosttyp", "Host type", "HOSTTYP", "STRING", 255, true, type));
                    }
                    if (param.Equals("PHASE"))
                    {
                        if (element.Document.GetElement(element.CreatedPhaseId) != null)
                            list.Add(new GInfoFeld("PHASE", "Phase", "Phase", "PHASE", "STRING", 255, true, element.Document.GetElement(element.CreatedPhaseId).Name));
                    }
                    if (param.Equals("DESIGN_OPTION"))
                    {
                        if (element.DesignOption != null)
                            list.Add(new GInfoFeld("DESIGN_OPTION", "Entwurfsoption", "Design Option", "ENTWURFSOPTION", "STRING", 255, true, element.DesignOption.Name));
                    }
                    if (param.Equals("MAIN_MATERIAL_ID"))
                    {
                        list.Add(GetMainMaterialID(element));
                    }
                    #region bounding box
                    if (param.Equals("BBOX_HEIGHT"))
                    {
                        list.Add(GetBoundingBoxHeightField(element));
                    }
                    #endregion bounding box                        
                }
                else//Param is a custom shared or project param
                {
                    // Names that are not default facade parameters go through the generic
                    // parameter lookup, and null results are skipped.
                    GInfoFeld field = GetGInfoFieldAndValueByParameter(element, param);
                    if (field != null)
                        list.Add(field);
                }
            }
            // The BUILDING field is appended after all requested panel fields, as in the other two
            // overloads.
            list.Add(new GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));
            if (list.Count > 0)
            {
                cadObject.parameters = new GInfoFeld[list.Count];

                cadObject.parameters = list.ToArray();
            }
            return cadObject;
        }





    }
    #endregion Get building info
}
