// Stand-in for the host API's Arc: kept by its end points (this stand-in has no curved geometry).
using System;
namespace Autodesk.Revit.DB
{
    public class Arc : Curve
    {
        /// <summary>Kept by its ends only, the arc's centre is taken halfway between them.</summary>
        public XYZ Center => (P0 + P1) / 2;
        public static Arc Create(XYZ end0, XYZ end1, XYZ pointOnArc) => new Arc { P0 = end0, P1 = end1 };
        public static Arc Create(XYZ center, double radius, double startAngle, double endAngle, XYZ xAxis, XYZ yAxis) =>
            new Arc { P0 = center + (xAxis * Math.Cos(startAngle) + yAxis * Math.Sin(startAngle)) * radius, P1 = center + (xAxis * Math.Cos(endAngle) + yAxis * Math.Sin(endAngle)) * radius };
    }
}
