using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using RevitObjects;
using static RevitTCPServerPlugin.RevitTCPServerPlugin;
using RTCPS = RevitTCPServerPlugin.RevitTCPServerSettings;

namespace RevitTCPServerPlugin
{
    /// <summary>
    /// The commands of the feature list that are answered from the document of the active view:
    /// names and categories, views, thematic drawings (colour schemes, info boxes, legends,
    /// stamps), exports, Revit's window and the state of files.
    /// </summary>
    public partial class Command_GInfo : IExternalCommand
    {
        #region Reply and request

        /// <summary>
        /// Sets the reply of the running command and frees the server for the next one.
        /// </summary>
        private static void Answer(string outputType, string message, int errorCode, Document doc, IEnumerable<GInfoCADObject> objects)
        {
            RevitTCPServerPlugin.result = new RevitObjects.RevitObjects(outputType, message, revitVersion, revitFlavour, revitBuild, pluginVersion, GetPluginPath(), errorCode);
            RevitTCPServerPlugin.result.filePath = doc == null ? "" : doc.PathName;
            List<GInfoCADObject> list = objects == null ? new List<GInfoCADObject>() : objects.Where(o => o != null).ToList();
            if (list.Count > 0)
            {
                RevitTCPServerPlugin.result.GInfoTypenList = list.ToArray();
            }
            RevitTCPServerPlugin.result.IsCompleted = true;
            RevitTCPServerPlugin.isCompleted = true;
            RevitTCPServerPlugin.command = null;
            RevitTCPServerPlugin.isBusy = false;
        }

        private static GInfoFeld Feld(string name, string type, string value)
        {
            return new GInfoFeld(name, name, name, name, type, type == "STRING" ? 255 : 0, true, value);
        }

        private static string Flag(bool value)
        {
            return value.ToString().ToUpper();
        }

        /// <summary>
        /// The elements of the request's RevitElementToBeChangedOrShown ids that exist.
        /// </summary>
        private static List<Element> RequestedElements(Document doc)
        {
            List<Element> elements = new List<Element>();
            if (RevitTCPServerPlugin.command.RevitElementToBeChangedList != null)
            {
                foreach (RevitElementToBeChangedOrShown requested in RevitTCPServerPlugin.command.RevitElementToBeChangedList)
                {
                    Element element = GetElement(doc, new ElementId(requested.ID));
                    if (element != null)
                    {
                        elements.Add(element);
                    }
                }
            }
            return elements;
        }

        private static List<Element> SelectedElements(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            return app.ActiveUIDocument.Selection.GetElementIds().Select(id => GetElement(doc, id)).Where(e => e != null).ToList();
        }

        /// <summary>
        /// The CAD objects (REVITDB...) named by the request's parameter groups.
        /// </summary>
        private static List<string> RequestedCadObjects()
        {
            if (RevitTCPServerPlugin.command.CADParamGroupList == null)
            {
                return new List<string>();
            }
            return RevitTCPServerPlugin.command.CADParamGroupList.Select(g => g.cadObjectName).ToList();
        }

        private static List<int> GetCategoriesOfCadObject(string cadObject)
        {
            List<Type> classes;
            List<int> categories;
            GetTypeAndCategoryStringByCADobjectType(cadObject, out classes, out categories);
            return categories;
        }

        /// <summary>
        /// The placed elements, or the element types, of the categories (and classes) that a CAD
        /// object stands for.
        /// </summary>
        private static List<Element> GetElementsOfCadObject(Document doc, string cadObject, bool types)
        {
            List<Type> classes;
            List<int> categories;
            GetTypeAndCategoryStringByCADobjectType(cadObject, out classes, out categories);
            if (categories.Count == 0)
            {
                return new List<Element>();
            }
            return new FilteredElementCollector(doc).WherePasses(new ElementMulticategoryFilter(categories.Select(c => new ElementId(c)).ToList()))
                .Where(e => (e is ElementType) == types && (types || classes.Count == 0 || classes.Any(c => c.IsInstanceOfType(e)))).ToList();
        }

        private GInfoCADObject GetHandle(Element element)
        {
            return new GInfoCADObject(element.Id.IntegerValue, element.UniqueId, GetCADObjectNameFromRevitElement(element), "", "", element.Name);
        }

        /// <summary>
        /// The category name as the element filters take it: the built-in name without "OST_".
        /// </summary>
        private static string GetCategoryFilterName(Category category)
        {
            if (category == null)
            {
                return "";
            }
            string name = ((BuiltInCategory)category.Id.IntegerValue).ToString();
            return name.StartsWith("OST_") ? name.Substring(4) : category.Name;
        }

        private static string GetTypeName(Element element)
        {
            Element type = GetElement(element.Document, element.GetTypeId());
            return type == null ? "" : type.Name;
        }

        #endregion

        #region Names, categories and parameters

        /// <summary>
        /// The plug-in holds no licence of its own; it tells the Revit product it runs in.
        /// </summary>
        private void GetLicenseMode(UIApplication app)
        {
            Answer("REVIT_INFO", "License mode", 0, null, new[] { new GInfoCADObject(revitFlavour) });
        }

        /// <summary>
        /// GET_CLASSNAME, GET_TYPENAME, GET_CATEGORYNAME: per element selected in Revit (per
        /// requested element for GET_CLASSNAME_BY_ID) the name that the element filters of
        /// GET_FURNITURE_EQUIPMENT_BY_USER_PARAM take ("Class(Category|Type)").
        /// </summary>
        private void GetNames(UIApplication app, bool byId, Func<Element, string> name)
        {
            Document doc = app.ActiveUIDocument.Document;
            List<Element> elements = byId ? RequestedElements(doc) : SelectedElements(app);
            Answer("REVIT_OUTPUT", "Names", 0, doc, elements.Select(e => new GInfoCADObject(e.Id.IntegerValue, e.UniqueId, name(e), "", "", e.Name)));
        }

        /// <summary>
        /// The CAD object that each requested element (else each selected one) links to, and the
        /// CAD object it falls back to.
        /// </summary>
        private void GetCadObjectLinks(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            List<Element> elements = RequestedElements(doc);
            if (elements.Count == 0)
            {
                elements = SelectedElements(app);
            }
            List<GInfoCADObject> links = new List<GInfoCADObject>();
            foreach (Element element in elements)
            {
                ElementCadObjectContainer container = GetContainerFromElement(element);
                GInfoCADObject link = new GInfoCADObject(element.Id.IntegerValue, element.UniqueId, container.cadObject, "", "", element.Name);
                if (container.cadObjectAlternative != "")
                {
                    link.children = new[] { new GInfoCADObject(container.cadObjectAlternative) };
                }
                links.Add(link);
            }
            Answer("REVIT_OUTPUT", "CAD object links", 0, doc, links);
        }

        /// <summary>
        /// Per requested CAD object: the names of the parameters that its elements carry.
        /// </summary>
        private void GetParameterNamesPerObjectLink(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            List<GInfoCADObject> objects = new List<GInfoCADObject>();
            foreach (string cadObject in RequestedCadObjects())
            {
                GInfoCADObject o = new GInfoCADObject(cadObject);
                o.parameters = GetElementsOfCadObject(doc, cadObject, false).SelectMany(e => e.Parameters.Cast<Parameter>())
                    .GroupBy(p => p.Definition.Name).Select(g => new GInfoFeld(g.Key, g.Key, g.Key, g.Key, GetStorageType(g.First().StorageType), 0, g.First().IsReadOnly, "")).ToArray();
                objects.Add(o);
            }
            Answer("REVIT_OUTPUT", "Parameter names", 0, doc, objects);
        }

        /// <summary>
        /// Per requested CAD object: the element types of its categories.
        /// </summary>
        private void GetTypeNamesPerObjectLink(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            List<GInfoCADObject> objects = new List<GInfoCADObject>();
            foreach (string cadObject in RequestedCadObjects())
            {
                GInfoCADObject o = new GInfoCADObject(cadObject);
                o.children = GetElementsOfCadObject(doc, cadObject, true).Cast<ElementType>()
                    .Select(t => new GInfoCADObject(t.Id.IntegerValue, t.UniqueId, cadObject, t.FamilyName, t.FamilyName, t.Name)).ToArray();
                objects.Add(o);
            }
            Answer("REVIT_OUTPUT", "Type names", 0, doc, objects);
        }

        private static List<ExternalDefinition> GetExternalDefinitions(UIApplication app)
        {
            DefinitionFile file = app.Application.OpenSharedParameterFile();
            if (file == null)
            {
                return new List<ExternalDefinition>();
            }
            return file.Groups.SelectMany(g => g.Definitions.Cast<ExternalDefinition>()).ToList();
        }

        /// <summary>
        /// Per requested CAD object: the parameters of the shared parameter file that are bound to
        /// its categories.
        /// </summary>
        private void GetExternalParamsPerCategory(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            List<ExternalDefinition> definitions = GetExternalDefinitions(app);
            List<GInfoCADObject> objects = new List<GInfoCADObject>();
            foreach (string cadObject in RequestedCadObjects())
            {
                List<int> categories = GetCategoriesOfCadObject(cadObject);
                GInfoCADObject o = new GInfoCADObject(cadObject);
                o.parameters = definitions.Where(d => doc.ParameterBindings.Contains(d)
                        && ((ElementBinding)doc.ParameterBindings.get_Item(d)).Categories.Cast<Category>().Any(c => categories.Contains(c.Id.IntegerValue)))
                    .Select(d => new GInfoFeld(d.Name, d.Name, d.Name, d.Name, d.ParameterType.ToString().ToUpper(), 0, false, "") { parameterGUID = d.GUID.ToString() }).ToArray();
                objects.Add(o);
            }
            Answer("REVIT_OUTPUT", "External parameters", 0, doc, objects);
        }

        /// <summary>
        /// Whether the shared parameter file defines the parameter named in ImageTargetFilePath.
        /// </summary>
        private void IsParameterDefinitionAlreadyPresent(UIApplication app)
        {
            string name = RevitTCPServerPlugin.command.imageTargetFilePath;
            Answer("REVIT_INFO", "Shared parameter definition", 0, null, new[] { new GInfoCADObject(Flag(GetExternalDefinitions(app).Any(d => d.Name == name))) });
        }

        /// <summary>
        /// Each requested parameter (per CAD object of the parameter groups) is defined in the
        /// GInfo group of the shared parameter file unless the file has it, and bound to the
        /// categories of its CAD object as an instance parameter.
        /// </summary>
        private void AddParameterDefinitions(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            DefinitionFile file = app.Application.OpenSharedParameterFile();
            if (file == null)
            {
                SendMessageToClient("There is no shared parameter file.", -1);
                return;
            }
            DefinitionGroup group = file.Groups.get_Item(RTCPS.gInfoRibbonBarTitle) ?? file.Groups.Create(RTCPS.gInfoRibbonBarTitle);
            List<GInfoCADObject> added = new List<GInfoCADObject>();
            using (Transaction t = new Transaction(doc, RTCPS.gInfoRibbonBarTitle))
            {
                t.Start();
                foreach (CADParamGroup paramGroup in RevitTCPServerPlugin.command.CADParamGroupList ?? new CADParamGroup[0])
                {
                    CategorySet categories = app.Application.Create.NewCategorySet();
                    foreach (int category in GetCategoriesOfCadObject(paramGroup.cadObjectName))
                    {
                        categories.Insert(Category.GetCategory(doc, new ElementId(category)));
                    }
                    List<GInfoFeld> fields = new List<GInfoFeld>();
                    foreach (ParameterToGet parameter in paramGroup.ParametersToGetList ?? new ParameterToGet[0])
                    {
                        Definition definition = file.Groups.SelectMany(g => g.Definitions).FirstOrDefault(d => d.Name == parameter.name)
                            ?? group.Definitions.Create(new ExternalDefinitionCreationOptions(parameter.name, ParameterType.Text));
                        if (doc.ParameterBindings.Insert(definition, app.Application.Create.NewInstanceBinding(categories)))
                        {
                            fields.Add(Feld(parameter.name, "STRING", ""));
                        }
                    }
                    added.Add(new GInfoCADObject(paramGroup.cadObjectName) { parameters = fields.ToArray() });
                }
                t.Commit();
            }
            Answer("REVIT_INFO", "Parameter definitions have been added.", 0, doc, added);
        }

        /// <summary>
        /// The categories of the requested CAD objects and of the elements that the element filter
        /// in UserParam finds.
        /// </summary>
        private void GetCategoriesByCadObjectOrFilter(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            List<int> categories = RequestedCadObjects().SelectMany(GetCategoriesOfCadObject).ToList();
            if (!string.IsNullOrEmpty(RevitTCPServerPlugin.command.userParam))
            {
                categories.AddRange(GetCommonElements(app, doc, ToInt(RevitTCPServerPlugin.command.treeLevel, -10), RevitTCPServerPlugin.command.userParam, -1, -1)
                    .Where(e => e.Category != null).Select(e => e.Category.Id.IntegerValue));
            }
            Answer("REVIT_OUTPUT", "Categories", 0, doc, categories.Distinct().Select(id =>
            {
                Category category = Category.GetCategory(doc, new ElementId(id));
                return new GInfoCADObject(id, "", GetCategoryFilterName(category), "", "", category.Name);
            }));
        }

        /// <summary>
        /// The categories of the document (or the one that UserParam names): how many elements
        /// they hold and whether parameters can be bound to them.
        /// </summary>
        private void GetCategoryInfo(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            string only = RevitTCPServerPlugin.command.userParam;
            List<GInfoCADObject> objects = new List<GInfoCADObject>();
            foreach (Category category in doc.Settings.Categories)
            {
                string name = GetCategoryFilterName(category);
                if (!string.IsNullOrEmpty(only) && only != name)
                {
                    continue;
                }
                int count = new FilteredElementCollector(doc).OfCategoryId(category.Id).WhereElementIsNotElementType().GetElementCount();
                GInfoCADObject o = new GInfoCADObject(category.Id.IntegerValue, "", name, "", "", category.Name);
                o.parameters = new[] { Feld("ELEMENT_COUNT", "INTEGER", count.ToString()), Feld("CATEGORY_TYPE", "STRING", category.CategoryType.ToString()),
                    Feld("ALLOWS_BOUND_PARAMETERS", "STRING", Flag(category.AllowsBoundParameters)) };
                objects.Add(o);
            }
            Answer("REVIT_OUTPUT", "Categories", 0, doc, objects);
        }

        /// <summary>
        /// The wall types with their layers, as GET_ROOF_TYPES lists the roof types.
        /// </summary>
        private void GetWallTypes(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            List<GInfoCADObject> types = new List<GInfoCADObject>();
            foreach (WallType wallType in RevitTCPServerPlugin.GetElements<WallType>(app, doc))
            {
                GInfoCADObject typ = new GInfoCADObject(wallType.Id.IntegerValue, wallType.UniqueId, "REVITDBWALL", "Wand", "Wall", wallType.Name);
                List<GInfoFeld> felder = new List<GInfoFeld> { new GInfoFeld("WALL_TYPE_NAME", "Name", "Name", "WALL_TYPE_NAME", "STRING", 255, true, wallType.Name) };
                int i = 0;
                foreach (WallLayer wallLayer in GetWallLayersFromWall(app, wallType))
                {
                    i++;
                    felder.Add(new GInfoFeld("MATERIAL_ID_" + i, "Material-ID " + i, "Material Id " + i, "MATERIAL_ID_" + i, "INT", 0, true, GetMaterialID(app, wallLayer.csl).ToString()));
                    felder.Add(new GInfoFeld("THICKNESS_" + i, "Stärke " + i, "Thickness " + i, "THICKNESS_" + i, "DOUBLE", 0, true, wallLayer.GetThicknessInMeters().ToString()));
                    felder.Add(new GInfoFeld("FUNCTION_ID_" + i, "Funktion " + i, "Function " + i, "FUNCTION_ID_" + i, "INT", 0, true, ((int)GetLayerFunctionFromLayer(wallLayer.csl)).ToString()));
                }
                typ.parameters = felder.ToArray();
                types.Add(typ);
            }
            Answer("REVIT_OUTPUT", "Element-Ausgabe", 0, doc, types);
        }

        #endregion

        #region Views and elements

        /// <summary>
        /// LIST_VIEWS: the views of the document; LIST_PLANS: its floor plans.
        /// </summary>
        private void ListViews(UIApplication app, bool plansOnly)
        {
            Document doc = app.ActiveUIDocument.Document;
            List<View> views = plansOnly ? RevitTCPServerPlugin.GetViewPlans(app, doc).Cast<View>().ToList()
                : new FilteredElementCollector(doc).OfClass(typeof(View)).Cast<View>().Where(v => !v.IsTemplate).ToList();
            Answer("REVIT_OUTPUT", "List of views", 0, doc, views.Select(v => new GInfoCADObject(v.Id.IntegerValue, v.UniqueId, "REVITDBCOMMON", v.ViewType.ToString(), v.ViewType.ToString(), v.Name)));
        }

        /// <summary>
        /// The elements that the active view shows.
        /// </summary>
        private void GetViewHandles(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            View view = app.ActiveUIDocument.ActiveView;
            Answer("REVIT_OUTPUT", "Elements of the view", 0, doc, new FilteredElementCollector(doc, view.Id).WhereElementIsNotElementType()
                .Where(e => e.Category != null).Select(GetHandle));
        }

        /// <summary>
        /// The elements of the legend and of the stamp legend in the active view.
        /// </summary>
        private void GetLegendHandles(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            View view = app.ActiveUIDocument.ActiveView;
            List<Element> legends = GetThematicElementsByRoleString(app, doc, legend, view);
            legends.AddRange(GetThematicElementsByRoleString(app, doc, stampLegend, view));
            Answer("REVIT_OUTPUT", "Legend elements", 0, doc, legends.Select(GetHandle));
        }

        /// <summary>
        /// GET_CURRENT_VIEW_TYPE and GET_CURRENT_SCALE: the type or the scale of the active view.
        /// </summary>
        private void GetCurrentView(UIApplication app, bool scale)
        {
            View view = app.ActiveUIDocument.ActiveView;
            string value = scale ? view.Scale.ToString() : view.ViewType.ToString();
            Answer("REVIT_INFO", "Current view", 0, view.Document, new[] { new GInfoCADObject(view.Id.IntegerValue, view.UniqueId, value, "", "", view.Name) });
        }

        /// <summary>
        /// Sets the scale of the active view to the number in ImageTargetFilePath.
        /// </summary>
        private void SetCurrentScale(UIApplication app)
        {
            View view = app.ActiveUIDocument.ActiveView;
            int scale = ToInt(RevitTCPServerPlugin.command.imageTargetFilePath, 0);
            if (scale < 1)
            {
                SendMessageToClient("Invalid scale: " + RevitTCPServerPlugin.command.imageTargetFilePath, -1);
                return;
            }
            using (Transaction t = new Transaction(view.Document, RTCPS.gInfoRibbonBarTitle))
            {
                t.Start();
                view.Scale = scale;
                t.Commit();
            }
            Answer("REVIT_INFO", "Scale has been set.", 0, view.Document, new[] { new GInfoCADObject(view.Id.IntegerValue, view.UniqueId, view.Scale.ToString(), "", "", view.Name) });
        }

        /// <summary>
        /// CREATE_MUM_VIEW: a MuM plan (named by GetMuMViewPlanName, at the MuM default scale) for
        /// each level with floor plans that has none yet; the reply lists all MuM plans.
        /// </summary>
        private void CreateMuMViews(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            List<string> existing = GetMuMViews(app, doc).Select(v => v.Name).ToList();
            using (Transaction t = new Transaction(doc, RTCPS.mumView))
            {
                t.Start();
                foreach (Level level in GetLevelsWithViewPlans(app, doc))
                {
                    string name = GetMuMViewPlanName(app, doc, level);
                    if (existing.Contains(name))
                    {
                        continue;
                    }
                    ViewPlan plan = CreateViewPlan(app, doc, level, name);
                    if (plan != null)
                    {
                        plan.Scale = viewPlanMuMScaleDefault;
                        existing.Add(name);
                    }
                }
                t.Commit();
            }
            Answer("REVIT_OUTPUT", "MuM views", 0, doc, GetMuMViews(app, doc).Select(GetHandle));
        }

        /// <summary>
        /// Deletes the MuM plans.
        /// </summary>
        private void DeleteMuMViews(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            using (Transaction t = new Transaction(doc, RTCPS.mumView))
            {
                t.Start();
                doc.Delete(GetMuMViews(app, doc).Select(v => v.Id).ToList());
                t.Commit();
            }
            Answer("REVIT_INFO", "MuM views have been deleted.", 0, doc, null);
        }

        /// <summary>
        /// Activates the MuM plan of the level of the first requested element (a level or an
        /// element on it), else of the active view's level.
        /// </summary>
        private void ActivateMuMView(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            Element requested = RequestedElements(doc).FirstOrDefault();
            Level level = requested == null ? app.ActiveUIDocument.ActiveView.GenLevel : requested as Level ?? GetLevel(requested);
            ViewPlan plan = level == null ? null : GetMuMViews(app, doc).FirstOrDefault(v => v.GenLevel != null && v.GenLevel.Id == level.Id);
            if (plan == null || !RevitTCPServerPlugin.SetActiveView(app, plan))
            {
                SendMessageToClient("There is no MuM view of this level.", -1);
                return;
            }
            Answer("REVIT_INFO", "MuM view is active.", 0, doc, new[] { GetHandle(plan) });
        }

        /// <summary>
        /// SELECT_ELEMENTS selects the requested elements in Revit; UNSELECT_ELEMENTS takes them
        /// (all elements, when none is requested) out of the selection.
        /// </summary>
        private void SelectElements(UIApplication app, bool select)
        {
            UIDocument uidoc = app.ActiveUIDocument;
            List<Element> requested = RequestedElements(uidoc.Document);
            if (select)
            {
                SetSelection(uidoc, requested);
            }
            else
            {
                List<int> ids = requested.Select(e => e.Id.IntegerValue).ToList();
                SetSelection(uidoc, requested.Count == 0 ? new List<Element>() : SelectedElements(app).Where(e => !ids.Contains(e.Id.IntegerValue)).ToList());
            }
            Answer("REVIT_OUTPUT", "Selection", 0, uidoc.Document, SelectedElements(app).Select(GetHandle));
        }

        /// <summary>
        /// Deletes the requested elements; the status of each id is 1 when it was deleted, -1 when
        /// it did not exist.
        /// </summary>
        private void DeleteElements(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            List<GInfoCADStatus> status = new List<GInfoCADStatus>();
            using (Transaction t = new Transaction(doc, RTCPS.gInfoRibbonBarTitle))
            {
                t.Start();
                foreach (RevitElementToBeChangedOrShown requested in RevitTCPServerPlugin.command.RevitElementToBeChangedList ?? new RevitElementToBeChangedOrShown[0])
                {
                    ElementId id = new ElementId(requested.ID);
                    status.Add(new GInfoCADStatus(requested.ID, GetElement(doc, id) != null && doc.Delete(id).Count > 0 ? 1 : -1));
                }
                t.Commit();
            }
            Answer("REVIT_OUTPUT", "Elements have been deleted.", 0, doc, null);
            RevitTCPServerPlugin.result.GInfoCADStatusList = status.ToArray();
        }

        /// <summary>
        /// Draws a line in the active view from each requested element to the next (from centre
        /// to centre).
        /// </summary>
        private void DrawLineInView(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            View view = app.ActiveUIDocument.ActiveView;
            List<XYZ> centers = RequestedElements(doc).Select(e => e.get_BoundingBox(view)).Where(b => b != null)
                .Select(b => GetCenter(app, b)).Select(c => new XYZ(c.X, c.Y, view.Origin.Z)).ToList();
            using (Transaction t = new Transaction(doc, RTCPS.gInfoRibbonBarTitle))
            {
                t.Start();
                for (int i = 1; i < centers.Count; i++)
                {
                    DrawLine(app, doc, centers[i - 1], centers[i], false);
                }
                t.Commit();
            }
            Answer("REVIT_INFO", Math.Max(0, centers.Count - 1) + " lines have been drawn.", 0, doc, null);
        }

        /// <summary>
        /// The exterior face area of each wall (m²), with its openings and without them.
        /// </summary>
        private void GetWallAreas(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            double squareMeters = mdMeterPerFeet * mdMeterPerFeet;
            List<GInfoCADObject> walls = new List<GInfoCADObject>();
            foreach (KeyValuePair<int, UV> area in GetExteriorWallArea(app, doc))
            {
                GInfoCADObject wall = GetHandle(GetElement(doc, new ElementId(area.Key)));
                wall.parameters = new[] { Feld("AREA", "DOUBLE", Show(area.Value.V * squareMeters)), Feld("AREA_WITHOUT_OPENINGS", "DOUBLE", Show(area.Value.U * squareMeters)) };
                walls.Add(wall);
            }
            Answer("REVIT_OUTPUT", "Wall areas", 0, doc, walls);
        }

        /// <summary>
        /// The model elements of the document.
        /// </summary>
        private void GetAllElements(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            Answer("REVIT_OUTPUT", "All elements", 0, doc, GetAllModelElements(doc).Select(GetHandle));
        }

        /// <summary>
        /// Shows the requested elements as SHOW_ELEMENTS does and lets them blink in their view.
        /// </summary>
        private void ShowElementsAndBlink(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            RevitTCPServerPlugin.ShowElements(app, doc);
            ElementSet shown = new ElementSet();
            foreach (Element element in SelectedElements(app))
            {
                shown.Insert(element);
            }
            GetImageFromView(app, shown, Path.GetFileName(doc.PathName), app.ActiveUIDocument.ActiveView.Name);
        }

        #endregion

        #region Colour schemes, info boxes and legends

        /// <summary>
        /// DRAW_COLOR_SCHEME: colours each requested element in the active view with the colour
        /// of its first RevitElementParameter (NewValueAsString as "RRRGGGBBB"; the parameter's
        /// name is its legend entry): rooms get a filled region, other elements a colour override.
        /// The legend of the entries is drawn too; a scheme drawn before is replaced.
        /// </summary>
        private void DrawColorScheme(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            View view = app.ActiveUIDocument.ActiveView;
            FillPatternElement solid = RevitTCPServerPlugin.GetElements<FillPatternElement>(app, doc).First(f => f.GetFillPattern().IsSolidFill);
            Dictionary<string, string> entries = new Dictionary<string, string>();
            using (Transaction t = new Transaction(doc, RTCPS.gInfoRibbonBarTitle))
            {
                t.Start();
                RemoveColorScheme(app, doc, view);
                List<ElementId> overridden = new List<ElementId>();
                foreach (RevitElementToBeChangedOrShown requested in RevitTCPServerPlugin.command.RevitElementToBeChangedList ?? new RevitElementToBeChangedOrShown[0])
                {
                    Element element = GetElement(doc, new ElementId(requested.ID));
                    RevitElementParameterToBeChanged entry = requested.RevitElementParameterToBeChangedList == null ? null : requested.RevitElementParameterToBeChangedList.FirstOrDefault();
                    if (element == null || entry == null)
                    {
                        continue;
                    }
                    entries[entry.parameterToBeChanged] = entry.newValueAsString;
                    if (element is Room)
                    {
                        FilledRegion region = DrawRoomArea(doc, (Room)element, view, GetFilledRegionType(app, doc, entry.newValueAsString, "GInfo_" + entry.newValueAsString).Id);
                        if (region != null)
                        {
                            SetGInfoRole(region, report);
                        }
                    }
                    else
                    {
                        List<ElementId> ids = new List<ElementId> { element.Id };
                        SetColorOverridingForElement(view, ids, ViewStandard.Projection, GetColorFromString(entry.newValueAsString), solid.Id);
                        SetColorOverridingForElement(view, ids, ViewStandard.Cut, GetColorFromString(entry.newValueAsString), solid.Id);
                        overridden.Add(element.Id);
                    }
                }
                SetGInfoOverrides(view, overridden);
                DrawLegend(app, doc, view, entries);
                t.Commit();
            }
            Answer("REVIT_INFO", "Color scheme has been drawn.", 0, doc, null);
        }

        /// <summary>
        /// Removes the filled regions, colour overrides and legend of a colour scheme.
        /// </summary>
        private static void RemoveColorScheme(UIApplication app, Document doc, View view)
        {
            doc.Delete(GetThematicElementsByRoleString(app, doc, report, view).OfType<FilledRegion>().Select(e => e.Id).ToList());
            ClearCurrentOverrides(app, doc, view);
            SetGInfoOverrides(view, new List<ElementId>());
            DeletePreviousLegend(app, doc, view);
        }

        private void UndoColorScheme(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            using (Transaction t = new Transaction(doc, RTCPS.gInfoRibbonBarTitle))
            {
                t.Start();
                RemoveColorScheme(app, doc, app.ActiveUIDocument.ActiveView);
                t.Commit();
            }
            Answer("REVIT_INFO", "Color scheme has been removed.", 0, doc, null);
        }

        /// <summary>
        /// The legend of a colour scheme: per entry a square of its colour and its text, framed,
        /// from the view's legend point down (without one, beside the view's content). The
        /// frame is as wide as UserParam says (m) or as the entries need.
        /// </summary>
        private void DrawLegend(UIApplication app, Document doc, View view, Dictionary<string, string> entries)
        {
            if (entries.Count == 0)
            {
                return;
            }
            double row = view.Scale * 8 / mdMilliMeterPerFeet;
            XYZ origin = GetGInfoLegendPoint(view) ?? BesideViewContent(app, view, row);
            XYZ right = view.RightDirection.Normalize();
            XYZ down = view.UpDirection.Normalize().Negate();
            TextNoteType tnt = GetTextNoteTypeBySizeAndName(doc, 10, RTCPS.gInfoRibbonBarTitle);
            List<Element> content = new List<Element>();
            int i = 0;
            foreach (KeyValuePair<string, string> entry in entries)
            {
                XYZ corner = origin.Add(down.Multiply(row * i++));
                double side = row * 0.8;
                List<Curve> square = new List<Curve> { CreateLine(app, corner, corner.Add(right.Multiply(side))), CreateLine(app, corner.Add(right.Multiply(side)), corner.Add(right.Multiply(side)).Add(down.Multiply(side))),
                    CreateLine(app, corner.Add(right.Multiply(side)).Add(down.Multiply(side)), corner.Add(down.Multiply(side))), CreateLine(app, corner.Add(down.Multiply(side)), corner) };
                content.Add(FilledRegion.Create(doc, GetFilledRegionType(app, doc, entry.Value, "GInfo_" + entry.Value).Id, view.Id, new List<CurveLoop> { CurveLoop.Create(square) }));
                content.Add(PlaceLegendText(app, doc, view, corner.Add(right.Multiply(row)), entry.Key, tnt));
            }
            doc.Regenerate();
            XYZ min, max, center;
            GetExtends(app, view, ref content, out min, out max, out center, false);
            double width;
            if (double.TryParse(RevitTCPServerPlugin.command.userParam, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out width))
            {
                width /= mdMeterPerFeet;
            }
            else
            {
                width = max.X - min.X + row;
            }
            foreach (Line line in GetLegendBoundary(app, doc, view, ref content, new List<XYZ>(), width))
            {
                content.Add(GetDrawn2DCurveByStyleName(app, doc, view, line, RTCPS.gInfoRibbonBarTitle));
            }
            foreach (Element element in content)
            {
                SetGInfoRole(element, legend);
            }
            SetGInfoLegendPoint(view, origin);
        }

        /// <summary>
        /// Right of the upper right corner of what the view shows.
        /// </summary>
        private static XYZ BesideViewContent(UIApplication app, View view, double distance)
        {
            List<Element> shown = new FilteredElementCollector(view.Document, view.Id).WhereElementIsNotElementType().ToList();
            XYZ min, max, center;
            if (!GetExtends(app, view, ref shown, out min, out max, out center, false))
            {
                return view.Origin;
            }
            return new XYZ(max.X + 2 * distance, max.Y, view.Origin.Z);
        }

        /// <summary>
        /// DRAW_INFO_BOXES: a text box centred on each requested element in the active view, one
        /// line per RevitElementParameter ("name: value"); boxes drawn before are replaced.
        /// </summary>
        private void DrawInfoBoxes(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            View view = app.ActiveUIDocument.ActiveView;
            List<GInfoCADObject> boxes = new List<GInfoCADObject>();
            using (Transaction t = new Transaction(doc, RTCPS.gInfoRibbonBarTitle))
            {
                t.Start();
                RemoveInfoBoxes(app, doc, view);
                TextNoteType tnt = GetTextNoteTypeBySizeAndName(doc, 10, RTCPS.gInfoRibbonBarTitle);
                foreach (RevitElementToBeChangedOrShown requested in RevitTCPServerPlugin.command.RevitElementToBeChangedList ?? new RevitElementToBeChangedOrShown[0])
                {
                    Element element = GetElement(doc, new ElementId(requested.ID));
                    BoundingBoxXYZ box = element == null ? null : element.get_BoundingBox(view);
                    if (box == null || requested.RevitElementParameterToBeChangedList == null)
                    {
                        continue;
                    }
                    string text = string.Join("\r", requested.RevitElementParameterToBeChangedList.Select(p => p.parameterToBeChanged + ": " + p.newValueAsString));
                    TextNote note = PlaceText(app, doc, view, GetCenter(app, box), text, tnt);
                    SetGInfoRole(note, report);
                    SetGInfoTargetTagID(note, element.Id);
                    boxes.Add(new GInfoCADObject(note.Id.IntegerValue, note.UniqueId, "REVITDBCOMMON", "", "", element.Name));
                }
                t.Commit();
            }
            Answer("REVIT_OUTPUT", "Info boxes have been drawn.", 0, doc, boxes);
        }

        private static void RemoveInfoBoxes(UIApplication app, Document doc, View view)
        {
            doc.Delete(GetThematicElementsByRoleString(app, doc, report, view).OfType<TextNote>().Select(e => e.Id).ToList());
        }

        private void UndoInfoBoxes(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            using (Transaction t = new Transaction(doc, RTCPS.gInfoRibbonBarTitle))
            {
                t.Start();
                RemoveInfoBoxes(app, doc, app.ActiveUIDocument.ActiveView);
                t.Commit();
            }
            Answer("REVIT_INFO", "Info boxes have been removed.", 0, doc, null);
        }

        /// <summary>
        /// The user picks two points in the active view. PICK_LEGEND_WIDTH and PICK_LEGEND_HEIGHT
        /// answer their distance across and up the view (m); PICK_LEGEND takes them as opposite
        /// corners of the legend, whose upper left corner becomes the view's legend point.
        /// </summary>
        private void PickLegend(UIApplication app, string text)
        {
            UIDocument uidoc = app.ActiveUIDocument;
            View view = uidoc.ActiveView;
            XYZ p1 = uidoc.Selection.PickPoint(RTCPS.pleaseSelectItems);
            XYZ p2 = uidoc.Selection.PickPoint(RTCPS.pleaseSelectItems);
            XYZ diagonal = p2.Subtract(p1);
            string width = Show(Math.Abs(diagonal.DotProduct(view.RightDirection.Normalize())) * mdMeterPerFeet);
            string height = Show(Math.Abs(diagonal.DotProduct(view.UpDirection.Normalize())) * mdMeterPerFeet);
            GInfoCADObject answer = new GInfoCADObject(text == "PICK_LEGEND_WIDTH" ? width : text == "PICK_LEGEND_HEIGHT" ? height : legend);
            if (text == "PICK_LEGEND")
            {
                using (Transaction t = new Transaction(uidoc.Document, RTCPS.gInfoRibbonBarTitle))
                {
                    t.Start();
                    SetGInfoLegendPoint(view, new XYZ(Math.Min(p1.X, p2.X), Math.Max(p1.Y, p2.Y), p1.Z));
                    t.Commit();
                }
                answer.parameters = new[] { Feld("WIDTH", "DOUBLE", width), Feld("HEIGHT", "DOUBLE", height) };
            }
            Answer("REVIT_OUTPUT", "Picked legend", 0, uidoc.Document, new[] { answer });
        }

        /// <summary>
        /// ADJUST_(STAMP_)LEGEND_ORIGIN: the user picks the new origin of the legend (or stamp
        /// legend) of the active view, and a legend drawn there moves with it;
        /// CLEAR_(STAMP_)LEGEND_ORIGIN forgets the origin, so the next legend stands beside the
        /// view's content again.
        /// </summary>
        private void SetLegendOrigin(UIApplication app, string role, bool clear)
        {
            UIDocument uidoc = app.ActiveUIDocument;
            Document doc = uidoc.Document;
            View view = uidoc.ActiveView;
            XYZ point = clear ? null : uidoc.Selection.PickPoint(RTCPS.pleaseSelectItems);
            using (Transaction t = new Transaction(doc, RTCPS.gInfoRibbonBarTitle))
            {
                t.Start();
                XYZ old = role == stampLegend ? GetGInfoStampLegendPoint(view) : GetGInfoLegendPoint(view);
                if (old != null && point != null)
                {
                    foreach (Element element in GetThematicElementsByRoleString(app, doc, role, view))
                    {
                        ElementTransformUtils.MoveElement(doc, element.Id, point.Subtract(old));
                    }
                }
                if (role == stampLegend)
                {
                    SetGInfoStampLegendPoint(view, point);
                }
                else
                {
                    SetGInfoLegendPoint(view, point);
                }
                t.Commit();
            }
            Answer("REVIT_INFO", clear ? "Legend origin has been cleared." : "Legend origin has been set.", 0, doc, null);
        }

        #endregion

        #region Stamps

        /// <summary>
        /// CREATE_STAMPS: at each requested element of the active view a stamp, a group of text
        /// notes with the values of its RevitElementParameters (one a line), at the element's
        /// stamp point of the view or else its centre; and the stamp legend, the parameter names
        /// in the same order, at the view's stamp legend point. Stamps drawn before are replaced.
        /// </summary>
        private void CreateStamps(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            View view = app.ActiveUIDocument.ActiveView;
            double row = view.Scale * 4 / mdMilliMeterPerFeet;
            XYZ down = view.UpDirection.Normalize().Negate();
            List<string> labels = new List<string>();
            List<GInfoCADObject> stamps = new List<GInfoCADObject>();
            isStampMode = true;
            try
            {
                using (Transaction t = new Transaction(doc, RTCPS.mumStamp))
                {
                    t.Start();
                    DeleteExistingStamps(app, doc, view);
                    DeleteExistingStampLegends(app, doc, view);
                    TextNoteType tnt = GetTextNoteTypeBySizeAndName(doc, 10, RTCPS.mumStamp);
                    foreach (RevitElementToBeChangedOrShown requested in RevitTCPServerPlugin.command.RevitElementToBeChangedList ?? new RevitElementToBeChangedOrShown[0])
                    {
                        Element element = GetElement(doc, new ElementId(requested.ID));
                        BoundingBoxXYZ box = element == null ? null : element.get_BoundingBox(view);
                        XYZ point = element == null ? null : GetGInfoStampPointPerView(element, view) ?? (box == null ? null : GetCenter(app, box));
                        if (point == null || requested.RevitElementParameterToBeChangedList == null || requested.RevitElementParameterToBeChangedList.Length == 0)
                        {
                            continue;
                        }
                        List<TextNote> notes = requested.RevitElementParameterToBeChangedList
                            .Select((p, i) => PlaceLegendText(app, doc, view, point.Add(down.Multiply(row * i)), p.newValueAsString ?? "", tnt)).ToList();
                        Group stampGroup = GetMText(app, doc, ref notes);
                        SetGInfoTargetTagID(stampGroup, element.Id);
                        SetInsertPointOverride(app, stampGroup, point);
                        labels.AddRange(requested.RevitElementParameterToBeChangedList.Select(p => p.parameterToBeChanged).Where(l => !labels.Contains(l)).Distinct().ToList());
                        GInfoCADObject stamped = GetHandle(element);
                        stamped.children = new[] { new GInfoCADObject(stampGroup.Id.IntegerValue, stampGroup.UniqueId, "REVITDBCOMMON", "", "", stampGroup.Name) };
                        stamps.Add(stamped);
                    }
                    if (labels.Count > 0)
                    {
                        XYZ origin = GetGInfoStampLegendPoint(view) ?? BesideViewContent(app, view, row);
                        for (int i = 0; i < labels.Count; i++)
                        {
                            SetGInfoRole(PlaceLegendText(app, doc, view, origin.Add(down.Multiply(row * i)), labels[i], tnt), stampLegend);
                        }
                        SetGInfoStampLegendPoint(view, origin);
                    }
                    t.Commit();
                }
            }
            finally
            {
                isStampMode = false;
            }
            Answer("REVIT_OUTPUT", "Stamps have been created.", 0, doc, stamps);
        }

        /// <summary>
        /// Deletes the stamps and the stamp legend of the active view.
        /// </summary>
        private void DeleteStamps(UIApplication app)
        {
            Document doc = app.ActiveUIDocument.Document;
            View view = app.ActiveUIDocument.ActiveView;
            isStampMode = true;
            try
            {
                using (Transaction t = new Transaction(doc, RTCPS.mumStamp))
                {
                    t.Start();
                    DeleteExistingStamps(app, doc, view);
                    DeleteExistingStampLegends(app, doc, view);
                    t.Commit();
                }
            }
            finally
            {
                isStampMode = false;
            }
            Answer("REVIT_INFO", "Stamps have been deleted.", 0, doc, null);
        }

        /// <summary>
        /// ADJUST_STAMP_ORIGIN: the user picks the point where the stamps of the requested
        /// elements stand in the active view, and their stamps move there; CLEAR_STAMP_ORIGIN
        /// forgets the points, so new stamps stand at the elements again.
        /// </summary>
        private void SetStampOrigin(UIApplication app, bool clear)
        {
            UIDocument uidoc = app.ActiveUIDocument;
            Document doc = uidoc.Document;
            View view = uidoc.ActiveView;
            XYZ point = clear ? null : uidoc.Selection.PickPoint(RTCPS.pleaseSelectItems);
            List<Element> elements = RequestedElements(doc);
            isStampMode = true;
            try
            {
                using (Transaction t = new Transaction(doc, RTCPS.mumStamp))
                {
                    t.Start();
                    foreach (Element element in elements)
                    {
                        SetGInfoStampPointPerView(element, view, point);
                        if (point == null)
                        {
                            continue;
                        }
                        foreach (Group stampGroup in GetMTextGroupsPerView(view).Where(g => GetGInfoTargetTagID(g) == element.Id))
                        {
                            XYZ old = GetInsertPointOverride(app, stampGroup);
                            if (old != null)
                            {
                                ElementTransformUtils.MoveElement(doc, stampGroup.Id, point.Subtract(old));
                            }
                            SetInsertPointOverride(app, stampGroup, point);
                        }
                    }
                    t.Commit();
                }
            }
            finally
            {
                isStampMode = false;
            }
            Answer("REVIT_INFO", clear ? "Stamp origins have been cleared." : "Stamp origins have been set.", 0, doc, elements.Select(GetHandle));
        }

        #endregion

        #region Exports

        /// <summary>
        /// EXPORT_DXF, EXPORT_JPG, EXPORT_PDF: the floor plans into the folder ImageTargetFilePath,
        /// named after the document, as EXPORT_DWF writes them.
        /// </summary>
        private void ExportFloorPlans(UIApplication app, string format)
        {
            Document doc = app.ActiveUIDocument.Document;
            string folder = RevitTCPServerPlugin.command.imageTargetFilePath;
            List<ElementId> plans = GetFloorPlans(app).Select(v => v.Id).ToList();
            bool exported = false;
            if (folder != null && plans.Count > 0)
            {
                Directory.CreateDirectory(folder);
                switch (format)
                {
                    case "DXF":
                        exported = doc.Export(folder, doc.Title, plans, new DXFExportOptions());
                        break;
                    case "PDF":
                        exported = doc.Export(folder, plans, new PDFExportOptions { FileName = doc.Title, Combine = true });
                        break;
                    default:
                        ImageExportOptions options = new ImageExportOptions();
                        options.FilePath = Path.Combine(folder, doc.Title);
                        options.ExportRange = ExportRange.SetOfViews;
                        options.SetViewsAndSheets(plans);
                        options.HLRandWFViewsFileType = ImageFileType.JPEGLossless;
                        options.ShadowViewsFileType = ImageFileType.JPEGLossless;
                        options.ImageResolution = ImageResolution.DPI_150;
                        options.ZoomType = ZoomFitType.FitToPage;
                        options.PixelSize = ToInt(RevitTCPServerPlugin.command.userParam, 1024);
                        doc.ExportImage(options);
                        exported = true;
                        break;
                }
            }
            if (exported)
            {
                SendMessageToClient(format + "s have been saved.", 0);
            }
            else
            {
                SendMessageToClient(format + "s could not be saved.", 27);
            }
        }

        /// <summary>
        /// Revit exports PDF itself from release 2022 on.
        /// </summary>
        private void CanExportPdf(UIApplication app)
        {
            Answer("REVIT_INFO", "PDF export", 0, null, new[] { new GInfoCADObject(Flag(ToInt(revitVersion, 0) >= 2022)) });
        }

        #endregion

        #region Revit's window and files

        private const int SW_RESTORE = 9;

        /// <summary>
        /// Restores Revit's main window and brings it to the front.
        /// </summary>
        private void ShowRevitWindow(UIApplication app)
        {
            IntPtr mainWindow = GetMainWindowHandle(app);
            ShowWindow(mainWindow, SW_RESTORE);
            SetForegroundWindow(mainWindow);
            SendMessageToClient("Revit window is shown.", 0);
        }

        /// <summary>
        /// TILE_REVIT_WINDOWS and KILLREVIT hand Revit its own command (tile the view windows,
        /// exit), which it runs once this command has returned.
        /// </summary>
        private void PostRevitCommand(UIApplication app, PostableCommand postable, string message)
        {
            app.PostCommand(RevitCommandId.LookupPostableCommandId(postable));
            SendMessageToClient(message, 0);
        }

        /// <summary>
        /// Zooms every open view window to fit what it shows.
        /// </summary>
        private void ZoomRevitWindows(UIApplication app)
        {
            foreach (UIView uiView in app.ActiveUIDocument.GetOpenUIViews())
            {
                uiView.ZoomToFit();
            }
            SendMessageToClient("Revit windows have been zoomed.", 0);
        }

        private static Document GetOpenDocument(UIApplication app, string filePath)
        {
            return app.Application.Documents.Cast<Document>().FirstOrDefault(d => filePath != null && string.Equals(d.PathName, filePath, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>
        /// The file FilePath: whether it exists, is open, active or changed, and the release it
        /// was saved by.
        /// </summary>
        private void GetFileStatus(UIApplication app)
        {
            string filePath = RevitTCPServerPlugin.command.filePath;
            Document doc = GetOpenDocument(app, filePath);
            bool exists = File.Exists(filePath);
            GInfoCADObject file = new GInfoCADObject(filePath);
            file.parameters = new[] { Feld("EXISTS", "STRING", Flag(exists)), Feld("IS_OPENED", "STRING", Flag(doc != null)),
                Feld("IS_ACTIVE", "STRING", Flag(doc != null && doc == app.ActiveUIDocument.Document)), Feld("IS_MODIFIED", "STRING", Flag(doc != null && doc.IsModified)),
                Feld("FORMAT", "STRING", exists ? BasicFileInfo.Extract(filePath).Format : "") };
            Answer("REVIT_INFO", "File status", 0, doc, new[] { file });
        }

        /// <summary>
        /// Whether the file FilePath has been opened (OPEN_FILE opens it in the background).
        /// </summary>
        private void GetFileOpeningStatus(UIApplication app)
        {
            Document doc = GetOpenDocument(app, RevitTCPServerPlugin.command.filePath);
            Answer("REVIT_INFO", "File opening status", 0, doc, new[] { new GInfoCADObject(Flag(doc != null)) });
        }

        /// <summary>
        /// Whether the open document FilePath is workshared, and per requested element (all, when
        /// none is requested) whether this user may change it (1) or not (0).
        /// </summary>
        private void GetFileWorksharingStatus(UIApplication app)
        {
            Document doc = GetOpenDocument(app, RevitTCPServerPlugin.command.filePath);
            if (doc == null)
            {
                SendMessageToClient("Dokument ist nicht geöffnet.", 2);
                return;
            }
            Dictionary<int, bool> editable = GetWorksharedDict(doc);
            List<int> ids = RequestedElements(doc).Select(e => e.Id.IntegerValue).ToList();
            GInfoCADStatus[] status = editable.Where(kv => ids.Count == 0 || ids.Contains(kv.Key)).Select(kv => new GInfoCADStatus(kv.Key, kv.Value ? 1 : 0)).ToArray();
            Answer("REVIT_INFO", "Worksharing status", 0, doc, new[] { new GInfoCADObject(Flag(doc.IsWorkshared)) });
            RevitTCPServerPlugin.result.GInfoCADStatusList = status;
        }

        #endregion
    }
}
