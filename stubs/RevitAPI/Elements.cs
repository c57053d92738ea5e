// Stand-in for the Revit API element classes (see Types.cs).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public abstract partial class Location : APIObject { }
    public partial class LocationPoint : Location
    {
        public LocationPoint(XYZ point) { Point = point; }
        public XYZ Point { get; set; }
        public double Rotation { get; set; }
    }
    public partial class LocationCurve : Location
    {
        public LocationCurve(Curve curve) { Curve = curve; }
        public Curve Curve { get; set; }
    }

    public partial class Level : Element
    {
        public double Elevation { get; set; }
        /// <summary>
        /// Same as Elevation here; in Revit, ProjectElevation is measured from the project origin
        /// and Elevation from the level type's base, so the two can differ.
        /// </summary>
        public double ProjectElevation { get { return Elevation; } }
    }
    public partial class Phase : Element { }
    public partial class PhaseArray : IEnumerable
    {
        internal List<Phase> items = new List<Phase>();
        public int Size { get { return items.Count; } }
        public Phase get_Item(int i) { return items[i]; }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }
    public partial class DesignOption : Element
    {
        public bool IsPrimary { get; set; }
        /// <summary>
        /// Always InvalidElementId here, so callers see no active design option; Revit returns the
        /// option that is active in the document.
        /// </summary>
        public static ElementId GetActiveDesignOptionId(Document doc) { return ElementId.InvalidElementId; }
    }
    public partial class Material : Element
    {
        public Color Color { get; set; } = new Color(128, 128, 128);
    }
    public partial class GraphicsStyle : Element
    {
        public Category GraphicsStyleCategory { get; set; }
    }
    public partial class Family : Element { }
    public partial class FamilySymbol : ElementType
    {
        public Family Family { get; set; }
    }
    public partial class HostObjAttributes : ElementType { }
    public partial class WallType : HostObjAttributes
    {
        public WallKind Kind { get; set; } = WallKind.Basic;
        public double Width { get; set; }
    }
    public partial class FloorType : HostObjAttributes { }
    public partial class RoofType : HostObjAttributes { }
    public partial class CeilingType : HostObjAttributes { }
    public partial class HostObject : Element { }
    public partial class Wall : HostObject
    {
        public WallType WallType { get { return (WallType)Document.GetElement(GetTypeId()); } }
        public double Width { get { return WallType == null ? 0 : WallType.Width; } }
        public bool Flipped { get; set; }
        public CurtainGrid CurtainGrid { get; set; }
    }
    public partial class Floor : HostObject
    {
        public FloorType FloorType { get { return (FloorType)Document.GetElement(GetTypeId()); } }
    }
    public partial class RoofBase : HostObject
    {
        public RoofType RoofType { get { return (RoofType)Document.GetElement(GetTypeId()); } }
    }
    public partial class FootPrintRoof : RoofBase { }
    public partial class Ceiling : HostObject { }
    public partial class FaceWall : HostObject { }
    public partial class CurtainSystem : HostObject
    {
        public CurtainGridSet CurtainGrids { get; set; }
    }
    public partial class CurtainGrid : APIObject
    {
        /// <summary>
        /// Both lists are always empty in this stub, whereas Revit returns the grid's mullion and
        /// panel ids.
        /// </summary>
        public ICollection<ElementId> GetMullionIds() { return new List<ElementId>(); }
        public ICollection<ElementId> GetPanelIds() { return new List<ElementId>(); }
    }
    public partial class CurtainGridSet : IEnumerable
    {
        internal List<CurtainGrid> items = new List<CurtainGrid>();
        public int Size { get { return items.Count; } }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }
    public partial class Instance : Element { }
    public partial class FamilyInstance : Instance
    {
        public FamilySymbol Symbol { get { return Document.GetElement(GetTypeId()) as FamilySymbol; } }
        public Element Host { get; set; }
        public Architecture.Room Room { get; set; }
        public Architecture.Room FromRoom { get; set; }
        public Architecture.Room ToRoom { get; set; }
        public Mechanical.Space Space { get; set; }
        public bool FacingFlipped { get; set; }
        public bool HandFlipped { get; set; }
        public XYZ FacingOrientation { get; set; } = XYZ.BasisY;
        public XYZ HandOrientation { get; set; } = XYZ.BasisX;
        public Element SuperComponent { get; set; }
    }
    public partial class Mullion : FamilyInstance { }
    public partial class Panel : FamilyInstance { }
    public partial class Group : Element
    {
        public IList<ElementId> GetMemberIds() { return members.ToList(); }
        internal List<ElementId> members = new List<ElementId>();
        public GroupType GroupType { get { return Document.GetElement(GetTypeId()) as GroupType; } }
    }
    public partial class GroupType : ElementType { }
    public partial class Part : Element { }
    public partial class PartUtils
    {
        /// <summary>
        /// Reports no parts for any element here, and GetAssociatedParts gives an empty list,
        /// unlike Revit.
        /// </summary>
        public static bool HasAssociatedParts(Document doc, ElementId id) { return false; }
        public static ICollection<ElementId> GetAssociatedParts(Document doc, ElementId id, bool includePartsWithAssociatedParts, bool includeAllChildren) { return new List<ElementId>(); }
    }
    public partial class CurveElement : Element
    {
        public Curve GeometryCurve { get; set; }
        public SketchPlane SketchPlane { get; set; }
        public GraphicsStyle LineStyle { get; set; }
    }
    public partial class ModelCurve : CurveElement { }
    public partial class DetailCurve : CurveElement { }
    public partial class DetailLine : DetailCurve { }
    public partial class SketchPlane : Element
    {
        public Plane GetPlane() { return plane; }
        internal Plane plane;
        public static SketchPlane Create(Document doc, Plane plane)
        {
            doc.RequireTransaction();
            return doc.AddElement(new SketchPlane { plane = plane });
        }
    }
    public partial class AnnotationSymbol : FamilyInstance { }
    public partial class AnnotationSymbolType : FamilySymbol { }
    public partial class TextElement : Element
    {
        public string Text { get; set; } = "";
        public XYZ Coord { get; set; } = XYZ.Zero;
        public double Width { get; set; }
    }
    public partial class TextNote : TextElement
    {
        public TextNoteType TextNoteType { get { return Document.GetElement(GetTypeId()) as TextNoteType; } set { ChangeTypeId(value.Id); } }
    }
    public partial class TextElementType : ElementType { }
    public partial class TextNoteType : TextElementType { }
    public partial class FilledRegion : Element { }
    public partial class FilledRegionType : ElementType { }
    public partial class FillPattern
    {
        public string Name { get; set; }
    }
    public partial class FillPatternElement : Element
    {
        internal FillPattern pattern;
        public FillPattern GetFillPattern() { return pattern; }
    }
    public partial class View : Element
    {
        public ViewType ViewType { get; set; }
        public int Scale { get; set; } = 100;
        public bool IsTemplate { get; set; }
        public bool CanBePrinted { get { return !IsTemplate; } }
        public Level GenLevel { get { return Document.GetElement(LevelId) as Level; } }
        public ViewDetailLevel DetailLevel { get; set; } = ViewDetailLevel.Medium;
        public XYZ ViewDirection { get; set; } = XYZ.BasisZ.Negate();
        public XYZ UpDirection { get; set; } = XYZ.BasisY;
        public XYZ RightDirection { get; set; } = XYZ.BasisX;
        public XYZ Origin { get; set; } = XYZ.Zero;
        public SketchPlane SketchPlane { get; set; }
        public BoundingBoxXYZ CropBox { get; set; }
        public bool CropBoxActive { get; set; }
        public ElementId GetPrimaryViewId() { return primaryViewId; }
        internal ElementId primaryViewId = ElementId.InvalidElementId;
        public ICollection<ElementId> GetDependentViewIds()
        {
            return Document.elements.Values.OfType<View>().Where(v => v.primaryViewId == Id).Select(v => v.Id).ToList();
        }
    }
    public partial class View3D : View
    {
        public bool IsPerspective { get; set; }
    }
    public partial class ViewPlan : View { }
    public partial class ViewFamilyType : ElementType
    {
        public ViewFamily ViewFamily { get; set; }
    }
    public partial class ViewSet : IEnumerable
    {
        internal List<View> items = new List<View>();
        public int Size { get { return items.Count; } }
        public bool IsEmpty { get { return items.Count == 0; } }
        public bool Insert(View v) { if (items.Contains(v)) return false; items.Add(v); return true; }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }
    public partial class Workset
    {
        public string Name { get; set; }
        public WorksetId Id { get; set; }
    }
    public partial class WorksetId
    {
        public WorksetId(int id) { IntegerValue = id; }
        public int IntegerValue { get; }
    }
    public partial class ElementSet : IEnumerable
    {
        internal List<Element> items = new List<Element>();
        public int Size { get { return items.Count; } }
        public bool IsEmpty { get { return items.Count == 0; } }
        public bool Insert(Element e) { if (items.Contains(e)) return false; items.Add(e); return true; }
        public bool Erase(Element e) { return items.Remove(e); }
        public bool Contains(Element e) { return items.Contains(e); }
        public void Clear() { items.Clear(); }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
        public ElementSetIterator ForwardIterator() { return new ElementSetIterator(items); }
    }
    public partial class ElementSetIterator : IEnumerator
    {
        List<Element> items; int i = -1;
        internal ElementSetIterator(List<Element> items) { this.items = items; }
        public object Current { get { return items[i]; } }
        public bool MoveNext() { return ++i < items.Count; }
        public void Reset() { i = -1; }
    }
    public partial class ElementArray : IEnumerable
    {
        internal List<Element> items = new List<Element>();
        public int Size { get { return items.Count; } }
        public bool IsEmpty { get { return items.Count == 0; } }
        public void Append(Element e) { items.Add(e); }
        public Element get_Item(int i) { return items[i]; }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }
    public partial class Color
    {
        public Color(byte red, byte green, byte blue) { Red = red; Green = green; Blue = blue; }
        public byte Red { get; }
        public byte Green { get; }
        public byte Blue { get; }
        /// <summary>
        /// Always true here, while in Revit a color can be invalid.
        /// </summary>
        public bool IsValid { get { return true; } }
        /// <summary>
        /// Null in this stub, whereas Revit returns a Color whose IsValid is false, so code that
        /// reads the value's properties or compares it with null behaves differently.
        /// </summary>
        public static Color InvalidColorValue { get { return null; } }
    }
    public partial class CompoundStructureLayer
    {
        public CompoundStructureLayer() { }
        public CompoundStructureLayer(double width, MaterialFunctionAssignment function, ElementId materialId) { Width = width; Function = function; MaterialId = materialId; }
        public double Width { get; set; }
        public MaterialFunctionAssignment Function { get; set; }
        public ElementId MaterialId { get; set; } = ElementId.InvalidElementId;
        public int LayerId { get; internal set; }
    }
    public partial class Reference
    {
        public Reference(Element element) { ElementId = element.Id; }
        public ElementId ElementId { get; }
        /// <summary>
        /// Always InvalidElementId here; Revit gives the element inside the linked model when the
        /// reference points into a link.
        /// </summary>
        public ElementId LinkedElementId { get { return ElementId.InvalidElementId; } }
        public XYZ GlobalPoint { get; set; }
    }
}

namespace Autodesk.Revit.DB.Architecture
{
    public partial class Room : SpatialElement
    {
        public double UnboundedHeight { get; set; }
        public double Volume { get; set; }
    }
    public partial class RoomTag : Element
    {
        public Room Room { get; set; }
    }
    public partial class RoomTagType : FamilySymbol { }
    public partial class Stairs : Element { }
    public partial class BuildingPad : HostObject { }
    public partial class BuildingPadType : HostObjAttributes { }
}
namespace Autodesk.Revit.DB.Mechanical
{
    public partial class Space : SpatialElement { }
    public partial class SpaceTag : Element { }
    public partial class MechanicalSystem : Element { }
}
namespace Autodesk.Revit.DB.Plumbing
{
    public partial class PipingSystem : Element { }
}
namespace Autodesk.Revit.DB.Electrical
{
    public partial class ElectricalSystem : Element { }
}
namespace Autodesk.Revit.DB.Structure
{
    public partial class AreaReinforcementType : ElementType { }
    public partial class PathReinforcementType : ElementType { }
    public partial class TrussType : ElementType { }
}
namespace Autodesk.Revit.DB.IFC
{

}
namespace Autodesk.Revit.DB { public partial class BaseArray : Element { } }
