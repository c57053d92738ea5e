/*
 * Groups a font name with integer bold, italic and underline values, a colorAcad value and a size
 * in one value type, filled by a single constructor.
 */
namespace RevitTCPServerPlugin
{
    public struct TextFormat
    {
        public string fontName;

        public int bold;

        public int italic;

        public int underline;

        public int colorAcad;

        public int size;

        public TextFormat(string fontName, int bold, int italic, int underline, int colorAcad, int size)
        {
            this.fontName = fontName;
            this.bold = bold;
            this.italic = italic;
            this.underline = underline;
            this.colorAcad = colorAcad;
            this.size = size;
        }
    }
}
