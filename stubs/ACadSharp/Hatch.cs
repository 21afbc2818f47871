// Stand-in for ACadSharp (the real one is not served by any registry), written from the callers
// in ObjLib: HATCH with its boundary paths. Angles are in radians.
using System;
using System.Collections.Generic;
using CSMath;

namespace ACadSharp.Entities
{
    /// <summary>HATCH group 76.</summary>
    public enum HatchPatternType
    {
        Predefined = 1,
    }

    public class Hatch : Entity
    {
        public override ObjectType ObjectType { get { return ObjectType.HATCH; } }
        /// <summary>Group 76 (a solid fill is Predefined, pattern "SOLID").</summary>
        public HatchPatternType PatternType { get; set; }
        public List<BoundaryPath> Paths { get; } = new List<BoundaryPath>();

        /// <summary>
        /// One boundary loop: either a single Polyline edge (IsPolyline) or a chain of line and arc
        /// edges. Edges can be replaced by index.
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

            /// <summary>A polyline path. Vertices are values: change one and write it back by index.</summary>
            public class Polyline : Edge
            {
                public override EdgeType Type { get { return EdgeType.Polyline; } }
                public List<XY> Vertices { get; } = new List<XY>();
                public bool IsClosed { get; set; }
                internal override void Extend(Box box) { foreach (XY p in Vertices) box.Add(p); }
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
