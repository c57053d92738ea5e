using System;
using System.Collections.Generic;
using System.Globalization;

namespace RevitTCPServerPlugin
{
    /// <summary>
    /// One dash of a hatch line: a visible length followed by a hidden one.
    /// </summary>
    public class InterruptedLine
    {
        public double visibleLength;
        public double hiddenLength;

        public InterruptedLine(double visibleLength, double hiddenLength)
        {
            this.visibleLength = visibleLength;
            this.hiddenLength = hiddenLength;
        }
    }

    /// <summary>
    /// One line family of a hatch pattern, read from a pattern file line
    /// "angle, x, y, shift, offset [, dash, gap ...]". Positive dash lengths are drawn, negative
    /// ones are gaps.
    /// </summary>
    public class LineDefinition
    {
        public double angle;
        public double xPos;
        public double yPos;
        public double shift;
        public double offset;
        public List<InterruptedLine> linePattern = new List<InterruptedLine>();
        public int lineNumber;
        public string fileName;

        public LineDefinition(string line, int lineNumber, string fileName)
        {
            this.lineNumber = lineNumber;
            this.fileName = fileName;
            string[] parts = line.Split(',');
            double[] values = new double[parts.Length];
            for (int i = 0; i < parts.Length; i++)
            {
                double.TryParse(parts[i].Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out values[i]);
            }
            if (values.Length > 0) angle = values[0];
            if (values.Length > 1) xPos = values[1];
            if (values.Length > 2) yPos = values[2];
            if (values.Length > 3) shift = values[3];
            if (values.Length > 4) offset = values[4];
            for (int i = 5; i < values.Length; i++)
            {
                double visible = values[i] >= 0 ? values[i] : 0;
                double hidden = values[i] < 0 ? values[i] : 0;
                if (values[i] >= 0 && i + 1 < values.Length && values[i + 1] < 0)
                {
                    hidden = values[i + 1];
                    i++;
                }
                linePattern.Add(new InterruptedLine(visible, hidden));
            }
        }
    }
}
