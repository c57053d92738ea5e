// Stand-in for the Revit API geometry classes (see Types.cs): real vector, curve and transform arithmetic.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class XYZ
    {
        public XYZ() { }
        public XYZ(double x, double y, double z) { X = x; Y = y; Z = z; }
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public double this[int i] { get { return i == 0 ? X : i == 1 ? Y : Z; } }
        public static XYZ Zero { get { return new XYZ(0, 0, 0); } }
        public static XYZ BasisX { get { return new XYZ(1, 0, 0); } }
        public static XYZ BasisY { get { return new XYZ(0, 1, 0); } }
        public static XYZ BasisZ { get { return new XYZ(0, 0, 1); } }
        public XYZ Add(XYZ o) { return new XYZ(X + o.X, Y + o.Y, Z + o.Z); }
        public XYZ Subtract(XYZ o) { return new XYZ(X - o.X, Y - o.Y, Z - o.Z); }
        public XYZ Multiply(double f) { return new XYZ(X * f, Y * f, Z * f); }
        public XYZ Divide(double f) { return new XYZ(X / f, Y / f, Z / f); }
        public XYZ Negate() { return new XYZ(-X, -Y, -Z); }
        public double DotProduct(XYZ o) { return X * o.X + Y * o.Y + Z * o.Z; }
        public XYZ CrossProduct(XYZ o) { return new XYZ(Y * o.Z - Z * o.Y, Z * o.X - X * o.Z, X * o.Y - Y * o.X); }
        public double TripleProduct(XYZ b, XYZ c) { return DotProduct(b.CrossProduct(c)); }
        public double GetLength() { return Math.Sqrt(X * X + Y * Y + Z * Z); }
        public XYZ Normalize() { double l = GetLength(); return l == 0 ? new XYZ(0, 0, 0) : Divide(l); }
        public bool IsZeroLength() { return GetLength() < 1e-9; }
        public bool IsUnitLength() { return Math.Abs(GetLength() - 1) < 1e-9; }
        public double DistanceTo(XYZ o) { return Subtract(o).GetLength(); }
        public double AngleTo(XYZ o)
        {
            double l = GetLength() * o.GetLength();
            if (l == 0) return 0;
            return Math.Acos(Math.Max(-1, Math.Min(1, DotProduct(o) / l)));
        }
        public bool IsAlmostEqualTo(XYZ o) { return IsAlmostEqualTo(o, 1e-9); }
        public bool IsAlmostEqualTo(XYZ o, double tolerance) { return DistanceTo(o) <= tolerance; }
        public static XYZ operator +(XYZ a, XYZ b) { return a.Add(b); }
        public static XYZ operator -(XYZ a, XYZ b) { return a.Subtract(b); }
        public static XYZ operator -(XYZ a) { return a.Negate(); }
        public static XYZ operator *(XYZ a, double f) { return a.Multiply(f); }
        public static XYZ operator *(double f, XYZ a) { return a.Multiply(f); }
        public static XYZ operator /(XYZ a, double f) { return a.Divide(f); }
        public override string ToString() { return "(" + X + ", " + Y + ", " + Z + ")"; }
    }

    public partial class UV
    {
        public UV() { }
        public UV(double u, double v) { U = u; V = v; }
        public double U { get; }
        public double V { get; }
        public static UV Zero { get { return new UV(0, 0); } }
        public static UV BasisU { get { return new UV(1, 0); } }
        public static UV BasisV { get { return new UV(0, 1); } }
        public UV Add(UV o) { return new UV(U + o.U, V + o.V); }
        public UV Subtract(UV o) { return new UV(U - o.U, V - o.V); }
        public UV Multiply(double f) { return new UV(U * f, V * f); }
        public UV Negate() { return new UV(-U, -V); }
        public double DotProduct(UV o) { return U * o.U + V * o.V; }
        public double CrossProduct(UV o) { return U * o.V - V * o.U; }
        public double GetLength() { return Math.Sqrt(U * U + V * V); }
        public UV Normalize() { double l = GetLength(); return l == 0 ? new UV(0, 0) : new UV(U / l, V / l); }
        public double DistanceTo(UV o) { return Subtract(o).GetLength(); }
        public bool IsAlmostEqualTo(UV o) { return DistanceTo(o) <= 1e-9; }
        public bool IsAlmostEqualTo(UV o, double tolerance) { return DistanceTo(o) <= tolerance; }
        public static UV operator +(UV a, UV b) { return a.Add(b); }
        public static UV operator -(UV a, UV b) { return a.Subtract(b); }
        public static UV operator *(UV a, double f) { return a.Multiply(f); }
        public override string ToString() { return "(" + U + ", " + V + ")"; }
    }

    public partial class Transform
    {
        public Transform() : this(XYZ.Zero, XYZ.BasisX, XYZ.BasisY, XYZ.BasisZ) { }
        public Transform(Transform t) : this(t.Origin, t.BasisX, t.BasisY, t.BasisZ) { }
        Transform(XYZ o, XYZ x, XYZ y, XYZ z) { Origin = o; BasisX = x; BasisY = y; BasisZ = z; }
        public XYZ Origin { get; set; }
        public XYZ BasisX { get; set; }
        public XYZ BasisY { get; set; }
        public XYZ BasisZ { get; set; }
        public static Transform Identity { get { return new Transform(); } }
        public bool IsIdentity
        {
            get { return Origin.IsZeroLength() && BasisX.IsAlmostEqualTo(XYZ.BasisX) && BasisY.IsAlmostEqualTo(XYZ.BasisY) && BasisZ.IsAlmostEqualTo(XYZ.BasisZ); }
        }
        public static Transform CreateTranslation(XYZ v) { return new Transform(v, XYZ.BasisX, XYZ.BasisY, XYZ.BasisZ); }
        public static Transform CreateRotation(XYZ axis, double angle) { return CreateRotationAtPoint(axis, angle, XYZ.Zero); }
        public static Transform CreateRotationAtPoint(XYZ axis, double angle, XYZ point)
        {
            XYZ a = axis.Normalize();
            Func<XYZ, XYZ> rot = v => v.Multiply(Math.Cos(angle)).Add(a.CrossProduct(v).Multiply(Math.Sin(angle)))
                .Add(a.Multiply(a.DotProduct(v) * (1 - Math.Cos(angle))));
            Transform t = new Transform(XYZ.Zero, rot(XYZ.BasisX), rot(XYZ.BasisY), rot(XYZ.BasisZ));
            t.Origin = point.Subtract(t.OfVector(point));
            return t;
        }
        public XYZ OfVector(XYZ v) { return BasisX.Multiply(v.X).Add(BasisY.Multiply(v.Y)).Add(BasisZ.Multiply(v.Z)); }
        public XYZ OfPoint(XYZ p) { return Origin.Add(OfVector(p)); }
        public Transform Multiply(Transform r)
        {
            return new Transform(OfPoint(r.Origin), OfVector(r.BasisX), OfVector(r.BasisY), OfVector(r.BasisZ));
        }
        public Transform Inverse
        {
            get
            {
                // rows of the inverse of the 3x3 basis matrix
                XYZ x = BasisX, y = BasisY, z = BasisZ;
                double det = x.TripleProduct(y, z);
                XYZ r0 = y.CrossProduct(z).Divide(det), r1 = z.CrossProduct(x).Divide(det), r2 = x.CrossProduct(y).Divide(det);
                Transform t = new Transform(XYZ.Zero, new XYZ(r0.X, r1.X, r2.X), new XYZ(r0.Y, r1.Y, r2.Y), new XYZ(r0.Z, r1.Z, r2.Z));
                t.Origin = t.OfVector(Origin).Negate();
                return t;
            }
        }
    }

    public abstract partial class APIObject : IDisposable
    {
        public virtual bool IsReadOnly { get { return false; } }
        public void Dispose() { }
    }

    public abstract partial class GeometryObject : APIObject
    {
        public ElementId GraphicsStyleId { get; set; } = ElementId.InvalidElementId;
        public bool Visibility { get; set; } = true;
    }

    public partial class Point : GeometryObject
    {
        public XYZ Coord { get; private set; }
        public static Point Create(XYZ coord) { return new Point { Coord = coord }; }
    }

    public enum SetComparisonResult { Disjoint, Overlap, Subset, Superset, Equal, BothEmpty, LeftEmpty, RightEmpty }

    public partial class IntersectionResult
    {
        public XYZ XYZPoint { get; set; }
        public UV UVPoint { get; set; }
        public double Parameter { get; set; }
        public double Distance { get; set; }
    }

    public partial class IntersectionResultArray : IEnumerable
    {
        internal List<IntersectionResult> items = new List<IntersectionResult>();
        public int Size { get { return items.Count; } }
        public IntersectionResult get_Item(int i) { return items[i]; }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public abstract partial class Curve : GeometryObject
    {
        public abstract XYZ Evaluate(double parameter, bool normalized);
        public abstract double Length { get; }
        public double ApproximateLength { get { return Length; } }
        public bool IsBound { get; protected set; } = true;
        public abstract Curve CreateTransformed(Transform t);
        public Curve get_Transformed(Transform t) { return CreateTransformed(t); }
        public XYZ GetEndPoint(int index) { return Evaluate(index == 0 ? 0 : 1, true); }
        public XYZ get_EndPoint(int index) { return GetEndPoint(index); }
        public abstract Curve CreateReversed();
        public Curve Clone() { return CreateTransformed(Transform.Identity); }
        public virtual IList<XYZ> Tessellate() { return new List<XYZ> { GetEndPoint(0), GetEndPoint(1) }; }
        public Reference Reference { get { return null; } }
        public virtual SetComparisonResult Intersect(Curve curve) { IntersectionResultArray r; return Intersect(curve, out r); }
        public virtual SetComparisonResult Intersect(Curve curve, out IntersectionResultArray resultArray)
        {
            resultArray = new IntersectionResultArray();
            IList<XYZ> a = Tessellate(), b = curve.Tessellate();
            for (int i = 0; i + 1 < a.Count; i++)
                for (int j = 0; j + 1 < b.Count; j++)
                {
                    XYZ p = Line.SegmentIntersection(a[i], a[i + 1], b[j], b[j + 1]);
                    if (p != null && !resultArray.items.Any(r => r.XYZPoint.IsAlmostEqualTo(p, 1e-6)))
                        resultArray.items.Add(new IntersectionResult { XYZPoint = p });
                }
            return resultArray.Size > 0 ? SetComparisonResult.Overlap : SetComparisonResult.Disjoint;
        }
        public virtual IntersectionResult Project(XYZ point)
        {
            IList<XYZ> pts = Tessellate();
            IntersectionResult best = null;
            for (int i = 0; i + 1 < pts.Count; i++)
            {
                XYZ a = pts[i], d = pts[i + 1].Subtract(a);
                double len2 = d.DotProduct(d);
                double t = len2 == 0 ? 0 : Math.Max(0, Math.Min(1, point.Subtract(a).DotProduct(d) / len2));
                XYZ q = a.Add(d.Multiply(t));
                double dist = q.DistanceTo(point);
                if (best == null || dist < best.Distance) best = new IntersectionResult { XYZPoint = q, Distance = dist, Parameter = t };
            }
            return best;
        }
        public double Distance(XYZ point) { return Project(point).Distance; }
    }

    public partial class Line : Curve
    {
        XYZ p0, p1;
        Line(XYZ a, XYZ b, bool bound) { p0 = a; p1 = b; IsBound = bound; }
        public static Line CreateBound(XYZ a, XYZ b) { return new Line(a, b, true); }
        public static Line CreateUnbound(XYZ origin, XYZ direction) { return new Line(origin, origin.Add(direction), false); }
        public XYZ Direction { get { return p1.Subtract(p0).Normalize(); } }
        public XYZ Origin { get { return p0; } }
        public override double Length { get { return p0.DistanceTo(p1); } }
        public override XYZ Evaluate(double parameter, bool normalized)
        {
            double t = normalized ? parameter : parameter / (Length == 0 ? 1 : Length);
            return p0.Add(p1.Subtract(p0).Multiply(t));
        }
        public override Curve CreateTransformed(Transform t) { return new Line(t.OfPoint(p0), t.OfPoint(p1), IsBound); }
        public override Curve CreateReversed() { return new Line(p1, p0, IsBound); }

        // Point where the segments a0-a1 and b0-b1 meet (within 1e-9 ft), or null.
        internal static XYZ SegmentIntersection(XYZ a0, XYZ a1, XYZ b0, XYZ b1)
        {
            XYZ da = a1.Subtract(a0), db = b1.Subtract(b0), w = a0.Subtract(b0);
            double a = da.DotProduct(da), b = da.DotProduct(db), c = db.DotProduct(db), d = da.DotProduct(w), e = db.DotProduct(w);
            double den = a * c - b * b;
            double s, t;
            if (Math.Abs(den) < 1e-12)
            {
                // parallel: overlapping end points count
                foreach (XYZ p in new[] { b0, b1 })
                    if (CreateBound(a0, a1).Project(p).Distance < 1e-9) return p;
                foreach (XYZ p in new[] { a0, a1 })
                    if (CreateBound(b0, b1).Project(p).Distance < 1e-9) return p;
                return null;
            }
            s = (b * e - c * d) / den;
            t = (a * e - b * d) / den;
            if (s < -1e-9 || s > 1 + 1e-9 || t < -1e-9 || t > 1 + 1e-9) return null;
            XYZ pa = a0.Add(da.Multiply(s)), pb = b0.Add(db.Multiply(t));
            return pa.DistanceTo(pb) < 1e-9 ? pa : null;
        }
    }

    public partial class Arc : Curve
    {
        public XYZ Center { get; private set; }
        public double Radius { get; private set; }
        public XYZ XDirection { get; private set; }
        public XYZ YDirection { get; private set; }
        public XYZ Normal { get { return XDirection.CrossProduct(YDirection); } }
        double a0, a1;
        public static Arc Create(XYZ center, double radius, double startAngle, double endAngle, XYZ xAxis, XYZ yAxis)
        {
            return new Arc { Center = center, Radius = radius, a0 = startAngle, a1 = endAngle, XDirection = xAxis.Normalize(), YDirection = yAxis.Normalize() };
        }
        // Arc through three points: start, end and a point on the arc.
        public static Arc Create(XYZ end0, XYZ end1, XYZ pointOnArc)
        {
            XYZ a = end0, b = pointOnArc, c = end1;
            XYZ ab = b.Subtract(a), ac = c.Subtract(a), n = ab.CrossProduct(ac);
            double n2 = n.DotProduct(n);
            XYZ center = a.Add(n.CrossProduct(ab).Multiply(ac.DotProduct(ac)).Add(ac.CrossProduct(n).Multiply(ab.DotProduct(ab))).Divide(2 * n2));
            XYZ x = a.Subtract(center).Normalize(), nz = n.Normalize(), y = nz.CrossProduct(x);
            Func<XYZ, double> ang = p => { XYZ v = p.Subtract(center); double t = Math.Atan2(v.DotProduct(y), v.DotProduct(x)); return t < 0 ? t + 2 * Math.PI : t; };
            return Create(center, a.DistanceTo(center), 0, ang(c), x, y);
        }
        public override double Length { get { return Math.Abs(a1 - a0) * Radius; } }
        public override XYZ Evaluate(double parameter, bool normalized)
        {
            double t = normalized ? a0 + (a1 - a0) * parameter : parameter;
            return Center.Add(XDirection.Multiply(Radius * Math.Cos(t))).Add(YDirection.Multiply(Radius * Math.Sin(t)));
        }
        public override Curve CreateTransformed(Transform t)
        {
            return new Arc { Center = t.OfPoint(Center), Radius = Radius, a0 = a0, a1 = a1, XDirection = t.OfVector(XDirection), YDirection = t.OfVector(YDirection) };
        }
        public override Curve CreateReversed()
        {
            return new Arc { Center = Center, Radius = Radius, a0 = -a1, a1 = -a0, XDirection = XDirection, YDirection = YDirection.Negate() };
        }
        public override IList<XYZ> Tessellate()
        {
            int n = Math.Max(2, (int)Math.Ceiling(Math.Abs(a1 - a0) / (Math.PI / 18)));
            return Enumerable.Range(0, n + 1).Select(i => Evaluate((double)i / n, true)).ToList();
        }
    }

    public partial class Ellipse : Curve
    {
        public XYZ Center { get; private set; }
        public double RadiusX { get; private set; }
        public double RadiusY { get; private set; }
        public XYZ XDirection { get; private set; }
        public XYZ YDirection { get; private set; }
        double a0, a1;
        public static Ellipse CreateCurve(XYZ center, double xRadius, double yRadius, XYZ xAxis, XYZ yAxis, double startParameter, double endParameter)
        {
            return new Ellipse { Center = center, RadiusX = xRadius, RadiusY = yRadius, XDirection = xAxis, YDirection = yAxis, a0 = startParameter, a1 = endParameter };
        }
        public override XYZ Evaluate(double parameter, bool normalized)
        {
            double t = normalized ? a0 + (a1 - a0) * parameter : parameter;
            return Center.Add(XDirection.Multiply(RadiusX * Math.Cos(t))).Add(YDirection.Multiply(RadiusY * Math.Sin(t)));
        }
        public override IList<XYZ> Tessellate()
        {
            int n = 36;
            return Enumerable.Range(0, n + 1).Select(i => Evaluate((double)i / n, true)).ToList();
        }
        public override double Length
        {
            get { IList<XYZ> p = Tessellate(); double l = 0; for (int i = 1; i < p.Count; i++) l += p[i].DistanceTo(p[i - 1]); return l; }
        }
        public override Curve CreateTransformed(Transform t)
        {
            return new Ellipse { Center = t.OfPoint(Center), RadiusX = RadiusX, RadiusY = RadiusY, XDirection = t.OfVector(XDirection), YDirection = t.OfVector(YDirection), a0 = a0, a1 = a1 };
        }
        public override Curve CreateReversed()
        {
            return new Ellipse { Center = Center, RadiusX = RadiusX, RadiusY = RadiusY, XDirection = XDirection, YDirection = YDirection.Negate(), a0 = -a1, a1 = -a0 };
        }
    }

    public partial class CurveArray : IEnumerable
    {
        internal List<Curve> items = new List<Curve>();
        public int Size { get { return items.Count; } }
        public bool IsEmpty { get { return items.Count == 0; } }
        public void Append(Curve c) { items.Add(c); }
        public void Insert(Curve c, int index) { items.Insert(index, c); }
        public void Clear() { items.Clear(); }
        public Curve get_Item(int i) { return items[i]; }
        public void set_Item(int i, Curve c) { items[i] = c; }
        [System.Runtime.CompilerServices.IndexerName("Items")] public Curve this[int i] { get { return items[i]; } set { items[i] = value; } }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
        public CurveArrayIterator ForwardIterator() { return new CurveArrayIterator(items); }
    }

    public partial class CurveArrayIterator : IEnumerator
    {
        List<Curve> items; int i = -1;
        internal CurveArrayIterator(List<Curve> items) { this.items = items; }
        public object Current { get { return items[i]; } }
        public bool MoveNext() { return ++i < items.Count; }
        public void Reset() { i = -1; }
    }

    public partial class CurveArrArray : IEnumerable
    {
        internal List<CurveArray> items = new List<CurveArray>();
        public int Size { get { return items.Count; } }
        public bool IsEmpty { get { return items.Count == 0; } }
        public void Append(CurveArray c) { items.Add(c); }
        public void Clear() { items.Clear(); }
        public CurveArray get_Item(int i) { return items[i]; }
        [System.Runtime.CompilerServices.IndexerName("Items")] public CurveArray this[int i] { get { return items[i]; } set { items[i] = value; } }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public partial class CurveLoop : IEnumerable<Curve>
    {
        List<Curve> items = new List<Curve>();
        public static CurveLoop Create(IList<Curve> curves) { CurveLoop l = new CurveLoop(); l.items.AddRange(curves); return l; }
        public void Append(Curve c) { items.Add(c); }
        public int NumberOfCurves() { return items.Count; }
        public double GetExactLength() { return items.Sum(c => c.Length); }
        public bool IsOpen() { return items.Count == 0 || !items[0].GetEndPoint(0).IsAlmostEqualTo(items[items.Count - 1].GetEndPoint(1), 1e-6); }
        public IEnumerator<Curve> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
    }

    public partial class Plane : GeometryObject
    {
        public XYZ Origin { get; private set; }
        public XYZ Normal { get; private set; }
        public XYZ XVec { get; private set; }
        public XYZ YVec { get; private set; }
        public static Plane CreateByNormalAndOrigin(XYZ normal, XYZ origin)
        {
            XYZ n = normal.Normalize();
            XYZ x = Math.Abs(n.Z) > 0.9 ? XYZ.BasisX : XYZ.BasisZ.CrossProduct(n).Normalize();
            if (Math.Abs(n.Z) > 0.9) x = n.Z > 0 ? XYZ.BasisX : XYZ.BasisX.Negate();
            return new Plane { Origin = origin, Normal = n, XVec = x, YVec = n.CrossProduct(x) };
        }
        public static Plane CreateByOriginAndBasis(XYZ origin, XYZ basisX, XYZ basisY)
        {
            return new Plane { Origin = origin, XVec = basisX.Normalize(), YVec = basisY.Normalize(), Normal = basisX.CrossProduct(basisY).Normalize() };
        }
        public static Plane CreateByThreePoints(XYZ a, XYZ b, XYZ c)
        {
            return CreateByOriginAndBasis(a, b.Subtract(a), b.Subtract(a).CrossProduct(c.Subtract(a)).CrossProduct(b.Subtract(a)).Negate());
        }
        public void Project(XYZ point, out UV uv, out double distance)
        {
            XYZ v = point.Subtract(Origin);
            uv = new UV(v.DotProduct(XVec), v.DotProduct(YVec));
            distance = Math.Abs(v.DotProduct(Normal));
        }
    }

    public partial class BoundingBoxXYZ : APIObject
    {
        public XYZ Min { get; set; } = XYZ.Zero;
        public XYZ Max { get; set; } = XYZ.Zero;
        public Transform Transform { get; set; } = Transform.Identity;
        public bool Enabled { get; set; } = true;
        public XYZ get_Bounds(int i) { return i == 0 ? Min : Max; }
    }

    public partial class BoundingBoxUV : APIObject
    {
        public BoundingBoxUV(double minU, double minV, double maxU, double maxV) { Min = new UV(minU, minV); Max = new UV(maxU, maxV); }
        public UV Min { get; set; }
        public UV Max { get; set; }
    }

    public partial class Outline
    {
        public Outline(XYZ minimumPoint, XYZ maximumPoint) { MinimumPoint = minimumPoint; MaximumPoint = maximumPoint; }
        public XYZ MinimumPoint { get; set; }
        public XYZ MaximumPoint { get; set; }
        public bool Contains(XYZ p, double tolerance)
        {
            return p.X >= MinimumPoint.X - tolerance && p.Y >= MinimumPoint.Y - tolerance && p.Z >= MinimumPoint.Z - tolerance
                && p.X <= MaximumPoint.X + tolerance && p.Y <= MaximumPoint.Y + tolerance && p.Z <= MaximumPoint.Z + tolerance;
        }
        public bool Intersects(Outline o, double tolerance)
        {
            return MinimumPoint.X <= o.MaximumPoint.X + tolerance && o.MinimumPoint.X <= MaximumPoint.X + tolerance
                && MinimumPoint.Y <= o.MaximumPoint.Y + tolerance && o.MinimumPoint.Y <= MaximumPoint.Y + tolerance
                && MinimumPoint.Z <= o.MaximumPoint.Z + tolerance && o.MinimumPoint.Z <= MaximumPoint.Z + tolerance;
        }
    }
}
