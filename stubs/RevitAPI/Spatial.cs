// Stand-in for the Revit API rooms, spaces and areas (see Types.cs): a spatial element is a closed
// boundary polygon on a level; its area, perimeter, volume and geometry are computed from it.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class SpatialElement : Element
    {
        // Host side: the boundary corners (counter-clockwise) and, per edge, the element that bounds it.
        public List<XYZ> Boundary { get; set; } = new List<XYZ>();
        public List<Element> BoundingElements { get; set; } = new List<Element>();
        public double Height { get; set; } = 10;
        // As in Revit, the name and the number are the values of the ROOM_NAME and ROOM_NUMBER parameters.
        string number = "";
        public string Number
        {
            get { Parameter p = get_Parameter(BuiltInParameter.ROOM_NUMBER); return p == null ? number : p.AsString(); }
            set { Parameter p = get_Parameter(BuiltInParameter.ROOM_NUMBER); if (p == null) number = value; else p.Set(value); }
        }
        public override string Name
        {
            get { Parameter p = get_Parameter(BuiltInParameter.ROOM_NAME); return p == null ? base.Name : p.AsString(); }
            set { Parameter p = get_Parameter(BuiltInParameter.ROOM_NAME); if (p == null) base.Name = value; else p.Set(value); }
        }
        public Level Level { get { return Document.GetElement(LevelId) as Level; } }
        public double Area
        {
            get
            {
                double a = 0;
                for (int i = 0; i < Boundary.Count; i++) { XYZ p = Boundary[i], q = Boundary[(i + 1) % Boundary.Count]; a += p.X * q.Y - q.X * p.Y; }
                return Math.Abs(a) / 2;
            }
        }
        public double Perimeter { get { return Enumerable.Range(0, Boundary.Count).Sum(i => Boundary[i].DistanceTo(Boundary[(i + 1) % Boundary.Count])); } }
        /// <summary>
        /// The options are ignored, so the same loop comes back for every boundary location; Revit
        /// measures the boundary at the finish, center or core face that the options ask for.
        /// </summary>
        public IList<IList<BoundarySegment>> GetBoundarySegments(SpatialElementBoundaryOptions options)
        {
            List<BoundarySegment> loop = new List<BoundarySegment>();
            for (int i = 0; i < Boundary.Count; i++)
            {
                Element by = i < BoundingElements.Count ? BoundingElements[i] : null;
                loop.Add(new BoundarySegment(Line.CreateBound(Boundary[i], Boundary[(i + 1) % Boundary.Count]), by == null ? ElementId.InvalidElementId : by.Id, Document));
            }
            return loop.Count == 0 ? new List<IList<BoundarySegment>>() : new List<IList<BoundarySegment>> { loop };
        }
        public bool IsPointInRoom(XYZ point)
        {
            double z0 = Level == null ? 0 : Level.Elevation;
            if (point.Z < z0 - 1e-9 || point.Z > z0 + Height + 1e-9) return false;
            bool inside = false;
            for (int i = 0, j = Boundary.Count - 1; i < Boundary.Count; j = i++)
                if ((Boundary[i].Y > point.Y) != (Boundary[j].Y > point.Y)
                    && point.X < (Boundary[j].X - Boundary[i].X) * (point.Y - Boundary[i].Y) / (Boundary[j].Y - Boundary[i].Y) + Boundary[i].X)
                    inside = !inside;
            return inside;
        }
        internal Solid Solid()
        {
            double z0 = Level == null ? 0 : Level.Elevation;
            return DB.Solid.Prism(Boundary.Select(p => new XYZ(p.X, p.Y, z0)).ToList(), Height, null);
        }
        public override GeometryElement get_Geometry(Options options)
        {
            GeometryElement g = new GeometryElement();
            if (Boundary.Count > 2) g.items.Add(Solid());
            return g;
        }
        public override BoundingBoxXYZ get_BoundingBox(View view) { return Boundary.Count > 2 ? Solid().GetBoundingBox() : null; }
    }

    public partial class Area : SpatialElement { }

    public partial class BoundarySegment
    {
        readonly Curve curve;
        readonly Document doc;
        internal BoundarySegment(Curve curve, ElementId elementId, Document doc) { this.curve = curve; ElementId = elementId; this.doc = doc; }
        public Curve GetCurve() { return curve; }
        public Curve Curve { get { return curve; } }
        public ElementId ElementId { get; }
        public Element Element { get { return doc.GetElement(ElementId); } }
        /// <summary>
        /// Always invalid here; in Revit it holds the id of the bounding element inside a linked
        /// model when the segment comes from a link.
        /// </summary>
        public ElementId LinkElementId { get { return ElementId.InvalidElementId; } }
    }

    public partial class SpatialElementBoundaryOptions
    {
        public SpatialElementBoundaryLocation SpatialElementBoundaryLocation { get; set; } = SpatialElementBoundaryLocation.Finish;
        public bool StoreFreeBoundaryFaces { get; set; }
    }
}
