/*
 * Holds a 3D triangle as three PXXYZ points plus a normal supplied by the caller, and checks at
 * construction whether Revit lines can be built for its edges. The constructor calls GetEdges and
 * clears isDrawable if that throws, so callers can skip the triangle; the edges built there are
 * not kept. GetCenter returns the middle of the points' axis-aligned bounding box.
 */
using System.Linq;

namespace RevitTCPServerPlugin
{
    public class Triangle3D
    {
        public PXXYZ p0;
        public PXXYZ p1;
        public PXXYZ p2;
        public PXXYZ normal;
        /// <summary>
        /// Stays true unless building the edges threw in the constructor.
        /// </summary>
        public bool isDrawable = true;

        public Triangle3D(Autodesk.Revit.UI.UIApplication app, PXXYZ a, PXXYZ b, PXXYZ c, PXXYZ normal)
        {
            // point should be in right hand order for normal to be computed correctly
            this.p0 = a;
            this.p1 = b;
            this.p2 = c;
            this.normal = normal;
            try
            {
                Autodesk.Revit.DB.CurveArray edges = GetEdges(app);
            }
            catch
            {
                this.isDrawable = false;
                return;
            }
        }


        /// <summary>
        /// Builds a closed loop A to B, B to C, C to A in vertex order, with each line from
        /// CreateLine. No edges are stored, so each call builds them again.
        /// </summary>
        public Autodesk.Revit.DB.CurveArray GetEdges(Autodesk.Revit.UI.UIApplication app)
        {
            Autodesk.Revit.DB.CurveArray edges = new Autodesk.Revit.DB.CurveArray();
            Autodesk.Revit.DB.XYZ ptA = this.p0.GetAsXYZ(app);
            Autodesk.Revit.DB.XYZ ptB = this.p1.GetAsXYZ(app);
            Autodesk.Revit.DB.XYZ ptC = this.p2.GetAsXYZ(app);

            edges.Append(RevitTCPServerPlugin.CreateLine(app, ptA, ptB));
            edges.Append(RevitTCPServerPlugin.CreateLine(app, ptB, ptC));
            edges.Append(RevitTCPServerPlugin.CreateLine(app, ptC, ptA));
            return edges;
        }


        /// <summary>
        /// Returns the bounding-box center, not the centroid: for (0,0,0), (4,0,0) and (0,2,0) it
        /// gives (2,1,0), while the vertex average would be (4/3, 2/3, 0).
        /// </summary>
        public PXXYZ GetCenter()
        {
            double minX = this.p0.X;//start with first point
            double minY = this.p0.Y;
            double minZ = this.p0.Z;

            double maxX = this.p0.X;
            double maxY = this.p0.Y;
            double maxZ = this.p0.Z;

            if (this.p1.X < minX)
            {
                minX = this.p1.X;
            }
            if (this.p2.X < minX)
            {
                minX = this.p2.X;
            }

            if (this.p1.Y < minY)
            {
                minY = this.p1.Y;
            }
            if (this.p2.Y < minY)
            {
                minY = this.p2.Y;
            }

            if (this.p1.Z < minZ)
            {
                minZ = this.p1.Z;
            }
            if (this.p2.Z < minZ)
            {
                minZ = this.p2.Z;
            }



            if (this.p1.X > maxX)
            {
                maxX = this.p1.X;
            }
            if (this.p2.X > maxX)
            {
                maxX = this.p2.X;
            }

            if (this.p1.Y > maxY)
            {
                maxY = this.p1.Y;
            }
            if (this.p2.Y > maxY)
            {
                maxY = this.p2.Y;
            }

            if (this.p1.Z > maxZ)
            {
                maxZ = this.p1.Z;
            }
            if (this.p2.Z > maxZ)
            {
                maxZ = this.p2.Z;
            }

            return new PXXYZ(minX + (maxX - minX) / 2, minY + (maxY - minY) / 2, minZ + (maxZ - minZ) / 2);
        }
    }
}
