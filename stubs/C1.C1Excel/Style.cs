// Stand-in for the ComponentOne Excel library (C1.C1Excel): cell styles and their enumerations,
// with only the members the suite calls.
using System;
using System.Drawing;
using System.Text;

namespace C1.C1Excel
{
    public enum XLAlignHorzEnum
    {
        General = 0,
        Left = 1,
        Center = 2,
        Right = 3
    }

    public enum XLAlignVertEnum
    {
        Top = 0,
        Center = 1,
        Bottom = 2
    }

    public enum XLLineStyleEnum
    {
        None = 0,
        Thin = 1,
        Dashed = 3,
        Dotted = 4,
        Thick = 5,
        Double = 6,
        Hair = 7
    }

    /// <summary>The look of a cell, row or column. Colours left Transparent are not set.</summary>
    public class XLStyle
    {
        public XLStyle(C1XLBook book)
        {
            ForeColor = Color.Transparent;
            BackColor = Color.Transparent;
            AlignHorz = XLAlignHorzEnum.General;
            AlignVert = XLAlignVertEnum.Bottom;
            Locked = true;
            Format = string.Empty;
        }

        public Font Font { get; set; }
        public Color ForeColor { get; set; }
        public Color BackColor { get; set; }
        /// <summary>Text rotation in degrees: 0 to 90 upwards, 91 to 180 downwards (180 is straight down).</summary>
        public int Rotation { get; set; }
        /// <summary>Excel number format, such as "#,##0.00" or "@".</summary>
        public string Format { get; set; }
        public XLAlignHorzEnum AlignHorz { get; set; }
        public XLAlignVertEnum AlignVert { get; set; }
        public bool WordWrap { get; set; }
        public bool Locked { get; set; }
        public XLLineStyleEnum BorderLeft { get; set; }
        public XLLineStyleEnum BorderRight { get; set; }
        public XLLineStyleEnum BorderTop { get; set; }
        public XLLineStyleEnum BorderBottom { get; set; }

        public XLStyle Clone()
        {
            return (XLStyle)MemberwiseClone();
        }

        /// <summary>Everything that makes two styles look alike, so equal styles share one file style.</summary>
        internal string Signature()
        {
            return string.Join("|", Font == null ? "" : Font.Name + "/" + Font.SizeInPoints + "/" + (int)Font.Style,
                ForeColor.ToArgb(), BackColor.ToArgb(), Rotation, Format, AlignHorz, AlignVert, WordWrap, Locked,
                BorderLeft, BorderRight, BorderTop, BorderBottom);
        }

        /// <summary>Turns an Excel number format into a .NET format string ("General" gives "").</summary>
        public static string FormatXLToDotNet(string xlFormat)
        {
            if (string.IsNullOrEmpty(xlFormat) || xlFormat == "@" ||
                string.Equals(xlFormat, "General", StringComparison.OrdinalIgnoreCase))
                return string.Empty;
            // Only the first section (positive numbers) carries over.
            string fmt = xlFormat.Split(';')[0];
            var sb = new StringBuilder();
            bool isDate = fmt.IndexOfAny(new[] { 'y', 'Y', 'd', 'D' }) >= 0;
            bool afterHour = false;
            for (int i = 0; i < fmt.Length; i++)
            {
                char ch = fmt[i];
                if (ch == '[')
                {
                    // colour and locale tags like [Red] or [$-407] have no .NET counterpart
                    int end = fmt.IndexOf(']', i);
                    if (end < 0) break;
                    i = end;
                    continue;
                }
                if (ch == '"')
                {
                    int end = fmt.IndexOf('"', i + 1);
                    if (end < 0) end = fmt.Length - 1;
                    sb.Append('\'').Append(fmt, i + 1, end - i - 1).Append('\'');
                    i = end;
                    continue;
                }
                if (ch == '_' || ch == '*') { i++; continue; } // padding marks
                if (ch == 'h' || ch == 'H') { afterHour = true; sb.Append('H'); continue; }
                if ((ch == 'm' || ch == 'M') && isDate && !afterHour) { sb.Append('M'); continue; }
                if (ch == 'm' || ch == 'M') { sb.Append('m'); continue; }
                if (ch == 's' || ch == 'S') { afterHour = false; sb.Append('s'); continue; }
                if (ch == 'Y' || ch == 'D') { sb.Append(char.ToLowerInvariant(ch)); continue; }
                sb.Append(ch);
            }
            return sb.ToString();
        }

        /// <summary>Turns a .NET format string into an Excel number format ("" gives "General").</summary>
        public static string FormatDotNetToXL(string dotNetFormat)
        {
            if (string.IsNullOrEmpty(dotNetFormat)) return "General";
            string fmt = dotNetFormat.Trim();
            // standard formats: a letter and an optional number of decimals
            if (fmt.Length <= 3 && char.IsLetter(fmt[0]))
            {
                int decimals;
                bool hasDecimals = int.TryParse(fmt.Substring(1), out decimals);
                string frac = hasDecimals && decimals > 0 ? "." + new string('0', decimals) : "";
                switch (char.ToUpperInvariant(fmt[0]))
                {
                    case 'N': return "#,##0" + (hasDecimals ? frac : ".00");
                    case 'F': return "0" + (hasDecimals ? frac : ".00");
                    case 'C': return "#,##0" + (hasDecimals ? frac : ".00") + " \"" +
                                     System.Globalization.NumberFormatInfo.CurrentInfo.CurrencySymbol + "\"";
                    case 'P': return "0" + (hasDecimals ? frac : ".00") + "%";
                    case 'E': return "0" + (hasDecimals ? frac : ".000000") + "E+00";
                    case 'D':
                        if (fmt == "d") return ToXLDate(System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern);
                        if (fmt == "D") return ToXLDate(System.Globalization.DateTimeFormatInfo.CurrentInfo.LongDatePattern);
                        return "0";
                    case 'G': return "General";
                    case 'T':
                        if (fmt == "t") return "hh:mm";
                        if (fmt == "T") return "hh:mm:ss";
                        break;
                }
            }
            return ToXLDate(fmt);
        }

        // .NET custom formats read like Excel's, except that months are "M" and text is quoted.
        private static string ToXLDate(string fmt)
        {
            var sb = new StringBuilder();
            for (int i = 0; i < fmt.Length; i++)
            {
                char ch = fmt[i];
                if (ch == '\'')
                {
                    int end = fmt.IndexOf('\'', i + 1);
                    if (end < 0) end = fmt.Length - 1;
                    sb.Append('"').Append(fmt, i + 1, end - i - 1).Append('"');
                    i = end;
                }
                else if (ch == 'M') sb.Append('m');
                else if (ch == 'H') sb.Append('h');
                else sb.Append(ch);
            }
            return sb.ToString();
        }
    }
}
