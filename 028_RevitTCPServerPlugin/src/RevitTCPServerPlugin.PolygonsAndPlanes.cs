/*
 * Geometry helpers for Revit rooms, walls and planar regions, all static and working through the
 * Revit API and the other helpers of this partial class (CreateLine, CreateArc, IsInside,
 * GetIntersectionResults and others). One group tests where a point lies against a curved wall,
 * merges a hole loop into an outer loop with two bridging lines, and cuts one triangle at a time
 * off a polygon. Another builds centres, midpoints, projections and planes from points or planar
 * faces, then uses them to find the faces of a solid that lie on a given face's plane. The rest
 * reads a room's outer boundary, rotates or simplifies curve rings, and extrudes thin solids from
 * curves. No state is shared between calls.
 */
using System;
using Autodesk.Revit.UI;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using System.IO;
using System.Linq;
using Autodesk.Revit.DB.Events;
using System.Collections.Generic;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {




        /*--------------------------------------POINT GEOMETRY-------------------------*/

        //Returns true if a point is either inside the arc or within a distance of 100 horizontally of its midpoint (used only for curved walls)
        public static bool isInRightArea(UIApplication app, Arc arc, XYZ point, bool ignorePointElevation = true)
        {
            var offset = 100; //max room width for height calculation

            var arcRadius = arc.Radius;

            // Normalized parameters 0, 0.5 and 1 give the start, the midpoint along the arc and
            // the end of the arc.
            var arcStart = arc.Evaluate(0, true);
            var arcMiddle = arc.Evaluate(0.5, true);
            var arcEnd = arc.Evaluate(1, true);

            if (ignorePointElevation)
            {
                // The point is moved to the arc's mid elevation, so the region test below only
                // compares horizontal position and a point above or below the arc is judged by
                // where it sits in plan.
                point = app.Application.Create.NewXYZ(point.X, point.Y, arcMiddle.Z);
            }
            var region = new CurveArray();
            // ComputeDerivatives returns a Transform whose BasisX is the first derivative, so
            // after normalizing these are unit tangents at the start, the middle and the end.
            var arcDerivative1 = arc.ComputeDerivatives(0, true);
            var arcDerivative2 = arc.ComputeDerivatives(0.5, true);
            var arcDerivative3 = arc.ComputeDerivatives(1, true);
            var vectorArcStart = app.Application.Create.NewXYZ(arcDerivative1.BasisX.Normalize());
            var vectorArcMiddle = app.Application.Create.NewXYZ(arcDerivative2.BasisX.Normalize());
            // The end tangent is negated so that it points back along the arc, away from the end,
            // just as the start tangent points away from the start.
            var vectorArcEnd = app.Application.Create.NewXYZ(arcDerivative3.BasisX.Negate().Normalize());

            // Each tangent gets a side direction from FindRightDirection and FindLeftDirection;
            // the offsets below push the arc's three points 100 feet out along these directions.
            var vectorRightOfStart = FindRightDirection(app, vectorArcStart);
            var vectorLeftOfStart = FindLeftDirection(app, vectorArcStart);
            var vectorRightOfMiddle = FindRightDirection(app, vectorArcMiddle);
            var vectorLeftOfMiddle = FindLeftDirection(app, vectorArcMiddle);
            var vectorRightOfEnd = FindRightDirection(app, vectorArcEnd);
            var vectorLeftOfEnd = FindLeftDirection(app, vectorArcEnd);

            var ARCSTART_MOVED_RIGHT = arcStart.Add(vectorRightOfStart.Multiply(offset));
            var ARCSTART_MOVED_LEFT = arcStart.Add(vectorLeftOfStart.Multiply(offset));
            var ARCMIDDLE_MOVED_RIGHT = arcMiddle.Add(vectorRightOfMiddle.Multiply(offset));
            var ARCMIDDLE_MOVED_LEFT = arcMiddle.Add(vectorLeftOfMiddle.Multiply(offset));
            // Right and left are swapped at the end because vectorArcEnd was reversed; taking the
            // left side of the reversed tangent puts the end offset on the same side of the arc as
            // the start and middle offsets.
            var ARCEND_MOVED_RIGHT = arcEnd.Add(vectorLeftOfEnd.Multiply(offset));
            var ARCEND_MOVED_LEFT = arcEnd.Add(vectorRightOfEnd.Multiply(offset));

            // Points one radius out along the start and end tangents; with a radius of 5 feet,
            // ARCSTART_MOVED_TO_RADIUS lies 5 feet from arcStart along the start tangent.
            var ARCSTART_MOVED_TO_RADIUS = arcStart.Add(vectorArcStart.Multiply(arcRadius));
            var ARCEND_MOVED_TO_RADIUS = arcEnd.Add(vectorArcEnd.Multiply(arcRadius));


            var lineFromArcStartToArc = CreateLine(app, arcStart, ARCSTART_MOVED_TO_RADIUS);
            var lineFromArcEndToArc = CreateLine(app, ARCEND_MOVED_TO_RADIUS, arcEnd);

            // These three curves run from the end tangent point to arcEnd, along the arc, then out
            // to the start tangent point. The branch below closes the loop through the offset arc,
            // so the curves must be appended in this order to form one continuous boundary.
            region.Append(lineFromArcEndToArc);
            region.Append(arc);
            region.Append(lineFromArcStartToArc);

            // Right curve
            if (isRightCurve(app, arc))
            {
                var arcStart_to_arcMiddle = CreateLine(app, ARCSTART_MOVED_TO_RADIUS, ARCSTART_MOVED_RIGHT);
                var arcMiddle_to_arcEnd = CreateArc(app, ARCSTART_MOVED_RIGHT, ARCMIDDLE_MOVED_RIGHT, ARCEND_MOVED_RIGHT);
                var arcEnd_to_arc = CreateLine(app, ARCEND_MOVED_RIGHT, ARCEND_MOVED_TO_RADIUS);

                region.Append(arcStart_to_arcMiddle);
                region.Append(arcMiddle_to_arcEnd);
                region.Append(arcEnd_to_arc);

                return !IsInside(app, point, region);
            }

            //Left curve
            var arcStart_to_arcMiddle_1 = CreateLine(app, ARCSTART_MOVED_TO_RADIUS, ARCSTART_MOVED_LEFT);
            var arcMiddle_to_arcEnd_1 = CreateArc(app, ARCSTART_MOVED_LEFT, ARCMIDDLE_MOVED_LEFT, ARCEND_MOVED_LEFT);
            var arcEnd_to_arc_1 = CreateLine(app, ARCEND_MOVED_LEFT, ARCEND_MOVED_TO_RADIUS);

            region.Append(arcStart_to_arcMiddle_1);
            region.Append(arcMiddle_to_arcEnd_1);
            region.Append(arcEnd_to_arc_1);
            return IsInside(app, point, region);
        }


        //For arrayed regions (plinth)
        public static CurveArray GetFusionedPolygon(UIApplication app, CurveArray currentPolygon, CurveArray hole)
        {
            // distanceToMove is the tolerance for matching curve ends to the touching line's
            // endpoints; offsetBehind is how far, in feet, a matching curve is pulled back from
            // that endpoint.
            var distanceToMove = 0.00001; //in feet (3.0480060973E-06)
            var offsetBehind = 0.05; //in feet (fine result with 0.004)
            var polygon = new CurveArray();
            // The nearest line between the loop and the hole supplies ptA and ptB. Curves meeting
            // either point are cut back so that a gap opens where the two bridging lines will
            // attach.
            var touchingLine = GetNearestLine(app, currentPolygon, hole);
            var ptA = GetEndPoint(touchingLine, 0);
            var ptB = GetEndPoint(touchingLine, 1);
            var pointsA = new List<XYZ>();
            var pointsB = new List<XYZ>();
            // Each curve whose end lies on ptA or ptB is replaced by a straight line that stops
            // offsetBehind short of that point, using the normalized parameter 1 - 0.05 / length.
            // For a 2 foot line this is 0.975, a point 0.05 feet before the end. All other curves
            // are copied unchanged.
            foreach (Curve item in currentPolygon) // shorten line a little and move point a little backwards (one curve will be disregarded)
            {
                bool hasBeenAdded = true;
                if (isAlmostEqualIn3D(((Curve)item).Evaluate(1, true), ptA, distanceToMove))
                {
                    // The cut end is kept in pointsA; ContainsCirca stops near-duplicate points
                    // from being added twice.
                    var ptC = ((Curve)item).Evaluate(1 - (offsetBehind / ((Curve)item).ApproximateLength), true);
                    if (!ContainsCirca(ref pointsA, ptC))
                    {
                        pointsA.Add(ptC);
                    }
                    polygon.Append(CreateLine(app, ((Curve)item).Evaluate(0, true), ptC));
                    hasBeenAdded = false;
                }
                if (isAlmostEqualIn3D(((Curve)item).Evaluate(0, true), ptA, distanceToMove))
                {
                    // For a curve that starts at ptA, the parameter 0.05 / length moves the new
                    // start forward along the curve instead of back from the end.
                    var ptD = ((Curve)item).Evaluate((offsetBehind / ((Curve)item).ApproximateLength), true);
                    if (!ContainsCirca(ref pointsA,ptD))
                    {
                        pointsA.Add(ptD);
                    }
                    polygon.Append(CreateLine(app, ptD, ((Curve)item).Evaluate(1, true)));
                    hasBeenAdded = false;
                }
                if (isAlmostEqualIn3D(((Curve)item).Evaluate(1, true), ptB, distanceToMove))
                {
                    var ptE = ((Curve)item).Evaluate(1 - (offsetBehind / ((Curve)item).ApproximateLength), true);
                    if (!ContainsCirca(ref pointsB,ptE))
                    {
                        pointsB.Add(ptE);
                    }
                    polygon.Append(CreateLine(app, ((Curve)item).Evaluate(0, true), ptE));
                    hasBeenAdded = false;
                }
                if (isAlmostEqualIn3D(((Curve)item).Evaluate(0, true), ptB, distanceToMove))
                {
                    var ptF = ((Curve)item).Evaluate((offsetBehind / ((Curve)item).ApproximateLength), true);
                    if (!ContainsCirca(ref pointsB,ptF))
                    {
                        pointsB.Add(ptF);
                    }
                    polygon.Append(CreateLine(app, ptF, ((Curve)item).Evaluate(1, true)));
                    hasBeenAdded = false;
                }

                if (hasBeenAdded) polygon.Append(item);
            }
            // The hole's curves get the same treatment, so pointsA and pointsB collect the cut
            // ends from both loops around each of the two touching points.
            foreach (Curve item in hole) // shorten line a little and move point a little backwards (one curve will be disregarded)
            {
                bool hasBeenAdded = true;
                if (isAlmostEqualIn3D(((Curve)item).Evaluate(1, true), ptA, distanceToMove))
                {
                    var ptC = ((Curve)item).Evaluate(1 - (offsetBehind / ((Curve)item).ApproximateLength), true);
                    if (!ContainsCirca(ref pointsA, ptC))
                    {
                        pointsA.Add(ptC);
                    }
                    polygon.Append(CreateLine(app, ((Curve)item).Evaluate(0, true), ptC));
                    hasBeenAdded = false;
                }
                if (isAlmostEqualIn3D(((Curve)item).Evaluate(0, true), ptA, distanceToMove))
                {
                    var ptD = ((Curve)item).Evaluate((offsetBehind / ((Curve)item).ApproximateLength), true);
                    if (!ContainsCirca(ref pointsA, ptD)) {
                        pointsA.Add(ptD);
                    }
                    polygon.Append(CreateLine(app, ptD, ((Curve)item).Evaluate(1, true)));
                    hasBeenAdded = false;
                }
                if (isAlmostEqualIn3D(((Curve)item).Evaluate(1, true), ptB, distanceToMove))
                {
                    var ptE = ((Curve)item).Evaluate(1 - (offsetBehind / ((Curve)item).ApproximateLength), true);
                    if (!ContainsCirca(ref pointsB, ptE))
                    {
                        pointsB.Add(ptE);
                    }
                    polygon.Append(CreateLine(app, ((Curve)item).Evaluate(0, true), ptE));
                    hasBeenAdded = false;
                }
                if (isAlmostEqualIn3D(((Curve)item).Evaluate(0, true), ptB, distanceToMove))
                {
                    var ptF = ((Curve)item).Evaluate((offsetBehind / ((Curve)item).ApproximateLength), true);
                    if (!ContainsCirca(ref pointsB, ptF))
                    {
                        pointsB.Add(ptF);
                    }
                    polygon.Append(CreateLine(app, ptF, ((Curve)item).Evaluate(1, true)));
                    hasBeenAdded = false;
                }
                if (hasBeenAdded) polygon.Append(item);
            }
            // Bridges are only made when each touching point has at least two cut ends. First B[0]
            // is paired with A[0] and B[1] with A[1]; if those two links intersect, the pairing is
            // swapped so the bridges do not form an X.
            if (pointsB.Count > 1 && pointsA.Count > 1) // select right points (crossing or not) to link holes together
            {
                var link1 = CreateLine(app, pointsB[0], pointsA[0]);
                var link2 = CreateLine(app, pointsB[1], pointsA[1]);
                var if1 = GetIntersectionResults(link1, link2);
                if (if1.Count > 0) // link1 is crossing link2
                {
                    link1 = CreateLine(app, pointsB[0], pointsA[1]);
                    link2 = CreateLine(app, pointsB[1], pointsA[0]);
                }
                polygon.Append(link1);
                polygon.Append(link2);
            }
            return polygon;
        }



        //For arrayed regions (plinth)
        public static bool GetReducedPolygon(UIApplication app, Polygon currentPolygon, out Polygon reducedOutputPolygon, out AreaTriangle triangle)
        {
            // A polygon of three segments is already a triangle, so only larger polygons are
            // reduced; anything else falls through and returns false with both outputs null.
            if (currentPolygon.segments.Count > 3) // if reducing process has to be done
            {
                // Each segment with a following curve is tried as an ear. The candidate chord runs
                // from the segment's start to the far end of the next curve, and the first chord
                // that passes every test cuts off a triangle.
                foreach (CurveSegment segment in currentPolygon.segments)
                {
                    var nextCurve = segment.GetNextFollowerCurve();
                    var startPoint = segment.startPoint;
                    var endPoint = segment.endPoint;

                    if (nextCurve != null)
                    {

                        var followingEndPoint = nextCurve.get_EndPoint(1);
                        // If the next curve's end 1 coincides with this segment's end, the curves
                        // are joined end to end, so the far point of the next curve is its end 0.
                        if (AlmostEqual(nextCurve.get_EndPoint(1), endPoint, 3))//if connexion is made by endpoints
                        {
                            followingEndPoint = nextCurve.get_EndPoint(0);
                        }

                        var middlePoint = GetMiddlePoint(app, endPoint, followingEndPoint);
                        var newLine = app.Application.Create.NewLineBound(startPoint, followingEndPoint);

                        // The chord must not cross the polygon's interior and must pass
                        // IsInsideCompletely with both tolerance values before its intersection
                        // count is checked.
                        if (!IsInnerIntersected(newLine, currentPolygon.polygon))
                        {

                            if (IsInsideCompletely(app, newLine, currentPolygon.polygon,0.23476)) //cause trouble with some types (loggia). makes erros with complex concave shapes (three triangles have to be messed up)
                            {
                                if (IsInsideCompletely(app, newLine, currentPolygon.polygon,0.5))
                                {
                                    var intersectionResults = GetIntersectionResults(currentPolygon.polygon, newLine);
                                    if (intersectionResults.Count == 4) // 2 only because intersection. 4 if initialized from totally inside
                                    {
                                        var outputPolygon = new CurveArray();
                                        // The two curves spanned by the chord are dropped by
                                        // identity and the chord is appended in their place, which
                                        // leaves a polygon with one fewer segment.
                                        foreach (Curve curve in currentPolygon.polygon) // new polygon, without 2 former lines
                                        {
                                            if (!IsIdentical(curve, segment.inputCurve) && !IsIdentical(curve, nextCurve))
                                            {
                                                outputPolygon.Append(curve);
                                            }
                                        }
                                        outputPolygon.Append(newLine); // append the line linking point from line1 and line2
                                        // The polygon is rebuilt from the new curve array with the
                                        // same plane, so the next call works on reordered curves.
                                        reducedOutputPolygon = new Polygon(outputPolygon, 1, true, currentPolygon.m_plane, app); // reorder lines, in some cases order in array make a bowtie
                                        triangle = new AreaTriangle(app, segment.inputCurve, nextCurve, newLine); // get the triangle formed by the three points
                                        return true; // break
                                    }
                                }
                            }
                        }
                    }
                }
            }
            reducedOutputPolygon = null;
            triangle = null;
            return false; // polygon couldn't be reduced
        }






        //Returns the middle point of a line
        public static XYZ GetMiddlePoint(UIApplication app, Line line)
        {
            // Normalized parameter 0.5 is the point halfway along the line's length.
            var middle = line.Evaluate(0.5, true);
            return middle;
        }

        //Used to know middle of boundaries in Plan Region fusion and arrayed validation
        public static UV GetCenter(UIApplication app, UV p0, UV p1, UV p2)
        {
            // Returns the centre of the bounding box of the three points, not their average. For
            // (0,0), (4,0) and (0,2) the box runs from 0 to 4 and 0 to 2, giving (2,1), whereas
            // the average would be (1.33,0.67).
            double minU = p0.U;
            double minV = p0.V;
            double maxU = p0.U;
            double maxV = p0.V;

            if (p1.U < minU)
            {
                minU = p1.U;
            }

            if (p2.U < minU)
            {
                minU = p2.U;
            }

            if (p1.V < minV)
            {
                minV = p1.V;
            }

            if (p2.V < minV)
            {
                minV = p2.V;
            }

            if (p1.U > maxU)
            {
                maxU = p1.U;
            }

            if (p2.U > maxU)
            {
                maxU = p2.U;
            }

            if (p1.V > maxV)
            {
                maxV = p1.V;
            }

            if (p2.V > maxV)
            {
                maxV = p2.V;
            }

            var centerU = minU + ((maxU - minU) / 2);
            var centerV = minV + ((maxV - minV) / 2);
            return app.Application.Create.NewUV(centerU, centerV);
        }

        //Used to know middle of boundaries in Plan Region fusion and arrayed validation
        public static XYZ GetCenter(UIApplication app, XYZ p0, XYZ p1, XYZ p2)
        {
            // Same bounding-box centre as the UV overload, with a third axis. The min and max on
            // each axis are tracked on their own, so the result need not lie on any of the three
            // points.
            double minX = p0.X;
            double minY = p0.Y;
            double minZ = p0.Z;
            double maxX = p0.X;
            double maxY = p0.Y;
            double maxZ = p0.Z;

            if (p1.X < minX)
            {
                minX = p1.X;
            }

            if (p2.X < minX)
            {
                minX = p2.X;
            }

            if (p1.Y < minY)
            {
                minY = p1.Y;
            }

            if (p2.Y < minY)
            {
                minY = p2.Y;
            }

            if (p1.Z < minZ)
            {
                minZ = p1.Z;
            }

            if (p2.Z < minZ)
            {
                minZ = p2.Z;
            }

            if (p1.X > maxX)
            {
                maxX = p1.X;
            }

            if (p2.X > maxX)
            {
                maxX = p2.X;
            }

            if (p1.Y > maxY)
            {
                maxY = p1.Y;
            }

            if (p2.Y > maxY)
            {
                maxY = p2.Y;
            }

            if (p1.Z > maxZ)
            {
                maxZ = p1.Z;
            }

            if (p2.Z > maxZ)
            {
                maxZ = p2.Z;
            }

            var centerX = minX + ((maxX - minX) / 2);
            var centerY = minY + ((maxY - minY) / 2);
            var centerZ = minZ + ((maxZ - minZ) / 2);
            return app.Application.Create.NewXYZ(centerX, centerY, centerZ);
        }

        //Used to know middle of boundaries in Plan Region fusion and arrayed validation
        public static XYZ GetMiddlePoint(UIApplication app, XYZ p1, XYZ p2)
        {
            // The midpoint is p1 plus half the vector from p1 to p2; for (0,0,0) and (2,4,6) that
            // is (1,2,3).
            XYZ halfLineVector = app.Application.Create.NewXYZ(p2.Subtract(p1).Multiply(0.5));
            XYZ middleLine = app.Application.Create.NewXYZ(p1.Add(halfLineVector));
            return middleLine;
        }

        //Projection of a point on a curve
        public static XYZ GetProjectedPoint(UIApplication app, XYZ point, Curve c)
        {
            // Curve.Project gives the closest point on the curve, within its bounds for a bound
            // curve. The result is null when no projection exists, and callers must check for
            // that.
            IntersectionResult result = c.Project(point);
            if (result != null)
            {
                XYZ projection = result.XYZPoint;
                return projection;
            }
            else
            {
                return null;
            }
        }

        //Used for planar face interactions, projection of a point on a plane
        public static XYZ GetPerpendicularPointOnLine(UIApplication app, XYZ p1, XYZ p2, XYZ q, bool elongateTargetLine = false)
        {
            // The bound line from p1 to p2 is the target. Without elongation the projection of q
            // is held between p1 and p2, so a foot of the perpendicular beyond either end comes
            // back as the nearer endpoint.
            Line l1 = CreateLine(app, p1, p2);
            if (elongateTargetLine)
            {
                // The line is extended with GetElongatedLine before projecting, so the foot of the
                // perpendicular from q is found even when it lies outside the p1 to p2 segment.
                Line elongatedLine1 = GetElongatedLine(app, 500, l1) as Line;
                XYZ pointP = GetProjectedPoint(app, q, elongatedLine1);
                return pointP;
            }
            else
            {
                XYZ pointPerpendicular = GetProjectedPoint(app, q, l1);
                return pointPerpendicular;
            }


        }

        //Used for planar face interactions
        public static Plane GetPlaneByThreePoints(UIApplication app, XYZ p1, XYZ p2, XYZ p3)
        {
            // unit1 points from p1 to p3, and unit2 points from the foot of p2 on the extended
            // line p1 to p3 toward p2. This makes the two basis vectors perpendicular, as
            // CreateByOriginAndBasis needs. The three points must not be collinear, since then p2
            // has no perpendicular offset from that line.
            XYZ unit1 = app.Application.Create.NewXYZ(p3.Subtract(p1).Normalize());
            XYZ perpendicularPoint = GetPerpendicularPointOnLine(app, p1, p3, p2, true);
            XYZ unit2 = app.Application.Create.NewXYZ(p2.Subtract(perpendicularPoint).Normalize());
            Plane plane = null;
            plane = Plane.CreateByOriginAndBasis(p1, unit1, unit2);
            return plane;
        }

        //Used in arrayed elements to know the plane of a region surface
        public static Plane GetPlaneByPlanarFace(UIApplication app, PlanarFace face)
        {
            // The face origin and two points 100 feet along the face's surface directions give
            // three points spanning the face's plane.
            var OFFSET_POINT = 100;
            var origin = face.Origin;

            // since it's a planar face, we can create a plane from the three extremum point

            //centroid of the face
            var center2D = app.Application.Create.NewUV(0.5, 0.5);

            /// By default, normal of a planar face is "vertical",as it is pointed towards someone  
            /// looking at it.
            /// To get a vector corresponding to the plane, we have to use "Face.ComputeDerivatives()".  
            /// Moreover, we can directly calculate a UV point. 
            var plane = face.ComputeDerivatives(center2D);             
            // BasisX and BasisY of the derivatives at UV (0.5, 0.5) are the face's two surface
            // directions. Unlike the normal, they both lie in the face's plane.
            var unit = plane.BasisX.Normalize();
            var unit2 = plane.BasisY.Normalize();

            // arbitrary dimension -->
            // As we have a vector direction for each plane, we can move the origin point a bit
            // so as to get 3 points for the plane creation
            var OFFSETED_ORIGIN_1 = app.Application.Create.NewXYZ(origin.Add(unit.Multiply(OFFSET_POINT)));
            var OFFSETED_ORIGIN_2 = app.Application.Create.NewXYZ(origin.Add(unit2.Multiply(OFFSET_POINT)));
            // In GetPlaneByThreePoints the third point defines the first axis, so the plane's
            // first basis vector follows BasisY and the second is built perpendicular to it from
            // the BasisX point.
            return GetPlaneByThreePoints(app, origin, OFFSETED_ORIGIN_1, OFFSETED_ORIGIN_2);         
        }

        //Same as above
        public static XYZ GetPerpendicularPointOnPlane(UIApplication app, XYZ p1, XYZ p2, XYZ p3, XYZ q) // one point on the target plane to perform tests  
            {
            // The plane is built exactly as in GetPlaneByThreePoints, from p1, p2 and p3.
            XYZ unit1 = app.Application.Create.NewXYZ(p3.Subtract(p1).Normalize());
            XYZ perpendicularPoint = GetPerpendicularPointOnLine(app, p1, p3, p2, true);
            XYZ unit2 = app.Application.Create.NewXYZ(p2.Subtract(perpendicularPoint).Normalize());
            Plane plane = null;
            plane = Plane.CreateByOriginAndBasis(p1, unit1, unit2);
            XYZ normalPlane = plane.Normal;
            Triangle planTriangle = new Triangle(app, plane);

            // A line from q along the plane normal, 10 feet long and then elongated, is
            // intersected with a Triangle built on the plane. This gives the foot of the normal
            // through q on the plane, whichever side q is on, or whatever GetIntersectionPoint
            // returns when there is no hit.
            XYZ borderPointTransposedOnNormal = app.Application.Create.NewXYZ(q.Add(normalPlane.Multiply(10.0)));

            //Intersections test with plane
            Line testLine1 = CreateLine(app, q, borderPointTransposedOnNormal);
            var elongatedTestLine1 = GetElongatedLine(app, 500, testLine1) as Line;
            XYZ intersection = GetIntersectionPoint(app, elongatedTestLine1, planTriangle, 0);
            return intersection;
        }










        //Most "useful" method, returns face of a solid matching given criteria  
        public static List<PlanarFace> GetResultingFaces(UIApplication app, Solid solid, PlanarFace wallRegion, XYZ center)
        {
            List<PlanarFace> outputFaces = new List<PlanarFace>(); ;

            // The wall region's plane is represented by its origin and two points offset 100 feet
            // along its surface directions, in the same way as GetPlaneByPlanarFace.
            var OFFSET_POINT = 100;
            var origin = wallRegion.Origin;

            // since it's a planar face, we can create a plane from the three extremum point

            //centroid of the face
            UV center2D = app.Application.Create.NewUV(0.5, 0.5);

            /// By default, normal of a planar face is "vertical",as it is pointed towards someone  
            /// looking at it.
            /// To get a vector corresponding to the plane, we have to use "Face.ComputeDerivatives()".  
            /// Moreover, we can directly calculate a UV point. 
            Transform plane = wallRegion.ComputeDerivatives(center2D);
            var unit = plane.BasisX.Normalize();
            var unit2 = plane.BasisY.Normalize();

            // arbitrary dimension -->
            // As we have a vector direction for each plane, we can move the origin point a bit
            // so as to get 3 points for the plane creation
            var OFFSETED_ORIGIN_1 = app.Application.Create.NewXYZ(origin.Add(unit.Multiply(OFFSET_POINT)));
            var OFFSETED_ORIGIN_2 = app.Application.Create.NewXYZ(origin.Add(unit2.Multiply(OFFSET_POINT)));

            // Both the normal and its negation are kept so that faces facing either way count as
            // parallel.
            var normalPlane = GetFaceNormal(wallRegion);
            var oppositnormalPlane = app.Application.Create.NewXYZ(normalPlane.Negate());


            // A null solid or a solid without faces returns an empty list; only planar faces are
            // tested.
            if (!(null == solid) && !(0 == solid.Faces.Size))
            {
                foreach (Face face in solid.Faces)
                {

                    if (face is PlanarFace)
                    {
                        PlanarFace planarFace = face as PlanarFace;
                        XYZ planarFaceCenter = GetCenterOfFace(app, planarFace);
                        //Normals test
                        if (isAlmostEqualIn3D(GetFaceNormal(planarFace), normalPlane, 0.01) | isAlmostEqualIn3D(GetFaceNormal(planarFace), oppositnormalPlane, 0.01)) //Faces with the same normals
                        {
                            //Add location test if multiple faces same normal
                            XYZ intersection = GetPerpendicularPointOnPlane(app, origin, OFFSETED_ORIGIN_1, OFFSETED_ORIGIN_2, planarFaceCenter);
                            if (intersection != null)
                            {
                                var endValue = planarFaceCenter.DistanceTo(intersection);
                                if (endValue < 0.001) //Faces form the same enclosed space
                                {
                                    outputFaces.Add(planarFace);
                            }
                        }
                        }
                    }
                }
            }

            return outputFaces;
        }

        //Variant of the above to return a planar face
        public static PlanarFace GetResultingFace(UIApplication app, Solid solid, PlanarFace originalFace, XYZ center)
        {
            // Starts at 10000 feet, so parallel faces whose centre is that far or farther from
            // center are never picked.
            var distanceMin = 10000.0;
            PlanarFace faceWithMinimumDistance = null;
            var normalPlane = GetFaceNormal(originalFace);
            var oppositnormalPlane = app.Application.Create.NewXYZ(normalPlane.Negate());


            if (!(null == solid) && !(0 == solid.Faces.Size))
            {
                foreach (Face face in solid.Faces)
                {
                    if (face is PlanarFace)
                    {
                        PlanarFace planarFace = face as PlanarFace;
                        XYZ planarFaceCenter = GetCenterOfFace(app, planarFace);
                        //Normals test
                        if (isAlmostEqualIn3D(GetFaceNormal(planarFace), normalPlane, 0.01) | isAlmostEqualIn3D(GetFaceNormal(planarFace), oppositnormalPlane, 0.01)) //Faces with oppisite normals
                        {
                            //Add location test if multiple faces same normal
                            var distanceFace = planarFaceCenter.DistanceTo(center);
                            if (distanceFace < distanceMin)
                            {
                                distanceMin = distanceFace;
                                faceWithMinimumDistance = planarFace;
                            }
                        }
                    }
                }
            }
            // Null is returned after logging when the solid is null, has no faces, or has no
            // parallel planar face within range.
            if (faceWithMinimumDistance == null)
            {
                Log("Solid has neither faces nor edges.");
            }

            return faceWithMinimumDistance;
        }





        //Returns the boundaries of a non illegal shape
        public static List<Curve> GetOuterCurvesFromRoom(Autodesk.Revit.DB.Architecture.Room room) //Used for array elements not for morphology
        {
            var outputCurves = new List<Curve>();
            // Boundaries are read at the finish face. GetMaximumRingIndex picks which loop is
            // returned, and a room with no loops gives an empty list.
            var curveLoops = GetCurvesFromRoom(room, SpatialElementBoundaryLocation.Finish, true);
            if (curveLoops.Size > 0)
            {
                var maxIndex = GetMaximumRingIndex(ref curveLoops);
                var outerCurveArray = curveLoops[maxIndex];
                foreach (Curve curve in outerCurveArray)
                {
                    outputCurves.Add(curve);
                }
            }
            return outputCurves;
        }

        /// <summary>
        /// Same loop selection as GetOuterCurvesFromRoom, returned as a CurveArray instead of a
        /// list.
        /// </summary>
        public static CurveArray GetOuterCurveArrayFromRoom(Autodesk.Revit.DB.Architecture.Room room) //Used for array elements not for morphology
        {
            var outputCurveArray = new CurveArray();
            var curveLoops = GetCurvesFromRoom(room, SpatialElementBoundaryLocation.Finish, true);
            if (curveLoops.Size > 0)
            {
                var maxIndex = GetMaximumRingIndex(ref curveLoops);
                var outerCurveArray = curveLoops[maxIndex];
                foreach (Curve curve in outerCurveArray)
                {
                    outputCurveArray.Append(curve);
                }
            }
            return outputCurveArray;
        }







        //Curvearray roors need to be shifted to create walls that form legal shapes (not bowties)
        public static CurveArray GetShiftedCurveArray(UIApplication app, CurveArray ring, int shift) // shift room boundaries, avoid bowties
        {

            // Rings with zero or one curve are returned as the same object without change; a shift
            // at or past the size is clamped to size minus one.
            if (ring.Size > 1)
            {
                List<Curve> ringList = new List<Curve>();
                if (shift >= ring.Size)
                {
                    shift = ring.Size - 1;
                }
                foreach (Curve curve in ring)
                {
                    ringList.Add(curve);
                }
                // Building a Stack from the list puts the last curve on top, so enumerating the
                // stack yields the curves in reverse order.
                var stack = new Stack<Curve>(ringList);
                var normalLineList = new List<Curve>(ringList.Count);

                // Each pass pops the top curve and rebuilds the stack with it at the bottom, which
                // moves the first element of the enumeration to its end. It runs size minus shift
                // times. For curves c0, c1, c2 and shift 1, the order goes c2,c1,c0, then
                // c1,c0,c2, then c0,c2,c1, so the output is the ring reversed and rotated by
                // shift.
                for (int i = ring.Size - shift; i > 0; --i) // shifting of closed non convex curveloops
                {
                    var el = stack.Pop();
                    stack = new Stack<Curve>(new[] { el }.Concat(stack.Reverse()));
                }

                var shiftedCurveArray = new CurveArray();

                // Enumerating the stack runs from top to bottom, and that is the order written to
                // the output.
                foreach (var item in stack)
                {
                    shiftedCurveArray.Append(item);
                }

                return shiftedCurveArray;

            }
            return ring;
        }

        public static CurveArray GetSimplifiedShiftedClosedRing(UIApplication app, CurveArray ring)
        {
            // ring.Size is re-read on every pass, so as merges shrink the ring, fewer passes run.
            // Each pass can change which curves are paired, because a merge shifts the later
            // indices by one.
            for (int i =0; i< ring.Size; i++) //when loops are too bad and can't be fixed by simplification
            {
                ring = GetSimplifiedClosedRing(app, ring);
            }
            return ring;
        }

        //Takes the shape of the room to create its boundaries as walls
        public static CurveArray GetSimplifiedClosedRing(UIApplication app, CurveArray ring) // reinitializes process until no optimisation can be done
        {
            var outputCurveArray = new CurveArray();
            var alreadyAdded = new List<int>();

            // Curves are taken in fixed pairs (0,1), (2,3) and so on, so one pass only compares
            // neighbours that start at an even index.
            for (int i = 1; i < ring.Size; i += 2)
            {
                if ((alreadyAdded.IndexOf(i - 1) == -1) && (alreadyAdded.IndexOf(i) == -1))
                {
                    var line1 = ring[i - 1] as Line;
                    var line2 = ring[i] as Line;

                    if (!(line1 == null) && !(line2 == null))
                    {
                        var line1P0 = GetEndPoint(ring[i - 1], 0);
                        var line1P1 = GetEndPoint(ring[i - 1], 1);
                        var line2P0 = GetEndPoint(ring[i], 0);
                        var line2P1 = GetEndPoint(ring[i], 1);
                        var unit1 = app.Application.Create.NewXYZ(line1P1.Subtract(line1P0)).Normalize();
                        var unit2 = app.Application.Create.NewXYZ(line2P1.Subtract(line2P0)).Normalize();

                        // Both directions are unit vectors from start to end, so only lines
                        // running the same way within 0.001 merge. Lines that are collinear but
                        // run in opposite directions are kept apart.
                        if (isAlmostEqualIn3D(unit1, unit2, 0.001)) //Same directions for both lines
                        {
                            // The merged line runs from the first line's start to the second
                            // line's end and replaces both.
                            var mergedLine = CreateLine(app, line1P0, line2P1);
                            outputCurveArray.Append(mergedLine);
                            alreadyAdded.Add(i - 1);
                            alreadyAdded.Add(i);
                        }
                        else
                        {
                            outputCurveArray.Append(line1);
                            outputCurveArray.Append(line2);
                            alreadyAdded.Add(i - 1);
                            alreadyAdded.Add(i);
                        }
                    }
                    else
                    {
                        // If either curve of the pair is not a Line, for example an arc, both are
                        // copied unchanged.
                        alreadyAdded.Add(i - 1);
                        alreadyAdded.Add(i);
                        outputCurveArray.Append(ring[i - 1]);
                        outputCurveArray.Append(ring[i]);
                    }
                }
                if (alreadyAdded.IndexOf(i - 1) == -1)
                {
                    outputCurveArray.Append(ring[i - 1]);
                }
                if (alreadyAdded.IndexOf(i) == -1)
                {
                    outputCurveArray.Append(ring[i]);
                }
            }
            // With an odd count the last curve has no partner in the pair loop and is appended
            // here. For five curves where 0 and 1 merge, the output is the merged line, c2, c3,
            // c4.
            if (ring.Size % 2 != 0) // add last curve if number of curves is odd
            {
                outputCurveArray.Append(ring[ring.Size - 1]);
            }
            return outputCurveArray; // return reduced curvearray
        }

        //Used for the work plane
        public static List<Solid> GetSolidsFromTouchingElement(UIApplication app, TouchingElement touchingElement)
        {
            List<Solid> solids = new List<Solid>();
            // OFFSET_ROOM is the extrusion depth, 3 feet, applied to every curve's profile.
            var OFFSET_ROOM = 3;
            foreach (Curve curve in touchingElement.curves)
            {
                var profile = new List<Curve>();
                // Only the curve's endpoints are used, so an arc becomes the straight chord
                // between its ends in the profile.
                var trueStart = GetEndPoint(curve, 0);
                var trueEnd = GetEndPoint(curve, 1);
                // Height is the room's unbounded height. vector is the top of the end point and
                // offsetedRefTrueEnd is the top of the start point.
                var heigth = app.Application.Create.NewXYZ(0, 0, touchingElement.room.UnboundedHeight);
                var vector = app.Application.Create.NewXYZ(trueEnd.Add(heigth));
                var offsetedRefTrueEnd = app.Application.Create.NewXYZ(trueStart.Add(heigth));
                var normalCurve = app.Application.Create.NewXYZ(trueEnd.Subtract(trueStart).Normalize());
                // The extrusion direction comes from FindRightDirection applied to the chord's
                // direction, so the solid extends to one fixed side of the curve.
                var directionDown = FindRightDirection(app, normalCurve);

                // The four lines form a closed rectangle in order: along the bottom, up at the
                // end, back along the top, then down at the start. CurveLoop.Create needs them
                // joined end to start like this.
                profile.Add(CreateLine(app, trueStart, trueEnd));
                profile.Add(CreateLine(app, trueEnd, vector));
                profile.Add(CreateLine(app, vector, offsetedRefTrueEnd));
                profile.Add(CreateLine(app, offsetedRefTrueEnd, trueStart));

                //Create curve loop to use for solid extrusion.
                CurveLoop curveLoop = CurveLoop.Create(profile);
                var loops = new List<CurveLoop>();
                loops.Add(curveLoop);
                Solid wallSolid = GeometryCreationUtilities.CreateExtrusionGeometry(loops, directionDown, OFFSET_ROOM);
                // A null extrusion result is skipped, so the list can hold fewer solids than there
                // are curves.
                if (wallSolid != null)
                {
                    solids.Add(wallSolid);
                }
            }

            return solids;
        }
    }
}
