/*
 * Provides wall geometry and neighbour helpers for the plugin class. Horizontal planar faces are
 * pulled from a wall's solids and sorted by height. Several walls meeting at one end of a wall are
 * reduced to a single neighbour. Layer counts, units and miter offsets are turned into plain
 * numbers. Face extraction classifies each planar face by the Z of its normal. It falls back to
 * the opposite-facing faces when none face the wanted way. GetElementsAtJoinIndex hands ambiguous
 * joins to GetWall, which ranks candidates by elevation and then by direction.
 */
using System;
using System.Drawing.Imaging;
using System.Windows;

using System.Collections.Generic;

using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.ApplicationServices;

using System.Windows.Interop;
using System.Linq;
using System.Security.Cryptography;

namespace RevitTCPServerPlugin {
    public partial class RevitTCPServerPlugin : Autodesk.Revit.UI.IExternalApplication {

        /// <summary>
        /// With getAllFacesWithPositiveZNormal true, any face whose normal has Z above 0 is kept,
        /// including sloped ones. With it false, only faces with Z within 0.0001 of 1 are kept, and
        /// faces near -1 are held back as a fallback. Example: a wall with a sloped top of normal Z
        /// 0.7 is found only in the true mode.
        /// </summary>
        public static List<PlanarFace> GetTopFacesFromWall(UIApplication app, Wall wall, bool getAllFacesWithPositiveZNormal) {
            List<PlanarFace> topFaces = new List<PlanarFace>();
            List<PlanarFace> bottomFaces = new List<PlanarFace>();
            Options op = app.Application.Create.NewGeometryOptions();
            // References are requested so that callers can use each face's Reference.
            op.ComputeReferences = true;
            Autodesk.Revit.DB.GeometryElement geometry = wall.get_Geometry(op);
            if (null != geometry) {
                System.Collections.IEnumerator it = geometry.GetEnumerator();
                if (it != null) {
                    while (it.MoveNext()) {
                        GeometryObject o = it.Current as GeometryObject;
                        if (null == o) {
                            continue;
                        }
                        Solid solid = o as Solid;
                        // Curves, instances and empty solids have no faces to inspect, so they are
                        // skipped.
                        if (null == solid || 0 == solid.Faces.Size || 0 == solid.Edges.Size) {
                            continue;
                        }
                        foreach (Face face in solid.Faces) {

                            if (face is PlanarFace) {
                                PlanarFace face2 = (face as PlanarFace);
                                // A planar face has one constant normal, so the choice of sample
                                // point (0.5, 0.5) does not change the result.
                                XYZ normal = face.ComputeNormal(new UV(.5, .5));
                                if (null != face2) {
                                    if (getAllFacesWithPositiveZNormal) {
                                        if (normal.Z > 0) {
                                            topFaces.Add(face2);
                                        }
                                    } else {
                                        if (AlmostEqual(normal.Z, 1, 0.0001)) {
                                            topFaces.Add(face2);
                                        } else if (AlmostEqual(System.Math.Abs(normal.Z), 1, 0.0001)) {
                                            //z-Value is negative, but maybe the original face was operated
                                            bottomFaces.Add(face2);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // This fallback only has data in the strict mode. In the true mode bottomFaces stays
            // empty, so a wall with no upward face gives an empty list.
            if (0 == topFaces.Count) {
                topFaces.AddRange(bottomFaces);
            }

            // The sort is ascending by face origin Z, so the highest face is last.
            topFaces.Sort((p1, p2) => { return p1.Origin.Z.CompareTo(p2.Origin.Z); });

            return topFaces;
        }

        /// <summary>
        /// Mirrors GetTopFacesFromWall in strict mode only. Faces with normal Z near -1 are the
        /// result, and faces near +1 are the fallback. The normal is read through GetFaceNormal
        /// instead of ComputeNormal.
        /// </summary>
        public static List<PlanarFace> GetBottomFacesFromWall(UIApplication app, Wall wall) {
            List<PlanarFace> topFaces = new List<PlanarFace>();
            List<PlanarFace> bottomFaces = new List<PlanarFace>();
            Options op = app.Application.Create.NewGeometryOptions();
            op.ComputeReferences = true;
            Autodesk.Revit.DB.GeometryElement geometry = wall.get_Geometry(op);
            if (null != geometry) {
                System.Collections.IEnumerator it = geometry.GetEnumerator();
                if (it != null) {
                    while (it.MoveNext()) {
                        GeometryObject o = it.Current as GeometryObject;
                        if (null == o) {
                            continue;
                        }
                        Solid solid = o as Solid;
                        if (null == solid || 0 == solid.Faces.Size || 0 == solid.Edges.Size) {
                            continue;
                        }
                        foreach (Face face in solid.Faces) {

                            if (face is PlanarFace) {
                                PlanarFace face2 = (face as PlanarFace);
                                if (null != face2) {
                                    if (AlmostEqual(GetFaceNormal(face2).Z, -1, 0.0001)) {
                                        bottomFaces.Add(face2);
                                    } else if (AlmostEqual(System.Math.Abs(GetFaceNormal(face2).Z), 1, 0.0001)) {
                                        //Z-Value is positive, but maybe the face was just flipped.
                                        topFaces.Add(face2);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            if (0 == bottomFaces.Count) {
                bottomFaces.AddRange(topFaces);
            }

            // The sort is ascending, so the lowest face is at index 0.
            bottomFaces.Sort((p1, p2) => { return p1.Origin.Z.CompareTo(p2.Origin.Z); });

            return bottomFaces;
        }

        /// <summary>
        /// Returns true only when the wall's normalized start-to-end direction matches
        /// rightDirection within 0.001 in every component. A wall running exactly the opposite way
        /// gives false. The wall must have a curve location.
        /// </summary>
        public static bool isWallLeftToRight(UIApplication app, Wall wall, XYZ rightDirection) {
            LocationCurve lc = wall.Location as LocationCurve;
            // The direction is built from the two end points, so for an arc it is the chord
            // direction, not a tangent.
            XYZ wallDirection = app.Application.Create.NewXYZ(lc.Curve.get_EndPoint(1).Subtract(lc.Curve.get_EndPoint(0)).Normalize());

            if (isAlmostEqualIn3D(wallDirection, rightDirection, 0.001)) {
                return true;
            }

            return false;

        }

        /// <summary>
        /// index picks the end of the location curve whose joins are read. The result holds the
        /// other walls joined there. It is cut to one wall or to none only when more than one
        /// neighbour is found.
        /// </summary>
        public static ElementArray GetElementsAtJoinIndex(UIApplication app, Wall wall, int index, bool preferAbut, bool useOnlyMultiLayeredWallsForComparison) {

            Document doc = app.ActiveUIDocument.Document;
            double wallWidth = wall.WallType.Width;

            int wallTypeId = wall.WallType.Id.IntegerValue;

            ElementArray array = new ElementArray();

            LocationCurve lc = wall.Location as LocationCurve;
            ElementArray firstArray = lc.get_ElementsAtJoin(index);

            foreach (Element e in firstArray) {
                // Non-wall elements are dropped, and so is the wall itself, compared by integer
                // id.
                if (e is Wall && e.Id.IntegerValue != wall.Id.IntegerValue) {

                    array.Append(e);
                }
            }

            // With two or more neighbours the end is ambiguous. The log says none will be used and
            // the end is treated as a butt joint.
            if (array.Size > 1) {
                Log("Neighbor walls of wall: ", wall);
                Log("Es wurde mehr als eine angrenzende Wand gefunden an Ende " + index + "; es wird keine davon berücksichtigt, sondern das Wandende als Stoss angesehen.");


                // preferAbut returns an empty array, so the caller sees a free end. Otherwise one
                // wall is picked. If GetWall finds none, execution falls through and all
                // neighbours are returned.
                if (preferAbut) {
                    return new ElementArray();
                } else {
                    Wall bestWall = GetWall(app, wall, array, useOnlyMultiLayeredWallsForComparison);
                    if (null != bestWall) {
                        ElementArray array2 = new ElementArray();
                        array2.Append(bestWall);
                        return array2;
                    }
                }

            }

            return array;
        }

        /// <summary>
        /// Counts layers that have a material assigned; -1 is the invalid-id value. Returns true
        /// for two or more such layers. A wall type without a compound structure gives false.
        /// </summary>
        public static bool isMultiLayerWall(Wall wall) {
            double widthOfLayersWithMaterial = 0;
            int numberOfLayersWithMaterial = 0;
            WallType wt = wall.WallType;

            CompoundStructure cs = wt.GetCompoundStructure();
            if (cs != null) {
                IList<CompoundStructureLayer> layers = cs.GetLayers();

                if (layers != null) {
                    foreach (CompoundStructureLayer layer in layers) {
                        if (layer.MaterialId != null && layer.MaterialId.IntegerValue != -1) {
                            numberOfLayersWithMaterial++;
                            widthOfLayersWithMaterial += layer.Width;
                        }
                    }
                }
            }
            
            return numberOfLayersWithMaterial > 1;
        }

        

        /// <summary>
        /// Evaluating at normalized parameters 0 and 1 gives the curve's start and end points, so
        /// the result is the unit chord direction.
        /// </summary>
        public static XYZ GetWallDirection(UIApplication app, Wall wall) {
            LocationCurve lc = wall.Location as LocationCurve;
            XYZ startPoint = lc.Curve.Evaluate(0, true);
            XYZ endPoint = lc.Curve.Evaluate(1, true);
            XYZ wallDirection = app.Application.Create.NewXYZ(endPoint.Subtract(startPoint).Normalize());

            return wallDirection;
        }

        /// <summary>
        /// Picks one neighbour in priority order. First comes one whose curve starts at the same
        /// elevation as this wall's. Next comes one parallel or anti-parallel to this wall. Then
        /// comes any other. Returns null when the list is empty, for example when
        /// useOnlyMultiLayeredWalls filtered out every candidate.
        /// </summary>
        public static Wall GetWall(UIApplication app, Wall wall, ElementArray array, bool useOnlyMultiLayeredWalls) {

            List<Wall> parallelWalls = new List<Wall>();

            foreach (Element neighbor in array) {
                Wall neighborWall = neighbor as Wall;
                if (neighborWall != null) {
                    if (useOnlyMultiLayeredWalls) {
                        if (isMultiLayerWall(neighborWall)) {
                            parallelWalls.Add(neighborWall);
                        }
                    } else {
                        parallelWalls.Add(neighborWall);
                    }
                }
            }

            LocationCurve lc = wall.Location as LocationCurve;
            XYZ wallStartPoint = lc.Curve.Evaluate(0, true);
            XYZ wallEndPoint = lc.Curve.Evaluate(1, true);
            XYZ wallDirection = app.Application.Create.NewXYZ(wallEndPoint.Subtract(wallStartPoint).Normalize());
            double z = wallStartPoint.Z;
            foreach (Wall neighborWall in parallelWalls) {
                LocationCurve lc2 = neighborWall.Location as LocationCurve;
                double z2 = lc2.Curve.Evaluate(0, true).Z;
                XYZ neighborWallDirection = GetWallDirection(app, neighborWall);


                // Elevation match uses the default tolerance of AlmostEqual. Example: this wall
                // starts at Z 0 and neighbours start at Z 0 and Z 3. The Z 0 neighbour wins even
                // if it is perpendicular.
                if (RevitTCPServerPlugin.AlmostEqual(z, z2)) {
                    return neighborWall;
                }
            }

            foreach (Wall neighborWall in parallelWalls) {
                XYZ neighborWallDirection = GetWallDirection(app, neighborWall);
                // Negating the neighbour's direction counts a wall drawn the opposite way as
                // parallel.
                if (AlmostEqual(wallDirection, neighborWallDirection) || AlmostEqual(wallDirection, neighborWallDirection.Negate())) {
                    return neighborWall;
                }
            }

            foreach (Wall neighborWall in parallelWalls) {
                XYZ neighborWallDirection = GetWallDirection(app, neighborWall);
                if (!(AlmostEqual(wallDirection, neighborWallDirection) || AlmostEqual(wallDirection, neighborWallDirection.Negate()))) {
                    return neighborWall;
                }
            }

            foreach (Wall neighborWall in parallelWalls) {
                return neighborWall;

            }

            return null;
        }

        /// <summary>
        /// Divides by the millimetres-per-foot field and is the inverse of GetMMFromFeet. Revit's
        /// internal length unit is feet.
        /// </summary>
        public static double GetFeetFromMM(double mm) {
            return mm / mdMilliMeterPerFeet;
        }

        public static double GetMMFromFeet(double feet) {
            return feet * mdMilliMeterPerFeet;
        }

        /// <summary>
        /// Example: 90 degrees gives 90 / 180 * π = π/2.
        /// </summary>
        public static double GetRadiansFromDegrees(double angleInDegrees) {
            return angleInDegrees / 180 * System.Math.PI;
        }

        public static double GetDegreesFromRadians(double angleInRadians) {
            return angleInRadians / System.Math.PI * 180;
        }

        /// <summary>
        /// Returns the left and right miter angles in degrees, from two offset vectors produced by
        /// the other GetMiterValues overload. Any exception is logged and leaves both angles at 0.
        /// </summary>
        public static void GetMiterValues(UIApplication app, Wall wall, out double leftAngle, out double rightAngle) {
            leftAngle = 0;
            rightAngle = 0;
            try {

                // Wall.Orientation is the wall's facing normal, and it is passed on as the
                // reference direction.
                XYZ wallDirection = wall.Orientation;

                JoinModus joinAtBaseLine0;
                JoinModus joinAtBaseLine1;
                bool useOnlyMultiLayeredWalls = false;

                List<XYZ> ret = RevitTCPServerPlugin.GetMiterValues(app, wall, wallDirection, out joinAtBaseLine0, out joinAtBaseLine1, out useOnlyMultiLayeredWalls);

                double width = wall.WallType.Width;

                // A near-zero offset is treated as a square cut of 0 degrees.
                if (isAlmostEqual(ret[0].X, 0)) {
                    leftAngle = 0;
                } else {
                    // The angle is the negative arctangent of the offset along X over the wall
                    // width. Example: an offset equal to the width gives -atan(1), which is -45
                    // degrees.
                    double radians1 = -(System.Math.Atan(ret[0].X / width));
                    leftAngle = GetDegreesFromRadians(radians1);

                }

                if (isAlmostEqual(ret[1].X, 0)) {
                    rightAngle = 0;
                } else {
                    double radians2 = -(System.Math.Atan(ret[1].X / width));
                    rightAngle = GetDegreesFromRadians(radians2);
                }
            } catch (Exception ex) {
                Log("Error", ex);
            }
        }
    }
}
