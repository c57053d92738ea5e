// Stand-in for the Revit API factory classes and extensible storage (see Types.cs).
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;

namespace Autodesk.Revit.Creation
{
    public partial class Application
    {
        public XYZ NewXYZ(double x, double y, double z) { return new XYZ(x, y, z); }
        public XYZ NewXYZ(XYZ xyz) { return new XYZ(xyz.X, xyz.Y, xyz.Z); }
        public UV NewUV(double u, double v) { return new UV(u, v); }
        public UV NewUV(UV uv) { return new UV(uv.U, uv.V); }
        public Line NewLineBound(XYZ start, XYZ end) { return Line.CreateBound(start, end); }
        public Plane NewPlane(XYZ normal, XYZ origin) { return Plane.CreateByNormalAndOrigin(normal, origin); }
        public Plane NewPlane(XYZ xVec, XYZ yVec, XYZ origin) { return Plane.CreateByOriginAndBasis(origin, xVec, yVec); }
        public Options NewGeometryOptions() { return new Options(); }
        public CurveArray NewCurveArray() { return new CurveArray(); }
        public CurveArrArray NewCurveArrArray() { return new CurveArrArray(); }
        public ElementSet NewElementSet() { return new ElementSet(); }
    }

    public partial class Document
    {
        readonly DB.Document doc;
        internal Document(DB.Document doc) { this.doc = doc; }
        public DetailCurve NewDetailCurve(View view, Curve geometryCurve)
        {
            doc.RequireTransaction();
            return doc.AddElement(new DetailLine { GeometryCurve = geometryCurve, OwnerViewId = view.Id, Category = Category.Of(BuiltInCategory.OST_Lines) });
        }
        public DetailCurveArray NewDetailCurveArray(View view, CurveArray geometryCurveArray)
        {
            DetailCurveArray a = new DetailCurveArray();
            foreach (Curve c in geometryCurveArray) a.items.Add(NewDetailCurve(view, c));
            return a;
        }
        public ModelCurve NewModelCurve(Curve geometryCurve, SketchPlane sketchPlane)
        {
            doc.RequireTransaction();
            return doc.AddElement(new ModelCurve { GeometryCurve = geometryCurve, SketchPlane = sketchPlane, Category = Category.Of(BuiltInCategory.OST_Lines) });
        }
        public Group NewGroup(ICollection<ElementId> elementIds)
        {
            doc.RequireTransaction();
            // A group of elements that one view owns is a detail group of that view; it gets a type of its own.
            List<ElementId> owners = elementIds.Select(i => doc.GetElement(i).OwnerViewId).Distinct().ToList();
            GroupType type = doc.AddElement(new GroupType { Name = "Group " + (doc.elements.Values.OfType<GroupType>().Count() + 1) });
            // This stub always uses the detail group category, even for groups of model elements,
            // which Revit puts in the model group category.
            Group g = new Group { Category = Category.Of(BuiltInCategory.OST_IOSDetailGroups), Name = type.Name, OwnerViewId = owners.Count == 1 ? owners[0] : ElementId.InvalidElementId };
            g.typeId = type.Id;
            g.members.AddRange(elementIds);
            return doc.AddElement(g);
        }
        public Group NewGroup(ElementSet elements) { return NewGroup(elements.Cast<Element>().Select(e => e.Id).ToList()); }
    }
}

namespace Autodesk.Revit.DB
{
    public partial class DetailCurveArray : System.Collections.IEnumerable
    {
        internal List<DetailCurve> items = new List<DetailCurve>();
        public int Size { get { return items.Count; } }
        public DetailCurve get_Item(int i) { return items[i]; }
        public System.Collections.IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }
}

namespace Autodesk.Revit.DB.ExtensibleStorage
{
    public enum AccessLevel { Public, Vendor, Application }

    public partial class Schema
    {
        static readonly Dictionary<Guid, Schema> registry = new Dictionary<Guid, Schema>();
        internal readonly Dictionary<string, Field> fields = new Dictionary<string, Field>();
        internal Schema(Guid guid, string name) { GUID = guid; SchemaName = name; }
        public Guid GUID { get; }
        public string SchemaName { get; }
        public static Schema Lookup(Guid guid) { lock (registry) { Schema s; return registry.TryGetValue(guid, out s) ? s : null; } }
        public Field GetField(string fieldName) { Field f; return fields.TryGetValue(fieldName, out f) ? f : null; }
        public IList<Field> ListFields() { return fields.Values.ToList(); }
        internal static Schema Register(Schema s) { lock (registry) { if (!registry.ContainsKey(s.GUID)) registry[s.GUID] = s; return registry[s.GUID]; } }
    }

    public partial class Field
    {
        internal Field(Schema schema, string name, Type valueType, bool isArray) { Schema = schema; FieldName = name; ValueType = valueType; IsArray = isArray; }
        public Schema Schema { get; }
        public string FieldName { get; }
        public Type ValueType { get; }
        public bool IsArray { get; }
    }

    public partial class FieldBuilder
    {
        internal string name; internal Type type; internal bool array;
        public FieldBuilder SetDocumentation(string documentation) { return this; }
        public FieldBuilder SetUnitType(UnitType unitType) { return this; }
    }

    public partial class SchemaBuilder
    {
        readonly Guid guid; string name = "";
        readonly List<FieldBuilder> fields = new List<FieldBuilder>();
        public SchemaBuilder(Guid guid) { this.guid = guid; }
        /// <summary>
        /// The access levels, vendor id, application GUID and documentation are ignored in this
        /// stub, so reads and writes are never restricted as Revit restricts them.
        /// </summary>
        public SchemaBuilder SetReadAccessLevel(AccessLevel level) { return this; }
        public SchemaBuilder SetWriteAccessLevel(AccessLevel level) { return this; }
        public SchemaBuilder SetVendorId(string vendorId) { return this; }
        public SchemaBuilder SetApplicationGUID(Guid applicationGUID) { return this; }
        public SchemaBuilder SetSchemaName(string schemaName) { name = schemaName; return this; }
        public SchemaBuilder SetDocumentation(string documentation) { return this; }
        public FieldBuilder AddSimpleField(string fieldName, Type fieldType) { return Add(fieldName, fieldType, false); }
        public FieldBuilder AddArrayField(string fieldName, Type fieldType) { return Add(fieldName, fieldType, true); }
        internal FieldBuilder Add(string fieldName, Type fieldType, bool array)
        {
            FieldBuilder f = new FieldBuilder { name = fieldName, type = fieldType, array = array };
            fields.Add(f);
            return f;
        }
        public Schema Finish()
        {
            Schema s = new Schema(guid, name);
            foreach (FieldBuilder f in fields) s.fields[f.name] = new Field(s, f.name, f.type, f.array);
            return Schema.Register(s);
        }
    }

    public partial class Entity
    {
        readonly Dictionary<string, object> values = new Dictionary<string, object>();
        public Entity() { }
        public Entity(Schema schema) { Schema = schema; }
        internal Entity(Entity e) { Schema = e.Schema; foreach (var kv in e.values) values[kv.Key] = kv.Value; }
        public Schema Schema { get; }
        public bool IsValid() { return Schema != null; }
        public void Set<T>(Field field, T value) { Set(field.FieldName, value); }
        /// <summary>
        /// The display unit is ignored here, whereas Revit converts the value from that unit to
        /// internal units; the stub also does not check the value's type against the field's type.
        /// </summary>
        public void Set<T>(Field field, T value, DisplayUnitType unit) { Set(field.FieldName, value); }
        public void Set<T>(string fieldName, T value) { if (Schema.GetField(fieldName) == null) throw new Exceptions.ArgumentException("No field " + fieldName); values[fieldName] = value; }
        public void Set<T>(string fieldName, T value, DisplayUnitType unit) { Set(fieldName, value); }
        public T Get<T>(Field field) { return Get<T>(field.FieldName); }
        public T Get<T>(Field field, DisplayUnitType unit) { return Get<T>(field.FieldName); }
        public T Get<T>(string fieldName) { object v; return values.TryGetValue(fieldName, out v) ? (T)v : default(T); }
        public T Get<T>(string fieldName, DisplayUnitType unit) { return Get<T>(fieldName); }
    }
}
