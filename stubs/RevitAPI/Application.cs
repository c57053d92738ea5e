// Stand-in for the Revit API application classes (see Types.cs): the session that holds the open
// stand-in documents and raises the document events.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Events;

namespace Autodesk.Revit.ApplicationServices
{
    public enum ProductType { Unknown, Revit, Architecture, Structure, MEP, LT }
    public enum LanguageType { Unknown, English_USA, German }

    public partial class ControlledApplication
    {
        internal Application app;
        internal ControlledApplication(Application app) { this.app = app; }
        public string VersionName { get { return app.VersionName; } }
        public string VersionNumber { get { return app.VersionNumber; } }
        public string VersionBuild { get { return app.VersionBuild; } }
        public ProductType Product { get { return app.Product; } }
        public LanguageType Language { get { return app.Language; } }
        public string SharedParametersFilename { get { return app.SharedParametersFilename; } set { app.SharedParametersFilename = value; } }
        public event EventHandler<DocumentOpenedEventArgs> DocumentOpened { add { app.DocumentOpened += value; } remove { app.DocumentOpened -= value; } }
        public event EventHandler<DocumentCreatedEventArgs> DocumentCreated { add { app.DocumentCreated += value; } remove { app.DocumentCreated -= value; } }
        public event EventHandler<DocumentClosedEventArgs> DocumentClosed { add { app.DocumentClosed += value; } remove { app.DocumentClosed -= value; } }
        public event EventHandler<DocumentClosingEventArgs> DocumentClosing { add { app.DocumentClosing += value; } remove { app.DocumentClosing -= value; } }
        public event EventHandler<DocumentChangedEventArgs> DocumentChanged { add { app.DocumentChanged += value; } remove { app.DocumentChanged -= value; } }
        public event EventHandler<FailuresProcessingEventArgs> FailuresProcessing { add { app.FailuresProcessing += value; } remove { app.FailuresProcessing -= value; } }
    }

    public partial class Application
    {
        readonly List<Document> documents = new List<Document>();
        readonly Dictionary<Document, ChangeLog> changes = new Dictionary<Document, ChangeLog>();
        Creation.Application create;
        int nextDocumentId = 1;

        public Application() { }
        /// <summary>
        /// The version, product and language values are fixed defaults that the host may overwrite,
        /// whereas Revit reports those of the running installation.
        /// </summary>
        public string VersionName { get; set; } = "Autodesk Revit 2022";
        public string VersionNumber { get; set; } = "2022";
        public string VersionBuild { get; set; } = "20220112_1230(x64)";
        public ProductType Product { get; set; } = ProductType.Revit;
        public LanguageType Language { get; set; } = LanguageType.English_USA;
        public string SharedParametersFilename { get; set; } = "";
        public string DefaultProjectTemplate { get; set; } = "";
        public string RecordingJournalFilename { get; set; } = "";
        public string Username { get; set; } = Environment.UserName;
        public Creation.Application Create { get { return create ?? (create = new Creation.Application()); } }
        public IEnumerable<Document> Documents { get { return documents; } }
        public DocumentSet GetDocuments() { DocumentSet s = new DocumentSet(); s.items.AddRange(documents); return s; }
        public double ShortCurveTolerance { get { return 0.00256; } }
        public double VertexTolerance { get { return 0.0005233; } }

        public event EventHandler<DocumentOpenedEventArgs> DocumentOpened;
        public event EventHandler<DocumentCreatedEventArgs> DocumentCreated;
        public event EventHandler<DocumentClosedEventArgs> DocumentClosed;
        public event EventHandler<DocumentClosingEventArgs> DocumentClosing;
        public event EventHandler<DocumentChangedEventArgs> DocumentChanged;
        public event EventHandler<FailuresProcessingEventArgs> FailuresProcessing;

        // Host side: documents are opened from stand-in loaders that the host registers per file path.
        public Func<Application, string, Document> DocumentLoader { get; set; }

        public Document OpenDocumentFile(string fileName)
        {
            if (!File.Exists(fileName)) throw new Exceptions.ApplicationException("The file " + fileName + " does not exist.");
            Document doc = DocumentLoader != null ? DocumentLoader(this, fileName) : new Document(this, fileName);
            // A document opened through the API has no window and so no active view until it is activated.
            doc.StartingView = doc.ActiveView;
            doc.ActiveView = null;
            AddDocument(doc, true);
            return doc;
        }
        /// <summary>
        /// The template file name is ignored and the new document starts empty, whereas Revit
        /// builds the project from the template.
        /// </summary>
        public Document NewProjectDocument(string templateFileName)
        {
            Document doc = new Document(this, "");
            AddDocument(doc, false);
            return doc;
        }
        // Host side: registers a document as open and raises DocumentOpened (or DocumentCreated).
        public void AddDocument(Document doc, bool opened)
        {
            documents.Add(doc);
            doc.DocumentId = nextDocumentId++;
            if (opened) { if (DocumentOpened != null) DocumentOpened(this, new DocumentOpenedEventArgs(doc)); }
            else if (DocumentCreated != null) DocumentCreated(this, new DocumentCreatedEventArgs(doc));
        }
        internal void CloseDocument(Document doc)
        {
            if (DocumentClosing != null) DocumentClosing(this, new DocumentClosingEventArgs(doc));
            documents.Remove(doc);
            changes.Remove(doc);
            if (DocumentClosed != null) DocumentClosed(this, new DocumentClosedEventArgs(doc.DocumentId));
        }


        class ChangeLog
        {
            public HashSet<ElementId> added = new HashSet<ElementId>(), modified = new HashSet<ElementId>(), deleted = new HashSet<ElementId>();
        }
        internal void Changed(Document doc, ElementId id, ChangeKind kind)
        {
            ChangeLog log;
            if (!changes.TryGetValue(doc, out log)) changes[doc] = log = new ChangeLog();
            if (kind == ChangeKind.Added) log.added.Add(id);
            else if (kind == ChangeKind.Deleted) { if (!log.added.Remove(id)) log.deleted.Add(id); log.modified.Remove(id); }
            else if (!log.added.Contains(id)) log.modified.Add(id);
        }
        internal void DiscardChanges(Document doc) { changes.Remove(doc); }
        internal void RaiseDocumentChanged(Document doc, string transactionName)
        {
            ChangeLog log;
            if (!changes.TryGetValue(doc, out log)) return;
            changes.Remove(doc);
            if (DocumentChanged != null)
                DocumentChanged(this, new DocumentChangedEventArgs(doc, log.added.ToList(), log.modified.ToList(), log.deleted.ToList(), transactionName));
        }
    }

    public partial class DocumentSet : System.Collections.IEnumerable
    {
        internal List<Document> items = new List<Document>();
        public int Size { get { return items.Count; } }
        public bool IsEmpty { get { return items.Count == 0; } }
        public System.Collections.IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }
}

namespace Autodesk.Revit.DB.Events
{
    public partial class RevitAPIEventArgs : EventArgs { }
    public partial class DocumentOpenedEventArgs : RevitAPIEventArgs
    {
        public DocumentOpenedEventArgs(Document document) { Document = document; }
        public Document Document { get; }
    }
    public partial class DocumentCreatedEventArgs : RevitAPIEventArgs
    {
        public DocumentCreatedEventArgs(Document document) { Document = document; }
        public Document Document { get; }
    }
    public partial class DocumentClosingEventArgs : RevitAPIEventArgs
    {
        public DocumentClosingEventArgs(Document document) { Document = document; }
        public Document Document { get; }
    }
    public partial class DocumentClosedEventArgs : RevitAPIEventArgs
    {
        public DocumentClosedEventArgs(int documentId) { DocumentId = documentId; }
        public int DocumentId { get; }
    }
    public partial class DocumentChangedEventArgs : RevitAPIEventArgs
    {
        readonly Document doc; readonly ICollection<ElementId> added, modified, deleted; readonly string name;
        public DocumentChangedEventArgs(Document document, ICollection<ElementId> added, ICollection<ElementId> modified, ICollection<ElementId> deleted, string transactionName)
        { doc = document; this.added = added; this.modified = modified; this.deleted = deleted; name = transactionName; }
        public Document GetDocument() { return doc; }
        public ICollection<ElementId> GetAddedElementIds() { return added; }
        public ICollection<ElementId> GetModifiedElementIds() { return modified; }
        public ICollection<ElementId> GetDeletedElementIds() { return deleted; }
        public ICollection<string> GetTransactionNames() { return new List<string> { name }; }
    }
    public partial class FailuresProcessingEventArgs : RevitAPIEventArgs
    {
        readonly FailuresAccessor accessor;
        public FailuresProcessingEventArgs(FailuresAccessor accessor) { this.accessor = accessor; }
        public FailuresAccessor GetFailuresAccessor() { return accessor; }
        /// <summary>
        /// The result is dropped in this stub, whereas Revit applies it to the failure processing
        /// of the transaction.
        /// </summary>
        public void SetProcessingResult(FailureProcessingResult result) { }
    }
}
