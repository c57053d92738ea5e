/*
 * Computes miter data for each end of a Revit wall as seen from a given view direction, so that
 * "left" and "right" ends are fixed by the view rather than by the location curve's own start and
 * end. GetMiterValues reads Revit's join type at each end and classifies the end as TypeA, TypeB
 * or Gehrung. For mitered ends it turns the half angle to the neighbour wall into an offset scaled
 * by the wall width, and returns one XYZ per end. The eight-parameter GetMiterValuesEvenIfAbut
 * instead measures a signed raw angle to the neighbouring location curve at each end, whatever the
 * join type; the four-parameter overload feeds it the wall's Orientation and converts the angles
 * to degrees. Every path relies on isWallLeftToRight to decide whether end indices 0 and 1 are
 * swapped, and on GetElementsAtJoinIndex to find the neighbour at each end.
 */
using System;
using System.Collections.Generic;
using Autodesk.Revit;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Events;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;
using System.Linq;
using System.Linq.Expressions;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        // Start your miter thinkering here

        //<summary>
        // This function returns an XYZ list with the the revit miter values for one wall (revit api working likes this)
        //</summary>
        public static List<XYZ> GetMiterValues(UIApplication app, Autodesk.Revit.DB.Wall wall, Autodesk.Revit.DB.XYZ viewDirection, out JoinModus leftSide, out JoinModus rightSide, out bool reverse)
        {
            // Each returned XYZ holds X = the signed offset derived from the neighbour angle, Y =
            // the wall width when Revit reports a miter at that end and 0 otherwise, and Z = 0. X
            // stays 0 for ends that are not mitered and for mitered ends without a neighbour wall.
            Log("GetMiterValues start");
            // Default for both ends. It is overwritten with TypeA or TypeB for Abut joins and with
            // Gehrung for Miter joins, and stays TypeA for any other join type.
            leftSide = JoinModus.TypeA;
            rightSide = JoinModus.TypeA;
            double leftAngleWithoutAbutted = 0;
            double leftAngleWithAbutted = 0;
            double rightAngleWithoutAbutted = 0;
            double rightAngleWithAbutted = 0;
            var distanceDefault = wall.WallType.Width;
            Log("wall.WallType", wall.WallType);
            // Clamp bounds for the tangent of the half angle: a tangent above 2 becomes 1 and one
            // below -2 becomes -1. Example: a 150° angle halves to 75°, and tan ≈ 3.73 > 2, so the
            // factor becomes 1; a 120° angle gives tan 60° ≈ 1.73, which is kept.
            var tanLimit1 = -2.0;
            var tanLimit2 = 2.0;
            List<XYZ> returnList = new List<XYZ>();

            // get view right direction
            Log("viewDirection", viewDirection);
            // The view's right direction is computed once and used only to decide, through
            // isWallLeftToRight, which curve end counts as left.
            XYZ rightDir = FindRightDirection(app, viewDirection);
            Log("rightDir", rightDir);

            //left and right side of the location curve
            var index0 = 0;
            var index1 = 1;
            reverse = !isWallLeftToRight(app, wall, rightDir); // "=!" yes that this equal-not statement is necessary the second parameter is false by default and must be triggerd by a reversed wall
            Log("is Wall reversed: " + reverse.ToString());



            // When reversed, index0 names the curve end that lies on the left in the view and
            // index1 the right one. Every later get_EndPoint and get_JoinType call therefore
            // refers to view sides, not to curve order.
            if (reverse)
            {
                index0 = 1;
                index1 = 0;
            }

            // Precondition: the wall must be curve-located. For any other location the as-cast
            // yields null, and the next line throws a NullReferenceException.
            LocationCurve curve = (wall.Location as LocationCurve);
            // Bound line from the view-left end to the view-right end. isInRightArea uses it to
            // decide on which side a neighbour's midpoint lies, and that side sets the sign of the
            // mitered offset.
            Line area = app.Application.Create.NewLineBound(curve.Curve.get_EndPoint(index0), curve.Curve.get_EndPoint(index1));

            // test miter position
            Arc revitCurve = curve.Curve as Arc;
            var centerOfUnboundedLocationCurve = app.Application.Create.NewXYZ(curve.Curve.Evaluate(0.5, normalized: true));
            Log("center of location curve", centerOfUnboundedLocationCurve);


            // get connections table
            var walls0 = GetElementsAtJoinIndex(app, wall, index0, true, true);
            // Neighbours at the view-left end (walls0) and the view-right end (walls1), fetched
            // with both flags true; the eight-parameter overload below passes false, false
            // instead.
            var walls1 = GetElementsAtJoinIndex(app, wall, index1, true, true);

            // More than one element at an end is only logged, together with a list of the other
            // walls. Execution continues, and the selection loops below keep the last matching
            // wall.
            if (walls0.Size > 1)
            {
                Log("Error", new Exception($"Es grenzt mehr als eine Wand auf Seite {index0} an diese Wand: {wall.Id.IntegerValue}, Name: {wall.Name}"));
                var sb = new StringBuilder();
                foreach (Element wll in walls0)
                {
                    if (wll is Wall && wll.Id.IntegerValue != wall.Id.IntegerValue)
                    {
                        sb.AppendLine($"Wand: {wll.Id.IntegerValue}, Name: {wll.Name}");
                    }
                }
                Log(sb.ToString());

            }

            if (walls1.Size > 1)
            {
                Log("Error", new Exception($"Es grenzt mehr als eine Wand auf Seite {index1} an diese Wand: {wall.Id.IntegerValue}, Name: {wall.Name}"));
                var sb = new StringBuilder();
                foreach (Element wll in walls1)
                {
                    if (wll is Wall && wll.Id.IntegerValue != wall.Id.IntegerValue)
                    {
                        sb.AppendLine($"Wand: {wll.Id.IntegerValue}, Name: {wll.Name}");
                    }
                }
                Log(sb.ToString());
            }


            // Same value as distanceDefault. The wall type width becomes the Y result for mitered
            // ends and scales the clamped tangent into the X result.
            var distance = wall.WallType.Width;

            // left and right hold the neighbour wall at index0 and index1. Each stays null when
            // its end has no other wall, which skips the angle calculation for that end.
            Wall left = null;
            Wall right = null;

            // get the walls to do a self-checked miter calculation
            // here left and right specify the sides of the wall (dont mix up with leftAngle and rightAngle, those counternames)
            foreach (Element wll in walls0)
            {
                // Skips non-wall elements and the wall itself. If several elements qualify, each
                // one overwrites the previous, so the last in collection order wins.
                if (wll is Wall && wll.Id.IntegerValue != wall.Id.IntegerValue)
                {
                    left = (wll as Wall);
                }
            }

            foreach (Element wll in walls1)
            {
                if (wll is Wall && wll.Id.IntegerValue != wall.Id.IntegerValue)
                {
                    right = (wll as Wall);
                }
            }

            Log(left, "left");
            Log(right, "right");

            // Bottom faces of this wall itself. They are used for both ends to test whether each
            // endpoint projects onto the wall's own bottom.
            var leftFaces = GetBottomFacesFromWall(app, wall);
            // Revit's join type at the view-left and view-right ends. Only Abut and Miter are
            // handled below; any other value leaves the side at TypeA and both values at 0.
            var leftJoinType = curve.get_JoinType(index0);
            var rightJoinType = curve.get_JoinType(index1);
            // Unit vector along the chord from the view-left end to the view-right end. For an arc
            // wall this is the chord, not the tangent at either end.
            var wallAxisLeftToRight = app.Application.Create.NewXYZ(curve.Curve.get_EndPoint(index1).Subtract(curve.Curve.get_EndPoint(index0)).Normalize());
            var wallAxisRightToLeft = app.Application.Create.NewXYZ(wallAxisLeftToRight.Negate());

            XYZ vectorLeft = null;
            XYZ vectorRight = null;
            Log("JoinType 0: " + leftJoinType);
            Log("JoinType 1: " + rightJoinType);
            Log("bottomFaces: " + leftFaces.Count);

            // start left
            if (leftJoinType == JoinType.Abut)
            {
                bool leftIntersects = false;
                foreach (PlanarFace leftFace in leftFaces)
                {
                    // Face.Project returns null when the point cannot be projected onto the face.
                    // One hit on any bottom face marks the end as intersecting, which gives TypeA;
                    // no hit gives TypeB.
                    var eri = leftFace.Project(curve.Curve.get_EndPoint(index0));
                    if (eri != null && eri.XYZPoint != null)
                    {
                        leftIntersects = true;
                    }
                }

                Log("intersects 0: " + leftIntersects.ToString());

                if (leftIntersects)
                {
                    leftSide = JoinModus.TypeA;
                }
                else
                {
                    leftSide = JoinModus.TypeB;
                }
                Log("leftSide: " + leftSide);

                // test, wether revit is wrong

                Log("test, ob doch gehrung, leftSide, beginn");
                // Independent plausibility check of Revit's Abut. It only sets isLeftMiter, which
                // is logged; it never changes leftSide or the returned values.
                bool isLeftMiter = false;

                // check if Revit flags the wall as Abut, but a shape calculation clearly says it is a miter.
                if (walls0.Size > 0)
                {
                    // Uses the first element of walls0, not the filtered left wall. If that
                    // element is not a Wall, the as-cast gives null and the whole check is
                    // skipped.
                    Wall singleThereWall = walls0[0] as Wall;
                    XYZ here = curve.Curve.get_EndPoint(index0); // where we are now

                    if (singleThereWall != null)
                    {
                        LocationCurve singleThereLocationCurve = (singleThereWall.Location as LocationCurve);
                        var distanceDefaultThere = singleThereWall.WallType.Width;

                        var locCurveDist0 = singleThereLocationCurve.Curve.get_EndPoint(0).DistanceTo(here); // wo der ort einer der anderen enden ist
                        var locCurveDist1 = singleThereLocationCurve.Curve.get_EndPoint(1).DistanceTo(here); // wo der ort der anderen wand der anderen ist

                        // Tolerance for every 2D comparison in this check: half the width of the
                        // wider wall. Example: widths 0.3 and 0.5 give 0.25, so points match when
                        // both X and Y differ by at most about 0.25.
                        var combinedHalfWidth = Math.Max(wall.WallType.Width, singleThereWall.WallType.Width) / 2;

                        // Decides whether the neighbour's end 0 or end 1 is tested below; on a
                        // tie, end 1 is chosen.
                        var firstIsNearer = locCurveDist0 < locCurveDist1;

                        // If our endpoint already sits at either end of the neighbour's location
                        // curve, nothing is decided here and Revit's join type stands.
                        if (isAlmostEqualIn2D(here, singleThereLocationCurve.Curve.get_EndPoint(0), combinedHalfWidth))
                        {
                            Log("endpunkte liegen aufeinander, gehrung oder stoss: revit entscheidet");
                        }
                        else if (isAlmostEqualIn2D(here, singleThereLocationCurve.Curve.get_EndPoint(1), combinedHalfWidth))
                        {
                            Log("endpunkte liegen aufeinander, gehrung oder stoss: revit entscheidet");
                        }
                        else
                        {
                            // Otherwise the two location curves are intersected, and only the
                            // first intersection result is inspected.
                            var interRes = GetIntersectionResults(curve.Curve, singleThereLocationCurve.Curve);
                            Log("GetIntersectionResults: " + interRes.Count);

                            if (interRes.Count > 0)
                            {

                                // An intersection far from all four endpoints means the curves
                                // cross mid-span, as in a T or cross layout, and the join is kept
                                // as an abut.
                                if (!isAlmostEqualIn2D(interRes[0], curve.Curve.get_EndPoint(index0), combinedHalfWidth) && !isAlmostEqualIn2D(interRes[0], curve.Curve.get_EndPoint(index1), combinedHalfWidth) &&
                                    !isAlmostEqualIn2D(interRes[0], singleThereLocationCurve.Curve.get_EndPoint(0), combinedHalfWidth) && !isAlmostEqualIn2D(interRes[0], singleThereLocationCurve.Curve.get_EndPoint(1), combinedHalfWidth)
                                    // der abstand ist gross -> kein intersect der locationCurves -> kein schnittpunkt existiert  
                                    )
                                {
                                    Log("immer stoss");
                                }
                                else
                                {
                                    Log("koennte gehrung sein");

                                    // An end counts as a miter when the tested neighbour end, or
                                    // our own end, lies at the intersection, and that neighbour
                                    // end is no farther from here than the wider wall width.
                                    // Example: widths 0.3 and 0.5; a neighbour end 0.4 from here
                                    // gives a miter, while 0.6 stays an abut.
                                    if (firstIsNearer)
                                    {
                                        Log("firstIsNearer");
                                        if (isAlmostEqualIn2D(singleThereLocationCurve.Curve.get_EndPoint(0), interRes[0], combinedHalfWidth))
                                        {

                                            if (singleThereLocationCurve.Curve.get_EndPoint(0).DistanceTo(here) > Math.Max(distanceDefault, distanceDefaultThere))
                                            {
                                                Log("stoss");
                                            }
                                            else
                                            {
                                                isLeftMiter = true;
                                                Log("gehrung");
                                            }
                                        }

                                        // This test runs independently of the one above, so both
                                        // can set isLeftMiter; the outcome is the same whichever
                                        // one does.
                                        if (isAlmostEqualIn2D(interRes[0], here, combinedHalfWidth))
                                        {

                                            if (singleThereLocationCurve.Curve.get_EndPoint(0).DistanceTo(here) > Math.Max(distanceDefault, distanceDefaultThere))
                                            {
                                                Log("stoss");
                                            }
                                            else
                                            {
                                                isLeftMiter = true;
                                                Log("gehrung");
                                            }
                                        }
                                    }
                                    else
                                    {
                                        Log("secondIsNearer");
                                        // Same two tests as in the branch above, applied to the
                                        // neighbour's end 1.
                                        if (isAlmostEqualIn2D(singleThereLocationCurve.Curve.get_EndPoint(1), interRes[0], combinedHalfWidth))
                                        {
                                            if (singleThereLocationCurve.Curve.get_EndPoint(1).DistanceTo(here) > Math.Max(distanceDefault, distanceDefaultThere))
                                            {
                                                Log("stoss");
                                            }
                                            else
                                            {
                                                isLeftMiter = true;
                                                Log("gehrung");
                                            }
                                        }

                                        if (isAlmostEqualIn2D(interRes[0], here, combinedHalfWidth))
                                        {
                                            if (singleThereLocationCurve.Curve.get_EndPoint(1).DistanceTo(here) > Math.Max(distanceDefault, distanceDefaultThere))
                                            {
                                                Log("stoss");
                                            }
                                            else
                                            {
                                                isLeftMiter = true;
                                                Log("gehrung");
                                            }
                                        }
                                    }


                                }
                                // auflagerpunkt ist  endpunkt location curve



                            }


                        }


                    }

                }

                Log("test, ob doch gehrung, leftSide, ende; pelsavik calculated: isLeftMiter: " + isLeftMiter.ToString() + ", revit says: " + leftJoinType);
                // A mismatch between Revit's Abut and the shape test is only reported through Log.
                if (isLeftMiter)
                {
                    Log("Error", new Exception("Revit miter value differs from calculated miter value"));
                }


            }

            // Mitered left end: Y gets the full wall width and the side becomes Gehrung even when
            // no neighbour wall was found, in which case X stays 0.
            if (leftJoinType == JoinType.Miter)
            {
                leftAngleWithoutAbutted = distance;
                leftSide = JoinModus.Gehrung;

                if (left != null)
                {
                    XYZ docking0 = null;
                    Curve leftCurve = (left.Location as LocationCurve).Curve;
                    XYZ leftWallDir = app.Application.Create.NewXYZ(leftCurve.get_EndPoint(1).Subtract(leftCurve.get_EndPoint(0)).Normalize());

                    // If the neighbour's end 0 coincides in 3D with our left end, the negated
                    // direction points along the neighbour toward that shared point. Otherwise its
                    // own end-0-to-end-1 direction is used.
                    if (isAlmostEqualIn3D(leftCurve.get_EndPoint(0), curve.Curve.get_EndPoint(index0)))
                    {
                        docking0 = app.Application.Create.NewXYZ(leftWallDir.Negate());
                    }
                    else
                    {
                        docking0 = app.Application.Create.NewXYZ(leftWallDir);
                    }

                    Log("docking0", docking0);

                    // Half the angle between our left-to-right axis and docking0. Because AngleTo
                    // returns 0 to π, the result lies between 0 and π/2. Example: a square corner
                    // gives π/2 between the vectors, so leftAngle = π/4 and tan = 1; a straight
                    // continuation gives 0 and a zero offset.
                    var leftAngle = Math.Abs(wallAxisLeftToRight.AngleTo(docking0) / 2);

                    Log("leftAngle", leftAngle);
                    // Neighbour midpoint at normalized parameter 0.5, used only for the side test
                    // against area.
                    var center0 = app.Application.Create.NewXYZ(((left.Location as LocationCurve).Curve).Evaluate(0.5, normalized: true));

                    Log("center0", center0);

                    // Sign rule at the left end: negative when the neighbour midpoint tests as
                    // being in the right area, positive otherwise. The right end below uses the
                    // opposite signs.
                    if (isInRightArea(app, area, center0))
                    {
                        Log("isInRightArea");
                        var d1 = Math.Tan(leftAngle);
                        Log("d1", d1);
                        Log("tanLimit1", tanLimit1);
                        Log("tanLimit2", tanLimit2);
                        if (d1 < tanLimit1)
                        {
                            d1 = -1;
                        }

                        if (d1 > tanLimit2)
                        {
                            d1 = 1;
                        }

                        // Example: width 0.5 at a square corner gives d1 = 1 and -0.5 here. A 120°
                        // angle gives tan 60° ≈ 1.732, which yields about -0.866.
                        leftAngleWithAbutted = -Math.Abs(d1 * distance);
                    }
                    else
                    {
                        Log("isInLeftArea");
                        var d1 = Math.Tan(leftAngle);
                        Log("d1", d1);
                        Log("tanLimit1", tanLimit1);
                        Log("tanLimit2", tanLimit2);
                        if (d1 < tanLimit1)
                        {
                            d1 = -1;
                        }

                        if (d1 > tanLimit2)
                        {
                            d1 = 1;
                        }

                        // Same magnitude as the other branch but positive; for example, width 0.5
                        // at a square corner gives 0.5.
                        leftAngleWithAbutted = Math.Abs(d1 * distance);
                    }
                }
            }
            // end start left

            // start right
            if (rightJoinType == JoinType.Abut)
            {
                bool rightIntersects = false;
                // The right end uses the same bottom faces and projection test, applied to the
                // view-right endpoint.
                foreach (PlanarFace leftFace in leftFaces)
                {
                    var eri = leftFace.Project(curve.Curve.get_EndPoint(index1));
                    if (eri != null && eri.XYZPoint != null)
                    {
                        rightIntersects = true;
                    }
                }

                Log("intersects 1: " + rightIntersects.ToString());

                if (rightIntersects)
                {
                    rightSide = JoinModus.TypeA;
                }
                else
                {
                    rightSide = JoinModus.TypeB;
                }
                Log("rightSide: " + rightSide);



                // test, if revit is wrong

                Log("test, ob doch gehrung, rightSide, beginn");
                // Same shape check as for the left end, applied to walls1 and the view-right
                // endpoint. Here the outcome appears only in the closing log line, with no
                // separate error entry.
                bool isRightMiter = false;
                // check if Revit flags the wall as Abut, but a shape calculation clearly says it is a miter.
                if (walls1.Size > 0)
                {
                    Wall singleThereWall = walls1[0] as Wall;
                    XYZ here = curve.Curve.get_EndPoint(index1); // where we are now

                    if (singleThereWall != null)
                    {
                        LocationCurve singleThereLocationCurve = (singleThereWall.Location as LocationCurve);
                        var distanceDefaultThere = singleThereWall.WallType.Width;

                        var locCurveDist0 = singleThereLocationCurve.Curve.get_EndPoint(0).DistanceTo(here); // wo der ort einer der anderen enden ist
                        var locCurveDist1 = singleThereLocationCurve.Curve.get_EndPoint(1).DistanceTo(here); // wo der ort der anderen wand der anderen ist

                        var combinedHalfWidth = Math.Max(wall.WallType.Width, singleThereWall.WallType.Width) / 2;

                        var firstIsNearer = locCurveDist0 < locCurveDist1;

                        if (isAlmostEqualIn2D(here, singleThereLocationCurve.Curve.get_EndPoint(0), combinedHalfWidth))
                        {
                            Log("endpunkte liegen aufeinander: gehrung oder stoss: revit entscheidet");
                        }
                        else if (isAlmostEqualIn2D(here, singleThereLocationCurve.Curve.get_EndPoint(1), combinedHalfWidth))
                        {
                            Log("endpunkte liegen aufeinander: gehrung oder stoss: revit entscheidet");
                        }
                        else
                        {
                            // Same argument order as the left check: our curve first, the
                            // neighbour's curve second.
                            var interRes = GetIntersectionResults(curve.Curve, singleThereLocationCurve.Curve);
                            Log("GetIntersectionResults right: " + interRes.Count);

                            if (interRes.Count > 0)
                            {

                                // Same mid-span test, again comparing the intersection with both
                                // of our endpoints and both neighbour endpoints.
                                if (!isAlmostEqualIn2D(interRes[0], curve.Curve.get_EndPoint(index0), combinedHalfWidth) && !isAlmostEqualIn2D(interRes[0], curve.Curve.get_EndPoint(index1), combinedHalfWidth) &&
                                    !isAlmostEqualIn2D(interRes[0], singleThereLocationCurve.Curve.get_EndPoint(0), combinedHalfWidth) && !isAlmostEqualIn2D(interRes[0], singleThereLocationCurve.Curve.get_EndPoint(1), combinedHalfWidth)
                                    // der abstand ist gross -> kein intersect der locationCurves -> kein schnittpunkt existiert  
                                    )
                                {
                                    Log("immer stoss");
                                }
                                else
                                {
                                    Log("koennte gehrung sein");

                                    if (firstIsNearer)
                                    {
                                        Log("firstIsNearer");
                                        if (isAlmostEqualIn2D(singleThereLocationCurve.Curve.get_EndPoint(0), interRes[0], combinedHalfWidth))
                                        {

                                            if (singleThereLocationCurve.Curve.get_EndPoint(0).DistanceTo(here) > Math.Max(distanceDefault, distanceDefaultThere))
                                            {
                                                Log("stoss");
                                            }
                                            else
                                            {
                                                isRightMiter = true;
                                                Log("gehrung");
                                            }
                                        }

                                        if (isAlmostEqualIn2D(interRes[0], here, combinedHalfWidth))
                                        {

                                            if (singleThereLocationCurve.Curve.get_EndPoint(0).DistanceTo(here) > Math.Max(distanceDefault, distanceDefaultThere))
                                            {
                                                Log("stoss");
                                            }
                                            else
                                            {
                                                isRightMiter = true;
                                                Log("gehrung");
                                            }
                                        }
                                    }
                                    else
                                    {
                                        Log("secondIsNearer");
                                        if (isAlmostEqualIn2D(singleThereLocationCurve.Curve.get_EndPoint(1), interRes[0], combinedHalfWidth))
                                        {

                                            if (singleThereLocationCurve.Curve.get_EndPoint(1).DistanceTo(here) > Math.Max(distanceDefault, distanceDefaultThere))
                                            {
                                                Log("stoss");
                                            }
                                            else
                                            {
                                                isRightMiter = true;
                                                Log("gehrung");
                                            }
                                        }

                                        if (isAlmostEqualIn2D(interRes[0], here, combinedHalfWidth))
                                        {

                                            if (singleThereLocationCurve.Curve.get_EndPoint(1).DistanceTo(here) > Math.Max(distanceDefault, distanceDefaultThere))
                                            {
                                                Log("stoss");
                                            }
                                            else
                                            {
                                                isRightMiter = true;
                                                Log("gehrung");
                                            }
                                        }
                                    }

                                }
                                // auflagerpunkt ist  endpunkt location curve
                            }
                        }


                    }


                }


                Log("test, ob doch gehrung, rightSide, ende; pelsavik calculated: isRightMiter: " + isRightMiter.ToString() + ", revit says: " + rightJoinType);
            }

            if (rightJoinType == JoinType.Miter)
            {
                // Mitered right end, mirroring the left: Y gets the width, the side becomes
                // Gehrung, and X stays 0 without a neighbour.
                rightAngleWithoutAbutted = distance;
                rightSide = JoinModus.Gehrung;

                if (right != null)
                {
                    XYZ docking1 = null;
                    Curve rightCurve = (right.Location as LocationCurve).Curve;
                    XYZ rightWallDir = app.Application.Create.NewXYZ(rightCurve.get_EndPoint(1).Subtract(rightCurve.get_EndPoint(0)).Normalize());

                    // Orientation is the reverse of the left end's. If the neighbour starts at our
                    // right end, its direction points away from the corner and is kept; otherwise
                    // it is negated. Since wallAxisLeftToRight points into the right end, a
                    // straight continuation again gives an angle of 0.
                    if (isAlmostEqualIn3D(rightCurve.get_EndPoint(0), curve.Curve.get_EndPoint(index1)))
                    {
                        docking1 = app.Application.Create.NewXYZ(rightWallDir);
                    }
                    else
                    {
                        docking1 = app.Application.Create.NewXYZ(rightWallDir.Negate());
                    }


                    Log("docking1", docking1);

                    var rightAngle = Math.Abs(wallAxisLeftToRight.AngleTo(docking1) / 2);

                    Log("rightAngle", rightAngle);
                    var center1 = app.Application.Create.NewXYZ(((right.Location as LocationCurve).Curve).Evaluate(0.5, normalized: true));

                    Log("center1", center1);

                    // Signs are opposite to the left end: positive when the neighbour midpoint is
                    // in the right area, negative otherwise.
                    if (isInRightArea(app, area, center1))
                    {
                        Log("isInRightArea");
                        var d1 = Math.Tan(rightAngle);
                        Log("d1", d1);
                        Log("tanLimit1", tanLimit1);
                        Log("tanLimit2", tanLimit2);
                        if (d1 < tanLimit1)
                        {
                            d1 = -1;
                        }

                        if (d1 > tanLimit2)
                        {
                            d1 = 1;
                        }

                        // Example: width 0.5 and 90° between the axis and docking1 give tan(π/4) =
                        // 1, so +0.5 here and -0.5 in the other branch.
                        rightAngleWithAbutted = Math.Abs(d1 * distance); //+-

                    }
                    else
                    {
                        Log("isInLeftArea");
                        var d1 = Math.Tan(rightAngle);
                        Log("d1", d1);
                        Log("tanLimit1", tanLimit1);
                        Log("tanLimit2", tanLimit2);
                        if (d1 < tanLimit1)
                        {
                            d1 = -1;
                        }

                        if (d1 > tanLimit2)
                        {
                            d1 = 1;
                        }

                        rightAngleWithAbutted = -Math.Abs(d1 * distance);//+- botom right
                    }
                }


            }
            //end right

            Log("isFlipped: " + wall.Flipped.ToString());

            // Element 0 is always the view-left end and element 1 the view-right end. Example:
            // width 0.5, left end mitered at a square corner with the neighbour in the right area,
            // right end abutted, gives (-0.5, 0.5, 0) and (0, 0, 0).
            returnList.Add(new XYZ(leftAngleWithAbutted, leftAngleWithoutAbutted, 0)); // index 0
            returnList.Add(new XYZ(rightAngleWithAbutted, rightAngleWithoutAbutted, 0)); // index 1

            Log("Miter values after calculation");
            Log("miterValues[0]: " + returnList[0]);
            Log("miterValues[1]: " + returnList[1]);

            Log("GetMiterValues end");

            return returnList;
        }



        //<summary>
        // 
        // This function returns the fixed miter values for one wall in degrees. Decimals are excluded due to precision problems.
        //
        // If you need parameters to do the calculation yourself use "GetMiterValues(UIApplication app, Wall wall, XYZ viewDirection, out JoinModus leftSide, out JoinModus rightSide, out bool reverse)" instead
        //</summary>
        public static void GetMiterValuesEvenIfAbut(UIApplication app, Autodesk.Revit.DB.Wall wall, out double leftAngle, out double rightAngle)
        {
            // Both outputs are set to 0 before the try. An exception thrown before the conversions
            // therefore leaves both angles at 0 and is only passed to Log.
            var reverse = false;
            leftAngle = 0;
            rightAngle = 0;

            try
            {
                double leftAngleRaw = 0;
                double rightAngleRaw = 0;

                var viewDirection = wall.Orientation; // for wall "0°" is up, for plan view this means "⯇" is left (⯈ → ⯅ → ⯇ → ⯆ → ⯈)
                // These only receive the overload's out values, which are not used further here;
                // the same goes for reverse and the returned list.
                JoinModus leftSide = JoinModus.Kein;
                JoinModus rightSide = JoinModus.Kein;


                //<summary>
                // "GetMiterValues" is NOT used due to special wall behaviour
                //</summary>
                var miterValues = GetMiterValuesEvenIfAbut(app, wall, viewDirection, out leftSide, out rightSide, out reverse, out leftAngleRaw, out rightAngleRaw);

                
                // converting directly to degrees decimals are lost
                leftAngle = GetDegreesFromRadians(leftAngleRaw);
                // The values stay in view-left and view-right order as the overload produced them;
                // reverse is not applied here.
                rightAngle = GetDegreesFromRadians(rightAngleRaw);
            }
            catch (Exception ex)
            {
                Log("Error", ex);
            }
        }


        //<summary>
        // 
        // This function returns the fixed miter values for one wall. Decimals are excluded due to precision problems.
        // If reverse is true, the left and right values must be swapped by the callee
        //
        // If you only need miter values, you can use "GetMiterValuesEvenIfAbut(UIApplication app, Wall wall, out double leftAngle, out double rightAngle)" 
        // Take a look how it is done there, and calculate your values with viewDirection, leftSide, rightSide and reverse.
        //</summary>
        public static List<XYZ> GetMiterValuesEvenIfAbut(UIApplication app, Autodesk.Revit.DB.Wall wall, Autodesk.Revit.DB.XYZ viewDirection, out JoinModus leftSide, out JoinModus rightSide, out bool reverse, out double leftAngleRaw, out double rightAngleRaw)
        {
            // Raw angles stay 0 for an end without a usable neighbour. leftSide and rightSide keep
            // their TypeA defaults, because this overload never assigns them again.
            leftAngleRaw = 0;
            rightAngleRaw = 0;

            Log("GetMiterValues start");
            leftSide = JoinModus.TypeA;
            rightSide = JoinModus.TypeA;
            double leftAngleWithoutAbutted = 0;
            double leftAngleWithAbutted = 0;
            double rightAngleWithoutAbutted = 0;
            double rightAngleWithAbutted = 0;
            var distanceDefault = wall.WallType.Width;
            Log("wall.WallType", wall.WallType);
            var tanLimit1 = -2.0;
            var tanLimit2 = 2.0;
            List<XYZ> returnList = new List<XYZ>();

            // get view right direction
            Log("viewDirection", viewDirection);
            XYZ rightDir = FindRightDirection(app, viewDirection);
            Log("rightDir", rightDir);

            //left and right side of the location curve
            var index0 = 0;
            var index1 = 1;
            // Same reverse decision as in GetMiterValues, so index0 and index1 again refer to the
            // view-left and view-right ends.
            reverse = !isWallLeftToRight(app, wall, rightDir); // "=!"
            Log("is Wall reversed: " + reverse.ToString());



            if (reverse)
            {
                index0 = 1;
                index1 = 0;
            }

            LocationCurve curve = (wall.Location as LocationCurve);
            Line area = app.Application.Create.NewLineBound(curve.Curve.get_EndPoint(index0), curve.Curve.get_EndPoint(index1));
            // Endpoints cached in view order; all geometry below is built from them.
            XYZ endPoint0 = curve.Curve.get_EndPoint(index0);
            XYZ endPoint1 = curve.Curve.get_EndPoint(index1);

            // test miter position
            var centerOfUnboundedLocationCurve = app.Application.Create.NewXYZ(curve.Curve.Evaluate(0.5, normalized: true));
            Log("center of location curve", centerOfUnboundedLocationCurve);


            // get connections table
            var walls0 = GetElementsAtJoinIndex(app, wall, index0, false, false);
            // Neighbours are fetched with both flags false, unlike GetMiterValues. The logging for
            // several neighbours and the last-one-wins selection below are the same.
            var walls1 = GetElementsAtJoinIndex(app, wall, index1, false, false);

            if (walls0.Size > 1)
            {
                Log("Error", new Exception($"Es grenzt mehr als eine Wand auf Seite {index0} an diese Wand: {wall.Id.IntegerValue}, Name: {wall.Name}"));
                var sb = new StringBuilder();
                foreach (Element wll in walls0)
                {
                    if (wll is Wall && wll.Id.IntegerValue != wall.Id.IntegerValue)
                    {
                        sb.AppendLine($"Wand: {wll.Id.IntegerValue}, Name: {wll.Name}");
                    }
                }
                Log(sb.ToString());

            }

            if (walls1.Size > 1)
            {
                Log("Error", new Exception($"Es grenzt mehr als eine Wand auf Seite {index1} an diese Wand: {wall.Id.IntegerValue}, Name: {wall.Name}"));
                var sb = new StringBuilder();
                foreach (Element wll in walls1)
                {
                    if (wll is Wall && wll.Id.IntegerValue != wall.Id.IntegerValue)
                    {
                        sb.AppendLine($"Wand: {wll.Id.IntegerValue}, Name: {wll.Name}");
                    }
                }
                Log(sb.ToString());
            }


            var distance = wall.WallType.Width;

            Wall left = null;
            Wall right = null;

            // get the walls to do a self-checked miter calculation
            // here left and right specify the sides of the wall (dont mix up with leftAngle and rightAngle, those counternames)
            foreach (Element wll in walls0)
            {
                if (wll is Wall && wll.Id.IntegerValue != wall.Id.IntegerValue)
                {
                    left = (wll as Wall);
                }
            }

            foreach (Element wll in walls1)
            {
                if (wll is Wall && wll.Id.IntegerValue != wall.Id.IntegerValue)
                {
                    right = (wll as Wall);
                }
            }

            Log(left, "left");
            Log(right, "right");


            // wallAxisLeftToRight runs from endPoint1 toward endPoint0 with length 10, and
            // wallAxisRightToLeft runs the opposite way, so each points outward past the end where
            // it is used. Example: ends (0,0,0) and (10,0,0) give (-10,0,0) and (10,0,0), and the
            // two points below become (-10,0,0) and (20,0,0).
            var wallAxisLeftToRight = app.Application.Create.NewXYZ(endPoint0.Subtract(endPoint1).Normalize().Multiply(10));
            var wallAxisRightToLeft = app.Application.Create.NewXYZ(endPoint1.Subtract(endPoint0).Normalize().Multiply(10));
            var wallAxisLeftToRightPoint = app.Application.Create.NewXYZ(endPoint0.Add(wallAxisLeftToRight));
            var wallAxisRightToLeftPoint = app.Application.Create.NewXYZ(endPoint1.Add(wallAxisRightToLeft));

            var left2D = CreateLine(app, endPoint0, wallAxisLeftToRightPoint);
            var right2D = CreateLine(app, endPoint1, wallAxisRightToLeftPoint);


            // Reference points 5 units on either side of each end along viewDirection. Comparing a
            // neighbour's far point with them decides the sign of the raw angle.
            var viewDirectionHalf = app.Application.Create.NewXYZ(viewDirection.Normalize().Multiply(5));
            var viewDirectionHalfReverse = app.Application.Create.NewXYZ(viewDirection.Normalize().Multiply(-5));

            var left2DOnlyOne = app.Application.Create.NewXYZ(endPoint0.Add(viewDirectionHalfReverse));
            var left2DOnlyTwo = app.Application.Create.NewXYZ(endPoint0.Add(viewDirectionHalf));

            var right2DOnlyOne = app.Application.Create.NewXYZ(endPoint1.Add(viewDirectionHalfReverse));
            var right2DOnlyTwo = app.Application.Create.NewXYZ(endPoint1.Add(viewDirectionHalf));


            // limit miter value by this distance
            var onePointDistance = 0.01;


            // A neighbour whose two chosen points lie within onePointDistance (0.01) of each other
            // is treated as a point: left is cleared and leftAngleRaw stays 0.
            if (left != null)
            {
                var leftLine = (left.Location as LocationCurve).Curve;
                // Points of the neighbour's location curve chosen relative to our left end by
                // GetNearerPoint and GetFarerPoint. The angle is measured along the vector from
                // the first point to the second.
                var leftLineNearer = GetNearerPoint(endPoint0, leftLine);
                var leftLineFarer = GetFarerPoint(endPoint0, leftLine);

                if (leftLineNearer.DistanceTo(leftLineFarer) > onePointDistance)
                {
                    
                    var leftLineFarerVector = app.Application.Create.NewXYZ(leftLineFarer.Subtract(leftLineNearer).Normalize().Multiply(10));
                    var leftLineInv = CreateLine(app, leftLineNearer, leftLineFarer);

                    // Unsigned angle, between 0 and π, between the neighbour's vector and the
                    // outward axis at this end. Example: ends (0,0,0) and (10,0,0) with a
                    // neighbour from (0,0,0) to (0,5,0) compare (0,10,0) with (-10,0,0) and give
                    // π/2; a neighbour continuing straight to (-5,0,0) gives 0.
                    leftAngleRaw = Math.Abs(leftLineFarerVector.AngleTo(wallAxisLeftToRight)); // ignoring dir

                    // A zero angle has no side, so the sign test is skipped for it.
                    if (!AlmostEqual(leftAngleRaw,0))
                    {
                        var lungerSideDistance = leftLineFarer.DistanceTo(left2DOnlyOne);
                        var lungerSideDistanceReverse = leftLineFarer.DistanceTo(left2DOnlyTwo);

                        // The angle becomes negative when the far point is closer to the point on
                        // the +viewDirection side. Example: viewDirection (0,1,0), end at the
                        // origin and far point (3,4,0) give distances 9.49 to (0,-5,0) and 3.16 to
                        // (0,5,0), so the angle is negated.
                        if(lungerSideDistance > lungerSideDistanceReverse)
                        {    
                            leftAngleRaw = leftAngleRaw * -1;
                        }
                    }
                }
                else
                {
                    left = null;
                }
            }

            // The right end repeats the same steps against endPoint1 and wallAxisRightToLeft, with
            // the same 0.01 point check and the same sign rule.
            if (right != null)
            {
                var rightLine = (right.Location as LocationCurve).Curve;
                var rightLineNearer = GetNearerPoint(endPoint1, rightLine);
                var rightLineFarer = GetFarerPoint(endPoint1, rightLine);

                if (rightLineNearer.DistanceTo(rightLineFarer) > onePointDistance)
                {

                    var rightLineFarerVector = app.Application.Create.NewXYZ(rightLineFarer.Subtract(rightLineNearer).Normalize().Multiply(10));
                    var rightLineInv = CreateLine(app, rightLineNearer, rightLineFarer);

                    // Example: ends (0,0,0) and (10,0,0) with a neighbour from (10,0,0) to
                    // (10,5,0) compare (0,10,0) with (10,0,0) and give π/2.
                    rightAngleRaw = Math.Abs(rightLineFarerVector.AngleTo(wallAxisRightToLeft)); // ignoring dir

                    if (!AlmostEqual(rightAngleRaw, 0))
                    {
                        var lungerSideDistance = rightLineFarer.DistanceTo(right2DOnlyOne);
                        var lungerSideDistanceReverse = rightLineFarer.DistanceTo(right2DOnlyTwo);

                        if (lungerSideDistance > lungerSideDistanceReverse)
                        {
                            rightAngleRaw = rightAngleRaw * -1;
                        }
                    }
                }
                else
                {
                    right = null;
                }
            }

            // Results leave through leftAngleRaw and rightAngleRaw. The list is returned as it was
            // created, since this overload adds no entries to it.
            return returnList;
        }



        //<summary>
        // helper functions
        //</summary>
        public static bool isAlmostEqualIn2D(XYZ p1, XYZ p2, double tolerance)
        {
            // Plan comparison: X and Y are each checked by isAlmostEqual with the given tolerance
            // and Z is ignored, so the accepted region is a square, not a circle. Example: with
            // tolerance 0.25, (0.2, 0.2) matches the origin although the planar distance is about
            // 0.28.
            return isAlmostEqual(p1.X, p2.X, tolerance) && isAlmostEqual(p1.Y, p2.Y, tolerance);
        }

        public static bool isAlmostEqualIn2D(XYZ p1, XYZ p2)
        {
            // Same plan test, using the tolerance of the two-argument isAlmostEqual overload.
            return isAlmostEqual(p1.X, p2.X) && isAlmostEqual(p1.Y, p2.Y);
        }
    }

}
