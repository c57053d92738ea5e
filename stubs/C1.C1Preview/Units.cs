// Stand-in for the ComponentOne print document library (C1.C1Preview): measures, sizes and
// rectangles, with only the members the suite calls. Resolution units ("RU") of this stand-in
// are points (1/72 inch).
using System;
using System.Globalization;

namespace C1.C1Preview
{
    /// <summary>Units of measure. Document means the DefaultUnit of the document that uses the value.</summary>
    public enum UnitTypeEnum
    {
        Document = 0,
        Inch = 1,
        Point = 2,
        Mm = 3,
        Cm = 4,
        Twip = 5,
        Twips = 5,
        Pixel = 6
    }

    /// <summary>A length with its unit, or "auto" (size from content).</summary>
    public struct Unit
    {
        internal const double ScreenDpi = 96.0;

        private readonly double _value;
        private readonly UnitTypeEnum _units;
        private readonly bool _isAuto;
        private readonly bool _isSet;

        public Unit(double value, UnitTypeEnum units)
        {
            _value = value;
            _units = units;
            _isAuto = false;
            _isSet = true;
        }

        private Unit(bool auto)
        {
            _value = 0;
            _units = UnitTypeEnum.Document;
            _isAuto = auto;
            _isSet = true;
        }

        internal static readonly Unit Auto = new Unit(true);

        public double Value { get { return _value; } }
        internal UnitTypeEnum Units { get { return _units; } }
        internal bool IsAuto { get { return _isAuto; } }
        /// <summary>False for a Unit that was never given (Nothing).</summary>
        internal bool IsSet { get { return _isSet; } }
        internal bool IsAbsolute { get { return _isSet && !_isAuto; } }

        /// <summary>The value in another unit; pixels at the given resolution.</summary>
        public double ConvertUnit(UnitTypeEnum units, float dpi)
        {
            return FromPoints(ToPoints(UnitTypeEnum.Mm, dpi), units, dpi);
        }

        /// <summary>The value in points; Document units resolve to documentUnit.</summary>
        internal double ToPoints(UnitTypeEnum documentUnit, double dpi = ScreenDpi)
        {
            return ToPoints(_value, _units == UnitTypeEnum.Document ? documentUnit : _units, dpi);
        }

        internal static double ToPoints(double value, UnitTypeEnum units, double dpi = ScreenDpi)
        {
            switch (units)
            {
                case UnitTypeEnum.Inch: return value * 72.0;
                case UnitTypeEnum.Mm: return value * 72.0 / 25.4;
                case UnitTypeEnum.Cm: return value * 72.0 / 2.54;
                case UnitTypeEnum.Twip: return value / 20.0;
                case UnitTypeEnum.Pixel: return value * 72.0 / dpi;
                default: return value;
            }
        }

        internal static double FromPoints(double points, UnitTypeEnum units, double dpi = ScreenDpi)
        {
            return points / ToPoints(1.0, units, dpi);
        }

        public static implicit operator Unit(double value)
        {
            return new Unit(value, UnitTypeEnum.Document);
        }

        /// <summary>"auto", a number in document units, or a number with mm, cm, in, pt, tw or px.</summary>
        public static implicit operator Unit(string text)
        {
            string s = (text ?? string.Empty).Trim().ToLowerInvariant();
            if (s.Length == 0 || s == "auto") return Auto;
            string[] suffixes = { "mm", "cm", "in", "pt", "tw", "px" };
            UnitTypeEnum[] units = { UnitTypeEnum.Mm, UnitTypeEnum.Cm, UnitTypeEnum.Inch, UnitTypeEnum.Point, UnitTypeEnum.Twip, UnitTypeEnum.Pixel };
            for (int i = 0; i < suffixes.Length; i++)
                if (s.EndsWith(suffixes[i]))
                    return new Unit(double.Parse(s.Substring(0, s.Length - 2), CultureInfo.InvariantCulture), units[i]);
            return new Unit(double.Parse(s, CultureInfo.InvariantCulture), UnitTypeEnum.Document);
        }

        public override string ToString()
        {
            return _isAuto ? "auto" : _value.ToString(CultureInfo.InvariantCulture) + " " + _units;
        }

        /// <summary>The text of ToString, so that Val reads the number of a length.</summary>
        public static implicit operator string(Unit unit)
        {
            return unit.ToString();
        }
    }

    public struct SizeD
    {
        public SizeD(double width, double height) : this() { Width = width; Height = height; }

        public double Width { get; set; }
        public double Height { get; set; }
    }

    public struct RectangleD
    {
        public RectangleD(double x, double y, double width, double height) : this()
        {
            X = x; Y = y; Width = width; Height = height;
        }

        public double X { get; set; }
        public double Y { get; set; }
        public double Width { get; set; }
        public double Height { get; set; }
        public double Left { get { return X; } }
        public double Top { get { return Y; } }
        internal double Right { get { return X + Width; } }
        internal double Bottom { get { return Y + Height; } }
    }
}
