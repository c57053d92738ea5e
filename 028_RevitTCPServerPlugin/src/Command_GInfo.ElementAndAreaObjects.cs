/*
 * Builds a GInfoCADObject, meaning an id, a unique id, a type tag, German and English labels, a
 * display name and an array of GInfoFeld fields, from a Revit element. One overload handles a
 * general Element as a stair, and the other handles an Area. Each first reads the built-in values
 * it needs and converts lengths from Revit's internal feet to metres. It then walks the caller's
 * list of requested parameter names. Names listed in defaultStairParams or defaultAreaParams get
 * fixed fields whose unit depends on isMetric, and any other name goes to
 * GetGInfoFieldAndValueByParameter. Both overloads end with a BUILDING field taken from
 * m_currentBuildingID.
 */
#region Namespaces
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Electrical;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.DB.Mechanical;
using Autodesk.Revit.DB.Plumbing;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;
using Autodesk.Revit.UI.Events;
using Autodesk.Revit.Exceptions;
using RevitObjects;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

#endregion Namespaces

namespace RevitTCPServerPlugin
{
    public partial class Command_GInfo : IExternalCommand
    {
        /// <summary>
        /// The fixed values are read once, before the loop over requested names. A missing built-in
        /// parameter leaves its value at 0 or an empty string and writes a log line, so the object
        /// is still returned.
        /// </summary>
        private GInfoCADObject GetGInfoCADObjectFromRevitElement(Element element, ref List<string> parameters)
        {
            // Every element that reaches this overload is tagged "REVITDBSTAIR", whatever its
            // category. The element's own Name becomes the display name.
            GInfoCADObject cadObject = new GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBSTAIR", "Treppe", "Stair", element.Name);
            System.Collections.Generic.List<GInfoFeld> dburo_parameters = new System.Collections.Generic.List<GInfoFeld>();

            // unit conversion factor forn revit internal units (feet) to m
            // 1 ft = unit conversion factor
            double feetToM = 0.3048;

            // Stays 0 when the element lacks STAIRS_ACTUAL_NUM_RISERS, so a RISERCOUNT field then
            // reports "0" and does not fail.
            int numRisers = 0;

            // num risers
            // STAIRS_ACTUAL_NUM_RISERS
            Parameter paraN = element.get_Parameter(BuiltInParameter.STAIRS_ACTUAL_NUM_RISERS);

            if (paraN != null)
            {
                numRisers = paraN.AsInteger();
            }
            else
            {
                RevitTCPServerPlugin.Log("Element Stair has no num risers parameter: " + element.Id.IntegerValue);
            }

            string numRisersStr = numRisers.ToString();

            // riser height
            double dRiserHeight = 0.0;
            // STAIRS_ACTUAL_RISER_HEIGHT
            Parameter paraHR = element.get_Parameter(BuiltInParameter.STAIRS_ACTUAL_RISER_HEIGHT);

            if (paraHR != null)
            {
                // Revit stores lengths in feet. A stored riser of 0.5 ft becomes 0.5 × 0.3048 =
                // 0.1524 m for the metric output.
                dRiserHeight = paraHR.AsDouble() * feetToM;
            }
            else
            {
                RevitTCPServerPlugin.Log("Element Stair has no riser hight parameter: " + element.Id.IntegerValue);
            }

            // tread depth
            double dTreadDepth = 0.0;
            // STAIRS_ACTUAL_TREAD_DEPTH
            Parameter paraDT = element.get_Parameter(BuiltInParameter.STAIRS_ACTUAL_TREAD_DEPTH);

            if (paraDT != null)
            {
                dTreadDepth = paraDT.AsDouble() * feetToM;
            }
            else
            {
                RevitTCPServerPlugin.Log("Element Stair has no tread depth parameter: " + element.Id.IntegerValue);
            }

            // tread width
            double dTreadWidth = 0.0;
            // STAIRS_ATTR_TREAD_WIDTH
            Parameter paraWT = element.get_Parameter(BuiltInParameter.STAIRS_ATTR_TREAD_WIDTH);

            // If the instance has no STAIRS_ATTR_TREAD_WIDTH, a stair built by component falls
            // back to its type's minimum run width. Any other stair keeps 0.0.
            if (paraWT != null)
            {
                dTreadWidth = paraWT.AsDouble() * feetToM;
            }
            else if (Stairs.IsByComponent(element.Document, element.Id))
            {
                ElementId eidType = element.GetTypeId();
                if (eidType != null && eidType != ElementId.InvalidElementId)
                {
                    Element typ = element.Document.GetElement(eidType);
                    if (typ != null)
                    {
                        // in case of a stair build as a component we need to read the width parameter from the associated family
                        // STAIRSTYPE_MINIMUM_RUN_WIDTH
                        paraWT = typ.get_Parameter(BuiltInParameter.STAIRSTYPE_MINIMUM_RUN_WIDTH);
                        // paraWT now points at the type's parameter. The non-metric TREADWIDTH
                        // branch reads the raw feet value from this reassigned parameter, so both
                        // unit paths report the same source.
                        if (paraWT != null)
                        {
                            dTreadWidth = paraWT.AsDouble() * feetToM;
                        }
                    }
                }
            }

            // The test is on the converted value, not on the parameter. A width that exists but is
            // exactly zero is logged in the same way as a missing one.
            if (dTreadWidth == 0.0)
            {
                RevitTCPServerPlugin.Log("Element Stair has no tread width parameter: " + element.Id.IntegerValue);
            }

            // Stays empty when the element has no mark parameter.
            string stairNumber = "";
            Parameter paraSN = element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK);

            if (paraSN != null)
            {
                stairNumber = paraSN.AsString();
            }

            // stair comment
            string commentt = element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).AsString();
            Parameter para = element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS);
            if (para != null) commentt = para.AsString();

            // idLevelPara
            int idLevelPara = -1;
            // A level id of -1 marks an element for which GetLevel found no level. It is reported
            // as "-1" in the LEVEL field.
            Level level = RevitTCPServerPlugin.GetLevel(element);
            if (level != null)
            {
                idLevelPara = level.Id.IntegerValue;
            }

            // create parameter objects
            foreach (string namee in parameters)
            {
                // Each requested name is matched against every key with separate ifs. A name in
                // the default list that matches none of these keys adds nothing. A name repeated
                // in parameters adds its field again.
                if (defaultStairParams.Contains(namee))
                {
                    if (namee.Equals("RISERCOUNT")) dburo_parameters.Add(new GInfoFeld("RISERCOUNT", "Stufenanzahl", "Riser count", "STUFENANZAHL", "INTEGER", 0, true, numRisersStr));
                    if (namee.Equals("RISER"))
                    {
                        if (isMetric)
                        {
                            dburo_parameters.Add(new GInfoFeld("RISER", "Treppensteigung", "Riser", "TREPPENSTEIGUNG", "DOUBLE", 0, true, FormatNumber(dRiserHeight)));
                        }
                        else
                        {
                            // Non-metric output re-reads the raw feet value instead of using
                            // dRiserHeight. A missing parameter gives 0.0 here as well.
                            dburo_parameters.Add(new GInfoFeld("RISER", "Treppensteigung", "Riser", "TREPPENSTEIGUNG", "DOUBLE", 0, true, FormatNumber(paraHR != null ? paraHR.AsDouble() : 0.0)));
                        }
                    }
                    if (namee.Equals("TREAD"))
                    {
                        if (isMetric)
                        {
                            dburo_parameters.Add(new GInfoFeld("TREAD", "Treppenauftritt", "Tread", "TREPPENAUFTRITT", "DOUBLE", 0, true, FormatNumber(dTreadDepth)));
                        }
                        else
                        {
                            dburo_parameters.Add(new GInfoFeld("TREAD", "Treppenauftritt", "Tread", "TREPPENAUFTRITT", "DOUBLE", 0, true, FormatNumber(paraDT != null ? paraDT.AsDouble() : 0.0)));
                        }
                    }
                    if (namee.Equals("TREADWIDTH"))
                    {
                        if (isMetric)
                        {
                            dburo_parameters.Add(new GInfoFeld("TREADWIDTH", "Treppenbreite", "Tread width", "TREPPENBREITE", "DOUBLE", 0, true, FormatNumber(dTreadWidth)));
                        }
                        else
                        {
                            // paraWT may be the type-level width from the component fallback. If
                            // neither source exists it is null and the field reports 0.0.
                            dburo_parameters.Add(new GInfoFeld("TREADWIDTH", "Treppenbreite", "Tread width", "TREPPENBREITE", "DOUBLE", 0, true, FormatNumber(paraWT != null ? paraWT.AsDouble() : 0.0)));
                        }
                    }
                    if (namee.Equals("STAIRNUMBER")) dburo_parameters.Add(new GInfoFeld("STAIRNUMBER", "Treppennummer", "Stair number", "TREPPENNUMMER", "STRING", 255, false, stairNumber));  // nicht editierbare PARAMETER
                    if (namee.Equals("STAIRCOMMENT")) dburo_parameters.Add(new GInfoFeld("STAIRCOMMENT", "Kommentare", "Comments", "KOMMENTARE", "STRING", 255, false, commentt));  // nicht editierbare PARAMETER
                    if (namee.Equals("LEVEL")) dburo_parameters.Add(new GInfoFeld("LEVEL", "Geschoss", "Level", "LEVEL", "INTEGER", 0, true, idLevelPara.ToString()));
                    if (namee.Equals("PHASE"))
                    {
                        // The PHASE field is left out entirely when the created phase id does not
                        // resolve to an element. The Area overload instead always adds it, with an
                        // empty name on failure.
                        if (element.Document.GetElement(element.CreatedPhaseId) != null)
                        {
                            dburo_parameters.Add(new GInfoFeld("PHASE", "Phase", "Phase", "PHASE", "STRING", 255, true, element.Document.GetElement(element.CreatedPhaseId).Name));
                        }
                    }
                    if (namee.Equals("DESIGN_OPTION"))
                    {
                        // Elements in no design option get no DESIGN_OPTION field at all, rather
                        // than an empty one.
                        if (element.DesignOption != null) dburo_parameters.Add(new GInfoFeld("DESIGN_OPTION", "Entwurfsoption", "Design Option", "ENTWURFSOPTION", "STRING", 255, true, element.DesignOption.Name));
                    }
                    if (namee.Equals("MAIN_MATERIAL_ID"))
                    {
                        // The material id and bounding-box height fields are built by shared
                        // helpers. Whatever they return is added as is.
                        dburo_parameters.Add(GetMainMaterialID(element));
                    }
                    if (namee.Equals("BBOX_HEIGHT"))
                    {
                        dburo_parameters.Add(GetBoundingBoxHeightField(element));
                    }
                }
                else
                {
                    // also parameters that are not on the list of default stair parameters might have been selected and should now be added to the result set
                    GInfoFeld field = GetGInfoFieldAndValueByParameter(element, namee);
                    // Names that the helper cannot turn into a field are dropped without a log
                    // entry.
                    if (field != null)
                    {
                        dburo_parameters.Add(field);
                    }
                }
            }

            // BUILDING parameter
            dburo_parameters.Add(new GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));

            // BUILDING has just been appended, so Count is at least 1 and the parameters array is
            // always set from the list.
            if (dburo_parameters.Count > 0)
            {
                cadObject.parameters = new GInfoFeld[dburo_parameters.Count];
                cadObject.parameters = dburo_parameters.ToArray();
            }

            return cadObject;
        }

        /// <summary>
        /// Reads name, number, comment, level, perimeter, design option and phase up front. Only
        /// the design option and phase lookups sit in try blocks, so an exception there is logged
        /// and leaves an empty string. ROOM is computed only when requested.
        /// </summary>
        private GInfoCADObject GetGInfoCADObjectFromRevitElement(Area element, ref List<string> parameters)
        {
            // The area number is cut out of the element name and the trailing gap trimmed; for
            // example a name "Office 101" with number "101" becomes "Office". An empty Number
            // leaves the name as it is.
            String name = String.IsNullOrEmpty(element.Number) ? element.Name : (element.Name).Replace(element.Number, " ").TrimEnd();
            // The trimmed name from the line above becomes the display name under the
            // "REVITDBAREA" type tag.
            GInfoCADObject cadObject = new GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBAREA", "Fläche", "Area", name);
            System.Collections.Generic.List<GInfoFeld> dburo_parameters = new System.Collections.Generic.List<GInfoFeld>();

            // Convert from square feet to square m
            double areaM2 = element.Area * 0.09290304;

            // The name, number and comment come from the instance parameters. AREANAME can
            // therefore differ from the trimmed display name built above.
            string nameAreaInternal = element.get_Parameter(BuiltInParameter.ROOM_NAME).AsString();
            string numberAreaInternal = element.get_Parameter(BuiltInParameter.ROOM_NUMBER).AsString();
            string commentInternal = element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).AsString();

            // idLevel
            int idLevel = -1;
            // -1 stands for an area whose level GetLevel cannot find. Otherwise the level's
            // integer id is used.
            if (RevitTCPServerPlugin.GetLevel(element) != null)
            {
                idLevel = RevitTCPServerPlugin.GetLevel(element).Id.IntegerValue;
            }

            double parameterValueAreaPerimeter = element.get_Parameter(BuiltInParameter.ROOM_PERIMETER).AsDouble();
            // The perimeter is converted with the same feet-to-metre factor as the stair lengths.
            // For example, 40 ft becomes 12.192 m.
            double areaPreimeterM = parameterValueAreaPerimeter * 0.3048;

            String designOptionStr = "";
            try
            {
                // Reading DesignOption is guarded by the surrounding try. A failure logs and
                // leaves designOptionStr empty instead of aborting the whole object.
                if (element.DesignOption != null)
                {
                    designOptionStr = element.DesignOption.Name;
                }
            }
            catch (Exception e1)
            {
                RevitTCPServerPlugin.Log("Error", e1);
            }

            String phaseName = "";
            try
            {
                // The phase name comes from the shared GetPhaseName helper. If it throws,
                // phaseName stays empty and PHASE is still emitted below.
                phaseName = RevitTCPServerPlugin.GetPhaseName(element);
            }
            catch (Exception e1)
            {
                RevitTCPServerPlugin.Log("Error", e1);
            }

            // create parameter objects
            foreach (string nameParam in parameters)
            {
                // Area keys follow the same pattern as the stair overload. Each matching name adds
                // one field, and unmatched default names add none.
                if (defaultAreaParams.Contains(nameParam))
                {
                    if (nameParam.Equals("AREA"))
                    {
                        if (isMetric)
                        {
                            // areaM2 is element.Area times 0.09290304, which is 0.3048 squared. So
                            // 100 sq ft is reported as 9.290304.
                            dburo_parameters.Add(new GInfoFeld("AREA", "Fläche", "Area", "FLAECHE", "DOUBLE", 0, true, FormatNumber(areaM2)));
                        }
                        else
                        {
                            // Non-metric output passes Revit's square-foot value straight through,
                            // with no conversion.
                            dburo_parameters.Add(new GInfoFeld("AREA", "Fläche", "Area", "FLAECHE", "DOUBLE", 0, true, FormatNumber(element.Area)));
                        }
                    }
                    if (nameParam.Equals("AREANAME")) dburo_parameters.Add(new GInfoFeld("AREANAME", "Name", "Name", "NAME", "STRING", 255, false, nameAreaInternal));
                    if (nameParam.Equals("AREANUMBER")) dburo_parameters.Add(new GInfoFeld("AREANUMBER", "Nummer", "Number", "NUMER", "STRING", 255, false, numberAreaInternal));
                    if (nameParam.Equals("AREACOMMENT")) dburo_parameters.Add(new GInfoFeld("AREACOMMENT", "Kommentare", "Comments", "KOMMENTARE", "STRING", 255, false, commentInternal));
                    if (nameParam.Equals("LEVEL")) dburo_parameters.Add(new GInfoFeld("LEVEL", "Geschoss", "Level", "LEVEL", "INTEGER", 0, true, idLevel.ToString()));
                    if (nameParam.Equals("PERIMETER"))
                    {
                        if (isMetric)
                        {
                            // Perimeter values are formatted through RevitTCPServerPlugin.Show,
                            // unlike the area and stair lengths, which use FormatNumber.
                            dburo_parameters.Add(new GInfoFeld("PERIMETER", "Umfang", "Perimeter", "UMFANG", "DOUBLE", 0, true,RevitTCPServerPlugin.Show(areaPreimeterM)));
                        }
                        else
                        {
                            dburo_parameters.Add(new GInfoFeld("PERIMETER", "Umfang", "Perimeter", "UMFANG", "DOUBLE", 0, true, RevitTCPServerPlugin.Show(parameterValueAreaPerimeter)));
                        }
                    }
                    // Always added when requested, even as an empty string when the area has no
                    // design option or the lookup threw.
                    if (nameParam.Equals("DESIGN_OPTION")) dburo_parameters.Add(new GInfoFeld("DESIGN_OPTION", "Entwurfsoption", "Design option", "ENTWURFSOPTION", "STRING", 255, true, designOptionStr));
                    if (nameParam.Equals("PHASE")) dburo_parameters.Add(new GInfoFeld("PHASE", "Phase", "Phase", "PHASE", "STRING", 255, true, phaseName));
                    if (nameParam.Equals("ROOM"))
                    {
                        // The room id is looked up only for a ROOM request, using m_revit and the
                        // area's document. The resulting integer goes out as text.
                        Int32 id = RevitTCPServerPlugin.GetRoomObjectID(m_revit, element.Document, element);
                        dburo_parameters.Add(new GInfoFeld("ROOM", "Raum", "Room", "ROOM", "INTEGER", 0, true, id.ToString()));
                    }
                }
                else
                {
                    // also parameters that are not on the list of default area parameters might have been selected and should now be added to the result set
                    GInfoFeld field = GetGInfoFieldAndValueByParameter(element, nameParam);
                    // A selected name that resolves to no parameter on the area is skipped.
                    if (field != null)
                    {
                        dburo_parameters.Add(field);
                    }
                }
            }
            // BUILDING parameter
            dburo_parameters.Add(new GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));

            // As in the stair overload, the BUILDING field guarantees at least one entry, so
            // parameters is always replaced by the list's contents.
            if (dburo_parameters.Count > 0)
            {
                cadObject.parameters = new GInfoFeld[dburo_parameters.Count];
                cadObject.parameters = dburo_parameters.ToArray();
            }

            return cadObject;
        }
    }
}
