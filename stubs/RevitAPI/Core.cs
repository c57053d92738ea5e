// Stand-in for the Revit API document model (see Types.cs): elements with ids, categories, types and
// parameters held in memory; transactions keep an undo log so that RollBack restores the document.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.ApplicationServices;

namespace Autodesk.Revit.DB
{
    public partial class ElementId : IComparable<ElementId>
    {
        public ElementId(int id) { IntegerValue = id; }
        public ElementId(long id) { IntegerValue = (int)id; }
        public ElementId(BuiltInCategory category) { IntegerValue = (int)category; }
        public ElementId(BuiltInParameter parameter) { IntegerValue = (int)parameter; }
        public int IntegerValue { get; }
        public long Value { get { return IntegerValue; } }
        public static ElementId InvalidElementId { get { return new ElementId(-1); } }
        public int CompareTo(ElementId o) { return IntegerValue.CompareTo(o.IntegerValue); }
        public override bool Equals(object obj) { ElementId o = obj as ElementId; return o != null && o.IntegerValue == IntegerValue; }
        public override int GetHashCode() { return IntegerValue; }
        public static bool operator ==(ElementId a, ElementId b) { return ReferenceEquals(a, null) ? ReferenceEquals(b, null) : a.Equals(b); }
        public static bool operator !=(ElementId a, ElementId b) { return !(a == b); }
        public override string ToString() { return IntegerValue.ToString(); }
    }

    public partial class Category
    {
        static readonly Dictionary<BuiltInCategory, Category> builtIn = new Dictionary<BuiltInCategory, Category>();
        internal Category(BuiltInCategory bic, string name) { Id = new ElementId(bic); Name = name; }
        public ElementId Id { get; }
        public string Name { get; }
        /// <summary>
        /// Fixed values in this stub: Revit gives subcategories a parent, reports whether each
        /// category can bind parameters, and gives tag and similar categories a type other than
        /// Model.
        /// </summary>
        public Category Parent { get { return null; } }
        public bool AllowsBoundParameters { get { return true; } }
        public CategoryType CategoryType { get { return CategoryType.Model; } }
        public static Category GetCategory(Document document, BuiltInCategory categoryId) { return Of(categoryId); }
        public static Category GetCategory(Document document, ElementId categoryId) { return Of((BuiltInCategory)categoryId.IntegerValue); }
        // The category object of a built-in category; its name is the enum name without "OST_".
        public static Category Of(BuiltInCategory bic)
        {
            lock (builtIn)
            {
                Category c;
                if (!builtIn.TryGetValue(bic, out c))
                {
                    string n = bic.ToString();
                    builtIn[bic] = c = new Category(bic, n.StartsWith("OST_") ? n.Substring(4) : n);
                }
                return c;
            }
        }
    }

    public enum CategoryType { Invalid, Model, Annotation, Internal, AnalyticalModel }

    public partial class Categories : IEnumerable
    {
        readonly Document doc;
        internal Categories(Document doc) { this.doc = doc; }
        public int Size { get { return All().Count(); } }
        public Category get_Item(BuiltInCategory bic) { return Category.Of(bic); }
        public Category get_Item(string name) { return All().FirstOrDefault(c => c.Name == name); }
        /// <summary>
        /// Revit's category list holds all categories of the document, while this stub only knows
        /// categories that some element uses, so lookups by name and Size miss unused ones.
        /// </summary>
        IEnumerable<Category> All() { return doc.elements.Values.Where(e => e.Category != null).Select(e => e.Category).Distinct(); }
        public IEnumerator GetEnumerator() { return All().GetEnumerator(); }
    }

    public partial class CategorySet : IEnumerable
    {
        internal List<Category> items = new List<Category>();
        public int Size { get { return items.Count; } }
        public bool Insert(Category c) { if (items.Contains(c)) return false; items.Add(c); return true; }
        public bool Contains(Category c) { return items.Contains(c); }
        public bool IsEmpty { get { return items.Count == 0; } }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public partial class Settings
    {
        internal Settings(Document doc) { Categories = new Categories(doc); }
        public Categories Categories { get; }
    }

    public abstract partial class Definition
    {
        public string Name { get; internal set; }
        public ParameterType ParameterType { get; internal set; }
        public UnitType UnitType { get { return ParameterType == ParameterType.Length ? UnitType.UT_Length : ParameterType == ParameterType.Area ? UnitType.UT_Area : ParameterType == ParameterType.Volume ? UnitType.UT_Volume : UnitType.UT_Undefined; } }
    }

    public partial class InternalDefinition : Definition
    {
        public BuiltInParameter BuiltInParameter { get; internal set; }
    }

    public partial class Parameter
    {
        object value;
        // Host side: a parameter of the stand-in document (a built-in one when bip is not INVALID).
        public Parameter(string name, StorageType storageType, object value, ParameterType parameterType = ParameterType.Text, BuiltInParameter bip = BuiltInParameter.INVALID, bool isReadOnly = false)
        {
            Definition = new InternalDefinition { Name = name, ParameterType = parameterType, BuiltInParameter = bip };
            StorageType = storageType;
            this.value = value;
            IsReadOnly = isReadOnly;
        }
        public Definition Definition { get; }
        public Element Element { get; internal set; }
        public ElementId Id { get { return new ElementId(((InternalDefinition)Definition).BuiltInParameter); } }
        public StorageType StorageType { get; }
        public bool IsReadOnly { get; set; }
        public bool IsShared { get; set; }
        public Guid GUID { get; set; }
        public bool HasValue { get { return value != null; } }
        public string AsString() { return StorageType == StorageType.String ? (string)value : null; }
        public double AsDouble() { return value is double ? (double)value : value is int ? (int)value : 0; }
        public int AsInteger() { return value is int ? (int)value : 0; }
        public ElementId AsElementId() { return value as ElementId ?? ElementId.InvalidElementId; }
        public string AsValueString()
        {
            switch (StorageType)
            {
                case StorageType.String: return (string)value;
                case StorageType.Integer: return ParameterType == ParameterType.YesNo ? (AsInteger() != 0 ? "Yes" : "No") : AsInteger().ToString();
                // Revit formats doubles per the document's units with their symbols; this stub
                // always prints the raw internal value.
                case StorageType.Double: return AsDouble().ToString("0.###", System.Globalization.CultureInfo.InvariantCulture);
                case StorageType.ElementId:
                    Element e = Element == null ? null : Element.Document.GetElement(AsElementId());
                    return e == null ? null : e.Name;
                default: return null;
            }
        }
        ParameterType ParameterType { get { return Definition.ParameterType; } }
        bool SetValue(object v)
        {
            // Unlike Revit, which throws when a document is modified outside a transaction, this
            // stub never checks for an open transaction here.
            if (IsReadOnly) throw new Exceptions.InvalidOperationException("The parameter is read-only.");
            Document doc = Element == null ? null : Element.Document;
            if (doc != null) doc.BeforeChange(Element);
            object old = value;
            value = v;
            if (doc != null) doc.LogUndo(() => value = old);
            return true;
        }
        public bool Set(string v) { return StorageType == StorageType.String && SetValue(v); }
        public bool Set(double v) { return StorageType == StorageType.Double && SetValue(v); }
        public bool Set(int v) { return (StorageType == StorageType.Integer && SetValue(v)) || (StorageType == StorageType.Double && SetValue((double)v)); }
        public bool Set(ElementId v) { return StorageType == StorageType.ElementId && SetValue(v); }
        public bool SetValueString(string v)
        {
            double d;
            switch (StorageType)
            {
                case StorageType.String: return SetValue(v);
                case StorageType.Double: return double.TryParse(v, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out d) && SetValue(d);
                case StorageType.Integer: int i; return int.TryParse(v, out i) && SetValue(i);
                default: return false;
            }
        }
    }

    public partial class ParameterSet : IEnumerable
    {
        internal List<Parameter> items = new List<Parameter>();
        public int Size { get { return items.Count; } }
        public bool IsEmpty { get { return items.Count == 0; } }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
        public ParameterSetIterator ForwardIterator() { return new ParameterSetIterator(items); }
    }

    public partial class ParameterSetIterator : IEnumerator
    {
        List<Parameter> items; int i = -1;
        internal ParameterSetIterator(List<Parameter> items) { this.items = items; }
        public object Current { get { return items[i]; } }
        public bool MoveNext() { return ++i < items.Count; }
        public void Reset() { i = -1; }
    }
}
