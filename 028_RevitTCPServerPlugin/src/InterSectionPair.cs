/*
 * Holds two curves and the point where they cross; the curves are kept as passed, while the point
 * is stored as a new XYZ built from the given one.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

namespace RevitTCPServerPlugin
{
    public class InterSectionPair
    {
        public UIApplication app;
        public Curve curve1;
        public Curve curve2;
        public XYZ intersectionPoint;

        public InterSectionPair(UIApplication app, Curve curve1, Curve curve2, XYZ intersectionPoint)
        {
            this.app = app;
            this.curve1 = curve1;
            this.curve2 = curve2;
            this.intersectionPoint = app.Application.Create.NewXYZ(intersectionPoint);
        }
    }
}
