// Stand-in for Axbp_HE, the ActiveX wrapper of the outside rich-text editor control bp_HE (a
// VB6 control that is not to be had): a plain control over RichTextBox with the members and
// events the forms use. A document travels as bytes of RTF (or of plain text) in the Windows
// code page. The first edit of a loaded document asks the form through ErweiterteBearbeitung,
// which may refuse it; Change follows every change of the text, and Saved every change that the
// user made, once the editor is left. The designers' OcxState is taken and not used.
namespace AxbpHE
{
    using System;
    using System.ComponentModel;
    using System.Runtime.CompilerServices;
    using System.Text;
    using System.Windows.Forms;

    public class __bp_HE_ErweiterteBearbeitungEvent
    {
        /// <summary>
        /// Whether the extended editing may go on; a handler sets False to refuse it.
        /// </summary>
        public bool bAn;

        public __bp_HE_ErweiterteBearbeitungEvent(bool bAn)
        {
            this.bAn = bAn;
        }
    }

    public delegate void __bp_HE_ErweiterteBearbeitungEventHandler(object sender, __bp_HE_ErweiterteBearbeitungEvent e);

    public class __bp_HE_SavedEvent
    {
    }

    public delegate void __bp_HE_SavedEventHandler(object sender, __bp_HE_SavedEvent e);

    public class Axbp_HE : RichTextBox, ISupportInitialize
    {
        private static readonly Encoding WindowsCodePage = Encoding.GetEncoding(1252);
        private bool loading;
        private bool asked;
        private bool refused;
        private bool edited;
        private HighEditTextControl textControl;

        public event EventHandler Change;
        public event __bp_HE_ErweiterteBearbeitungEventHandler ErweiterteBearbeitung;
        public event __bp_HE_SavedEventHandler Saved;

        public AxHost.State OcxState { get; set; }

        /// <summary>
        /// The width of the text in twips.
        /// </summary>
        public int nHeBreite
        {
            get => (int)Math.Round(RightMargin * 1440.0 / 96.0);
            set => RightMargin = (int)Math.Round(value * 96.0 / 1440.0);
        }

        public string SelText
        {
            get => SelectedText;
            set => SelectedText = value ?? "";
        }

        public int SelStart
        {
            get => SelectionStart;
            set => SelectionStart = value;
        }

        public int SelLength
        {
            get => SelectionLength;
            set => SelectionLength = value;
        }

        /// <summary>
        /// The short text: the text up to its first line break.
        /// </summary>
        public string skurztext
        {
            get
            {
                string text = Text.Replace("\r\n", "\n");
                int end = text.IndexOf('\n');
                return (end < 0 ? text : text.Substring(0, end)).Replace("\n", "\r\n");
            }
        }

        /// <summary>
        /// The master-text database and position that the text comes from.
        /// </summary>
        public string sStammTextDatabase { get; set; } = "";

        public string sStammID { get; set; } = "";

        /// <summary>
        /// The name the loaded document goes by, and whether data fields are filled in on insert.
        /// </summary>
        public string sDateiname { get; set; } = "";

        public bool bInsertDaten { get; set; }

        /// <summary>
        /// Whether the loaded document carries no width of its own (no \paperw in its RTF).
        /// </summary>
        public bool bKeineBreitenInfo { get; private set; } = true;

        /// <summary>
        /// Whether the document changed since it was loaded or this was reset.
        /// </summary>
        public bool Changed
        {
            get => Modified;
            set => Modified = value;
        }

        /// <summary>
        /// Sets the width of the text, as nHeBreite.
        /// </summary>
        public void SetTextBreite(int nBreite)
        {
            nHeBreite = nBreite;
        }

        /// <summary>
        /// The text part of the editor: selection, text and the document's text fields.
        /// </summary>
        public HighEditTextControl GetTextControl()
        {
            return textControl ?? (textControl = new HighEditTextControl(this));
        }

        public void InitNewDoc()
        {
            Load(() => Clear());
        }

        /// <summary>
        /// Loads a document from bytes of RTF or plain text; with bAnhaengen the document is
        /// added at the end.
        /// </summary>
        public bool MemToDoc(object bMem, bool bAnhaengen = false)
        {
            string document = bMem is byte[] bytes ? WindowsCodePage.GetString(bytes) : Convert.ToString(bMem);
            bKeineBreitenInfo = document.IndexOf("\\paperw", StringComparison.Ordinal) < 0;
            Load(() =>
            {
                if (!bAnhaengen) Clear();
                Select(TextLength, 0);
                if (document.StartsWith("{\\rtf", StringComparison.Ordinal)) SelectedRtf = document;
                else SelectedText = document;
            });
            return true;
        }

        /// <summary>
        /// The document as bytes of RTF.
        /// </summary>
        public bool DocToMem(ref Array bMem)
        {
            bMem = WindowsCodePage.GetBytes(Rtf);
            return true;
        }

        /// <summary>
        /// The document's plain text.
        /// </summary>
        public string sPlainText => Text;

        /// <summary>
        /// The document as RTF.
        /// </summary>
        public string sGetRtfText => Rtf;

        private void Load(Action load)
        {
            loading = true;
            load();
            loading = false;
            asked = false;
            refused = false;
            edited = false;
            OnChange();
        }

        private void OnChange()
        {
            Change?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            if (loading) return;
            edited = true;
            OnChange();
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            if (!ReadOnly && !asked)
            {
                asked = true;
                var ask = new __bp_HE_ErweiterteBearbeitungEvent(true);
                ErweiterteBearbeitung?.Invoke(this, ask);
                refused = !ask.bAn;
            }
            if (refused) e.Handled = true;
            base.OnKeyPress(e);
        }

        protected override void OnLeave(EventArgs e)
        {
            if (edited)
            {
                edited = false;
                Saved?.Invoke(this, new __bp_HE_SavedEvent());
            }
            base.OnLeave(e);
        }

        void ISupportInitialize.BeginInit()
        {
        }

        void ISupportInitialize.EndInit()
        {
        }
    }

    /// <summary>
    /// The text part of Axbp_HE. A RichTextBox document has no text fields, so FieldNext finds none.
    /// </summary>
    public class HighEditTextControl
    {
        private readonly RichTextBox box;
        private readonly System.Collections.Generic.Dictionary<int, int> fieldEditAttr = new System.Collections.Generic.Dictionary<int, int>();

        public HighEditTextControl(RichTextBox box)
        {
            this.box = box;
        }

        /// <summary>
        /// The id of the text field after the one given (0: from the start), or 0 when there is none.
        /// </summary>
        public int FieldNext(int nFieldId, int nType)
        {
            return 0;
        }

        public int FieldCurrent { get; set; }

        [IndexerName("FieldEditAttr")]
        public int this[int nFieldId]
        {
            get => fieldEditAttr.TryGetValue(nFieldId, out int attr) ? attr : 0;
            set => fieldEditAttr[nFieldId] = value;
        }

        public int SelStart
        {
            get => box.SelectionStart;
            set => box.SelectionStart = value;
        }

        public int SelLength
        {
            get => box.SelectionLength;
            set => box.SelectionLength = value;
        }

        public string Text => box.Text;
    }
}
