/*
 * Decides whether an element counts as visible in a plan view by comparing its bounding boxes with
 * the view's generating level, and can also return the box center and outline. A separate path
 * moves a text note until one of its edges or its midline meets a given curve. Both visibility
 * methods first gate on FitsDesignOptionAnyWay and isAbstract. They then accept an element when
 * the level elevation lies inside its 3D box, inside its plan-view box for rooms, spaces and
 * areas, or when GetLevelIdAnyWay resolves to the view's level id. Align builds reference lines
 * around the note and projects them with GetProjectedPoint, which intersects straight curves
 * through GetTriangleFromLine and GetIntersectionPoint. Align changes a parameter, regenerates and
 * moves the note, so it needs an open Revit transaction.
 */
#region Namespaces

using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.DB.Events;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Events;
using System.Windows.Media;
using log4net;
using Size = System.Windows.Size;
using Autodesk.Revit.DB.Plumbing;
using Autodesk.Revit.DB.Electrical;
using Autodesk.Revit.UI.Selection;
using Autodesk.Revit.DB.Mechanical;
using Document = Autodesk.Revit.DB.Document;

#endregion

namespace RevitTCPServerPlugin
{
    /// <summary>
    /// The main class. implements interface IExternalApplication
    /// </summary>
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        /// <summary>
        /// Returns true only when one of the level tests below succeeds for a plan view. Every
        /// other path, including non-plan views, elements failing the design-option or abstract
        /// checks, and missing boxes or levels, yields false.
        /// </summary>
        public static bool IsVisiblePerBoundingBox(UIApplication app, Element element, Autodesk.Revit.DB.View currentView, View3D v3d, ref List<Autodesk.Revit.DB.Phase> phases)
        {

            if (FitsDesignOptionAnyWay(element))
            {
                if (currentView is Autodesk.Revit.DB.ViewPlan)
                {
                    ViewPlan viewPlan = (Autodesk.Revit.DB.ViewPlan)currentView;
                    int id = viewPlan.Id.IntegerValue;
                    if (isAbstract(element))
                        return false;
                    // The box is taken in the plan view's context and can be null, for example
                    // when the element has no geometry there.
                    BoundingBoxXYZ bounding = element.get_BoundingBox(viewPlan);
                    if (bounding != null)
                    {
                        XYZ center = GetCenter(app, bounding);
                        double h = bounding.Max.Z - bounding.Min.Z;
                        double w = bounding.Max.X - bounding.Min.X;
                        double d = bounding.Max.Y - bounding.Min.Y;

                        XYZ startingPoint = app.Application.Create.NewXYZ(bounding.Min);
                        XYZ endpoint = app.Application.Create.NewXYZ(bounding.Max);
                        // Corners are offset from Min along the view's up and right directions by
                        // the box's Y and X extents. In an unrotated plan these run along world Y
                        // and X.
                        XYZ bY = startingPoint.Add(viewPlan.UpDirection.Normalize().Multiply(d));
                        XYZ bX = startingPoint.Add(viewPlan.RightDirection.Normalize().Multiply(w));

                        ViewPlan viewPlan2 = viewPlan;

                        double origZoomX = 1;
                        // The level tests need a 3D view and a plan with a generating level;
                        // without them the element is judged only by the flat-box checks below.
                        if (v3d != null && viewPlan2 != null && viewPlan2.GenLevel != null)
                        {

                            double lev = viewPlan2.GenLevel.Elevation;


                            BoundingBoxXYZ boundingThreeD = element.get_BoundingBox(v3d);
                            if (boundingThreeD != null)
                            {
                                // Half-open interval test. With a level at 10 and a 3D box
                                // spanning Z 10 to 20 the element is visible, but a level at
                                // exactly 20 falls to the later tests.
                                if (lev >= boundingThreeD.Min.Z && lev < boundingThreeD.Max.Z)
                                    return true;

                                // Rooms, spaces and areas are tested against the plan-view box
                                // instead of the 3D box, but only when a 3D box exists.
                                Autodesk.Revit.DB.Architecture.Room r = element as Autodesk.Revit.DB.Architecture.Room;
                                if (r != null && (lev >= bounding.Min.Z && lev < bounding.Max.Z))
                                    return true;

                                Autodesk.Revit.DB.Mechanical.Space s = element as Autodesk.Revit.DB.Mechanical.Space;
                                if (s != null && (lev >= bounding.Min.Z && lev < bounding.Max.Z))
                                    return true;

                                Area a = element as Area;
                                if (a != null && (lev >= bounding.Min.Z && lev < bounding.Max.Z))
                                    return true;

                                // The level id is compared as an integer; phases is passed by ref
                                // so GetLevelIdAnyWay can use or fill the caller's phase list.
                                if (GetLevelIdAnyWay(app, element, ref phases) == viewPlan.GenLevel.Id.IntegerValue)
                                    return true;
                            }
                        }

                        // Boxes with X or Y extent under 0.001 are rejected here; all remaining
                        // cases also reach the final false.
                        if (isAlmostEqual(w, 0, 0.001))
                            return false;

                        if (isAlmostEqual(d, 0, 0.001))
                            return false;
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Applies the same tests as IsVisiblePerBoundingBox to any view type and returns the box
        /// center instead of true. It also reports the box outline through bounds.
        /// </summary>
        public static XYZ GetCenterIfIsVisiblePerBoundingBox(UIApplication app, Element element, Autodesk.Revit.DB.View view, out List<Line> bounds, View3D v3d, ref List<Autodesk.Revit.DB.Phase> phases)
        {
            // bounds is assigned before any early return, so callers always get a list; it stays
            // empty when the gate fails or the box is null.
            bounds = new List<Line>();
            if (FitsDesignOptionAnyWay(element))
            {
                int id = view.Id.IntegerValue;
                if (isAbstract(element))
                    return null;
                BoundingBoxXYZ bounding = element.get_BoundingBox(view);
                if (bounding != null)
                {
                    XYZ center = GetCenter(app, bounding);
                    double h = bounding.Max.Z - bounding.Min.Z;
                    double w = bounding.Max.X - bounding.Min.X;
                    double d = bounding.Max.Y - bounding.Min.Y;

                    XYZ startingPoint = app.Application.Create.NewXYZ(bounding.Min);
                    XYZ endpoint = app.Application.Create.NewXYZ(bounding.Max);
                    // Example: Min (0,0,0), Max (4,2,3), up (0,1,0), right (1,0,0) gives bY
                    // (0,2,0) and bX (4,0,0). The outline is then
                    // (0,0,0)→(0,2,0)→(4,2,3)→(4,0,0)→back to Min.
                    XYZ bY = startingPoint.Add(view.UpDirection.Normalize().Multiply(d));
                    XYZ bX = startingPoint.Add(view.RightDirection.Normalize().Multiply(w));
                    bounds.Add(CreateLine(app, startingPoint, bY));
                    bounds.Add(CreateLine(app, bY, endpoint));
                    bounds.Add(CreateLine(app, endpoint, bX));
                    bounds.Add(CreateLine(app, bX, startingPoint));

                    // For non-plan views viewPlan is null, so the level tests are skipped and the
                    // method returns null, though bounds is still filled.
                    ViewPlan viewPlan = view as ViewPlan;

                    double origZoomX = 1;
                    if (v3d != null && viewPlan != null && viewPlan.GenLevel != null)
                    {

                        double lev = viewPlan.GenLevel.Elevation;


                        // The 3D box decides the general case; the view-specific box is used only
                        // for rooms, spaces and areas below.
                        BoundingBoxXYZ boundingThreeD = element.get_BoundingBox(v3d);
                        if (boundingThreeD != null)
                        {
                            if (lev >= boundingThreeD.Min.Z && lev < boundingThreeD.Max.Z)
                                return center;

                            Autodesk.Revit.DB.Architecture.Room r = element as Autodesk.Revit.DB.Architecture.Room;
                            if (r != null && (lev >= bounding.Min.Z && lev < bounding.Max.Z))
                                return center;

                            Autodesk.Revit.DB.Mechanical.Space s = element as Autodesk.Revit.DB.Mechanical.Space;
                            if (s != null && (lev >= bounding.Min.Z && lev < bounding.Max.Z))
                                return center;

                            Area a = element as Area;
                            if (a != null && (lev >= bounding.Min.Z && lev < bounding.Max.Z))
                                return center;

                            if (GetLevelIdAnyWay(app, element, ref phases) == viewPlan.GenLevel.Id.IntegerValue)
                                return center;
                        }
                    }



                    if (isAlmostEqual(w, 0, 0.001))
                        return null;

                    if (isAlmostEqual(d, 0, 0.001))
                        return null;
                }
            }
            return null;
        }

        /// <summary>
        /// Builds a large triangle lying in the plane spanned by the line and the view direction,
        /// so a ray can later be intersected with that plane. Sizes scale with twice the line
        /// length. Example: line (0,0,0)→(5,0,0) with viewDir (0,0,1) gives newPoint (0,0,10),
        /// lowerPoint (0,0,-10) and p0 (10,0,-10), all in the plane y=0 that holds the line.
        /// </summary>
        public static Triangle GetTriangleFromLine(UIApplication app, Line lineToProjectOn, XYZ viewDir)
        {
            double dist = lineToProjectOn.Length;

            XYZ startPoint = lineToProjectOn.get_EndPoint(0);
            XYZ endPoint = lineToProjectOn.get_EndPoint(1);
            XYZ lineDir = app.Application.Create.NewXYZ(endPoint.Subtract(startPoint).Normalize());
            var newPoint = app.Application.Create.NewXYZ(startPoint.Add(viewDir.Multiply(dist * 2)));

            var lowerPoint = app.Application.Create.NewXYZ(startPoint.Subtract(viewDir.Multiply(dist * 2)));

            var p0 = app.Application.Create.NewXYZ(lowerPoint.Add(lineDir.Multiply(dist * 2)));
            var p1 = newPoint;
            var p2 = lowerPoint;


            // Arguments are passed as newPoint, the offset point, lowerPoint; Triangle's use of
            // this order decides which vertex is its base.
            return new Triangle(app, p1, p0, p2);
        }

        /// <summary>
        /// Intersects the given line with the plane of the triangle and returns
        /// the point built from the resulting barycentric coordinates.
        /// </summary>
        /// <param name="ray">
        /// the line to intersect
        /// </param>
        /// <param name="triangle">
        /// the triangle spanning the plane
        /// </param>
        /// <returns>
        /// The intersection point, or null on error
        /// </returns> 
        public static XYZ GetIntersectionPoint(UIApplication app, Line ray, Triangle triangle)
        {
            // Reading an endpoint first catches rays without endpoints, such as unbound lines; the
            // error is logged and null returned.
            try
            {
                ray.get_EndPoint(0);
            }
            catch (Exception e)
            {
                Log("Error", e);
                return null;
            }
            try
            {
                // Barycentric ray–triangle test in the manner of Möller–Trumbore, with edges taken
                // from p0 and the ray direction taken as endpoint 0 minus endpoint 1.
                var edge1 = triangle.p1.Subtract(triangle.p0);
                var edge2 = triangle.p2.Subtract(triangle.p0);

                var pvec = ray.get_EndPoint(0).Subtract(ray.get_EndPoint(1)).CrossProduct(edge2);
                if (ray.get_EndPoint(1).Z < ray.get_EndPoint(0).Z)
                    pvec = ray.get_EndPoint(0).Subtract(ray.get_EndPoint(1)).CrossProduct(edge2);
                // det is the triple product of the edges and the ray direction. It is zero when
                // the ray runs parallel to the triangle's plane; values are narrowed to float from
                // here on.
                var det = (float)edge1.DotProduct(pvec);

                var invDet = 1 / det;
                var tvec = ray.get_EndPoint(0) - triangle.p0;
                // u and v are the barycentric weights of the hit; the ray parameter is not
                // computed, so the returned point comes only from Triangle.FromBarycenter(u, v).
                var u = (float)(tvec.DotProduct(pvec) * invDet);
                var qvec = tvec.CrossProduct(edge1);

                var v = (float)ray.get_EndPoint(0).Subtract(ray.get_EndPoint(1)).DotProduct(qvec) * invDet;
                var t = triangle.FromBarycenter(u, v);

                return t;
            }
            catch (Exception e)
            {
                Log("Error", e);
                return null;

            }
        }

        /// <summary>
        /// Get the intersection point of line c and a line that is drawn from the given point 
        /// with the same direction as the pipe, wall etc.
        /// The intersection-point is then the result of the projection of the given point onto
        /// the line c.
        /// The algorithm takes the different types of curves into account
        /// </summary>
        /// <returns></returns>
        public static XYZ GetProjectedPoint(UIApplication app, XYZ point, Line straigtLine, Curve c)
        {
            // The direction from ActiveGraphicalView replaces the one read from ActiveView just
            // before and defines the projection plane.
            var viewDir = app.ActiveUIDocument.ActiveView.ViewDirection;
            viewDir = app.ActiveUIDocument.ActiveGraphicalView.ViewDirection;
            // Straight curves are handled by intersecting straigtLine with the plane of the curve
            // and the view direction; point is used only by the Curve.Project branch for other
            // curve types.
            if (c is Line lineToProjectOn)
            {
                var tri = GetTriangleFromLine(app, c as Line, viewDir);
                var point11 = GetIntersectionPoint(app, straigtLine, tri);
                // A failed intersection returns null without trying Curve.Project.
                if (point11 != null)
                    return point11;
            }
            else
            {
                var pr = c.Project(point);
                if (pr != null)
                    return pr.XYZPoint;
            }
            return null;
        }



        /// <summary>
        /// Moves a TextNote so that it is aligned, horizontally or vertically, to the given line.
        /// </summary>
        public static void Align(UIApplication app, TextNote textNote, ref Curve elongatedLine, bool adjustInnerAlignment, bool isHorizontalAlignment)
        {
            // Works on the active graphical view; the document is used for Regenerate and
            // MoveElement.
            Document doc = app.ActiveUIDocument.Document;
            Autodesk.Revit.DB.View view = app.ActiveUIDocument.ActiveView;
            view = app.ActiveUIDocument.ActiveGraphicalView;


            XYZ c = textNote.Coord;
            // Box and center are measured before any parameter change below, while c is re-read
            // after it.
            var box = textNote.get_BoundingBox(view);
            var center = GetCenter(app, box);
            var bDir = textNote.BaseDirection;
            var uDir = textNote.UpDirection;

            // Reads the note's vertical alignment as a raw integer code.
            var direction = GetParameterByName(textNote, BuiltInParameter.TEXT_ALIGN_VERT).AsInteger();


            bool backToOriginal = true;
            // Codes 64 and 256 are kept as they are. Any other code is set to 64 and the document
            // regenerated, so Coord reflects the new placement, and the flag later writes 128
            // back.
            if (direction == 64 || direction == 256)
                backToOriginal = false;
            else
            {
                GetParameterByName(textNote, BuiltInParameter.TEXT_ALIGN_VERT).Set(64);
                // short Update of Revit in order to actually change the position of the text
                app.ActiveUIDocument.Document.Regenerate();
                c = textNote.Coord;
            }


            // Vector from Textcoordinates to Bounding Box center
            var directionHelper = app.Application.Create.NewXYZ(center.Subtract(c));



            // originalP1 mirrors c through the box center, giving the opposite corner. Example: c
            // (0,0), center (2,1) gives (4,2).
            var originalP1 = app.Application.Create.NewXYZ(c.Add(directionHelper.Multiply(2)));
            var p1 = app.Application.Create.NewXYZ(c);
            // Lines through c along the base direction and through the opposite corner along the
            // up direction are made long, ten note widths each way, so they cross inside the box.
            var p2 = app.Application.Create.NewXYZ(c.Add(bDir.Multiply(textNote.Width * 10)));
            var p3 = app.Application.Create.NewXYZ(originalP1.Add(uDir.Multiply(textNote.Width * 10)));
            var p4 = app.Application.Create.NewXYZ(c.Subtract(bDir.Multiply(textNote.Width * 10)));
            var p5 = app.Application.Create.NewXYZ(originalP1.Subtract(uDir.Multiply(textNote.Width * 10)));

            var line4 = app.Application.Create.NewLineBound(p4, p2);
            var line5 = app.Application.Create.NewLineBound(p5, p3);

            // With base (1,0) and up (0,1) in the example, line4 is y=0 and line5 is x=4, so the
            // expected crossing is the third corner (4,0).
            var results = GetInnerIntersectionResults(line4, line5);


            // correct the inner alignment
            bool innerAlignmentDetected = true;
            // When no crossing is found the note is neither moved nor has its alignment code
            // written back.
            if (results.Count > 0)
            {
                p1 = c;
                var p22 = results[0];
                var directionHelper2 = app.Application.Create.NewXYZ(center.Subtract(p22));
                // Mirroring the third corner through the center gives the fourth, (0,2) in the
                // example. The box corners are then c, p22, originalP21 and originalP12 going
                // around.
                var originalP12 = app.Application.Create.NewXYZ(p22.Add(directionHelper2.Multiply(2)));
                var originalP21 = originalP1;
                p3 = originalP21;

                // In the example line1 is the left edge, line2 the bottom, line3 the right edge
                // and line10 the top.
                var line1 = app.Application.Create.NewLineBound(originalP12, p1);
                var line2 = app.Application.Create.NewLineBound(p1, p22);
                var line3 = app.Application.Create.NewLineBound(p22, originalP21);

                var line10 = app.Application.Create.NewLineBound(originalP21, originalP12);

                // align the inner alignment
                if (isHorizontalAlignment)
                {
                    // Horizontal mode uses the bottom edge (l0), the horizontal midline through
                    // the side midpoints (1 and 3 high, in the example (0,1) to (4,1)) as l1, and
                    // the top edge as l2.
                    var cross = line1.Evaluate(0.5, true);
                    var cross2 = line3.Evaluate(0.5, true);

                    var l0 = app.Application.Create.NewLineBound(p1, p22);
                    var l1 = app.Application.Create.NewLineBound(cross, cross2);
                    var l2 = app.Application.Create.NewLineBound(originalP12, originalP21);

                    // Each reference line is lengthened with GetElongatedLine so its ray surely
                    // reaches the target curve.
                    var l00 = (GetElongatedLine(app, 1000, l0) as Line);
                    var l11 = (GetElongatedLine(app, 1000, l1) as Line);
                    var l22 = (GetElongatedLine(app, 1000, l2) as Line);



                    var projPoint = GetProjectedPoint(app, l00.Evaluate(0.5, true), l00, elongatedLine);
                    var projPoint2 = GetProjectedPoint(app, l11.Evaluate(0.5, true), l11, elongatedLine);
                    var projPoint3 = GetProjectedPoint(app, l22.Evaluate(0.5, true), l22, elongatedLine);

                    if (projPoint != null && projPoint2 != null && projPoint3 != null)
                    {
                        // dist1 and dist2 measure how far the bottom and top edge midpoints lie
                        // from their projections on the curve, choosing which reference line to
                        // snap.
                        var dist1 = projPoint.DistanceTo(l0.Evaluate(0.5, true));
                        var dist2 = projPoint3.DistanceTo(l2.Evaluate(0.5, true));
                        // When both edges are equally far, within 0.0001, the midline is snapped
                        // instead.
                        if (isAlmostEqual(dist1, dist2, 0.0001))
                        {
                            var points = new List<XYZ>();
                            points.Add(cross);
                            points.Add(cross2);
                            var nearestPoint = GetNearestPoint(app, ref points, projPoint2);
                            var direct = app.Application.Create.NewXYZ(projPoint2.Subtract(nearestPoint));
                            // The note moves by the vector from the pair point GetNearestPoint
                            // chooses to the projected point, so that point lands on the curve.
                            ElementTransformUtils.MoveElement(doc, textNote.Id, direct);
                        }
                        else if (dist1 < dist2)
                        {
                            var points = new List<XYZ>();
                            points.Add(p1);
                            points.Add(p22);
                            var nearestPoint = GetNearestPoint(app, ref points, projPoint);
                            var direct = app.Application.Create.NewXYZ(projPoint.Subtract(nearestPoint));
                            ElementTransformUtils.MoveElement(doc, textNote.Id, direct);
                        }
                        else
                        {
                            // Otherwise the top edge is snapped through its corners.
                            var points = new List<XYZ>();

                            points.Add(originalP12);
                            points.Add(originalP21);
                            var nearestPoint = GetNearestPoint(app, ref points, projPoint3);
                            var direct = app.Application.Create.NewXYZ(projPoint3.Subtract(nearestPoint));
                            ElementTransformUtils.MoveElement(doc, textNote.Id, direct);
                        }
                    }
                }
                else // vertical alignment
                {
                    // Vertical mode mirrors the horizontal case: midpoints of top and bottom,
                    // (2,2) and (2,0) in the example, form a vertical midline. The left and right
                    // edges are l0 and l2.
                    var cross = line10.Evaluate(0.5, true);
                    var cross2 = line2.Evaluate(0.5, true);

                    var l0 = app.Application.Create.NewLineBound(originalP12, p1);
                    var l1 = app.Application.Create.NewLineBound(cross, cross2);
                    var l2 = app.Application.Create.NewLineBound(originalP21, p22);

                    var l00 = (GetElongatedLine(app, 1000, l0) as Line);
                    var l11 = (GetElongatedLine(app, 1000, l1) as Line);
                    var l22 = (GetElongatedLine(app, 1000, l2) as Line);



                    var projPoint = GetProjectedPoint(app, l00.Evaluate(0.5, true), l00, elongatedLine);
                    var projPoint2 = GetProjectedPoint(app, l11.Evaluate(0.5, true), l11, elongatedLine);
                    var projPoint3 = GetProjectedPoint(app, l22.Evaluate(0.5, true), l22, elongatedLine);

                    if (projPoint != null && projPoint2 != null && projPoint3 != null)
                    {
                        var dist1 = projPoint.DistanceTo(l0.Evaluate(0.5, true));
                        var dist2 = projPoint3.DistanceTo(l2.Evaluate(0.5, true));
                        // Equal left and right distances snap the vertical midline; otherwise the
                        // nearer side edge is snapped.
                        if (isAlmostEqual(dist1, dist2, 0.0001))
                        {
                            var points = new List<XYZ>();
                            points.Add(cross);
                            points.Add(cross2);
                            var nearestPoint = GetNearestPoint(app, ref points, projPoint2);
                            var direct = app.Application.Create.NewXYZ(projPoint2.Subtract(nearestPoint));
                            ElementTransformUtils.MoveElement(doc, textNote.Id, direct);
                        }
                        else if (dist1 < dist2)
                        {
                            var points = new List<XYZ>();
                            points.Add(originalP12);
                            points.Add(p1);
                            var nearestPoint = GetNearestPoint(app, ref points, projPoint);
                            var direct = app.Application.Create.NewXYZ(projPoint.Subtract(nearestPoint));
                            ElementTransformUtils.MoveElement(doc, textNote.Id, direct);
                        }
                        else
                        {
                            var points = new List<XYZ>();

                            points.Add(originalP21);
                            points.Add(p22);
                            var nearestPoint = GetNearestPoint(app, ref points, projPoint3);
                            var direct = app.Application.Create.NewXYZ(projPoint3.Subtract(nearestPoint));
                            ElementTransformUtils.MoveElement(doc, textNote.Id, direct);
                        }
                    }
                }

                // Writes code 128 only when the alignment code was changed above, not the code
                // read at the start.
                if (backToOriginal)
                {
                    GetParameterByName(textNote, BuiltInParameter.TEXT_ALIGN_VERT).Set(128);

                }
            }

        }
    }
}
