/*
 * Static helpers that build and clean up thematic reports, legends and line styles, and relate
 * model elements to plan views. The report and legend helpers collect annotation elements tagged
 * with a role string and owned by one view, then delete them as a batch. The line-style helpers
 * create a detail curve, look up a projection line style by name among the styles that curve
 * accepts, and add a subcategory under Lines when the name is missing before looking again.
 * GetViewPlanDict builds a level-to-scale-to-plans map that GetBestPlanForElement reads, and
 * GetViewPlansPerElements uses it to group element ids by chosen plan. Calls that change the
 * document (Delete, NewDetailCurve, NewSubcategory) need an open Revit transaction from the
 * caller.
 */
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.Attributes;
using View = Autodesk.Revit.DB.View;
using Autodesk.Revit.DB.Mechanical;
using System.Linq;
using System.Windows;
using System.Resources;
using System.Runtime.InteropServices;
using System.Drawing;
using Autodesk.Revit.DB.Structure;
using System.Xml.Serialization;
using RTCPS = RevitTCPServerPlugin.RevitTCPServerSettings;
namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {

        /// <summary>
        /// method to get all the ViewPlans generated with our renewed method to be used simulanously for anything else
        /// </summary>
        /// <param name="app"></param>
        /// <param name="doc"></param>
        /// <returns></returns>
        public static List<ViewPlan> GetMuMViews(UIApplication app, Document doc)
        {
            // Keeps only plans whose Name begins with the RTCPS.mumView prefix, in the order
            // GetViewPlans returned them; plans with a null Name are skipped rather than tested.
            List<ViewPlan> coll = new List<ViewPlan>();
            List<ViewPlan> viewPlans = GetViewPlans(app, doc);
            foreach (ViewPlan vp in viewPlans)
            {
                if (vp.Name != null)
                {
                    if (vp.Name.StartsWith(RTCPS.mumView))
                    {
                        coll.Add(vp);
                    }
                }
            }
            return coll;
        }


        /// <summary>
        /// Returns the elements owned by the given view whose GetGInfoRole value equals roleString
        /// exactly. Results come in a fixed order: groups, filled regions, text notes, detail
        /// curves, annotation symbols, then family instances. An empty list means nothing matched.
        /// </summary>
        public static List<Element> GetThematicElementsByRoleString(UIApplication app, Document doc, string roleString, View view)
        {
            // Filled regions and detail family instances both come from OST_DetailComponents; the
            // generic type argument keeps them in separate lists.
            List<FilledRegion> filledRegions = GetElements<FilledRegion>(app, doc, BuiltInCategory.OST_DetailComponents);
            List<FamilyInstance> genAnnotations = GetElements<FamilyInstance>(app, doc, BuiltInCategory.OST_DetailComponents);
            List<TextNote> texts = GetElements<TextNote>(app, doc, BuiltInCategory.OST_TextNotes);
            List<DetailCurve> curves = GetElements<DetailCurve>(app, doc, BuiltInCategory.OST_Lines);
            List<Group> groups = GetElements<Group>(app, doc, BuiltInCategory.OST_IOSDetailGroups);
            // Annotation symbols come from a separate helper rather than the category-based
            // GetElements call.
            List<AnnotationSymbol> annoSymbols = GetAnnotationSymbols(app, doc);

            List<Element> coll = new List<Element>();

            foreach (Group group in groups)
            {
                string emtpyG = GetGInfoRole(group);
                if (emtpyG == roleString)
                {
                    // The owner-view test uses IntegerValue, so ids are compared by value and not
                    // by reference; the same two checks repeat for every element kind below.
                    if (group.OwnerViewId != null)
                    {
                        if (group.OwnerViewId.IntegerValue == view.Id.IntegerValue)
                        {
                            coll.Add(group);
                        }
                    }
                }
            }

            foreach (FilledRegion filledRegion in filledRegions)
            {
                string emptyII = GetGInfoRole(filledRegion);
                if (emptyII == roleString)
                {
                    if (filledRegion.OwnerViewId != null)
                    {
                        if (filledRegion.OwnerViewId.IntegerValue == view.Id.IntegerValue)
                        {
                            coll.Add(filledRegion);
                        }
                    }
                }
            }

            foreach (TextNote textNote in texts)
            {
                string emptyXI = GetGInfoRole(textNote);
                if (emptyXI == roleString)
                {
                    if (textNote.OwnerViewId != null)
                    {
                        if (textNote.OwnerViewId.IntegerValue == view.Id.IntegerValue)
                        {
                            coll.Add(textNote);
                        }
                    }
                }
            }

            foreach (DetailCurve curve in curves)
            {
                string emptyIXII = GetGInfoRole(curve);
                if (emptyIXII == roleString)
                {
                    if (curve.OwnerViewId != null)
                    {
                        if (curve.OwnerViewId.IntegerValue == view.Id.IntegerValue)
                        {
                            coll.Add(curve);
                        }
                    }
                }
            }

            foreach (AnnotationSymbol symbol in annoSymbols)
            {
                // GetGInfoRole is applied to every element kind the same way, so a role string
                // reads the same on groups, regions, texts, curves, symbols and family instances.
                string emptyIXIX = GetGInfoRole(symbol);
                if (emptyIXIX == roleString)
                {
                    if (symbol.OwnerViewId != null)
                    {
                        if (symbol.OwnerViewId.IntegerValue == view.Id.IntegerValue)
                        {
                            coll.Add(symbol);
                        }
                    }
                }
            }

            foreach (FamilyInstance instance in genAnnotations)
            {
                string emptyXX = GetGInfoRole(instance);
                if (emptyXX == roleString)
                {
                    if (instance.OwnerViewId != null)
                    {
                        if (instance.OwnerViewId.IntegerValue == view.Id.IntegerValue)
                        {
                            coll.Add(instance);
                        }
                    }
                }
            }

            return coll;

        }

        public static bool DeletePreviousThematicReport(UIApplication app, Document doc, View view)
        {

            List<ElementId> resultList = new List<ElementId>();
            // The role string comes from the class member report. Elements tagged with the legend
            // role are left alone here and removed by DeletePreviousLegend instead.
            List<Element> coll = GetThematicElementsByRoleString(app, doc, report, view);
            foreach (Element element in coll)
            {
                // Repeats the owner-view test already applied inside
                // GetThematicElementsByRoleString, so only ids owned by this view reach Delete.
                if ((element.OwnerViewId != null) && (element.OwnerViewId.IntegerValue == view.Id.IntegerValue))
                {
                    resultList.Add(element.Id);
                }
            }

            // All ids are deleted in one call, which needs an open transaction; with an empty list
            // nothing is removed. The method returns true whether or not anything was found.
            doc.Delete(resultList);

            return true;
        }

        public static bool DeletePreviousLegend(UIApplication app, Document doc, View view)
        {

            List<ElementId> resultList = new List<ElementId>();
            // Same steps as DeletePreviousThematicReport, but selects elements whose role equals
            // the legend member, so a legend can be redrawn without touching the report.
            List<Element> coll = GetThematicElementsByRoleString(app, doc, legend, view);
            foreach (Element element in coll)
            {
                if ((element.OwnerViewId != null) && (element.OwnerViewId.IntegerValue == view.Id.IntegerValue))
                {
                    resultList.Add(element.Id);
                }
            }

            doc.Delete(resultList);

            return true;
        }


        public static void ClearCurrentOverrides(UIApplication app, Document doc, View view)
        {
            // GetGInfoOverrides supplies the ids of the elements in this view that carry
            // overrides.
            List<ElementId> Ids = GetGInfoOverrides(view);
            // With no ids the setter is never called, so the view is left as it is.
            if (Ids.Count > 0)
            {
                // Calls the shared setter twice, once for Cut and once for Projection, each time
                // with a null color and InvalidElementId.
                SetColorOverridingForElement(view, Ids, ViewStandard.Cut, null, ElementId.InvalidElementId);
                SetColorOverridingForElement(view, Ids, ViewStandard.Projection, null, ElementId.InvalidElementId);
            }

        }
        /// <summary>
        /// get lines with maximized distance from the legend content plus some distance when required
        /// </summary>
        /// <param name="app"></param>
        /// <param name="doc"></param>
        /// <param name="view"></param>
        /// <param name="legendContent"></param>
        /// <param name="additionalPoints"></param>
        /// <param name="width"></param>
        /// <returns></returns>
        public static List<Line> GetLegendBoundary(UIApplication app, Document doc, View view, ref List<Element> legendContent, List<XYZ> additionalPoints, double width)
        {
            List<Line> lines = new List<Line>();



            XYZ minP, maxLT, maxRD;
            // GetExtends fills minP and maxLT from the legend elements plus additionalPoints;
            // maxRD is also filled but not used below.
            GetExtends(app, view, ref legendContent, out minP, out maxLT, out maxRD, false, additionalPoints);

            // The right edge is placed at minP.X + width, so the frame width is fixed by the
            // argument and not by the content. The top comes from maxLT.Y.
            XYZ maxRT = app.Application.Create.NewXYZ(minP.X + width, maxLT.Y, maxLT.Z);
            // maxLT is replaced by the new top-right corner, so mLR below equals width and mUD is
            // the content height.
            maxLT = app.Application.Create.NewXYZ(maxRT.X, maxRT.Y, maxRT.Z);

            double mLR = maxLT.X - minP.X;
            double mUD = maxLT.Y - minP.Y;

            // The left and bottom corners are offset along the view's up and right directions, but
            // the top-right corner takes raw X/Y values at minP.Z. With view up = +Y, right = +X,
            // minP (0,0), top 5 and width 10, the corners are (0,0), (0,5), (10,5) and (10,0).
            XYZ minTopLeft = minP.Add(view.UpDirection.Normalize().Multiply(mUD));
            XYZ minRight = minP.Add(view.RightDirection.Normalize().Multiply(mLR));
            XYZ maxRightTop = app.Application.Create.NewXYZ(maxLT.X, maxLT.Y, minP.Z);
            // The four lines run in order from the bottom-left corner: up the left edge, across
            // the top, down the right edge, then back along the bottom, forming a closed loop.
            lines.Add(CreateLine(app, minP, minTopLeft));
            lines.Add(CreateLine(app, minTopLeft, maxRightTop));
            lines.Add(CreateLine(app, maxRightTop, minRight));
            lines.Add(CreateLine(app, minRight, minP));

            return lines;
        }

        public static List<GraphicsStyle> GetLineStyles(Document doc, CurveElement element)
        {
            List<GraphicsStyle> lineStyles = new List<GraphicsStyle>();
            // GetLineStyleIds returns the ids of styles the Revit API allows for this particular
            // curve element, so the curve must already exist.
            ICollection<ElementId> ids = element.GetLineStyleIds();
            foreach (ElementId id in ids)
            {
                Element lineTypeElement = GetElement(doc, id);
                if (lineTypeElement != null)
                {
                    // Ids that do not resolve to an element, or whose element is not a
                    // GraphicsStyle, are dropped without error.
                    GraphicsStyle lineStyle = lineTypeElement as GraphicsStyle;
                    if (lineStyle != null)
                    {
                        lineStyles.Add(lineStyle);
                    }
                }
            }
            return lineStyles;
        }

        public static GraphicsStyle GetLineStyleByName(UIApplication app, Document doc, CurveElement element, string styleName)
        {
            // First pass looks for a style with an exactly matching name whose GraphicsStyleType
            // is Projection; a Cut style with the same name is ignored.
            List<GraphicsStyle> lineStyles = GetLineStyles(doc, element);
            foreach (Element elem in lineStyles)
            {

                GraphicsStyle gs = elem as GraphicsStyle;
                if (gs.Name == styleName)
                {
                    if (gs.GraphicsStyleType == GraphicsStyleType.Projection)
                    {
                        return gs;
                    }
                }
            }

            // When the first pass fails, a Lines subcategory named styleName is requested and the
            // same curve's allowed styles are read again. CreateLineStyle returns true on every
            // path, so this second pass always runs.
            bool created = CreateLineStyle(app, doc, styleName);
            if (created)
            {
                List<GraphicsStyle> lineStyles2 = GetLineStyles(doc, element);
                foreach (Element elem in lineStyles2)
                {

                    GraphicsStyle gs = elem as GraphicsStyle;
                    if (gs.Name == styleName)
                    {
                        if (gs.GraphicsStyleType == GraphicsStyleType.Projection)
                        {
                            return gs;
                        }
                    }
                }
            }
            // Null means no projection style with that name could be found even after creating
            // one; callers leave the curve's current style in place.
            return null;
        }

        public static List<GraphicsStyle> GetGraphicsStyles(Document document)
        {
            List<GraphicsStyle> gStyles = new List<GraphicsStyle>();
            // GetEquivalentType maps GraphicsStyle to the type handed to OfClass, and the is/as
            // checks below keep only elements that really are GraphicsStyle.
            Type tGraphStyle = GetEquivalentType(typeof(GraphicsStyle));

            FilteredElementCollector collGraphStyles = new FilteredElementCollector(document);
            ICollection<Element> eGraphStyles = collGraphStyles.OfClass(tGraphStyle).ToElements();
            foreach (Element gStyle in eGraphStyles)
            {
                if (gStyle is GraphicsStyle)
                {


                    GraphicsStyle grp = gStyle as GraphicsStyle;
                    if (grp != null)
                    {
                        gStyles.Add(grp);
                    }
                }
            }
            return gStyles;
        }

        /// <summary>
        /// Reports whether a style with this name exists and belongs to the category whose integer
        /// id equals intIdValue. The list is only read, even though it is passed by ref.
        /// </summary>
        public static bool isLineStylePresent(Document doc, string name, ref List<GraphicsStyle> styles)
        {
            Int32 intIdValue = -2000051;

            // An empty style list is treated as present, so a caller that acts on "not present"
            // will skip creation.
            if (styles.Count == 0)
            {
                return true;
            }
            try
            {
                foreach (GraphicsStyle style in styles)
                {
                    if (style.Name == name)
                    {
                        // Styles without a GraphicsStyleCategory can never match.
                        if (style.GraphicsStyleCategory != null)
                        {
                            if (style.GraphicsStyleCategory.Id.IntegerValue == intIdValue)
                            {
                                return true;
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // Any exception during the scan is logged and reported as not present.
                Log("Error", e);
                return false;
            }
            return false;

        }

        /// <summary>
        /// Adds styleName as a subcategory of the built-in Lines category with a color parsed from
        /// the fixed string and projection line weight 1. It does nothing when the name already
        /// exists under the compared category id.
        /// </summary>
        public static bool CreateLineStyle(UIApplication app, Document doc, string styleName)
        {


            Settings settings = doc.Settings;
            Categories cats = settings.Categories;
            Category cat = cats[BuiltInCategory.OST_Lines];
            // The existing styles are collected first so that creation is skipped for a name that
            // already exists, since NewSubcategory would otherwise throw for a duplicate name.
            List<GraphicsStyle> existingStyles = GetGraphicsStyles(doc);
            int value = 1;
            Autodesk.Revit.DB.Color col = GetColorFromString("000000000");
            // If the document reports no graphics styles at all, nothing is created and only a log
            // line is written.
            if (existingStyles.Count > 0)
            {

                if (!isLineStylePresent(doc, styleName, ref existingStyles))
                {

                    try
                    {
                        // NewSubcategory changes the document and needs an open transaction. A
                        // failure is logged and the method still returns true.
                        Category relevantSubCategory = cats.NewSubcategory(cat, styleName);
                        relevantSubCategory.LineColor = col;
                        relevantSubCategory.SetLineWeight(value, GraphicsStyleType.Projection);
                    }
                    catch (Exception e)
                    {
                        Log("Error", e);
                    }


                }
            }
            else
            {
                Log("linestyles.count = 0");
            }
            return true;
        }

        public static DetailCurve GetDrawn2DCurveByStyleName(UIApplication app, Document doc, View view, Curve c, string styleName)
        {
            // The detail curve is created before its style is chosen because GetLineStyles needs a
            // CurveElement to ask which styles it accepts.
            var curve = doc.Create.NewDetailCurve(view, c);
            GraphicsStyle gs = GetLineStyleByName(app, doc, curve, styleName);
            if (gs != null)
            {
                // If no style could be found or made, the new curve keeps the view's default line
                // style and is still returned.
                curve.LineStyle = gs;
            }
            return curve;
        }


        /// <summary>
        ///  will get all the viewplans but sorted by levels and their scales
        /// </summary>
        /// <param name="app"></param>
        /// <param name="doc"></param>
        /// <param name="preference"></param>
        /// <returns></returns>
        public static Dictionary<Int32, Dictionary<Int32, List<ViewPlan>>> GetViewPlanDict(UIApplication app, Document doc, ViewPlanPreference preference)
        {
            // Outer key is the GenLevel element id, inner key is the view scale (for example 100
            // for 1:100), and each value lists the plans in collector order.
            Dictionary<Int32, Dictionary<Int32, List<ViewPlan>>> allViewPlansByLevelAndScale = new Dictionary<Int32, Dictionary<Int32, List<ViewPlan>>>();
            List<ViewPlan> allViewPlans = GetElements<ViewPlan>(app, doc);
            List<ViewPlan> allUsedViewPlans = new List<ViewPlan>();
            foreach (ViewPlan vp in allViewPlans)
            {
                Level genLevel = vp.GenLevel;
                // Plans without a generating level, such as those whose GenLevel is null, are
                // skipped entirely.
                if (genLevel != null)
                {
                    Int32 level = genLevel.Id.IntegerValue;
                    bool fitsPreference = false;
                    switch (preference)
                    {
                        case ViewPlanPreference.UseAny:
                            fitsPreference = true;
                            break;
                        case ViewPlanPreference.UseMuM:


                            // Matches when the Title contains the RTCPS.mumView text anywhere.
                            // GetMuMViews instead tests whether the Name starts with it, so the
                            // two selections can differ.
                            fitsPreference = vp.Title.Contains(RTCPS.mumView);
                            break;
                        case ViewPlanPreference.UseDependent:

                            // A plan counts as dependent when it has a valid primary view id. A
                            // primary id that is null or invalid counts as independent under
                            // UseIndependent.
                            fitsPreference = (vp.GetPrimaryViewId() != null) && (vp.GetPrimaryViewId().IntegerValue != ElementId.InvalidElementId.IntegerValue);
                            break;
                        // Any preference value not handled by these cases leaves fitsPreference
                        // false, so no plans are added for it.
                        case ViewPlanPreference.UseIndependent:
                            //use all viewplans that are not dependent
                            if (vp.GetPrimaryViewId() != null)
                            {
                                fitsPreference = vp.GetPrimaryViewId().IntegerValue == ElementId.InvalidElementId.IntegerValue;
                            }
                            else
                            {
                                fitsPreference = true;
                            }
                            break;
                    }
                    if (fitsPreference)
                    {
                        Int32 scale = vp.Scale;
                        // Inner dictionaries and lists are created on first use, so each level and
                        // scale key appears only when at least one plan fits.
                        if (!allViewPlansByLevelAndScale.ContainsKey(level))
                        {
                            allViewPlansByLevelAndScale.Add(level, new Dictionary<int, List<ViewPlan>>());
                        }
                        if (!allViewPlansByLevelAndScale[level].ContainsKey(scale))
                        {
                            allViewPlansByLevelAndScale[level].Add(scale, new List<ViewPlan>());
                        }
                        allViewPlansByLevelAndScale[level][scale].Add(vp);
                    }
                }
            }
            return allViewPlansByLevelAndScale;
        }


        public static Autodesk.Revit.DB.Level GetLevelByElement(UIApplication app, Element element)
        {
            // Tries GetLevel first. If that yields nothing, reads the element-id parameter chosen
            // by GetLevelParameter and returns its element only if it is a Level.
            Level level = GetLevel(element);
            if (level != null)
            {
                return level;
            }

            Parameter levelParameter = element.get_Parameter(GetLevelParameter(element));
            if (levelParameter != null)
            {
                bool get = true;
                get = levelParameter.HasValue;
                // A parameter that exists but has no value gives null rather than an invalid id
                // lookup.
                if (get)
                {
                    ElementId levelId = levelParameter.AsElementId();
                    if (levelId != null)
                    {
                        return GetElement(element.Document, levelId) as Level;
                    }
                }
            }
            return null;
        }
        public static Dictionary<Int32, List<ElementId>> GetViewPlansPerElements(UIApplication app, Document doc, List<Element> unsortedElements)
        {
            Dictionary<Int32, List<ElementId>> dict = new Dictionary<int, List<ElementId>>();

            // The level-and-scale map is built once with UseIndependent, so dependent plans are
            // never chosen, and the same map is reused for every element.
            Dictionary<Int32, Dictionary<Int32, List<ViewPlan>>> viewPlanDict = GetViewPlanDict(app, doc, ViewPlanPreference.UseIndependent);
            foreach (Element element in unsortedElements)
            {
                //depends on what kind of element--> area and spaces should change, everything else will work
                ViewPlan bestPlan = GetBestPlanForElement(app, doc, element, ref viewPlanDict);
                // Elements with no suitable plan are left out of the result rather than stored
                // under a placeholder key.
                if (bestPlan != null)
                {
                    // Keys are the chosen plan's integer id and values list the element ids
                    // assigned to it, in input order.
                    Int32 id = bestPlan.Id.IntegerValue;
                    if (!dict.ContainsKey(id))
                    {
                        dict.Add(id, new List<ElementId>());
                    }

                    dict[id].Add(element.Id);
                }
            }
            return dict;
        }

        public static Line GetLineByView(UIApplication app, View view)
        {
            // Builds a diagonal through the view origin, 100 internal units along both up and
            // right on each side. With unit-length orthogonal directions the line is about 2 ×
            // 141.4 = 282.8 units long.
            double maxLength = 100.0;
            XYZ right = app.Application.Create.NewXYZ(view.RightDirection.Normalize().Multiply(maxLength));
            XYZ up = app.Application.Create.NewXYZ(view.UpDirection.Normalize().Multiply(maxLength));
            XYZ p1 = app.Application.Create.NewXYZ(view.Origin.Subtract(up).Subtract(right));
            XYZ p2 = app.Application.Create.NewXYZ(view.Origin.Add(up).Add(right));
            return CreateLine(app, p1, p2);
        }
        public static ViewPlan GetBestPlanForElement(UIApplication app, Document doc, Element element, ref Dictionary<Int32, Dictionary<Int32, List<ViewPlan>>> allViewPlansByLevelAndScale)
        {
            // The element's level selects the outer map entry; with no level, or a level without
            // plans in the map, the result is null.
            Level level = GetLevelByElement(app, element);
            // Only plans whose PLAN_VIEW_RANGE integer is below this starting value of 3 can be
            // chosen.
            Int32 rError = 3;
            if (level != null)
            {
                Int32 levelId = level.Id.IntegerValue;
                if (allViewPlansByLevelAndScale.ContainsKey(levelId))
                {
                    // Scales are tried in the order 50, viewPlanMuMScaleDefault, then 200. Plans
                    // at any other scale are never considered.
                    List<Int32> scales = new List<Int32> { 50, viewPlanMuMScaleDefault, 200 };
                    ViewPlan result = null;
                    foreach (Int32 scale in scales)
                    {
                        if (allViewPlansByLevelAndScale[levelId].ContainsKey(scale))
                        {
                            List<ViewPlan> viewPlanCandidates = allViewPlansByLevelAndScale[levelId][scale];
                            foreach (ViewPlan candidate in viewPlanCandidates)
                            {
                                // A candidate is considered only if the element has a bounding box
                                // in that view.
                                BoundingBoxXYZ bb = element.get_BoundingBox(candidate);
                                if (bb != null)
                                {
                                    Parameter r = GetParameterByName(candidate, BuiltInParameter.PLAN_VIEW_RANGE);
                                    if (r != null)
                                    {
                                        Int32 currentR = r.AsInteger();
                                        // The strict comparison keeps the earliest candidate on
                                        // ties. Candidates with values 2 then 1 end with the
                                        // value-1 plan chosen.
                                        if (currentR < rError)  //yes smallest errors
                                        {
                                            rError = currentR;
                                            result = candidate;
                                        }

                                    }
                                }
                            }

                            // The first scale that yields any result ends the search, so a coarser
                            // scale is used only when every finer one gave none.
                            if (result != null)
                            {
                                break;
                            }

                        }
                    }
                    return result;
                }
            }
            return null;
        }

        /// <summary>
        /// will create a dictionary to relate every view plan to its elevation bounds
        /// </summary>
        /// <param name="app"></param>
        /// <param name="viewPlans"></param>
        /// <param name="bottomAddition"></param>
        /// <param name="topAddition"></param>
        /// <param name="heightForTopmostLevel"></param>
        /// <returns></returns>
        public static Dictionary<Int32, UV> GetElevationBoundFromViewPlans(UIApplication app, ref List<ViewPlan> viewPlans, double bottomAddition, double topAddition, double heightForTopmostLevel)
        {
            // Maps each plan id to a UV whose U is the lower elevation bound and V the upper
            // bound. Every plan needs a GenLevel, and a repeated plan id makes Dictionary.Add
            // throw.
            Dictionary<Int32, UV> resultRelation = new Dictionary<int, UV>();                                                            //object Store


            // An empty list gives an empty map.
            if (viewPlans.Count > 0)
            {
                if (viewPlans.Count == 1)
                {
                    resultRelation.Add(viewPlans[0].Id.IntegerValue, app.Application.Create.NewUV(viewPlans[0].GenLevel.Elevation - bottomAddition, viewPlans[0].GenLevel.Elevation + heightForTopmostLevel + topAddition));
                }
                else
                {

                    // Each plan except the last runs from its own level minus bottomAddition to
                    // the next plan's level plus topAddition, so list order decides the bounds.
                    // Levels 0 and 10 with bottomAddition 1 and topAddition 2 give (-1, 12) for
                    // the first plan.
                    for (int it = 1; it < viewPlans.Count; it++)
                    {
                        resultRelation.Add(viewPlans[it - 1].Id.IntegerValue, app.Application.Create.NewUV(viewPlans[it - 1].GenLevel.Elevation - bottomAddition, viewPlans[it].GenLevel.Elevation + topAddition));
                    }

                    //topmost one:
                    resultRelation.Add(viewPlans[viewPlans.Count - 1].Id.IntegerValue, app.Application.Create.NewUV(viewPlans[viewPlans.Count - 1].GenLevel.Elevation - bottomAddition, viewPlans[viewPlans.Count - 1].GenLevel.Elevation + heightForTopmostLevel + topAddition));

                }
            }
            return resultRelation;
        }

        /// <summary>
        /// Returns a level id as an integer, or -1 when none can be found. Family instances are
        /// tried through their room and then FAMILY_LEVEL_PARAM; other elements are tried through a
        /// category-specific level parameter.
        /// </summary>
        public static Int32 GetLevelIdAnyWay(UIApplication app, Element element, ref List<Phase> phases)
        {
            if (element is FamilyInstance)
            {
                FamilyInstance fi = element as FamilyInstance;
                //specific treatment for family instances, since they can be hosted by anything, even by walls; we also need to consider all kind of level parameters
                Autodesk.Revit.DB.Architecture.Room r = GetRoom((FamilyInstance)element, phases);
                if (r != null)
                {
                    if (r.Level != null) //this is the same as associated level (if there is not ONE level level is considered to be Primary 
                    {
                        return r.Level.Id.IntegerValue;
                    }
                    else
                    {
                        Parameter pRoomLevel = r.get_Parameter(BuiltInParameter.ROOM_LEVEL_ID);
                        if (pRoomLevel != null)
                        {
                            ElementId idRoomLevel = pRoomLevel.AsElementId();
                            if ((idRoomLevel != null) && (idRoomLevel != ElementId.InvalidElementId))
                            {
                                return idRoomLevel.IntegerValue;
                            }
                        }
                    }
                }
                // Reached when no room is found or the room yields no level. FamilyInstance never
                // falls through to the category switch below.
                Parameter pHostLevel = element.get_Parameter(BuiltInParameter.FAMILY_LEVEL_PARAM);  //for door and window;
                if (pHostLevel != null)
                {
                    ElementId idHostLevel = pHostLevel.AsElementId();
                    if ((idHostLevel != null) && (idHostLevel != ElementId.InvalidElementId))
                    {
                        return idHostLevel.IntegerValue;
                    }
                }
            }
            else
            {
                // Built-in categories have negative ids, so only those can be cast to
                // BuiltInCategory; elements in user-defined or null categories return -1.
                if ((element.Category != null) && (element.Category.Id.IntegerValue < 0))
                {
                    BuiltInCategory catval = (BuiltInCategory)element.Category.Id.IntegerValue;
                    BuiltInParameter bipLevel = BuiltInParameter.FAMILY_LEVEL_PARAM;
                    // Each category check overrides the default FAMILY_LEVEL_PARAM. Rooms and
                    // areas share ROOM_LEVEL_ID, and any category not listed keeps the default.
                    if (catval == BuiltInCategory.OST_Walls)
                    {
                        bipLevel = BuiltInParameter.WALL_BASE_CONSTRAINT;

                    }
                    if (catval == BuiltInCategory.OST_Roofs)
                    {
                        bipLevel = BuiltInParameter.ROOF_BASE_LEVEL_PARAM;
                    }
                    if (catval == BuiltInCategory.OST_Floors)
                    {
                        bipLevel = BuiltInParameter.LEVEL_PARAM;
                    }
                    if (catval == BuiltInCategory.OST_Stairs)
                    {
                        bipLevel = BuiltInParameter.STAIRS_BASE_LEVEL_PARAM;
                    }
                    if (catval == BuiltInCategory.OST_Rooms)
                    {
                        bipLevel = BuiltInParameter.ROOM_LEVEL_ID;
                    }
                    if (catval == BuiltInCategory.OST_Areas)
                    {
                        bipLevel = BuiltInParameter.ROOM_LEVEL_ID;
                    }

                    Parameter pHostLevelEnv = element.get_Parameter(bipLevel);
                    if (pHostLevelEnv != null)
                    {
                        ElementId idHostLevel = pHostLevelEnv.AsElementId();
                        if ((idHostLevel != null) && (idHostLevel != ElementId.InvalidElementId))
                        {
                            return idHostLevel.IntegerValue;
                        }
                    }

                }

            }
            return -1;
        }

        public static Boolean FitsDesignOptionAnyWay(Element element)
        {
            // An element passes only when the value from GetDesignOptionIDValue equals the integer
            // id of the document's active design option.
            Int32 designOptionIDValue = GetDesignOptionIDValue(element);
            ElementId active = DesignOption.GetActiveDesignOptionId(element.Document);
            return (designOptionIDValue == active.IntegerValue);
        }


        /// <summary>
        /// method to decide whether an element is visible and can be assigned or not; null= not visible, the center of the element otherwise 
        /// </summary>
        /// <param name="app"></param>
        /// <param name="element"></param>
        /// <param name="view"></param>
        /// <param name="v3d"></param>
        /// <param name="phases"></param>
        /// <returns></returns>
        public static XYZ GetCenterIfIsVisiblePerBoundingBox(UIApplication app, Element element, Autodesk.Revit.DB.View view, View3D v3d, ref List<Phase> phases)
        {
            // Checks run in order: design option, abstract elements, then a bounding box in the
            // view. Failing any of them returns null.
            if (FitsDesignOptionAnyWay(element)) //preselection before we are able to determine it
            {
                Int32 viewId = view.Id.IntegerValue;

                if (isAbstract(element))
                {
                    return null;
                }

                // A null bounding box in this view means the element is treated as not visible.
                BoundingBoxXYZ bb = element.get_BoundingBox(view);
                if (bb != null)
                {
                    XYZ center = GetCenter(app, bb);
                    Double d = bb.Max.Z - bb.Min.Z; //height
                    Double w = bb.Max.X - bb.Min.X;
                    Double h = bb.Max.Y - bb.Min.Y;
                    XYZ minP = app.Application.Create.NewXYZ(bb.Min);
                    XYZ maxP = app.Application.Create.NewXYZ(bb.Max);
                    XYZ minTopLeft = minP.Add(view.UpDirection.Normalize().Multiply(h));
                    XYZ minRight = minP.Add(view.RightDirection.Normalize().Multiply(w));
                    ViewPlan vP = view as ViewPlan;
                    Double distance = 1.0;
                    // The level test is used only with a 3D view, a plan view and a generating
                    // level. Otherwise the method falls through to the flatness check below.
                    if ((v3d != null) && (vP != null) && (vP.GenLevel != null)) //2D but the plan must be connected to a
                    {
                        Double viewElev = vP.GenLevel.Elevation;
                        BoundingBoxXYZ bbv3d = element.get_BoundingBox(v3d);
                        if (bbv3d != null)
                        {
                            // Visible when the level elevation lies in the half-open range [Min.Z,
                            // Max.Z) of the 3D box. With level 10 and a box from Z 0 to 10, 10 <
                            // 10 fails, so an element ending exactly at a level does not count for
                            // that level.
                            if ((viewElev >= bbv3d.Min.Z) && (viewElev < bbv3d.Max.Z))
                            {
                                return center;
                            }
                            else
                            {
                                // Rooms, spaces and areas get a second chance using the plan
                                // view's own bounding box instead of the 3D one.
                                Autodesk.Revit.DB.Architecture.Room r = element as Autodesk.Revit.DB.Architecture.Room;
                                if (r != null)
                                {
                                    //interrupts
                                    if ((viewElev >= bb.Min.Z) && (viewElev < bb.Max.Z))
                                    {
                                        return center;
                                    }
                                }
                                Autodesk.Revit.DB.Mechanical.Space s = element as Autodesk.Revit.DB.Mechanical.Space;
                                if (s != null)
                                {
                                    //interrupts
                                    if ((viewElev >= bb.Min.Z) && (viewElev < bb.Max.Z))
                                    {
                                        return center;
                                    }
                                }
                                Autodesk.Revit.DB.Area a = element as Autodesk.Revit.DB.Area;
                                if (a != null)
                                {
                                    //interrupts
                                    if ((viewElev >= bb.Min.Z) && (viewElev < bb.Max.Z))
                                    {
                                        return center;
                                    }
                                }
                            }

                            // As a last resort, an element whose resolved level id equals the
                            // plan's level counts as visible. Once the 3D box exists, this branch
                            // always returns here and never reaches the flatness checks.
                            if (GetLevelIdAnyWay(app, element, ref phases) == vP.GenLevel.Id.IntegerValue) return center;
                            return null;
                        }

                    }

                    // Boxes thinner than 0.001 in X or in Y are treated as not visible.
                    if (isAlmostEqual(w, 0, 0.001))
                    {
                        return null;
                    }
                    if (isAlmostEqual(h, 0, 0.001))
                    {
                        return null;
                    }
                    return center;
                }
            }
            return null;
        }

    }
}
