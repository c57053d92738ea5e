/*
 * Turns planar Revit faces into flat triangle groups and supplies the geometry, material and image
 * helpers around that work. The two TriangleGroup2D builders mesh the faces and keep the drawable
 * triangles. They then map each triangle into a shared 2D frame: tilt the face normal onto Z, turn
 * about Z, and shift so that the lower-left corner of the faces' edge-loop bounds sits at the
 * origin. Each resulting Triangle2D is linked to the group it joins. The averaging and centre
 * helpers reduce points, lines or three 2D points to one point, and the mesh helpers flatten faces
 * and solids into lists of three XYZ each. The remaining helpers read wall materials and heights,
 * extrude a face into a solid, and return an HTML src attribute for an image, either inlined as
 * base64 or saved as a GIF in a given folder.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Events;

using System.Net.Sockets;
using System.IO;
using System.Windows.Threading;
using log4net;
using Autodesk.Revit.UI.Selection;
using System.Drawing;
using System.Net.NetworkInformation;

namespace RevitTCPServerPlugin
{
    public partial class RevitTCPServerPlugin : IExternalApplication
    {
        #region pxAPPI

        /// <summary>
        /// Builds one TriangleGroup2D from several faces that are handled as one plane. Every face
        /// is meshed, but the normal of faces[0] drives every triangle and the rotation, so the
        /// list must not be empty and its faces should share that normal. The 2D origin is the
        /// lower-left corner of the bounds of all faces' edge loops.
        /// </summary>
        public static TriangleGroup2D GetTriangleGroup2DFromFaceList(UIApplication app, List<PlanarFace> faces, bool subtract)
        {
            // subtract is only passed on to the group; this method does not read it.
            TriangleGroup2D tg = new TriangleGroup2D(app, subtract);

            XYZ pSumOffset = app.Application.Create.NewXYZ(0, 0, 0);

            double pWidth = 0;
            double pHeight = 0;

            XYZ pBaseLevelLLPoint = null;
            XYZ pCurrentLevelLLPoint = null;
            XYZ pShiftPoint = null;
            XYZ pCurrentLevelCenter = null;
            XYZ pLevel0LowAltPoint = null;

            GetLowerLeftPointFromFaceList(app, faces, out pBaseLevelLLPoint, out pCurrentLevelLLPoint, out pShiftPoint, out pLevel0LowAltPoint, out pCurrentLevelCenter, out pWidth, out pHeight);


            // Triangles from all faces are collected first, so the transform pass below runs once
            // over the complete set.
            List<Triangle3D> triangles = new List<Triangle3D>();
            // The first face's normal stands for the whole list and is handed to every Triangle3D
            // and to the later tilt and turn.
            PXXYZ pFaceNormal = new PXXYZ(GetFaceNormal(faces[0]));
            foreach (PlanarFace face in faces)
            {
                // A face whose Triangulate returns null adds nothing. Other faces add one
                // candidate per mesh triangle, with the vertices in mesh order.
                Mesh mesh = face.Triangulate();
                if (mesh != null)
                {
                    for (int i = 0; i < mesh.NumTriangles; i++)
                    {
                        MeshTriangle triangle = mesh.get_Triangle(i);

                        Triangle3D t = new Triangle3D(app, new PXXYZ(triangle.get_Vertex(0)), new PXXYZ(triangle.get_Vertex(1)), new PXXYZ(triangle.get_Vertex(2)), pFaceNormal);
                        // Triangles that Triangle3D marks as not drawable are dropped here and
                        // never reach the 2D group.
                        if (t.isDrawable)
                        {
                            triangles.Add(t);
                        }
                    }
                }
            }

            // Computed once for all faces and used as the pivot of the turn about Z, so every
            // triangle turns about the same point.
            XYZ FaceCenter = GetCenterOfFaces(app, faces);

            foreach (Triangle3D t3d in triangles)
            {
                CurveArray cta = new CurveArray();
                Triangle2D t2d;

                // first stepp: find the angle to the z axis of the triangle

                XYZ _faceNormal = app.Application.Create.NewXYZ(pFaceNormal.X, pFaceNormal.Y, pFaceNormal.Z);

                XYZ cross = Autodesk.Revit.DB.XYZ.BasisX;

                // just look if the face is parallel to the z axix
                if (AlmostEqual(_faceNormal.AngleTo(Autodesk.Revit.DB.XYZ.BasisZ), Math.PI / 2))
                {
                    cross = Autodesk.Revit.DB.XYZ.BasisZ;
                }

                XYZ _triangleNormal = app.Application.Create.NewXYZ(t3d.normal.GetAsXYZ(app));
                PXXYZ _tnp = new PXXYZ(_triangleNormal);
                // Zeroing Z flattens the triangle normal onto the XY plane, so FindRightDirection
                // works only from its horizontal heading; a normal (0.6, 0, 0.8) reaches it as
                // (0.6, 0, 0).
                _tnp.Z = 0;
                _triangleNormal = app.Application.Create.NewXYZ(_tnp.X, _tnp.Y, _tnp.Z);
                XYZ directionRight = FindRightDirection(app, _triangleNormal);
                // For face normals with positive X the right direction is flipped. The same X > 0
                // test below adds half a turn to the angle, so both choices follow one rule.
                if (pFaceNormal.X > 0)
                {
                    directionRight = FindRightDirection(app, _triangleNormal).Negate();
                }


                // The comparison is exact. Only a normal whose Z is exactly 1 takes the else
                // branch; a normal with Z 0.9999999 still goes through the full tilt, turn and
                // shift.
                if (pFaceNormal.Z != 1) // if facenormal is not z-aligned
                {
                    // use xy normal as new cross
                    cross = directionRight;
                    if (pFaceNormal.X > 0)
                    {
                        cross = directionRight.Negate();
                    }

                    // first rotate about z
                    double a = Math.Abs(app.Application.Create.NewXYZ(Autodesk.Revit.DB.XYZ.BasisX).AngleTo(directionRight));
                    // AngleTo gives the unsigned angle between BasisX and directionRight, within
                    // 0..π. Faces facing +X get π added, so a right direction at π/2 becomes a =
                    // 3π/2.
                    if (pFaceNormal.X > 0)
                    {
                        a = a + Math.PI;
                    }

                    // calculate the rotation axis for rotating into z plane
                    Autodesk.Revit.DB.Transform transform3DToZ = GetTransformToZ(_faceNormal);

                    // The turn is about the Z axis through FaceCenter by angle a. Curves below are
                    // tilted with transform3DToZ first and turned second, so the turn acts on
                    // geometry that already lies in the XY plane.
                    Autodesk.Revit.DB.Transform transformYawRotation =
                        PXTransform.get_Rotation(FaceCenter, Autodesk.Revit.DB.XYZ.BasisZ, a);

                    Autodesk.Revit.DB.Transform transformAll = transform3DToZ.Multiply(transformYawRotation);

                    List<Autodesk.Revit.DB.Curve> openingsLooping2D = new List<Autodesk.Revit.DB.Curve>();
                    List<Autodesk.Revit.DB.Curve> trianglin2D = new List<Autodesk.Revit.DB.Curve>();
                    List<Autodesk.Revit.DB.Curve> trianglin3D = new List<Autodesk.Revit.DB.Curve>();

                    // Edge loops of every face, outer boundaries and inner loops alike, go through
                    // the same two transforms, so their bounds cover the whole flattened region.
                    foreach (PlanarFace face in faces)
                    {
                        EdgeArrayArray eaa = face.EdgeLoops;
                        foreach (EdgeArray ea in eaa)
                        {
                            for (int i = 0; i < ea.Size; i++)
                            {
                                Autodesk.Revit.DB.Curve c = GetCurveFromEdge(app, ea[i]);
                                // The order tilt-then-turn matches the order applied to the
                                // triangle edges below; swapping it for only one of them would
                                // misalign triangles and bounds.
                                openingsLooping2D.Add(c.get_Transformed(transform3DToZ).get_Transformed(transformYawRotation));
                            }
                        }
                    }

                    // The triangle's own edges get the same tilt and turn, which keeps them in the
                    // frame the edge loops were measured in.
                    CurveArray t3dEdges = t3d.GetEdges(app);
                    foreach (Autodesk.Revit.DB.Curve c in t3dEdges)
                    {
                        trianglin3D.Add(c);
                        trianglin2D.Add(c.get_Transformed(transform3DToZ).get_Transformed(transformYawRotation));
                    }

                    // Bounds are taken from curve end points only, two per curve.
                    List<XYZ> openingsxyz2D = new List<XYZ>();
                    foreach (Autodesk.Revit.DB.Curve c in openingsLooping2D)
                    {
                        openingsxyz2D.Add(c.get_EndPoint(0));
                        openingsxyz2D.Add(c.get_EndPoint(1));
                    }

                    XYZ llOpenings = null;
                    XYZ urOpenings = null;
                    XYZ center = null;
                    // GetExtends reduces the points to the corners held in llOpenings and
                    // urOpenings. Width and height are their X and Y spans in the flattened frame.
                    GetExtends(app, ref openingsxyz2D, out llOpenings, out urOpenings, out center);
                    double width = urOpenings.X - llOpenings.X;
                    double height = urOpenings.Y - llOpenings.Y;

                    // Translating by the negated lower-left corner moves the bounds to start at
                    // the origin; with llOpenings (2, -3, 0), every curve shifts by (-2, 3, 0).
                    XYZ toZeroPoint = app.Application.Create.NewXYZ(llOpenings.Negate());
                    Autodesk.Revit.DB.Transform toZeroTransform = PXTransform.get_Translation(toZeroPoint);

                    List<Autodesk.Revit.DB.Curve> trianglin2DAtZero = new List<Autodesk.Revit.DB.Curve>();
                    // Every triangle is shifted by the same vector, because the bounds come from
                    // the face loops and not from the triangle. The triangles therefore keep their
                    // positions relative to one another.
                    foreach (Autodesk.Revit.DB.Curve c in trianglin2D)
                    {
                        trianglin2DAtZero.Add(c.get_Transformed(toZeroTransform));
                    }

                    Autodesk.Revit.DB.Transform invTransfor = transformAll.Inverse;

                    Autodesk.Revit.DB.Transform transformMultiply =
                    transform3DToZ.Multiply(transformYawRotation).Multiply(toZeroTransform);


                    CurveArray test = new CurveArray();
                    List<Autodesk.Revit.DB.Curve> testtt = new List<Autodesk.Revit.DB.Curve>();
                    foreach (Autodesk.Revit.DB.Curve c in trianglin3D)
                    {
                        test.Append(c.get_Transformed(transform3DToZ).get_Transformed(transformYawRotation).get_Transformed(toZeroTransform));
                    }


                    List<Line> lnes = new List<Line>();
                    CurveArray rectangle = new CurveArray();
                    double pCurY = 0;
                    double pCurX = 0;
                    double pPrevY = 0;
                    double pPrevX = 0;

                    pCurY = pPrevY;
                    pCurX = pPrevX;

                    rectangle.Append(ExtensionMethods.NewLineBound(app.Application.Create, app.Application.Create.NewXYZ(0, 0, 0), app.Application.Create.NewXYZ(0, height + 0, 0)).get_Transformed(toZeroTransform.Inverse).get_Transformed(transformYawRotation.Inverse).get_Transformed(transform3DToZ.Inverse));
                    rectangle.Append(ExtensionMethods.NewLineBound(app.Application.Create, app.Application.Create.NewXYZ(0, 0, 0), app.Application.Create.NewXYZ(width + 0, 0, 0)).get_Transformed(toZeroTransform.Inverse).get_Transformed(transformYawRotation.Inverse).get_Transformed(transform3DToZ.Inverse));
                    rectangle.Append(ExtensionMethods.NewLineBound(app.Application.Create, app.Application.Create.NewXYZ(width + 0, 0, 0), app.Application.Create.NewXYZ(width + 0, height + 0, 0)).get_Transformed(toZeroTransform.Inverse).get_Transformed(transformYawRotation.Inverse).get_Transformed(transform3DToZ.Inverse));
                    rectangle.Append(ExtensionMethods.NewLineBound(app.Application.Create, app.Application.Create.NewXYZ(0, height + 0, 0), app.Application.Create.NewXYZ(width + 0, height + 0, 0)).get_Transformed(toZeroTransform.Inverse).get_Transformed(transformYawRotation.Inverse).get_Transformed(transform3DToZ.Inverse));
                    

                    // finally bring the rectangle and the openings into the "original" center
                    XYZ toCenter = app.Application.Create.NewXYZ(pSumOffset);
                    Autodesk.Revit.DB.Transform centerTransform = PXTransform.get_Translation(toCenter);

                    // The shifted edges pass through centerTransform, built from pSumOffset, and
                    // are collected in cta in the order GetEdges returned them.
                    foreach (Autodesk.Revit.DB.Curve o in trianglin2DAtZero)
                    {
                        cta.Append(o.get_Transformed(centerTransform));
                    }
                }
                else
                {
                    // A face whose normal Z is exactly 1 already lies flat, so its triangle edges
                    // are copied without any transform and keep their model X and Y.
                    foreach (Autodesk.Revit.DB.Curve c in t3d.GetEdges(app))
                    {
                        cta.Append(c);
                    }
                }

                // second construct new triangle
                t2d = new Triangle2D(app, GetEndPoint(cta[0], 0), GetEndPoint(cta[1], 0), GetEndPoint(cta[2], 0));

                // The Triangle2D corners are the start points of cta's first three curves, which
                // give the three vertices when the edges run head to tail. The back reference lets
                // each 2D triangle reach its group.
                t2d.triangleGroup2D = tg;
                tg.Triangles.Add(t2d);
            }

            return tg;
        }


        /// <summary>
        /// Single-face form of the builder above with the same steps. The face's own normal, mesh,
        /// edge loops and centre drive the tilt, turn and shift, so the 2D origin is the lower-left
        /// corner of this face's bounds.
        /// </summary>
        public static TriangleGroup2D GetTriangleGroup2DFromFace(UIApplication app, PlanarFace face, bool subtract)
        {
            TriangleGroup2D tg = new TriangleGroup2D(app, subtract);

            XYZ pSumOffset = app.Application.Create.NewXYZ(0, 0, 0);

            double pWidth = 0;
            double pHeight = 0;

            XYZ pBaseLevelLLPoint = null;
            XYZ pCurrentLevelLLPoint = null;
            XYZ pShiftPoint = null;
            XYZ pCurrentLevelCenter = null;
            XYZ pLevel0LowAltPoint = null;

            GetLowerLeftPointFromFace(app, face, out pBaseLevelLLPoint, out pCurrentLevelLLPoint, out pShiftPoint, out pLevel0LowAltPoint, out pCurrentLevelCenter, out pWidth, out pHeight);


            List<Triangle3D> triangles = new List<Triangle3D>();
            // The face normal is used both for each Triangle3D and for deciding, below, whether
            // the triangle needs flattening.
            PXXYZ pFaceNormal = new PXXYZ(GetFaceNormal(face));
            Mesh mesh = face.Triangulate();
            for (int i = 0; i < mesh.NumTriangles; i++)
            {
                MeshTriangle triangle = mesh.get_Triangle(i);

                Triangle3D t = new Triangle3D(app, new PXXYZ(triangle.get_Vertex(0)), new PXXYZ(triangle.get_Vertex(1)), new PXXYZ(triangle.get_Vertex(2)), pFaceNormal);
                if (t.isDrawable)
                {
                    triangles.Add(t);
                }
            }

            foreach (Triangle3D t3d in triangles)
            {
                CurveArray cta = new CurveArray();
                Triangle2D t2d;

                // first stepp: find the angle to the z axis of the triangle
                XYZ _faceNormal = app.Application.Create.NewXYZ(pFaceNormal.X, pFaceNormal.Y, pFaceNormal.Z);
                XYZ faceCenter = GetCenterOfFace(app, face);

                XYZ cross = Autodesk.Revit.DB.XYZ.BasisX;

                // just look if the face is parallel to the z axix
                if (AlmostEqual(_faceNormal.AngleTo(Autodesk.Revit.DB.XYZ.BasisZ), Math.PI / 2))
                {
                    cross = Autodesk.Revit.DB.XYZ.BasisZ;
                }

                XYZ _triangleNormal = app.Application.Create.NewXYZ(t3d.normal.GetAsXYZ(app));
                PXXYZ _tnp = new PXXYZ(_triangleNormal);
                _tnp.Z = 0;
                _triangleNormal = app.Application.Create.NewXYZ(_tnp.X, _tnp.Y, _tnp.Z);
                XYZ directionRight = FindRightDirection(app, _triangleNormal);
                // As in the list version, a face normal with positive X flips the right direction
                // and later adds π to the angle.
                if (pFaceNormal.X > 0)
                {
                    directionRight = FindRightDirection(app, _triangleNormal).Negate();
                }


                // Exact test on Z == 1: only a face with a normal of exactly Z 1 skips the
                // flattening.
                if (pFaceNormal.Z != 1) // if facenormal is not z-aligned
                {
                    // use xy normal as new cross
                    cross = directionRight;
                    if (pFaceNormal.X > 0)
                    {
                        cross = directionRight.Negate();
                    }

                    // first rotate about z
                    double a = Math.Abs(app.Application.Create.NewXYZ(Autodesk.Revit.DB.XYZ.BasisX).AngleTo(directionRight));
                    // Example: a right direction at π/3 to BasisX on a face whose normal has X 0.5
                    // gives a = π/3 + π = 4π/3.
                    if (pFaceNormal.X > 0)
                    {
                        a = a + Math.PI;
                    }

                    // calculate the rotation axis for rotating into z plane
                    Autodesk.Revit.DB.Transform transform3DToZ = GetTransformToZ(_faceNormal);

                    // The pivot is the centre of this face, so the turn keeps the face around its
                    // own middle.
                    Autodesk.Revit.DB.Transform transformYawRotation =
                        PXTransform.get_Rotation(GetCenterOfFace(app, face), Autodesk.Revit.DB.XYZ.BasisZ, a);

                    Autodesk.Revit.DB.Transform transformAll = transform3DToZ.Multiply(transformYawRotation);

                    List<Autodesk.Revit.DB.Curve> openingsLooping2D = new List<Autodesk.Revit.DB.Curve>();
                    List<Autodesk.Revit.DB.Curve> trianglin2D = new List<Autodesk.Revit.DB.Curve>();
                    List<Autodesk.Revit.DB.Curve> trianglin3D = new List<Autodesk.Revit.DB.Curve>();

                    // All edge loops of the face, outer boundary and inner loops, are flattened to
                    // find the bounds that fix the 2D origin.
                    EdgeArrayArray eaa = face.EdgeLoops;
                    foreach (EdgeArray ea in eaa)
                    {
                        for (int i = 0; i < ea.Size; i++)
                        {
                            Autodesk.Revit.DB.Curve c = GetCurveFromEdge(app, ea[i]);
                            openingsLooping2D.Add(c.get_Transformed(transform3DToZ).get_Transformed(transformYawRotation));
                        }
                    }


                    // Triangle edges get the identical tilt and turn so they stay aligned with the
                    // loops measured above.
                    CurveArray t3dEdges = t3d.GetEdges(app);
                    foreach (Autodesk.Revit.DB.Curve c in t3dEdges)
                    {
                        trianglin3D.Add(c);
                        trianglin2D.Add(c.get_Transformed(transform3DToZ).get_Transformed(transformYawRotation));
                    }

                    List<XYZ> openingsxyz2D = new List<XYZ>();
                    foreach (Autodesk.Revit.DB.Curve c in openingsLooping2D)
                    {
                        openingsxyz2D.Add(c.get_EndPoint(0));
                        openingsxyz2D.Add(c.get_EndPoint(1));
                    }

                    XYZ llOpenings = null;
                    XYZ urOpenings = null;
                    XYZ center = null;
                    // Bounds of the flattened loop end points. With ll (1, 2) and ur (6, 4), width
                    // is 5 and height is 2.
                    GetExtends(app, ref openingsxyz2D, out llOpenings, out urOpenings, out center);
                    double width = urOpenings.X - llOpenings.X;
                    double height = urOpenings.Y - llOpenings.Y;

                    // Every triangle of this face is shifted by the same vector, so the lower-left
                    // corner of the face bounds lands on the origin and the layout is kept.
                    XYZ toZeroPoint = app.Application.Create.NewXYZ(llOpenings.Negate());
                    Autodesk.Revit.DB.Transform toZeroTransform = PXTransform.get_Translation(toZeroPoint);

                    List<Autodesk.Revit.DB.Curve> trianglin2DAtZero = new List<Autodesk.Revit.DB.Curve>();
                    foreach (Autodesk.Revit.DB.Curve c in trianglin2D)
                    {
                        trianglin2DAtZero.Add(c.get_Transformed(toZeroTransform));
                    }

                    Autodesk.Revit.DB.Transform invTransfor = transformAll.Inverse;

                    Autodesk.Revit.DB.Transform transformMultiply =
                        transform3DToZ.Multiply(transformYawRotation).Multiply(toZeroTransform);


                    CurveArray test = new CurveArray();
                    List<Autodesk.Revit.DB.Curve> testtt = new List<Autodesk.Revit.DB.Curve>();
                    foreach (Autodesk.Revit.DB.Curve c in trianglin3D)
                    {
                        test.Append(
                            c.get_Transformed(transform3DToZ).get_Transformed(transformYawRotation).
                                get_Transformed(toZeroTransform));
                    }

                    List<Line> lnes = new List<Line>();
                    CurveArray rectangle = new CurveArray();
                    double pCurY = 0;
                    double pCurX = 0;
                    double pPrevY = 0;
                    double pPrevX = 0;

                    pCurY = pPrevY;
                    pCurX = pPrevX;

                    rectangle.Append(ExtensionMethods.NewLineBound(app.Application.Create, app.Application.Create.NewXYZ(0, 0, 0), app.Application.Create.NewXYZ(0, height + 0, 0)).get_Transformed(toZeroTransform.Inverse).get_Transformed(transformYawRotation.Inverse).get_Transformed(transform3DToZ.Inverse));
                    rectangle.Append(ExtensionMethods.NewLineBound(app.Application.Create, app.Application.Create.NewXYZ(0, 0, 0), app.Application.Create.NewXYZ(width + 0, 0, 0)).get_Transformed(toZeroTransform.Inverse).get_Transformed(transformYawRotation.Inverse).get_Transformed(transform3DToZ.Inverse));
                    rectangle.Append(ExtensionMethods.NewLineBound(app.Application.Create, app.Application.Create.NewXYZ(width + 0, 0, 0), app.Application.Create.NewXYZ(width + 0, height + 0, 0)).get_Transformed(toZeroTransform.Inverse).get_Transformed(transformYawRotation.Inverse).get_Transformed(transform3DToZ.Inverse));
                    rectangle.Append(ExtensionMethods.NewLineBound(app.Application.Create, app.Application.Create.NewXYZ(0, height + 0, 0), app.Application.Create.NewXYZ(width + 0, height + 0, 0)).get_Transformed(toZeroTransform.Inverse).get_Transformed(transformYawRotation.Inverse).get_Transformed(transform3DToZ.Inverse));
                    

                    // finally bring the rectangle and the openings into the "original" center
                    XYZ toCenter = app.Application.Create.NewXYZ(pSumOffset);
                    Autodesk.Revit.DB.Transform centerTransform = PXTransform.get_Translation(toCenter);

                    // cta receives the shifted triangle edges after centerTransform, in GetEdges
                    // order.
                    foreach (Autodesk.Revit.DB.Curve o in trianglin2DAtZero)
                    {
                        cta.Append(o.get_Transformed(centerTransform));
                    }
                }
                else
                {
                    // A face whose normal Z is exactly 1 keeps its triangle edges untouched.
                    foreach (Autodesk.Revit.DB.Curve c in t3d.GetEdges(app))
                    {
                        cta.Append(c);
                    }
                }

                // second construct new triangle
                t2d = new Triangle2D(app, GetEndPoint(cta[0], 0), GetEndPoint(cta[1], 0), GetEndPoint(cta[2], 0));

                // Setting the group on each triangle before adding it keeps both sides of the
                // relation in step.
                t2d.triangleGroup2D = tg;
                tg.Triangles.Add(t2d);
            }

            return tg;
        }

        #endregion

        /// <summary>
        /// Returns the component-wise mean of two or three points; point3 is optional and ignored
        /// when null. The order in which points enter the list does not change the mean, e.g.
        /// (0,0,0) and (2,4,0) give (1,2,0).
        /// </summary>
        public static XYZ GetMedianPoint(UIApplication app, XYZ point1, XYZ point2, XYZ point3 = null)
        {
            List<XYZ> points = new List<XYZ>();
            points.Add(point2);
            points.Add(point1);
            if (point3 != null)
            {
                points.Add(point3);
            }

            return GetMedianPoint(app, points);
        }


        /// <summary>
        /// Averages all end points of the lines and returns only X and Y as floats; an empty list
        /// gives PointF.Empty. Each line contributes both ends, so a shared corner counts once per
        /// line. Lines (0,0)-(4,0) and (4,0)-(4,2) give (3, 0.5).
        /// </summary>
        public static PointF GetMedianPointF(UIApplication app, List<Line> lines)
        {
            if (lines.Count == 0) return PointF.Empty;
            List<XYZ> points = new List<XYZ>();

            foreach (Line line in lines)
            {
                points.Add(GetEndPoint(line, 0));
                points.Add(GetEndPoint(line, 1));
            }

            double totalX = 0;
            double totalY = 0;
            double totalZ = 0;

            foreach (XYZ p in points)
            {
                totalX = totalX + p.X;
                totalY = totalY + p.Y;
                totalZ = totalZ + p.Z;
            }

            totalX = totalX / points.Count;
            totalY = totalY / points.Count;
            totalZ = totalZ / points.Count;
            return new PointF((float)totalX, (float)totalY);
        }

        /// <summary>
        /// Same averaging as GetMedianPointF, but it returns a full XYZ built through the
        /// application's factory. It returns null rather than an empty point when there are no
        /// lines.
        /// </summary>
        public static XYZ GetMedianPoint(UIApplication app, List<Line> lines)
        {
            if (lines.Count == 0) return null;
            List<XYZ> points = new List<XYZ>();

            foreach (Line line in lines)
            {
                points.Add(GetEndPoint(line, 0));
                points.Add(GetEndPoint(line, 1));
            }

            double totalX = 0;
            double totalY = 0;
            double totalZ = 0;

            foreach (XYZ p in points)
            {
                totalX = totalX + p.X;
                totalY = totalY + p.Y;
                totalZ = totalZ + p.Z;
            }

            totalX = totalX / points.Count;
            totalY = totalY / points.Count;
            totalZ = totalZ / points.Count;
            return app.Application.Create.NewXYZ(totalX, totalY, totalZ);
        }


        /// <summary>
        /// Component-wise mean of the points, which the two- and three-point overload also relies
        /// on. It returns null on an empty list, so callers that may pass no points must check the
        /// result.
        /// </summary>
        public static XYZ GetMedianPoint(UIApplication app, List<XYZ> points)
        {
            if (points.Count == 0) return null;
            double totalX = 0;
            double totalY = 0;
            double totalZ = 0;

            foreach (XYZ p in points)
            {
                totalX = totalX + p.X;
                totalY = totalY + p.Y;
                totalZ = totalZ + p.Z;
            }

            totalX = totalX / points.Count;
            totalY = totalY / points.Count;
            totalZ = totalZ / points.Count;
            return app.Application.Create.NewXYZ(totalX, totalY, totalZ);
        }


        /// <summary>
        /// Centroid of the triangle p0, p1, p2, where the medians meet. The method starts at p0 and
        /// moves two thirds of the way toward the midpoint of p1 and p2. Example: (0,0), (3,0),
        /// (0,3) give midpoint (1.5, 1.5); two thirds of that offset is (1, 1), so the result is
        /// (1, 1).
        /// </summary>
        public static PointF GetBaryCenter2D(UIApplication app, System.Drawing.Point p0, System.Drawing.Point p1, System.Drawing.Point p2)
        {
            // convert to XYZ
            XYZ t0 = app.Application.Create.NewXYZ(p0.X, p0.Y, 0);
            XYZ t1 = app.Application.Create.NewXYZ(p1.X, p1.Y, 0);
            XYZ t2 = app.Application.Create.NewXYZ(p2.X, p2.Y, 0);

            // http://stackoverflow.com/questions/2049582/how-to-determine-a-point-in-a-2d-triangle for info
            // center is basically the Schwerpunkt of the triangle


            // 1. find middle point from t2 to p1-t1 segment
            XYZ midSide = GetMedianPoint(app, t1, t2);

            // 2. go two thirds of the way
            double two_ninth = 2.0 / 3;

            // 3. get direction and multiply with the factor
            XYZ _final = app.Application.Create.NewXYZ(midSide.Subtract(t0).Multiply(two_ninth));

            // Adding the scaled offset to p0 gives the centroid, which is then narrowed to float
            // for PointF.
            XYZ position = app.Application.Create.NewXYZ(t0.Add(_final));

            return new PointF((float)position.X, (float)position.Y);
        }

        /// <summary>
        /// Centre of the axis-aligned bounding box of the three points, which is not the centroid.
        /// The minimum and maximum X and Y are found by pairwise comparison, then half of each span
        /// is added with integer division. Example: (0,0), (5,1), (2,7) span X 0..5 and Y 0..7,
        /// giving (0 + 5/2, 0 + 7/2) = (2, 3).
        /// </summary>
        public static System.Drawing.Point GetCenter2D(System.Drawing.Point p0, System.Drawing.Point p1, System.Drawing.Point p2)
        {
            int leftX = p0.X;
            int bottomY = p0.Y;

            int rightX = p0.X;
            int topY = p0.Y;

            if (p1.X < leftX)
            {
                leftX = p1.X;
            }

            if (p2.X < leftX)
            {
                leftX = p2.X;
            }

            if (p1.Y < bottomY)
            {
                bottomY = p1.Y;
            }

            if (p2.Y < bottomY)
            {
                bottomY = p2.Y;
            }

            if (p1.X > rightX)
            {
                rightX = p1.X;
            }

            if (p2.X > rightX)
            {
                rightX = p2.X;
            }

            if (p1.Y > topY)
            {
                topY = p1.Y;
            }

            if (p2.Y > topY)
            {
                topY = p2.Y;
            }

            // Spans are never negative, so the integer division drops a leftover half unit toward
            // the low corner.
            return new System.Drawing.Point(leftX + (rightX - leftX) / 2, bottomY + (topY - bottomY) / 2);
        }

        /// <summary>
        /// Returns the layer's material id as an integer, or -1 when MaterialId is null. A layer
        /// holding the invalid element id also yields -1.
        /// </summary>
        public static int GetMaterialID(UIApplication app, CompoundStructureLayer wallLayer)
        {
            int materialID = -1;

            if (wallLayer.MaterialId != null)
            {
                materialID = wallLayer.MaterialId.IntegerValue;
            }

            return materialID;
        }

        /// <summary>
        /// Extrudes the face's curve loops by height along the face normal, or against it when
        /// reverse is true. It returns null when any step throws.
        /// </summary>
        public static Autodesk.Revit.DB.Solid GetExtrusion(UIApplication app, PlanarFace face, double height, bool reverse = false)
        {
            // get the curveArrArray from the face
            CurveArrArray curveArrArray = GetCurveLoopsFromFace(app, face, true);

            // The outer try turns any failure in loop building or extrusion into a logged null
            // result.
            try
            {
                IList<CurveLoop> curveLoopList = new List<CurveLoop>();

                foreach (CurveArray curveList in curveArrArray)
                {
                    // One CurveLoop is built per curve array. A curve that CurveLoop.Append
                    // rejects, for instance one that does not connect to the previous curve, is
                    // logged and left out, and the loop is still added.
                    CurveLoop loop = new CurveLoop();

                    foreach (Curve cLines in curveList)
                    {
                        try
                        {
                            loop.Append(cLines);
                        }
                        catch (Exception ex)
                        {
                            Log("Error in GetExtrusion",ex);
                        }
                        
                    }

                    curveLoopList.Add(loop);
                }
                // On a planar face the normal is the same at any UV, so sampling at (0.5, 0.5)
                // yields the face normal.
                if (reverse)
                {
                    return GeometryCreationUtilities.CreateExtrusionGeometry(curveLoopList, face.ComputeNormal(new UV(0.5, 0.5)).Negate(), height);
                }
                else
                {
                    return GeometryCreationUtilities.CreateExtrusionGeometry(curveLoopList, face.ComputeNormal(new UV(0.5, 0.5)), height);
                }
            }
            catch (Exception ex)
            {
                // A failure such as open or non-coplanar loops is logged, and control falls
                // through to return null.
                Log("Error", ex);
            }
            return null;
        }

        public static Material GetMaterialFromFace(UIApplication app, Document doc, Element element, Autodesk.Revit.DB.Face face)
        {
            // Looks up the material element assigned to the face; the as-cast yields null when the
            // element found is not a Material.
            ElementId materialElementIds = face.MaterialElementId;
            return GetElement(doc, materialElementIds) as Material;
        }

        public static string GetImageSourceTag(Image image, bool embedImageData, string directory, string nameWithoutExtension)
        {
            string srcTag;
            // When embedding, the image is inlined as a base64 data URI in the src attribute and
            // no file is written.
            if (embedImageData)
            {
                string imgString = ImageToBase64String(image);
                srcTag = $"src=\"data:image/jpeg;base64,{imgString}\"";
            }
            else
            {
                // Save/update image as GIF file


                // base path
                DirectoryInfo imageDirectory =
                    new DirectoryInfo(directory);
                // The target folder is created when missing, so the save below has a place to
                // write.
                if (!imageDirectory.Exists)
                {
                    imageDirectory.Create();
                }

                string imageFileName =
                    Path.Combine(imageDirectory.FullName, nameWithoutExtension + ".gif");

                // An existing GIF of the same name is deleted first. A failed delete is only
                // logged; the save below then either overwrites the old file or throws.
                if (File.Exists(imageFileName))
                {
                    try
                    {
                        File.Delete(imageFileName);
                    }
                    catch (Exception ex)
                    {
                        Log("Error", ex);
                    }
                }

                // The compression and quality parameters are passed together to the codec found
                // for the GIF MIME type.
                System.Drawing.Imaging.EncoderParameter qualityParameter =
                    new System.Drawing.Imaging.EncoderParameter(
                        System.Drawing.Imaging.Encoder.Quality,
                        0L);

                System.Drawing.Imaging.EncoderParameter gifCompression =
                    new System.Drawing.Imaging.EncoderParameter(
                        System.Drawing.Imaging.Encoder.Compression,
                        2L);

                System.Drawing.Imaging.ImageCodecInfo jpegInfo =
                    GetEncoderInfo("image/gif");

                System.Drawing.Imaging.EncoderParameters encodingParameters =
                    new System.Drawing.Imaging.EncoderParameters(2);

                encodingParameters.Param[0] = gifCompression;
                encodingParameters.Param[1] = qualityParameter;

                image.Save(imageFileName, jpegInfo, encodingParameters);

                // The returned path is relative, made of the folder's own name and the file name,
                // so a page using it must sit in that folder's parent. Directory out/img and name
                // wall1 give src="img/wall1.gif".
                srcTag = $"src=\"{imageDirectory.Name}/{nameWithoutExtension}.gif\"";
            }
            return srcTag;
        }

        /// <summary>
        /// Copies each mesh triangle of the face into a list of three new XYZ values, read through
        /// the triangle's vertex indices. A null mesh or vertex list gives an empty result.
        /// </summary>
        public static List<List<XYZ>> GetTriangsFromFace(UIApplication app, Face face)
        {
            List<List<XYZ>> result = new List<List<XYZ>>();

            Autodesk.Revit.DB.Mesh mesh = face.Triangulate();

            if ((mesh != null) && (mesh.Vertices != null))
            {
                for (int i = 0; i < mesh.NumTriangles; i++)
                {
                    MeshTriangle mTri = mesh.get_Triangle(i);

                    List<XYZ> oneTri = new List<XYZ>();

                    // get_Index returns an unsigned index, which is cast to int to address the
                    // Vertices list.
                    oneTri.Add(app.Application.Create.NewXYZ(mesh.Vertices[(int) mTri.get_Index(0)]));
                    oneTri.Add(app.Application.Create.NewXYZ(mesh.Vertices[(int)mTri.get_Index(1)]));
                    oneTri.Add(app.Application.Create.NewXYZ(mesh.Vertices[(int)mTri.get_Index(2)]));

                    result.Add(oneTri);
                }
            }
            return result;
        }

        /// <summary>
        /// Concatenates the triangle lists of every face returned by GetFacesFromSolid, in that
        /// order. Each entry stays a three-point list with no record of the face it came from.
        /// </summary>
        public static List<List<XYZ>> GetTrianglesFromSolid(UIApplication app, Autodesk.Revit.DB.Solid solid)
        {
            List<List<XYZ>> result = new List<List<XYZ>>();

            List<Face> faces = GetFacesFromSolid(solid);
            foreach (Face face in faces)
            {
                result.AddRange(GetTriangsFromFace(app, face));
            }

            return result;
        }

        /// <summary>
        /// Reads the wall's user height parameter as a double in Revit internal units (feet).
        /// </summary>
        public static double GetWallHeight(Wall wall)
        {
            return wall.get_Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble();
        }
    }
}
