/*
 * Holds one parsed pattern (name, description, type, a marker flag and its LineDefinition rows)
 * together with static helpers. These helpers classify patterns by their rows, check integer
 * points against a bounded area with tolerance, test exact angles and compute a perpendicular
 * offset vector.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;

namespace RevitTCPServerPlugin
{
    public class PatternDefinition
    {
        public bool isPXBIM = false;
        public string name = "";
        public string description = "";
        public string type = "";

        public List<LineDefinition> lines = new List<LineDefinition>();

        public PatternDefinition()
        {

        }

        /// <summary>
        /// Copies the given rows into this instance's own list, so later changes to the caller's
        /// list do not reach it.
        /// </summary>
        public PatternDefinition(string name, string description, string type, ref List<LineDefinition> lines)
        {
            this.name = name;
            this.description = description;
            this.type = type;
            this.lines.AddRange(lines);
        }

        /// <summary>
        /// Case-insensitive and ignores surrounding spaces, so ' solid ' counts as solid.
        /// </summary>
        public bool isSolid()
        {
            if (name.ToUpper().Trim() == "SOLID")
                return true;
            else
                return false;
        }

        /// <summary>
        /// Sums the linePattern entries over all rows and treats 2 or fewer as simple; for example,
        /// two rows with one entry each give 2 and pass, while three entries fail.
        /// </summary>
        public bool isSimple()
        {
            int limit = 2;
            int count = 0;

            foreach (LineDefinition lineDefinition in lines)
            {
                count = count + lineDefinition.linePattern.Count;

            }
            if (count > limit)
                return false;
            else
                return true;
        }

        /// <summary>
        /// Same count with a caller-supplied limit; an empty list counts 0 and passes for any limit
        /// of zero or more.
        /// </summary>
        public static bool isSimple(ref List<LineDefinition> inputLines, int limit)
        {
            int count = 0;

            foreach (LineDefinition lineDefinition in inputLines)
            {
                count = count + lineDefinition.linePattern.Count;

            }
            if (count > limit)
                return false;
            else
                return true;
        }

        private static double DegreesToRadiant(double angleInDegrees)
        {
            return angleInDegrees = angleInDegrees / 180 * Math.PI;
        }

        /// <summary>
        /// True only for exactly one row with no linePattern entries.
        /// </summary>
        private static bool IsSolidFillPattern(ref List<LineDefinition> lines)
        {

            if (lines.Count == 1 && lines[0].linePattern.Count == 0)
                return true;

            return false;
        }

        /// <summary>
        /// Both bounds are strict and widened by tolerance: with sizeX 100 and tolerance 5, x from
        /// -4 to 104 passes, but -5 and 105 do not.
        /// </summary>
        public static bool isInLimits(int x, int y, int sizeX, int sizeY, int tolerance)
        {
            if (x < sizeX + tolerance && x > 0 - tolerance && y < sizeY + tolerance && y > 0 - tolerance)
                return true;

            return false;
        }

        public static bool isLineInLimits(int p1x, int p1y, int p2x, int p2y, int sizeX, int sizeY, int tolerance)
        {

            if (isInLimits(p1x, p1y, sizeX, sizeY, tolerance) && isInLimits(p2x, p2y, sizeX, sizeY, tolerance))
                return true;
            else
                return false;
        }

        /// <summary>
        /// Matches exact values only, so 180.0 is horizontal but a computed 179.9999 is not.
        /// </summary>
        public static bool isHorizontal(double angleInDegrees)
        {
            List<double> horizontalDegrees = new List<double>();
            double[] horizontal = new double[] { -540, -360, -180, 0, 180, 360, 540 };
            horizontalDegrees.AddRange(horizontal);

            if (horizontalDegrees.Contains(angleInDegrees))
                return true;

            return false;
        }

        public static bool isVertical(double angleInDegrees)
        {
            List<double> verticalDegrees = new List<double>();
            double[] vertical = new double[] { -450, -270, 90, 270, 450 };
            verticalDegrees.AddRange(vertical);

            if (verticalDegrees.Contains(angleInDegrees))
                return true;

            return false;
        }

        /// <summary>
        /// Adds offsetShiftVector to vector, normalizes the sum and returns a vector at right
        /// angles to it, scaled by distance, with each component truncated toward zero to a whole
        /// number. Example: vector (3,4), no shift and distance 10 give unit (0.6,0.8) and result
        /// (8,-6). A zero distance or a zero shifted vector returns (0,0).
        /// </summary>
        public static PointF GetLateralVector(PointF vector, double distance, PointF offsetShiftVector)
        {
            float x = 0.0f; float y = 0.0f;

            vector.X = vector.X + offsetShiftVector.X;
            vector.Y = vector.Y + offsetShiftVector.Y;

            PointF unitaryVector = new PointF(0.0f, 0.0f);

            if (distance == 0)
                return new PointF(x, y);
            if (vector.X == 0 && vector.Y == 0)
                return new PointF(x, y);

            //get the modulus ot the vector
            double modulus = Math.Sqrt((vector.X * vector.X + vector.Y * vector.Y));

            //get unitary vector of vector

            unitaryVector.X = (float)(vector.X / modulus);
            unitaryVector.Y = (float)(vector.Y / modulus);

            //get the lateral distanced vector
            if (distance < 0)
            {
                x = (int)(-1 * unitaryVector.Y * distance);
                y = (int)(unitaryVector.X * distance);
            }
            else
            {
                x = (int)(unitaryVector.Y * distance);
                y = (int)(-1 * unitaryVector.X * distance);
            }


            return new PointF(x, y);

        }
    }
}
