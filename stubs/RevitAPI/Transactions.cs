// Stand-in for the Revit API transactions and failure handling (see Types.cs): a transaction keeps an
// undo log of the document; RollBack replays it backwards, Commit drops it.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public partial class Transaction : IDisposable
    {
        readonly Document doc;
        TransactionStatus status = TransactionStatus.Uninitialized;
        FailureHandlingOptions options = new FailureHandlingOptions();
        bool outermost;
        int mark;
        public Transaction(Document document) : this(document, "") { }
        public Transaction(Document document, string name) { doc = document; Name = name; }
        public string Name { get; set; }
        public TransactionStatus Start() { return Start(Name); }
        /// <summary>
        /// A transaction started while another is open nests inside its undo log here, whereas
        /// Revit refuses to start a second transaction in the same document.
        /// </summary>
        public TransactionStatus Start(string name)
        {
            Name = name;
            outermost = doc.undoLog == null;
            if (outermost) doc.undoLog = new List<Action>();
            mark = doc.undoLog.Count;
            return status = TransactionStatus.Started;
        }
        public bool HasStarted() { return status == TransactionStatus.Started; }
        public bool HasEnded() { return status == TransactionStatus.Committed || status == TransactionStatus.RolledBack; }
        public TransactionStatus GetStatus() { return status; }
        public TransactionStatus Commit()
        {
            if (status != TransactionStatus.Started) throw new Exceptions.InvalidOperationException("The transaction has not been started.");
            if (options.preprocessor != null) options.preprocessor.PreprocessFailures(new FailuresAccessor(doc));
            if (outermost)
            {
                if (doc.undoLog.Count > 0) doc.IsModified = true;
                doc.undoLog = null;
                doc.Application.RaiseDocumentChanged(doc, Name);
            }
            return status = TransactionStatus.Committed;
        }
        public TransactionStatus Commit(FailureHandlingOptions options) { this.options = options; return Commit(); }
        public TransactionStatus RollBack()
        {
            if (status != TransactionStatus.Started) throw new Exceptions.InvalidOperationException("The transaction has not been started.");
            for (int i = doc.undoLog.Count - 1; i >= mark; i--) doc.undoLog[i]();
            doc.undoLog.RemoveRange(mark, doc.undoLog.Count - mark);
            if (outermost) { doc.undoLog = null; doc.Application.DiscardChanges(doc); }
            return status = TransactionStatus.RolledBack;
        }
        public FailureHandlingOptions GetFailureHandlingOptions() { return options; }
        public void SetFailureHandlingOptions(FailureHandlingOptions o) { options = o; }
        public void Dispose() { if (status == TransactionStatus.Started) RollBack(); }
    }

    public partial class SubTransaction : IDisposable
    {
        readonly Transaction t;
        /// <summary>
        /// No check that a transaction is open: on its own this starts an outermost one, while
        /// Revit requires an open transaction around a sub-transaction.
        /// </summary>
        public SubTransaction(Document document) { t = new Transaction(document); }
        public TransactionStatus Start() { return t.Start(); }
        public TransactionStatus Commit() { return t.Commit(); }
        public TransactionStatus RollBack() { return t.RollBack(); }
        public void Dispose() { t.Dispose(); }
    }

    public partial class TransactionGroup : IDisposable
    {
        readonly Transaction t;
        public TransactionGroup(Document document) { t = new Transaction(document); }
        public TransactionGroup(Document document, string name) { t = new Transaction(document, name); }
        public TransactionStatus Start() { return t.Start(); }
        public TransactionStatus Start(string name) { return t.Start(name); }
        public TransactionStatus Commit() { return t.Commit(); }
        /// <summary>
        /// The same as Commit here; Revit's Assimilate merges the group's transactions into one
        /// undo record.
        /// </summary>
        public TransactionStatus Assimilate() { return t.Commit(); }
        public TransactionStatus RollBack() { return t.RollBack(); }
        public void Dispose() { t.Dispose(); }
    }

    public partial class FailureHandlingOptions
    {
        internal IFailuresPreprocessor preprocessor;
        public FailureHandlingOptions SetFailuresPreprocessor(IFailuresPreprocessor p) { preprocessor = p; return this; }
        /// <summary>
        /// These setters ignore their argument, while Revit's record the option.
        /// </summary>
        public FailureHandlingOptions SetClearAfterRollback(bool clear) { return this; }
        public FailureHandlingOptions SetForcedModalHandling(bool modal) { return this; }
        public FailureHandlingOptions SetDelayedMiniWarnings(bool delayed) { return this; }
    }

    public interface IFailuresPreprocessor
    {
        FailureProcessingResult PreprocessFailures(FailuresAccessor failuresAccessor);
    }
    public interface IFailuresProcessor
    {
        void Dismiss(Document document);
        FailureProcessingResult ProcessFailures(FailuresAccessor data);
    }

    // The stand-in document raises no failures: the accessor always holds an empty list.
    public partial class FailuresAccessor
    {
        readonly Document doc;
        internal FailuresAccessor(Document doc) { this.doc = doc; }
        public Document GetDocument() { return doc; }
        public IList<FailureMessageAccessor> GetFailureMessages() { return new List<FailureMessageAccessor>(); }
        public IList<FailureMessageAccessor> GetFailureMessages(FailureSeverity severity) { return new List<FailureMessageAccessor>(); }
        public FailureSeverity GetSeverity() { return FailureSeverity.None; }
        public void DeleteWarning(FailureMessageAccessor m) { }
        public void DeleteAllWarnings() { }
        public void ResolveFailure(FailureMessageAccessor m) { }
        /// <summary>
        /// Always empty here; Revit gives the name of the transaction whose failures are being
        /// processed.
        /// </summary>
        public string GetTransactionName() { return ""; }
    }
    public partial class FailureMessageAccessor
    {
        public FailureSeverity GetSeverity() { return FailureSeverity.Warning; }
        public string GetDescriptionText() { return ""; }
        public FailureDefinitionId GetFailureDefinitionId() { return new FailureDefinitionId(Guid.Empty); }
        public ICollection<ElementId> GetFailingElementIds() { return new List<ElementId>(); }
        public bool HasResolutions() { return false; }
    }
    public partial class FailureDefinitionId
    {
        public FailureDefinitionId(Guid guid) { Guid = guid; }
        public Guid Guid { get; }
    }
}
