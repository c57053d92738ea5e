/*
 * Bundles a room, an image, an optional element and curves; the constructor copies the curve list,
 * so later edits to the caller's list leave it unchanged.
 */
using System.Collections.Generic;
using System.Drawing;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Architecture;

namespace RevitTCPServerPlugin
{
    public class TouchingElement
    {
        public Room room;
        public Image image;
        public Element element;
        public List<Curve> curves = new List<Curve>();

        public TouchingElement(Room room, Image image, List<Curve> curves, Element element = null)
        {
            this.room = room;
            this.image = image;
            this.element = element;
            this.curves.AddRange(curves);
        }
    }
}
