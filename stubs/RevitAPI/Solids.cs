// Stand-in for the Revit API solids, faces, edges and meshes (see Types.cs): elements of the stand-in
// document have prism solids (a planar boundary extruded upwards) with real areas and volumes.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    /// <summary>
    /// Solids are kept as lists of planar polygon faces, so areas, volumes, bounding boxes, edges
    /// and meshes are all computed from each face's corner points. Transforming a geometry element
    /// copies those corners through the transform.
    /// </summary>
    public enum ViewDetailLevelOption { }

    public partial class Options
    {
        public bool ComputeReferences { get; set; }
        public bool IncludeNonVisibleObjects { get; set; }
        public ViewDetailLevel DetailLevel { get; set; } = ViewDetailLevel.Medium;
        public View View { get; set; }
    }

    public partial class GeometryElement : GeometryObject, IEnumerable<GeometryObject>
    {
        internal List<GeometryObject> items = new List<GeometryObject>();
        public IEnumerator<GeometryObject> GetGeometryObjectIterator() { return items.GetEnumerator(); }
        public IEnumerator<GeometryObject> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
        public GeometryElement GetTransformed(Transform t)
        {
            GeometryElement g = new GeometryElement();
            foreach (GeometryObject o in items)
            {
                if (o is Solid) g.items.Add(((Solid)o).Transformed(t));
                else if (o is Curve) g.items.Add(((Curve)o).CreateTransformed(t));
                else g.items.Add(o);
            }
            return g;
        }
        public BoundingBoxXYZ GetBoundingBox()
        {
            List<XYZ> pts = items.OfType<Solid>().SelectMany(s => s.Vertices()).ToList();
            return pts.Count == 0 ? null : Solid.Box(pts);
        }
    }

    public partial class GeometryInstance : GeometryObject
    {
        internal GeometryElement symbolGeometry = new GeometryElement();
        public Transform Transform { get; set; } = Transform.Identity;
        public GeometryElement GetInstanceGeometry() { return symbolGeometry.GetTransformed(Transform); }
        public GeometryElement GetSymbolGeometry() { return symbolGeometry; }
        public GeometryElement SymbolGeometry { get { return symbolGeometry; } }
    }

    public partial class Solid : GeometryObject
    {
        internal List<PlanarFace> faces = new List<PlanarFace>();
        public FaceArray Faces { get { FaceArray a = new FaceArray(); a.items.AddRange(faces); return a; } }
        public EdgeArray Edges
        {
            // Each face adds its own edge loops, so an edge shared by two faces is listed twice
            // here, while Revit's Solid.Edges lists each edge once.
            get { EdgeArray a = new EdgeArray(); foreach (PlanarFace f in faces) foreach (EdgeArray l in f.EdgeLoops) a.items.AddRange(l.items); return a; }
        }
        public double SurfaceArea { get { return faces.Sum(f => f.Area); } }
        // Divergence theorem over the planar faces.
        public double Volume { get { return Math.Abs(faces.Sum(f => f.Origin.DotProduct(f.FaceNormal) * f.Area) / 3.0); } }
        public XYZ ComputeCentroid()
        {
            List<XYZ> v = Vertices().ToList();
            return v.Count == 0 ? XYZ.Zero : v.Aggregate(XYZ.Zero, (a, b) => a.Add(b)).Divide(v.Count);
        }
        public BoundingBoxXYZ GetBoundingBox() { return Box(Vertices()); }
        internal IEnumerable<XYZ> Vertices() { return faces.SelectMany(f => f.loop); }
        internal static BoundingBoxXYZ Box(IEnumerable<XYZ> pts)
        {
            List<XYZ> p = pts.ToList();
            return new BoundingBoxXYZ
            {
                Min = new XYZ(p.Min(q => q.X), p.Min(q => q.Y), p.Min(q => q.Z)),
                Max = new XYZ(p.Max(q => q.X), p.Max(q => q.Y), p.Max(q => q.Z))
            };
        }
        internal Solid Transformed(Transform t)
        {
            Solid s = new Solid();
            foreach (PlanarFace f in faces) s.faces.Add(new PlanarFace(f.loop.Select(t.OfPoint).ToList(), f.MaterialElementId) { holes = f.holes.Select(h => h.Select(t.OfPoint).ToList()).ToList() });
            return s;
        }
        // A prism: the closed polygon (counter-clockwise seen from above) extruded by height.
        internal static Solid Prism(IList<XYZ> polygon, double height, ElementId materialId)
        {
            Solid s = new Solid();
            XYZ up = XYZ.BasisZ.Multiply(height);
            List<XYZ> bottom = polygon.ToList(), top = polygon.Select(p => p.Add(up)).ToList();
            s.faces.Add(new PlanarFace(Enumerable.Reverse(bottom).ToList(), materialId));
            s.faces.Add(new PlanarFace(top, materialId));
            for (int i = 0; i < bottom.Count; i++)
            {
                int j = (i + 1) % bottom.Count;
                s.faces.Add(new PlanarFace(new List<XYZ> { bottom[i], bottom[j], top[j], top[i] }, materialId));
            }
            return s;
        }
    }

    public partial class Face : GeometryObject
    {
        internal List<XYZ> loop;
        // The openings in the face: inner loops that run against the outer one.
        internal List<List<XYZ>> holes = new List<List<XYZ>>();
        internal void AddHole(List<XYZ> hole)
        {
            holes.Add(AreaVector(hole).DotProduct(AreaVector(loop)) > 0 ? Enumerable.Reverse(hole).ToList() : hole);
        }
        static XYZ AreaVector(List<XYZ> l)
        {
            XYZ s = XYZ.Zero;
            for (int i = 0; i < l.Count; i++) s = s.Add(l[i].CrossProduct(l[(i + 1) % l.Count]));
            return s.Multiply(0.5);
        }
        internal Face(List<XYZ> loop, ElementId materialId) { this.loop = loop; MaterialElementId = materialId ?? ElementId.InvalidElementId; }
        public ElementId MaterialElementId { get; }
        /// <summary>
        /// Always null in this stub, even when the geometry was read with ComputeReferences set;
        /// Revit gives each face a reference in that case.
        /// </summary>
        public Reference Reference { get { return null; } }
        public bool IsTwoSided { get { return false; } }
        public double Area { get { return AreaVector(loop).GetLength() - holes.Sum(h => AreaVector(h).GetLength()); } }
        public EdgeArrayArray EdgeLoops
        {
            get
            {
                EdgeArrayArray aa = new EdgeArrayArray();
                foreach (List<XYZ> l in new[] { loop }.Concat(holes))
                {
                    EdgeArray a = new EdgeArray();
                    for (int i = 0; i < l.Count; i++) a.items.Add(new Edge(Line.CreateBound(l[i], l[(i + 1) % l.Count])));
                    aa.items.Add(a);
                }
                return aa;
            }
        }
        public IList<CurveLoop> GetEdgesAsCurveLoops()
        {
            return EdgeLoops.items.Select(a => CurveLoop.Create(a.items.Select(e => e.AsCurve()).ToList())).ToList();
        }
        // A fan of triangles over the (convex or star-shaped) boundary; a face with openings is cut into
        // trapezoids between the U values of its corners, two triangles each.
        public Mesh Triangulate() { return Triangulate(0.5); }
        public Mesh Triangulate(double levelOfDetail)
        {
            Mesh m = new Mesh();
            if (holes.Count == 0)
            {
                for (int i = 1; i + 1 < loop.Count; i++) m.triangles.Add(new MeshTriangle(loop[0], loop[i], loop[i + 1]) { mesh = m });
                return m;
            }
            PlanarFace f = (PlanarFace)this;
            List<UV[]> edges = new[] { loop }.Concat(holes).SelectMany(l => l.Select((p, i) => new[] { f.ToUV(p), f.ToUV(l[(i + 1) % l.Count]) }))
                .Where(e => Math.Abs(e[0].U - e[1].U) > 1e-9).Select(e => e[0].U < e[1].U ? e : new[] { e[1], e[0] }).ToList();
            List<double> us = edges.SelectMany(e => new[] { e[0].U, e[1].U }).Distinct().OrderBy(u => u).ToList();
            Func<UV[], double, XYZ> at = (e, u) => f.Evaluate(new UV(u, e[0].V + (e[1].V - e[0].V) * (u - e[0].U) / (e[1].U - e[0].U)));
            for (int k = 0; k + 1 < us.Count; k++)
            {
                double u0 = us[k], u1 = us[k + 1], um = (u0 + u1) / 2;
                List<UV[]> crossing = edges.Where(e => e[0].U <= u0 + 1e-9 && e[1].U >= u1 - 1e-9).OrderBy(e => at(e, um).DotProduct(f.YVector)).ToList();
                for (int i = 0; i + 1 < crossing.Count; i += 2)
                {
                    XYZ a = at(crossing[i], u0), b = at(crossing[i], u1), c = at(crossing[i + 1], u1), d = at(crossing[i + 1], u0);
                    if (b.DistanceTo(c) > 1e-9) m.triangles.Add(new MeshTriangle(a, b, c) { mesh = m });
                    if (a.DistanceTo(d) > 1e-9) m.triangles.Add(new MeshTriangle(a, c, d) { mesh = m });
                }
            }
            return m;
        }
        public XYZ ComputeNormal(UV point) { return Normal(); }
        internal XYZ Normal()
        {
            XYZ s = XYZ.Zero;
            for (int i = 0; i < loop.Count; i++) s = s.Add(loop[i].CrossProduct(loop[(i + 1) % loop.Count]));
            return s.Normalize();
        }
        public BoundingBoxUV GetBoundingBox()
        {
            PlanarFace f = (PlanarFace)this;
            List<UV> uv = loop.Select(p => f.ToUV(p)).ToList();
            return new BoundingBoxUV(uv.Min(p => p.U), uv.Min(p => p.V), uv.Max(p => p.U), uv.Max(p => p.V));
        }
        public XYZ Evaluate(UV p) { PlanarFace f = (PlanarFace)this; return f.Origin.Add(f.XVector.Multiply(p.U)).Add(f.YVector.Multiply(p.V)); }
        public IntersectionResult Project(XYZ point)
        {
            PlanarFace f = (PlanarFace)this;
            UV uv = f.ToUV(point);
            XYZ q = Evaluate(uv);
            return new IntersectionResult { XYZPoint = q, UVPoint = uv, Distance = q.DistanceTo(point) };
        }
        public bool IsInside(UV point)
        {
            PlanarFace f = (PlanarFace)this;
            bool inside = false;
            foreach (List<UV> p in new[] { loop }.Concat(holes).Select(l => l.Select(x => f.ToUV(x)).ToList()))
                for (int i = 0, j = p.Count - 1; i < p.Count; j = i++)
                    if ((p[i].V > point.V) != (p[j].V > point.V) && point.U < (p[j].U - p[i].U) * (point.V - p[i].V) / (p[j].V - p[i].V) + p[i].U)
                        inside = !inside;
            return inside;
        }
    }

    public partial class PlanarFace : Face
    {
        internal PlanarFace(List<XYZ> loop, ElementId materialId) : base(loop, materialId) { }
        public XYZ FaceNormal { get { return Normal(); } }
        public XYZ Origin { get { return loop[0]; } }
        public XYZ XVector { get { return loop[1].Subtract(loop[0]).Normalize(); } }
        public XYZ YVector { get { return FaceNormal.CrossProduct(XVector); } }
        internal UV ToUV(XYZ p) { XYZ v = p.Subtract(Origin); return new UV(v.DotProduct(XVector), v.DotProduct(YVector)); }
    }

    public partial class FaceArray : IEnumerable
    {
        internal List<Face> items = new List<Face>();
        public int Size { get { return items.Count; } }
        public bool IsEmpty { get { return items.Count == 0; } }
        public Face get_Item(int i) { return items[i]; }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
        public FaceArrayIterator ForwardIterator() { return new FaceArrayIterator(items); }
    }
    public partial class FaceArrayIterator : IEnumerator
    {
        List<Face> items; int i = -1;
        internal FaceArrayIterator(List<Face> items) { this.items = items; }
        public object Current { get { return items[i]; } }
        public bool MoveNext() { return ++i < items.Count; }
        public void Reset() { i = -1; }
    }

    public partial class Edge : GeometryObject
    {
        readonly Curve curve;
        internal Edge(Curve curve) { this.curve = curve; }
        public Curve AsCurve() { return curve; }
        /// <summary>
        /// The face argument is ignored here. Revit returns the curve directed along the given
        /// face's loop, so for an edge shared by two faces the direction can differ between them.
        /// </summary>
        public Curve AsCurveFollowingFace(Face face) { return curve; }
        public IList<XYZ> Tessellate() { return curve.Tessellate(); }
        public double ApproximateLength { get { return curve.Length; } }
        public XYZ Evaluate(double param) { return curve.Evaluate(param, true); }
    }
    public partial class EdgeArray : IEnumerable
    {
        internal List<Edge> items = new List<Edge>();
        public int Size { get { return items.Count; } }
        public bool IsEmpty { get { return items.Count == 0; } }
        public Edge get_Item(int i) { return items[i]; }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }
    public partial class EdgeArrayArray : IEnumerable
    {
        internal List<EdgeArray> items = new List<EdgeArray>();
        public int Size { get { return items.Count; } }
        public bool IsEmpty { get { return items.Count == 0; } }
        public EdgeArray get_Item(int i) { return items[i]; }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public partial class Mesh : GeometryObject
    {
        internal List<MeshTriangle> triangles = new List<MeshTriangle>();
        public int NumTriangles { get { return triangles.Count; } }
        public MeshTriangle get_Triangle(int i) { return triangles[i]; }
        public IList<XYZ> Vertices { get { return triangles.SelectMany(t => t.points).Distinct().ToList(); } }
        public ElementId MaterialElementId { get { return ElementId.InvalidElementId; } }
    }
    public partial class MeshTriangle : APIObject
    {
        internal XYZ[] points;
        internal MeshTriangle(XYZ a, XYZ b, XYZ c) { points = new[] { a, b, c }; }
        public XYZ get_Vertex(int i) { return points[i]; }
    }
}
