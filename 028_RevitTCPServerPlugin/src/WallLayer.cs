/*
 * Pairs a compound structure layer with a UV holding its two borders, and converts the span
 * between those borders to meters.
 */
namespace RevitTCPServerPlugin
{
    public class WallLayer
    {
        public Autodesk.Revit.DB.UV layerBorders;
        public Autodesk.Revit.DB.CompoundStructureLayer csl;

        public WallLayer(Autodesk.Revit.DB.UV layerBorders, Autodesk.Revit.DB.CompoundStructureLayer csl)
        {
            this.layerBorders = layerBorders;
            this.csl = csl;
        }

        /// <summary>
        /// V minus U is the thickness in feet, and 0.3048 converts it to meters; borders 0.5 and
        /// 1.0 give 0.1524 m, and a null border pair gives 0.
        /// </summary>
        public double GetThicknessInMeters()
        {
            if (this.layerBorders != null)
            {
                double m = (this.layerBorders.V - this.layerBorders.U) * 0.3048;
                return m;
            }

            return 0;
        }
    }
}
