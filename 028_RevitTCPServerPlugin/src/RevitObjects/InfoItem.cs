/*
 * Holds a name, a color and a numeric value; the constructor starts oldValue equal to value.
 */
using System.Drawing;

namespace RevitObjects
{
    public class InfoItem
    {
        public string name = "";
        public Color color = Color.White;
        public double value = 10;
        public double oldValue = 10;

        public InfoItem(string name, Color color, double value)
        {
            this.name = name;
            this.color = color;
            this.value = value;
            this.oldValue = value;
        }
    }
}
