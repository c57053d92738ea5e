namespace RevitTCPServerPlugin
{
    using System;
    using System.Collections.Generic;
    using System.Windows.Threading;
    using Autodesk.Revit.Attributes;
    using Autodesk.Revit.UI;
    using Autodesk.Revit.DB;
    using Autodesk.Revit.DB.Structure;
    using System.Net;
    using System.Net.Sockets;
    using log4net;
    using Autodesk.Revit.DB.IFC;
    using System.Net.NetworkInformation;
    using System.Linq;

    #region RevitTCPServerPlugin class

    public partial class RevitTCPServerPlugin : IExternalApplication
    {

        public static bool isClockwise(UIApplication app, Arc arc)
        {
            // Any failure returns false, including a degenerate arc whose three points lie on one
            // line and give no plane. That makes it look the same as a counter-clockwise arc.
            try
            {
                XYZ p1 = GetEndPoint(arc, 0);
                XYZ p2 = arc.Evaluate(0.5, true);
                XYZ p3 = GetEndPoint(arc, 1);

                var l1 = CreateLine(app, p1, p2);
                var l2 = CreateLine(app, p2, p3);
                var l3 = CreateLine(app, p3, p1);

                var curveArray = new CurveArray();
                curveArray.Append(l1);
                curveArray.Append(l2);
                curveArray.Append(l3);

                var plane = app.Application.Create.NewPlane(curveArray);

                // The triangle from start, mid and end point is built in the order the arc runs,
                // so the normal Revit gives it encodes the direction of turn. Only the sign of Z
                // is checked, so an arc in a vertical plane, where Z is about 0, counts as not
                // clockwise.
                if (plane.Normal.Z > 0)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch
            {
                return false;
            }
        }

        public static bool isParallel(UIApplication app, Curve c1, Curve c2)
        {
             if (c1 is Line && c2 is Line
)
            {
                // Only the unit directions are compared, so parallel lines that are offset from
                // each other still return true. The sign is ignored, so lines that run in opposite
                // directions also count as parallel.
                XYZ dirV1 = app.Application.Create.NewXYZ(GetEndPoint(c1, 1).Subtract(GetEndPoint(c1, 0)).Normalize());
                XYZ dirV2 = app.Application.Create.NewXYZ(GetEndPoint(c2, 1).Subtract(GetEndPoint(c2, 0)).Normalize());

                if (AlmostEqual(dirV1, dirV2) || AlmostEqual(dirV1.Negate(), dirV2))
                {
                    return true;
                }
            }
            return false;
        }

        public static bool isCollinear(Curve c1, Curve c2)
        {
            if (c1 is Line
&& c2 is Line
)
            {
                return isCollinear(c1 as Line
, c2 as Line
);
            }
            return false;
        }

        public static bool isCollinear(Line c1, Line c2)
        {
            XYZ p1_1 = GetEndPoint(c1, 0);
            XYZ p1_2 = GetEndPoint(c1, 1);
            XYZ p2_1 = GetEndPoint(c2, 0);
            XYZ p2_2 = GetEndPoint(c2, 1);

            // Both end points of the second line must lie on the infinite line through the first.
            // Overlap of the segments is not required.
            return isCollinear(p1_1, p1_2, p2_1) && isCollinear(p1_1, p1_2, p2_2);
        }

        public static bool isCollinear(Line c, XYZ testPoint)
        {
            return isCollinear(GetEndPoint(c, 0), GetEndPoint(c, 1), testPoint);
        }

        public static bool isCollinear(XYZ p1, XYZ p2, XYZ testPoint)
        {
            // The test works on triangle area, not on distance from the line, so two far-apart
            // points with a small offset can count as collinear and two close points with a large
            // offset might not.
            double A = GetAreaFromTriangle(p1, p2, testPoint);

            // An exact zero needs its own branch, because GetToleranceFromDimension takes Math.Log
            // of the value and Log10(0) is negative infinity.
            if (A == 0)
            {
                return true;
            }
            else if (Math.Abs(A) < 0.0001)
            {
                return true;
            }
            else
            {
                // A is at least 0.0001 here, so this tolerance is one hundredth of the next power
                // of ten above A. Example: A = 0.5 gives ceil(log10 0.5) = 0, so the tolerance is
                // 10^-2 = 0.01.
                return AlmostEqual(A, 0.0, GetToleranceFromDimension(A));
            }
        }

        public static bool AlmostEqual(double d1, double d2, double tolerance)
        {
            // The band is half-open: d1 - tolerance <= d2 < d1 + tolerance, so the upper edge
            // itself does not count as equal.
            if ((d1 + tolerance > d2) && (d1 - tolerance <= d2))
            {
                return true;
            }

            return false;
        }

        public static int GetMaxDimension(double number)
        {
            // Only a positive number is valid. Zero gives negative infinity and a negative number
            // gives NaN, and casting either of these to int gives an undefined value.
            double exponent = Math.Log(number, 10);

            // This is the count of digits before the decimal point, rounded up. Example: 250 gives
            // log10 = 2.4, which becomes 3, and 0.03 gives -1.5, which becomes -1.
            return (int)Math.Ceiling(exponent);
        }

        public static double GetToleranceFromDimension(double value)
        {
            int MaxDimension = RevitTCPServerPlugin.GetMaxDimension(value);

            // Example: a value of 250 gives dimension 3 and a tolerance of 10^1 = 10.
            return Math.Pow(10, MaxDimension - 2);     // Two orders of magnitude smaller
        }

        /// <summary>
        /// Calculates area of a triangle.
        /// </summary>
        /// <param name="A">Point 1.</param>
        /// <param name="B">Point 2.</param>
        /// <param name="C">Point 3.</param>
        /// <returns>Value of the triangle area (consinder that revit dimension is in feet).</returns>
        public static double GetAreaFromTriangle(XYZ A, XYZ B, XYZ C)
        {
            // Heron's formula gives an unsigned area from the three side lengths, so the result
            // never tells on which side of p1-p2 the third point lies.
            double distanceAB = A.DistanceTo(B);
            double distanceBC = B.DistanceTo(C);
            double distanceCA = C.DistanceTo(A);

            double s = (distanceAB + distanceBC + distanceCA) / 2.0;

            // Math.Abs guards against tiny negative factors from rounding when the points are
            // nearly collinear, which would otherwise make Math.Sqrt return NaN. Example: sides 3,
            // 4, 5 give s = 6 and sqrt(6*3*2*1) = 6.
            return Math.Sqrt(s * Math.Abs(s - distanceAB) * Math.Abs(s - distanceBC) * Math.Abs(s - distanceCA));
        }

        /// <summary>
        /// This method removes all but the longest sections of crossing lines, which are crossing the entire
        /// structure. And where there is no line crossing only take into account the full lines.
        /// All remnant lines are grouped to form the rings and moreover grouped into the CurveArrayArray.
        /// </summary>
        /// <param name="app">UIApplication of Revit, basically where you are in the moment.</param>
        /// <param name="curves1">Array of curves to be shortened, grouped and rearranged.</param>
        /// <returns>Array with groups of curves, which form closed shapes ready to be outlined.</returns>
        public static CurveArrArray GetDividedOffset(UIApplication app, CurveArray curves1)
        {
            CurveArrArray arrayCurvesArray = new CurveArrArray();
            CurveArray remnantCurves = new CurveArray();
            List<InterSectionPair> intersectionPairs = new List<InterSectionPair>();

            // Get Intersection results
            foreach (Curve outerCurve in curves1)
            {
                bool isReplacedCurve = false;

                foreach (Curve innerCurve in curves1)
                {
                    if (!IsIdentical(outerCurve, innerCurve))
                    {
                        IntersectionResultArray intersectionResults1 = new IntersectionResultArray();
                        var result = outerCurve.Intersect(innerCurve, out intersectionResults1);

                        if (result == SetComparisonResult.Overlap && !intersectionResults1.IsEmpty)
                        {
                            foreach (IntersectionResult intersectionResult1 in intersectionResults1)
                            {
                                // A touch at a shared end point is not a crossing. Without this
                                // filter, curves that meet corner to corner would be split.
                                if (intersectionResult1.XYZPoint != null &&
                                    !intersectionResult1.XYZPoint.IsAlmostEqualTo(GetEndPoint(outerCurve, 0)) &&
                                    !intersectionResult1.XYZPoint.IsAlmostEqualTo(GetEndPoint(outerCurve)) &&
                                    !intersectionResult1.XYZPoint.IsAlmostEqualTo(GetEndPoint(innerCurve, 0))
 &&
                                    !intersectionResult1.XYZPoint.IsAlmostEqualTo(GetEndPoint(innerCurve)))
                                {
                                    InterSectionPair isp = new InterSectionPair(app, outerCurve, innerCurve, intersectionResult1.XYZPoint);

                                    // Whether two pairs count as duplicates depends on how
                                    // InterSectionPair defines equality. Each crossing is seen
                                    // from both curves, once as the outer curve and once as the
                                    // inner curve.
                                    if (!intersectionPairs.Contains(isp))
                                    {
                                        intersectionPairs.Add(isp);
                                        isReplacedCurve = true;
                                    }
                                }
                            }
                        }
                    }
                }

                // Only curves that cross nothing in their interior pass through unchanged. A
                // crossed curve is dropped here and is only added back later as one trimmed piece
                // per crossing.
                if (!isReplacedCurve)
                {
                    remnantCurves.Append(outerCurve);
                }
            }

            List<Curve> remnantCurveList = new List<Curve>();
            foreach (Curve remnantCurve in remnantCurves)
            {
                remnantCurveList.Add(remnantCurve);
            }

            foreach (InterSectionPair intersectionPair in intersectionPairs)
            {
                // cut first part
                Curve curveSegment1 = GetCurvePart(app, intersectionPair.curve1, GetEndPoint(intersectionPair.curve1, 0), intersectionPair.intersectionPoint);

                // cut second part
                Curve curveSegment2 = GetCurvePart(app, intersectionPair.curve1, intersectionPair.intersectionPoint, GetEndPoint(intersectionPair.curve1));

                // IdentifiedRings
                CurveArrArray rings1 = RevitTCPServerPlugin.GetRings(app, ref remnantCurveList, intersectionPair.intersectionPoint);

                // Get Lengthes of both outer ends on the rings
                XYZ pointOnRing1 = GetEndPoint(intersectionPair.curve1, 0);
                XYZ pointOnRing2 = GetEndPoint(intersectionPair.curve1);

                double ring_length_val1 = RevitTCPServerPlugin.GetRingLength(ref rings1, pointOnRing1);
                double ring_length_val2 = RevitTCPServerPlugin.GetRingLength(ref rings1, pointOnRing2);

                // The piece whose far end lies on the longer ring is kept. If the lengths are
                // equal, including both being 0 when neither end touches a ring, the second piece
                // wins.
                if (ring_length_val1 > ring_length_val2)
                {
                    remnantCurves.Append(curveSegment1);
                }
                else
                {
                    remnantCurves.Append(curveSegment2);
                }
            }

            List<Curve> remnantCurveList1 = new List<Curve>();
            foreach (Curve remnantCurve in remnantCurves)
            {
                remnantCurveList1.Add(remnantCurve);
            }

            // Groups that hold only one curve are removed by GetRings, so pieces that stay loose
            // do not appear in the result.
            CurveArrArray lastGroupings = RevitTCPServerPlugin.GetRings(app, ref remnantCurveList1);

            return lastGroupings;
        }

        public static bool isClosedRing(CurveArray ring)
        {

            // An empty ring counts as not closed.
            if (ring.Size > 0)
            {
                List<XYZ> endPoints = new List<XYZ>();
                List<XYZ> points = new List<XYZ>();

                foreach (Curve c in ring)
                {
                    endPoints.Add(GetEndPoint(c, 0));
                    endPoints.Add(GetEndPoint(c));
                }

                foreach (XYZ p in endPoints)
                {
                    if (!ContainsCirca(ref points, p))
                    {
                        points.Add(p);
                    }
                }

                foreach (XYZ p1 in points)
                {
                    // Each distinct end point must occur at least twice among all ends, which is
                    // the test for a closed chain. A point used three times, as at a T-junction,
                    // still passes.
                    if (!ContainsCirca(ref endPoints, p1, 2))
                    {
                        return false;
                    }
                }

                return true;
            }

            return false;
        }

        public static bool ContainsCirca(ref List<XYZ> points, XYZ inputPoint, int times)
        {
            int count = 0;
            foreach (XYZ p in points)
            {
                if (AlmostEqual(p, inputPoint))
                {
                    count++;
                }
            }

            return (count >= times);
        }

        public static bool IsInnerIntersected(Curve inputCurve, CurveArray polygon)
        {
            foreach (Curve c in polygon)
            {
                if (IsInnerIntersected(inputCurve, c))
                {
                    return true;
                }
            }

            return false;
        }

        public static bool IsInnerIntersected(Curve curve1, Curve curve2)
        {
            IntersectionResultArray intersectionResults1 = new IntersectionResultArray();
            var resultInner = curve1.Intersect(curve2, out intersectionResults1);

            if ((resultInner == SetComparisonResult.Overlap) && (!intersectionResults1.IsEmpty))
            {
                foreach (IntersectionResult intersectionResult1 in intersectionResults1)
                {
                    if (intersectionResult1.XYZPoint != null &&
                        !intersectionResult1.XYZPoint.IsAlmostEqualTo(GetEndPoint(curve1, 0)) &&
                        !intersectionResult1.XYZPoint.IsAlmostEqualTo(GetEndPoint(curve1)) &&
                        !intersectionResult1.XYZPoint.IsAlmostEqualTo(GetEndPoint(curve2, 0)) &&
                        !intersectionResult1.XYZPoint.IsAlmostEqualTo(GetEndPoint(curve2)))
                    {
                        return true;
                    }
                }
            }

            return false;
        }

        public Autodesk.Revit.DB.CurveArray GetIntersectedNooseCurves(Autodesk.Revit.DB.CurveArray shortenedOffsettedCurves)
        {
            Autodesk.Revit.DB.CurveArray arrayCurvesArray = new Autodesk.Revit.DB.CurveArray();
            Autodesk.Revit.DB.CurveArray remnantCurves = new Autodesk.Revit.DB.CurveArray();
            System.Collections.Generic.List<Autodesk.Revit.DB.Curve> intersectionPairs = new System.Collections.Generic.List<Autodesk.Revit.DB.Curve>();

            // Get Intersection results
            foreach (Autodesk.Revit.DB.Curve outerCurve in shortenedOffsettedCurves)
            {
                foreach (Autodesk.Revit.DB.Curve innerCurve in shortenedOffsettedCurves)
                {
                    if (!IsIdentical(outerCurve, innerCurve))
                    {
                        if (IsInnerIntersected(outerCurve, innerCurve))
                        {
                            if (!Contains(ref intersectionPairs, outerCurve))
                            {
                                intersectionPairs.Add(outerCurve);
                            }
                        }
                    }
                }
            }

            foreach (Autodesk.Revit.DB.Curve remnantCurve in intersectionPairs)
            {
                arrayCurvesArray.Append(remnantCurve);
            }

            return arrayCurvesArray;
        }

        public List<XYZ> GetNooses(CurveArray shortenedOffsettedCurves)
        {
            List<XYZ> nooses = new List<XYZ>();
            List<XYZ> noosePoints = new List<XYZ>();

            foreach (Curve outerCurve in shortenedOffsettedCurves)
            {
                foreach (Curve innerCurve in shortenedOffsettedCurves)
                {
                    if (!IsIdentical(outerCurve, innerCurve))
                    {
                        noosePoints.AddRange(GetInnerIntersectionResults(outerCurve, innerCurve));
                    }
                }
            }

            foreach (XYZ noosePoint in noosePoints)
            {
                if (!Contains(ref nooses, noosePoint))
                {
                    nooses.Add(noosePoint);
                }
            }

            return nooses;
        }

        public bool isNearlyEqual(double isValue, double shouldBeValue)
        {
            // The tolerance is absolute, so it is only suitable for values of about unit size.
            double tolerance = 0.0000001;
            return isAlmostEqual(isValue, shouldBeValue, tolerance);
        }
        public static bool AlmostEqual(double d1, double d2)
        {
            /*
           * 12.5 = feet
           * 2 = meter
           * 
           * feet - abstand zweier punkte im rvt intern, der abstand zweier punkte also eine x beliebige m;
           * 
           * feet zu meter: 1d = 0.30480 meter
            */

            int significantPrecission = 3;

            // Both values are rounded to three decimals, in feet, before they are compared. Two
            // values just either side of a rounding boundary, such as 0.0004999 and 0.0005,
            // therefore compare unequal even though they are close.
            return Math.Round(d1, significantPrecission) == Math.Round(d2, significantPrecission);
        }

        /// <summary>
        /// Gets all intersection results from one group to the other group
        /// </summary>
        /// <param name="curves1"></param>
        /// <param name="curves2"></param>
        /// <returns></returns>
        public static List<XYZ> GetAllIntersectionResults(CurveArray curves1, CurveArray curves2)
        {
            List<XYZ> results = new List<XYZ>();

            // Get Intersection results
            foreach (Curve outer in curves1)
            {
                foreach (Curve inner in curves2)
                {
                    IntersectionResultArray intersectionResults1 = new IntersectionResultArray();
                    SetComparisonResult result = outer.Intersect(inner, out intersectionResults1);

                    if (result == SetComparisonResult.Overlap && !intersectionResults1.IsEmpty)
                    {
                        foreach (IntersectionResult intersectionResult in intersectionResults1)
                        {
                            if (intersectionResult.XYZPoint != null)
                            {
                                results.Add(intersectionResult.XYZPoint);
                            }
                        }
                    }
                }
            }

            return results;
        }

        /// <summary>
        /// Gets all intersection "identities" from one group to the other group.
        /// The resulting output is exactly between group1 and group2.
        /// The intersection results do not effectively double as so the
        /// output is the exact number of intersections between group1 and
        /// group2.
        /// </summary>
        /// <param name="curves1"></param>
        /// <param name="curves2"></param>
        /// <returns></returns>
        public static List<XYZ> GetIntersectionResults(CurveArray curves1, CurveArray curves2)
        {
            List<XYZ> cleanedUpList = new List<XYZ>();
            List<XYZ> results = GetAllIntersectionResults(curves1, curves2);

            foreach (XYZ result in results)
            {
                if (!Contains(ref cleanedUpList, result))
                {
                    cleanedUpList.Add(result);
                }
            }

            return cleanedUpList;
        }

        public bool isOnCurve(XYZ point, Curve c)
        {
            return AlmostEqual(c.Distance(point), 0.0);
        }

        public bool isIntersected(ref List<XYZ> intersectionPoints, Curve curve)
        {
            for (int i1 = 0; i1 < intersectionPoints.Count; i1++)
            {
                if (isOnCurve(intersectionPoints[i1], curve))
                {
                    return true;
                }
            }

            return false;
        }

        public List<List<int>> GetIntersectionIndices(ref List<XYZ> intersectionPoints, CurveArray extendedOffsetGroup)
        {
            List<List<int>> indices = new List<List<int>>();

            for (int i = 0; i < intersectionPoints.Count; i++)
            {
                List<int> indexValue = new List<int>();

                for (int i1 = 0; i1 < extendedOffsetGroup.Size; i1++)
                {
                    if (isOnCurve(intersectionPoints[i], extendedOffsetGroup[i1]))
                    {
                        indexValue.Add(i1);
                    }
                }

                indices.Add(indexValue);
            }

            return indices;
        }

        /// <summary>
        /// Gets the ring with the maximum ring length.
        /// </summary>
        /// <param name="rings">Rings input to be checked against another.</param>
        /// <returns>Returns the longest ring.</returns>
        public static CurveArray GetMaximumRing(ref CurveArrArray rings)
        {
            double maxRingLength = 0;
            int maxRingIndex = -1;
            int ringIndexCounter = -1;

            foreach (CurveArray ring in rings)
            {
                ringIndexCounter++;
                double ringLengthValue = GetRingLength(ring);

                // Rings of zero length can never win, so for an empty collection, or rings of
                // length 0 only, the result is null.
                if (ringLengthValue > maxRingLength)
                {
                    maxRingLength = ringLengthValue;
                    maxRingIndex = ringIndexCounter;
                }
            }

            if (maxRingIndex > -1)
            {
                return rings[maxRingIndex];
            }

            return null;
        }

        /// <summary>
        /// Gets the ring length on the input basis.
        /// </summary>
        /// <param name="rings">Rings, where the start/end point is on.</param>
        /// <param name="pointOnRing">StartPoint or EndPoint, which should be on the rings.</param>
        /// <returns>Returns the length of the ring.</returns>
        public static double GetRingLength(ref CurveArrArray rings, XYZ pointOnRing)
        {
            double summarizedRingLength = 0;

            foreach (CurveArray ring in rings)
            {
                bool isPointOnRing = false;
                double lengthValue = 0;

                foreach (Curve curve in ring)
                {
                    lengthValue = lengthValue + curve.Length;
                    // A ring counts if any curve in it starts or ends at the point. Its full
                    // length is added, and when several rings touch the point their lengths are
                    // summed.
                    if (GetEndPoint(curve, 0).IsAlmostEqualTo(pointOnRing) || GetEndPoint(curve).IsAlmostEqualTo(pointOnRing))
                    {
                        isPointOnRing = true;
                    }
                }

                if (isPointOnRing)
                {
                    summarizedRingLength = summarizedRingLength + lengthValue;
                }
            }

            return summarizedRingLength;
        }

        /// <summary>
        /// Identifies the inserted curves and creates groups out of them, where any curve is logically met to be closed.
        /// 
        /// Here you have the chance to provide loops also, where students could insert more than one closed cycle.
        /// Single curves without closed loops are sorted out.
        /// </summary>
        /// <param name="app">UIApplication of Revit.</param>
        /// <param name="unGroupedCurves">Curves to be grouped.</param>
        public static CurveArrArray GetRings(UIApplication app, CurveArray unGroupedCurves)
        {
            List<Curve> curves = new List<Curve>();
            foreach (Curve c in unGroupedCurves)
            {
                curves.Add(c);
            }

            return RevitTCPServerPlugin.GetRings(app, ref curves);
        }

        /// <summary>
        /// Adds the curve to the first group that it reaches and merges every other group that it
        /// reaches into that one. Returns false when it reaches no group.
        /// </summary>
        private static bool JoinCurveToGroups(List<CurveGroup> curveGroups, Curve c, Func<CurveGroup, bool> reaches)
        {
            CurveGroup firstGroup = null;
            foreach (CurveGroup group in curveGroups.Where(reaches).ToList())
            {
                if (firstGroup == null)
                {
                    group.curves.Add(c);
                    firstGroup = group;
                }
                else
                {
                    firstGroup.curves.AddRange(group.curves);
                    curveGroups.Remove(group);
                }
            }
            return firstGroup != null;
        }

        /// <summary>
        /// Identifies the inserted curves and creates groups out of them, where any curve is logically met to be closed.
        /// 
        /// Here you have the chance to provide loops also, where students could insert more than one closed cycle.
        /// Single curves without closed loops are sorted out.
        /// </summary>
        /// <param name="app">UIApplication of Revit.</param>
        /// <param name="unGroupedCurves">Curves to be grouped.</param>
        public static CurveArrArray GetRings(UIApplication app, ref List<Curve> unGroupedCurves)
        {
            List<CurveGroup> curveGroups = new List<CurveGroup>();
            CurveArrArray rings = new CurveArrArray();

            foreach (Curve c in unGroupedCurves)
            {
                // A curve that reaches several groups joins the first of them, and the other
                // groups it reaches are merged into that one.
                bool hasAppended = JoinCurveToGroups(curveGroups, c, group => group.HasAppendingCurve(c));

                if (!hasAppended)
                {
                    // 0.02 is the joining tolerance passed to every new group, in Revit internal
                    // units of feet.
                    curveGroups.Add(new CurveGroup(app, c, 0.02));
                }
            }

            foreach (CurveGroup group in curveGroups)
            {
                // Groups with a single curve are dropped. GetRingsExtended keeps them, which is
                // the only difference between the two.
                if (group.curves.Count > 1)
                {
                    CurveArray ring = new CurveArray();
                    foreach (Curve innerCurve in group.curves)
                    {
                        ring.Append(innerCurve);
                    }

                    rings.Append(ring);
                }
            }

            return rings;
        }

        public static CurveArrArray GetRingsExtended(UIApplication app, CurveArray inputCurves)
        {
            List<Curve> curves = new List<Curve>();
            foreach (Curve c in inputCurves)
            {
                curves.Add(c);
            }

            return RevitTCPServerPlugin.GetRingsExtended(app, ref curves);
        }

        public static CurveArrArray GetRingsExtended(UIApplication app, ref List<Curve> unGroupedCurves)
        {
            List<CurveGroup> curveGroups = new List<CurveGroup>();
            CurveArrArray rings = new CurveArrArray();

            foreach (Curve c in unGroupedCurves)
            {
                bool hasAppended = JoinCurveToGroups(curveGroups, c, group => group.HasAppendingCurve(c));

                if (!hasAppended)
                {
                    curveGroups.Add(new CurveGroup(app, c, 0.02));
                }
            }

            foreach (CurveGroup group in curveGroups)
            {
                if (group.curves.Count > 0)
                {
                    CurveArray ring = new CurveArray();
                    foreach (Curve innerCurve in group.curves)
                    {
                        ring.Append(innerCurve);
                    }

                    rings.Append(ring);
                }
            }

            return rings;
        }

        /// <summary>
        /// Identifies the inserted curves and creates groups out of them, where any curve is logically met to be closed.
        /// 
        /// Here you have the chance to provide loops also, where students could insert more than one closed cycle.
        /// Single curves without closed loops are sorted out.
        /// </summary>
        /// <param name="app">UIApplication of Revit.</param>
        /// <param name="unGroupedCurves">Curves to be grouped.</param>
        /// <param name="intersectionPoint">Intersection point taken into account while grouping.</param>
        public static CurveArrArray GetRings(UIApplication app, ref List<Curve> unGroupedCurves, XYZ intersectionPoint)
        {
            List<CurveGroup> curveGroups = new List<CurveGroup>();
            CurveArrArray rings = new Autodesk.Revit.DB.CurveArrArray();

            // Identify the rings from the unGrouped Curves

            foreach (Curve c in unGroupedCurves)
            {
                // The intersection point is passed along so that a curve which only reaches
                // the crossing point can still join a group.
                bool hasAppended = JoinCurveToGroups(curveGroups, c, group => group.HasAppendingCurve(c, intersectionPoint));

                if (!hasAppended)
                {
                    curveGroups.Add(new CurveGroup(app, c, 0.02));
                }
            }

            foreach (CurveGroup group in curveGroups)
            {
                if (group.curves.Count > 1)
                {
                    Autodesk.Revit.DB.CurveArray ring = new Autodesk.Revit.DB.CurveArray();
                    foreach (Curve innerCurve in group.curves)
                    {
                        ring.Append(innerCurve);
                    }

                    rings.Append(ring);
                }
            }

            return rings;
        }

        /// <summary>
        /// Gets a list of curves, where an outer curve is evaluated in a set of sub-curves.
        /// 
        /// The input curve is reflected which a vertical plane (normal is in parallel to WY), and afterwards
        /// the width of the segment is going to be evaluated as vertical distance of the reflected curve.
        /// 
        /// If parameter "hasToBeFilledUp" is set to true, the last segment is extended to be tangental to the
        /// end point of the input curve, even if the segment width is bigger than then the outer end.
        /// </summary>
        /// <param name="c">Input curve to which is going to be evaluated.</param>
        /// <param name="plane">Plane, is the input curve located at (round defaults to WY plane).</param>
        /// <param name="segmentWidth">Width of the segment to be called for interpolating the round shape.</param>
        /// <param name="hasToBeFilledUp">Method has an option to have the last segment 
        /// extended so it is tangental to the end of the original input curve,
        /// or handle the segments as the width is to big for the evaluated.'/></param>
        /// <returns>Returns the evaluation of input curve.</returns>
        public static List<Curve> GetCurvedEvaluatedLinesFromCurve(UIApplication app, Curve c, Plane plane, double segmentWidth, bool hasToBeFilledUp)
        {
            List<Curve> evaluatedCurves = new List<Curve>();
            bool isTesselated = false;

            XYZ startPoint = app.Application.Create.NewXYZ(0, 0, 0);
            XYZ endPoint = app.Application.Create.NewXYZ(0, 0, 1);

            // The defaults (0,0,0) and (0,0,1) remain only if an arc or ellipse cast returns null,
            // which the type checks above rule out.
            if (!(c is Autodesk.Revit.DB.Ellipse) && !(c is Autodesk.Revit.DB.Arc))
            {
                startPoint = GetEndPoint(c, 0);
                endPoint = GetEndPoint(c);
            }
            else
            {
                if (c is Autodesk.Revit.DB.Ellipse)
                {
                    Autodesk.Revit.DB.Ellipse ellipse = c as Autodesk.Revit.DB.Ellipse;
                    if (ellipse != null)
                    {
                        // When the end points cannot be read, as can happen with a closed or
                        // unbound curve, the first and last tessellation points are used instead,
                        // and the flag records this for the fill-up step.
                        try
                        {
                            startPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(ellipse, 0));
                            endPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(ellipse));
                        }
                        catch
                        {
                            isTesselated = true;
                            IList<XYZ> tesselatedPoints = ellipse.Tessellate();

                            startPoint = app.Application.Create.NewXYZ(tesselatedPoints[0]);
                            endPoint = app.Application.Create.NewXYZ(tesselatedPoints[tesselatedPoints.Count - 1]);
                        }
                    }
                }

                if (c is Autodesk.Revit.DB.Arc)
                {
                    Autodesk.Revit.DB.Arc arc = c as Autodesk.Revit.DB.Arc;
                    if (arc != null)
                    {
                        try
                        {

                            startPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(arc, 0));
                            endPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(arc));
                        }
                        catch
                        {
                            isTesselated = true;
                            IList<XYZ> tesselatedPoints = arc.Tessellate();

                            startPoint = app.Application.Create.NewXYZ(tesselatedPoints[0]);
                            endPoint = app.Application.Create.NewXYZ(tesselatedPoints[tesselatedPoints.Count - 1]);
                        }
                    }
                }
            }

            XYZ intersectionPoint = null;
            XYZ segmentStartPoint = app.Application.Create.NewXYZ(startPoint);
            XYZ segmentEndPoint = app.Application.Create.NewXYZ(startPoint);

            List<XYZ> intersectionPoints = new List<XYZ>();
            intersectionPoints.Add(startPoint);

            // Each step passes in the previous start as the segment end, so the search can move
            // away from the point already reached. The loop relies on GetNextIntersectionPoint
            // eventually returning false.
            while (RevitTCPServerPlugin.GetNextIntersectionPoint(app, c, plane, segmentStartPoint, segmentEndPoint, segmentWidth, out intersectionPoint))
            {
                if (intersectionPoint != null)
                {
                    intersectionPoints.Add(intersectionPoint);

                    segmentEndPoint = app.Application.Create.NewXYZ(segmentStartPoint);
                    segmentStartPoint = app.Application.Create.NewXYZ(intersectionPoint);
                }
            }

            // After the loop, intersectionPoint holds the last value set by the out argument, so
            // that point can be added twice. This gives a zero-length pair that CreateLine would
            // have to accept.
            if (intersectionPoint != null)
            {
                intersectionPoints.Add(intersectionPoint);
            }

            // The end point is only added for curves that were tessellated, even when
            // hasToBeFilledUp is set.
            if (hasToBeFilledUp && (intersectionPoint == null || !endPoint.IsAlmostEqualTo(intersectionPoint)))
            {
                if (isTesselated)
                {
                    intersectionPoints.Add(endPoint);
                }
            }

            // Consecutive points become straight chords. With fewer than two points the result is
            // empty.
            if (intersectionPoints.Count > 1)
            {
                for (int i = 1; i < intersectionPoints.Count; i++)
                {
                    evaluatedCurves.Add(RevitTCPServerPlugin.CreateLine(app, intersectionPoints[i - 1], intersectionPoints[i]));
                }
            }

            // Replace each segment by an arc through a third point on the curve, where one is found
            List<Curve> arcs = new List<Curve>();
            foreach (Curve evaluatedCurve in evaluatedCurves)
            {
                XYZ thirdCurvePoint = RevitTCPServerPlugin.GetThirdCurvePointByIntersection(app, plane, c, evaluatedCurve);

                if (thirdCurvePoint == null)
                {
                    arcs.Add(evaluatedCurve);
                }
                else
                {
                    var arc = RevitTCPServerPlugin.CreateArc(app, RevitTCPServerPlugin.GetEndPoint(evaluatedCurve, 0), RevitTCPServerPlugin.GetEndPoint(evaluatedCurve), thirdCurvePoint);

                    // A segment for which CreateArc returns null is dropped, not kept as a line,
                    // which leaves a gap in the chain.
                    if (arc != null)
                    {
                        arcs.Add(arc);
                    }
                }
            }

            return arcs;
        }
    }

    #endregion RevitTCPServerPlugin class
}
