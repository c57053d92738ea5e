/*
 * Models one curve of a planar outline and the two parallel copies that lie a fixed offset to
 * either side of it, then turns those copies into Revit curve chains. Each constructor stores the
 * curve, its endpoints and the outline. It then calls Calculate to place inner and outer points at
 * start, middle and end, and looks up the neighbouring outline curves that share an endpoint to
 * record docking directions. Last, it swaps inner and outer if a test point on the inner side
 * falls outside the outline. The Get methods read those stored points, vectors and flags, so they
 * only make sense after construction.
 */
using System.Linq;
using System.Windows;
using Autodesk.Revit.UI;
using System.IO;
using Autodesk.Revit.DB;
using System;

namespace RevitTCPServerPlugin
{
    public class CurveSegment
    {
        /// <summary>
        /// Distance of each offset copy from the input curve; it also scales the length of end
        /// extensions (5000 × offset).
        /// </summary>
        public double offset = 1;
        /// <summary>
        /// Unit vectors at the start and end points pointing from the shared point into the
        /// neighbouring curve, as GetDockingVector returns them; set by SetNeighborVectors or
        /// SetAppendingVectors, null before that.
        /// </summary>
        public XYZ startDockingVector;
        public XYZ endDockingVector;
        /// <summary>
        /// Set when another outline curve touches the start or end; SetNeighborVectors also forces
        /// them true at free ends, so they stay false only when the outline holds a single curve.
        /// The Curved flags mark neighbours that are not Line instances.
        /// </summary>
        public bool hasStartNeighbor = false;
        public bool hasEndNeighbor = false;
        public bool hasCurvedStartNeighbor = false;
        public bool hasCurvedEndNeighbor = false;
        /// <summary>
        /// Copies of the input curve's endpoints; they must be set before Calculate, which offsets
        /// from them.
        /// </summary>
        public XYZ startPoint;
        public XYZ endPoint;
        /// <summary>
        /// Unit tangents: startVector points from the start into the curve and endVector from the
        /// end back into the curve, so each one negated gives the outward direction for an
        /// extension; middleVector is filled only for non-straight curves.
        /// </summary>
        public XYZ startVector;
        public XYZ middleVector;
        public XYZ endVector;
        /// <summary>
        /// Unit second-derivative directions at parameters 0, 0.5 and 1, filled only by
        /// CalculateSixCornerPoints.
        /// </summary>
        public XYZ startNormalVector;
        public XYZ middleNormalVector;
        public XYZ endNormalVector;
        /// <summary>
        /// Offset points on each side of the curve; after SortPointsEitherToInnerOrToOuterDirection
        /// the inner set is on the side where the test point lies inside the outline.
        /// </summary>
        public XYZ innerStartPoint;
        public XYZ innerMiddlePoint;
        public XYZ innerEndPoint;
        public XYZ outerStartPoint;
        public XYZ outerMiddlePoint;
        public XYZ outerEndPoint;
        /// <summary>
        /// Midpoint moved by tolerance toward the side of the initial inner points, used only to
        /// decide whether inner and outer must be swapped.
        /// </summary>
        public XYZ innerTestPoint;
        public double tolerance = 0.00001;
        public Curve inputCurve;
        public Plane plane;
        public UIApplication app;
        public bool isStraight = true;
        /// <summary>
        /// Curves of the whole outline including the input curve; searched for neighbours and used
        /// for the inside test.
        /// </summary>
        public CurveArray polygon = new CurveArray();
        /// <summary>
        /// When true, GetExtendedOffsettedLines(bool, bool) returns an empty array unless the
        /// caller marks the segment as a membrane member.
        /// </summary>
        public bool isMissing = false;
        public bool shouldBeInner = true;

        /// <summary>
        /// Builds a segment whose outline holds only this curve, so polygon.Size is 1,
        /// SetNeighborVectors is skipped, docking vectors stay null and the neighbour flags stay
        /// false.
        /// </summary>
        public CurveSegment(Curve curve, Plane plane, double offset, UIApplication app)
        {
            this.app = app;

            this.polygon.Append(curve);
            this.offset = offset;
            this.inputCurve = curve;
            this.plane = null;
            // Builds a new Plane from the given normal and origin so the segment does not hold the
            // caller's plane object.
            this.plane = Plane.CreateByNormalAndOrigin(plane.Normal, plane.Origin);
            // Endpoints must be stored before Calculate, which offsets from startPoint and
            // endPoint.
            this.startPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(curve, 0));
            this.endPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(curve, 1));
            // Only a Line counts as straight; arcs and every other curve type go through
            // CalculateSixCornerPoints.
            this.isStraight = (curve as Line) != null;
            // Order matters: Calculate fills startVector and endVector, which SetNeighborVectors
            // falls back on, and innerTestPoint, which the sort step tests.
            Calculate();
            if (this.polygon.Size > 1)
            {
                SetNeighborVectors();
            }
            SortPointsEitherToInnerOrToOuterDirection();
        }

        /// <summary>
        /// Builds a segment inside a full outline; the outline curves are appended to this
        /// segment's own CurveArray, so later appends to the caller's array do not reach it.
        /// </summary>
        public CurveSegment(Curve curve, CurveArray polygon, Plane plane, double offset, UIApplication app, bool shouldBeInner, bool isMissing)
        {
            this.app = app;
            this.shouldBeInner = shouldBeInner;
            this.isMissing = isMissing;
            foreach (Curve curve1 in polygon)
            {
                this.polygon.Append(curve1);
            }
            this.offset = offset;
            this.inputCurve = curve;
            this.plane = null;
            this.plane = Plane.CreateByNormalAndOrigin(plane.Normal, plane.Origin);
            this.startPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(curve, 0));
            this.endPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(curve, 1));
            this.isStraight = (curve as Line) != null;
            Calculate();
            if (this.polygon.Size > 1)
            {
                SetNeighborVectors();
            }
            SortPointsEitherToInnerOrToOuterDirection();
        }

        /// <summary>
        /// Same as the constructor above with isMissing fixed to false.
        /// </summary>
        public CurveSegment(Curve curve, CurveArray polygon, Plane plane, double offset, UIApplication app, bool shouldBeInner)
        {
            this.app = app;
            this.shouldBeInner = shouldBeInner;
            this.isMissing = false;
            foreach (Curve curve1 in polygon)
            {
                this.polygon.Append(curve1);
            }
            this.offset = offset;
            this.inputCurve = curve;
            this.plane = null;
            this.plane = Plane.CreateByNormalAndOrigin(plane.Normal, plane.Origin);
            this.startPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(curve, 0));
            this.endPoint = app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(curve, 1));
            this.isStraight = (curve as Line) != null;
            Calculate();
            if (this.polygon.Size > 1)
            {
                SetNeighborVectors();
            }
            SortPointsEitherToInnerOrToOuterDirection();
        }

        /// <summary>
        /// Wraps GetOrthogonalEndLine in a one-element CurveArray; the element is null if the
        /// rotated curve is not a Line.
        /// </summary>
        public CurveArray GetOrthogonalEndLines(bool isStart)
        {
            var CurveArray = new CurveArray();
            var endLine = this.GetOrthogonalEndLine(isStart);
            CurveArray.Append(endLine);
            return CurveArray;
        }

        /// <summary>
        /// Returns a line spanning 5000 units to each side of the start or end point, first laid
        /// along the docking vector and then passed through GetRotation with that point, the view
        /// direction and a right angle. It needs startDockingVector or endDockingVector to be set;
        /// for a segment built from a lone curve they are null.
        /// </summary>
        public Curve GetOrthogonalEndLine(bool isStart)
        {
            double angle = Math.PI / 2;

            // The rotation axis comes from the active view, so the result depends on which view is
            // open when this runs.
            var normal = this.app.Application.Create.NewXYZ(app.ActiveUIDocument.Document.ActiveView.ViewDirection);

            if (isStart)
            {
                var startPoint2 = app.Application.Create.NewXYZ(this.startPoint.Add(this.startDockingVector.Multiply(5000)));
                var startPoint3 = app.Application.Create.NewXYZ(this.startPoint.Subtract(this.startDockingVector.Multiply(5000)));
                
                var line = RevitTCPServerPlugin.CreateLine(this.app, startPoint3, startPoint2);
                var rotationTransform = RevitTCPServerPlugin.GetRotation(this.startPoint, normal, angle);

                // 'as Line' yields null instead of throwing if GetTransformed returns another
                // curve type.
                var returnValue = RevitTCPServerPlugin.GetTransformed(line, rotationTransform) as Line;
                return returnValue;
            }
            else
            {
                var startPoint2 = app.Application.Create.NewXYZ(this.endPoint.Add(this.endDockingVector.Multiply(5000)));
                var startPoint3 = app.Application.Create.NewXYZ(this.endPoint.Subtract(this.endDockingVector.Multiply(5000)));

                var line = RevitTCPServerPlugin.CreateLine(this.app, startPoint3, startPoint2);
                var rotationTransform = RevitTCPServerPlugin.GetRotation(this.endPoint, normal, angle);

                var returnValue = RevitTCPServerPlugin.GetTransformed(line, rotationTransform) as Line;
                return returnValue;
            }
        }

        /// <summary>
        /// Returns the inner or outer offset copy as a chain: an extension line ending at the start
        /// point (if hasStartNeighbor), the offset line or arc, then an extension leaving the end
        /// point (if hasEndNeighbor). Extensions run 5000 × offset units outward along the negated
        /// start and end vectors; with offset 0.5 the start extension begins 2500 units behind
        /// innerStartPoint. Free ends also get extensions once SetNeighborVectors has run, because
        /// it sets both flags true.
        /// </summary>
        public CurveArray GetExtendedOffsettedLines(bool isInner, bool isMembraneMember)
        {
            CurveArray curveArray = new CurveArray();
            double length1 = 5000;
            bool addExtensions = false;

            // A missing segment produces curves only for membrane members; otherwise the empty
            // array is returned.
            if (isMissing)
            {
                if (isMembraneMember)
                {
                    addExtensions = true;
                }
            }
            else
            {
                addExtensions = true;
            }

            if (addExtensions)
            {
                if (isInner)
                {
                    // vector is the far end of the end extension and xyz2 the far start of the
                    // start extension; negating endVector turns it into the forward direction past
                    // the end.
                    XYZ vector = app.Application.Create.NewXYZ(this.innerEndPoint.Add(this.endVector.Negate().Multiply(length1 * this.offset)));
                    XYZ xyz2 = app.Application.Create.NewXYZ(this.innerStartPoint.Add(this.startVector.Negate().Multiply(length1 * this.offset)));
                    if (this.hasStartNeighbor)
                    {
                        if (this.hasCurvedStartNeighbor)
                        {
                            if (this.isStraight)
                            {
                                curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, xyz2, this.innerStartPoint));
                            }
                            else
                            {
                                curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, xyz2, this.innerStartPoint));
                            }
                        }
                        else
                        {
                            curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, xyz2, this.innerStartPoint));
                        }
                    }

                    if (this.isStraight)
                    {
                        curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.innerStartPoint, this.innerEndPoint));
                    }
                    else
                    {
                        // Non-straight segments are rebuilt with CreateArc from the three offset
                        // points, whatever the input curve type.
                        curveArray.Append(RevitTCPServerPlugin.CreateArc(this.app, this.innerStartPoint, this.innerEndPoint, this.innerMiddlePoint));
                    }

                    if (this.hasEndNeighbor)
                    {
                        if (this.hasCurvedEndNeighbor)
                        {
                            if (this.isStraight)
                            {
                                curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.innerEndPoint, vector));
                            }
                            else
                            {
                                curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.innerEndPoint, vector));
                            }
                        }
                        else
                        {
                            curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.innerEndPoint, vector));
                        }
                    }
                }
                else
                {
                    // Same construction as the inner branch, measured from the outer points.
                    XYZ vector = app.Application.Create.NewXYZ(this.outerEndPoint.Add(this.endVector.Negate().Multiply(length1 * this.offset)));
                    XYZ xyz2 = app.Application.Create.NewXYZ(this.outerStartPoint.Add(this.startVector.Negate().Multiply(length1 * this.offset)));

                    if (this.hasStartNeighbor)
                    {
                        if (this.hasCurvedStartNeighbor)
                        {
                            curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, xyz2, this.outerStartPoint));
                        }
                        else
                        {
                            curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, xyz2, this.outerStartPoint));
                        }
                    }

                    if (this.isStraight)
                    {
                        curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.outerStartPoint, this.outerEndPoint));
                    }
                    else
                    {
                        curveArray.Append(RevitTCPServerPlugin.CreateArc(this.app, this.outerStartPoint, this.outerEndPoint, this.outerMiddlePoint));
                    }

                    if (this.hasEndNeighbor)
                    {
                        if (this.hasCurvedEndNeighbor)
                        {
                            curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.outerEndPoint, vector));
                        }
                        else
                        {
                            curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.outerEndPoint, vector));
                        }
                    }
                }
            }

            return curveArray;
        }

        /// <summary>
        /// Like the overload above but with no missing or membrane check, and an extension is left
        /// out when the segment's tangent is almost opposite the docking vector, meaning the
        /// neighbour carries on in the same direction and the extension would lie along it. At a
        /// free end SetNeighborVectors sets the docking vector to the negated own tangent, so the
        /// compared vectors are equal there and free ends get no extension.
        /// </summary>
        public CurveArray GetExtendedOffsettedLines(bool isInner)
        {
            var curveArray = new CurveArray();
            double length1 = 5000.0;

            if (isInner)
            {
                XYZ endPoint = app.Application.Create.NewXYZ(this.innerEndPoint.Add(this.endVector.Negate().Multiply(length1 * this.offset)));
                XYZ startPoint = app.Application.Create.NewXYZ(this.innerStartPoint.Add(this.startVector.Negate().Multiply(length1 * this.offset)));

                if (this.hasStartNeighbor)
                {
                    if (this.hasCurvedStartNeighbor)
                    {
                        // Example: segment (0,0,0)→(10,0,0) with a straight neighbour
                        // (-10,0,0)→(0,0,0): the neighbour's end sits on the start, so
                        // startDockingVector is (-1,0,0); negated it equals startVector (1,0,0)
                        // and no start extension is added.
                        if (!RevitTCPServerPlugin.AlmostEqual(startVector, startDockingVector.Negate()))
                        {
                            if (this.isStraight)
                            {
                                curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, startPoint, this.innerStartPoint));
                            }
                            else
                            {
                                curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, startPoint, this.innerStartPoint));
                            }
                        }

                    }
                    else
                    {
                        if (!RevitTCPServerPlugin.AlmostEqual(startVector, startDockingVector.Negate()))
                            curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, startPoint, this.innerStartPoint));
                    }
                }

                if (this.isStraight)
                {
                    curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.innerStartPoint, this.innerEndPoint));
                }
                else
                {
                    curveArray.Append(RevitTCPServerPlugin.CreateArc(this.app, this.innerStartPoint, this.innerEndPoint, this.innerMiddlePoint));
                }

                if (this.hasEndNeighbor)
                {
                    if (this.hasCurvedEndNeighbor)
                    {
                        if (!RevitTCPServerPlugin.AlmostEqual(endVector, endDockingVector.Negate()))
                        {
                            if (this.isStraight)
                            {
                                curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.innerEndPoint, endPoint));
                            }
                            else
                            {
                                curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.innerEndPoint, endPoint));
                            }

                        }
                    }
                    else
                    {
                        if (!RevitTCPServerPlugin.AlmostEqual(endVector, endDockingVector.Negate()))
                            curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.innerEndPoint, endPoint));
                    }
                }
            }
            else
            {
                // Outer branch repeats the same tests with the outer points.
                XYZ endPoint = app.Application.Create.NewXYZ(this.outerEndPoint.Add(this.endVector.Negate().Multiply(length1 * this.offset)));
                XYZ startPoint = app.Application.Create.NewXYZ(this.outerStartPoint.Add(this.startVector.Negate().Multiply(length1 * this.offset)));

                if (this.hasStartNeighbor)
                {
                    if (this.hasCurvedStartNeighbor)
                    {
                        if (!RevitTCPServerPlugin.AlmostEqual(startVector, startDockingVector.Negate()))
                        {
                            curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, startPoint, this.outerStartPoint));
                        }

                    }
                    else
                    {
                        if (!RevitTCPServerPlugin.AlmostEqual(startVector, startDockingVector.Negate()))
                            curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, startPoint, this.outerStartPoint));
                    }
                }

                if (this.isStraight)
                {
                    curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.outerStartPoint, this.outerEndPoint));
                }
                else
                {
                    curveArray.Append(RevitTCPServerPlugin.CreateArc(this.app, this.outerStartPoint, this.outerEndPoint, this.outerMiddlePoint));
                }

                if (this.hasEndNeighbor)
                {
                    if (this.hasCurvedEndNeighbor)
                    {
                        if (!RevitTCPServerPlugin.AlmostEqual(endVector, endDockingVector.Negate()))
                        {
                            curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.outerEndPoint, endPoint));
                        }

                    }
                    else
                    {
                        if (!RevitTCPServerPlugin.AlmostEqual(endVector, endDockingVector.Negate()))
                            curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.outerEndPoint, endPoint));
                    }
                }
            }

            return curveArray;
        }


        /// <summary>
        /// Builds both offset copies with extensions on both ends regardless of neighbour flags,
        /// passes each chain through GetSimplifiedCurves twice, and returns them with the inner
        /// chain first and the outer second.
        /// </summary>
        public CurveArrArray GetParallelOffsettedLines()
        {

            CurveArrArray curveArrArray = new CurveArrArray();
            double length1 = 5000.0;

            CurveArray curveArray = new CurveArray();

            XYZ endPoint = app.Application.Create.NewXYZ(this.innerEndPoint.Add(this.endVector.Negate().Multiply(length1 * this.offset)));
            XYZ startPoint = app.Application.Create.NewXYZ(this.innerStartPoint.Add(this.startVector.Negate().Multiply(length1 * this.offset)));

            curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, startPoint, this.innerStartPoint));
            if (this.isStraight)
            {
                curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.innerStartPoint, this.innerEndPoint));
            }
            else
            {
                curveArray.Append(RevitTCPServerPlugin.CreateArc(this.app, this.innerStartPoint, this.innerEndPoint, this.innerMiddlePoint));
            }

            curveArray.Append(RevitTCPServerPlugin.CreateLine(this.app, this.innerEndPoint, endPoint));

            CurveArray curveArray3 = new CurveArray();

            endPoint = app.Application.Create.NewXYZ(this.outerEndPoint.Add(this.endVector.Negate().Multiply(length1 * this.offset)));
            startPoint = app.Application.Create.NewXYZ(this.outerStartPoint.Add(this.startVector.Negate().Multiply(length1 * this.offset)));

            curveArray3.Append(RevitTCPServerPlugin.CreateLine(this.app, startPoint, this.outerStartPoint));
            if (this.isStraight)
            {
                curveArray3.Append(RevitTCPServerPlugin.CreateLine(this.app, this.outerStartPoint, this.outerEndPoint));
            }
            else
            {
                curveArray3.Append(RevitTCPServerPlugin.CreateArc(this.app, this.outerStartPoint, this.outerEndPoint, this.outerMiddlePoint));
            }

            curveArray3.Append(RevitTCPServerPlugin.CreateLine(this.app, this.outerEndPoint, endPoint));

            curveArrArray.Append(RevitTCPServerPlugin.GetSimplifiedCurves(this.app, RevitTCPServerPlugin.GetSimplifiedCurves(this.app, curveArray)));
            curveArrArray.Append(RevitTCPServerPlugin.GetSimplifiedCurves(this.app, RevitTCPServerPlugin.GetSimplifiedCurves(this.app, curveArray3)));

            return curveArrArray;
        }

        /// <summary>
        /// Two curves match when their midpoints at normalized parameter 0.5 agree and their
        /// endpoints agree in the same or reversed order. The midpoint test separates a line from
        /// (0,0,0) to (10,0,0) from an arc between the same points through (5,5,0); the same line
        /// stored as (10,0,0)→(0,0,0) still matches through the reversed check.
        /// </summary>
        public bool IsIdentical(Curve c1, Curve c2)
        {
            bool midpointsMatch = RevitTCPServerPlugin.AlmostEqual(c1.Evaluate(0.5, true), c2.Evaluate(0.5, true));

            if ((RevitTCPServerPlugin.GetEndPoint(c1, 0).IsAlmostEqualTo(RevitTCPServerPlugin.GetEndPoint(c2, 0)) && RevitTCPServerPlugin.GetEndPoint(c1, 1).IsAlmostEqualTo(RevitTCPServerPlugin.GetEndPoint(c2, 1))) && midpointsMatch)

                return true;
            else
                return RevitTCPServerPlugin.GetEndPoint(c1, 0).IsAlmostEqualTo(RevitTCPServerPlugin.GetEndPoint(c2, 1)) && RevitTCPServerPlugin.GetEndPoint(c1, 1).IsAlmostEqualTo(RevitTCPServerPlugin.GetEndPoint(c2, 0)) && midpointsMatch;
        }

        /// <summary>
        /// True when either endpoint of c is almost at dockingPoint; a curve whose two ends both
        /// touch it also counts.
        /// </summary>
        public bool IsAppending(Curve c, XYZ dockingPoint)
        {
            if (!RevitTCPServerPlugin.AlmostEqual(RevitTCPServerPlugin.GetEndPoint(c, 0), dockingPoint))
                return RevitTCPServerPlugin.AlmostEqual(RevitTCPServerPlugin.GetEndPoint(c, 1), dockingPoint);
            else
                return true;
        }

        /// <summary>
        /// Returns the unit tangent of c at the end lying on dockingPoint, oriented away from that
        /// point into c: BasisX of ComputeDerivatives is the first derivative, used as is at
        /// parameter 0 and negated at parameter 1. Returns null when neither end touches the point;
        /// if both do, the start end is used.
        /// </summary>
        public XYZ GetDockingVector(Curve c, XYZ dockingPoint)
        {
            XYZ xyz = (XYZ)null;
            if (RevitTCPServerPlugin.AlmostEqual(RevitTCPServerPlugin.GetEndPoint(c, 0), dockingPoint))
            {
                Transform transform = c.ComputeDerivatives(0.0, true);
                xyz = this.app.Application.Create.NewXYZ(transform.BasisX.Normalize());
            }
            else if (RevitTCPServerPlugin.AlmostEqual(RevitTCPServerPlugin.GetEndPoint(c, 1), dockingPoint))
            {
                Transform transform = c.ComputeDerivatives(1.0, true);
                xyz = this.app.Application.Create.NewXYZ(transform.BasisX.Negate().Normalize());
            }
            return xyz;
        }

        /// <summary>
        /// Returns the first outline curve, in polygon order, that is not identical to the input
        /// curve and touches its end point; null when none does.
        /// </summary>
        public Curve GetNextFollowerCurve()
        {
            foreach (Curve c in this.polygon)
            {
                if (!this.IsIdentical(this.inputCurve, c) && this.IsAppending(c, this.endPoint))
                    return c;
            }
            return (Curve)null;
        }

        /// <summary>
        /// Checks every other outline curve for contact with the start and end points and records
        /// the docking vector and whether that neighbour is curved. A later touching curve
        /// overwrites an earlier one, and a curve touching both ends (a two-curve loop) sets both
        /// sides. Ends with no neighbour get the negated own tangent as docking vector and are
        /// still flagged as having a straight neighbour, so after this call both flags are true.
        /// </summary>
        public void SetNeighborVectors()
        {
            foreach (Curve c in this.polygon)
            {
                // Skips the input curve itself, or any curve identical to it, so it is not taken
                // as its own neighbour.
                if (!this.IsIdentical(this.inputCurve, c))
                {
                    XYZ xyz = null;
                    if (this.IsAppending(c, this.startPoint) && this.IsAppending(c, this.endPoint))
                    {
                        this.hasStartNeighbor = true;
                        this.hasCurvedStartNeighbor = (c as Line) == null;
                        this.hasEndNeighbor = true;
                        this.hasCurvedEndNeighbor = (c as Line) == null;
                        this.startDockingVector = this.GetDockingVector(c, this.startPoint);
                        this.endDockingVector = this.GetDockingVector(c, this.endPoint);
                    }
                    else
                    {
                        if (this.IsAppending(c, this.startPoint))
                        {
                            xyz = this.GetDockingVector(c, this.startPoint);
                            this.hasStartNeighbor = true;
                            this.hasCurvedStartNeighbor = (c as Line) == null;
                            this.startDockingVector = xyz;
                        }
                        if (this.IsAppending(c, this.endPoint))
                        {
                            xyz = this.GetDockingVector(c, this.endPoint);
                            this.hasEndNeighbor = true;
                            this.hasCurvedEndNeighbor = (c as Line) == null;
                            this.endDockingVector = xyz;
                        }
                    }
                }
            }
            // Free end: with the docking vector set to -startVector, the AlmostEqual test in
            // GetExtendedOffsettedLines(bool) matches and that overload adds no extension here.
            if (!this.hasStartNeighbor)
            {
                this.startDockingVector = this.startVector.Negate();
                this.hasStartNeighbor = true;
                this.hasCurvedStartNeighbor = false;

            }
            if (!this.hasEndNeighbor)
            {
                this.endDockingVector = this.endVector.Negate();
                this.hasEndNeighbor = true;
                this.hasCurvedEndNeighbor = false;

            }

        }

        /// <summary>
        /// Lines get their points from one constant side vector; other curves use the derivative
        /// frames at start, middle and end.
        /// </summary>
        public void Calculate()
        {
            if (this.isStraight)
                this.CalculateFourCornerPoints();
            else
                this.CalculateSixCornerPoints();
        }

        /// <summary>
        /// Sets docking vectors supplied from outside, swapping them when the given point is not
        /// this segment's start, so the caller may pass them in reversed orientation; passing
        /// this.endPoint as startPoint stores the given startDockingVector as endDockingVector.
        /// Neighbour flags are not changed.
        /// </summary>
        public void SetAppendingVectors(XYZ startPoint, XYZ startDockingVector, XYZ endDockingVector)
        {
            if (RevitTCPServerPlugin.AlmostEqual(this.startPoint, startPoint))
            {
                this.startDockingVector = startDockingVector;
                this.endDockingVector = endDockingVector;
            }
            else
            {
                this.startDockingVector = endDockingVector;
                this.endDockingVector = startDockingVector;
            }
        }

        /// <summary>
        /// If the test point on the inner side is not inside the outline, swaps inner and outer at
        /// start, middle and end so the inner set faces the inside; the swapped values are copied
        /// through NewXYZ.
        /// </summary>
        public void SortPointsEitherToInnerOrToOuterDirection()
        {
            if (!RevitTCPServerPlugin.IsInside(this.app, this.innerTestPoint, this.polygon, true))
            {
                XYZ pXYZ = this.app.Application.Create.NewXYZ(this.innerMiddlePoint);
                this.innerMiddlePoint = this.app.Application.Create.NewXYZ(this.outerMiddlePoint);
                this.outerMiddlePoint = this.app.Application.Create.NewXYZ(pXYZ);
                pXYZ = this.app.Application.Create.NewXYZ(this.innerStartPoint);
                this.innerStartPoint = this.app.Application.Create.NewXYZ(this.outerStartPoint);
                this.outerStartPoint = this.app.Application.Create.NewXYZ(pXYZ);
                pXYZ = this.app.Application.Create.NewXYZ(this.innerEndPoint);
                this.innerEndPoint = this.app.Application.Create.NewXYZ(this.outerEndPoint);
                this.outerEndPoint = this.app.Application.Create.NewXYZ(pXYZ);
            }
        }

        /// <summary>
        /// Uses one side direction for the whole line: basePlane.Normal scaled by -offset is added
        /// for inner points and subtracted for outer points at start, midpoint and end, so the two
        /// copies run parallel to the line, 2 × offset apart (offset 1 gives 2 units).
        /// </summary>
        public void CalculateFourCornerPoints()
        {
            // startVector is the unit direction start→end; endVector is its reverse, pointing from
            // the end back along the line.
            this.startVector = this.app.Application.Create.NewXYZ(RevitTCPServerPlugin.GetEndPoint(this.inputCurve, 1).Subtract(RevitTCPServerPlugin.GetEndPoint(this.inputCurve, 0))).Normalize();
            this.endVector = this.app.Application.Create.NewXYZ(this.startVector.Negate());
            
            Plane basePlane = ExtensionMethods.NewPlane(this.app.Application.Create, this.startVector, this.plane.Normal, RevitTCPServerPlugin.GetEndPoint(this.inputCurve, 0));

            XYZ point = this.inputCurve.Evaluate(0.5, true);
            
            XYZ transformed = this.app.Application.Create.NewXYZ(basePlane.Normal.Multiply(-offset));
            
            this.innerStartPoint = startPoint.Add(transformed);
            this.outerStartPoint = startPoint.Subtract(transformed);
            this.innerMiddlePoint = point.Add(transformed);
            this.outerMiddlePoint = point.Subtract(transformed);
            this.innerEndPoint = endPoint.Add(transformed);
            this.outerEndPoint = endPoint.Subtract(transformed);
            // The test point moves the same way as the inner points but only by tolerance,
            // 0.00001, from the midpoint.
            this.innerTestPoint = point.Add(this.app.Application.Create.NewXYZ(basePlane.Normal.Multiply(-this.tolerance)));
        }

        /// <summary>
        /// For non-line curves the offset direction varies along the curve: at parameters 0, 0.5
        /// and 1 the normalized first derivative (BasisX) gives the tangent and the normalized
        /// second derivative (BasisY) the side direction. For a circular arc BasisY points at the
        /// centre, so with radius 10 and offset 1 the inner points start on radius 9 and the outer
        /// on radius 11, before any swap.
        /// </summary>
        public void CalculateSixCornerPoints()
        {
            Transform derivatives1 = this.inputCurve.ComputeDerivatives(0.0, true);
            Transform derivatives2 = this.inputCurve.ComputeDerivatives(0.5, true);
            Transform derivatives3 = this.inputCurve.ComputeDerivatives(1.0, true);

            this.startVector = this.app.Application.Create.NewXYZ(derivatives1.BasisX.Normalize());
            this.middleVector = this.app.Application.Create.NewXYZ(derivatives2.BasisX.Normalize());
            // The end tangent is negated so endVector points from the end back into the curve,
            // matching the straight case.
            this.endVector = this.app.Application.Create.NewXYZ(derivatives3.BasisX.Negate().Normalize());

            this.startNormalVector = this.app.Application.Create.NewXYZ(derivatives1.BasisY.Normalize());
            this.middleNormalVector = this.app.Application.Create.NewXYZ(derivatives2.BasisY.Normalize());
            this.endNormalVector = this.app.Application.Create.NewXYZ(derivatives3.BasisY.Normalize());

            XYZ point = this.inputCurve.Evaluate(0.5, true);

            this.innerMiddlePoint = point.Add(this.middleNormalVector.Multiply(this.offset));
            this.outerMiddlePoint = point.Subtract(this.middleNormalVector.Multiply(this.offset));
            this.innerStartPoint = this.startPoint.Add(this.startNormalVector.Multiply(this.offset));
            this.outerStartPoint = this.startPoint.Subtract(this.startNormalVector.Multiply(this.offset));
            this.innerEndPoint = this.endPoint.Add(this.endNormalVector.Multiply(this.offset));
            this.outerEndPoint = this.endPoint.Subtract(this.endNormalVector.Multiply(this.offset));

            // Test point nudged toward the initial inner side by tolerance.
            this.innerTestPoint = point.Add(this.app.Application.Create.NewXYZ(this.middleNormalVector.Multiply(this.tolerance)));
        }
    }
}
