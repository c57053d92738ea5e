/*
 * Turns Revit roofs, levels, phases, design options, the project information, floors and curtain
 * systems into GInfoCADObject records, each with a header taken from the element and an array of
 * GInfoFeld values. Every overload walks the caller's parameter names in order. Names found in
 * that kind's default list (defaultRoofParams, defaultLevelParams and so on) are built here from
 * Revit API properties and built-in parameters; every other name goes through
 * GetGInfoFieldAndValueByParameter and is dropped when that returns null. Lengths and areas are
 * converted from Revit's internal feet only when the class field isMetric is set, and box heights
 * are measured in the view m_v3d. Each overload ends by appending a BUILDING field from
 * m_currentBuildingID, so the value that field holds at call time is what every object reports.
 */
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Electrical;
using Autodesk.Revit.DB.IFC;
using Autodesk.Revit.UI;
using log4net;
using System;
using System.Collections.Generic;
using System.Linq;

namespace RevitTCPServerPlugin
{
    public partial class Command_GInfo : IExternalCommand
    {
        /// <summary>
        /// Builds the BBOX field from the element's box in m_v3d, converted from feet to metres
        /// with 0.3048 when isMetric is set; a box 10 ft tall then reports 3.048.
        /// </summary>
        private RevitObjects.GInfoFeld GetBoundingBoxHeightField(Element element)
        {
            double bBoxHeight = 0;
            // A null box, for example when the element has no geometry in that view, leaves the
            // height at 0 rather than failing.
            BoundingBoxXYZ elementBox = element.get_BoundingBox(m_v3d);
            if(elementBox != null)
            {
                // Only the vertical extent of the box is used. A box running from Min.Z 2 to Max.Z
                // 12 gives 10 here before any unit conversion.
                bBoxHeight = elementBox.Max.Z - elementBox.Min.Z;
                if (isMetric)
                {
                    bBoxHeight = bBoxHeight * 0.3048;    // Ft to m
                }
            }
            // The field name BBOX_HEIGHT and its captions are fixed, so the roof, floor and
            // curtain-system overloads all report this value under the same name.
            RevitObjects.GInfoFeld bBoxHeightField = new RevitObjects.GInfoFeld("BBOX_HEIGHT", "Boundinghöhe", "Bounding height", "BBOX", "DOUBLE", 0, true, FormatNumber(bBoxHeight));
            return bBoxHeightField;
        }

        /// <summary>
        /// Dach
        /// </summary>
        private RevitObjects.GInfoCADObject GetGInfoCADObjectFromRevitElement(RoofBase element, ref List<string> parameters)
        {
            // The object header carries the numeric element ID, the UniqueId, the REVITDBROOF tag,
            // German and English captions and the element name; the field array is attached only
            // at the end of the method.
            RevitObjects.GInfoCADObject resultGInfoCADObject = new RevitObjects.GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBROOF", "Dach", "Roof", element.Name);
            // Fields are collected in a list because how many there are depends on the request and
            // on which optional values the roof has.
            List<RevitObjects.GInfoFeld> resultGInfoFelds = new List<RevitObjects.GInfoFeld>();

            // The roof name is read once before the loop, so ROOFNAME repeats the name already
            // carried in the object header.
            string strRoofName = element.Name;
            // ALL_MODEL_MARK and the comment parameter are read without a null check on the
            // Parameter itself; only a null string value is handled below.
            string strRoofNumber = element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).AsString();
            string strRoofComment = element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).AsString();

            // Mark and comment default to an empty string so the field value is never null when
            // the roof has none set.
            if (strRoofNumber == null)
            {
                strRoofNumber = "";
            }

            if (strRoofComment == null)
            {
                strRoofComment = "";
            }

            // -1 is sent as the level ID when no level can be resolved for the roof.
            int iLevelID = -1;
            // The level is resolved once, before the loop, so a request for LEVEL does not repeat
            // the lookup.
            Level roofLevel = RevitTCPServerPlugin.GetLevel(element);
            if (roofLevel != null)
            {
                iLevelID = roofLevel.Id.IntegerValue;
            }

            // Fields come out in request order; names in defaultRoofParams are built here, all
            // others go through the generic parameter lookup and are dropped when it returns null.
            foreach (string parameter in parameters)
            {
                // Membership in defaultRoofParams chooses the branch. A name that is in the list
                // but matches none of the cases below adds nothing and never reaches the generic
                // lookup.
                if (defaultRoofParams.Contains(parameter))
                {

                    // The checks are separate if statements rather than else-if, but the names
                    // they compare against all differ, so at most one of them adds a field for a
                    // given name.
                    if (parameter.Equals("ROOFNAME"))
                    {
                        resultGInfoFelds.Add(new RevitObjects.GInfoFeld("ROOFNAME", "Dachname", "Roof name", "DACHNAME", "STRING", 255, false, strRoofName));
                    }
                    if (parameter.Equals("ROOFNUMBER"))
                    {
                        resultGInfoFelds.Add(new RevitObjects.GInfoFeld("ROOFNUMBER", "Dachnummer", "Roof number", "DACHNUMMER", "STRING", 255, false, strRoofNumber));
                    }
                    if (parameter.Equals("ROOFCOMMENT"))
                    {
                        resultGInfoFelds.Add(new RevitObjects.GInfoFeld("ROOFCOMMENT", "Kommentare", "Comments", "KOMMENTARE", "STRING", 255, false, strRoofComment));
                    }
                    if (parameter.Equals("LEVEL"))
                    {
                        // The level ID is sent as text, for example "-1" when the roof has no
                        // level.
                        resultGInfoFelds.Add(new RevitObjects.GInfoFeld("LEVEL", "Geschoss", "Level", "LEVEL", "INTEGER", 0, true, iLevelID.ToString()));
                    }
                    if (parameter.Equals("PHASE"))
                    {
                        // PHASE and DESIGN_OPTION are omitted entirely, not sent empty, when the
                        // element has no phase or option.
                        if (element.Document.GetElement(element.CreatedPhaseId) != null)
                        {
                            // Sends the phase's name rather than its ID, so two phases with the
                            // same name cannot be told apart in the output.
                            resultGInfoFelds.Add(new RevitObjects.GInfoFeld("PHASE", "Phase", "Phase", "PHASE", "STRING", 255, true, element.Document.GetElement(element.CreatedPhaseId).Name));
                        }
                    }
                    if (parameter.Equals("DESIGN_OPTION"))
                    {
                        if (element.DesignOption != null)
                        {
                            // Only the option's name is sent. The option's own object, with
                            // IS_PRIMARY and GROUP_NAME, comes from the DesignOption overload.
                            resultGInfoFelds.Add(new RevitObjects.GInfoFeld("DESIGN_OPTION", "Entwurfsoption", "Design Option", "ENTWURFSOPTION", "STRING", 255, true, element.DesignOption.Name));
                        }
                    }
                    if (parameter.Equals("BBOX_HEIGHT"))
                    {
                        // Uses the shared helper, so the height is measured in m_v3d and converted
                        // only when isMetric is set.
                        resultGInfoFelds.Add(GetBoundingBoxHeightField(element));
                    }

                }
                else
                {
                    // Any name outside the default list, including Revit parameter names, is
                    // resolved by this generic lookup. A null result is skipped, so an unknown
                    // name does not appear in the output at all.
                    RevitObjects.GInfoFeld gInfoField = GetGInfoFieldAndValueByParameter(element, parameter);
                    if (gInfoField != null)
                    {
                        resultGInfoFelds.Add(gInfoField);
                    }
                }

                // Checked outside the default-parameter branch, so ROOF_TYPE_ID is added even when
                // it is also in defaultRoofParams or was already resolved by the generic lookup; a
                // name matching both paths yields two fields.
                if (parameter.Equals("ROOF_TYPE_ID"))
                {
                    // The type ID comes from the RevitTCPServerPlugin helper, which is given
                    // m_revit together with the roof, and is sent as integer text.
                    int ifcTypeId = RevitTCPServerPlugin.GetElementTypeID(m_revit, element);
                    resultGInfoFelds.Add(new RevitObjects.GInfoFeld("ROOF_TYPE_ID", "Dachtyp-ID", "Roof type ID", "DACHTYPID", "INTEGER", 0, true, ifcTypeId.ToString()));
                }
                // Like ROOF_TYPE_ID this runs for every requested name regardless of the default
                // list, so a roof can get MAIN_MATERIAL_ID from both branches.
                if (parameter.Equals("MAIN_MATERIAL_ID"))
                {
                    // The material field comes from the shared GetMainMaterialID helper and is
                    // added as returned.
                    resultGInfoFelds.Add(GetMainMaterialID(element));

                }
            }

            // BUILDING is appended unconditionally after the loop, so every returned object
            // carries at least one field even for an empty request list.
            resultGInfoFelds.Add(new RevitObjects.GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));

            // Always true here because BUILDING was just added; the parameters array is therefore
            // never left unset by this method.
            if (resultGInfoFelds.Count > 0)
            {
                resultGInfoCADObject.parameters = new RevitObjects.GInfoFeld[resultGInfoFelds.Count];
                // The array keeps the list order, so the requested fields appear in request order
                // and BUILDING is always the last element.
                resultGInfoCADObject.parameters = resultGInfoFelds.ToArray();
            }

            // The parameters list is passed by ref but is only read here; the caller's list is
            // unchanged when the method returns.
            return resultGInfoCADObject;
        }

        /// <summary>
        /// Level
        /// </summary>
        /// <param name="element"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        private RevitObjects.GInfoCADObject GetGInfoCADObjectFromRevitElement(Level element, ref List<string> parameters)
        {
            // The level object is tagged REVITDBLEVEL, and its header name is the level's name.
            RevitObjects.GInfoCADObject resultGInfoCADObject = new RevitObjects.GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBLEVEL", "Geschoss", "Level", element.Name);
            List<RevitObjects.GInfoFeld> resultGInfoCADObjectFelds = new List<RevitObjects.GInfoFeld>();

            // 0.3048 converts Revit's internal feet to metres, so a level at 10 ft becomes 3.048
            // m.
            double dLevelElevation = element.Elevation * 0.3048;    // Ft to m
            // The name is captured once. LEVELNAME therefore equals the name in the object header.
            string strLevelName = element.Name;

            foreach (string parameter in parameters)
            {
                // Only names in defaultLevelParams reach the fixed cases below; every other name
                // goes to the generic lookup.
                if (defaultLevelParams.Contains(parameter))
                {
                    if (parameter.Equals("LEVELELEVATION"))
                    {
                        // Imperial output passes the raw internal feet value through unchanged.
                        if (isMetric)
                        {
                            // Metric output uses the value converted above; a level at 20 ft
                            // reports 6.096.
                            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("LEVELELEVATION", "Höhe", "Elevation", "GESCHOSSHOEHEUEBERNULL", "DOUBLE", 0, true, FormatNumber(dLevelElevation)));
                        }
                        else
                        {
                            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("LEVELELEVATION", "Höhe", "Elevation", "GESCHOSSHOEHEUEBERNULL", "DOUBLE", 0, true, FormatNumber(element.Elevation)));
                        }

                    }
                    if (parameter.Equals("LEVELNAME"))
                    {
                        // The level name is passed through unchanged, with no substitution if it
                        // is empty.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("LEVELNAME", "Geschossname", "Floor name", "GESCHOSSNAME", "STRING", 255, false, strLevelName));
                    }
                    if (parameter.Equals("PHASE"))
                    {
                        if (element.Document.GetElement(element.CreatedPhaseId) != null)
                        {
                            // The phase name comes from the phase element that CreatedPhaseId
                            // refers to, and the field is left out when that lookup returns null.
                            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("PHASE", "Phase", "Phase", "PHASE", "STRING", 255, true, element.Document.GetElement(element.CreatedPhaseId).Name));
                        }
                    }
                    if (parameter.Equals("DESIGN_OPTION"))
                    {
                        if (element.DesignOption != null)
                        {
                            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("DESIGN_OPTION", "Entwurfsoption", "Design Option", "ENTWURFSOPTION", "STRING", 255, true, element.DesignOption.Name));
                        }
                    }

                    // Defaults to 1, treating the level as a building storey when the parameter is
                    // missing; it is read on every default parameter, not only IS_BUILDING_STOREY.
                    int elementIsBuildingStarty = 1;

                    // The building-storey flag is a yes/no parameter, so AsInteger gives 1 when it
                    // is ticked and 0 when it is not.
                    Parameter paraFBuildingStarty = element.get_Parameter(BuiltInParameter.LEVEL_IS_BUILDING_STORY);

                    if (paraFBuildingStarty != null)
                    {
                        elementIsBuildingStarty = paraFBuildingStarty.AsInteger();
                    }

                    if (parameter.Equals("IS_BUILDING_STOREY"))
                    {
                        // Sends "1" or "0", or "1" when the parameter could not be read at all.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("IS_BUILDING_STOREY", "Ist Gebäudegeschoss", "Is building storey", "IS_BUILDING_STOREY", "INTEGER", 0, true, elementIsBuildingStarty.ToString()));
                    }

                }
                else
                {
                    // Names outside defaultLevelParams, such as other Revit parameters of the
                    // level, are resolved generically.
                    RevitObjects.GInfoFeld gInfoField = GetGInfoFieldAndValueByParameter(element, parameter);
                    if (gInfoField != null)
                    {
                        resultGInfoCADObjectFelds.Add(gInfoField);
                    }
                }
            }

            // BUILDING is appended after all requested fields, exactly as in the other overloads.
            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));

            if (resultGInfoCADObjectFelds.Count > 0)
            {
                resultGInfoCADObject.parameters = new RevitObjects.GInfoFeld[resultGInfoCADObjectFelds.Count];
                resultGInfoCADObject.parameters = resultGInfoCADObjectFelds.ToArray();
            }
            // The returned object always has a field array, because BUILDING guarantees that the
            // list is not empty.
            return resultGInfoCADObject;
        }


        /// <summary>
        /// Phase
        /// </summary>
        /// <param name="element"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        private RevitObjects.GInfoCADObject GetGInfoCADObjectFromRevitElement(Phase element, ref List<string> parameters)
        {
            // Phases get the REVITDBPHASE tag. They have no level, elevation or box fields here,
            // only a name and whatever the generic lookup finds.
            RevitObjects.GInfoCADObject resultGInfoCADObject = new RevitObjects.GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBPHASE", "Phase", "Phase", element.Name);
            List<RevitObjects.GInfoFeld> resultGInfoCADObjectFelds = new List<RevitObjects.GInfoFeld>();

            foreach (string parameter in parameters)
            {
                // defaultPhaseParams decides whether a name is built here or resolved from the
                // phase's parameters.
                if (defaultPhaseParams.Contains(parameter))
                {
                    if (parameter.Equals("NAME"))
                    {
                        // Phase NAME is the only default field; any other requested name is
                        // resolved generically.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("NAME", "Name", "Name", "Name", "STRING", 255, true, element.Name));
                    }
                }
                else
                {
                    // Any other name is looked up on the phase element; for example, a parameter
                    // the phase does not have returns null and is skipped.
                    RevitObjects.GInfoFeld gInfoField = GetGInfoFieldAndValueByParameter(element, parameter);
                    if (gInfoField != null)
                    {
                        resultGInfoCADObjectFelds.Add(gInfoField);
                    }
                }
            }


            // Phases also carry the current building ID, even though a phase is not placed in any
            // building.
            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));


            if (resultGInfoCADObjectFelds.Count > 0)
            {
                resultGInfoCADObject.parameters = new RevitObjects.GInfoFeld[resultGInfoCADObjectFelds.Count];
                resultGInfoCADObject.parameters = resultGInfoCADObjectFelds.ToArray();
            }
            // The result holds NAME when it was requested, any generic fields, and BUILDING last.
            return resultGInfoCADObject;
        }

        /// <summary>
        /// Design Option
        /// </summary>
        /// <param name="element"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        private RevitObjects.GInfoCADObject GetGInfoCADObjectFromRevitElement(DesignOption element, ref List<string> parameters)
        {
            // Design options get the REVITDBDESIGNOPTION tag, and the header uses the option's own
            // name.
            RevitObjects.GInfoCADObject resultGInfoCADObject = new RevitObjects.GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBDESIGNOPTION", "Entwurfsoption", "Design option", element.Name);
            List<RevitObjects.GInfoFeld> resultGInfoCADObjectFelds = new List<RevitObjects.GInfoFeld>();

            foreach (string parameter in parameters)
            {
                if (defaultDesignOptionParams.Contains(parameter))
                {
                    if (parameter.Equals("NAME"))
                    {
                        // NAME is the option's element name, the same value as in the object
                        // header.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("NAME", "Name", "Name", "Name", "STRING", 255, true, element.Name));
                    }
                    if (parameter.Equals("IS_PRIMARY"))
                    {
                        // Starts at 0, so any option whose IsPrimary is false reports "0".
                        int iIsPrimar = 0;
                        // The boolean is encoded as 1 or 0 to match the INTEGER field type.
                        if (element.IsPrimary == true)
                        {
                            iIsPrimar = 1;
                        }
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("IS_PRIMARY", "Primär", "Primary", "IS_PRIMARY", "INTEGER", 0, true, iIsPrimar.ToString()));
                    }
                    if (parameter.Equals("GROUP_NAME"))
                    {
                        // OPTION_SET_PARAM holds the ElementId of the option set this option
                        // belongs to. That set's name is what GROUP_NAME reports.
                        Autodesk.Revit.DB.Parameter paraGroup = element.get_Parameter(BuiltInParameter.OPTION_SET_PARAM);
                        // Starting from an empty string means GROUP_NAME is always added when it
                        // is requested, even when the set cannot be found.
                        string strGrouptName = "";

                        if (paraGroup != null)
                        {
                            ElementId groupID = paraGroup.AsElementId();
                            // An unset option set yields an invalid ID; the group name then stays
                            // an empty string instead of being omitted.
                            if (groupID != null && groupID.IntegerValue != ElementId.InvalidElementId.IntegerValue)
                            {
                                // The set element is fetched through the plugin helper, and its
                                // result is checked for null before use.
                                Element elementGroup = RevitTCPServerPlugin.GetElement(element.Document, groupID);
                                if (elementGroup != null && elementGroup.Name != null)
                                {
                                    strGrouptName = elementGroup.Name;
                                }
                            }
                        }
                        // Added once per request, whether or not a set name was found.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("GROUP_NAME", "Gruppenname", "Group name", "GROUPNAME", "STRING", 255, true, strGrouptName));
                    }
                }
                else
                {
                    // Any name outside defaultDesignOptionParams is resolved against the option's
                    // own parameters.
                    RevitObjects.GInfoFeld gInfoField = GetGInfoFieldAndValueByParameter(element, parameter);
                    if (gInfoField != null)
                    {
                        resultGInfoCADObjectFelds.Add(gInfoField);
                    }
                }
            }

            // BUILDING is appended last, so the field array is never empty.
            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));

            if (resultGInfoCADObjectFelds.Count > 0)
            {
                resultGInfoCADObject.parameters = new RevitObjects.GInfoFeld[resultGInfoCADObjectFelds.Count];
                resultGInfoCADObject.parameters = resultGInfoCADObjectFelds.ToArray();
            }
            // The caller receives one object per design option, with fields in request order
            // followed by BUILDING.
            return resultGInfoCADObject;
        }

        /// <summary>
        /// Document
        /// </summary>
        /// <summary>
        /// Projekt/Gebäude
        /// </summary>
        /// <param name="element"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        private RevitObjects.GInfoCADObject GetGInfoCADObjectFromRevitElement(Document doc, ref List<string> parameters)
        {

            // Project-level fields are taken from ProjectInformation, so that element's ID and
            // UniqueId identify the project object.
            ProjectInfo element = doc.ProjectInformation;
            // The header uses the ProjectInformation element's name, which is not necessarily the
            // PROJECT_NAME value reported in the NAME field below.
            RevitObjects.GInfoCADObject resultGInfoCADObject = new RevitObjects.GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBPROJECT", "Projekt", "Project", element.Name);
            List<RevitObjects.GInfoFeld> resultGInfoCADObjectFelds = new List<RevitObjects.GInfoFeld>();

            // Coordinates come from the document's active project location, so changing which
            // location is active changes the reported latitude and longitude.
            ProjectLocation actLoc = doc.ActiveProjectLocation;

            // The plugin helper resolves the site location for that project location; latitude and
            // longitude are read from it straight away.
            SiteLocation siteLoc = RevitTCPServerPlugin.GetSiteLocation(actLoc);
            // Site latitude and longitude are stored in radians; dividing by pi/180 gives degrees,
            // so 0.8727 rad becomes about 50.0.
            double latitude = siteLoc.Latitude / (Math.PI / 180);
            // Longitude uses the same radians-to-degrees step; for example, 0.1396 rad becomes
            // about 8.0.
            double longitude = siteLoc.Longitude / (Math.PI / 180);

            // These strings are not null-checked, so a project without a number, name or status
            // sends a null value.
            string strProjectNumber = element.get_Parameter(BuiltInParameter.PROJECT_NUMBER).AsString();
            // The project name is read from the PROJECT_NAME built-in parameter rather than from
            // the element name used in the header.
            string strProjectName = element.get_Parameter(BuiltInParameter.PROJECT_NAME).AsString();

            // The status is read the same way and passed on as text.
            string strProjectStatus = element.get_Parameter(BuiltInParameter.PROJECT_STATUS).AsString();


            // Encodes the current unit mode as 1 or 0 for the ISMETRIC field.
            int isMetricValue = 0;
            // ISMETRIC lets a receiver know whether the lengths in other objects are in metres or
            // in feet.
            if (isMetric)
            {
                isMetricValue = 1;
            }

            foreach (string parameter in parameters)
            {
                // Only names in defaultProjectParams are built from ProjectInfo properties;
                // everything else goes to the generic lookup.
                if (defaultProjectParams.Contains(parameter))
                {
                    if (parameter.Equals("CLIENTNAME"))
                    {
                        // ClientName is a direct ProjectInfo property and is sent as it stands.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("CLIENTNAME", "Bauherr", "Client Name", "BAUHERR", "STRING", 255, true, element.ClientName));
                    }
                    if (parameter.Equals("ADDRESS"))
                    {
                        // The address string is sent as entered in the project, without parsing.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("ADDRESS", "Adresse", "Address", "ADRESS", "STRING", 255, true, element.Address));
                    }
                    if (parameter.Equals("DATUM"))
                    {
                        // The issue date is sent as the raw project text, not parsed or normalised
                        // into any date format.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("DATUM", "Datum", "Issue Date", "DATUM", "STRING", 255, true, element.IssueDate));
                    }
                    if (parameter.Equals("LATITUDE"))
                    {
                        // Latitude is reported in degrees whatever isMetric says, since it is an
                        // angle and not a length.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("LATITUDE", "Breitengrad", "Latitude", "LATITUDE", "DOUBLE", 0, true, FormatNumber(latitude)));
                    }
                    if (parameter.Equals("LONGITUDE"))
                    {
                        // Longitude, like latitude, is formatted through FormatNumber in degrees.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("LONGITUDE", "Längengrad", "Longitude", "LONGITUDE", "DOUBLE", 0, true, FormatNumber(longitude)));
                    }
                    if (parameter.Equals("NAME"))
                    {
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("NAME", "Name", "Name", "NAME", "STRING", 255, true, strProjectName));
                    }
                    if (parameter.Equals("NUMBER"))
                    {
                        // The project number is sent as read from PROJECT_NUMBER.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("NUMBER", "Nummer", "Number", "NUMBER", "STRING", 255, true, strProjectNumber));
                    }
                    if (parameter.Equals("STATUS"))
                    {
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("STATUS", "Status", "Status", "STATUS", "STRING", 255, true, strProjectStatus));
                    }
                    if (parameter.Equals("ISMETRIC"))
                    {
                        // Sends "1" when metric output is active and "0" otherwise.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("ISMETRIC", "Metrisch", "Metric", "STATUS", "INTEGER", 0, true, isMetricValue.ToString()));
                    }
                }
                else
                {
                    // Unlisted names are looked up on the ProjectInfo element, so custom project
                    // parameters can be requested by name.
                    RevitObjects.GInfoFeld gInfoField = GetGInfoFieldAndValueByParameter(element, parameter);
                    if (gInfoField != null)
                    {
                        resultGInfoCADObjectFelds.Add(gInfoField);
                    }
                }
            }

            // The project object also ends with BUILDING, taken from m_currentBuildingID.
            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));

            if (resultGInfoCADObjectFelds.Count > 0)
            {
                resultGInfoCADObject.parameters = new RevitObjects.GInfoFeld[resultGInfoCADObjectFelds.Count];
                resultGInfoCADObject.parameters = resultGInfoCADObjectFelds.ToArray();
            }
            // The returned object describes the project as a whole; there is one per call, built
            // from the document passed in.
            return resultGInfoCADObject;
        }

        /// <summary>
        /// Floor
        /// </summary>
        /// <param name="element"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        private RevitObjects.GInfoCADObject GetGInfoCADObjectFromRevitElement(Floor element, ref List<string> parameters)
        {
            // Floors get the REVITDBFLOOR tag and their element name in the header.
            RevitObjects.GInfoCADObject resultGInfoCADObject = new RevitObjects.GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBFLOOR", "Geschossdecke", "Floor", element.Name);
            List<RevitObjects.GInfoFeld> resultGInfoCADObjectFelds = new List<RevitObjects.GInfoFeld>();

            double dFloorElevation = 0;
            // Both units are kept because the output unit is chosen per request; without a level
            // both stay 0 rather than -1.
            double dFloorElevationFeet = 0;

            // The floor's level is resolved once here for the elevation; the level ID is fetched
            // again inside the loop.
            Level floorLevel = RevitTCPServerPlugin.GetLevel(element);

            if (floorLevel != null)
            {
                // FLOORELEVATION is the level's elevation; the floor's own offset from that level
                // is not added.
                dFloorElevationFeet = floorLevel.Elevation;
                dFloorElevation = floorLevel.Elevation * 0.3048;    // Ft to m
            }

            string strFloorName = element.Name;
            // Mark and comment are passed on as read, so a floor without them sends null values.
            string strFloorNumber = element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).AsString();
            string strFloorComment = element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).AsString();
            // HOST_AREA_COMPUTED is in square feet, so the factor is squared: 100 sq ft becomes
            // about 9.29 m².
            double dFloorAreaFeet = element.get_Parameter(BuiltInParameter.HOST_AREA_COMPUTED).AsDouble(); // in Quadratfuß
            double dFloorAreaMeter = dFloorAreaFeet * 0.3048 * 0.3048;   // Fußeinheiten in Meter

            foreach (string parameter in parameters)
            {
                // defaultFloorParams decides which names are built from the cases below.
                if (defaultFloorParams.Contains(parameter))
                {
                    if (parameter.Equals("FLOORELEVATION"))
                    {
                        if (isMetric)
                        {
                            // In metric mode a floor on a level at 10 ft reports 3.048.
                            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("FLOORELEVATION", "Höhe", "Elevation", "GESCHOSSHOEHEUEBERNULL", "DOUBLE", 0, true, FormatNumber(dFloorElevation)));
                        }
                        else
                        {
                            // In imperial mode the level's elevation in feet is sent unchanged.
                            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("FLOORELEVATION", "Höhe", "Elevation", "GESCHOSSHOEHEUEBERNULL", "DOUBLE", 0, true, FormatNumber(dFloorElevationFeet)));
                        }

                    }
                    if (parameter.Equals("FLOORNAME"))
                    {
                        // The floor's element name is sent, which may be its type-derived name
                        // rather than a user label.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("FLOORNAME", "Geschossname", "Floor name", "GESCHOSSNAME", "STRING", 255, false, strFloorName));
                    }
                    if (parameter.Equals("FLOORNUMBER"))
                    {
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("FLOORNUMBER", "Geschossnummer", "Floor number", "GESCHOSSNUMMER", "STRING", 255, false, strFloorNumber));
                    }
                    if (parameter.Equals("FLOORCOMMENT"))
                    {
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("FLOORCOMMENT", "Kommentare", "Comments", "KOMMENTARE", "STRING", 255, false, strFloorComment));
                    }
                    // Re-resolves the floor's level on each default parameter to get its ID; -1
                    // means no level was found.
                    int iFloorLevelID = -1;
                    Level floorLevel1 = RevitTCPServerPlugin.GetLevel(element);
                    if (floorLevel1 != null)
                    {
                        iFloorLevelID = floorLevel1.Id.IntegerValue;
                    }
                    if (parameter.Equals("LEVEL"))
                    {
                        // Sends the level's ID as text, or "-1" when the floor has no resolvable
                        // level.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("LEVEL", "Geschoss", "Level", "LEVEL", "INTEGER", 0, true, iFloorLevelID.ToString()));
                    }
                    if (parameter.Equals("FLOORAREA"))
                    {
                        if (isMetric)
                        {
                            // Area follows the same isMetric switch as elevation, using the
                            // square-metre value computed before the loop.
                            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("FLOORAREA", "Fläche", "Area", "GESCHOSSFLAECHE", "DOUBLE", 0, true, FormatNumber(dFloorAreaMeter)));
                        }
                        else
                        {
                            // In imperial mode the computed area is sent in square feet as Revit
                            // stores it.
                            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("FLOORAREA", "Fläche", "Area", "GESCHOSSFLAECHE", "DOUBLE", 0, true, FormatNumber(dFloorAreaFeet)));
                        }
                    }
                    if (parameter.Equals("FLOORTHICKNESS"))
                    {
                        // Thickness is the type's default thickness, not a measured instance
                        // value, and is omitted when the floor has no type.
                        if (element.FloorType != null)
                        {
                            // The default thickness parameter is read from the floor type in
                            // internal feet.
                            double v = element.FloorType.get_Parameter(BuiltInParameter.FLOOR_ATTR_DEFAULT_THICKNESS_PARAM).AsDouble();
                            // Feet to metres, for example 1 ft of thickness becomes 0.3048 m.
                            double vMeter = v * 0.3048;    // Feet to m

                            if (isMetric)
                            {
                                resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("FLOORTHICKNESS", "Standarddicke", "Thickness", "STANDARDDICKE", "DOUBLE", 0, true, FormatNumber(vMeter)));
                            }
                            else
                            {
                                // In imperial mode the type's thickness is sent in feet, without
                                // conversion.
                                resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("FLOORTHICKNESS", "Standarddicke", "Thickness", "STANDARDDICKE", "DOUBLE", 0, true, FormatNumber(v)));
                            }
                        }
                    }
                    if (parameter.Equals("PHASE"))
                    {
                        if (element.Document.GetElement(element.CreatedPhaseId) != null)
                        {
                            // As with the other element kinds, the phase name is sent only when
                            // the created phase element exists.
                            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("PHASE", "Phase", "Phase", "PHASE", "STRING", 255, true, element.Document.GetElement(element.CreatedPhaseId).Name));
                        }
                    }
                    if (parameter.Equals("DESIGN_OPTION"))
                    {
                        if (element.DesignOption != null)
                        {
                            // Only the design option's name is sent for the floor.
                            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("DESIGN_OPTION", "Entwurfsoption", "Design Option", "ENTWURFSOPTION", "STRING", 255, true, element.DesignOption.Name));
                        }
                    }

                    // Unlike the roof, the type ID and material fields are only built when the
                    // name is in defaultFloorParams.
                    if (parameter.Equals("FLOOR_TYPE_ID"))
                    {
                        // The floor's type ID comes from the same helper the roof uses, given
                        // m_revit and the floor.
                        int ifcTypeId = RevitTCPServerPlugin.GetElementTypeID(m_revit, element);
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("FLOOR_TYPE_ID", "Deckentyp-ID", "Floor type ID", "DECKENTYPID", "INTEGER", 0, true, ifcTypeId.ToString()));
                    }
                    if (parameter.Equals("MAIN_MATERIAL_ID"))
                    {
                        // The floor's material field comes from the shared GetMainMaterialID
                        // helper.
                        resultGInfoCADObjectFelds.Add(GetMainMaterialID(element));
                    }
                    if (parameter.Equals("BBOX_HEIGHT"))
                    {
                        // Box height is taken in m_v3d through the shared helper, so it is the
                        // floor's overall vertical extent in that view.
                        resultGInfoCADObjectFelds.Add(GetBoundingBoxHeightField(element));
                    }
                }
                else
                {
                    // Names outside defaultFloorParams are resolved against the floor's parameters
                    // and dropped when null.
                    RevitObjects.GInfoFeld gInfoField = GetGInfoFieldAndValueByParameter(element, parameter);
                    if (gInfoField != null)
                    {
                        resultGInfoCADObjectFelds.Add(gInfoField);
                    }
                }
            }
            // BUILDING is added last, as in every other overload.
            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));

            if (resultGInfoCADObjectFelds.Count > 0)
            {
                resultGInfoCADObject.parameters = new RevitObjects.GInfoFeld[resultGInfoCADObjectFelds.Count];
                resultGInfoCADObject.parameters = resultGInfoCADObjectFelds.ToArray();
            }
            // The returned floor object holds its requested fields in order, then BUILDING.
            return resultGInfoCADObject;
        }

        /// <summary>
        /// Curtain System
        /// </summary>
        /// <param name="element"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        private RevitObjects.GInfoCADObject GetGInfoCADObjectFromRevitElement(CurtainSystem element, ref List<string> parameters)
        {
            // Curtain systems get the REVITDBFACADE tag, with German and English façade captions.
            RevitObjects.GInfoCADObject resultGInfoCADObject = new RevitObjects.GInfoCADObject(element.Id.IntegerValue, element.UniqueId, "REVITDBFACADE", "Fassade", "Facade", element.Name);
            List<RevitObjects.GInfoFeld> resultGInfoCADObjectFelds = new List<RevitObjects.GInfoFeld>();

            // Mark and comment are passed through as read, so a façade with none set sends a null
            // value, unlike the roof which substitutes an empty string.
            string strFacadeNumber = element.get_Parameter(BuiltInParameter.ALL_MODEL_MARK).AsString();
            string strFacadeComment = element.get_Parameter(BuiltInParameter.ALL_MODEL_INSTANCE_COMMENTS).AsString();

            // -1 is sent as the level ID when the curtain system has no resolvable level.
            int iLevelID = -1;
            // The level is resolved once before the loop; the variable name refers to a wall, but
            // it holds the curtain system's level.
            Level wallLevel = RevitTCPServerPlugin.GetLevel(element);
            if (wallLevel != null)
            {
                iLevelID = wallLevel.Id.IntegerValue;
            }

            foreach (string parameter in parameters)
            {
                // defaultCurtainSystemParams decides the branch; this kind offers no type-ID field
                // among its fixed cases.
                if (defaultCurtainSystemParams.Contains(parameter))
                {
                    if (parameter.Equals("NUMBER"))
                    {
                        // NUMBER reports the mark read above, unchanged.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("NUMBER", "Nummer", "Number", "NUMMER", "STRING", 255, false, strFacadeNumber));
                    }
                    if (parameter.Equals("COMMENT"))
                    {
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("COMMENT", "Kommentare", "Comments", "KOMMENTARE", "STRING", 255, false, strFacadeComment));
                    }
                    if (parameter.Equals("LEVEL"))
                    {
                        // The level ID is sent as text, for example "-1" when no level was found.
                        resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("LEVEL", "Geschoss", "Level", "LEVEL", "INTEGER", 0, true, iLevelID.ToString()));
                    }
                    if (parameter.Equals("PHASE"))
                    {
                        if (element.Document.GetElement(element.CreatedPhaseId) != null)
                        {
                            // The phase name is taken from the created phase element, which is
                            // looked up by CreatedPhaseId.
                            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("PHASE", "Phase", "Phase", "PHASE", "STRING", 255, true, element.Document.GetElement(element.CreatedPhaseId).Name));
                        }
                    }
                    if (parameter.Equals("DESIGN_OPTION"))
                    {
                        if (element.DesignOption != null)
                        {
                            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("DESIGN_OPTION", "Entwurfsoption", "Design Option", "ENTWURFSOPTION", "STRING", 255, true, element.DesignOption.Name));
                        }
                    }
                    if (parameter.Equals("MAIN_MATERIAL_ID"))
                    {
                        // The material field comes from the same helper used for roofs and floors.
                        resultGInfoCADObjectFelds.Add(GetMainMaterialID(element));
                    }
                    if (parameter.Equals("BBOX_HEIGHT"))
                    {
                        // Box height of the whole curtain system, taken in m_v3d and converted
                        // only when isMetric is set.
                        resultGInfoCADObjectFelds.Add(GetBoundingBoxHeightField(element));
                    }
                }
                else
                {
                    // Any other name, such as a façade parameter, goes through the generic lookup.
                    RevitObjects.GInfoFeld gInfoField = GetGInfoFieldAndValueByParameter(element, parameter);
                    if (gInfoField != null)
                    {
                        resultGInfoCADObjectFelds.Add(gInfoField);
                    }
                }
            }
            // BUILDING closes the field list for curtain systems as well.
            resultGInfoCADObjectFelds.Add(new RevitObjects.GInfoFeld("BUILDING", "Gebäude", "Building", "BUILDING", "INTEGER", 0, true, m_currentBuildingID.ToString()));

            if (resultGInfoCADObjectFelds.Count > 0)
            {
                resultGInfoCADObject.parameters = new RevitObjects.GInfoFeld[resultGInfoCADObjectFelds.Count];
                resultGInfoCADObject.parameters = resultGInfoCADObjectFelds.ToArray();
            }
            // The façade object is returned with requested fields first and BUILDING last.
            return resultGInfoCADObject;
        }
    }
}
