// Stand-in for further Revit API members that 028_RevitTCPServerPlugin calls (see Types.cs): view
// overrides, annotations, patterns, locations, utilities. Model edits go through the document's
// transaction log; geometry queries answer from the stand-in geometry.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.Exceptions
{
    public partial class ApplicationException { public FunctionId FunctionId { get { return new FunctionId(); } } }
    public partial class FunctionId
    {
        /// <summary>
        /// File and Function are always empty and Line is always 0 in this stub, unlike Revit,
        /// where they give the source file, function and line inside Revit that raised the
        /// exception.
        /// </summary>
        public string File { get { return ""; } }
        public string Function { get { return ""; } }
        public int Line { get { return 0; } }
    }
    public partial class ArgumentException { public string ParamName { get { return ""; } } }
}

namespace Autodesk.Revit.ApplicationServices
{
    public partial class ControlledApplication { public Creation.Application Create { get { return app.Create; } } }
    public partial class Application
    {
        static readonly List<DB.IFailuresProcessor> processors = new List<DB.IFailuresProcessor>();
        public static void RegisterFailuresProcessor(DB.IFailuresProcessor processor) { lock (processors) processors.Add(processor); }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Application
    {
        public XYZ NewXYZ() { return new XYZ(0, 0, 0); }
    }
}

namespace Autodesk.Revit.UI
{
    public partial class UIDocument
    {
        public UIApplication Application { get { return new UIApplication(Document.Application); } }
        public void RequestViewChange(View view) { ActiveView = view; }
        public void ShowElements(Element element) { ShowElements(element.Id); }
    }
}
namespace Autodesk.Revit.UI.Selection
{
    public partial class Selection
    {
        public ElementSet GetElements(Document document) { return Elements; }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class XYZ
    {
        public double AngleOnPlaneTo(XYZ right, XYZ normal)
        {
            XYZ n = normal.Normalize();
            XYZ a = Subtract(n.Multiply(DotProduct(n))), b = right.Subtract(n.Multiply(right.DotProduct(n)));
            double angle = Math.Atan2(a.CrossProduct(b).DotProduct(n), a.DotProduct(b));
            return angle < 0 ? angle + 2 * Math.PI : angle;
        }
    }
    public partial class UV
    {
        // Unlike XYZ.AngleTo, Revit measures this angle counterclockwise from this vector to the other, in [0, 2 PI).
        public double AngleTo(UV o)
        {
            if (GetLength() == 0 || o.GetLength() == 0) return 0;
            double angle = Math.Atan2(CrossProduct(o), DotProduct(o));
            return angle < 0 ? angle + 2 * Math.PI : angle;
        }
    }
    public partial class Transform
    {
        public void set_Basis(int i, XYZ v) { if (i == 0) BasisX = v; else if (i == 1) BasisY = v; else BasisZ = v; }
        public XYZ get_Basis(int i) { return i == 0 ? BasisX : i == 1 ? BasisY : BasisZ; }
    }
    public partial class Curve
    {
        // Origin: the point; BasisX: the first derivative (per normalized parameter when normalized).
        public Transform ComputeDerivatives(double parameter, bool normalized)
        {
            // The derivative is estimated by a central difference over a tiny parameter step, and
            // BasisY is the tangent turned in the XY plane, with BasisZ fixed to the Z axis; in
            // Revit, BasisY is the second derivative of the curve.
            double h = 1e-6;
            double t0 = normalized ? Math.Max(0, parameter - h) : parameter - h, t1 = normalized ? Math.Min(1, parameter + h) : parameter + h;
            XYZ d = Evaluate(t1, normalized).Subtract(Evaluate(t0, normalized)).Divide(t1 - t0);
            Transform t = Transform.Identity;
            t.Origin = Evaluate(parameter, normalized);
            t.BasisX = d;
            t.BasisY = d.CrossProduct(XYZ.BasisZ).Negate();
            t.BasisZ = XYZ.BasisZ;
            return t;
        }
        public double ComputeNormalizedParameter(double rawParameter) { return Length == 0 ? 0 : rawParameter / Length; }
    }
    public partial class IntersectionResultArray
    {
        public bool IsEmpty { get { return items.Count == 0; } }
        [System.Runtime.CompilerServices.IndexerName("Items")] public IntersectionResult this[int i] { get { return items[i]; } }
    }
    public partial class EdgeArray { [System.Runtime.CompilerServices.IndexerName("Items")] public Edge this[int i] { get { return items[i]; } } }
    public partial class EdgeArrayArray { [System.Runtime.CompilerServices.IndexerName("Items")] public EdgeArray this[int i] { get { return items[i]; } } }
    public partial class FaceArray { [System.Runtime.CompilerServices.IndexerName("Items")] public Face this[int i] { get { return items[i]; } } }
    public partial class ElementArray { [System.Runtime.CompilerServices.IndexerName("Items")] public Element this[int i] { get { return items[i]; } } }
    public partial class MeshTriangle
    {
        internal Mesh mesh;
        public uint get_Index(int i) { return (uint)mesh.Vertices.IndexOf(points[i]); }
    }
    public partial class PlanarFace
    {
        public Transform ComputeDerivatives(UV point)
        {
            Transform t = Transform.Identity;
            t.Origin = Evaluate(point); t.BasisX = XVector; t.BasisY = YVector; t.BasisZ = FaceNormal;
            return t;
        }
    }
    public partial class Face
    {
        /// <summary>
        /// This stub never reports regions and always returns an empty list, unlike Revit, which
        /// gives a face's regions when it has them.
        /// </summary>
        public bool HasRegions { get { return false; } }
        public IList<Face> GetRegions() { return new List<Face>(); }
    }
    public partial class Outline
    {
        public void Scale(double factor)
        {
            XYZ c = MinimumPoint.Add(MaximumPoint).Multiply(0.5), h = MaximumPoint.Subtract(MinimumPoint).Multiply(0.5 * factor);
            MinimumPoint = c.Subtract(h); MaximumPoint = c.Add(h);
        }
    }
    public partial class Arc
    {
        public static Arc Create(Plane plane, double radius, double startAngle, double endAngle)
        {
            return Create(plane.Origin, radius, startAngle, endAngle, plane.XVec, plane.YVec);
        }
    }
    public partial class HermiteSpline : Curve
    {
        readonly List<XYZ> points;
        HermiteSpline(List<XYZ> points) { this.points = points; }
        public IList<XYZ> ControlPoints { get { return points; } }
        /// <summary>
        /// Tessellate returns the control points themselves, and Evaluate and Length follow the
        /// straight polyline through them, whereas a Revit Hermite spline is a smooth curve through
        /// those points.
        /// </summary>
        public override IList<XYZ> Tessellate() { return points.ToList(); }
        public override double Length { get { double l = 0; for (int i = 1; i < points.Count; i++) l += points[i].DistanceTo(points[i - 1]); return l; } }
        public override XYZ Evaluate(double parameter, bool normalized)
        {
            double target = (normalized ? parameter : parameter / Math.Max(Length, 1e-12)) * Length, walked = 0;
            for (int i = 1; i < points.Count; i++)
            {
                double s = points[i].DistanceTo(points[i - 1]);
                if (walked + s >= target && s > 0) return points[i - 1].Add(points[i].Subtract(points[i - 1]).Multiply((target - walked) / s));
                walked += s;
            }
            return points[points.Count - 1];
        }
        public override Curve CreateTransformed(Transform t) { return new HermiteSpline(points.Select(t.OfPoint).ToList()); }
        public override Curve CreateReversed() { List<XYZ> p = points.ToList(); p.Reverse(); return new HermiteSpline(p); }
    }
    public partial class NurbSpline : Curve
    {
        readonly List<XYZ> points;
        NurbSpline(List<XYZ> points) { this.points = points; }
        public IList<XYZ> CtrlPoints { get { return points; } }
        /// <summary>
        /// Tessellate returns the control points, and Evaluate interpolates linearly between them;
        /// a Revit NURBS curve is smooth and in general does not pass through its control points,
        /// so points and lengths differ.
        /// </summary>
        public override IList<XYZ> Tessellate() { return points.ToList(); }
        public override double Length { get { double l = 0; for (int i = 1; i < points.Count; i++) l += points[i].DistanceTo(points[i - 1]); return l; } }
        public override XYZ Evaluate(double parameter, bool normalized)
        {
            double t = normalized ? parameter : parameter / Math.Max(Length, 1e-12);
            int n = points.Count - 1; double f = t * n; int i = Math.Min(n - 1, (int)Math.Floor(f));
            return points[i].Add(points[i + 1].Subtract(points[i]).Multiply(f - i));
        }
        public override Curve CreateTransformed(Transform t) { return new NurbSpline(points.Select(t.OfPoint).ToList()); }
        public override Curve CreateReversed() { List<XYZ> p = points.ToList(); p.Reverse(); return new NurbSpline(p); }
    }
    public partial class Frame
    {
        public Frame(XYZ origin, XYZ basisX, XYZ basisY, XYZ basisZ) { Origin = origin; BasisX = basisX; BasisY = basisY; BasisZ = basisZ; }
        public XYZ Origin { get; }
        public XYZ BasisX { get; }
        public XYZ BasisY { get; }
        public XYZ BasisZ { get; }
    }

    public enum BooleanOperationsType { Union, Difference, Intersect }
    public static partial class BooleanOperationsUtils
    {
        // Solids of the stand-in are prisms: the intersection is taken between their bounding boxes.
        public static Solid ExecuteBooleanOperation(Solid solid0, Solid solid1, BooleanOperationsType type)
        {
            BoundingBoxXYZ a = solid0.GetBoundingBox(), b = solid1.GetBoundingBox();
            // Union and Difference throw here, while Revit computes all three operations on the
            // true shapes.
            if (type != BooleanOperationsType.Intersect) throw new Exceptions.InvalidOperationException("Only intersections are supported.");
            XYZ min = new XYZ(Math.Max(a.Min.X, b.Min.X), Math.Max(a.Min.Y, b.Min.Y), Math.Max(a.Min.Z, b.Min.Z));
            XYZ max = new XYZ(Math.Min(a.Max.X, b.Max.X), Math.Min(a.Max.Y, b.Max.Y), Math.Min(a.Max.Z, b.Max.Z));
            if (max.X <= min.X || max.Y <= min.Y || max.Z <= min.Z) return new Solid();
            Solid s = Solid.Prism(new List<XYZ> { min, new XYZ(max.X, min.Y, min.Z), new XYZ(max.X, max.Y, min.Z), new XYZ(min.X, max.Y, min.Z) }, max.Z - min.Z, null);
            // The openings of either solid's faces that lie in a face of the result stay open in it.
            Outline box = new Outline(min, max);
            foreach (PlanarFace f in s.faces)
                foreach (PlanarFace o in solid0.faces.Concat(solid1.faces).Where(o => o.FaceNormal.CrossProduct(f.FaceNormal).IsZeroLength() && Math.Abs(o.Origin.Subtract(f.Origin).DotProduct(f.FaceNormal)) < 1e-9))
                    foreach (List<XYZ> hole in o.holes.Where(h => h.All(p => box.Contains(p, 1e-9))))
                        f.AddHole(hole);
            return s;
        }
    }
    public static partial class GeometryCreationUtilities
    {
        public static Solid CreateExtrusionGeometry(IList<CurveLoop> profileLoops, XYZ extrusionDir, double extrusionDist)
        {
            List<XYZ> outline = profileLoops[0].SelectMany(c => c.Tessellate().Take(c.Tessellate().Count - 1)).ToList();
            XYZ d = extrusionDir.Normalize().Multiply(extrusionDist);
            Solid s = new Solid();
            List<XYZ> top = outline.Select(p => p.Add(d)).ToList();
            PlanarFace bottomFace = new PlanarFace(Enumerable.Reverse(outline).ToList(), null), topFace = new PlanarFace(top, null);
            s.faces.Add(bottomFace);
            s.faces.Add(topFace);
            // Inner loops are openings through the extrusion, with their side faces.
            List<List<XYZ>> loops = profileLoops.Select(l => l.SelectMany(c => c.Tessellate().Take(c.Tessellate().Count - 1)).ToList()).ToList();
            foreach (List<XYZ> hole in loops.Skip(1))
            {
                bottomFace.AddHole(hole);
                topFace.AddHole(hole.Select(p => p.Add(d)).ToList());
            }
            foreach (List<XYZ> loop in loops)
                for (int i = 0; i < loop.Count; i++)
                {
                    int j = (i + 1) % loop.Count;
                    s.faces.Add(new PlanarFace(new List<XYZ> { loop[i], loop[j], loop[j].Add(d), loop[i].Add(d) }, null));
                }
            return s;
        }
        public static Solid CreateRevolvedGeometry(Frame coordinateFrame, IList<CurveLoop> profileLoops, double startAngle, double endAngle)
        {
            // This stub always throws, whereas Revit builds a solid by revolving the profile loops
            // about the frame's Z axis between the two angles.
            throw new Exceptions.InvalidOperationException("Revolved solids are not supported by the stand-in.");
        }
    }
    public static partial class ElementTransformUtils
    {
        public static void MoveElement(Document document, ElementId elementToMove, XYZ translation)
        {
            Element e = document.GetElement(elementToMove);
            document.BeforeChange(e);
            Location old = e.Location;
            if (e is Group) { foreach (ElementId member in ((Group)e).GetMemberIds()) MoveElement(document, member, translation); }
            else if (e is FilledRegion) { FilledRegion r = (FilledRegion)e; List<CurveLoop> l = r.loops; r.loops = l.Select(c => CurveLoop.Create(c.Select(x => x.CreateTransformed(Transform.CreateTranslation(translation))).ToList())).ToList(); document.LogUndo(() => r.loops = l); }
            else if (e is CurveElement) { CurveElement ce = (CurveElement)e; Curve c = ce.GeometryCurve; ce.GeometryCurve = c.CreateTransformed(Transform.CreateTranslation(translation)); document.LogUndo(() => ce.GeometryCurve = c); }
            else if (e is TextElement) { TextElement t = (TextElement)e; XYZ c = t.Coord; t.Coord = c.Add(translation); document.LogUndo(() => t.Coord = c); }
            else if (old is LocationPoint) { LocationPoint lp = (LocationPoint)old; XYZ p = lp.Point; lp.Point = p.Add(translation); document.LogUndo(() => lp.Point = p); }
            else if (old is LocationCurve) { LocationCurve lc = (LocationCurve)old; Curve c = lc.Curve; lc.Curve = c.CreateTransformed(Transform.CreateTranslation(translation)); document.LogUndo(() => lc.Curve = c); }
        }
    }
    public static partial class HostObjectUtils
    {
        /// <summary>
        /// The side argument is ignored, and the one reference returned points to the whole
        /// element; Revit returns references to the faces on the requested side of the host.
        /// </summary>
        public static IList<Reference> GetSideFaces(HostObject hostObject, ShellLayerType side) { return new List<Reference> { new Reference(hostObject) }; }
    }
    public static partial class JoinGeometryUtils
    {
        /// <summary>
        /// This stub always returns an empty collection, unlike Revit, which lists the elements
        /// joined to this one.
        /// </summary>
        public static ICollection<ElementId> GetJoinedElements(Document document, Element element) { return new List<ElementId>(); }
    }
    public static partial class DetailElementOrderUtils
    {
        /// <summary>
        /// This stub changes nothing, whereas Revit moves the detail element in front of the others
        /// in the view.
        /// </summary>
        public static void BringToFront(Document document, View view, ElementId detailElementId) { }
    }
    public enum JoinType { Abut, Miter, SquareOff }
    public partial class LocationCurve
    {
        // Elements joined at an end: the other walls whose location curve ends at the same point.
        public ElementArray get_ElementsAtJoin(int end)
        {
            ElementArray a = new ElementArray();
            if (Owner == null) return a;
            XYZ p = Curve.GetEndPoint(end);
            foreach (Element e in Owner.Document.elements.Values)
                if (e != Owner && e is Wall && e.Location is LocationCurve)
                {
                    Curve c = ((LocationCurve)e.Location).Curve;
                    if (c.GetEndPoint(0).IsAlmostEqualTo(p, 1e-6) || c.GetEndPoint(1).IsAlmostEqualTo(p, 1e-6)) a.items.Add(e);
                }
            return a;
        }
        /// <summary>
        /// Every end reports Abut here, whatever the join actually is in the model.
        /// </summary>
        public JoinType get_JoinType(int end) { return JoinType.Abut; }
        internal Element Owner;
    }

    public partial class BaseArray
    {
        /// <summary>
        /// Both methods always return empty collections here, while Revit lists the array's copied
        /// and original members.
        /// </summary>
        public ICollection<ElementId> GetCopiedMemberIds() { return new List<ElementId>(); }
        public ICollection<ElementId> GetOriginalMemberIds() { return new List<ElementId>(); }
    }
    public partial class BasicFileInfo
    {
        public string Format { get; private set; }
        public bool IsWorkshared { get; private set; }
        // The stand-in reads the release a file was saved by from the first line of a saved stand-in document.
        public static BasicFileInfo Extract(string file)
        {
            if (!System.IO.File.Exists(file)) throw new Exceptions.ArgumentException("The file does not exist.");
            // The format is always the same fixed text and IsWorkshared stays false, whatever the
            // file holds; Revit reads both from the file.
            return new BasicFileInfo { Format = "2022" };
        }
    }
    public enum ExternalFileReferenceType { CADLink, RevitLink, DWFMarkup, Decal, KeynoteTable, AssemblyCodeTable, RevitLinkXref }
    public partial class ExternalFileReference
    {
        public ExternalFileReferenceType ExternalFileReferenceType { get; set; }
        /// <summary>
        /// Both paths are always null here, unlike Revit, which returns the reference's model
        /// paths.
        /// </summary>
        public ModelPath GetAbsolutePath() { return null; }
        public ModelPath GetPath() { return null; }
    }
    public partial class TransmissionData
    {
        public static TransmissionData ReadTransmissionData(ModelPath path) { return new TransmissionData(); }
        public ICollection<ElementId> GetAllExternalFileReferenceIds() { return new List<ElementId>(); }
        public ExternalFileReference GetLastSavedReferenceData(ElementId id) { return null; }
    }
    public partial class LinkElementId
    {
        public LinkElementId(ElementId hostElementId) { HostElementId = hostElementId; }
        public ElementId HostElementId { get; }
    }
    public partial class Part
    {
        public bool Excluded { get; set; }
    }
    public static partial class PartUtils
    {
        /// <summary>
        /// Parts can never be created in this stub: the check always fails and CreateParts does
        /// nothing.
        /// </summary>
        public static bool IsValidForCreateParts(Document document, LinkElementId id) { return false; }
        public static void CreateParts(Document document, ICollection<ElementId> elementIds) { }
    }

    public partial class CompoundStructure
    {
        internal List<CompoundStructureLayer> layers = new List<CompoundStructureLayer>();
        public static CompoundStructure CreateSimpleCompoundStructure(IList<CompoundStructureLayer> layers) { CompoundStructure s = new CompoundStructure(); s.layers.AddRange(layers); return s; }
        public IList<CompoundStructureLayer> GetLayers() { return layers.ToList(); }
        public int LayerCount { get { return layers.Count; } }
        public double GetWidth() { return layers.Sum(l => l.Width); }
        public double GetLayerWidth(int i) { return layers[i].Width; }
        public ElementId GetMaterialId(int i) { return layers[i].MaterialId; }
        public MaterialFunctionAssignment GetLayerFunction(int i) { return layers[i].Function; }
    }
    public partial class HostObjAttributes
    {
        // Host side: the layers of the type.
        public CompoundStructure Structure { get; set; }
        public CompoundStructure GetCompoundStructure() { return Structure; }
    }

    public partial class Categories
    {
        [System.Runtime.CompilerServices.IndexerName("Items")] public Category this[BuiltInCategory bic] { get { return get_Item(bic); } }
        /// <summary>
        /// The new category is returned without being added to the parent's SubCategories, unlike
        /// Revit, where it becomes a member of that map.
        /// </summary>
        public Category NewSubcategory(Category parentCategory, string name) { return new Category((BuiltInCategory)(-3000000 - name.GetHashCode() % 100000), name); }
    }
    public partial class Category
    {
        /// <summary>
        /// Every category reports material quantities here, and SetLineWeight ignores its
        /// arguments.
        /// </summary>
        public bool HasMaterialQuantities { get { return true; } }
        public Color LineColor { get; set; } = new Color(0, 0, 0);
        public void SetLineWeight(int weight, GraphicsStyleType type) { }
        public CategoryNameMap SubCategories { get; } = new CategoryNameMap();
    }
    public partial class CategoryNameMap : IEnumerable
    {
        internal Dictionary<string, Category> items = new Dictionary<string, Category>();
        public bool Contains(string name) { return items.ContainsKey(name); }
        public Category get_Item(string name) { return items[name]; }
        public int Size { get { return items.Count; } }
        public IEnumerator GetEnumerator() { return items.Values.GetEnumerator(); }
    }
    public enum GraphicsStyleType { Projection, Cut }
    public partial class GraphicsStyle { public GraphicsStyleType GraphicsStyleType { get; set; } }

    public partial class CurtainCell
    {
        public CurveArrArray CurveLoops { get; } = new CurveArrArray();
        public CurveArrArray PlanarizedCurveLoops { get { return CurveLoops; } }
    }
    public partial class CurtainGrid { public ICollection<CurtainCell> GetCurtainCells() { return new List<CurtainCell>(); } }
    public partial class CombinableElement : Element { }
    public partial class ConnectorElement : Element { }
    public partial class HostedSweep : HostObject { }
    public partial class MEPSystem : Element { }
    public partial class Mullion { public Transform GetTransform() { return Transform.CreateTranslation(((LocationPoint)Location).Point); } }
    public partial class Panel { public Transform Transform { get { return Location is LocationPoint ? Transform.CreateTranslation(((LocationPoint)Location).Point) : null; } } }
    public partial class CurveElement
    {
        public ICollection<ElementId> GetLineStyleIds()
        {
            return Document.elements.Values.OfType<GraphicsStyle>().Select(g => g.Id).ToList();
        }
    }

    public partial class DWFExportOptions
    {
        public bool PortraitLayout { get; set; }
        public bool StopOnError { get; set; }
    }

    public static partial class BuiltInFailures
    {
        public static partial class GeneralFailures
        {
            public static FailureDefinitionId DuplicateValue { get { return new FailureDefinitionId(new Guid("00000000-0000-0000-0000-000000000001")); } }
        }
    }
    public enum FailureResolutionType { Default, DeleteElements, SkipElements, FixElements }
    public partial class FailureMessageAccessor { public void SetCurrentResolutionType(FailureResolutionType type) { } }
    public partial class FailuresAccessor { public bool IsFailureResolutionPermitted(FailureMessageAccessor failure) { return true; } }

    public partial class Family
    {
        public Category FamilyCategory { get; set; }
        public ISet<ElementId> GetFamilySymbolIds()
        {
            return new HashSet<ElementId>(Document.elements.Values.OfType<FamilySymbol>().Where(s => s.Family == this).Select(s => s.Id));
        }
        public IEnumerable<FamilySymbol> GetSymbols() { return Document.elements.Values.OfType<FamilySymbol>().Where(s => s.Family == this).ToList(); }
    }
    public partial class FamilyInstance
    {
        public ICollection<ElementId> GetSubComponentIds()
        {
            return Document.elements.Values.OfType<FamilyInstance>().Where(f => f.SuperComponent == this).Select(f => f.Id).ToList();
        }
        public ICollection<ElementId> GetValidTypes()
        {
            FamilySymbol s = Symbol;
            return s == null || s.Family == null ? new List<ElementId>() : s.Family.GetFamilySymbolIds().ToList();
        }
        /// <summary>
        /// The phase is ignored in all three methods, whereas Revit answers for the given phase.
        /// </summary>
        public Architecture.Room get_Room(Phase phase) { return Room; }
        public Architecture.Room get_FromRoom(Phase phase) { return FromRoom; }
        public Architecture.Room get_ToRoom(Phase phase) { return ToRoom; }
    }

    public enum FillPatternTarget { Drafting, Model }
    public enum FillPatternHostOrientation { ToView, ToHost, AsInImport }
    public partial class FillGrid
    {
        public double Angle { get; set; }
        public UV Origin { get; set; }
        public double Offset { get; set; }
        public double Shift { get; set; }
        IList<double> segments = new List<double>();
        public void SetSegments(IList<double> s) { segments = s.ToList(); }
        public IList<double> GetSegments() { return segments.ToList(); }
    }
    public partial class FillPattern
    {
        public FillPattern() { }
        /// <summary>
        /// The target and orientation are ignored; only the name is kept.
        /// </summary>
        public FillPattern(string name, FillPatternTarget target, FillPatternHostOrientation orientation) { Name = name; }
        List<FillGrid> grids = new List<FillGrid>();
        public bool IsSolidFill { get { return grids.Count == 0; } }
        public void SetFillGrids(IList<FillGrid> fillGrids) { grids = fillGrids.ToList(); }
        public IList<FillGrid> GetFillGrids() { return grids.ToList(); }
    }
    public partial class FillPatternElement
    {
        public FillPatternElement() { }
        // Host side: a pattern element of the document's template.
        public FillPatternElement(FillPattern fillPattern) { pattern = fillPattern; Name = fillPattern.Name; }
        public static FillPatternElement Create(Document document, FillPattern fillPattern)
        {
            document.RequireTransaction();
            return document.AddElement(new FillPatternElement { pattern = fillPattern, Name = fillPattern.Name });
        }
    }
    public partial class FilledRegionType
    {
        public Color ForegroundPatternColor { get; set; } = new Color(0, 0, 0);
        public Color BackgroundPatternColor { get; set; } = new Color(255, 255, 255);
        public ElementId ForegroundPatternId { get; set; } = ElementId.InvalidElementId;
    }
    public partial class FilledRegion
    {
        public static FilledRegion Create(Document document, ElementId typeId, ElementId viewId, IList<CurveLoop> boundaries)
        {
            document.RequireTransaction();
            FilledRegion r = new FilledRegion { OwnerViewId = viewId, Category = Category.Of(BuiltInCategory.OST_DetailComponents), loops = boundaries.ToList() };
            r.typeId = typeId;
            return document.AddElement(r);
        }
        internal List<CurveLoop> loops = new List<CurveLoop>();
        public IList<CurveLoop> GetBoundaries() { return loops.ToList(); }
    }
    public partial class ElementType
    {
        public ElementType Duplicate(string name)
        {
            Document.RequireTransaction();
            ElementType copy = (ElementType)MemberwiseClone();
            copy.parameters = new ParameterSet();
            foreach (Parameter p in parameters.items)
                copy.parameters.items.Add(new Parameter(p.Definition.Name, p.StorageType, p.StoredValue, p.Definition.ParameterType, ((InternalDefinition)p.Definition).BuiltInParameter, p.IsReadOnly));
            copy.Name = name;
            return Document.AddElement(copy);
        }
        /// <summary>
        /// The preview is always a blank bitmap of the requested size.
        /// </summary>
        public System.Drawing.Bitmap GetPreviewImage(System.Drawing.Size size) { return new System.Drawing.Bitmap(size.Width, size.Height); }
    }
    public partial class Parameter { internal object StoredValue { get { return value; } } }

    public partial class TextNoteOptions
    {
        public TextNoteOptions() { }
        public TextNoteOptions(ElementId typeId) { TypeId = typeId; }
        public ElementId TypeId { get; set; } = ElementId.InvalidElementId;
        public HorizontalTextAlignment HorizontalAlignment { get; set; }
        public double Rotation { get; set; }
        public bool KeepRotatedTextReadable { get; set; }
    }
    public partial class TextElement
    {
        public XYZ BaseDirection { get; set; } = XYZ.BasisX;
        public XYZ UpDirection { get; set; } = XYZ.BasisY;
    }
    public partial class TextNote
    {
        public static TextNote Create(Document document, ElementId viewId, XYZ position, double width, string text, TextNoteOptions options)
        {
            document.RequireTransaction();
            TextNote t = new TextNote { OwnerViewId = viewId, Coord = position, Width = width, Text = text, Category = Category.Of(BuiltInCategory.OST_TextNotes) };
            t.typeId = options.TypeId;
            return document.AddElement(t);
        }
        public static TextNote Create(Document document, ElementId viewId, XYZ position, string text, TextNoteOptions options) { return Create(document, viewId, position, 0, text, options); }
    }

    public partial class OverrideGraphicSettings
    {
        internal readonly Dictionary<string, object> values = new Dictionary<string, object>();
        public OverrideGraphicSettings() { }
        public OverrideGraphicSettings(OverrideGraphicSettings other) { foreach (var kv in other.values) values[kv.Key] = kv.Value; }
        OverrideGraphicSettings Set(string key, object v) { values[key] = v; return this; }
        public OverrideGraphicSettings SetCutBackgroundPatternColor(Color c) { return Set("CutBackgroundPatternColor", c); }
        public OverrideGraphicSettings SetCutBackgroundPatternId(ElementId id) { return Set("CutBackgroundPatternId", id); }
        public OverrideGraphicSettings SetCutBackgroundPatternVisible(bool v) { return Set("CutBackgroundPatternVisible", v); }
        public OverrideGraphicSettings SetCutForegroundPatternColor(Color c) { return Set("CutForegroundPatternColor", c); }
        public OverrideGraphicSettings SetCutForegroundPatternId(ElementId id) { return Set("CutForegroundPatternId", id); }
        public OverrideGraphicSettings SetCutForegroundPatternVisible(bool v) { return Set("CutForegroundPatternVisible", v); }
        public OverrideGraphicSettings SetCutLineColor(Color c) { return Set("CutLineColor", c); }
        public OverrideGraphicSettings SetCutLineWeight(int w) { return Set("CutLineWeight", w); }
        public OverrideGraphicSettings SetProjectionLineColor(Color c) { return Set("ProjectionLineColor", c); }
        public OverrideGraphicSettings SetProjectionLineWeight(int w) { return Set("ProjectionLineWeight", w); }
        public OverrideGraphicSettings SetSurfaceBackgroundPatternColor(Color c) { return Set("SurfaceBackgroundPatternColor", c); }
        public OverrideGraphicSettings SetSurfaceBackgroundPatternId(ElementId id) { return Set("SurfaceBackgroundPatternId", id); }
        public OverrideGraphicSettings SetSurfaceBackgroundPatternVisible(bool v) { return Set("SurfaceBackgroundPatternVisible", v); }
        public OverrideGraphicSettings SetSurfaceForegroundPatternColor(Color c) { return Set("SurfaceForegroundPatternColor", c); }
        public OverrideGraphicSettings SetSurfaceForegroundPatternId(ElementId id) { return Set("SurfaceForegroundPatternId", id); }
        public OverrideGraphicSettings SetSurfaceForegroundPatternVisible(bool v) { return Set("SurfaceForegroundPatternVisible", v); }
    }
    public enum ViewDuplicateOption { Duplicate, WithDetailing, AsDependent }
    public partial class View
    {
        readonly Dictionary<int, OverrideGraphicSettings> overrides = new Dictionary<int, OverrideGraphicSettings>();
        readonly HashSet<int> hiddenCategories = new HashSet<int>();
        internal readonly HashSet<int> hiddenElements = new HashSet<int>();
        public string Title { get { return ViewType + ": " + Name; } }
        public OverrideGraphicSettings GetElementOverrides(ElementId id)
        {
            OverrideGraphicSettings o;
            return new OverrideGraphicSettings(overrides.TryGetValue(id.IntegerValue, out o) ? o : new OverrideGraphicSettings());
        }
        public void SetElementOverrides(ElementId id, OverrideGraphicSettings s)
        {
            Document.BeforeChange(this);
            OverrideGraphicSettings old;
            bool had = overrides.TryGetValue(id.IntegerValue, out old);
            overrides[id.IntegerValue] = new OverrideGraphicSettings(s);
            Document.LogUndo(() => { if (had) overrides[id.IntegerValue] = old; else overrides.Remove(id.IntegerValue); });
        }
        public void SetCategoryHidden(ElementId categoryId, bool hide)
        {
            Document.BeforeChange(this);
            bool was = hiddenCategories.Contains(categoryId.IntegerValue);
            if (hide) hiddenCategories.Add(categoryId.IntegerValue); else hiddenCategories.Remove(categoryId.IntegerValue);
            Document.LogUndo(() => { if (was) hiddenCategories.Add(categoryId.IntegerValue); else hiddenCategories.Remove(categoryId.IntegerValue); });
        }
        public bool GetCategoryHidden(ElementId categoryId) { return hiddenCategories.Contains(categoryId.IntegerValue); }
        public void HideElements(ICollection<ElementId> ids) { Document.BeforeChange(this); foreach (ElementId i in ids) hiddenElements.Add(i.IntegerValue); Document.LogUndo(() => { foreach (ElementId i in ids) hiddenElements.Remove(i.IntegerValue); }); }
        public void UnhideElements(ICollection<ElementId> ids) { Document.BeforeChange(this); foreach (ElementId i in ids) hiddenElements.Remove(i.IntegerValue); Document.LogUndo(() => { foreach (ElementId i in ids) hiddenElements.Add(i.IntegerValue); }); }
        public ElementId Duplicate(ViewDuplicateOption option)
        {
            Document.RequireTransaction();
            View copy = (View)MemberwiseClone();
            copy.parameters = new ParameterSet();
            copy.Name = Name + " Copy 1";
            if (option == ViewDuplicateOption.AsDependent) copy.primaryViewId = Id;
            return Document.AddElement(copy).Id;
        }
    }
    public partial class ViewPlan
    {
        public static ViewPlan Create(Document document, ElementId viewFamilyTypeId, ElementId levelId)
        {
            document.RequireTransaction();
            Level l = document.GetElement(levelId) as Level;
            ViewPlan v = new ViewPlan { ViewType = ViewType.FloorPlan, LevelId = levelId, Name = l == null ? "Plan" : l.Name, Category = Category.Of(BuiltInCategory.OST_Views) };
            v.typeId = viewFamilyTypeId;
            return document.AddElement(v);
        }
    }

    public partial class Element
    {
        public WorksetId WorksetId { get; set; } = new WorksetId(0);
        // Materials of the element's solids.
        public ICollection<ElementId> GetMaterialIds(bool returnPaintMaterials)
        {
            GeometryElement g = get_Geometry(new Options());
            // With paint materials requested, this stub returns an empty list instead of the
            // painted materials.
            if (g == null || returnPaintMaterials) return new List<ElementId>();
            return g.OfType<Solid>().SelectMany(s => s.faces).Select(f => f.MaterialElementId).Where(i => i != ElementId.InvalidElementId).Distinct().ToList();
        }
        public double GetMaterialArea(ElementId materialId, bool usePaintMaterial)
        {
            GeometryElement g = get_Geometry(new Options());
            if (g == null) return 0;
            return g.OfType<Solid>().SelectMany(s => s.faces).Where(f => f.MaterialElementId == materialId).Sum(f => f.Area);
        }
    }
    public partial class Material { public ElementId StructuralAssetId { get; set; } = ElementId.InvalidElementId; }
    public partial class Phase { public int SequenceNumber { get; set; } }
    public partial class ProjectInfo
    {
        public string Address { get; set; } = "";
        public string ClientName { get; set; } = "";
        public string IssueDate { get; set; } = "";
        public string Number { get; set; } = "";
        public string Status { get; set; } = "";
    }
    public partial class SiteLocation : Element
    {
        public double Latitude { get; set; }
        public double Longitude { get; set; }
        public double Elevation { get; set; }
        public string PlaceName { get; set; } = "";
    }
    public partial class ProjectPosition
    {
        public double EastWest { get; set; }
        public double NorthSouth { get; set; }
        public double Elevation { get; set; }
        public double Angle { get; set; }
    }
    public partial class ProjectLocation : Element
    {
        public SiteLocation Site { get; set; } = new SiteLocation();
        public ProjectPosition Position { get; set; } = new ProjectPosition();
        public SiteLocation GetSiteLocation() { return Site; }
        public ProjectPosition get_ProjectPosition(XYZ point) { return Position; }
        public ProjectPosition GetProjectPosition(XYZ point) { return Position; }
    }
    public partial class Document
    {
        ProjectLocation projectLocation;
        public ProjectLocation ActiveProjectLocation { get { return projectLocation ?? (projectLocation = new ProjectLocation { Name = "Internal" }); } }
        public Architecture.Room GetRoomAtPoint(XYZ point)
        {
            return elements.Values.OfType<Architecture.Room>().FirstOrDefault(r => r.IsPointInRoom(point));
        }
        public Architecture.Room GetRoomAtPoint(XYZ point, Phase phase) { return GetRoomAtPoint(point); }
        /// <summary>
        /// No default type is ever known here; Revit returns the document's default type for the
        /// group.
        /// </summary>
        public ElementId GetDefaultElementTypeId(ElementTypeGroup group) { return ElementId.InvalidElementId; }
        public WorksetTable GetWorksetTable() { return new WorksetTable(); }
        public List<TextNoteType> GetTextNoteTypes() { return elements.Values.OfType<TextNoteType>().ToList(); }
    }
    public enum ElementTypeGroup { TextNoteType, FilledRegionType }
    public partial class WorksetTable
    {
        public WorksetId GetActiveWorksetId() { return new WorksetId(0); }
        public Workset GetWorkset(WorksetId id) { return new Workset { Id = id, Name = "Workset1" }; }
    }
    public enum CheckoutStatus { OwnedByCurrentUser, OwnedByOtherUser, NotOwned }
    public static partial class WorksharingUtils
    {
        /// <summary>
        /// Every element reports NotOwned here, whatever the worksharing state of the model.
        /// </summary>
        public static CheckoutStatus GetCheckoutStatus(Document document, ElementId elementId) { return CheckoutStatus.NotOwned; }
    }
    public partial class Wall
    {
        // The outward side: left of the location line, flipped when the wall is flipped.
        public XYZ Orientation
        {
            get
            {
                Curve c = ((LocationCurve)Location).Curve;
                XYZ d = c.GetEndPoint(1).Subtract(c.GetEndPoint(0)).Normalize();
                XYZ o = new XYZ(d.Y, -d.X, 0);
                return Flipped ? o.Negate() : o;
            }
        }
    }
    public partial class HostObject
    {
        // The family instances hosted by this element.
        public IList<ElementId> FindInserts(bool addRectOpenings, bool includeShadows, bool includeEmbeddedWalls, bool includeSharedEmbeddedInserts)
        {
            // The four flags are ignored; the method returns every family instance whose host is
            // this element.
            return Document.elements.Values.OfType<FamilyInstance>().Where(f => f.Host == this).Select(f => f.Id).ToList();
        }
        public GeometryObject GetGeometryObjectFromReference(Reference reference)
        {
            GeometryElement g = get_Geometry(new Options());
            // The reference is ignored, and the largest face of the element's solids is returned.
            return g == null ? null : g.OfType<Solid>().SelectMany(s => s.faces).OrderByDescending(f => f.Area).FirstOrDefault();
        }
    }

    public enum FindReferenceTarget { Element, Mesh, Edge, Curve, Face, All }
    public partial class ReferenceWithContext
    {
        internal ReferenceWithContext(Reference r, double proximity) { reference = r; Proximity = proximity; }
        readonly Reference reference;
        public double Proximity { get; }
        public Reference GetReference() { return reference; }
    }
    // Rays are cast against the bounding boxes of the elements that pass the filter.
    public partial class ReferenceIntersector
    {
        readonly ElementFilter filter; readonly View3D view;
        /// <summary>
        /// The target type is ignored, and FindReferencesInRevitLinks has no effect in this stub.
        /// </summary>
        public ReferenceIntersector(ElementFilter filter, FindReferenceTarget targetType, View3D view3d) { this.filter = filter; view = view3d; }
        public bool FindReferencesInRevitLinks { get; set; }
        public ReferenceWithContext FindNearest(XYZ origin, XYZ direction)
        {
            ReferenceWithContext best = null;
            foreach (Element e in view.Document.elements.Values.Where(filter.PassesFilter))
            {
                BoundingBoxXYZ b = e.get_BoundingBox(null);
                if (b == null) continue;
                double t = RayBox(origin, direction.Normalize(), b.Min, b.Max);
                if (t >= 0 && (best == null || t < best.Proximity))
                    best = new ReferenceWithContext(new Reference(e) { GlobalPoint = origin.Add(direction.Normalize().Multiply(t)) }, t);
            }
            return best;
        }
        public IList<ReferenceWithContext> Find(XYZ origin, XYZ direction)
        {
            // Find returns at most the nearest hit, while Revit returns every reference that the
            // ray meets.
            ReferenceWithContext r = FindNearest(origin, direction);
            return r == null ? new List<ReferenceWithContext>() : new List<ReferenceWithContext> { r };
        }
        static double RayBox(XYZ o, XYZ d, XYZ min, XYZ max)
        {
            double t0 = 0, t1 = double.MaxValue;
            for (int i = 0; i < 3; i++)
            {
                if (Math.Abs(d[i]) < 1e-12) { if (o[i] < min[i] || o[i] > max[i]) return -1; continue; }
                double a = (min[i] - o[i]) / d[i], b = (max[i] - o[i]) / d[i];
                t0 = Math.Max(t0, Math.Min(a, b)); t1 = Math.Min(t1, Math.Max(a, b));
                if (t0 > t1) return -1;
            }
            return t0;
        }
    }
    public partial class ElementIsCurveDrivenFilter : ElementQuickFilter
    {
        public ElementIsCurveDrivenFilter() { }
        public ElementIsCurveDrivenFilter(bool inverted) { this.inverted = inverted; }
        internal override bool Test(Element e) { return e.Location is LocationCurve; }
    }
    public partial class FilteredElementCollector
    {
        public FilteredElementCollector IntersectWith(FilteredElementCollector other) { items = items.Intersect(other.items).ToList(); return this; }
        public FilteredElementIterator GetElementIterator() { return new FilteredElementIterator(items.ToList()); }
    }
    public partial class FilteredElementIterator : IEnumerator<Element>
    {
        readonly List<Element> items; int i = -1;
        internal FilteredElementIterator(List<Element> items) { this.items = items; }
        public Element Current { get { return items[i]; } }
        object IEnumerator.Current { get { return Current; } }
        public bool MoveNext() { return ++i < items.Count; }
        public void Reset() { i = -1; }
        public void Dispose() { }
    }
}

namespace Autodesk.Revit.DB.Architecture
{
    public partial class AreaTag : Element { }
    public partial class Stairs { public static bool IsByComponent(Document document, ElementId stairsId) { return document.GetElement(stairsId) is Stairs; } }
    public partial class Room
    {
        public GeometryElement ClosedShell { get { return get_Geometry(new Options()); } }
    }

    public partial class AreaTagType : FamilySymbol { }
}
namespace Autodesk.Revit.DB.Mechanical
{
    public partial class SpaceTagType : FamilySymbol { }
}
namespace Autodesk.Revit.DB.IFC
{
    public partial class ExporterIFCUtils
    {
        public static double ComputeAreaOfCurveLoops(IList<CurveLoop> curveLoops)
        {
            double a = 0;
            foreach (CurveLoop loop in curveLoops)
            {
                List<XYZ> p = loop.SelectMany(c => c.Tessellate().Take(c.Tessellate().Count - 1)).ToList();
                double s = 0;
                for (int i = 0; i < p.Count; i++) s += p[i].X * p[(i + 1) % p.Count].Y - p[(i + 1) % p.Count].X * p[i].Y;
                a += s / 2;
            }
            return Math.Abs(a);
        }
        /// <summary>
        /// Every wall reports no elevation profile here.
        /// </summary>
        public static bool HasElevationProfile(Wall wall) { return false; }
    }
}
namespace Autodesk.Revit.DB.ExtensibleStorage
{
    public partial class SchemaBuilder
    {
        public FieldBuilder AddMapField(string fieldName, Type keyType, Type valueType) { return Add(fieldName, typeof(IDictionary<,>).MakeGenericType(keyType, valueType), false); }
    }
}

namespace Autodesk.Revit.DB
{
    // Host side: the shapes of the stand-in model elements, as prisms.
    public partial class Wall
    {
        public double Height { get; set; } = 10;
        public override GeometryElement get_Geometry(Options options)
        {
            LocationCurve lc = Location as LocationCurve;
            GeometryElement g = new GeometryElement();
            if (lc == null || Width <= 0) return g;
            XYZ a = lc.Curve.GetEndPoint(0), b = lc.Curve.GetEndPoint(1);
            XYZ side = Orientation.Multiply(Width / 2);
            double z = Document.GetElement(LevelId) is Level ? ((Level)Document.GetElement(LevelId)).Elevation : a.Z;
            List<XYZ> p = new List<XYZ> { a.Subtract(side), b.Subtract(side), b.Add(side), a.Add(side) }.Select(q => new XYZ(q.X, q.Y, z)).ToList();
            ElementId material = WallType != null && WallType.Structure != null && WallType.Structure.layers.Count > 0 ? WallType.Structure.layers[0].MaterialId : null;
            Solid s = Solid.Prism(p, Height, material);
            // The doors and windows that the wall hosts cut their openings through both of its sides.
            foreach (FamilyInstance f in Document.elements.Values.OfType<FamilyInstance>().Where(i => i.Host == this && i.Location is LocationPoint))
            {
                XYZ c = ((LocationPoint)f.Location).Point, w = f.HandOrientation.Multiply(f.Width / 2), up = XYZ.BasisZ.Multiply(f.Height);
                List<XYZ>[] sides = new[] { side.Negate(), side }.Select(o => new List<XYZ> { c.Subtract(w), c.Add(w), c.Add(w).Add(up), c.Subtract(w).Add(up) }.Select(q => q.Add(o)).ToList()).ToArray();
                s.faces[2].AddHole(sides[0]);
                s.faces[4].AddHole(sides[1]);
                XYZ centre = c.Add(up.Multiply(0.5));
                for (int i = 0; i < 4; i++)
                {
                    PlanarFace reveal = new PlanarFace(new List<XYZ> { sides[0][i], sides[0][(i + 1) % 4], sides[1][(i + 1) % 4], sides[1][i] }, material);
                    s.faces.Add(reveal.FaceNormal.DotProduct(centre.Subtract(reveal.Origin)) < 0 ? new PlanarFace(Enumerable.Reverse(reveal.loop).ToList(), material) : reveal);
                }
            }
            g.items.Add(s);
            return g;
        }
        public override BoundingBoxXYZ get_BoundingBox(View view) { GeometryElement g = get_Geometry(null); return g.GetBoundingBox(); }
    }
    public partial class HostObject
    {
        // Host side: the outline (counter-clockwise, at its bottom) and thickness of a floor, roof, ceiling or pad.
        public List<XYZ> Footprint { get; set; } = new List<XYZ>();
        public double Thickness { get; set; } = 1;
        public override GeometryElement get_Geometry(Options options)
        {
            GeometryElement g = new GeometryElement();
            if (this is Wall || Footprint.Count < 3) return g;
            g.items.Add(Solid.Prism(Footprint, Thickness, null));
            return g;
        }
        public override BoundingBoxXYZ get_BoundingBox(View view) { GeometryElement g = get_Geometry(null); return g.GetBoundingBox(); }
    }
    public partial class FamilyInstance
    {
        // Host side: the size of the instance's box around its location point (width along the hand orientation).
        public double Width { get; set; } = 3;
        public double Depth { get; set; } = 1;
        public double Height { get; set; } = 7;
        public override GeometryElement get_Geometry(Options options)
        {
            GeometryElement g = new GeometryElement();
            LocationPoint lp = Location as LocationPoint;
            if (lp == null) return g;
            XYZ w = HandOrientation.Multiply(Width / 2), d = FacingOrientation.Multiply(Depth / 2), c = lp.Point;
            g.items.Add(Solid.Prism(new List<XYZ> { c.Subtract(w).Subtract(d), c.Add(w).Subtract(d), c.Add(w).Add(d), c.Subtract(w).Add(d) }, Height, null));
            return g;
        }
        public override BoundingBoxXYZ get_BoundingBox(View view) { GeometryElement g = get_Geometry(null); return g.GetBoundingBox(); }
    }
}
