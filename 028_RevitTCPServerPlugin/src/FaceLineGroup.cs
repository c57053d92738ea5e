/*
 * Collects contour lines lying on one terrain triangle and returns the points within a height
 * band. The constructor copies the triangle's three corners; callers fill contourLines, then query
 * a band whose U is the lower and V the upper height, each widened by 0.1.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using System.Collections.Generic;

namespace RevitTCPServerPlugin
{
    public class FaceLineGroup
    {
        private UIApplication app;
        public List<Line> contourLines = new List<Line>();
        public Triangle triangle;

        /// <summary>
        /// Corner points are copied through NewXYZ into this object's triangle, using the app
        /// reference of the passed triangle.
        /// </summary>
        public FaceLineGroup(UIApplication app, Triangle triangle)
        {
            this.app = app;
            this.triangle.p0 = triangle.app.Application.Create.NewXYZ(triangle.p0);
            this.triangle.p1 = triangle.app.Application.Create.NewXYZ(triangle.p1);
            this.triangle.p2 = triangle.app.Application.Create.NewXYZ(triangle.p2);
        }

        /// <summary>
        /// Keeps both endpoints of each contour line whose start Z is within [U − 0.1, V + 0.1],
        /// then each triangle corner in the same band. Only the start Z is tested, so an end point
        /// outside the band is kept with its line. With U = 10 and V = 12, a start at Z 9.95 passes
        /// and one at 9.85 fails. The result is a new list and duplicates are kept.
        /// </summary>
        public List<XYZ> GetTerrainPoints(UV bereich)
        {
            double Offset = 0.1;
            List<XYZ> xyzList1 = new List<XYZ>();
            List<XYZ> xyzList2 = new List<XYZ>();
            foreach (Line contourLine in this.contourLines)
            {
                if (RevitTCPServerPlugin.GetEndPoint(contourLine, 0).Z + Offset >= bereich.U && RevitTCPServerPlugin.GetEndPoint(contourLine, 0).Z - Offset <= bereich.V)
                {
                    xyzList1.Add(RevitTCPServerPlugin.GetEndPoint(contourLine, 0));
                    xyzList1.Add(RevitTCPServerPlugin.GetEndPoint(contourLine, 1));
                }
            }
            if (this.triangle.p0.Z + Offset >= bereich.U && this.triangle.p0.Z - Offset <= bereich.V)
                xyzList1.Add(this.triangle.p0);
            if (this.triangle.p1.Z + Offset >= bereich.U && this.triangle.p1.Z - Offset <= bereich.V)
                xyzList1.Add(this.triangle.p1);
            if (this.triangle.p2.Z + Offset >= bereich.U && this.triangle.p2.Z - Offset <= bereich.V)
                xyzList1.Add(this.triangle.p2);
            foreach (XYZ xyz in xyzList1)
                xyzList2.Add(xyz);
            return xyzList2;

        }

        /// <summary>
        /// Same band test for contour lines only; triangle corners are not added.
        /// </summary>
        public List<XYZ> GetTerrainPointsWithoutPeaks(UV bereich)
        {
            double Offset = 0.1;
            List<XYZ> xyzList1 = new List<XYZ>();
            List<XYZ> xyzList2 = new List<XYZ>();
            foreach (Line contourLine in this.contourLines)
            {
                if (RevitTCPServerPlugin.GetEndPoint(contourLine, 0).Z + Offset >= bereich.U && RevitTCPServerPlugin.GetEndPoint(contourLine, 0).Z - Offset <= bereich.V)
                {
                    xyzList1.Add(RevitTCPServerPlugin.GetEndPoint(contourLine, 0));
                    xyzList1.Add(RevitTCPServerPlugin.GetEndPoint(contourLine, 1));
                }
            }
            foreach (XYZ xyz in xyzList1)
                xyzList2.Add(xyz);
            return xyzList2;
        }
    }

}
