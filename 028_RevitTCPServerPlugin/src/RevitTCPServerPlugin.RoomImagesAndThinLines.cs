/*
 * Helpers in the plugin class for turning room boundaries and wall footprints into geometry and
 * images, grouping site view plans and rooms by level, and switching Revit's thin lines mode. Room
 * boundary loops become rings of straight lines, with curves tessellated, sorted longest first.
 * GetRoomBoundaryImage then draws those rings into a bitmap, using the first ring as a room's
 * outer area and cutting the other rings out of it. View plans with site plan names are grouped
 * per level, and the first plan of each group becomes the key for that level's room ids. The thin
 * lines state is read and changed through UI Automation on the ribbon button, located from the
 * main window of m_revit.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.Revit;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        /// <summary>
        /// Builds a closed outline of a wall's footprint at a given elevation: two copies of the
        /// wall's location curve, offset by half the wall width to either side, joined at the ends
        /// by two short lines. Only straight and arc location curves produce output; any other
        /// curve type gives an empty array.
        /// </summary>
        public static CurveArray GetBottomWallCurves(UIApplication app, Wall wall, double elevation,
            double wallTypeWidth)
        {
            // Created outside the try, so that after any exception the method still returns it,
            // holding whatever pieces were appended before the failure (often none).
            CurveArray curves = new CurveArray();
            try
            {
                List<Face> faces = GetFacesFromElement(app, wall);
                List<XYZ> points = GetPointsFromFaces(app, faces);
                List<XYZ> uniquePoints = GetUniquePoints(points, true, elevation);
                double halfWidth = wallTypeWidth / 2;

                // When the wall has no curve location, lCurve is null and the next line throws;
                // the catch below logs it and an empty array is returned.
                LocationCurve lCurve = wall.Location as LocationCurve;
                Curve wallCurve = lCurve.Curve;

                // Takes the Z at the curve's midpoint as the wall's base height. The translation
                // then shifts the curve to the requested elevation; the shifted copy is the one
                // that gets offset.
                double tz = wallCurve.Evaluate(0.5, true).Z; // bottom of the wall
                // Example: a curve whose midpoint is at Z 3.0 and an elevation of 0.0 give a
                // translation of (0, 0, -3.0).
                XYZ tv = app.Application.Create.NewXYZ(0, 0, elevation - tz); // translation
                Transform transform = PXTransform.get_Translation(tv);
                Curve wCurve = wallCurve.get_Transformed(transform);

                Line line = wCurve as Line;
                if (line != null)
                {
                    // Offset vector of length halfWidth along the wall orientation; a width of 0.8
                    // gives a length of 0.4, so the two side curves end up 0.8 apart.
                    XYZ dv1 = wall.Orientation.Normalize().Multiply(halfWidth); // distance
                    // When the wall is flipped the orientation is negated. Because dv2 is always
                    // the opposite of dv1, this only swaps which side curve becomes c1.
                    if (wall.Flipped)
                    {
                        dv1 = wall.Orientation.Negate().Normalize().Multiply(halfWidth);
                    }

                    XYZ dv2 = dv1.Negate();

                    Transform t1 = PXTransform.get_Translation(dv1);
                    // The offsets are applied to wCurve, so for straight walls the result lies
                    // at the requested elevation.
                    Curve c1 = wCurve.get_Transformed(t1);

                    Transform t2 = PXTransform.get_Translation(dv2);
                    Curve c2 = wCurve.get_Transformed(t2);

                    // c3 comes from c2 through CreateReversedCurve, and the joining lines below
                    // start l1 at c3's end 1 and end l2 at c3's end 0.
                    Curve c3 = CreateReversedCurve(app, c2);

                    // l1 joins c3's end 1 to c1's end 0, and l2 joins c1's end 1 to c3's end 0, so
                    // with c3 running opposite to c1 the sequence l1, c1, l2, c3 closes on itself.
                    Line l1 = CreateLine(app, GetEndPoint(c3, 1), GetEndPoint(c1, 0));
                    Line l2 = CreateLine(app, GetEndPoint(c1, 1), GetEndPoint(c3, 0));

                    curves.Append(l1);
                    curves.Append(c1);
                    curves.Append(l2);
                    curves.Append(c3);
                }
                else
                {
                    Arc arc = wCurve as Arc;
                    if (arc != null)
                    {
                        XYZ centerPoint = arc.Center;
                        XYZ midPoint = arc.Evaluate(0.5, true);

                        XYZ inPoint = midPoint.Subtract(centerPoint).Normalize();
                        XYZ outPoint = inPoint.Negate();

                        double radius = arc.Radius;

                        // Each of the three unit vectors points from the arc center out through
                        // the start, middle or end of the arc, and is scaled to halfWidth.
                        XYZ yv1 = app.Application.Create.NewXYZ(arc.Evaluate(0, true).Subtract(centerPoint).Normalize()
                            .Multiply(halfWidth)); // distance
                        XYZ mv1 = app.Application.Create.NewXYZ(arc.Evaluate(0.5, true).Subtract(centerPoint)
                            .Normalize().Multiply(halfWidth)); // distance
                        XYZ zv1 = app.Application.Create.NewXYZ(arc.Evaluate(1, true).Subtract(centerPoint).Normalize()
                            .Multiply(halfWidth)); // distance

                        // Adding the radial vectors moves the three points outward; with a radius
                        // of 10 and a halfWidth of 0.5 they lie at radius 10.5.
                        XYZ newZ1 = app.Application.Create.NewXYZ(arc.Evaluate(0, true).Add(yv1));
                        XYZ newZ2 = app.Application.Create.NewXYZ(arc.Evaluate(0.5, true).Add(mv1));
                        XYZ newZ3 = app.Application.Create.NewXYZ(arc.Evaluate(1, true).Add(zv1));

                        // The start and end points are passed first and the middle point last.
                        Curve arc1 = CreateArc(app, newZ1, newZ3, newZ2);

                        // Subtracting gives the inner points (radius 9.5 in the example above),
                        // listed from the arc's end back to its start, so arc2 is built in the
                        // opposite direction to arc1.
                        XYZ newZ4 = app.Application.Create.NewXYZ(arc.Evaluate(1, true).Subtract(zv1));
                        XYZ newZ5 = app.Application.Create.NewXYZ(arc.Evaluate(0.5, true).Subtract(mv1));
                        XYZ newZ6 = app.Application.Create.NewXYZ(arc.Evaluate(0, true).Subtract(yv1));

                        Curve arc2 = CreateArc(app, newZ4, newZ6, newZ5);

                        // As in the straight case, l1 and l2 bridge the gaps between the inner and
                        // outer arcs at the two ends of the wall.
                        Line l1 = CreateLine(app, GetEndPoint(arc2, 1), GetEndPoint(arc1, 0));
                        Line l2 = CreateLine(app, GetEndPoint(arc1, 1), GetEndPoint(arc2, 0));

                        curves.Append(l1);
                        curves.Append(arc1);
                        curves.Append(l2);
                        curves.Append(arc2);
                    }
                }
            }
            catch (Exception ex)
            {
                Log("Error", ex);
            }

            return curves;
        }

        /// <summary>
        /// Sums the lengths of a ring's lines, so an empty ring gives 0. GetRoomBounds uses this
        /// sum as its sort key.
        /// </summary>
        public static double GetRingLength(List<Line> ring)
        {
            double length = 0.0;
            foreach (Line line in ring)
            {
                length += line.Length;
            }

            return length;
        }

        /// <summary>
        /// A line is returned unchanged as a one-element list; any other curve is replaced by a
        /// polyline through its tessellation points.
        /// </summary>
        public static List<Line> GetStraightLinesFromCurve(UIApplication app, Curve c, bool isClosed)
        {
            List<Line> list = new List<Line>();

            if (c is Line)
            {
                list.Add(c as Line);
            }
            else
            {
                IList<XYZ> tesselatedPoints = c.Tessellate();

                // n tessellation points give at most n - 1 lines, each running from one point to
                // the next.
                for (int i = 1; i < tesselatedPoints.Count; i++)
                {
                    // A pair of points that cannot form a bound line is logged and skipped, so the
                    // result can have a gap where that segment would be.
                    try
                    {
                        list.Add(app.Application.Create.NewLineBound(tesselatedPoints[i - 1], tesselatedPoints[i]));
                    }
                    catch (Exception ex)
                    {
                        Log("Error", ex);
                    }
                }
            }

            return list;
        }

        /// <summary>
        /// Turns each boundary loop of a room into a ring of straight lines and returns the rings
        /// ordered by total length, longest first.
        /// </summary>
        public static List<List<Line>> GetRoomBounds(UIApplication app, Room room, SpatialElementBoundaryOptions options,
            bool tesselate)
        {
            List<List<Line>> result = new List<List<Line>>();
            IList<IList<BoundarySegment>> roomBoundaries = room.GetBoundarySegments(options);

            if (roomBoundaries != null)
            {
                int j = 0;
                foreach (var boundarySegments in roomBoundaries)
                {
                    j++;
                    List<Line> lineRing = new List<Line>();

                    foreach (var boundarySegment in boundarySegments)
                    {
                        Curve curve = GetBoundCurve(boundarySegment);
                        Line line = curve as Line;

                        // Straight segments are kept as they are. Curved ones are tessellated only
                        // when tesselate is true, and are otherwise left out of the ring.
                        if (line != null)
                        {
                            lineRing.Add(line);
                        }
                        else if (tesselate)
                        {
                            lineRing.AddRange(GetStraightLinesFromCurve(app, curve, false));
                        }
                    }

                    // A ring is added even if it ends up empty.
                    result.Add(lineRing);
                }
            }

            // Sorting by descending length puts the longest ring first; rings of length 40 and 12
            // come out as 40, 12. GetRoomBoundaryImage relies on this order and treats index 0 as
            // the outer boundary.
            result.Sort(delegate(List<Line> f1, List<Line> f2)
            {
                return GetRingLength(f2).CompareTo(GetRingLength(f1));
            });
            return result;
        }

        /// <summary>
        /// Lays image2 over image1 on a new bitmap. The result always has image1's size, so any
        /// part of image2 beyond it is clipped.
        /// </summary>
        public static System.Drawing.Image GetCombinedImage(System.Drawing.Image image1, System.Drawing.Image image2)
        {
            // a holder for the result
            System.Drawing.Bitmap result =
                new System.Drawing.Bitmap(image1.Width, image1.Height);

            // use a graphics object to draw the two images onto the new bitmap
            System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(result);
            // Clearing to transparent keeps pixels that neither image covers see-through.
            g.Clear(System.Drawing.Color.Transparent);

            // draw the images into the target bitmap
            g.DrawImage(image1, 0, 0, image1.Width, image1.Height);
            // Drawn second, image2 covers image1 wherever its pixels are opaque.
            g.DrawImage(image2, 0, 0, image2.Width, image2.Height);

            // clean up
            g.Dispose();

            return result;
        }

        /// <summary>
        /// Renders the boundaries of the given rooms into a width by height bitmap whose extent
        /// corresponds to the model range min to max. Each room is filled in half-transparent red
        /// and each ring is outlined in solid red.
        /// </summary>
        public static System.Drawing.Image GetRoomBoundaryImage(UIApplication app, List<Room> rooms, int width,
            int height, XYZ min, XYZ max)
        {
            // Finish places boundaries at the wall finish faces; the room filters elsewhere in
            // this class use the same settings.
            SpatialElementBoundaryOptions options = new SpatialElementBoundaryOptions();
            options.SpatialElementBoundaryLocation = SpatialElementBoundaryLocation.Finish;
            options.StoreFreeBoundaryFaces = true;
            List<List<List<Line>>> globalLines = new List<List<List<Line>>>();

            foreach (Room room in rooms)
            {
                List<List<Line>> lines = GetRoomBounds(app, room, options, true);

                globalLines.Add(lines);
            }

            // Model coordinates become pixels as (x - min.X) / xInterval * width. With min.X 0,
            // max.X 100 and width 200, x = 25 lands at pixel 50.
            double xInterval = max.X - min.X;
            double yInterval = max.Y - min.Y;

            System.Drawing.Pen drawingPen = new System.Drawing.Pen(System.Drawing.Color.FromArgb(255, 255, 0, 0));
            drawingPen.Width = 1f;
            drawingPen.StartCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            drawingPen.EndCap = System.Drawing.Drawing2D.LineCap.NoAnchor;
            drawingPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;

            // Alpha 127 makes the fill about half transparent, so overlapping rooms stay visible.
            System.Drawing.SolidBrush drawingBrush =
                new System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(127, 255, 0, 0));

            //create a drawing surface
            System.Drawing.Bitmap bitmap = new System.Drawing.Bitmap(width, height);
            System.Drawing.Graphics drawingSurface = System.Drawing.Graphics.FromImage(bitmap);
            drawingSurface.Clear(System.Drawing.Color.Transparent);

            foreach (List<List<Line>> lines in globalLines)
            {
                //Result region of GraphicsPath that contains all other regions.
                System.Drawing.Region largerArea = null;
                List<System.Drawing.Region> otherAreas = new List<System.Drawing.Region>();

                // Only each line's start point is used here, since the fill needs just the
                // vertices of each ring; the region treats the path as a closed shape.
                for (int h = 0; h < lines.Count; h++)
                {
                    List<System.Drawing.PointF> points = new List<System.Drawing.PointF>();

                    foreach (Line line in lines[h])
                    {
                        XYZ endPoint0 = GetEndPoint(line, 0);

                        double px = (endPoint0.X - min.X) / xInterval;
                        double py = (endPoint0.Y - min.Y) / yInterval;

                        points.Add(new System.Drawing.PointF((float) (px * width), (float) (py * height)));
                    }

                    // A ring with fewer than three points cannot enclose an area, so it is left
                    // out of the fill; its lines are still drawn below.
                    if (points.Count > 2)
                    {
                        try
                        {
                            List<byte> types = new List<byte>();

                            foreach (System.Drawing.PointF p in points)
                            {
                                // Type 1 is the GDI+ path point type for a line, so the path
                                // consists of straight edges between the points.
                                types.Add(1);
                            }

                            System.Drawing.Drawing2D.GraphicsPath path =
                                new System.Drawing.Drawing2D.GraphicsPath(points.ToArray(), types.ToArray());

                            System.Drawing.Region region = new System.Drawing.Region(path);

                            // Because GetRoomBounds sorts rings longest first, ring 0 is taken as
                            // the room's outer area and the rest as islands inside it. If ring 0
                            // was skipped or failed, largerArea stays null and the room gets no
                            // fill.
                            if (h == 0)
                            {
                                largerArea = region;
                            }
                            else
                            {
                                otherAreas.Add(region);
                            }
                        }
                        catch (Exception ex)
                        {
                            Log("Error", ex);
                        }
                    }
                }

                if (largerArea != null)
                {
                    // The inner rings are merged into one region and XORed with the outer one,
                    // which removes the islands from the fill. Any part of an island that reaches
                    // outside the outer area is added to the fill instead.
                    if (otherAreas.Count > 0)
                    {
                        System.Drawing.Region totalOthersRegion = otherAreas[0];

                        for (int k = 1; k < otherAreas.Count; k++)
                        {
                            totalOthersRegion.Union(otherAreas[k]);
                        }

                        largerArea.Xor(totalOthersRegion);
                        drawingSurface.FillRegion(drawingBrush, largerArea);
                    }
                    else
                    {
                        drawingSurface.FillRegion(drawingBrush, largerArea);
                    }
                }

                // Outlines are drawn after the fill, so the red lines stay on top. Both ends of
                // every line are mapped here, so each ring's closing segment is drawn as well.
                for (int h = 0; h < lines.Count; h++)
                {
                    List<System.Drawing.PointF> points = new List<System.Drawing.PointF>();

                    foreach (Line line in lines[h])
                    {
                        XYZ endPoint0 = GetEndPoint(line, 0);
                        XYZ endPoint1 = GetEndPoint(line, 1);

                        double px0 = (endPoint0.X - min.X) / xInterval;
                        double py0 = (endPoint0.Y - min.Y) / yInterval;

                        double px1 = (endPoint1.X - min.X) / xInterval;
                        double py1 = (endPoint1.Y - min.Y) / yInterval;

                        System.Drawing.PointF p0 = new System.Drawing.PointF((float) (px0 * width),
                            (float) (py0 * height));
                        System.Drawing.PointF p1 = new System.Drawing.PointF((float) (px1 * width),
                            (float) (py1 * height));

                        drawingSurface.DrawLine(drawingPen, p0, p1);
                    }
                }
            }

            System.Drawing.Image returnImage = bitmap;
            // Rotate180FlipX amounts to a vertical flip, so pixel rows run bottom-up and the
            // model's Y axis points up in the image.
            returnImage.RotateFlip(System.Drawing.RotateFlipType.Rotate180FlipX);
            drawingSurface.Dispose();

            return returnImage;
        }

        /// <summary>
        /// Sends Ctrl+Z as keystrokes to whichever window has focus, so the undo reaches Revit only
        /// when Revit is active. SendKeys.Send returns without waiting for the keys to be
        /// processed.
        /// </summary>
        public static void RollBackTransaction()
        {
            System.Windows.Forms.SendKeys.Send("^(Z)");
        }

        /// <summary>
        /// Finds the open UI view showing the given view by comparing the integer values of their
        /// ids. Returns null when that view is not open in any window.
        /// </summary>
        public static UIView GetUIViewByView(UIApplication app, View currentView, Document doc)
        {
            UIDocument uiDoc = new UIDocument(doc);
            IList<UIView> uiviews = uiDoc.GetOpenUIViews();

            foreach (UIView uiview in uiviews)
            {
                if (uiview.ViewId.IntegerValue == currentView.Id.IntegerValue)
                {
                    return uiview;
                }
            }

            return null;
        }

        /// <summary>
        /// Sets a cut and projection line weight override of 1 in the view for every non-type
        /// element in the document, keeping the other overrides each element already had. Changing
        /// overrides needs an open transaction on the document.
        /// </summary>
        public static void SetLineStylesToZero(Document doc, View view)
        {
            FilteredElementCollector collector0 = new FilteredElementCollector(doc).WhereElementIsNotElementType();
            List<ElementId> ids = new List<ElementId>(collector0.ToElementIds());

            foreach (ElementId id in ids)
            {
                OverrideGraphicSettings ogs = view.GetElementOverrides(id);
                ogs.SetCutLineWeight(1);
                ogs.SetProjectionLineWeight(1);
                view.SetElementOverrides(id, ogs);
            }
        }

        /// <summary>
        /// Applies the same per-element override as above, limited to the ids the caller passes.
        /// </summary>
        public static void SetLineStylesToZero(Document doc, View view, ref List<ElementId> ids)
        {
            foreach (ElementId id in ids)
            {
                OverrideGraphicSettings ogs = view.GetElementOverrides(id);
                ogs.SetCutLineWeight(1);
                ogs.SetProjectionLineWeight(1);
                view.SetElementOverrides(id, ogs);
            }
        }

        /// <summary>
        /// Averages each coordinate: (0, 0, 0) and (2, 4, 6) give (1, 2, 3).
        /// </summary>
        public static XYZ GetMidPoint(UIApplication app, XYZ p1, XYZ p2)
        {
            return app.Application.Create.NewXYZ((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2, (p1.Z + p2.Z) / 2);
        }

        /// <summary>
        /// Groups view plans by the id of their generating level. A plan is kept only if its
        /// upper-cased name is exactly one of the names in check and its scale is above 200.
        /// </summary>
        public static Dictionary<int, List<ViewPlan>> GetViewPlansPerLevelDict(UIApplication app, Document doc)
        {
            List<String> check = new List<string>(new[] {"LAGEPLAN", "SITE PLAN"});
            Dictionary<int, List<ViewPlan>> viewPlanDict = new Dictionary<int, List<ViewPlan>>();

            List<ViewPlan> viewPlans = GetViewsPlans(doc);

            foreach (ViewPlan viewPlan in viewPlans)
            {
                // The name comparison is exact after upper-casing, so a name like "Site Plan 1"
                // does not match.
                if (viewPlan.GenLevel != null && viewPlan.Name != null && check.IndexOf(viewPlan.Name.ToUpper()) > -1 &&
                    viewPlan.Scale > 200)
                {
                    int levelId = viewPlan.GenLevel.Id.IntegerValue;

                    if (!viewPlanDict.ContainsKey(levelId))
                    {
                        viewPlanDict.Add(levelId, new List<ViewPlan>());
                    }

                    viewPlanDict[levelId].Add(viewPlan);
                }
            }

            foreach (KeyValuePair<int, List<ViewPlan>> pair in viewPlanDict)
            {
                // Each level's list is sorted by name length, shortest first, so "LAGEPLAN" (8
                // characters) comes before "SITE PLAN" (9). The room dictionaries below take index
                // 0 as the level's plan.
                pair.Value.Sort(delegate(ViewPlan sheet1, ViewPlan sheet2)
                {
                    return sheet1.Name.Length.CompareTo(sheet2.Name.Length);
                });
            }

            return viewPlanDict;
        }

        /// <summary>
        /// Maps the id of each level's first matching view plan to the ids of that level's placed
        /// rooms that have boundary loops. Entries without rooms stay in the result as empty lists.
        /// </summary>
        public static Dictionary<int, List<ElementId>> GetRoomsPerViewPlanDict(UIApplication app, Document doc)
        {
            Dictionary<int, List<ElementId>> viewPlanRoomDict = new Dictionary<int, List<ElementId>>();
            Dictionary<int, List<ViewPlan>> viewPlanDict = GetViewPlansPerLevelDict(app, doc);

            SpatialElementBoundaryOptions options = new SpatialElementBoundaryOptions();
            options.StoreFreeBoundaryFaces = true;
            options.SpatialElementBoundaryLocation = SpatialElementBoundaryLocation.Finish;

            foreach (KeyValuePair<int, List<ViewPlan>> pair in viewPlanDict)
            {
                if (pair.Value.Count > 0)
                {
                    Level l = GetElement(doc, new ElementId(pair.Key)) as Level;
                    List<Element> roomsByLevel = GetRoomsByLevel(doc, l);
                    int viewPlanId = pair.Value[0].Id.IntegerValue;

                    if (!viewPlanRoomDict.ContainsKey(viewPlanId))
                    {
                        viewPlanRoomDict.Add(viewPlanId, new List<ElementId>());
                    }

                    foreach (Element e in roomsByLevel)
                    {
                        Room r = e as Room;

                        // A null Location marks an unplaced room, and a room without boundary
                        // segments is not enclosed; both are left out.
                        if (r.Location != null && r.GetBoundarySegments(options).Count > 0)
                        {
                            viewPlanRoomDict[viewPlanId].Add(r.Id);
                        }
                    }
                }
            }

            return viewPlanRoomDict;
        }

        /// <summary>
        /// Works like the overload above, but takes rooms from the given list, matching each room
        /// to a level through its ROOM_LEVEL_ID parameter. View plans that end up with no rooms are
        /// dropped.
        /// </summary>
        public static Dictionary<int, List<ElementId>> GetRoomsPerViewPlanDict(UIApplication app, Document doc,
            List<Room> rooms)
        {
            Dictionary<int, List<ElementId>> viewPlanRoomDict = new Dictionary<int, List<ElementId>>();
            Dictionary<int, List<ViewPlan>> viewPlanDict = GetViewPlansPerLevelDict(app, doc);

            SpatialElementBoundaryOptions options = new SpatialElementBoundaryOptions();
            options.StoreFreeBoundaryFaces = true;
            options.SpatialElementBoundaryLocation = SpatialElementBoundaryLocation.Finish;

            foreach (KeyValuePair<int, List<ViewPlan>> pair in viewPlanDict)
            {
                if (pair.Value.Count > 0)
                {
                    Level l = GetElement(doc, new ElementId(pair.Key)) as Level;
                    int viewPlanId = pair.Value[0].Id.IntegerValue;

                    if (!viewPlanRoomDict.ContainsKey(viewPlanId))
                    {
                        viewPlanRoomDict.Add(viewPlanId, new List<ElementId>());
                    }

                    foreach (Room r in rooms)
                    {
                        if (r.get_Parameter(BuiltInParameter.ROOM_LEVEL_ID).AsElementId().IntegerValue ==
                            l.Id.IntegerValue && r.Location != null && r.GetBoundarySegments(options).Count > 0)
                        {
                            viewPlanRoomDict[viewPlanId].Add(r.Id);
                        }
                    }
                }
            }

            // Keys are collected first and removed afterwards, because a Dictionary cannot be
            // changed while it is being enumerated.
            List<int> temp = new List<int>();

            foreach (KeyValuePair<int, List<ElementId>> pair in viewPlanRoomDict)
            {
                if (pair.Value.Count == 0)
                {
                    temp.Add(pair.Key);
                }
            }

            foreach (int key in temp)
            {
                viewPlanRoomDict.Remove(key);
            }

            return viewPlanRoomDict;
        }

        /// <summary>
        /// Walks the UI Automation tree from Revit's main window down to the ribbon's thin lines
        /// button. The path goes through the application frame child window, its first direct
        /// child, the first custom control, the ribbon item control and finally the button.
        /// </summary>
        public static System.Windows.Automation.AutomationElement GetThinLinesButton(IntPtr revitHandle)
        {
            // Normal Window
            IntPtr AdImpApplicationFrame = FindWindowEx(revitHandle, IntPtr.Zero,
                "AdImpApplicationFrame", "AdImpApplicationFrame");

            IntPtr child = GetDirectChildWindows(AdImpApplicationFrame)[0];

            var parentWindow = System.Windows.Automation.AutomationElement.FromHandle(child);

            var cndTabSelector1 = new System.Windows.Automation.PropertyCondition(
                System.Windows.Automation.AutomationElement.ControlTypeProperty,
                System.Windows.Automation.ControlType.Custom);

            var hstTabSelector1 =
                parentWindow.FindFirst(System.Windows.Automation.TreeScope.Children, cndTabSelector1);

            var cndTabSelector2 = new System.Windows.Automation.PropertyCondition(
                System.Windows.Automation.AutomationElement.AutomationIdProperty, "ID_THIN_LINES_RibbonItemControl");

            var andConTabSelector2 = new System.Windows.Automation.AndCondition(cndTabSelector1, cndTabSelector2);

            // FindFirst returns null when nothing matches. A null at any step makes the following
            // FindFirst, or the caller's GetCurrentPattern, throw a NullReferenceException.
            var childElement2 =
                hstTabSelector1.FindFirst(System.Windows.Automation.TreeScope.Children, andConTabSelector2);

            var cndTabSelector3 = new System.Windows.Automation.PropertyCondition(
                System.Windows.Automation.AutomationElement.ControlTypeProperty,
                System.Windows.Automation.ControlType.Button);

            var cndTabSelector4 = new System.Windows.Automation.PropertyCondition(
                System.Windows.Automation.AutomationElement.AutomationIdProperty, "ID_THIN_LINES");

            var andConTabSelector4 = new System.Windows.Automation.AndCondition(cndTabSelector3, cndTabSelector4);

            var childElement3 =
                childElement2.FindFirst(System.Windows.Automation.TreeScope.Children, andConTabSelector4);

            return childElement3;
        }

        /// <summary>
        /// Puts the thin lines button into the requested state by toggling it only when its current
        /// state differs, so repeated calls with the same value change nothing.
        /// </summary>
        public static void SetThinLines(bool thin)
        {
            System.Windows.Automation.AutomationElement ae = GetThinLinesButton(GetMainWindowHandle(m_revit));

            System.Windows.Automation.TogglePattern btnClick =
                ae.GetCurrentPattern(System.Windows.Automation.TogglePattern.Pattern) as
                    System.Windows.Automation.TogglePattern;

            // ToggleState renders as "On", "Off" or "Indeterminate", and only "On" counts as thin
            // lines being active.
            bool currentToggleState = btnClick.Current.ToggleState.ToString().ToUpper() == "ON";

            if (currentToggleState == thin)
            {
                return;
            }

            ae.SetFocus();
            btnClick.Toggle();
        }

        /// <summary>
        /// Reads the thin lines button state the same way SetThinLines does, returning true only
        /// for the On state.
        /// </summary>
        public static bool IsThinLines()
        {
            System.Windows.Automation.AutomationElement ae = GetThinLinesButton(GetMainWindowHandle(m_revit));

            System.Windows.Automation.TogglePattern btnClick =
                ae.GetCurrentPattern(System.Windows.Automation.TogglePattern.Pattern) as
                    System.Windows.Automation.TogglePattern;

            return btnClick.Current.ToggleState.ToString().ToUpper() == "ON";
        }

        /// <summary>
        /// Collects the rooms in the document that are placed and have at least one boundary loop
        /// measured at the finish faces.
        /// </summary>
        public static List<Room> GetRooms(Document doc, bool getAlsoVirtualRooms)
        {
            SpatialElementBoundaryOptions options = new SpatialElementBoundaryOptions();
            options.StoreFreeBoundaryFaces = true;
            options.SpatialElementBoundaryLocation = SpatialElementBoundaryLocation.Finish;

            List<Room> rooms = new List<Room>();
            List<Element> roomElements = new List<Element>();

            FilteredElementCollector roomCollector = new FilteredElementCollector(doc);
            roomCollector.OfClass(GetEquivalentType(typeof(Room)));
            roomElements.AddRange(roomCollector.ToElements());

            foreach (Element e in roomElements)
            {
                Room r = e as Room;

                if (r != null && r.Location != null && r.GetBoundarySegments(options).Count > 0)
                {
                    rooms.Add(r);
                }
            }

            return rooms;
        }

        /// <summary>
        /// Copies the items of a geometry element that are GeometryObjects into a list, one level
        /// deep. Nested geometry instances are added as single objects and are not expanded.
        /// </summary>
        public static List<GeometryObject> GetInstanceGeometry(GeometryElement geoElement)
        {
            List<GeometryObject> instanceGeometry = new List<GeometryObject>();

            IEnumerator geoObjects = geoElement.GetEnumerator();

            if (geoObjects != null)
            {
                while (geoObjects.MoveNext())
                {
                    object geoObject = geoObjects.Current;

                    if (geoObject is GeometryObject)
                    {
                        instanceGeometry.Add(geoObject as GeometryObject);
                    }
                }
            }

            return instanceGeometry;
        }
    }
}
