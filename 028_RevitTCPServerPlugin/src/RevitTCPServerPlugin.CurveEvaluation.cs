/*
 * Approximates a Revit curve by a chain of short pieces, either straight lines or arcs, in two
 * ways. The divisions overloads split lines and bounded non-arc curves at equal normalized
 * parameters. They split arcs by rotating a ray from the arc center about plane.Normal and keeping
 * each single point where the ray meets the arc. The segmentWidth overloads walk along the curve
 * with GetNextIntersectionPoint until it returns false, and can start from a given point and
 * report where they stopped, so calls can be chained. Curved variants then bend each chord using
 * GetThirdCurvePointByIntersection and CreateArc.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB.Structure;
using System.Windows;
using Autodesk.Revit.UI.Events;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {




        /// <summary>
        /// Splits c into about divisions pieces and returns them bent to follow c where possible. A
        /// zero divisions value makes the step infinite for the Line case.
        /// </summary>
        public static List<Curve> GetCurvedEvaluatedLinesFromCurve( UIApplication app, Curve c, Plane plane, int divisions)
        {
            // Holds the straight chords from every branch. They are only bent into arcs in the
            // loop at the end, so every branch only has to fill this list.
            List<Curve> curves = new List<Curve>();
            // Line is tested before the end point probe, so a Line never reaches the arc or
            // tessellation code below.
            if (c is Line)
            {
                List<XYZ> points = new List<XYZ>();
                // Normalized parameter step. For divisions 4 the points fall at 0, 0.25, 0.5 and
                // 0.75, then 1.0 is added.
                double param = 1.0 / divisions;
                for( int i = 0; i < divisions; i++ )
                {
                    // Evaluate with true reads the parameter as normalized, so 0 is the start and
                    // 1 the end whatever the line's own parameter range is.
                    points.Add(c.Evaluate(i * param, true));
                }
                // The end is evaluated exactly at 1.0 instead of divisions * param, so rounding
                // can't leave the last point short of the end.
                points.Add(c.Evaluate(1.0, true));
                // Pairs each point with the one before it, so n points give n - 1 chords. With
                // divisions 0 the first loop never runs, the list holds only the end point, and no
                // chord is made.
                for (int i = 1; i < points.Count; i++)
                {
                    curves.Add(CreateLine(app, points[i - 1], points[i]));
                }
            }
            else
            {

                // Collects the ordered points for every non-line case; the chord loops below
                // always join neighbours in the order they were added.
                List<XYZ> interPoint = new List<XYZ>();
                // GetEndPoint throwing is taken to mean the curve has no ends. In that case rays
                // start from the first tessellation point.
                bool notbound = false;
                // Only whether this call throws matters; the point it returns is never read
                // afterwards.
                try
                {
                    // Index 1 asks for the curve's second end point.
                    XYZ xyz = GetEndPoint(c, 1);
                }
                catch
                {
                    notbound = true;
                }
                // An unbound curve that isn't an Arc falls through both inner checks, so curves
                // stays empty and the method returns an empty list.
                if (notbound)
                {
                    if (c is Arc)
                    {
                        Arc arc = c as Arc;
                        if (arc != null)
                        {
                            // Every ray starts at the center, so any ray that reaches the radius
                            // touches the circle once.
                            XYZ circleCenter = arc.Center;
                            
                            // An unbound arc has no start point, so the first tessellation point
                            // stands in as the direction of the ray at angle 0.
                            IList<XYZ> xyzList = c.Tessellate();
                            XYZ arcXyz0 = xyzList[0];
                            XYZ arcXyz1 = xyzList[xyzList.Count - 1];
                            // When arc.Length equals this full circumference, angleCircle below is
                            // 2 before dividing. With divisions 4 the step is then 0.5, so the
                            // rays fall at 0, pi/2, pi, 3pi/2 and 2pi.
                            double Circumference = arc.Radius * 2 * Math.PI;
                            double arcLength = arc.Length;
                            // Arc length over the half-circumference gives the swept angle in
                            // units of pi; it is multiplied by Math.PI below. Example: radius 1,
                            // length pi/2 gives 2*(pi/2)/(2*pi) = 0.5, so 0.5*pi radians.
                            double angleCircle = ((2.0 * arcLength) / Circumference) ;
                            // Per-division step in units of pi. With divisions 4 and a quarter
                            // arc, each step is 0.125*pi radians.
                            angleCircle = angleCircle / divisions;
                            
                            // The base ray runs from the center to the start point, so its length
                            // equals the radius and its tip lies on the circle.
                            Line l = CreateLine(app, circleCenter, arcXyz0);
                            Line l2 = CreateLine(app, circleCenter, circleCenter.Add( plane.Normal));

                            // Runs divisions + 1 times: an unbound arc is a full circle, so the
                            // last ray meets the start point again and closes it. A further step
                            // would hit the circle once more and repeat the first chord.
                            for (int i = 0; i <= divisions; i++)
                            {
                                // angleCircle is in units of pi, so the product is in radians.
                                // Example: step 0.5 and i 3 give 1.5 * pi.
                                double angle = angleCircle * (double)i * Math.PI;
                                // The axis passes through circleCenter along plane.Normal, so the
                                // arc is expected to lie in a plane with that normal; otherwise
                                // the rotated rays can miss it.
                                Transform transform = GetRotation(circleCenter, plane.Normal, angle);
                                // This empty array is only a placeholder, because Intersect
                                // replaces it through its out parameter.
                                IntersectionResultArray intersection = new IntersectionResultArray();

                                // The base ray l is never changed. Each step rotates a fresh copy
                                // by the total angle from the start, so rounding does not build up
                                // from step to step.
                                var result = GetTransformed(l, transform).Intersect(c, out intersection);
                                
                                // In the Revit API Overlap means the curves meet, and only then
                                // are intersection results filled in. Any other result skips this
                                // ray.
                                if (result == SetComparisonResult.Overlap)
                                {
                                    if (intersection != null)
                                    {
                                        if (intersection.IsEmpty == false)
                                        {
                                            // Only a ray with exactly one hit adds a point. Zero
                                            // or two hits are dropped, so the point count can be
                                            // lower than divisions + 1.
                                            if (intersection.Size == 1)
                                            {
                                                // Copies the hit into a new XYZ, so the stored point
                                                // does not depend on the result array.
                                                XYZ xyz = app.Application.Create.NewXYZ(intersection.get_Item(0).XYZPoint);
                                                
                                                interPoint.Add(xyz);
                                            }
                                        }
                                    }
                                }    
                            }
                            // Consecutive hits become chords. With fewer than two hits, no curve
                            // is produced.
                            for (int i = 1; i < interPoint.Count; i++)
                            {

                                // A full sweep puts the start point at both ends of the list, so
                                // the chords close the circle.
                                curves.Add(CreateLine(app, interPoint[i -1], interPoint[i]));
                            }
                        }
                    }
                }
                else
                {
                    if (c is Arc)
                    {
                        Arc arc = c as Arc;
                        if (arc != null)
                        {
                            // Bounded arcs use the same center-ray scheme, but start at the arc's
                            // own first end point.
                            XYZ circleCenter = arc.Center;
                            
                            var xyzList = c.Tessellate();

                            // End point 0 is where the sweep starts; every ray is measured from
                            // the center toward this point.
                            XYZ whatToUse = GetEndPoint(arc, 0);
                            XYZ xyz1 = GetEndPoint(arc, 1);
                            // Same scaling as in the unbound case. Example: radius 2 and length pi
                            // give 2 * pi / (4 * pi) = 0.5 before dividing by divisions.
                            double Circumference = arc.Radius * 2 * Math.PI;
                            double arcLength = arc.Length;
                            // Same angle scaling as the unbound case: 2 * length / circumference
                            // is the sweep in units of pi.
                            double angleCircle = ((2.0 * arcLength) / Circumference);

                            angleCircle = angleCircle / divisions;

                            // Rotating this ray about plane.Normal sweeps its tip along the arc
                            // from the start point.
                            Line l = CreateLine(app, circleCenter, whatToUse);
                            Line l2 = CreateLine(app, circleCenter, circleCenter.Add(plane.Normal));

                            // Runs divisions + 2 times. The last angle lies one step past the
                            // swept angle and adds a point only if its ray still meets the arc
                            // within its bounds.
                            for (int i = 0; i <= divisions + 1; i++)
                            {
                                double angle = angleCircle * (double)i * Math.PI;
                                // The rotation sign follows the arc orientation from isClockwise,
                                // so the rays sweep from the start point toward the arc's own end.
                                if (!isClockwise(app, arc))
                                {
                                    angle *= -1;
                                }
                                Transform transform = GetRotation(circleCenter, plane.Normal, angle);
                                IntersectionResultArray intersection = new IntersectionResultArray();

                                // Intersect works against the bounded arc c, so rays past either
                                // end of the arc find nothing.
                                var result = GetTransformed(l, transform).Intersect(c, out intersection);

                                if (result == SetComparisonResult.Overlap)
                                {
                                    if (intersection != null)
                                    {
                                        if (intersection.IsEmpty == false)
                                        {
                                            if (intersection.Size == 1)
                                            {
                                                // Copies the single hit into a new XYZ before
                                                // storing it.
                                                XYZ xyz = app.Application.Create.NewXYZ(intersection.get_Item(0).XYZPoint);

                                                interPoint.Add(xyz);
                                            }
                                        }
                                    }
                                }
                            }
                            // Chords are made only from the first pass here. The fallback below
                            // runs only when that pass found nothing, so the two passes never add
                            // to the same list.
                            for (int i = 1; i < interPoint.Count; i++)
                            {

                                curves.Add(CreateLine(app, interPoint[i - 1], interPoint[i]));
                            }

                            // If the signed sweep found no hit, the sweep runs again with negated
                            // angles. Chords are only built when that second pass finds at least
                            // two points.
                            if (interPoint.Count == 0)
                            {
                                for (int i = 0; i <= divisions + 1; i++)
                                {
                                    // The angle is always -i steps here, without the isClockwise
                                    // check used in the first pass.
                                    double angle = angleCircle * (double)(-i) * Math.PI;
                                    
                                    Transform transform = GetRotation(circleCenter, plane.Normal, angle);
                                    IntersectionResultArray intersection = new IntersectionResultArray();

                                    var result = GetTransformed(l, transform).Intersect(c, out intersection);

                                    if (result == SetComparisonResult.Overlap)
                                    {
                                        if (intersection != null)
                                        {
                                            if (intersection.IsEmpty == false)
                                            {
                                                if (intersection.Size == 1)
                                                {
                                                    XYZ xyz = app.Application.Create.NewXYZ(intersection.get_Item(0).XYZPoint);

                                                    interPoint.Add(xyz);
                                                }
                                            }
                                        }
                                    }
                                }
                                // interPoint was empty before this pass, so these chords come only
                                // from the second sweep.
                                for (int i = 1; i < interPoint.Count; i++)
                                {

                                    curves.Add(CreateLine(app, interPoint[i - 1], interPoint[i]));
                                }
                            }
                        }
                    }


                    else
                    {
                        // Non-arc bounded curves use normalized parameters from 0 to 1. The loop
                        // stops at divisions and then adds 1.0, so it yields divisions + 1 points
                        // and divisions pieces, like the Line branch.
                        double param = 1.0 / divisions;
                        // These are equal steps in parameter, which need not be equal lengths for
                        // curves such as ellipses or splines.
                        for (int i = 0; i < divisions; i++)
                        {
                            interPoint.Add(c.Evaluate(i * param, true));
                        }
                        // Evaluating at exactly 1.0 makes the last point the curve's end, whatever
                        // rounding i * param leaves.
                        interPoint.Add(c.Evaluate(1.0, true));
                        for (int i = 1; i < interPoint.Count; i++)
                        {
                            curves.Add(CreateLine(app, interPoint[i - 1], interPoint[i]));
                        }
                    }
                }
            }



            // Each chord is bent into an arc through a third point on the source curve. If no
            // third point is found, the chord is kept straight. If the arc can't be built, the
            // piece is dropped, so the output can hold fewer pieces than the chords.
            List<Curve> newCurves1 = new List<Curve>();

            // Goes through the chords in order, so the output keeps the order of the source
            // points.
            foreach (Curve cur in curves)
            {
                
                // The lookup gets the chord together with the source curve and the plane; a null
                // result means no bending point was found for this chord.
                XYZ intersectionPoint3 = GetThirdCurvePointByIntersection(app, plane, c, cur);
                if (intersectionPoint3 == null)
                {
                    // The straight chord stays in the output, so a mix of lines and arcs can come
                    // back.
                    newCurves1.Add(cur);
                    continue;
                }
                // Builds the arc from the chord's two ends and the third point, so the arc keeps
                // the chord's end points and the pieces stay joined.
                Arc curArc = CreateArc(app, GetEndPoint(cur, 0), GetEndPoint(cur, 1), intersectionPoint3);
                if (curArc == null)
                {
                    // Skipping this piece leaves a gap between its neighbours in the returned
                    // list.
                    continue;
                }
                newCurves1.Add(curArc);
            }

            // Returns the bent list, not curves; callers get arcs where bending worked.
            return newCurves1;
        }

        /// <summary>
        /// Walks along c from its start in steps of segmentWidth. Each step is found by
        /// GetNextIntersectionPoint and then joined with a straight line.
        /// </summary>
        public static List<Curve> GetStraightEvaluatedLinesFromCurve(UIApplication app, Curve c, Plane plane, double segmentWidth, bool hasToBeFilledUp)
        {
            // Filled from consecutive walked points once the walk has ended.
            List<Curve> curves = new List<Curve>();

            // Set only when the end point lookup of an arc or ellipse throws. Fill-up at the end
            // depends on it.
            bool curveIsUnbounded = false;
            // Placeholder ends, replaced below for every curve type. Arcs and ellipses fall back
            // to tessellation ends when they have no endpoints.
            XYZ tempEnd = app.Application.Create.NewXYZ(0, 0, 0);
            XYZ tempStart = app.Application.Create.NewXYZ(0, 0, 1);
            // For curves other than arcs and ellipses the end points are read without a try, so an
            // exception from GetEndPoint leaves this method.
            if (!(c is Ellipse) && !(c is Arc))
            {
                tempEnd = GetEndPoint(c, 0);
                tempStart = GetEndPoint(c, 1);
            }

            if (c is Ellipse || c is Arc)
            {
                if (c is Ellipse)
                {
                    Ellipse ellipse = c as Ellipse;
                    if (ellipse != null)
                    {

                        // A throw from either call switches to the tessellation fallback; an
                        // assignment to tempEnd made before the throw is overwritten there.
                        try
                        {
                            tempEnd = app.Application.Create.NewXYZ(GetEndPoint(ellipse, 0));
                            tempStart = app.Application.Create.NewXYZ(GetEndPoint(ellipse, 1));
                        }
                        catch
                        {
                            curveIsUnbounded = true;
                            // The first and last tessellation points stand in for the missing ends
                            // of an unbound ellipse.
                            IList<XYZ> xyzList = ellipse.Tessellate();
                            tempEnd = app.Application.Create.NewXYZ(xyzList[0]);
                            tempStart = app.Application.Create.NewXYZ(xyzList[xyzList.Count - 1]);
                        }
                    }
                }
                // Arc and Ellipse are separate types, so at most one of these two blocks does work
                // for a given curve.
                if (c is Arc)
                {
                    Arc arc = c as Arc;
                    if (arc != null)
                    {
                        try
                        {
                            tempEnd = app.Application.Create.NewXYZ(GetEndPoint(arc, 0));
                            tempStart = app.Application.Create.NewXYZ(GetEndPoint(arc, 1));
                        }
                        catch
                        {
                            curveIsUnbounded = true;
                            // Same tessellation fallback as for the ellipse.
                            IList<XYZ> xyzList = arc.Tessellate();
                            tempEnd = app.Application.Create.NewXYZ(xyzList[0]);
                            tempStart = app.Application.Create.NewXYZ(xyzList[xyzList.Count - 1]);
                        }
                    }
                }
            }

            // Set by each GetNextIntersectionPoint call through its out parameter, so it ends up
            // holding whatever the last, failing call left.
            XYZ intersectionPoint = null;
            // Both positions start at the walk's start, so the first search gets the same point
            // twice.
            XYZ previousVec = app.Application.Create.NewXYZ(tempEnd);
            XYZ currentVec = app.Application.Create.NewXYZ(tempEnd);
            List<XYZ> intersectionPoints = new List<XYZ>();
            // The start point is always the first point, so the list is never empty.
            intersectionPoints.Add(tempEnd);
            // previousVec is the last accepted point and currentVec is the one before it. Both are
            // passed so the next search can continue in the direction of travel.
            while (GetNextIntersectionPoint(app, c, plane, previousVec, currentVec, segmentWidth, out intersectionPoint))
            {
                // A true result with a null point adds nothing and leaves both positions as they
                // were for the next call.
                if (intersectionPoint != null)
                {
                    intersectionPoints.Add(intersectionPoint);
                    // Shifts the pair forward: the old latest point becomes the one before, and
                    // the new point becomes the latest.
                    currentVec = app.Application.Create.NewXYZ(previousVec);
                    previousVec = app.Application.Create.NewXYZ(intersectionPoint);
                }
            }

            // The point left in intersectionPoint when the search returned false is appended as
            // the final point. This can repeat the last point if the callee leaves it unchanged.
            if (intersectionPoint != null)
            {
                intersectionPoints.Add(intersectionPoint);
            }

            // Only unbounded arcs or ellipses are closed up to their last tessellation point, and
            // only when the walk did not already reach it.
            if (hasToBeFilledUp && (!tempStart.IsAlmostEqualTo( intersectionPoints[intersectionPoints.Count - 1] ) ) && curveIsUnbounded )
            {
                // This adds one more point, so the last line reaches the final tessellation point
                // even if it is longer than segmentWidth.
                intersectionPoints.Add(tempStart);
            }


            // A single point yields no lines, so an empty list comes back when the first step
            // fails.
            if (intersectionPoints.Count > 1)
            {
                // Each neighbouring pair of points becomes one straight line, in walk order.
                for (int i = 1; i < intersectionPoints.Count; i++)
                {
                    curves.Add(CreateLine(app, intersectionPoints[i - 1], intersectionPoints[i]));
                }
            }

            // Lines are returned as built, without the arc bending used by the curved overloads.
            return curves;
        }

        /// <summary>
        /// Same walk as the straight version, resumed from currentPoint instead of the curve start,
        /// with each line bent into an arc along c. currentEndingPoint returns the last walked
        /// point so the next call can continue from it.
        /// </summary>
        public static List<Curve> GetCurvedEvaluatedLinesFromCurve(UIApplication app, Curve c, Plane plane, double segmentWidth, bool hasToBeFilledUp, XYZ currentPoint, out XYZ currentEndingPoint)
        {
            // Straight lines from the walk; they are bent into arcs further down.
            List<Curve> curves = new List<Curve>();

            // As in the non-resuming walk, this flag is set only by the arc or ellipse
            // tessellation fallback.
            bool curveIsUnbounded = false;
            XYZ tempEnd = app.Application.Create.NewXYZ(0, 0, 0);
            XYZ tempStart = app.Application.Create.NewXYZ(0, 0, 1);
            // This end point lookup is the same as in the non-resuming walk; tempEnd is replaced
            // by currentPoint further down.
            if (!(c is Ellipse) && !(c is Arc))
            {
                tempEnd = GetEndPoint(c, 0);
                tempStart = GetEndPoint(c, 1);
            }

            if (c is Ellipse || c is Arc)
            {
                if (c is Ellipse)
                {
                    Ellipse ellipse = c as Ellipse;
                    if (ellipse != null)
                    {

                        // Only tempStart and curveIsUnbounded from this block are used later,
                        // because tempEnd is replaced.
                        try
                        {
                            tempEnd = app.Application.Create.NewXYZ(GetEndPoint(ellipse, 0));
                            tempStart = app.Application.Create.NewXYZ(GetEndPoint(ellipse, 1));
                        }
                        catch
                        {
                            curveIsUnbounded = true;
                            IList<XYZ> xyzList = ellipse.Tessellate();
                            tempEnd = app.Application.Create.NewXYZ(xyzList[0]);
                            tempStart = app.Application.Create.NewXYZ(xyzList[xyzList.Count - 1]);
                        }
                    }
                }
                if (c is Arc)
                {
                    Arc arc = c as Arc;
                    if (arc != null)
                    {
                        try
                        {
                            tempEnd = app.Application.Create.NewXYZ(GetEndPoint(arc, 0));
                            tempStart = app.Application.Create.NewXYZ(GetEndPoint(arc, 1));
                        }
                        catch
                        {
                            curveIsUnbounded = true;
                            IList<XYZ> xyzList = arc.Tessellate();
                            tempEnd = app.Application.Create.NewXYZ(xyzList[0]);
                            tempStart = app.Application.Create.NewXYZ(xyzList[xyzList.Count - 1]);
                        }
                    }
                }
            }

            // currentPoint overrides the computed start. The earlier start lookup still sets
            // tempStart and curveIsUnbounded.
            tempEnd = currentPoint;
            // Holds the last out value from GetNextIntersectionPoint once the loop stops.
            XYZ intersectionPoint = null;
            XYZ previousVec = app.Application.Create.NewXYZ(tempEnd);
            XYZ currentVec = app.Application.Create.NewXYZ(tempEnd);
            List<XYZ> intersectionPoints = new List<XYZ>();
            intersectionPoints.Add(tempEnd);
            // Each call gets the latest point and the one before it. The loop stops at the first
            // false result.
            while (GetNextIntersectionPoint(app, c, plane, previousVec, currentVec, segmentWidth, out intersectionPoint))
            {
                if (intersectionPoint != null)
                {
                    intersectionPoints.Add(intersectionPoint);
                    currentVec = app.Application.Create.NewXYZ(previousVec);
                    previousVec = app.Application.Create.NewXYZ(intersectionPoint);
                }
            }

            // Appends the value left by the failing call, as in the non-resuming walk.
            if (intersectionPoint != null)
            {
                intersectionPoints.Add(intersectionPoint);
            }

            // Fill-up targets the curve's own last point, not anything tied to currentPoint, so a
            // chained walk still closes at the curve's end.
            if (hasToBeFilledUp && (tempStart.IsAlmostEqualTo(intersectionPoints[intersectionPoints.Count - 1]) == false) && curveIsUnbounded)
            {
                intersectionPoints.Add(tempStart);
            }


            // When only currentPoint is in the list, no line is made and the returned list is
            // empty.
            if (intersectionPoints.Count > 1)
            {
                for (int i = 1; i < intersectionPoints.Count; i++)
                {
                    curves.Add(CreateLine(app, intersectionPoints[i - 1], intersectionPoints[i]));
                }
            }

            // Each line is bent the same way as in the divisions overload: it becomes an arc
            // through a third point, stays straight when none is found, or is dropped when the arc
            // fails.
            List<Curve> newCurves1 = new List<Curve>();

            foreach (Curve cur in curves)
            {

                // The lookup gets each line together with c and plane; a null result keeps the
                // straight line.
                XYZ intersectionPoint3 = GetThirdCurvePointByIntersection(app, plane, c, cur);
                if (intersectionPoint3 == null)
                {
                    newCurves1.Add(cur);
                    continue;
                }
                // The arc keeps the line's end points, so neighbouring pieces still meet.
                Arc curArc = CreateArc(app, GetEndPoint(cur, 0), GetEndPoint(cur, 1), intersectionPoint3);
                if (curArc == null)
                {
                    continue;
                }
                newCurves1.Add(curArc);
            }


            // intersectionPoints always holds currentPoint at least, so this branch always runs.
            // The null branch is never reached.
            if (intersectionPoints.Count > 0)
            {
                // currentEndingPoint comes from the walked points, not from newCurves1, so it is
                // still set when pieces were dropped or no line was made.
                currentEndingPoint = app.Application.Create.NewXYZ(intersectionPoints[intersectionPoints.Count - 1]);
            }
            else
                currentEndingPoint = null;

            // The caller can pass currentEndingPoint as currentPoint to the next call to go on
            // from where this one stopped.
            return newCurves1;
        }

        /// <summary>
        /// Straight-line form of the resumable walk. It starts at currentPoint and reports the last
        /// point in currentEndingPoint for chaining.
        /// </summary>
        public static List<Curve> GetStraightEvaluatedLinesFromCurve(UIApplication app, Curve c, Plane plane, double segmentWidth, bool hasToBeFilledUp, XYZ currentPoint, out XYZ currentEndingPoint)
        {
            // Filled with straight lines between the walked points and returned as they are.
            List<Curve> curves = new List<Curve>();

            // Becomes true only through the arc or ellipse tessellation fallback, and only then
            // can fill-up happen.
            bool curveIsUnbounded = false;
            XYZ tempEnd = app.Application.Create.NewXYZ(0, 0, 0);
            XYZ tempStart = app.Application.Create.NewXYZ(0, 0, 1);
            // Same end point lookup as the other walks; here too only tempStart and
            // curveIsUnbounded matter after currentPoint replaces tempEnd.
            if (!(c is Ellipse) && !(c is Arc))
            {
                tempEnd = GetEndPoint(c, 0);
                tempStart = GetEndPoint(c, 1);
            }

            if (c is Ellipse || c is Arc)
            {
                if (c is Ellipse)
                {
                    Ellipse ellipse = c as Ellipse;
                    if (ellipse != null)
                    {

                        try
                        {
                            tempEnd = app.Application.Create.NewXYZ(GetEndPoint(ellipse, 0));
                            tempStart = app.Application.Create.NewXYZ(GetEndPoint(ellipse, 1));
                        }
                        catch
                        {
                            curveIsUnbounded = true;
                            // First and last tessellation points of an unbound ellipse.
                            IList<XYZ> xyzList = ellipse.Tessellate();
                            tempEnd = app.Application.Create.NewXYZ(xyzList[0]);
                            tempStart = app.Application.Create.NewXYZ(xyzList[xyzList.Count - 1]);
                        }
                    }
                }
                if (c is Arc)
                {
                    Arc arc = c as Arc;
                    if (arc != null)
                    {
                        try
                        {
                            tempEnd = app.Application.Create.NewXYZ(GetEndPoint(arc, 0));
                            tempStart = app.Application.Create.NewXYZ(GetEndPoint(arc, 1));
                        }
                        catch
                        {
                            curveIsUnbounded = true;
                            // First and last tessellation points of an unbound arc.
                            IList<XYZ> xyzList = arc.Tessellate();
                            tempEnd = app.Application.Create.NewXYZ(xyzList[0]);
                            tempStart = app.Application.Create.NewXYZ(xyzList[xyzList.Count - 1]);
                        }
                    }
                }
            }

            // The walk starts at the caller's point instead of the curve's start.
            tempEnd = currentPoint;
            XYZ intersectionPoint = null;
            XYZ previousVec = app.Application.Create.NewXYZ(tempEnd);
            XYZ currentVec = app.Application.Create.NewXYZ(tempEnd);
            List<XYZ> intersectionPoints = new List<XYZ>();
            intersectionPoints.Add(tempEnd);
            // Same walk as the other overloads, searching in steps of segmentWidth from the latest
            // two points.
            while (GetNextIntersectionPoint(app, c, plane, previousVec, currentVec, segmentWidth, out intersectionPoint))
            {
                if (intersectionPoint != null)
                {
                    intersectionPoints.Add(intersectionPoint);
                    currentVec = app.Application.Create.NewXYZ(previousVec);
                    previousVec = app.Application.Create.NewXYZ(intersectionPoint);
                }
            }

            // Keeps the out value of the failing call as the final point.
            if (intersectionPoint != null)
            {
                intersectionPoints.Add(intersectionPoint);
            }

            // Closes only unbound arcs or ellipses, and only when the last point isn't already at
            // tempStart.
            if (hasToBeFilledUp && (tempStart.IsAlmostEqualTo( intersectionPoints[intersectionPoints.Count - 1] ) == false) && curveIsUnbounded )
            {
                intersectionPoints.Add(tempStart);
            }


            // Needs at least two points, because each line joins a point to the one before it.
            if (intersectionPoints.Count > 1)
            {
                for (int i = 1; i < intersectionPoints.Count; i++)
                {
                    curves.Add(CreateLine(app, intersectionPoints[i - 1], intersectionPoints[i]));
                }
            }

            // currentEndingPoint is the last walked point; it is currentPoint itself when the
            // first search fails and nothing else is added.
            if (intersectionPoints.Count > 0)
            {
                currentEndingPoint = app.Application.Create.NewXYZ(intersectionPoints[intersectionPoints.Count - 1]);
            }
            else
                currentEndingPoint = null;

            // Returns straight lines only; the arc bending happens only in the curved overloads.
            return curves;
        }

        /// <summary>
        /// Divide-by-count version that returns chords only, with no bending to arcs.
        /// </summary>
        public static List<Curve> GetStraightEvaluatedLinesFromCurve(UIApplication app, Curve c, Plane plane, int divisions)
        {
            // Divide-by-count path: it computes the same points as the curved divisions overload
            // but returns the chords without bending them.
            List<Curve> curves = new List<Curve>();
            if (c is Line)
            {
                List<XYZ> points = new List<XYZ>();
                // With divisions 5 the step is 0.2, so points fall at 0, 0.2, 0.4, 0.6 and 0.8
                // before the end is added.
                double param = 1.0 / divisions;
                for( int i = 0; i < divisions; i++ )
                {
                    points.Add(c.Evaluate(i * param, true));
                }
                // The end is evaluated at exactly 1.0, so the last line always ends at the line's
                // end.
                points.Add(c.Evaluate(1.0, true));
                for (int i = 1; i < points.Count; i++)
                {
                    curves.Add(CreateLine(app, points[i - 1], points[i]));
                }
            }
            else
            {

                // Point list for the arc sweeps and the parameter case, joined in order into
                // chords.
                List<XYZ> interPoint = new List<XYZ>();
                // Set when asking for end point 1 throws; that case is handled as an unbound
                // curve.
                bool notbound = false;
                try
                {
                    XYZ xyz = GetEndPoint(c, 1);
                }
                catch
                {
                    notbound = true;
                }
                if (notbound)
                {
                    // Unbound curves that aren't arcs give no chords and an empty list.
                    if (c is Arc)
                    {
                        Arc arc = c as Arc;
                        if (arc != null)
                        {
                            XYZ circleCenter = arc.Center;
                            
                            // The first tessellation point replaces the start point that an
                            // unbound arc does not have.
                            IList<XYZ> xyzList = c.Tessellate();
                            XYZ arcXyz0 = xyzList[0];
                            XYZ arcXyz1 = xyzList[xyzList.Count - 1];
                            double Circumference = arc.Radius * 2 * Math.PI;
                            double arcLength = arc.Length;
                            // Swept angle in units of pi: 2 * length / circumference. A half arc
                            // gives 1.
                            double angleCircle = ((2.0 * arcLength) / Circumference) ;
                            angleCircle = angleCircle / divisions;

                            // A ray of radius length from the center toward the first point;
                            // rotating it sweeps over the circle.
                            Line l = CreateLine(app, circleCenter, arcXyz0);
                            Line l2 = CreateLine(app, circleCenter, circleCenter.Add( plane.Normal));

                            // divisions + 1 rays, so a full circle ends at its start point again.
                            for (int i = 0; i <= divisions; i++)
                            {
                                // Example: step 0.25 and i 2 give 0.5 * pi radians.
                                double angle = angleCircle * (double)i * Math.PI;
                                Transform transform = GetRotation(circleCenter, plane.Normal, angle);
                                IntersectionResultArray intersection = new IntersectionResultArray();

                                // A fresh rotated copy of l is tested against c each time; l
                                // itself is never changed.
                                var result = GetTransformed(l, transform).Intersect(c, out intersection);
                                
                                if (result == SetComparisonResult.Overlap)
                                {
                                    if (intersection != null)
                                    {
                                        if (intersection.IsEmpty == false)
                                        {
                                            // Keeps only rays with exactly one hit, so dropped
                                            // rays shorten the chain.
                                            if (intersection.Size == 1)
                                            {
                                                XYZ xyz = app.Application.Create.NewXYZ(intersection.get_Item(0).XYZPoint);

                                                interPoint.Add(xyz);
                                            }
                                        }
                                    }
                                }    
                            }
                            // Joins consecutive hits; fewer than two hits give no chords.
                            for (int i = 1; i < interPoint.Count; i++)
                            {

                                curves.Add(CreateLine(app, interPoint[i -1], interPoint[i]));
                            }
                        }
                    }
                }
                else
                {
                    // Bounded arcs sweep from their first end point, with the direction chosen by
                    // isClockwise.
                    if (c is Arc)
                    {
                        Arc arc = c as Arc;
                        if (arc != null)
                        {
                            XYZ circleCenter = arc.Center;
                            
                            var xyzList = c.Tessellate();

                            // Every ray is aimed from the center toward this start point.
                            XYZ whatToUse = GetEndPoint(arc, 0);
                            XYZ xyz1 = GetEndPoint(arc, 1);
                            double Circumference = arc.Radius * 2 * Math.PI;
                            double radius = arc.Radius;
                            double arcLength = arc.Length;
                            // Example: radius 1 and length pi/2 give 0.5 before dividing by
                            // divisions.
                            double angleCircle = ((2.0 * arcLength) / Circumference) ;

                            angleCircle = angleCircle / divisions;

                            

                            // The tip of this ray lies on the arc at angle 0.
                            Line l = CreateLine(app, circleCenter, whatToUse);
                            Line l2 = CreateLine(app, circleCenter, circleCenter.Add(plane.Normal));

                            // One step beyond the swept angle is tried as well; it adds a point
                            // only if that ray still meets the arc.
                            for (int i = 0; i <= divisions + 1; i++)
                            {
                                double angle = angleCircle * (double)i * Math.PI;
                                // isClockwise is called for every step here, although its answer
                                // depends only on app and arc.
                                if (!isClockwise(app, arc))
                                {
                                    angle *= -1;
                                }

                                // The bounded-arc case here rotates about plane.Normal, so the
                                // points match the curved variant.
                                Transform transform = GetRotation(circleCenter, plane.Normal, angle);
                                IntersectionResultArray intersection = new IntersectionResultArray();

                                // Intersect reports Overlap together with the hit points when the
                                // rotated ray meets the arc.
                                var result = GetTransformed(l, transform).Intersect(c, out intersection);

                                if (result == SetComparisonResult.Overlap)
                                {
                                    if (intersection != null)
                                    {
                                        if (intersection.IsEmpty == false)
                                        {
                                            // A single hit is required; other counts drop this
                                            // angle.
                                            if (intersection.Size == 1)
                                            {
                                                XYZ xyz = app.Application.Create.NewXYZ(intersection.get_Item(0).XYZPoint);

                                                interPoint.Add(xyz);
                                            }
                                        }
                                    }
                                }
                            }
                            // Chords from the first pass only; the fallback below runs only when
                            // this pass found nothing.
                            for (int i = 1; i < interPoint.Count; i++)
                            {

                                curves.Add(CreateLine(app, interPoint[i - 1], interPoint[i]));
                            }

                            // If the first sweep found no point, the sweep is repeated with angles
                            // of -i steps.
                            if (interPoint.Count == 0)
                            {
                                for (int i = 0; i <= divisions + 1; i++)
                                {
                                    // This angle ignores isClockwise and always uses -i steps.
                                    double angle = angleCircle * (double)(-i) * Math.PI;
                                    
                                    Transform transform = GetRotation(circleCenter, plane.Normal, angle);
                                    IntersectionResultArray intersection = new IntersectionResultArray();

                                    var result = GetTransformed(l, transform).Intersect(c, out intersection);

                                    if (result == SetComparisonResult.Overlap)
                                    {
                                        if (intersection != null)
                                        {
                                            if (intersection.IsEmpty == false)
                                            {
                                                if (intersection.Size == 1)
                                                {
                                                    XYZ xyz = app.Application.Create.NewXYZ(intersection.get_Item(0).XYZPoint);

                                                    interPoint.Add(xyz);
                                                }
                                            }
                                        }
                                    }
                                }
                                for (int i = 1; i < interPoint.Count; i++)
                                {

                                    // interPoint was empty before this pass, so these chords come
                                    // from the fallback sweep only.
                                    curves.Add(CreateLine(app, interPoint[i - 1], interPoint[i]));
                                }
                            }
                        }
                    }


                    else
                    {
                        // Other bounded curves are split at equal steps of the normalized
                        // parameter, giving divisions + 1 points.
                        double param = 1.0 / divisions;
                        for (int i = 0; i < divisions; i++)
                        {
                            interPoint.Add(c.Evaluate(i * param, true));
                        }
                        interPoint.Add(c.Evaluate(1.0, true));
                        // Neighbouring points become chords: divisions of them when divisions is
                        // at least 1.
                        for (int i = 1; i < interPoint.Count; i++)
                        {
                            curves.Add(CreateLine(app, interPoint[i - 1], interPoint[i]));
                        }
                    }
                }
            }

            // Returns chords in the order of their points; an empty list means no two points were
            // found.
            return curves;
        }


    }
}
