// Stand-in for ACadSharp (the real one is not served by any registry), written from the callers
// in 002_ObjLib: HATCH with its boundary paths. Angles are in radians.
using System;
using System.Collections.Generic;
using CSMath;

namespace ACadSharp.Entities
{
    /// <summary>HATCH group 76.</summary>
    public enum HatchPatternType
    {
        UserDefined = 0,
        Predefined = 1,
        Custom = 2,
    }

    public class Hatch : Entity
    {
        public override ObjectType ObjectType { get { return ObjectType.HATCH; } }
        /// <summary>Group 76 (a solid fill is Predefined, pattern "SOLID").</summary>
        public HatchPatternType PatternType { get; set; }
        public List<BoundaryPath> Paths { get; } = new List<BoundaryPath>();

        /// <summary>
        /// One boundary loop: either a single Polyline edge (IsPolyline) or a chain of line, arc,
        /// ellipse and spline edges. Edges can be replaced by index.
        /// </summary>
        public class BoundaryPath
        {
            public List<Edge> Edges { get; } = new List<Edge>();
            public bool IsPolyline { get { return Edges.Exists(e => e.Type == EdgeType.Polyline); } }

            /// <summary>DXF group 72 numbering (0 stands for a polyline path).</summary>
            public enum EdgeType
            {
                Polyline = 0,
                Line = 1,
                CircularArc = 2,
                EllipticArc = 3,
                Spline = 4,
            }

            public abstract class Edge
            {
                public abstract EdgeType Type { get; }
                internal abstract void Extend(Box box);
            }

            public class Line : Edge
            {
                public override EdgeType Type { get { return EdgeType.Line; } }
                public XY Start { get; set; }
                public XY End { get; set; }
                internal override void Extend(Box box) { box.Add(Start); box.Add(End); }
            }

            /// <summary>
            /// A circular arc from StartAngle to EndAngle (radians, as stored in the DXF). When
            /// CounterClockWise is false the DXF stores the angles mirrored: the arc runs
            /// clockwise from -StartAngle to -EndAngle.
            /// </summary>
            public class Arc : Edge
            {
                public override EdgeType Type { get { return EdgeType.CircularArc; } }
                public XY Center { get; set; }
                public double Radius { get; set; }
                public double StartAngle { get; set; }
                public double EndAngle { get; set; }
                public bool CounterClockWise { get; set; }
                internal override void Extend(Box box)
                {
                    if (CounterClockWise) box.AddArc(Center, Radius, StartAngle, EndAngle);
                    else box.AddArc(Center, Radius, -EndAngle, -StartAngle);
                }
            }

            /// <summary>An elliptic arc; MajorAxisEndPoint is relative to Center, angles in radians.</summary>
            public class Ellipse : Edge
            {
                public override EdgeType Type { get { return EdgeType.EllipticArc; } }
                public XY Center { get; set; }
                public XY MajorAxisEndPoint { get; set; }
                public double MinorToMajorRatio { get; set; }
                public double StartAngle { get; set; }
                public double EndAngle { get; set; }
                public bool CounterClockWise { get; set; }
                internal override void Extend(Box box)
                {
                    double s = CounterClockWise ? StartAngle : -EndAngle, e = CounterClockWise ? EndAngle : -StartAngle;
                    while (e <= s) e += 2 * Math.PI;
                    XY minor = MajorAxisEndPoint.Perpendicular() * MinorToMajorRatio;
                    for (int k = 0; k <= 64; k++)
                    {
                        double a = s + (e - s) * k / 64;
                        box.Add(Center + MajorAxisEndPoint * Math.Cos(a) + minor * Math.Sin(a));
                    }
                }
            }

            /// <summary>A spline edge; the curve lies within its control points (or fit points when it has none).</summary>
            public class Spline : Edge
            {
                public override EdgeType Type { get { return EdgeType.Spline; } }
                public List<XY> ControlPoints { get; } = new List<XY>();
                public List<XY> FitPoints { get; } = new List<XY>();
                internal override void Extend(Box box)
                {
                    foreach (XY p in ControlPoints.Count > 0 ? ControlPoints : FitPoints) box.Add(p);
                }
            }

            /// <summary>
            /// A polyline path. Vertices are values: change one and write it back by index.
            /// Bulges runs alongside Vertices (0 for a straight segment).
            /// </summary>
            public class Polyline : Edge
            {
                public override EdgeType Type { get { return EdgeType.Polyline; } }
                public List<XY> Vertices { get; } = new List<XY>();
                public List<double> Bulges { get; } = new List<double>();
                public bool IsClosed { get; set; }
                internal override void Extend(Box box)
                {
                    int n = Vertices.Count;
                    for (int i = 0; i < n; i++)
                    {
                        box.Add(Vertices[i]);
                        double b = i < Bulges.Count ? Bulges[i] : 0;
                        if (b == 0 || (i == n - 1 && !IsClosed)) continue;
                        XY p1 = Vertices[i], p2 = Vertices[(i + 1) % n], d = p2 - p1;
                        XY c = (p1 + p2) / 2 + d.Perpendicular() * ((1 - b * b) / (4 * b));
                        double a1 = Math.Atan2(p1.Y - c.Y, p1.X - c.X), a2 = Math.Atan2(p2.Y - c.Y, p2.X - c.X);
                        double r = (p1 - c).GetLength();
                        if (b > 0) box.AddArc(c, r, a1, a2); else box.AddArc(c, r, a2, a1);
                    }
                }
            }

            /// <summary>The box around all edges (arcs by their swept part); Min above Max when there are none.</summary>
            public BoundingBox GetBoundingBox()
            {
                var box = new Box();
                foreach (Edge e in Edges) e.Extend(box);
                return new BoundingBox(new XY(box.MinX, box.MinY), new XY(box.MaxX, box.MaxY));
            }
        }
    }

    /// <summary>A growing 2D box used for the bounding boxes.</summary>
    internal class Box
    {
        internal double MinX = double.PositiveInfinity, MinY = double.PositiveInfinity;
        internal double MaxX = double.NegativeInfinity, MaxY = double.NegativeInfinity;

        internal void Add(XY p)
        {
            MinX = Math.Min(MinX, p.X); MinY = Math.Min(MinY, p.Y);
            MaxX = Math.Max(MaxX, p.X); MaxY = Math.Max(MaxY, p.Y);
        }

        /// <summary>Adds the counter-clockwise arc from angle s to e: its ends and every axis crossing between.</summary>
        internal void AddArc(XY c, double r, double s, double e)
        {
            while (e <= s) e += 2 * Math.PI;
            Add(c + new XY(Math.Cos(s), Math.Sin(s)) * r);
            Add(c + new XY(Math.Cos(e), Math.Sin(e)) * r);
            for (double q = Math.Ceiling(s / (Math.PI / 2)) * (Math.PI / 2); q < e; q += Math.PI / 2)
                Add(c + new XY(Math.Cos(q), Math.Sin(q)) * r);
        }
    }
}
