// Stand-in for the ComponentOne print document library (C1.C1Preview): the style of a render
// object and line definitions, with only the members the suite calls.
using System.Drawing;

namespace C1.C1Preview
{
    public enum AlignHorzEnum
    {
        Left = 0,
        Center = 1,
        Right = 2
    }

    /// <summary>How an image fills its render object.</summary>
    public class ImageAlignDef
    {
        public ImageAlignDef() { KeepAspectRatio = true; }

        public bool StretchHorz { get; set; }
        public bool StretchVert { get; set; }
        public bool KeepAspectRatio { get; set; }
    }

    /// <summary>Font, colour and alignment of a render object.</summary>
    public class Style
    {
        private string _fontName = "Arial";
        private float _fontSize = 10f;
        private FontStyle _fontStyle = FontStyle.Regular;

        public Style()
        {
            TextColor = Color.Black;
            TextAlignHorz = AlignHorzEnum.Left;
            ImageAlign = new ImageAlignDef();
        }

        public Color TextColor { get; set; }
        public AlignHorzEnum TextAlignHorz { get; set; }
        public ImageAlignDef ImageAlign { get; private set; }

        public string FontName { get { return _fontName; } set { _fontName = string.IsNullOrEmpty(value) ? "Arial" : value; } }
        public float FontSize { get { return _fontSize; } set { _fontSize = value > 0 ? value : 10f; } }
        public bool FontBold { get { return Has(FontStyle.Bold); } set { Set(FontStyle.Bold, value); } }
        public bool FontItalic { get { return Has(FontStyle.Italic); } set { Set(FontStyle.Italic, value); } }
        public bool FontUnderline { get { return Has(FontStyle.Underline); } set { Set(FontStyle.Underline, value); } }
        public bool FontStrikeout { get { return Has(FontStyle.Strikeout); } set { Set(FontStyle.Strikeout, value); } }

        /// <summary>The font made of FontName, FontSize and the font flags; setting it sets them all.</summary>
        public Font Font
        {
            get { return new Font(_fontName, _fontSize, _fontStyle, GraphicsUnit.Point); }
            set
            {
                if (value == null) return;
                _fontName = value.Name;
                _fontSize = value.SizeInPoints;
                _fontStyle = value.Style;
            }
        }

        private bool Has(FontStyle flag) { return (_fontStyle & flag) != 0; }

        private void Set(FontStyle flag, bool on)
        {
            _fontStyle = on ? _fontStyle | flag : _fontStyle & ~flag;
        }

        internal Style Clone()
        {
            var copy = (Style)MemberwiseClone();
            copy.ImageAlign = new ImageAlignDef
            {
                StretchHorz = ImageAlign.StretchHorz,
                StretchVert = ImageAlign.StretchVert,
                KeepAspectRatio = ImageAlign.KeepAspectRatio
            };
            return copy;
        }
    }

    /// <summary>A line's width and colour.</summary>
    public class LineDef
    {
        internal LineDef() : this(new Unit(1, UnitTypeEnum.Point), Color.Black) { }

        public LineDef(Unit width, Color color)
        {
            Width = width;
            Color = color;
        }

        public Unit Width { get; set; }
        public Color Color { get; set; }
    }
}
