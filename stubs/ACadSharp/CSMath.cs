// Stand-in for CSMath (shipped with ACadSharp; the real one is not served by any registry),
// written from the callers in ObjLib: XY and XYZ values with the operators they use.
using System;

namespace CSMath
{
    /// <summary>A 2D point or vector (a value: copies are independent).</summary>
    public struct XY
    {
        public double X { get; set; }
        public double Y { get; set; }

        public XY(double x, double y) { X = x; Y = y; }

        public double GetLength() { return Math.Sqrt(X * X + Y * Y); }

        /// <summary>Unit vector in the same direction; a zero vector stays zero.</summary>
        public XY Normalize()
        {
            double l = GetLength();
            return l == 0 ? this : new XY(X / l, Y / l);
        }

        /// <summary>This vector turned 90 degrees counter-clockwise: (x, y) gives (-y, x).</summary>
        public XY Perpendicular() { return new XY(-Y, X); }

        public static XY operator +(XY a, XY b) { return new XY(a.X + b.X, a.Y + b.Y); }
        public static XY operator -(XY a, XY b) { return new XY(a.X - b.X, a.Y - b.Y); }
        public static XY operator *(XY a, double f) { return new XY(a.X * f, a.Y * f); }
        public static XY operator /(XY a, double f) { return new XY(a.X / f, a.Y / f); }
    }

    /// <summary>A 3D point or vector (a value: copies are independent).</summary>
    public struct XYZ
    {
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }

        public XYZ(double x, double y, double z) { X = x; Y = y; Z = z; }

        public static XYZ operator +(XYZ a, XYZ b) { return new XYZ(a.X + b.X, a.Y + b.Y, a.Z + b.Z); }
    }

    /// <summary>An axis-aligned 2D box, as returned by Hatch.BoundaryPath.GetBoundingBox.</summary>
    public struct BoundingBox
    {
        public XY Min { get; set; }
        public XY Max { get; set; }

        public BoundingBox(XY min, XY max) { Min = min; Max = max; }
    }
}
