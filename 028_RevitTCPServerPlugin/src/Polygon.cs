/*
 * Builds offset outlines around a chain of Revit curves and can draw them as detail curves. Each
 * constructor copies the input curves into one shared array and then wraps every curve in a
 * CurveSegment that is handed that full array. The offset methods visit each segment and find the
 * segments that touch its start and end. They intersect the segment's extended offset lines with
 * the neighbours' offset lines, or with orthogonal end lines where a membrane end has no
 * neighbour. Each side keeps only the intersection nearest the docking point, and with two points
 * the offset curve is trimmed between them into a line or an arc.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using System;
using System.Collections.Generic;
using System.Linq;

namespace RevitTCPServerPlugin
{
    /// <summary>
    /// Holds one chain or set of rings of curves together with the offset settings that every
    /// segment built from it shares.
    /// </summary>
    public class Polygon
    {
        /// <summary>
        /// Revit application used to create points, lines and arcs and, in Draw, to reach the
        /// active document and view.
        /// </summary>
        public UIApplication app;

        /// <summary>
        /// Offset distance given to each CurveSegment; every constructor overwrites this default.
        /// </summary>
        public double offset = 1;

        /// <summary>
        /// Plane passed to every segment and used when the membrane outline is split into evaluated
        /// pieces.
        /// </summary>
        public Plane m_plane;

        /// <summary>
        /// Set only by the ring constructor, as a new XYZ copied from its argument; stays null with
        /// the other constructors.
        /// </summary>
        public XYZ beginningPoint;

        public XYZ endingPoint;

        /// <summary>
        /// Chooses the offset side in the methods that take no side argument; the overload
        /// GetOffsettedCurves(bool) ignores it.
        /// </summary>
        public bool isInside = true;

        /// <summary>
        /// Only the ring constructor sets this; the other constructors keep the default.
        /// </summary>
        public double segmentWidth = 1.2;

        /// <summary>
        /// Only the ring constructor sets this; the other constructors keep the default.
        /// </summary>
        public bool hasToBeFilledUp = true;

        /// <summary>
        /// Every input curve, flattened into one array; each CurveSegment receives this same array.
        /// </summary>
        public CurveArray polygon = new CurveArray();

        /// <summary>
        /// Only the ring constructor fills this, and only with the curves of the first ring; it
        /// stays empty otherwise, so isMembraneMember is then false for every curve.
        /// </summary>
        public CurveArray membranePolygon = new CurveArray();

        /// <summary>
        /// One CurveSegment per curve in polygon, in the same order; every neighbour search scans
        /// this list.
        /// </summary>
        public List<CurveSegment> segments = new List<CurveSegment>();

        public int Count
        {
            get { return segments.Count; }
        }

        //CurveSegments could be long or round curves.
        //If it's long, it consist of one curve, if is round it consist of more curves
        // Curve: long, Segments: long curves
        public Polygon(CurveArray inputPolygon, CurveArray missingCurves, double offset, bool isInside, Plane plane, UIApplication app)
        {
            // The whole input is copied into polygon before any segment is built, so every
            // CurveSegment sees the complete chain rather than a partly filled array.
            this.app = app;
            this.offset = offset;
            this.isInside = isInside;
            m_plane = plane;
            foreach (Curve curve in inputPolygon)
            {
                polygon.Append(curve);
            }

            // CurveSegments are separated to different curves 
            // offset and reference line calculations are easier
            foreach (Curve curve in polygon)
            {
                CurveSegment segment = new CurveSegment(curve, polygon, plane, offset, app, isInside);
                segments.Add(segment);
            }
        }

        // Curve: long, Segments: long curves
        public Polygon(CurveArray inputPolygon, double offset, bool isInside, Plane plane, UIApplication app)
        {
            // Same set-up as the other chain constructor: all curves are appended first and
            // segments are built afterwards over the finished array.
            this.app = app;
            this.offset = offset;
            this.isInside = isInside;
            m_plane = plane;
            foreach (Curve curve in inputPolygon)
            {
                polygon.Append(curve);
            }
            foreach (Curve curve in polygon)
            {
                CurveSegment segment = new CurveSegment(curve, polygon, plane, offset, app, isInside);
                segments.Add(segment);
            }
        }

        // Curve: round, Segments: short curves
        public Polygon(CurveArrArray inputPolygons, double offset, bool isInside, Plane plane, UIApplication app, double segmentWidth, XYZ beginningPoint, XYZ endingPoint, bool hasToBeFilledUp) 
        {
            this.app = app;
            this.offset = offset;
            this.isInside = isInside;
            this.m_plane = plane;
            this.segmentWidth = segmentWidth;
            // NewXYZ makes separate point objects, so the stored beginning and ending points are
            // not the caller's instances.
            this.beginningPoint = app.Application.Create.NewXYZ(beginningPoint);
            this.endingPoint = app.Application.Create.NewXYZ(endingPoint);
            this.hasToBeFilledUp = hasToBeFilledUp;
            // All rings, outer and inner, are flattened into polygon before any segment exists, so
            // each segment is given every ring's curves.
            foreach (CurveArray curves in inputPolygons)
            {
                foreach (Curve curve in curves)
                {
                    polygon.Append(curve);
                }
            }

            // every member of the array is a different circle
            int i = 0;
            //the first one is the outer rim, the others are the inner circles
            foreach (CurveArray curves in inputPolygons)
            {
                // The counter is raised only inside this branch, so it stays 1 after the first
                // array and every later array goes to the inner branch.
                if (i == 0)
                {
                    foreach (Curve curve in curves)
                    {
                        // The last argument is false for the first ring and true for later rings;
                        // those curves alone are also recorded in membranePolygon.
                        CurveSegment segment = new CurveSegment(curve, polygon, plane, offset, app, isInside, false);
                        segments.Add(segment);
                        membranePolygon.Append(curve);
                    }
                    i++;
                }
                else
                // it is an inner circle
                {
                    foreach (Curve curve in curves)
                    {
                        CurveSegment segment = new CurveSegment(curve, polygon, plane, offset, app, isInside, true);
                        segments.Add(segment);
                    }
                }
            }
        }

        /// <summary>
        /// Returns the free start or end point of the first segment, in list order, that has no
        /// neighbour on the requested side; a closed chain, where every segment has both
        /// neighbours, returns null.
        /// </summary>
        public XYZ GetEndPointIfPolygonIsBroken(bool isStartPoint)
        {
            foreach (CurveSegment segment in segments)
            {
                CurveSegment neighbor = GetNeighborSegment(segment, isStartPoint);
                if (neighbor == null)
                {
                    if (isStartPoint)
                    {
                        return segment.startPoint;
                    }
                    return segment.endPoint;
                }
            }
            return null;
        }

        /// <summary>
        /// Sums the approximate lengths of the original input curves, not the offset curves; with
        /// no segments the result is 0.
        /// </summary>
        public double GetLengthOverAll()
        {
            double lengthOverAll = 0;
            foreach (CurveSegment segment in segments)
            {
                lengthOverAll += segment.inputCurve.ApproximateLength;
            }

            return lengthOverAll;
        }

        /// <summary>
        /// Finds the first open end as in GetEndPointIfPolygonIsBroken and returns a line starting
        /// there, pointing along that end's docking vector; null when the chain is closed.
        /// </summary>
        public Line GetExtendedEndLineIfPolygonIsBroken(bool isStartPoint, double extensionLength)
        {
            foreach (CurveSegment segment in segments)
            {
                CurveSegment neighbor = GetNeighborSegment(segment, isStartPoint);
                if (neighbor == null)
                {
                    if (isStartPoint)
                    {
                        XYZ start = app.Application.Create.NewXYZ(segment.startPoint);
                        // The docking vector is normalized first, so the line length equals
                        // extensionLength whatever the vector's size: with extensionLength 2 and
                        // vector (0,3,0) the end is the start plus (0,2,0).
                        XYZ end = app.Application.Create.NewXYZ( segment.startPoint.Add(segment.startDockingVector.Normalize().Multiply(extensionLength)));

                        Line line = RevitTCPServerPlugin.CreateLine(app, start, end);
                        return line;
                    }
                    XYZ start2 = app.Application.Create.NewXYZ(segment.endPoint);
                    XYZ end2 = app.Application.Create.NewXYZ(segment.endPoint.Add(segment.endDockingVector.Normalize().Multiply(extensionLength)));
                    Line line2 = RevitTCPServerPlugin.CreateLine(app, start2, end2);
                    return line2;
                }
            }
            return null;       
        }

        /// <summary>
        /// Like GetNeighborSegment, but segments flagged isMissing are never returned, so a
        /// membrane end next to a missing curve counts as free and gets an orthogonal cap.
        /// </summary>
        public CurveSegment GetNeighborSegmentForMembrane(CurveSegment segment, bool isStartNeighbor)
        {
            foreach (CurveSegment neighbor in segments)
            {
                Curve c = neighbor.inputCurve;
                XYZ start = RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 0);
                XYZ end = RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 1);

                // Skipping the segment's own curve keeps it from matching itself, since its curve
                // touches its own start and end.
                if (!RevitTCPServerPlugin.IsIdentical(segment.inputCurve, c))
                {
                    if (RevitTCPServerPlugin.IsAppending(c, start) && isStartNeighbor && !neighbor.isMissing)
                    {
                        return neighbor;
                    }
                    if (RevitTCPServerPlugin.IsAppending(c, end) && !isStartNeighbor && !neighbor.isMissing)
                    {
                        return neighbor;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the first other segment whose curve IsAppending reports at this segment's start
        /// point (isStartNeighbor true) or end point (false), or null when none touches that end.
        /// </summary>
        public CurveSegment GetNeighborSegment(CurveSegment segment, bool isStartNeighbor)
        {
            foreach (CurveSegment neighbor in segments)
            {
                Curve c = neighbor.inputCurve;
                XYZ start = RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 0);
                XYZ end = RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 1);

                if (!RevitTCPServerPlugin.IsIdentical(segment.inputCurve, c))
                {
                    if (RevitTCPServerPlugin.IsAppending(c, start))
                    {
                        if (isStartNeighbor)
                        {
                            return neighbor;
                        }
                    }
                    if (RevitTCPServerPlugin.IsAppending(c, end) && !isStartNeighbor)
                    {
                        return neighbor;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// A segment belongs to the membrane when its input curve is found in membranePolygon,
        /// which only the ring constructor fills.
        /// </summary>
        public bool isMembraneMember(CurveSegment seg)
        {
            return isMembraneMember(seg.inputCurve);
        }

        public bool isMembraneMember(Curve c)
        {
            return RevitTCPServerPlugin.Contains(membranePolygon,c);
        }

        /// <summary>
        /// Builds the membrane outline, then simplifies, sorts and aligns it and breaks every curve
        /// into pieces of segmentLength.
        /// </summary>
        public CurveArray GetOffsettedCurvesForMembrane(bool drawDivisions, double segmentLength)
        {
            CurveArray resultOffsetGroup = new CurveArray();
            
            foreach (CurveSegment segment in segments)
            {
                // The membrane flag passed here depends on the segment itself, while its
                // neighbours' groups below are always requested with true.
                CurveArray extendedOffsettedGroup = segment.GetExtendedOffsettedLines(isInside, isMembraneMember(segment));

                CurveSegment startNeighbor = GetNeighborSegmentForMembrane(segment, true);

                CurveSegment endNeighbor = GetNeighborSegmentForMembrane(segment, false);

                List<XYZ> allIntersectionPoints = new List<XYZ>();

                // A free start gets no neighbour offset to meet, so the segment's own orthogonal
                // end line stands in and yields that side's point.
                if (startNeighbor == null)
                {
                    CurveArray orthogonal = segment.GetOrthogonalEndLines(true);
                    // GetIntersectionPoints returns at most one point, the one nearest the
                    // segment's start, so after both ends this list holds 0, 1 or 2 points.
                    List<XYZ> intersectionPoints = GetIntersectionPoints(extendedOffsettedGroup, orthogonal, RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 0));
                    allIntersectionPoints.AddRange(intersectionPoints);
                }
                else
                {
                    CurveArray neighborOffsetGroup = startNeighbor.GetExtendedOffsettedLines(isInside, true);
                    List<XYZ> intersectionPoints = GetIntersectionPoints(extendedOffsettedGroup, neighborOffsetGroup, RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 0));
                    allIntersectionPoints.AddRange(intersectionPoints);
                }

                if (endNeighbor == null)
                {
                    CurveArray orthogonal = segment.GetOrthogonalEndLines(false);
                    List<XYZ> intersectionPoints = GetIntersectionPoints(extendedOffsettedGroup, orthogonal, RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 1));
                    allIntersectionPoints.AddRange(intersectionPoints);
                }
                else
                {
                    CurveArray neighborExtendedOffsetGroup = endNeighbor.GetExtendedOffsettedLines(isInside, true);
                    List<XYZ> intersectionPoints = GetIntersectionPoints(extendedOffsettedGroup, neighborExtendedOffsetGroup, RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 1));
                    allIntersectionPoints.AddRange(intersectionPoints);
                }

                for (int n = 0; n < extendedOffsettedGroup.Size; n++)
                {

                    // A curve is kept when an intersection point lies on it; in a three-curve
                    // group the middle one (index 1) is also kept even if no point lies on it.
                    if (isIntersected(ref allIntersectionPoints, extendedOffsettedGroup[n]) || (n == 1 && extendedOffsettedGroup.Size==3))
                    {
                        // Trimming needs both end limits, so a segment with fewer than two
                        // intersection points adds nothing.
                        if (allIntersectionPoints.Count == 2)
                        {
                            Curve resultCurve = GetCurvePart(extendedOffsettedGroup[n], allIntersectionPoints[0], allIntersectionPoints[1], n, extendedOffsettedGroup.Size);
                            if (resultCurve != null)
                            {
                                resultOffsetGroup.Append(resultCurve);
                            }
                            else
                            {
                                try
                                {
                                    resultCurve = RevitTCPServerPlugin.CreateLine(app, allIntersectionPoints[0], allIntersectionPoints[1]);
                                }
                                catch { }
                            }
                        }
                    }
                }
            }
            // Simplification runs before sorting so the evaluation below walks the merged, ordered
            // outline.
            resultOffsetGroup = RevitTCPServerPlugin.GetSimplifiedCurves(app, resultOffsetGroup,3);

            resultOffsetGroup = RevitTCPServerPlugin.GetSortedAndAlignedCurves(app, resultOffsetGroup);

            List<Curve> evaluatedCurves = new List<Curve>();
            // Element 0 is read here, so this step relies on at least one curve surviving the
            // trimming and simplification above.
            XYZ startPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(resultOffsetGroup[0], 0));
            XYZ endPoint = app.Application.Create.NewXYZ(startPoint);
            
            foreach (Curve curve in resultOffsetGroup)
            {
                // Each curve's division begins at its own first end point, so pieces always
                // restart at curve boundaries.
                startPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(curve, 0));
                // Lines and other curves go through different evaluators, each splitting the curve
                // by segmentLength in m_plane.
                if (curve is Line line)
                {
                    evaluatedCurves.AddRange(RevitTCPServerPlugin.GetStraightEvaluatedLinesFromCurve(app, curve, m_plane, segmentLength, false, startPoint, out endPoint));
                }
                else
                {
                    evaluatedCurves.AddRange(RevitTCPServerPlugin.GetCurvedEvaluatedLinesFromCurve(app, curve, m_plane, segmentLength, false, startPoint, out endPoint));
                }
            }
            // The result holds the evaluated pieces only, not the trimmed curves they came from.
            resultOffsetGroup = new CurveArray();
            foreach (Curve evaluated in evaluatedCurves)
            {
                resultOffsetGroup.Append(evaluated);
            }
            
            return resultOffsetGroup;
        }

        /// <summary>
        /// Start point of the first segment, in list order, that has no start neighbour; null when
        /// every segment has one.
        /// </summary>
        public XYZ GetBeginningPoint()
        {
            foreach (CurveSegment segment in segments)
            {
                CurveSegment neighbor = GetNeighborSegment(segment, true);
                if (neighbor == null)
                {
                    return segment.startPoint;
                }
            }
            return null;
        }

        /// <summary>
        /// End point of the first segment, in list order, that has no end neighbour; null when
        /// every segment has one.
        /// </summary>
        public XYZ GetEndingPoint()
        {
            foreach (CurveSegment segment in segments)
            {
                CurveSegment neighbor = GetNeighborSegment(segment, false);
                if (neighbor == null)
                {
                    return segment.endPoint;
                }
            }
            return null;
        }

        /// <summary>
        /// Same trimming as the overload taking segmentLength, but it returns the raw trimmed
        /// pieces without simplifying, sorting or dividing them.
        /// </summary>
        public CurveArray GetOffsettedCurvesForMembrane()
        {
            CurveArray resultOffsetGroup = new CurveArray();
            foreach (CurveSegment segment in segments)
            {
                CurveArray extendedOffsettedGroup = segment.GetExtendedOffsettedLines(isInside, isMembraneMember(segment));

                CurveSegment startNeighbor = GetNeighborSegmentForMembrane(segment, true);

                CurveSegment endNeighbor = GetNeighborSegmentForMembrane(segment, false);

                List<XYZ> allIntersectionPoints = new List<XYZ>();

                

                if (startNeighbor == null)
                {
                    CurveArray orthogonal = segment.GetOrthogonalEndLines(true);
                    List<XYZ> intersectionPoints = GetIntersectionPoints(extendedOffsettedGroup, orthogonal, RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 0));
                    allIntersectionPoints.AddRange(intersectionPoints);
                }
                else
                {
                    CurveArray neighborOffsetGroup = startNeighbor.GetExtendedOffsettedLines(isInside, true);
                    List<XYZ> intersectionPoints = GetIntersectionPoints(extendedOffsettedGroup, neighborOffsetGroup, RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 0));
                    allIntersectionPoints.AddRange(intersectionPoints);
                }
                
                if (endNeighbor == null)
                {
                    CurveArray orthogonal = segment.GetOrthogonalEndLines(false);
                    List<XYZ> intersectionPoints = GetIntersectionPoints(extendedOffsettedGroup, orthogonal, RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 1));
                    allIntersectionPoints.AddRange(intersectionPoints);
                }
                else
                {
                    CurveArray neighborExtendedOffsetGroup = endNeighbor.GetExtendedOffsettedLines(isInside, true);
                    List<XYZ> intersectionPoints = GetIntersectionPoints(extendedOffsettedGroup, neighborExtendedOffsetGroup, RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 1));
                    allIntersectionPoints.AddRange(intersectionPoints);
                }

                
                for (int n = 0; n < extendedOffsettedGroup.Size; n++)
                {

                    if (isIntersected(ref allIntersectionPoints, extendedOffsettedGroup[n]) || (n == 1 && extendedOffsettedGroup.Size == 3))
                    {
                        if (allIntersectionPoints.Count == 2)
                        {
                            Curve resultCurve = GetCurvePart(extendedOffsettedGroup[n], allIntersectionPoints[0], allIntersectionPoints[1], n, extendedOffsettedGroup.Size);
                            if (resultCurve != null)
                            {
                                resultOffsetGroup.Append(resultCurve);
                            }
                            else
                            {
                                try
                                {
                                    resultCurve = RevitTCPServerPlugin.CreateLine(app, allIntersectionPoints[0], allIntersectionPoints[1]);
                                }
                                catch { }
                            }
                        }
                    }
                }
            }
            return resultOffsetGroup;
        }

        /// <summary>
        /// Offset outline on the side given by isInside, using neighbours that may be missing and
        /// adding no orthogonal caps.
        /// </summary>
        public CurveArray GetOffsettedCurves()
        {
            CurveArray resultOffsetGroup = new CurveArray();
            foreach (CurveSegment segment in segments)
            {
                CurveArray extendedOffsettedGroup = segment.GetExtendedOffsettedLines(isInside);
                CurveSegment startNeighbor = GetNeighborSegment(segment, true);
                CurveSegment endNeighbor = GetNeighborSegment(segment, false);
                List<XYZ> allIntersectionPoints = new List<XYZ>();
                // With no caps, a segment at an open end collects at most one point, fails the
                // two-point test below and adds nothing, so open ends are not offset.
                if (startNeighbor != null)
                {
                    CurveArray neighborOffsetGroup = startNeighbor.GetExtendedOffsettedLines(isInside);
                    List<XYZ> intersectionPoints = GetIntersectionPoints(extendedOffsettedGroup, neighborOffsetGroup, RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 0));
                    allIntersectionPoints.AddRange(intersectionPoints);
                }
                if (endNeighbor != null)
                {
                    CurveArray neighborExtendedOffsetGroup = endNeighbor.GetExtendedOffsettedLines(isInside);
                    List<XYZ> intersectionPoints = GetIntersectionPoints(extendedOffsettedGroup, neighborExtendedOffsetGroup, RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 1));
                    allIntersectionPoints.AddRange(intersectionPoints);
                }
                for (int n = 0; n < extendedOffsettedGroup.Size; n++)
                {

                    if (isIntersected(ref allIntersectionPoints, extendedOffsettedGroup[n]) || (n == 1 && extendedOffsettedGroup.Size == 3))
                    {
                        if (allIntersectionPoints.Count == 2)
                        {
                            Curve resultCurve = GetCurvePart(extendedOffsettedGroup[n], allIntersectionPoints[0], allIntersectionPoints[1], n, extendedOffsettedGroup.Size);
                            if (resultCurve != null)
                            {
                                resultOffsetGroup.Append(resultCurve);
                            }
                            else
                            {
                                try
                                {
                                    resultCurve = RevitTCPServerPlugin.CreateLine(app, allIntersectionPoints[0], allIntersectionPoints[1]);
                                }
                                catch { }
                            }
                        }
                    }
                }
            }
            return resultOffsetGroup;
        }

        /// <summary>
        /// Same as GetOffsettedCurves(), but the offset side comes from the argument, and the
        /// neighbours' groups use that same side.
        /// </summary>
        public CurveArray GetOffsettedCurves(bool isInsideOffset)
        {
            CurveArray resultOffsetGroup = new CurveArray();
            foreach (CurveSegment segment in segments)
            {
                CurveArray extendedOffsettedGroup = segment.GetExtendedOffsettedLines(isInsideOffset);
                CurveSegment startNeighbor = GetNeighborSegment(segment, true);
                CurveSegment endNeighbor = GetNeighborSegment(segment, false);
                List<XYZ> allIntersectionPoints = new List<XYZ>();
                if (startNeighbor != null)
                {
                    CurveArray neighborOffsetGroup = startNeighbor.GetExtendedOffsettedLines(isInsideOffset);
                    List<XYZ> intersectionPoints = GetIntersectionPoints(extendedOffsettedGroup, neighborOffsetGroup, RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 0));
                    allIntersectionPoints.AddRange(intersectionPoints);
                }
                if (endNeighbor != null)
                {
                    CurveArray neighborExtendedOffsetGroup = endNeighbor.GetExtendedOffsettedLines(isInsideOffset);
                    List<XYZ> intersectionPoints = GetIntersectionPoints(extendedOffsettedGroup, neighborExtendedOffsetGroup, RevitTCPServerPlugin.GetEndPoint(segment.inputCurve, 1));
                    allIntersectionPoints.AddRange(intersectionPoints);
                }
                for (int n = 0; n < extendedOffsettedGroup.Size; n++)
                {
                    if (isIntersected(ref allIntersectionPoints, extendedOffsettedGroup[n]) || (n == 1 && extendedOffsettedGroup.Size == 3))
                    {
                        if (allIntersectionPoints.Count == 2)
                        {
                            Curve resultCurve = GetCurvePart(extendedOffsettedGroup[n], allIntersectionPoints[0], allIntersectionPoints[1], n, extendedOffsettedGroup.Size);
                            if (resultCurve != null)
                            {
                                resultOffsetGroup.Append(resultCurve);
                            }
                            else
                            {
                                try
                                {
                                    resultCurve = RevitTCPServerPlugin.CreateLine(app, allIntersectionPoints[0], allIntersectionPoints[1]);
                                }
                                catch { }
                            }
                        }
                    }
                }
            }
            return resultOffsetGroup;
        }

        /// <summary>
        /// Element 0 holds the outline offset with true and element 1 the outline offset with
        /// false, computed independently.
        /// </summary>
        public CurveArrArray GetBothOffsettedCurves()
        {
            CurveArrArray result = new CurveArrArray();
            
            CurveArray outterOffsetted = GetOffsettedCurves(true);
            
            CurveArray innerOffsetted = GetOffsettedCurves(false);
            
            result.Append(outterOffsetted);

            result.Append(innerOffsetted);
            
            return result;
        }

        /// <summary>
        /// Wraps the divided membrane outline, with duplicates removed by GetUniqueCurves, as the
        /// single array of a CurveArrArray.
        /// </summary>
        public CurveArrArray GetOffsettedCurvePartsForMembrane(double segmentLength)
        {
            CurveArray offsetted = GetOffsettedCurvesForMembrane(true, segmentLength);
            
            CurveArray uniqueOffsetted = RevitTCPServerPlugin.GetUniqueCurves(offsetted);
            
            CurveArrArray result = new CurveArrArray();

            result.Append(uniqueOffsetted);

            return result;
        }
        
        /// <summary>
        /// Deduplicates the offset outline, divides it, deduplicates the divided curves again into
        /// one CurveArray and returns the simplified result as a single ring.
        /// </summary>
        public CurveArrArray GetOffsettedCurveRings()
        {
            CurveArray offsetted = RevitTCPServerPlugin.GetUniqueCurves(GetOffsettedCurves());

            int originalSize = offsetted.Size;

            int segmentCount = segments.Count;

            CurveArrArray dividedOne = RevitTCPServerPlugin.GetDividedOffset(app, offsetted);

            CurveArray unique = RevitTCPServerPlugin.GetUniqueCurves(dividedOne);

            CurveArrArray results = new CurveArrArray();

            // The simplification limit passed is one more than the current number of unique
            // curves.
            results.Append(RevitTCPServerPlugin.GetSimplifiedCurves(app, unique, unique.Size+1));

            return results;
        }

        /// <summary>
        /// Draws the ring outline as detail curves in the active view of the active document; as
        /// with any Revit document change, the caller must have a transaction open.
        /// </summary>
        public void Draw()
        {
            Document document = app.ActiveUIDocument.Document;
            CurveArrArray results = GetOffsettedCurveRings();
            
            foreach (CurveArray offsetGroup in results)
            {
                // Empty arrays are skipped so that no detail curve array is created from nothing.
                if (offsetGroup.Size > 0)
                {
                    document.Create.NewDetailCurveArray(document.ActiveView, offsetGroup);
                }
            }
        }

        /// <summary>
        /// Matches only when start matches start and end matches end, each rounded to one decimal,
        /// so a curve from A to B does not match the same curve from B to A.
        /// </summary>
        public static bool Contains(ref List<Curve> lines, Curve inputLine)
        {
            foreach (Curve line in lines)
            {
                if (AlmostEqual(RevitTCPServerPlugin.GetEndPoint(line, 0),RevitTCPServerPlugin.GetEndPoint(inputLine,0)) && AlmostEqual(RevitTCPServerPlugin.GetEndPoint(line, 1), RevitTCPServerPlugin.GetEndPoint(inputLine, 1)))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Compares coordinates after rounding each to one decimal: 1.04 and 0.96 both become 1.0
        /// and count as equal, while 1.04 and 1.06 become 1.0 and 1.1 and do not, although they are
        /// closer.
        /// </summary>
        public static bool AlmostEqual(XYZ p1, XYZ p2)
        {
            int rounding = 1;
            return (Math.Round(p1.X, rounding) == Math.Round(p2.X, rounding) && (Math.Round(p1.Y, rounding) == Math.Round(p2.Y, rounding)) && (Math.Round(p1.Z, rounding) == Math.Round(p2.Z, rounding)));
        }

        /// <summary>
        /// Same rounding comparison with a caller-chosen number of decimals; Math.Round rounds
        /// midpoints to even by default.
        /// </summary>
        public static bool AlmostEqual(XYZ p1, XYZ p2,int rounding)
        {
            return (Math.Round(p1.X, rounding) == Math.Round(p2.X, rounding) && (Math.Round(p1.Y, rounding) == Math.Round(p2.Y, rounding)) && (Math.Round(p1.Z, rounding) == Math.Round(p2.Z, rounding)));
        }

        /// <summary>
        /// Compares every curve with every other one and returns, once each, the curves that
        /// IsInnerIntersected reports crossing at least one other curve; empty input gives an empty
        /// array.
        /// </summary>
        public CurveArray GetIntersectedNooseCurves(CurveArray shortenedOffsettedCurves)
        {
            CurveArray results = new CurveArray();
            
            CurveArray intersectedCurves = new CurveArray();

            List<Curve> intersectedList = new List<Curve>();

            foreach (Curve curve in shortenedOffsettedCurves)
            {
                foreach (Curve curve2 in shortenedOffsettedCurves)
                {
                    if (!RevitTCPServerPlugin.IsIdentical(curve,curve2))
                    {
                        if (RevitTCPServerPlugin.IsInnerIntersected(curve, curve2))
                        {
                            // Deduplication uses the rounded endpoint test, so near-identical
                            // curves that run the same way are added only once.
                            if (!RevitTCPServerPlugin.Contains(ref intersectedList,curve))
                            {
                                intersectedList.Add(curve);
                            }
                        }
                    }
                }
            }

            foreach (Curve curve in intersectedList)
            {
                results.Append(curve);
            }

            return results;
        }

        /// <summary>
        /// Collects the inner intersection points of every ordered pair of distinct curves,
        /// visiting each pair twice, then drops points that RevitTCPServerPlugin.Contains already
        /// finds in the result.
        /// </summary>
        public List<XYZ> GetNooses(CurveArray shortenedOffsettedCurves)
        {
            List<XYZ> results = new List<XYZ>();

            List<XYZ> intersectionResults = new List<XYZ>();

            foreach (Curve curve in shortenedOffsettedCurves)
            {
                foreach (Curve curve2 in shortenedOffsettedCurves)
                {
                    if (!RevitTCPServerPlugin.IsIdentical(curve, curve2))
                    {
                        intersectionResults.AddRange(RevitTCPServerPlugin.GetInnerIntersectionResults(curve, curve2));
                    }
                }
            }

            foreach (XYZ point in intersectionResults)
            {
                if (!RevitTCPServerPlugin.Contains(ref results,point))
                {
                    results.Add(point);
                }
            }

            return results;
        }

        /// <summary>
        /// Accepts a normalized parameter from -0.01 to 1.01, so -0.005 passes and 1.02 fails; the
        /// margin keeps limits just past an end from being rejected.
        /// </summary>
        public bool IsInLimits(double value)
        {
            double rounding = 0.01;
            return (value + rounding >= 0 && value - rounding <= 1);
        }

        /// <summary>
        /// Tolerance of 1e-07 used to snap parameters that are practically 0 or 1.
        /// </summary>
        public bool isNearlyEqual(double isValue, double shouldBeValue)
        {
            double rounding = 1e-07;
            return RevitTCPServerPlugin.isAlmostEqual(isValue, shouldBeValue, rounding);
        }

        /// <summary>
        /// Cuts the part of curve c bounded by the two limit points, using their normalized
        /// parameters, and rebuilds it from start, middle and end points as a line or an arc.
        /// </summary>
        public Curve GetCurvePart(Curve c, XYZ limit1, XYZ limit2, int index, int sum)
        {
            XYZ start = RevitTCPServerPlugin.GetEndPoint(c, 0);
            XYZ end = RevitTCPServerPlugin.GetEndPoint(c, 1);

            double param1 = RevitTCPServerPlugin.GetEvalParam(c, limit1);
            double param2 = RevitTCPServerPlugin.GetEvalParam(c, limit2);
            // Snapping tiny errors onto exact 0 or 1 makes the cut start or end exactly on the
            // curve's end point.
            if (isNearlyEqual(param1, 0))
            {
                param1 = 0;
            }
            if (isNearlyEqual(param2, 0))
            {
                param2 = 0;
            }
            if (isNearlyEqual(param1, 1))
            {
                param1 = 1;
            }
            if (isNearlyEqual(param2, 1))
            {
                param2 = 1;
            }

            // Only the first limit lies on the curve, so the part from it to the curve's end is
            // kept: param1 0.2 and param2 1.5 give points at 0.2, 0.6 and 1.0.
            if (IsInLimits(param1) && (!IsInLimits(param2)))
            {
                //The other half
                double middle = (param1 + 1) / 2;
                XYZ start1 = c.Evaluate(param1, true);
                XYZ middle1 = c.Evaluate(middle, true);
                XYZ end1 = c.Evaluate(1, true);
                return GetCurveFromPoints(start1, middle1, end1);
            }
            else if ((!IsInLimits(param1)) && (IsInLimits(param2)))
            {
                //The other half
                double middle = (0+param2) / 2;
                XYZ start2 = c.Evaluate(0, true);
                XYZ middle2 = c.Evaluate(middle, true);
                XYZ end2 = c.Evaluate(param2, true);
                return GetCurveFromPoints(start2, middle2, end2);
            }
            else
            {
                if (IsInLimits(param1) && IsInLimits(param2))
                {   
                    try
                    {
                        //Return the middle half
                        double middle = (param1 + param2) / 2;
                        XYZ start3 = c.Evaluate(param1, true);
                        XYZ middle3 = c.Evaluate(middle, true);
                        XYZ end3 = c.Evaluate(param2, true);

                        Curve result = GetCurveFromPoints(start3, middle3, end3);
                        return result;
                    }
                    catch
                    {
                        return null;
                    }
                }
                else
                {
                    // Neither limit lies within the curve's range, so there is no part to return.
                    return null;
                }
            }
        }

        /// <summary>
        /// Builds a line when the middle point lies on the straight line from start to end,
        /// otherwise an arc through it; any exception during creation gives null.
        /// </summary>
        public Curve GetCurveFromPoints(XYZ start, XYZ middle, XYZ end)
        {
            try
            {
                Line tempLine = RevitTCPServerPlugin.CreateLine(app, start, end);
                
                List<XYZ> points = new List<XYZ>();
                
                points.Add(start);
                
                // The chord from start to end is the test: a middle point at distance 0 from it is
                // dropped, so the point count picks line or arc.
                if (!RevitTCPServerPlugin.AlmostEqual(tempLine.Distance(middle), 0))
                {
                    points.Add(middle); 
                }

                points.Add(end);
                
                if (points.Count == 2)
                {
                    Line resultLine = RevitTCPServerPlugin.CreateLine(app, points[0], points[1]);
                    return resultLine;
                }
                else if (points.Count == 3)
                {
                    // CreateArc takes both ends first and the through point last, so the middle
                    // point is passed as the third argument.
                    Arc resultArc = RevitTCPServerPlugin.CreateArc(app, points[0], points[2], points[1]);
                    return resultArc;
                }
                return null;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Unlike the three-point overload, exceptions from creating the line are not caught here.
        /// </summary>
        public Curve GetCurveFromPoints(XYZ start, XYZ end)
        {
            Line resultLine = RevitTCPServerPlugin.CreateLine(app, start, end);
            return resultLine;
        }

        /// <summary>
        /// Two points give a line, three give an arc with element 2 as the end and element 1 as the
        /// through point; any other count gives null.
        /// </summary>
        public Curve GetCurveFromPoints(ref List<XYZ> pointsOnCurve)
        {
            if (pointsOnCurve.Count == 2)
            {
                Line resultLine = RevitTCPServerPlugin.CreateLine(app, pointsOnCurve[0], pointsOnCurve[1]);
                return resultLine;
            }
            else if (pointsOnCurve.Count == 3)
            {
                Arc resultArc = RevitTCPServerPlugin.CreateArc(app, pointsOnCurve[0], pointsOnCurve[2], pointsOnCurve[1]);
                return resultArc;
            }
            return null;
        }

        /// <summary>
        /// Returns a list with at most one point: the intersection between the two groups nearest
        /// dockingPoint, or an empty list when they do not meet.
        /// </summary>
        public List<XYZ> GetIntersectionPoints(CurveArray extendedOffsetGroup, CurveArray neighborExtendedOffsetGroup, XYZ dockingPoint)
        {
            List<XYZ> resultPoints = new List<XYZ>();
            List<XYZ> intersectionResults = RevitTCPServerPlugin.GetIntersectionResults(extendedOffsetGroup, neighborExtendedOffsetGroup);
            double minDist = 1000000;
            if (intersectionResults.Count > 0)
            {
                XYZ mainPoint = app.Application.Create.NewXYZ(intersectionResults[0]);
                int iter = 0;
                minDist = dockingPoint.DistanceTo(mainPoint);
                // The first result is the starting candidate and is skipped in the loop; because
                // the test is strict, an equally near later point does not replace it.
                foreach (XYZ intersectedPoint in intersectionResults)
                {
                    if (iter > 0)
                    {
                        // With docking point (0,0,0) and results (3,0,0) then (1,0,0), the second
                        // is 1 away versus 3, so (1,0,0) is returned.
                        double tempDist = dockingPoint.DistanceTo(intersectedPoint);
                        if (tempDist < minDist)
                        {
                            minDist = tempDist;
                            // The chosen point is copied with NewXYZ rather than kept as the
                            // object from the results list.
                            mainPoint = app.Application.Create.NewXYZ(intersectedPoint);
                        }
                    }
                    iter++;
                }
                resultPoints.Add(mainPoint);
            }
            return resultPoints;
        }

        /// <summary>
        /// A point counts as on the curve when its distance to the curve passes
        /// RevitTCPServerPlugin.AlmostEqual against 0.
        /// </summary>
        public bool isOnCurve(XYZ point, Curve c)
        {
            return RevitTCPServerPlugin.AlmostEqual(c.Distance(point), 0);
        }

        /// <summary>
        /// True when any of the points lies on the curve; an empty list always gives false.
        /// </summary>
        public bool isIntersected(ref List<XYZ> intersectionPoints, Curve curve)
        {
            for (int i = 0; i < intersectionPoints.Count; i++)
            {
                if (isOnCurve(intersectionPoints[i], curve))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Returns one list per intersection point, in point order, holding the indices of every
        /// curve in the group that the point lies on; a point lying on no curve gives an empty
        /// inner list.
        /// </summary>
        public List<List<int>> GetIntersectionIndices(ref List<XYZ> intersectionPoints, CurveArray extendedOffsetGroup)
        {
            List<List<int>> results = new List<List<int>>();
            for (int i = 0; i < intersectionPoints.Count; i++)
            {
                List<int> tempResults = new List<int>();
                for (int n = 0; n < extendedOffsetGroup.Size; n++)
                {
                    if (isOnCurve(intersectionPoints[i], extendedOffsetGroup[n]))
                    {
                        tempResults.Add(n);
                    }
                }
                results.Add(tempResults);
            }
            return results;
        }
        
    }
}
