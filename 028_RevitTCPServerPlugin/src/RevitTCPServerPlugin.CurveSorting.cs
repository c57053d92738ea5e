/*
 * Geometry helpers for a Revit plugin that take a room's closed shell as a solid or as its side
 * faces, and split two boundary polygons against each other for AND, addition or subtraction
 * results. They also chain unordered curves head to tail, merge lines through direction groups,
 * and find points where curves cross a chord's bisector or a circle around a point. Chaining runs
 * in a fixed order: GetStartingCurve picks the first curve, and then GetSortedAndAlignedCurves
 * calls GetAppendingCurve until no unused curve touches the current docking point. Every method is
 * static and shares no state; each call builds its own arrays and points.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;
using Autodesk.Revit.UI;
using log4net;
using log4net.Appender;
using log4net.Core;
using log4net.Layout;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        public static Solid GetSolidFromRoom(UIApplication app, Room room)
        {
            // Returns the first object of the room's ClosedShell cast to Solid, so the result is
            // null when the shell is missing, empty or its first object is not a Solid; later
            // objects are never looked at.
            var height = room.UnboundedHeight;

            var outerCurveLoops = new List<CurveLoop>();
            var curves = GetOuterCurvesFromRoom(room);
            var opt = app.Application.Create.NewGeometryOptions();
            var elem = room.ClosedShell;


            if (elem != null)
            {
                var enumerator = elem.GetEnumerator();
                if (enumerator != null)
                {
                    while (enumerator.MoveNext())
                    {
                        var g = enumerator.Current;
                        var curSolid = g as Solid;
                        return curSolid;

                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Collects the planar faces of every solid in the room's ClosedShell whose normal is not
        /// close to vertical, which leaves out floor and ceiling faces; non-planar faces are
        /// skipped as well.
        /// </summary>
        public static List<Face> GetLateralFacesFromRoom(UIApplication app, Room room)
        {
            var resultList = new List<Face>();
            var opt = app.Application.Create.NewGeometryOptions();
            var elem = room.ClosedShell;


            if (elem != null)
            {
                var enumerator = elem.GetEnumerator();
                if (enumerator != null)
                {
                    while (enumerator.MoveNext())
                    {
                        var g = enumerator.Current;
                        var curSolid = g as Solid;
                        if (null != curSolid && curSolid.Faces.Size != 0)
                        {
                            foreach (Face face in curSolid.Faces)
                            {
                                if (face is PlanarFace)
                                {
                                    var planarFace = face as PlanarFace;
                                    var normal = GetFaceNormal(planarFace);
                                    // A face counts as horizontal when the absolute Z of its
                                    // normal is within 0.01 of 1, so a normal of (0, 0.1, 0.995)
                                    // is dropped and (1, 0, 0) is kept.
                                    if (!isAlmostEqual(Math.Abs(normal.Z), 1, 0.01))
                                    {
                                        resultList.Add(face);
                                    }
                                }
                            }
                        }
                    }
                }
            }


            return resultList;
        }

        public static void DrawLine(UIApplication app, Document doc, XYZ p1, XYZ p2, bool is3D = true)
        {
            // Builds a Line from the two points and hands it to the Line-based DrawLine overload.
            DrawLine(app, doc, CreateLine(app, p1, p2), is3D);
        }

        public static void DrawPolygon(UIApplication app, Document doc, CurveArray ring, bool is3D = true)
        {
            // Only members that are Lines get drawn; arcs and other curve types in the ring are
            // skipped without notice.
            foreach (Curve c in ring)
            {
                var l = c as Line;
                if (null != l)
                {
                    DrawLine(app, doc, l, is3D);
                }
            }
        }

        /// <summary>
        /// Reads the curves of both faces and passes them on to the CurveArray-based overload.
        /// </summary>
        public static CurveArray GetIntersectedCurves(UIApplication app, Face face1, Face face2, PolygonInterSectionMode modus)
        {
            // Curves
            var polygonCurves1 = GetCurvesFromFace(app, face1, false);
            var polygonCurves2 = GetCurvesFromFace(app, face2, false);


            return GetIntersectedCurves(app, polygonCurves1, polygonCurves2, modus);
        }

        /// <summary>
        /// Cuts every curve of each polygon at its crossings with the other polygon and sorts each
        /// piece by whether IsInsideMiddle reports it inside the other polygon. Every piece is kept
        /// in one of four lists, and modus picks which list is returned.
        /// </summary>
        public static CurveArray GetIntersectedCurves(UIApplication app, CurveArray polygon1, CurveArray polygon2, PolygonInterSectionMode modus)
        {
            var resultTrue = new CurveArray();
            var resultFalse = new CurveArray();
            var resultTrueDual = new CurveArray();
            var resultAll = new CurveArray();

            // First pass: pieces of polygon1, tested against polygon2.
            foreach (Curve curve in polygon1)
            {
                // All Intersection Points, List allCurveIntersectionPoints
                var allCurveIntersectionPoints = GetIntersectionResultsSorted(app, polygon2, curve, true);
                var subCurves = GetCurvesBetweenAllIntersectionPoints(app, ref allCurveIntersectionPoints, curve);
                foreach (var sCurve in subCurves)
                {
                    resultAll.Append(sCurve);
                    // Pieces of polygon1 that lie outside polygon2 go to resultFalse and also to
                    // resultTrueDual, the part of polygon1 that is left after polygon2 is removed.
                    if (IsInsideMiddle(app, sCurve, polygon2))
                    {
                        resultTrue.Append(sCurve);
                    }
                    else
                    {
                        resultFalse.Append(sCurve);
                        resultTrueDual.Append(sCurve);
                    }
                }
            }

            // Second pass with the roles swapped: pieces of polygon2, tested against polygon1.
            foreach (Curve curve in polygon2)
            {
                // All Intersection Points, List allCurveIntersectionPoints
                var allCurveIntersectionPoints = GetIntersectionResultsSorted(app, polygon1, curve, true);
                var subCurves = GetCurvesBetweenAllIntersectionPoints(app, ref allCurveIntersectionPoints, curve);
                foreach (var sCurve in subCurves)
                {
                    resultAll.Append(sCurve);
                    // Pieces of polygon2 that lie inside polygon1 join resultTrueDual, because
                    // they close the cut edge of polygon1 minus polygon2.
                    if (IsInsideMiddle(app, sCurve, polygon1))
                    {
                        resultTrue.Append(sCurve);
                        resultTrueDual.Append(sCurve);
                    }
                    else
                    {
                        resultFalse.Append(sCurve);
                    }
                }
            }

            // AndFilter gives the inside pieces of both polygons, Addition the outside pieces of
            // both, Subtraction polygon1 minus polygon2, and any other mode every piece with none
            // removed.
            if (modus == PolygonInterSectionMode.AndFilter)
            {
                return resultTrue;
            }

            if (modus == PolygonInterSectionMode.Addition)
            {
                return resultFalse;
            }

            if (modus == PolygonInterSectionMode.Subtraction)
            {
                return resultTrueDual;
            }

            return resultAll;
        }

        /// <summary>
        /// Appends every curve of ca1 and then every curve of ca2; duplicates are kept and the
        /// curves are not reordered.
        /// </summary>
        public static CurveArray GetCombinedCurveArray(CurveArray ca1, CurveArray ca2)
        {
            var result = new CurveArray();
            foreach (Curve c in ca1)
            {
                result.Append(c);
            }

            foreach (Curve c in ca2)
            {
                result.Append(c);
            }

            return result;
        }

        /// <summary>
        /// Compares the curve's two end points and passes them on to the point-based overload.
        /// </summary>
        public static XYZ GetFarerPoint(XYZ targetPoint, Curve line)
        {
            return GetFarerPoint(targetPoint, GetEndPoint(line, 0), GetEndPoint(line, 1));
        }

        public static XYZ GetFarerPoint(XYZ targetPoint, Line line)
        {
            return GetFarerPoint(targetPoint, GetEndPoint(line, 0), GetEndPoint(line, 1));
        }

        public static XYZ GetFarerPoint(XYZ targetPoint, XYZ p1, XYZ p2)
        {
            // Returns p2 only when p1 is strictly nearer, so a tie returns p1; for target (0,0,0),
            // p1 (1,0,0) and p2 (3,0,0) the result is p2.
            return targetPoint.DistanceTo(p1) < targetPoint.DistanceTo(p2) ? p2 : p1;
        }

        public static XYZ GetNearerPoint(XYZ targetPoint, Curve line)
        {
            return GetNearerPoint(targetPoint, GetEndPoint(line, 0), GetEndPoint(line, 1));
        }

        public static XYZ GetNearerPoint(XYZ targetPoint, Line line)
        {
            return GetNearerPoint(targetPoint, GetEndPoint(line, 0), GetEndPoint(line, 1));
        }

        public static XYZ GetNearerPoint(XYZ targetPoint, XYZ p1, XYZ p2)
        {
            // Returns p2 only when p1 is strictly farther, so a tie also returns p1; with the same
            // points as above the result is p1.
            return targetPoint.DistanceTo(p1) > targetPoint.DistanceTo(p2) ? p2 : p1;
        }



        /// <summary>
        /// Picks the curve at an open end of a chain. An end point that does not occur exactly
        /// twice among all end points is treated as an open end. startPointIfPossible replaces the
        /// first open end as the point to look for, whether or not it is one of those ends. A
        /// closed ring has no open end and yields the first curve; an empty array yields null.
        /// </summary>
        public static Curve GetStartingCurve(UIApplication app, CurveArray chainLines, XYZ startPointIfPossible)
        {
            // Collects both end points of every curve, so each joint of a chain shows up twice and
            // each free end once.
            var allEndPoints = new List<XYZ>();
            var distinctStartPoints = new List<XYZ>();
            foreach (Curve curve in chainLines) //iterate all chainLines
            {
                allEndPoints.Add(GetEndPoint(curve, 0)); //fill up allEndPoints list with Line start points
                allEndPoints.Add(GetEndPoint(curve, 1)); //fill up allEndPoints list with Line end points
            }

            foreach (var testPoint in allEndPoints) //iterate all allEndPoints
            {
                // The count includes testPoint itself, so a free end counts 1 and is kept; a point
                // shared by three curves counts 3 and is kept too; a point that is also listed
                // twice in distinctStartPoints is added again.
                if (!Contains(ref allEndPoints, testPoint, 2))
                {
                    distinctStartPoints.Add(app.Application.Create.NewXYZ(testPoint));
                }
            }

            if (distinctStartPoints.Count > 0)
            {
                // Defaults to the first open end and may be swapped for a copy of
                // startPointIfPossible by the loop below.
                var startPointToCompare = app.Application.Create.NewXYZ(distinctStartPoints[0]);
                foreach( var distinctStartPoint in distinctStartPoints)
                {
                    if( !Contains(ref distinctStartPoints, startPointIfPossible) || AlmostEqual(distinctStartPoint, startPointIfPossible))
                    {
                        startPointToCompare = app.Application.Create.NewXYZ(startPointIfPossible);
                    }
                }

                // The first curve in array order that touches the chosen point wins, whatever its
                // direction.
                foreach (Curve curve in chainLines) //iterate all chainLines
                {
                    // Check if curve has given distinc allEndPoints
                    if (IsAppending(curve, startPointToCompare))
                    {
                        // break, with curve
                        return curve;
                    }
                }
                
            }

            // When no curve touches the chosen point, or there is no open end, the first curve is
            // used.
            if(chainLines.Size > 0)
            {
                return chainLines[0];
            }

            return null;
        }

        /// <summary>
        /// Chains unsortedCurves into one head-to-tail sequence that starts at
        /// startPointIfPossible; each curve after the first is flipped so its start meets the end
        /// of the previous one.
        /// </summary>
        public static CurveArray GetSortedAndAlignedCurves(UIApplication app, CurveArray unsortedCurves, XYZ startPointIfPossible)
        {
            var sortedCurves = new CurveArray();
            var startLine = GetStartingCurve(app, unsortedCurves, startPointIfPossible);
            if (startLine != null)
            {
                XYZ nextDockingPoint = null;
                // When startPointIfPossible is not an end of the chosen starting curve, nothing is
                // chained and an empty array comes back.
                if (AlmostEqual(startPointIfPossible, GetEndPoint(startLine, 0)) || AlmostEqual(startPointIfPossible, GetEndPoint(startLine, 1)))
                {
                    if (AlmostEqual(startPointIfPossible, GetEndPoint(startLine, 0)))
                    {
                        // The walk continues from the end of the starting curve that lies away
                        // from startPointIfPossible.
                        nextDockingPoint = app.Application.Create.NewXYZ(GetEndPoint(startLine, 1));
                    }
                    else
                    {
                        nextDockingPoint = app.Application.Create.NewXYZ(GetEndPoint(startLine, 0));
                    }
                    var startCurve = startLine;
                    // The starting curve is added in its given orientation; only the curves that
                    // follow are flipped.
                    sortedCurves.Append(startCurve);
                    var loops = 0;
                    var predecessorCurve = startCurve;
                    while (startCurve != null)
                    {
                        // GetAppendingCurve skips curves that are already in sortedCurves, so the
                        // loop stops at a gap, at the end of an open chain, or when a closed ring
                        // comes back to the starting curve.
                        startCurve = GetAppendingCurve(app, unsortedCurves, nextDockingPoint, predecessorCurve, ref sortedCurves);
                        if (startCurve != null)
                        {
                            sortedCurves.Append(startCurve);
                            // The appended curve already starts at the docking point, so the
                            // farther end, its end point, becomes the next docking point; for A
                            // (0,0)-(1,0) and B (2,0)-(1,0) from (0,0), B is flipped to
                            // (1,0)-(2,0) and docking moves to (2,0).
                            nextDockingPoint = GetFarerPoint(nextDockingPoint, startCurve);
                            predecessorCurve = startCurve;
                        }

                        loops++;
                    }
                }
            }

            return sortedCurves;
        }

        public static CurveArray GetSortedAndAlignedCurves(UIApplication app, CurveArray unsortedCurves, bool isRing)
        {
            var sortedCurves = new CurveArray();

            XYZ startPoint = null;
            // Always starts with the first curve of the array and, on its first pass, picks no
            // open end.
            var startLine = unsortedCurves[0];
            // startPoint is the curve's own end point, so the test below always holds and docking
            // begins at that end; the chain grows forward from the first curve.
            startPoint = GetEndPoint(startLine, 1);
            
            if (startLine != null)
            {
                XYZ nextDockingPoint = null;
                if (AlmostEqual(startPoint, GetEndPoint(startLine, 0)) || AlmostEqual(startPoint, GetEndPoint(startLine, 1)))
                {
                    if (AlmostEqual(startPoint, GetEndPoint(startLine, 0)))
                    {
                        nextDockingPoint = app.Application.Create.NewXYZ(GetEndPoint(startLine, 0));
                    }
                    else
                    {
                        nextDockingPoint = app.Application.Create.NewXYZ(GetEndPoint(startLine, 1));
                    }

                    var startCurve = startLine;
                    sortedCurves.Append(startCurve);
                    var loops = 0;
                    var predecessorCurve = startCurve;
                    while (startCurve != null)
                    {
                        startCurve = GetAppendingCurve(app, unsortedCurves, nextDockingPoint, predecessorCurve, ref sortedCurves);
                        if (startCurve != null)
                        {
                            sortedCurves.Append(startCurve);
                            nextDockingPoint = GetFarerPoint(nextDockingPoint, startCurve);
                            predecessorCurve = startCurve;
                        }

                        loops++;
                    }
                }
            }
            return sortedCurves;
        }

        public static CurveArray GetSortedAndAlignedCurves(UIApplication app, CurveArray unsortedCurves)
        {
            var sortedCurves = new CurveArray();
            XYZ startPoint = null;
            // startPoint comes back as the end of the starting curve that lies away from the
            // chain's open end, so docking begins there and the chain grows away from that open
            // end.
            var startLine = GetStartingCurve(app, unsortedCurves, out startPoint);
            if (startLine != null)
            {
                XYZ nextDockingPoint = null;
                if (AlmostEqual(startPoint, GetEndPoint(startLine, 0)) || AlmostEqual(startPoint, GetEndPoint(startLine, 1)))
                {
                    if (AlmostEqual(startPoint, GetEndPoint(startLine, 0)))
                    {
                        nextDockingPoint = app.Application.Create.NewXYZ(GetEndPoint(startLine, 0));
                    }
                    else
                    {
                        nextDockingPoint = app.Application.Create.NewXYZ(GetEndPoint(startLine, 1));
                    }
                    var startCurve = startLine;
                    sortedCurves.Append(startCurve);
                    var loops = 0;
                    var predecessorCurve = startCurve;
                    while (startCurve != null)
                    {
                        startCurve = GetAppendingCurve(app, unsortedCurves, nextDockingPoint, predecessorCurve, ref sortedCurves);
                        if (startCurve != null)
                        {
                            sortedCurves.Append(startCurve);
                            nextDockingPoint = GetFarerPoint(nextDockingPoint, startCurve);
                            predecessorCurve = startCurve;
                        }

                        loops++;
                    }
                }
            }
            return sortedCurves;
        }

        /// <summary>
        /// Returns a reversed copy of a Line or Arc; an arc is rebuilt from its swapped end points
        /// and its normalized midpoint, which keeps its bulge on the same side. Any other curve
        /// type comes back unchanged, still in its original direction.
        /// </summary>
        public static Curve GetInvertedCurve(UIApplication app, Curve inputCurve)
        {
            if (inputCurve is Line || inputCurve is Arc)
            {
                if (inputCurve is Line)
                {
                    return CreateLine(app, GetEndPoint(inputCurve, 1), GetEndPoint(inputCurve, 0));
                }

                var midle = inputCurve.Evaluate(0.5, true);
                return CreateArc(app, GetEndPoint(inputCurve, 1), GetEndPoint(inputCurve, 0), midle);
            }
            else
            {
                return inputCurve;
            }
        }

        public static CurveArray GetInvertedCurveArray(UIApplication app, CurveArray inputCurves)
        {
            var result = new CurveArray();
            foreach (Curve c in inputCurves)
            {
                result.Append(GetInvertedCurve(app, c));
            }

            return result;
        }

        /// <summary>
        /// These three tests compare end points with XYZ.IsAlmostEqualTo, so they use Revit's
        /// default tolerance rather than the AlmostEqual helper.
        /// </summary>
        public static bool IsAppendingByStartPoint(Curve c, XYZ dockingPoint)
        {
            return GetEndPoint(c, 0).IsAlmostEqualTo(dockingPoint);
        }

        public static bool IsAppendingByEndPoint(Curve c, XYZ dockingPoint)
        {
            return GetEndPoint(c, 1).IsAlmostEqualTo(dockingPoint);
        }

        public static bool IsAppending(Curve c, XYZ dockingPoint)
        {
            return GetEndPoint(c, 0).IsAlmostEqualTo(dockingPoint) || GetEndPoint(c, 1).IsAlmostEqualTo(dockingPoint);
        }

        /// <summary>
        /// True when both curves share their end points in the same or opposite order and their
        /// normalized midpoints match; the midpoint check tells apart two arcs that share their
        /// ends but bulge to opposite sides.
        /// </summary>
        public static bool IsIdentical(Curve c1, Curve c2)
        {
            var middle = c1.Evaluate(0.5, true).IsAlmostEqualTo(c2.Evaluate(0.5, true));
            return (GetEndPoint(c1, 0).IsAlmostEqualTo(GetEndPoint(c2, 0)) &&
                    GetEndPoint(c1, 1).IsAlmostEqualTo(GetEndPoint(c2, 1)) &&
                    middle)
                   ||
                   (GetEndPoint(c1, 0).IsAlmostEqualTo(GetEndPoint(c2, 1)) &&
                    GetEndPoint(c1, 1).IsAlmostEqualTo(GetEndPoint(c2, 0)) &&
                    middle);
        }

        /// <summary>
        /// Matches end points in the same direction only, so a reversed copy of inputLine is not
        /// found here.
        /// </summary>
        public static bool Contains(CurveArray lines, Curve inputLine)
        {
            foreach (Curve line in lines)
            {
                if (AlmostEqual(GetEndPoint(line, 0), GetEndPoint(inputLine, 0)) && AlmostEqual(GetEndPoint(line, 1), GetEndPoint(inputLine, 1)))
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Returns the first unused curve touching dockingPoint, flipped when needed so it starts
        /// there. Used curves are detected by Contains and IsIdentical, so a flipped copy in sortedCurves still
        /// counts as used.
        /// </summary>
        public static Curve GetAppendingCurve(UIApplication app, CurveArray inputCurves, XYZ dockingPoint, Curve precedingCurve, ref CurveArray sortedCurves)
        {
            foreach (Curve c in inputCurves)
            {
                // Contains catches curves added as they are, and ContainsIdentical catches curves
                // added as flipped copies, so each input curve enters the chain at most once.
                if (!Contains(sortedCurves, c) && !ContainsIdentical(sortedCurves, c) && IsAppending(c, dockingPoint))
                {
                    // A curve that ends at the docking point is returned flipped so that its start
                    // point lies on the docking point.
                    if (IsAppendingByStartPoint(c, dockingPoint))
                    {
                        return c;
                    }
                    else
                    {
                        return GetInvertedCurve(app, c);
                    }
                }
            }

            return null;
        }

        private static bool ContainsIdentical(CurveArray curves, Curve inputCurve)
        {
            foreach (Curve curve in curves)
            {
                if (IsIdentical(curve, inputCurve))
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// True only when the point occurs exactly times times; for a list holding a point twice,
        /// times 2 gives true and times 1 gives false.
        /// </summary>
        public static bool Contains(ref List<XYZ> points, XYZ inputPoint, int times)
        {
            var times1 = 0;
            foreach (var point in points)
            {
                if (AlmostEqual(point, inputPoint))
                {
                    times1++;
                }
            }

            return times1 == times;
        }

        /// <summary>
        /// Finds a starting curve as the other overload does, but always takes the first open end
        /// and gives back through startPointIfPossible the end of that curve that lies away from
        /// the open end.
        /// </summary>
        public static Curve GetStartingCurve(UIApplication app, CurveArray chainLines, out XYZ startPointIfPossible)
        {
            var allEndPoints = new List<XYZ>();
            var distinctStartPoints = new List<XYZ>();
            foreach (Curve curve in chainLines) //iterate all chainLines
            {
                allEndPoints.Add(GetEndPoint(curve, 0)); //fill up allEndPoints list with Line start points
                allEndPoints.Add(GetEndPoint(curve, 1)); //fill up allEndPoints list with Line end points
            }

            foreach (var testPoint in allEndPoints) //iterate all allEndPoints
            {
                if (!Contains(ref allEndPoints, testPoint, 2))
                {
                    distinctStartPoints.Add(app.Application.Create.NewXYZ(testPoint));
                }
            }

            if (distinctStartPoints.Count > 0)
            {
                var distinctStartPoint = app.Application.Create.NewXYZ(distinctStartPoints[0]);
                foreach (Curve curve in chainLines) //iterate all chainLines
                {
                    // Check if curve has given distinc allEndPoints
                    if (IsAppending(curve, distinctStartPoint))
                    {
                        // For an open end at (0,0) and the curve (0,0)-(3,0), the out point is
                        // (3,0).
                        startPointIfPossible = GetFarerPoint(distinctStartPoint, curve);
                        // break, with curve
                        return curve;
                    }
                }
            }

            if (chainLines.Size > 0)
            {
                // A closed ring has no open end, so the first curve and its start point are used.
                startPointIfPossible = GetEndPoint(chainLines[0], 0);
                return chainLines[0];
            }

            // Reached only for an empty array; both the curve and the out point are null.
            startPointIfPossible = null;
            return null;
        }

        /// <summary>
        /// Runs the single-pass simplification times times, each pass working on the result of the
        /// one before, and returns the last result. For times 3, ca[0] comes from the input, ca[1]
        /// from ca[0] and ca[2] from ca[1]; a times of 1 or less gives one pass.
        /// </summary>
        public static CurveArray GetSimplifiedCurves(UIApplication app, CurveArray curves, int times)
        {
            var ca = new CurveArrArray();
            var callSimplifiedCurveArray = new CurveArray();
            foreach (Curve curve in curves)
            {
                callSimplifiedCurveArray.Append(curve);
            }

            ca.Append(GetSimplifiedCurves(app, callSimplifiedCurveArray));
            for (var i = 0; i < times - 1; i++)
            {
                ca.Append(GetSimplifiedCurves(app, ca[i]));
            }

            return ca[ca.Size - 1];
        }

        /// <summary>
        /// Passes non-line curves through unchanged and simplifies only the Lines. The output lists
        /// the non-lines first and then the simplified lines, so the input order is not kept.
        /// </summary>
        public static CurveArray GetSimplifiedCurves(UIApplication app, CurveArray curves)
        {
            var output = new CurveArray();
            var toReduce = new CurveArray();

            foreach (Curve c in curves)
            {
                if (c is Line)
                {
                    toReduce.Append(c);
                }
                else
                {
                    output.Append(c);
                }
            }

            var lines = GetSimplifiedLines(app, toReduce);
            foreach (Curve c in lines)
            {
                output.Append(c);
            }

            return output;
        }

        /// <summary>
        /// Sorts the lines into CurveDirectionGroups, merges each group with GetFusionedCurves and
        /// removes duplicate results with GetUniqueCurves; an empty input gives an empty array.
        /// </summary>
        public static CurveArray GetSimplifiedLines(UIApplication app, CurveArray collinearLines)
        {
            var resultCurves = new CurveArray();
            if (collinearLines.Size > 0)
            {
                var subGroups = new List<CurveDirectionGroup>();
                foreach (Curve c in collinearLines)
                {
                    var isAdadable = false;
                    // There is no break, so a line joins every existing group that accepts it, not
                    // just the first one.
                    foreach (var group in subGroups)
                    {
                        if (group.isInsertable(c))
                        {
                            group.Add(c);
                            isAdadable = true;
                        }
                    }

                    if (subGroups.Count == 0)
                    {
                        isAdadable = false;
                    }

                    // A line that no group accepts starts a new group of its own.
                    if (!isAdadable)
                    {
                        var newSubGroup = new CurveDirectionGroup(app, c);
                        subGroups.Add(newSubGroup);
                    }
                }

                CurveArray DirectionGroupResultCurveArray = new CurveArray();
                foreach (var subgroup in subGroups)
                {
                    var directionedCurves = subgroup.GetFusionedCurves();
                    foreach (Curve c in directionedCurves)
                        DirectionGroupResultCurveArray.Append(c);
                }

                // Since one line can sit in more than one group, merged results can repeat;
                // GetUniqueCurves removes those repeats.
                resultCurves = GetUniqueCurves(DirectionGroupResultCurveArray);
            }

            return resultCurves;
        }

        /// <summary>
        /// Returns the crossing points of two curves only when Intersect reports Overlap; any other
        /// result gives an empty list, and List.Contains filters repeated points.
        /// </summary>
        public static List<XYZ> GetIntersectionResults(Curve curve1, Curve curve2)
        {
            var pointList = new List<XYZ>();
            var isIntersecting = new IntersectionResultArray();
            var curveResult = curve1.Intersect(curve2, out isIntersecting);
            if (curveResult == SetComparisonResult.Overlap)
            {
                if (!isIntersecting.IsEmpty)
                {
                    foreach (IntersectionResult r in isIntersecting)
                    {
                        if (null != r.XYZPoint && !pointList.Contains(r.XYZPoint))
                        {
                            pointList.Add(r.XYZPoint);
                        }
                    }
                }
            }

            return pointList;
        }

        /// <summary>
        /// Finds the point of wholeCurve that lies across from the middle of the chord, for example
        /// the top of an arc above its chord. It returns null when the helper curves do not cross
        /// in exactly two points or when wholeCurve is not hit.
        /// </summary>
        public static XYZ GetThirdCurvePointByIntersection(UIApplication app, Plane plane, Curve wholeCurve, Curve chord)
        {
            var resultPoint = app.Application.Create.NewXYZ(chord.Evaluate(0.5, true));
            var arcDistance = 5000.0;
            var chordLength = chord.Length;
            var startrad = 0.0;
            var endRad = 2 * Math.PI;


            // Both helper planes share the given normal and pass through one chord end each, so
            // the two helper curves lie parallel to that plane.
            var plane_Start = app.Application.Create.NewPlane(plane.Normal, GetEndPoint(chord, 0));
            var plane_End = app.Application.Create.NewPlane(plane.Normal, GetEndPoint(chord, 1));

            // CreateArc gets each plane, chordLength and the angle range 0 to 2π. Two equal
            // circles around the chord ends cross on the chord's perpendicular bisector; for a
            // chord from (0,0) to (2,0) and radius 2 they meet at (1, ±√3).
            var arc_Start = CreateArc(app, plane_Start, chordLength, startrad, endRad);
            var arc_End = CreateArc(app, plane_End, chordLength, startrad, endRad);


            var intersectedPoints = GetIntersectionResults(arc_Start, arc_End);
            if (intersectedPoints.Count == 2)
            {
                // The line through the two crossings is stretched by 5000 units at each end so
                // that it reaches wholeCurve even when the curve lies far from the chord.
                var vec = app.Application.Create.NewXYZ(intersectedPoints[1].Subtract(intersectedPoints[0]).Normalize().Multiply(arcDistance));
                var p1 = app.Application.Create.NewXYZ(intersectedPoints[0].Subtract(vec));
                var p2 = app.Application.Create.NewXYZ(intersectedPoints[1].Add(vec));

                var line = CreateLine(app, p1, p2);

                var allPoints = new List<XYZ>();
                var isIntersecting = new IntersectionResultArray();

                var curveResult = line.Intersect(wholeCurve, out isIntersecting);
                if (curveResult == SetComparisonResult.Overlap)
                {
                    if (!isIntersecting.IsEmpty)
                    {
                        for (var i = 0; i < isIntersecting.Size; i++)
                        {
                            if (null != isIntersecting[i].XYZPoint)
                            {
                                allPoints.Add(isIntersecting[i].XYZPoint);
                            }
                        }
                    }
                }

                if (allPoints.Count > 0)
                {
                    // When the line hits wholeCurve more than once, the hit nearest the chord
                    // midpoint is chosen.
                    var nearestPoint = GetNearestPoint(app, ref allPoints, chord.Evaluate(0.5, true));
                    return nearestPoint;
                }
            }

            return null;
        }

        /// <summary>
        /// Returns a copy of the point nearest to point, or null for an empty list. On a tie the
        /// first point is kept, and points 1000000 or more away are never chosen, so then null
        /// comes back as well.
        /// </summary>
        public static XYZ GetNearestPoint(UIApplication app, ref List<XYZ> allPoints, XYZ point)
        {
            XYZ resultPoint = null;
            if (allPoints.Count > 0)
            {
                var shortestDistance = 1000000.0;

                foreach (var evalPoint in allPoints)
                {
                    var distance = point.DistanceTo(evalPoint);
                    if (distance < shortestDistance)
                    {
                        shortestDistance = distance;
                        resultPoint = app.Application.Create.NewXYZ(evalPoint);
                    }
                }

                return resultPoint;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Steps along curve c by finding where it crosses a circle of radius segmentWidth around
        /// centerPoint in the plane. It returns true with the next point when the walk can go on,
        /// and false when the curve's end is reached or no usable crossing exists. The caller
        /// passes the last point in previousPoint so that the walk does not step backwards.
        /// </summary>
        public static bool GetNextIntersectionPoint(UIApplication app, Curve c, Plane plane, XYZ centerPoint, XYZ previousPoint, double segmentWidth, out XYZ intersectionPoint)
        {
            var planeXVec = plane.XVec;
            var planeYVec = plane.YVec;
            var p1 = app.Application.Create.NewXYZ(0, 0, 0);
            var p2 = app.Application.Create.NewXYZ(0, 0, 1);
            // End points are read directly when possible; if that throws, the first and last
            // points of the curve's tessellation are used.
            try
            {
                p1 = app.Application.Create.NewXYZ(GetEndPoint(c, 0));
                p2 = app.Application.Create.NewXYZ(GetEndPoint(c, 1));
            }
            catch
            {
                var p = c.Tessellate();
                p1 = app.Application.Create.NewXYZ(p[0]);
                p2 = app.Application.Create.NewXYZ(p[p.Count - 1]);
            }


            // isP1atCenter marks a walk that starts at the curve's first point; isLower marks a
            // curve end that lies inside the circle.
            var isP1atCenter = p1.IsAlmostEqualTo(centerPoint);
            var isLower = p2.DistanceTo(centerPoint) < segmentWidth;

            // Both radii equal segmentWidth and the angle range covers -π to π, which gives a full
            // circle in the plane's X and Y directions.
            var ellipse = CreateEllipse(app, centerPoint, segmentWidth, segmentWidth, planeXVec, planeYVec, -Math.PI, Math.PI);
            var midle = app.Application.Create.NewXYZ();


            var intersectedResults = new IntersectionResultArray();
            var curveResult = c.Intersect(ellipse, out intersectedResults);
            if (curveResult == SetComparisonResult.Overlap)
            {
                if (!intersectedResults.IsEmpty)
                {
                    // With one crossing, a walk from the start point returns it and goes on. If
                    // the end lies inside the circle the crossing is returned as the last step,
                    // otherwise the end point itself is.
                    if (intersectedResults.Size == 1)
                    {
                        if (isP1atCenter)
                        {
                            midle = app.Application.Create.NewXYZ(intersectedResults[0].XYZPoint);
                            intersectionPoint = app.Application.Create.NewXYZ(midle);
                            return true;
                        }
                        else if (isLower)
                        {
                            midle = app.Application.Create.NewXYZ(intersectedResults[0].XYZPoint);
                            intersectionPoint = app.Application.Create.NewXYZ(midle);
                            return false;
                        }
                        else
                        {
                            intersectionPoint = app.Application.Create.NewXYZ(p2);
                            return false;
                        }
                    }
                    else if (intersectedResults.Size == 2)
                    {
                        // With two crossings from the start point, the first crossing is used
                        // unless it lies within segmentWidth of the curve's end, in which case the
                        // second is taken.
                        if (isP1atCenter)
                        {
                            midle = app.Application.Create.NewXYZ(intersectedResults[0].XYZPoint);
                            var isLowerThanSegWidth = midle.DistanceTo(p2) < segmentWidth;

                            if (isLowerThanSegWidth)
                            {
                                midle = app.Application.Create.NewXYZ(intersectedResults[1].XYZPoint);
                            }

                            intersectionPoint = app.Application.Create.NewXYZ(midle);
                            return true;
                        }
                        else if (isLower)
                        {
                            intersectionPoint = app.Application.Create.NewXYZ(p2);
                            return false;
                        }
                        else if (!isP1atCenter && !isLower)
                        {
                            // In the middle of the curve, one crossing is usually the point just
                            // left behind, so the other one is returned.
                            midle = app.Application.Create.NewXYZ(intersectedResults[0].XYZPoint);
                            if (midle.IsAlmostEqualTo(previousPoint))
                            {
                                midle = app.Application.Create.NewXYZ(intersectedResults[1].XYZPoint);
                            }

                            intersectionPoint = app.Application.Create.NewXYZ(midle);
                            return true;
                        }
                    }

                    // More than two crossings gives no next point, and neither does an empty
                    // result or a non-overlap result below.
                    intersectionPoint = null;
                    return false;
                }
                else
                {
                    intersectionPoint = null;
                    return false;
                }
            }

            intersectionPoint = null;
            return false;
        }
    }
}
