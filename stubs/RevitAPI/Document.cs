// Stand-in for the Revit API Element and Document (see Types.cs).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.Revit.ApplicationServices;

namespace Autodesk.Revit.DB
{
    public partial class Element : IDisposable
    {
        internal ParameterSet parameters = new ParameterSet();
        string name = "";

        public Element() { }
        public Document Document { get; internal set; }
        public ElementId Id { get; internal set; } = ElementId.InvalidElementId;
        public string UniqueId { get { return Document == null ? "" : Document.Guid + "-" + Id.IntegerValue.ToString("x8"); } }
        /// <summary>
        /// Setting Name here needs no open transaction and logs no undo, unlike Revit, which throws
        /// when an element is changed outside a transaction.
        /// </summary>
        public virtual string Name { get { return name; } set { name = value; } }
        public Category Category { get; set; }
        public ElementId LevelId { get; set; } = ElementId.InvalidElementId;
        public ElementId OwnerViewId { get; set; } = ElementId.InvalidElementId;
        public ElementId GroupId { get; set; } = ElementId.InvalidElementId;
        public ElementId CreatedPhaseId { get; set; } = ElementId.InvalidElementId;
        public ElementId DemolishedPhaseId { get; set; } = ElementId.InvalidElementId;
        public DesignOption DesignOption { get; set; }
        Location location;
        public virtual Location Location { get { return location; } set { location = value; if (value is LocationCurve) ((LocationCurve)value).Owner = this; } }
        public bool IsValidObject { get { return Document != null && Document.elements.ContainsKey(Id.IntegerValue); } }
        /// <summary>
        /// Pinned can be set outside a transaction in this stub, while Revit throws there.
        /// </summary>
        public bool Pinned { get; set; }
        public bool ViewSpecific { get { return OwnerViewId != ElementId.InvalidElementId; } }
        public ParameterSet Parameters { get { return parameters; } }
        internal ElementId typeId = ElementId.InvalidElementId;
        public ElementId GetTypeId() { return typeId; }
        public void ChangeTypeId(ElementId id) { if (Document == null) { typeId = id; return; } Document.BeforeChange(this); ElementId old = typeId; typeId = id; Document.LogUndo(() => typeId = old); }
        public Parameter get_Parameter(BuiltInParameter bip)
        {
            return parameters.items.FirstOrDefault(p => ((InternalDefinition)p.Definition).BuiltInParameter == bip && bip != BuiltInParameter.INVALID);
        }
        public Parameter get_Parameter(Definition definition) { return parameters.items.FirstOrDefault(p => p.Definition == definition); }
        public Parameter get_Parameter(Guid guid) { return parameters.items.FirstOrDefault(p => p.IsShared && p.GUID == guid); }
        public Parameter LookupParameter(string name) { return parameters.items.FirstOrDefault(p => p.Definition.Name == name); }
        public IList<Parameter> GetParameters(string name) { return parameters.items.Where(p => p.Definition.Name == name).ToList(); }
        /// <summary>
        /// Always null in this stub, whatever the element or view; Revit returns the element's
        /// bounding box when it has one.
        /// </summary>
        public virtual BoundingBoxXYZ get_BoundingBox(View view) { return null; }
        /// <summary>
        /// Always null here, and so is Geometry below; Revit returns the element's geometry for the
        /// given options.
        /// </summary>
        public virtual GeometryElement get_Geometry(Options options) { return null; }
        public GeometryElement Geometry(Options options) { return get_Geometry(options); }
        /// <summary>
        /// Empty here, while Revit's Dispose releases the object's native resources.
        /// </summary>
        public void Dispose() { }

        readonly Dictionary<Guid, ExtensibleStorage.Entity> entities = new Dictionary<Guid, ExtensibleStorage.Entity>();
        public ExtensibleStorage.Entity GetEntity(ExtensibleStorage.Schema schema)
        {
            ExtensibleStorage.Entity e;
            return entities.TryGetValue(schema.GUID, out e) ? new ExtensibleStorage.Entity(e) : new ExtensibleStorage.Entity();
        }
        public void SetEntity(ExtensibleStorage.Entity entity)
        {
            Document.BeforeChange(this);
            Guid g = entity.Schema.GUID;
            ExtensibleStorage.Entity old;
            bool had = entities.TryGetValue(g, out old);
            entities[g] = new ExtensibleStorage.Entity(entity);
            Document.LogUndo(() => { if (had) entities[g] = old; else entities.Remove(g); });
        }
        public bool DeleteEntity(ExtensibleStorage.Schema schema)
        {
            ExtensibleStorage.Entity old;
            if (!entities.TryGetValue(schema.GUID, out old)) return false;
            Document.BeforeChange(this);
            entities.Remove(schema.GUID);
            Document.LogUndo(() => entities[schema.GUID] = old);
            return true;
        }
        public IList<Guid> GetEntitySchemaGuids() { return entities.Keys.ToList(); }

        // Host side: adds a parameter to the element.
        public Parameter AddParameter(Parameter p) { p.Element = this; parameters.items.Add(p); return p; }
        internal virtual void OnAdded() { }
    }

    public partial class ElementType : Element
    {
        public string FamilyName { get; set; } = "";
        // Revit refuses a type name that another type of the same kind (and family) already has.
        public override string Name
        {
            get { return base.Name; }
            set
            {
                if (Document != null && value != base.Name && Document.elements.Values.OfType<ElementType>().Any(t => t != this && t.GetType() == GetType() && t.FamilyName == FamilyName && t.Name == value))
                    throw new Exceptions.ArgumentException("The name \"" + value + "\" is already in use.");
                base.Name = value;
            }
        }
        public bool CanBeDeleted { get { return true; } }
    }

    public partial class ProjectInfo : Element { }

    public partial class Document : IDisposable
    {
        internal readonly Dictionary<int, Element> elements = new Dictionary<int, Element>();
        int nextId = 100000;
        internal List<Action> undoLog;
        internal Guid Guid = Guid.NewGuid();
        Creation.Document create;

        // Host side: a stand-in document with the given path (empty for a new, unsaved document).
        public Document(Application application, string pathName)
        {
            Application = application;
            PathName = pathName ?? "";
            Title = PathName == "" ? "Project1" : Path.GetFileNameWithoutExtension(PathName);
            Settings = new Settings(this);
            ProjectInformation = AddElement(new ProjectInfo { Category = Category.Of(BuiltInCategory.OST_ProjectInformation), Name = "Project Information" });
        }

        public Application Application { get; }
        internal int DocumentId;
        public string PathName { get; internal set; }
        public string Title { get; internal set; }
        public bool IsFamilyDocument { get; set; }
        public bool IsWorkshared { get; set; }
        public bool IsModified { get; internal set; }
        /// <summary>
        /// Fixed at false in this stub, unlike Revit, which reports true for a document opened
        /// read-only.
        /// </summary>
        public bool IsReadOnly { get { return false; } }
        public bool IsModifiable { get { return undoLog != null; } }
        /// <summary>
        /// Always false here, while in Revit a document loaded as a link reports true.
        /// </summary>
        public bool IsLinked { get { return false; } }
        public DisplayUnit DisplayUnitSystem { get; set; } = DisplayUnit.METRIC;
        public Settings Settings { get; }
        public ProjectInfo ProjectInformation { get; }
        public View ActiveView { get; set; }
        internal View StartingView;
        public Creation.Document Create { get { return create ?? (create = new Creation.Document(this)); } }
        public PhaseArray Phases { get { PhaseArray a = new PhaseArray(); a.items.AddRange(elements.Values.OfType<Phase>()); return a; } }

        public Element GetElement(ElementId id)
        {
            Element e;
            return id != null && elements.TryGetValue(id.IntegerValue, out e) ? e : null;
        }
        public Element GetElement(string uniqueId) { return elements.Values.FirstOrDefault(e => e.UniqueId == uniqueId); }
        public Element GetElement(Reference reference) { return reference == null ? null : GetElement(reference.ElementId); }
        public Element get_Element(ElementId id) { return GetElement(id); }

        // Host side: puts an element into the document and gives it the next id.
        public T AddElement<T>(T e) where T : Element
        {
            e.Document = this;
            e.Id = new ElementId(nextId++);
            foreach (Parameter p in e.parameters.items) p.Element = e;
            elements.Add(e.Id.IntegerValue, e);
            e.OnAdded();
            if (undoLog != null)
            {
                Application.Changed(this, e.Id, ChangeKind.Added);
                undoLog.Add(() => elements.Remove(e.Id.IntegerValue));
            }
            return e;
        }

        public ICollection<ElementId> Delete(ElementId id) { return Delete(new List<ElementId> { id }); }
        public ICollection<ElementId> Delete(ICollection<ElementId> ids)
        {
            RequireTransaction();
            List<ElementId> deleted = new List<ElementId>();
            foreach (ElementId id in ids.ToList())
            {
                Element e = GetElement(id);
                if (e == null) continue;
                // dependent elements (hosted, owned by a deleted view, tags) go with it
                List<Element> all = new List<Element> { e };
                all.AddRange(elements.Values.Where(x => x != e && (x.OwnerViewId == id || (x is FamilyInstance && ((FamilyInstance)x).Host == e) || (e is Group && ((Group)e).members.Contains(x.Id)))));
                foreach (Element x in all)
                {
                    if (!elements.Remove(x.Id.IntegerValue)) continue;
                    deleted.Add(x.Id);
                    Application.Changed(this, x.Id, ChangeKind.Deleted);
                    Element keep = x;
                    undoLog.Add(() => elements[keep.Id.IntegerValue] = keep);
                }
            }
            return deleted;
        }

        /// <summary>
        /// Does nothing in this stub, while Revit brings the model's derived data up to date.
        /// </summary>
        public void Regenerate() { }

        internal void RequireTransaction()
        {
            if (undoLog == null) throw new Exceptions.InvalidOperationException("Modification of the document is forbidden outside a transaction.");
        }
        internal void BeforeChange(Element e)
        {
            RequireTransaction();
            Application.Changed(this, e.Id, ChangeKind.Modified);
        }
        internal void LogUndo(Action undo) { if (undoLog != null) undoLog.Add(undo); }

        public bool Save() { return Save(null); }
        public bool Save(SaveOptions options)
        {
            if (PathName == "") throw new Exceptions.InvalidOperationException("The document has not been saved before.");
            WriteFile(PathName);
            return true;
        }
        public void SaveAs(string filepath) { SaveAs(filepath, null); }
        public void SaveAs(string filepath, SaveAsOptions options)
        {
            if (options != null && !options.OverwriteExistingFile && File.Exists(filepath))
                throw new Exceptions.InvalidOperationException("The file already exists.");
            PathName = filepath;
            Title = Path.GetFileNameWithoutExtension(filepath);
            WriteFile(filepath);
        }
        // A saved stand-in document is a text list of its elements.
        void WriteFile(string path)
        {
            File.WriteAllLines(path, elements.Values.Select(e => e.Id.IntegerValue + "\t" + e.GetType().Name + "\t" + e.Name));
            IsModified = false;
        }
        public bool Close() { return Close(true); }
        public bool Close(bool saveModified)
        {
            if (saveModified && IsModified && PathName != "") Save();
            Application.CloseDocument(this);
            return true;
        }

        public void ExportImage(ImageExportOptions options) { ImageExport.Write(this, options); }
        public bool Export(string folder, string name, ViewSet views, DWFExportOptions options)
        {
            Directory.CreateDirectory(folder);
            // A DWF here is a plain list of the exported views.
            File.WriteAllLines(Path.Combine(folder, name + ".dwf"), views.Cast<View>().Select(v => v.ViewType + "\t" + v.Name));
            return true;
        }
        public void Dispose() { }
    }

    public partial class SaveOptions
    {
        public bool Compact { get; set; }
    }

    public partial class SaveAsOptions
    {
        public bool OverwriteExistingFile { get; set; }
        public bool Compact { get; set; }
    }

    public enum ChangeKind { Added, Modified, Deleted }
}
