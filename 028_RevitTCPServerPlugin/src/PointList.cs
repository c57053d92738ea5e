/*
 * Keeps a list of points compared in plan only: Add and Contains both round X and Y to two
 * decimals and set Z to 0, so (1.234, 5.678, 9) and (1.23, 5.68, 0) count as the same point.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.UI;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System;
using System.Linq.Expressions;
using System.Security.Policy;
using System.Xml.Linq;

namespace RevitTCPServerPlugin
{
    public class PointList
    {
        private UIApplication app;
        public List<XYZ> points = new List<XYZ>();

        public PointList(UIApplication app)
        {
            this.app = app;
        }

        public void Add(XYZ point)
        {
            // Add does not check Contains, so duplicates are stored.
            this.points.Add(this.app.Application.Create.NewXYZ(Math.Round(point.X, 2), Math.Round(point.Y, 2), 0.0));
        }

        public bool Contains(XYZ point)
        {
            XYZ pointTest = this.app.Application.Create.NewXYZ(Math.Round(point.X, 2), Math.Round(point.Y, 2), 0.0);
            return this.points.Any(p => { 
                if (p.X == pointTest.X && p.Y == pointTest.Y)
                {
                    return true;
                }

                return false;
            });
        }
    }
}
