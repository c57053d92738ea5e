using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Drawing.Imaging;

using SysReflection = System.Reflection;
using SysReflectionAssembly = System.Reflection.Assembly;
using AResult = System.Text.RegularExpressions.Match;

using Autodesk.Revit;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;

using RevitObjects;
namespace RevitTCPServerPlugin
{
    public partial class Command_GInfo : IExternalCommand
    {
        /// <summary>
        /// Parses userParamName into a category, a type part and an optional instance-parameter
        /// part, then runs one of four queries. Accepted shapes are "Category", "ClassName",
        /// "Prefix(Type)" and "FamilyInstance(Category|ParamName)". An empty or unrecognised string
        /// gives an empty list and a log line.
        /// </summary>
        public List<Element> GetCommonElements_bk(UIApplication app, Autodesk.Revit.DB.Document document, int levelIDValue, string userParamName, int designOptionId, int phaseId)
        {
            List<Element> commonElements = new List<Element>();

            // The assembly that defines Room is passed to isClassName, so a bare name can be
            // tested as a Revit API class name in that assembly.
            SysReflectionAssembly revitAPIAssembly = SysReflectionAssembly.GetAssembly(typeof(Autodesk.Revit.DB.Architecture.Room));
            string categoryName = "";
            string typeName = "";
            string instanceName = "";
            bool isClassName = false;
            bool isFamilyInstance = false;
            bool isCategoryName = false;
            bool isTypeNameFilter = false;
            bool isMultipleTypes = false;
            bool isFamilyInstanceFilter = false;
            // With an empty filter every flag stays false, so control falls through to the logging
            // branch and the list comes back empty.
            if (userParamName != "")
            {
                isCategoryName = RevitTCPServerPlugin.isCategoryName(userParamName);
                isFamilyInstance = RevitTCPServerPlugin.isFamilyInstance(userParamName);
                isClassName = RevitTCPServerPlugin.isClassName(revitAPIAssembly, userParamName);
                // Only the first "(" and the first ")" are used, so the text between them is taken
                // as one type part with no nesting.
                int indexOpening = userParamName.IndexOf("(");
                int indexClose = userParamName.IndexOf(")");
                // Without parentheses the whole string serves as the category or class name in the
                // later branches.
                categoryName = userParamName;
                if (indexOpening > -1)
                {
                    categoryName = userParamName.Substring(0, indexOpening);
                    if (indexClose > -1 && indexOpening>-1)
                    {
                        // Example: for "FamilyInstance(Furniture|Mark)", "(" is at 14 and ")" is
                        // at 29, so Substring(15, 14) gives "Furniture|Mark". The pipe block below
                        // then cuts this down to "Furniture".
                        string catName = userParamName.Substring(indexOpening + 1, indexClose - 1 - indexOpening);
                        isMultipleTypes = true;

                        typeName = catName;
                        isTypeNameFilter = RevitTCPServerPlugin.isCategoryName(catName);

                        // For the same example the pipe is at 24, so typeName becomes
                        // Substring(15, 9) = "Furniture" and instanceName becomes Substring(25, 4)
                        // = "Mark".
                        int indexPipe = userParamName.IndexOf("|");
                        if (indexPipe > -1)
                        {
                            // The instance-parameter filter is only switched on when the prefix
                            // before "(" is exactly "FamilyInstance". Any other prefix with a pipe
                            // just narrows typeName.
                            isFamilyInstanceFilter = categoryName == "FamilyInstance";
                            catName = userParamName.Substring(indexOpening + 1, indexPipe - indexOpening - 1);
                            typeName = catName;
                            isTypeNameFilter = RevitTCPServerPlugin.isCategoryName(catName);

                            instanceName = userParamName.Substring(indexPipe+1, indexClose -indexPipe-1);
                            // "FamilyInstance(Furniture|)" yields an empty instanceName, which
                            // drops back to the plain category or equipment path below.
                            if(instanceName=="")
                            {
                                isFamilyInstanceFilter = false;
                            }
                        }
                    }
                }
            }
            // A parenthesised filter always takes this branch, even if the prefix alone would also
            // count as a category or class name.
            if (isMultipleTypes)
            {
                if (userParamName.StartsWith("FamilyInstance"))
                {
                    if (isFamilyInstanceFilter)
                    {
                        // typeName is passed as the category and instanceName as the parameter
                        // name. Only instances of that category that carry the parameter, on the
                        // instance or its type, are returned.
                        List<Element> elements = GetFamilyInstancesByCategoryAndParameter(app, document, levelIDValue, typeName, instanceName, designOptionId, phaseId);
                        commonElements.AddRange(elements);
                    }
                    else
                    {
                        if (isTypeNameFilter)
                        {
                            // The part inside the parentheses is a known category, so it is
                            // queried as "OST_" + typeName. The "FamilyInstance" prefix is passed
                            // along as categoryName.
                            List <Element> elements = RevitTCPServerPlugin.GetElements(app, document, "OST_" + typeName, categoryName, levelIDValue, designOptionId, phaseId);
                            commonElements.AddRange(elements);
                        }
                        else
                        {
                            // The text is not a category, so it is rewrapped as
                            // "FamilyInstance(X)". GetEquipmentElements strips the wrapper again
                            // and uses X as the name of a parameter to look for across its fixed
                            // equipment category set.
                            if (!typeName.StartsWith("FamilyInstance("))
                            {
                                typeName = "FamilyInstance(" + typeName +")";
                            }
                            // This queries app.ActiveUIDocument.Document rather than the document
                            // argument, so the two must refer to the same document for results to
                            // agree with the other branches.
                            commonElements.AddRange(GetEquipmentElements(app.ActiveUIDocument.Document, levelIDValue, typeName, designOptionId, phaseId));
                        }
                    }
                }
                else
                {
                    // For a non-FamilyInstance prefix such as "Wall(Walls)", the inner text is
                    // prefixed with "OST_", giving "OST_Walls", and the outer "Wall" is passed as
                    // categoryName.
                    List<Element> elements = RevitTCPServerPlugin.GetElements(app, document, "OST_" + typeName, categoryName, levelIDValue, designOptionId, phaseId);
                    commonElements.AddRange(elements);
                }               
            }
            else if (isCategoryName)
            {
                // A bare category name is mapped to its BuiltInCategory by adding the "OST_"
                // prefix before the lookup.
                Autodesk.Revit.DB.BuiltInCategory cat = RevitTCPServerPlugin.GetBuiltInCategoryByName("OST_" + categoryName);
                List<Element> elements = RevitTCPServerPlugin.GetElements(app, cat, levelIDValue, designOptionId, phaseId);
                commonElements.AddRange(elements);
            }
            else if (isClassName)
            {
                // A bare class name goes to the GetElements overload that takes the name string;
                // categoryName still holds the whole filter here.
                List<Element> elements = RevitTCPServerPlugin.GetElements(app, categoryName, levelIDValue, designOptionId, phaseId);
                commonElements.AddRange(elements);
            }
            else
            {
                // Reached for an empty string or a name that is neither a category nor a class;
                // the caller still receives an empty list.
                RevitTCPServerPlugin.Log("Filter parameter contains neither category nor type: " + userParamName);
            }

            return commonElements;
        }
        

        /// <summary>
        /// Returns top-level family instances of one category that pass the level, design-option
        /// and phase tests. categoryName must not already start with "OST_", or the result is
        /// empty. userParamName is the name of an instance or type parameter used to decide whether
        /// the extra level lookups run.
        /// </summary>
        public List<Element> GetFamilyInstancesByCategoryAndParameter(UIApplication app, Autodesk.Revit.DB.Document document, int levelIDValue, string categoryName, string userParamName, int designOptionId, int phaseId)
        {
            List<Element> commonElements = new List<Element>();

            // This parameter is read below as one of several sources for the instance's level.
            BuiltInParameter levelId = BuiltInParameter.FAMILY_LEVEL_PARAM;

            // Each id is resolved and cast. An id that does not resolve to a Level, DesignOption
            // or Phase leaves that filter null, which switches the matching test off.
            Autodesk.Revit.DB.Level filterLevel = RevitTCPServerPlugin.GetElement(document, new ElementId(levelIDValue)) as Autodesk.Revit.DB.Level;
            Autodesk.Revit.DB.DesignOption filterDesignOption = RevitTCPServerPlugin.GetElement(document, new ElementId(designOptionId)) as Autodesk.Revit.DB.DesignOption;
            Autodesk.Revit.DB.Phase filterPhase = RevitTCPServerPlugin.GetElement(document, new ElementId(phaseId)) as Autodesk.Revit.DB.Phase;

            // The whole query sits inside this check, so a name that already has the prefix skips
            // collection and returns the empty list.
            if (!categoryName.StartsWith("OST_"))
            {
                categoryName = "OST_" + categoryName;
                Autodesk.Revit.DB.BuiltInCategory cat = RevitTCPServerPlugin.GetBuiltInCategoryByName(categoryName);
                List<Element> elements = RevitTCPServerPlugin.GetElements(app, cat);
                // Declared outside the loop, so once levelIDValue is -10 it stays false for every
                // later element.
                bool isFilterOnLevel = true;
                foreach (Element e in elements)
                {
                    // Types are skipped, and only FamilyInstance objects go on to the tests below.
                    if (!(e is ElementType))
                    {
                        if (e is FamilyInstance)
                        {
                            Autodesk.Revit.DB.FamilyInstance fi = e as Autodesk.Revit.DB.FamilyInstance;
                            // Only instances with no parent component are kept, so nested
                            // component instances are not returned on their own.
                            if (fi.SuperComponent == null)
                            {
                                bool levelOk = true;
                                // First level test: the value from GetLevelIDValue must equal the
                                // resolved level id. The lookups further down can only turn
                                // levelOk to true, never back to false.
                                if (filterLevel != null)
                                {
                                    levelOk = RevitTCPServerPlugin.GetLevelIDValue(e) == filterLevel.Id.IntegerValue;
                                }
                                bool designOptionOk = true;
                                if (filterDesignOption != null)
                                {
                                    designOptionOk = RevitTCPServerPlugin.GetDesignOptionIDValue(fi) == filterDesignOption.Id.IntegerValue;
                                }
                                else if (designOptionId == -1)
                                {
                                    designOptionOk = RevitTCPServerPlugin.GetDesignOptionIDValue(fi) == designOptionId;
                                }
                                bool phaseOk = true;
                                if (filterPhase != null)
                                {
                                    phaseOk = RevitTCPServerPlugin.GetPhaseIDValue(e) == filterPhase.Id.IntegerValue;
                                }
                                if (levelIDValue == -10)
                                {
                                    isFilterOnLevel = false;
                                }
                                // The parameter is looked up on the instance first and then on its
                                // type. For example, a type-only parameter still sets
                                // parameterExists through the type element.
                                bool parameterExists = false;
                                Parameter testParam = e.get_Parameter(userParamName);
                                if (testParam != null)
                                {
                                    parameterExists = true;
                                }
                                else
                                {
                                    ElementId eTypeID = e.GetTypeId();
                                    if (eTypeID != null)
                                    {
                                        Element eType = RevitTCPServerPlugin.GetElement(document, eTypeID);
                                        if (eType != null)
                                        {
                                            testParam = eType.get_Parameter(userParamName);
                                            if (testParam != null)
                                            {
                                                parameterExists = true;
                                            }
                                        }
                                    }
                                }
                                // parameterExists only decides whether the level lookups below
                                // run. It is not part of the final condition, so instances without
                                // the parameter can still be added when the first level test
                                // passed.
                                if (parameterExists)
                                {
                                    if (isFilterOnLevel)
                                    {
                                        // For annotation symbols the level comes from the owner
                                        // view. Only a floor plan whose GenLevel id equals
                                        // levelIDValue counts as a match.
                                        if (e is AnnotationSymbol)
                                        {
                                            if (e.OwnerViewId != null)
                                            {
                                                Autodesk.Revit.DB.View view = RevitTCPServerPlugin.GetElement(document, e.OwnerViewId) as Autodesk.Revit.DB.View;
                                                if (view.ViewType == ViewType.FloorPlan)
                                                {
                                                    if (view.GenLevel != null && view.GenLevel.Id.IntegerValue == levelIDValue)
                                                    {
                                                        levelOk = true;
                                                    }
                                                }
                                            }
                                        }
                                        else if (fi != null)
                                        {
                                            // Tries three level sources in order, stopping at the
                                            // first match: FAMILY_LEVEL_PARAM, the host when it is
                                            // a Level, then GetLevel.
                                            bool ok = false;

                                            Parameter lp = e.get_Parameter(levelId);
                                            if (lp != null)
                                            {
                                                ElementId eId = lp.AsElementId();
                                                if (eId != null)
                                                {
                                                    if (eId.IntegerValue == levelIDValue)
                                                    {
                                                        ok = true;
                                                    }
                                                }
                                            }

                                            if (!ok)
                                            {
                                                // Instances hosted directly on a level match when
                                                // that level's id equals levelIDValue.
                                                Autodesk.Revit.DB.Level l = fi.Host as Autodesk.Revit.DB.Level;
                                                if (l != null)
                                                {
                                                    if (l.Id != null && l.Id.IntegerValue == levelIDValue)
                                                    {
                                                        ok = true;
                                                    }
                                                }
                                            }

                                            if (!ok)
                                            {

                                                // Last fallback; GetLevel receives the element when
                                                // neither the parameter nor the host matched.
                                                Autodesk.Revit.DB.Level l = RevitTCPServerPlugin.GetLevel(e);

                                                if (l != null)
                                                {
                                                    if (l.Id != null && l.Id.IntegerValue == levelIDValue)
                                                    {
                                                        ok = true;
                                                    }
                                                }
                                            }

                                            // A match from any of the three sources overrides a
                                            // failed GetLevelIDValue comparison.
                                            if (ok)
                                            {
                                                levelOk = true;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        levelOk = true;
                                    }
                                }
                                // All three tests must pass; any of them without a resolved filter
                                // counts as passed.
                                if (levelOk && designOptionOk && phaseOk)
                                {
                                    commonElements.Add(e);
                                }
                            }
                        }
                    }
                }
            }
            return commonElements;
        }

        /// <summary>
        /// Collects top-level family instances from a fixed set of categories that carry the named
        /// parameter, on the instance or its type, and pass the level, design-option and phase
        /// tests. userParamName may be wrapped as "FamilyInstance(Name)".
        /// </summary>
        public List<Element> GetEquipmentElements(Autodesk.Revit.DB.Document document, int levelIDValue, string userParamName, int designOptionId, int phaseId)
        {
            Autodesk.Revit.DB.Level filterLevel = RevitTCPServerPlugin.GetElement(document, new ElementId(levelIDValue)) as Autodesk.Revit.DB.Level;

            Autodesk.Revit.DB.DesignOption filterDesignOption = RevitTCPServerPlugin.GetElement(document, new ElementId(designOptionId)) as Autodesk.Revit.DB.DesignOption;
            Autodesk.Revit.DB.Phase filterPhase = RevitTCPServerPlugin.GetElement(document, new ElementId(phaseId)) as Autodesk.Revit.DB.Phase;

            // Example: "FamilyInstance(Mark)" becomes "Mark)" after Replace, and dropping the last
            // character leaves "Mark". Replace removes every occurrence of the prefix, not just
            // the first.
            if (userParamName.StartsWith("FamilyInstance("))
            {
                userParamName = userParamName.Replace("FamilyInstance(", "");
                userParamName = userParamName.Substring(0, userParamName.Length - 1);
            }

            BuiltInParameter levelId = BuiltInParameter.FAMILY_LEVEL_PARAM;

            
            List<Element> commonElements = new List<Element>();
            FilteredElementCollector collector = new FilteredElementCollector(document);
            
            FilteredElementCollector collector8 = new FilteredElementCollector(document);
            FilteredElementCollector collector9 = new FilteredElementCollector(document);
            FilteredElementCollector collector10 = new FilteredElementCollector(document);
            FilteredElementCollector collector11 = new FilteredElementCollector(document);
            FilteredElementCollector collector13 = new FilteredElementCollector(document);
            FilteredElementCollector collector14 = new FilteredElementCollector(document);
            FilteredElementCollector collector15 = new FilteredElementCollector(document);
            FilteredElementCollector collector16 = new FilteredElementCollector(document);
            FilteredElementCollector collector17 = new FilteredElementCollector(document);
            FilteredElementCollector collector18 = new FilteredElementCollector(document);
            FilteredElementCollector collector23 = new FilteredElementCollector(document);
            FilteredElementCollector collector24 = new FilteredElementCollector(document);
            FilteredElementCollector collector25 = new FilteredElementCollector(document);

            // Thirteen category collectors are combined with UnionWith into one set, and
            // ToElements materialises it once. Each collector is a separate instance because every
            // OfCategory call narrows the collector it is called on.
            ICollection<Element> revitGInfoElements = 
                collector8.OfCategory(BuiltInCategory.OST_Furniture)
                    .UnionWith(collector9.OfCategory(BuiltInCategory.OST_FurnitureSystems)
                        .UnionWith(collector10.OfCategory(BuiltInCategory.OST_GenericAnnotation))
                        .UnionWith(collector11.OfCategory(BuiltInCategory.OST_PlumbingFixtures))
                        .UnionWith(collector13.OfCategory(BuiltInCategory.OST_Planting))
                        .UnionWith(collector14.OfCategory(BuiltInCategory.OST_Entourage))
                        .UnionWith(collector15.OfCategory(BuiltInCategory.OST_ElectricalEquipment))
                        .UnionWith(collector16.OfCategory(BuiltInCategory.OST_ElectricalFixtures))
                        .UnionWith(collector17.OfCategory(BuiltInCategory.OST_LightingDevices))
                        .UnionWith(collector18.OfCategory(BuiltInCategory.OST_LightingFixtures))
                        .UnionWith(collector23.OfCategory(BuiltInCategory.OST_MechanicalEquipment))
                        .UnionWith(collector25.OfCategory(BuiltInCategory.OST_GenericModel))
                        .UnionWith(collector24.OfCategory(BuiltInCategory.OST_SpecialityEquipment)))
                .ToElements();

            // Declared outside the loop, so once a sentinel level value turns it off it stays off
            // for all remaining elements.
            bool doAddByFilter = true;

            foreach (Element e in revitGInfoElements)
            {
                if (!(e is ElementType))
                {
                    if (e is FamilyInstance)
                    {
                        Autodesk.Revit.DB.FamilyInstance fi = e as Autodesk.Revit.DB.FamilyInstance;
                        if (fi.SuperComponent == null)
                        {
                            bool levelOk = true;
                            if (filterLevel != null)
                            {
                                levelOk = RevitTCPServerPlugin.GetLevelIDValue(fi) == filterLevel.Id.IntegerValue;
                            }
                            bool designOptionOk = true;
                            if (filterDesignOption != null)
                            {
                                designOptionOk = RevitTCPServerPlugin.GetDesignOptionIDValue(fi) == filterDesignOption.Id.IntegerValue;
                            }
                            else if (designOptionId ==-1)
                            {
                                designOptionOk = RevitTCPServerPlugin.GetDesignOptionIDValue(fi) == designOptionId;
                            }

                            bool phaseOk = true;
                            if (filterPhase != null)
                            {
                                phaseOk = RevitTCPServerPlugin.GetPhaseIDValue(fi) == filterPhase.Id.IntegerValue;
                            }
                            // Both sentinel values switch off the level lookups. The check after
                            // the lookup block then forces levelOk to true, so no level filtering
                            // applies at all.
                            if (levelIDValue == -10000000 || levelIDValue == -10)
                            {
                                doAddByFilter = false;
                            }

                            // Same two-step lookup as in GetFamilyInstancesByCategoryAndParameter.
                            // Here the result is part of the final condition, so instances lacking
                            // the parameter are never returned.
                            bool parameterExists = false;
                            Parameter testParam = e.get_Parameter(userParamName);
                            if (testParam != null)
                            {
                                parameterExists = true;
                            }
                            else
                            {
                                ElementId eTypeID = e.GetTypeId();
                                if (eTypeID != null)
                                {
                                    Element eType = RevitTCPServerPlugin.GetElement(document, eTypeID);
                                    if (eType != null)
                                    {
                                        testParam = eType.get_Parameter(userParamName);
                                        if (testParam != null)
                                        {
                                            parameterExists = true;
                                        }
                                    }
                                }
                            }

                            if (doAddByFilter)
                            {
                                if (e is AnnotationSymbol)
                                {
                                    if (e.OwnerViewId != null)
                                    {
                                        Autodesk.Revit.DB.View view = RevitTCPServerPlugin.GetElement(document, e.OwnerViewId) as Autodesk.Revit.DB.View;
                                        if (view.ViewType == ViewType.FloorPlan)
                                        {
                                            if (view.GenLevel != null && view.GenLevel.Id.IntegerValue == levelIDValue)
                                            {
                                                levelOk = true;
                                            }
                                        }
                                    }
                                }
                                else if (fi != null)
                                {
                                    bool ok = false;

                                    Parameter lp = e.get_Parameter(levelId);
                                    if (lp != null)
                                    {
                                        ElementId eId = lp.AsElementId();
                                        if (eId != null)
                                        {
                                            // An invalid level id is skipped, so an unset
                                            // FAMILY_LEVEL_PARAM falls through to the
                                            // schedule-level lookup.
                                            if (eId.IntegerValue != ElementId.InvalidElementId.IntegerValue)
                                            {
                                                if (eId.IntegerValue == levelIDValue)
                                                {
                                                    ok = true;
                                                }
                                            }
                                        }
                                    }

                                    if (!ok)
                                    {
                                        // Second source is the schedule-only level parameter.
                                        // GetLevel is consulted only when that parameter is
                                        // absent, not when it exists but points to another level.
                                        lp = e.get_Parameter(BuiltInParameter.INSTANCE_SCHEDULE_ONLY_LEVEL_PARAM);
                                        if (lp != null)
                                        {
                                            ElementId eId = lp.AsElementId();
                                            if (eId != null)
                                            {
                                                if (eId.IntegerValue == levelIDValue)
                                                {
                                                    ok = true;
                                                }
                                            }
                                        }
                                        else
                                        {
                                            Autodesk.Revit.DB.Level l = RevitTCPServerPlugin.GetLevel(e);

                                            if (l != null)
                                            {
                                                if (l.Id.IntegerValue == levelIDValue)
                                                {
                                                    ok = true;
                                                }
                                            }
                                        }
                                    }

                                    if (ok)
                                    {
                                        levelOk = true;
                                    }
                                }
                            }
                            else
                            {
                                levelOk = true;
                            }
                            // Repeats the effect of the else branch above so the sentinel cases
                            // always pass the level test.
                            if (!doAddByFilter)
                            {
                                levelOk = true;
                            }
                            // Unlike GetFamilyInstancesByCategoryAndParameter, the parameter test
                            // is part of this condition.
                            if (levelOk && designOptionOk && phaseOk && parameterExists)
                            {
                                commonElements.Add(e);
                            }
                        }
                    }
                }
            }
            return commonElements;
        }

        /// <summary>
        /// Request handler: builds the parameter layout if none is cached, gathers and converts
        /// elements per group, then stores the result and resets the shared command state. The
        /// outcome is only visible through RevitTCPServerPlugin.result and the completion flags.
        /// </summary>
        private void GetElementsByTypeAndLevelAndUserParam( UIApplication app, int levelID, string userParamName, int designOptionId, int phaseId)
        {
            List<GInfoCADObject> gInfoCADObjectList = new List<GInfoCADObject>();

            // Passed to both converters as false, so the export runs without the invisible-element
            // option.
            bool exportInvisibles = false;

            // The layout is built only when the pending command has none. A layout supplied with
            // the command is used as it is.
            if (RevitTCPServerPlugin.command.CADParamGroupList == null)
            {
                List<CADParamGroup> cadParamGroups = new List<CADParamGroup>();

                #region RvtDBEquipment
                CADParamGroup cadParamGroupCommon = new CADParamGroup("REVITDBEQUIPMENT");
                List<ParameterToGet> parametersToGetCommon = new List<ParameterToGet>();
                // The index comments give each parameter's position in the array. Code that reads
                // values by position depends on this order, so new entries belong at the end.
                parametersToGetCommon.Add(new ParameterToGet("WIDTH"));//index 0
                parametersToGetCommon.Add(new ParameterToGet("HEIGHT"));//index 1

                parametersToGetCommon.Add(new ParameterToGet("ROOM"));//index 2
                parametersToGetCommon.Add(new ParameterToGet("NUMBER"));//index 3
                parametersToGetCommon.Add(new ParameterToGet("COMMENT"));//index 4
                parametersToGetCommon.Add(new ParameterToGet("LEVEL"));//index 5
                parametersToGetCommon.Add(new ParameterToGet("CATEGORY"));//index 6
                parametersToGetCommon.Add(new ParameterToGet("PHASE"));//index 7
                parametersToGetCommon.Add(new ParameterToGet("DESIGN_OPTION"));//index 8
                parametersToGetCommon.Add(new ParameterToGet("AREAOBJECT"));//index 9
                parametersToGetCommon.Add(new ParameterToGet("SUPERCOMPONENTID"));//index 10
                parametersToGetCommon.Add(new ParameterToGet("FAMILYNAME"));//index 11
                parametersToGetCommon.Add(new ParameterToGet("TYPENAME"));//index 12

                // This placeholder array is immediately replaced by ToArray; only the second
                // assignment matters.
                cadParamGroupCommon.ParametersToGetList = new ParameterToGet[parametersToGetCommon.Count];
                cadParamGroupCommon.ParametersToGetList = parametersToGetCommon.ToArray();
                cadParamGroups.Add(cadParamGroupCommon);
                #endregion


                #region RvtDBCommon
                // Second group, keyed by the cadObjectName that the loop below dispatches on.
                CADParamGroup cadParamGroupPipe = new CADParamGroup("REVITDBCOMMON");
                List<ParameterToGet> parametersToGetPipe = new List<ParameterToGet>();

                parametersToGetPipe.Add(new ParameterToGet("NAME"));//index 0
                parametersToGetPipe.Add(new ParameterToGet("FREECOMMENT"));//index 1
                parametersToGetPipe.Add(new ParameterToGet("NUMBER"));//index 2
                parametersToGetPipe.Add(new ParameterToGet("GP_VALUE"));//index 3

                cadParamGroupPipe.ParametersToGetList = new ParameterToGet[parametersToGetPipe.Count];
                cadParamGroupPipe.ParametersToGetList = parametersToGetPipe.ToArray();
                cadParamGroups.Add(cadParamGroupPipe);
                #endregion

                // Replaced on the next line by the two-element array, so the group order is
                // equipment first, then common.
                RevitTCPServerPlugin.command.CADParamGroupList = new CADParamGroup[1];
                RevitTCPServerPlugin.command.CADParamGroupList = cadParamGroups.ToArray();
            }
            // Groups whose cadObjectName matches neither branch are ignored. Elements from each
            // matching group are appended to the same list.
            foreach (CADParamGroup cadParamGroup in RevitTCPServerPlugin.command.CADParamGroupList)
            {
                List<Element> filteredElements = new List<Element>();
                if (cadParamGroup.cadObjectName == "REVITDBEQUIPMENT")
                {
                    filteredElements.AddRange(GetEquipmentElements(app.ActiveUIDocument.Document, levelID, userParamName, designOptionId, phaseId));
                    // A conversion failure is logged and that group contributes nothing, while
                    // results from other groups are kept.
                    try
                    {
                        gInfoCADObjectList.AddRange(GetGInfoCADObjectsFromRevitElementsWithDefaultParams(app, ref filteredElements, false, exportInvisibles));
                    }
                    catch (Exception rvtUtilEx)
                    {
                        RevitTCPServerPlugin.Log("Error", rvtUtilEx);
                    }
                }
                else if (cadParamGroup.cadObjectName == "REVITDBCOMMON")
                {
                    // Common elements are gathered with the same level, design-option, phase and
                    // filter arguments as the equipment group.
                    filteredElements.AddRange(GetCommonElements(app, app.ActiveUIDocument.Document, levelID, userParamName, designOptionId, phaseId));

                    try
                    {
                        gInfoCADObjectList.AddRange(GetGInfoCADObjectsFromCustomRevitElementsWithDefaultParams(app, ref filteredElements, false, exportInvisibles));
                    }
                    catch (Exception rvtUtilEx)
                    {
                        RevitTCPServerPlugin.Log("Error", rvtUtilEx);
                    }
                }
            }
            
            try
            {
                // A fresh result object is built for every request, carrying the plugin and Revit
                // version data along with the plugin path.
                RevitTCPServerPlugin.result = new RevitObjects.RevitObjects("REVIT_OUTPUT", "Element-Ausgabe", RevitTCPServerPlugin.revitVersion, RevitTCPServerPlugin.revitFlavour, RevitTCPServerPlugin.revitBuild, RevitTCPServerPlugin.pluginVersion, RevitTCPServerPlugin.GetPluginPath(), 0);
                // The result also records the path of the document the elements came from.
                RevitTCPServerPlugin.result.filePath = m_revit.ActiveUIDocument.Document.PathName;

                RevitTCPServerPlugin.Log("Elements found: " + gInfoCADObjectList.Count);

                // With no elements found, GInfoTypenList is not assigned, but the result is still
                // marked completed.
                if (gInfoCADObjectList.Count > 0)
                {
                    RevitTCPServerPlugin.result.GInfoTypenList = new GInfoCADObject[gInfoCADObjectList.Count];
                    RevitTCPServerPlugin.result.GInfoTypenList = gInfoCADObjectList.ToArray();
                }
                // Completion is signalled before command is cleared and isBusy reset. The next
                // request then starts with no cached command and rebuilds its parameter groups.
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.command = null;
                RevitTCPServerPlugin.isBusy = false;
            }
            catch (Exception ex)
            {
                // On failure the client gets the stack trace and inner exception, and the same
                // flags are set, so the server is freed whether or not output was produced.
                RevitTCPServerPlugin.Log("Error", ex);

                RevitTCPServerPlugin.SendMessageToClient("Error: " + ex.StackTrace + ", " + ex.InnerException, -1);
                RevitTCPServerPlugin.result.IsCompleted = true;
                RevitTCPServerPlugin.isCompleted = true;
                RevitTCPServerPlugin.isBusy = false;


                RevitTCPServerPlugin.command = null;

            }
        }


        /// <summary>
        /// Wraps an element with its primary CAD object name and a fallback name. The fallback is
        /// empty when none applies.
        /// </summary>
        private ElementCadObjectContainer GetContainerFromElement(Element pickedElement)
        {
            string cadObjectName = GetCADObjectNameFromRevitElement(pickedElement);
            ElementCadObjectContainer gInfoContainer = new ElementCadObjectContainer(pickedElement, cadObjectName);

            gInfoContainer.cadObjectAlternative = GetAlternativeName(pickedElement);
            return gInfoContainer;
        }
        /// <summary>
        /// Returns "REVITDBCOMMON" as the fallback for family instances, walls, face walls, floors,
        /// rooms, areas, spaces, roofs and levels, and "" for anything else.
        /// </summary>
        private string GetAlternativeName(Element revitElement)
        {
            string alternative = "";

            // Elements that isAbstract accepts get no fallback regardless of their type.
            if (isAbstract(revitElement))
            {
                return "";
            }

            #region NON-ABSTRACT - with abstract alternative
            if (revitElement is FamilyInstance)
            {
                alternative = "REVITDBCOMMON";
            }

            if (revitElement is Wall)
            {
                alternative = "REVITDBCOMMON";
            }
            
            if(revitElement is FaceWall)
            {
                alternative = "REVITDBCOMMON";
            }
            #endregion
            if (revitElement is Floor)
            {
                alternative = "REVITDBCOMMON";
            }

            if (revitElement is Autodesk.Revit.DB.Architecture.Room)
            {
                alternative = "REVITDBCOMMON";
            }

            if (revitElement is Autodesk.Revit.DB.Area)
            {
                alternative = "REVITDBCOMMON";
            }

            if (revitElement is Autodesk.Revit.DB.Mechanical.Space)
            {
                alternative = "REVITDBCOMMON";
            }

            if (revitElement is RoofBase)
            {
                alternative = "REVITDBCOMMON";
            }

            if (revitElement is Autodesk.Revit.DB.Level)
            {
                alternative = "REVITDBCOMMON";
            }

            // Each check only ever writes the same value, so the order of the type tests does not
            // affect the result.
            return alternative;
        }
        /// <summary>
        /// Maps an element to a CAD object name by testing its type and category id in sequence,
        /// with "REVITDBCOMMON" as the default. A later match overwrites an earlier one; for
        /// example, a family instance whose category id matches the stair check ends up as
        /// "REVITDBSTAIR".
        /// </summary>
        private string GetCADObjectNameFromRevitElement(Element revitElement)
        {
            // Elements that match none of the checks below, such as plain family instances outside
            // the listed category ids, keep this name.
            string cadObjectName = "REVITDBCOMMON";
            if (revitElement is ProjectInfo)
            {
                cadObjectName = "REVITDBPROJECT";
            }
            if (revitElement is Wall)
            {
                cadObjectName = "REVITDBWALL";
            }
            if(revitElement is FaceWall)
            {
                cadObjectName = "REVITDBFACEWALL";
            }
            if (revitElement is Autodesk.Revit.DB.Architecture.Room)
            {
                cadObjectName = "REVITDBROOM";
            }
            if (revitElement is Floor)
            {
                cadObjectName = "REVITDBFLOOR";
            }
            if (revitElement is Autodesk.Revit.DB.Level)
            {
                cadObjectName = "REVITDBLEVEL";
            }
            if (revitElement is RoofBase)
            {
                cadObjectName = "REVITDBROOF";
            }
            // Family instances are classified by their category id. The two ids checked first set
            // equipment and custom-wall names, and the door and window pair is handled below.
            if (revitElement is FamilyInstance)
            {
                Autodesk.Revit.DB.FamilyInstance familyInstance = revitElement as Autodesk.Revit.DB.FamilyInstance;
                if (familyInstance != null)
                {
                    if (familyInstance.Category.Id.IntegerValue == -2001180)
                    {
                        cadObjectName = "REVITDBEQUIPMENT";
                    }
                    if (familyInstance.Category.Id.IntegerValue == -2000011)
                    {
                        cadObjectName = "REVITDBCUSTOMWALL";
                    }
                    // The door and window ids take precedence over isEquipmentCategory, which can
                    // still overwrite the two earlier family-instance names when it returns true
                    // for their category.
                    if (familyInstance.Category.Id.IntegerValue == -2000023 || familyInstance.Category.Id.IntegerValue == -2000014)
                    {
                        if (familyInstance.Category.Id.IntegerValue == -2000023)
                        {
                            cadObjectName = "REVITDBDOOR";
                        }
                        if (familyInstance.Category.Id.IntegerValue == -2000014)
                        {
                            cadObjectName = "REVITDBWINDOW";
                        }
                    }
                    else if (isEquipmentCategory(familyInstance.Category))//all others which are instances e.g. furniture, speckles etc.
                    {
                        cadObjectName = "REVITDBEQUIPMENT";
                    }
                }
            }

            // This test applies to every element with a category, not only family instances, and
            // it runs after the family-instance mapping.
            if (revitElement.Category != null && revitElement.Category.Id.IntegerValue == -2000120)
            {
                cadObjectName = "REVITDBSTAIR";
            }
            // Phase, design option, area and material checks follow the stair check, so an element
            // matching one of them ends with that name.
            if(revitElement is Phase)
            {
                cadObjectName = "REVITDBPHASE";
            }

            if(revitElement is DesignOption)
            {
                cadObjectName = "REVITDBDESIGNOPTION";
            }

            if (revitElement is Area)
            {
                    cadObjectName = "REVITDBAREA";
            }

            if (revitElement is Material)
            {
                cadObjectName = "REVITDBMATERIAL";
            }

            // MEP systems get a name only when their category id is one of the three listed; any
            // other keeps the earlier or default name.
            if (revitElement is MEPSystem)
            {
                if (revitElement.Category != null)
                {
                    if (revitElement.Category.Id.IntegerValue == -2008015)
                    {
                        cadObjectName = "REVITDBMEPAIRSYSTEM";
                    }
                    if (revitElement.Category.Id.IntegerValue == -2008043)
                    {
                        cadObjectName = "REVITDBMEPPIPESYSTEM";
                    }
                    if (revitElement.Category.Id.IntegerValue == -2008037)
                    {
                        cadObjectName = "REVITDBMEPCIRCUIT";
                    }
                }
            }

            // Tested last, so a space is always reported as "REVITDBMEPROOM".
            if (revitElement is Autodesk.Revit.DB.Mechanical.Space)
            {
                cadObjectName = "REVITDBMEPROOM";
            }

            return cadObjectName;
        }
          
        
    }
}
