// Stand-in for the Revit API annotation extents and shared parameters (see Types.cs): text notes, filled
// regions, detail curves and groups have a box in their view; a group owns its members; shared parameter
// definitions live in the shared parameter file and, once bound to categories, on their elements.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Autodesk.Revit.DB
{
    internal static class Boxes
    {
        internal static BoundingBoxXYZ Of(IEnumerable<XYZ> points)
        {
            List<XYZ> p = points.ToList();
            if (p.Count == 0) return null;
            return new BoundingBoxXYZ
            {
                Min = new XYZ(p.Min(q => q.X), p.Min(q => q.Y), p.Min(q => q.Z)),
                Max = new XYZ(p.Max(q => q.X), p.Max(q => q.Y), p.Max(q => q.Z))
            };
        }
    }

    public partial class TextElement
    {
        // The text runs right and down from Coord; its paper size (Width, the type's text size) is
        // scaled by the view.
        public override BoundingBoxXYZ get_BoundingBox(View view)
        {
            View v = view ?? Document.GetElement(OwnerViewId) as View;
            double scale = v == null ? 1 : v.Scale;
            Element type = Document.GetElement(GetTypeId());
            Parameter size = type == null ? null : type.get_Parameter(BuiltInParameter.TEXT_SIZE);
            double textSize = size != null && size.AsDouble() > 0 ? size.AsDouble() : 2.5 / 304.8;
            string[] lines = (Text ?? "").Split('\r', '\n');
            double width = (Width > 0 ? Width : lines.Max(l => l.Length) * textSize * 0.8) * scale;
            double height = lines.Length * textSize * 1.5 * scale;
            return new BoundingBoxXYZ { Min = new XYZ(Coord.X, Coord.Y - height, Coord.Z), Max = new XYZ(Coord.X + width, Coord.Y, Coord.Z) };
        }
    }

    public partial class TextNote
    {
        // The parameters that Revit gives every text note.
        internal override void OnAdded()
        {
            AddParameter(new Parameter("Width Factor", StorageType.Double, 1.0, ParameterType.Number, BuiltInParameter.TEXT_WIDTH_SCALE));
            AddParameter(new Parameter("Horizontal Align", StorageType.Integer, 0, ParameterType.Integer, BuiltInParameter.TEXT_ALIGN_HORZ));
            AddParameter(new Parameter("Text", StorageType.String, Text, ParameterType.Text, BuiltInParameter.TEXT_TEXT));
        }
    }

    public partial class FilledRegion
    {
        public override BoundingBoxXYZ get_BoundingBox(View view) { return Boxes.Of(loops.SelectMany(l => l.SelectMany(c => c.Tessellate()))); }
    }

    public partial class CurveElement
    {
        public override BoundingBoxXYZ get_BoundingBox(View view) { return GeometryCurve == null ? null : Boxes.Of(GeometryCurve.Tessellate()); }
    }

    public partial class Group
    {
        public override BoundingBoxXYZ get_BoundingBox(View view)
        {
            return Boxes.Of(members.Select(Document.GetElement).Where(e => e != null).Select(e => e.get_BoundingBox(view)).Where(b => b != null).SelectMany(b => new[] { b.Min, b.Max }));
        }
    }

    public partial class OverrideGraphicSettings
    {
        object Get(string key) { object v; return values.TryGetValue(key, out v) ? v : null; }
        public Color ProjectionLineColor { get { return Get("ProjectionLineColor") as Color; } }
    }

    // Shared parameters: the file that SharedParametersFilename names holds groups and definitions in
    // Revit's layout, tab separated: comment lines (#), the *META, *GROUP and *PARAM header lines, then one
    // line a group ("GROUP id name") or definition ("PARAM guid name datatype datacategory groupid ...").
    public partial class ExternalDefinition : Definition
    {
        public Guid GUID { get; internal set; }
    }
    public partial class ExternalDefinitionCreationOptions
    {
        public ExternalDefinitionCreationOptions(string name, ParameterType type) { Name = name; Type = type; }
        public string Name { get; set; }
        public ParameterType Type { get; set; }
    }
    public partial class DefinitionFile
    {
        internal readonly string path;
        internal DefinitionFile(string path)
        {
            this.path = path;
            Groups = new DefinitionGroups(this);
            foreach (string[] f in File.ReadAllLines(path).Select(l => l.Split('\t')))
            {
                if (f[0] == "GROUP" && f.Length > 2) Groups.groups.Add(new DefinitionGroup(this, int.Parse(f[1]), f[2]));
                if (f[0] == "PARAM" && f.Length > 5)
                {
                    DefinitionGroup g = Groups.groups.First(x => x.id == int.Parse(f[5]));
                    g.Definitions.items.Add(new ExternalDefinition { GUID = new Guid(f[1]), Name = f[2], ParameterType = (ParameterType)Enum.Parse(typeof(ParameterType), f[3], true) });
                }
            }
        }
        public DefinitionGroups Groups { get; }
        internal void Write()
        {
            List<string> lines = new List<string> { "# This is a Revit shared parameter file.", "# Do not edit manually.", "*META\tVERSION\tMINVERSION", "META\t2\t1", "*GROUP\tID\tNAME" };
            lines.AddRange(Groups.groups.Select(g => "GROUP\t" + g.id + "\t" + g.Name));
            lines.Add("*PARAM\tGUID\tNAME\tDATATYPE\tDATACATEGORY\tGROUP\tVISIBLE\tDESCRIPTION\tUSERMODIFIABLE\tHIDEWHENNOVALUE");
            lines.AddRange(Groups.groups.SelectMany(g => g.Definitions.items.Select(d => "PARAM\t" + d.GUID + "\t" + d.Name + "\t" + d.ParameterType.ToString().ToUpperInvariant() + "\t\t" + g.id + "\t1\t\t1\t0")));
            File.WriteAllLines(path, lines);
        }
    }
    public partial class DefinitionGroups : IEnumerable<DefinitionGroup>
    {
        readonly DefinitionFile file;
        internal readonly List<DefinitionGroup> groups = new List<DefinitionGroup>();
        internal DefinitionGroups(DefinitionFile file) { this.file = file; }
        public DefinitionGroup get_Item(string name) { return groups.FirstOrDefault(g => g.Name == name); }
        public DefinitionGroup Create(string name)
        {
            if (get_Item(name) != null) throw new Exceptions.ArgumentException("The group " + name + " already exists.");
            DefinitionGroup g = new DefinitionGroup(file, groups.Count == 0 ? 1 : groups.Max(x => x.id) + 1, name);
            groups.Add(g);
            file.Write();
            return g;
        }
        public IEnumerator<DefinitionGroup> GetEnumerator() { return groups.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return groups.GetEnumerator(); }
    }
    public partial class DefinitionGroup
    {
        internal readonly int id;
        internal DefinitionGroup(DefinitionFile file, int id, string name) { this.id = id; Name = name; Definitions = new Definitions(file); }
        public string Name { get; }
        public Definitions Definitions { get; }
    }
    public partial class Definitions : IEnumerable<Definition>
    {
        readonly DefinitionFile file;
        internal readonly List<ExternalDefinition> items = new List<ExternalDefinition>();
        internal Definitions(DefinitionFile file) { this.file = file; }
        public Definition Create(ExternalDefinitionCreationOptions options)
        {
            if (file.Groups.SelectMany(g => g.Definitions.items).Any(d => d.Name == options.Name))
                throw new Exceptions.ArgumentException("A parameter named " + options.Name + " already exists.");
            ExternalDefinition d = new ExternalDefinition { Name = options.Name, ParameterType = options.Type, GUID = Guid.NewGuid() };
            items.Add(d);
            file.Write();
            return d;
        }
        public IEnumerator<Definition> GetEnumerator() { return items.Cast<Definition>().GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return items.GetEnumerator(); }
    }

    public abstract partial class Binding { }
    public abstract partial class ElementBinding : Binding
    {
        protected ElementBinding(CategorySet categories) { Categories = categories; }
        public CategorySet Categories { get; set; }
    }
    public partial class InstanceBinding : ElementBinding
    {
        public InstanceBinding(CategorySet categories) : base(categories) { }
    }
    // The parameters bound to categories of a document; binding one puts it on every element of them.
    public partial class BindingMap
    {
        readonly Document doc;
        internal readonly List<KeyValuePair<Definition, Binding>> items = new List<KeyValuePair<Definition, Binding>>();
        internal BindingMap(Document doc) { this.doc = doc; }
        public bool Contains(Definition key) { return items.Any(i => i.Key.Name == key.Name); }
        public Binding get_Item(Definition key) { return items.Where(i => i.Key.Name == key.Name).Select(i => i.Value).FirstOrDefault(); }
        public bool Insert(Definition key, Binding item)
        {
            doc.RequireTransaction();
            if (Contains(key)) return false;
            items.Add(new KeyValuePair<Definition, Binding>(key, item));
            ExternalDefinition ext = key as ExternalDefinition;
            StorageType storage = key.ParameterType == ParameterType.Text || key.ParameterType == ParameterType.URL ? StorageType.String
                : key.ParameterType == ParameterType.Integer || key.ParameterType == ParameterType.YesNo ? StorageType.Integer : StorageType.Double;
            foreach (Category c in ((ElementBinding)item).Categories)
                foreach (Element e in doc.elements.Values.Where(x => !(x is ElementType) && x.Category != null && x.Category.Id == c.Id).ToList())
                {
                    doc.BeforeChange(e);
                    Parameter p = e.AddParameter(new Parameter(key.Name, storage, null, key.ParameterType) { IsShared = ext != null, GUID = ext == null ? Guid.Empty : ext.GUID });
                    Element owner = e;
                    doc.LogUndo(() => owner.parameters.items.Remove(p));
                }
            doc.LogUndo(() => items.RemoveAll(i => i.Key == key));
            return true;
        }
    }
    public partial class Document
    {
        BindingMap bindings;
        public BindingMap ParameterBindings { get { return bindings ?? (bindings = new BindingMap(this)); } }
    }
}

namespace Autodesk.Revit.ApplicationServices
{
    public partial class Application
    {
        // Null when no shared parameter file is set or it does not exist, as in Revit.
        public DB.DefinitionFile OpenSharedParameterFile()
        {
            if (string.IsNullOrEmpty(SharedParametersFilename) || !File.Exists(SharedParametersFilename)) return null;
            return new DB.DefinitionFile(SharedParametersFilename);
        }
    }
}

namespace Autodesk.Revit.Creation
{
    public partial class Application
    {
        public DB.CategorySet NewCategorySet() { return new DB.CategorySet(); }
        public DB.InstanceBinding NewInstanceBinding(DB.CategorySet categorySet) { return new DB.InstanceBinding(categorySet); }
    }
}
