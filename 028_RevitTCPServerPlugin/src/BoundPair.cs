/*
 * Pairs an integer ID with a Revit curve in one small value type.
 */
using Autodesk.Revit.DB;

namespace RevitTCPServerPlugin
{
    public struct BoundPair
    {
        public int ID;
        public Curve Curve;

        public BoundPair(int ID, Curve Curve)
        {
            this.ID = ID;
            this.Curve = Curve;
        }

    }
}
