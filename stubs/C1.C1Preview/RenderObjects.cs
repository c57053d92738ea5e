// Stand-in for the ComponentOne print document library (C1.C1Preview): the render objects a
// document is built of, with only the members the suite calls. They keep what the code sets;
// Layout.cs places them on pages and Canvas.cs draws them.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace C1.C1Preview
{
    public enum BreakEnum
    {
        None = 0,
        Page = 1
    }

    public enum SplitBehaviorEnum
    {
        Never = 0,
        Auto = 1,
        SplitIfNeeded = 2
    }

    public enum BordersSplitMode
    {
        Unsplitted = 0,
        Inside = 1
    }

    /// <summary>A named place in a document that the preview can go to.</summary>
    public class C1Anchor
    {
        public C1Anchor(string name) { Name = name; }

        public string Name { get; set; }
    }

    public class C1AnchorCollection : List<C1Anchor>
    {
    }

    /// <summary>The base of everything that can be placed in a document.</summary>
    public abstract class RenderObject
    {
        private Style _style = new Style();

        protected RenderObject()
        {
            Children = new RenderObjectCollection(this);
            Anchors = new C1AnchorCollection();
            Fragments = new RenderFragmentCollection();
            SplitVertBehavior = SplitBehaviorEnum.Auto;
            SplitHorzBehavior = SplitBehaviorEnum.Auto;
        }

        public Unit X { get; set; }
        public Unit Y { get; set; }
        public Unit Width { get; set; }
        public Unit Height { get; set; }
        public Style Style { get { return _style; } }
        public RenderObjectCollection Children { get; private set; }
        internal RenderObject Parent { get; set; }
        public object UserData { get; set; }
        public int ZOrder { get; set; }
        public BreakEnum BreakBefore { get; set; }
        public SplitBehaviorEnum SplitVertBehavior { get; set; }
        public SplitBehaviorEnum SplitHorzBehavior { get; set; }
        public BordersSplitMode BordersSplitHorzMode { get; set; }
        /// <summary>A layout that holds from the page after the one this object starts on.</summary>
        public LayoutChangeBase LayoutChangeBefore { get; set; }
        public LayoutChangeBase LayoutChangeAfter { get; set; }
        public C1AnchorCollection Anchors { get; private set; }

        /// <summary>The pieces of this object on the pages, once it is laid out.</summary>
        public RenderFragmentCollection Fragments { get; private set; }
        internal RenderFragment FirstFragment { get { return Fragments.Count > 0 ? Fragments[0] : null; } }
        public RenderFragment LastFragment { get { return Fragments.Count > 0 ? Fragments[Fragments.Count - 1] : null; } }

        /// <summary>The document whose body or page holds this object.</summary>
        internal C1PrintDocument Document { get; set; }

        /// <summary>The size of the object in resolution units (points); "auto" takes it from the content.</summary>
        public SizeD CalcSize(Unit width, Unit height)
        {
            var doc = Document ?? (Parent != null ? Parent.Document : null);
            UnitTypeEnum docUnit = doc != null ? doc.DefaultUnit : C1PrintDocument.FallbackUnit;
            double w = width.IsAbsolute ? width.ToPoints(docUnit) : Layout.NaturalWidth(this, docUnit);
            double h = height.IsAbsolute ? height.ToPoints(docUnit) : Layout.MeasureHeight(this, w, docUnit);
            return new SizeD(w, h);
        }

        /// <summary>A deep copy without fragments.</summary>
        public RenderObject Clone()
        {
            var copy = (RenderObject)MemberwiseClone();
            copy._style = _style.Clone();
            copy.Fragments = new RenderFragmentCollection();
            copy.Anchors = new C1AnchorCollection();
            copy.Anchors.AddRange(Anchors);
            copy.Parent = null;
            copy.Document = null;
            copy.Children = new RenderObjectCollection(copy);
            foreach (RenderObject child in Children) copy.Children.Add(child.Clone());
            return copy;
        }

        /// <summary>The text this object shows, for measuring, search and export.</summary>
        internal virtual string PlainText { get { return null; } }
    }

    public class RenderObjectCollection : IEnumerable<RenderObject>
    {
        private readonly List<RenderObject> _items = new List<RenderObject>();
        private readonly RenderObject _owner;

        internal RenderObjectCollection(RenderObject owner) { _owner = owner; }

        public int Count { get { return _items.Count; } }

        public RenderObject this[int index] { get { return _items[index]; } }

        public int Add(RenderObject item)
        {
            item.Parent = _owner;
            _items.Add(item);
            OnAdded(item);
            return _items.Count - 1;
        }

        public void Remove(RenderObject item)
        {
            if (_items.Remove(item))
            {
                item.Parent = null;
                OnRemoved(item);
            }
        }

        internal virtual void OnAdded(RenderObject item) { }
        internal virtual void OnRemoved(RenderObject item) { }

        public IEnumerator<RenderObject> GetEnumerator() { return _items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>A container; its children are placed relative to it.</summary>
    public class RenderArea : RenderObject
    {
    }

    /// <summary>An object with no content of its own: a page break, a frame or a holder of children.</summary>
    public class RenderEmpty : RenderObject
    {
    }

    public class RenderText : RenderObject
    {
        public RenderText() { Text = string.Empty; }

        internal RenderText(string text) { Text = text ?? string.Empty; }

        public string Text { get; set; }

        internal override string PlainText { get { return Text; } }
    }

    public class RenderParagraph : RenderObject
    {
        public RenderParagraph() { Text = string.Empty; }

        /// <summary>The paragraph's text; it is shown in one style.</summary>
        public string Text { get; set; }

        internal override string PlainText { get { return Text; } }
    }

    /// <summary>Rich text; this stand-in shows the text of the RTF in the object's style.</summary>
    public class RenderRichText : RenderObject
    {
        public RenderRichText() { Rtf = string.Empty; }

        public string Rtf { get; set; }

        internal override string PlainText { get { return RtfText.ToPlainText(Rtf); } }
    }

    public class RenderImage : RenderObject
    {
        public RenderImage() { }

        public RenderImage(Image image) { Image = image; }

        public Image Image { get; set; }

        /// <summary>Once the image is laid out on a page, the document draws its own copy, so that
        /// the caller may dispose the image it handed in. A metafile that carries its picture as Tag
        /// (the TX Text Control stand-in's pages: Mono records nothing into a metafile) is that picture.</summary>
        internal void KeepImage()
        {
            if (Image != null && !_kept)
            {
                Image = new Bitmap(Image is System.Drawing.Imaging.Metafile && Image.Tag is Image ? (Image)Image.Tag : Image);
                _kept = true;
            }
        }

        private bool _kept;
    }

    /// <summary>A rectangle drawn with a line, filled when a fill colour is given.</summary>
    public class RenderRectangle : RenderObject
    {
        public RenderRectangle(Unit width, Unit height)
        {
            Width = width;
            Height = height;
            Line = new LineDef();
            FillColor = Color.Transparent;
        }

        public RenderRectangle(Unit x, Unit y, Unit width, Unit height, LineDef line)
            : this(x, y, width, height, line, Color.Transparent)
        {
        }

        public RenderRectangle(Unit x, Unit y, Unit width, Unit height, LineDef line, Color fillColor)
        {
            X = x;
            Y = y;
            Width = width;
            Height = height;
            Line = line ?? new LineDef();
            FillColor = fillColor;
        }

        internal LineDef Line { get; set; }
        internal Color FillColor { get; set; }
    }

    /// <summary>A line from (X1, Y1) to (X2, Y2), relative to the object's position.</summary>
    public class RenderLine : RenderObject
    {
        public RenderLine(Unit x1, Unit y1, Unit x2, Unit y2, LineDef line)
        {
            X1 = x1;
            Y1 = y1;
            X2 = x2;
            Y2 = y2;
            Line = line ?? new LineDef();
        }

        internal Unit X1 { get; set; }
        internal Unit Y1 { get; set; }
        internal Unit X2 { get; set; }
        internal Unit Y2 { get; set; }
        internal LineDef Line { get; set; }
    }

    /// <summary>The piece of a render object on one page. Bounds are in resolution units (points),
    /// relative to the page's printable area, or to the parent fragment for a child.</summary>
    public class RenderFragment
    {
        internal RenderFragment(RenderObject obj, C1PrintDocument doc, int pageIndex, RectangleD bounds, double contentOffset)
        {
            RenderObject = obj;
            Document = doc;
            PageIndex = pageIndex;
            Bounds = bounds;
            ContentOffset = contentOffset;
            Children = new RenderFragmentCollection();
            (obj as RenderImage)?.KeepImage();
        }

        public RenderObject RenderObject { get; private set; }
        public C1PrintDocument Document { get; private set; }
        public RectangleD Bounds { get; internal set; }
        public RenderFragmentCollection Children { get; private set; }
        internal int PageIndex { get; set; }
        /// <summary>How much of the object's content lies on earlier pages (points).</summary>
        internal double ContentOffset { get; private set; }
    }

    public class RenderFragmentCollection : List<RenderFragment>
    {
    }
}
