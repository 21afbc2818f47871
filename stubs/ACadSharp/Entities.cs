// Stand-in for ACadSharp (the real one is not served by any registry), written from the callers
// in ObjLib: the entity kinds the viewer draws. Angles are in radians.
using System.Collections.Generic;
using ACadSharp.Tables;
using CSMath;

namespace ACadSharp.Entities
{
    /// <summary>What every entity has: kind, colour, layer, line weight, line type and its scale.</summary>
    public abstract class Entity
    {
        public abstract ObjectType ObjectType { get; }
        /// <summary>Group 62 / 420; ByLayer (index 256) when absent.</summary>
        public Color Color { get; set; } = Color.ByLayer;
        /// <summary>Group 8, resolved in the LAYER table (an unknown name gets a layer of colour 7).</summary>
        public Layer Layer { get; set; }
        /// <summary>Group 370; ByLayer when absent.</summary>
        public LineweightType LineWeight { get; set; } = LineweightType.ByLayer;
        /// <summary>Group 6; ByLayer (or absent) gives the layer's line type. Never null: Continuous when unknown.</summary>
        public LineType LineType { get; set; }
        /// <summary>Group 48; 1 when absent.</summary>
        public double LineTypeScale { get; set; } = 1.0;

        // Names kept while reading, resolved once all tables and blocks are known.
        internal string LayerName;
        internal string LineTypeName;
    }

    public class Line : Entity
    {
        public override ObjectType ObjectType { get { return ObjectType.LINE; } }
        public XYZ StartPoint { get; set; }
        public XYZ EndPoint { get; set; }
    }

    [System.Flags]
    public enum LwPolylineFlags : short
    {
        Closed = 1,
    }

    /// <summary>A 2D polyline; each vertex may carry a bulge (tan of a quarter of the arc angle) and widths.</summary>
    public class LwPolyline : Entity
    {
        public override ObjectType ObjectType { get { return ObjectType.LWPOLYLINE; } }
        public LwPolylineFlags Flags { get; set; }
        public bool IsClosed { get { return (Flags & LwPolylineFlags.Closed) != 0; } }
        /// <summary>Vertices are objects: changing one changes the polyline.</summary>
        public List<Vertex> Vertices { get; } = new List<Vertex>();

        public class Vertex
        {
            public XY Location { get; set; }
            public double Bulge { get; set; }
            public double StartWidth { get; set; }
            public double EndWidth { get; set; }
        }
    }

    /// <summary>POLYLINE group 70 bits.</summary>
    [System.Flags]
    public enum PolylineFlags : short
    {
        Closed = 1,
        Is3D = 8,
        PolygonMesh = 16,
        PolyfaceMesh = 64,
    }

    /// <summary>A POLYLINE with bit 8 (3D) set, with its VERTEX records.</summary>
    public class Polyline3D : Entity
    {
        public override ObjectType ObjectType { get { return ObjectType.POLYLINE_3D; } }
        public PolylineFlags Flags { get; set; }
        public bool IsClosed { get { return (Flags & PolylineFlags.Closed) != 0; } }
        public List<Vertex3D> Vertices { get; } = new List<Vertex3D>();
    }

    /// <summary>A VERTEX of a 3D polyline (an object: changing one changes the polyline).</summary>
    public class Vertex3D
    {
        public XYZ Location { get; set; }
        public double Bulge { get; set; }
    }

    public class Circle : Entity
    {
        public override ObjectType ObjectType { get { return ObjectType.CIRCLE; } }
        public XYZ Center { get; set; }
        public double Radius { get; set; }
    }

    /// <summary>A counter-clockwise arc from StartAngle to EndAngle (radians).</summary>
    public class Arc : Circle
    {
        public override ObjectType ObjectType { get { return ObjectType.ARC; } }
        public double StartAngle { get; set; }
        public double EndAngle { get; set; }
    }

    public class TextEntity : Entity
    {
        public override ObjectType ObjectType { get { return ObjectType.TEXT; } }
        public string Value { get; set; } = "";
        public XYZ InsertPoint { get; set; }
        public double Height { get; set; }
        /// <summary>Radians.</summary>
        public double Rotation { get; set; }
        public TextStyle Style { get; set; }
        internal string StyleName;
    }

    /// <summary>MTEXT group 71: 1 to 9, top left to bottom right by rows.</summary>
    public enum AttachmentPointType : short
    {
        TopLeft = 1,
    }

    public class MText : Entity
    {
        public override ObjectType ObjectType { get { return ObjectType.MTEXT; } }
        /// <summary>The 3 parts followed by the 1 part, formatting codes kept.</summary>
        public string Value { get; set; } = "";
        public XYZ InsertPoint { get; set; }
        public double Height { get; set; }
        /// <summary>Radians (group 50 in degrees, else the direction 11/21).</summary>
        public double Rotation { get; set; }
        /// <summary>Group 41, the reference rectangle width.</summary>
        public double RectangleWidth { get; set; }
        public AttachmentPointType AttachmentPoint { get; set; } = AttachmentPointType.TopLeft;
        /// <summary>Group 44, the line spacing factor (1 when absent).</summary>
        public double LineSpacing { get; set; } = 1.0;
        /// <summary>Group 43, the height of the text as laid out.</summary>
        public double VerticalHeight { get; set; }
        /// <summary>Group 42, the width of the text as laid out.</summary>
        public double HorizontalWidth { get; set; }
        public TextStyle Style { get; set; }
        internal string StyleName;
    }

    /// <summary>A block reference: the block's entities, moved so its base point lands on InsertPoint, scaled and turned.</summary>
    public class Insert : Entity
    {
        public override ObjectType ObjectType { get { return ObjectType.INSERT; } }
        public XYZ InsertPoint { get; set; }
        public double XScale { get; set; } = 1.0;
        public double YScale { get; set; } = 1.0;
        /// <summary>Radians.</summary>
        public double Rotation { get; set; }
        /// <summary>The block by name (group 2); never null: an unknown name gives an empty block.</summary>
        public BlockRecord Block { get; set; }
        internal string BlockName;
    }

    public class Point : Entity
    {
        public override ObjectType ObjectType { get { return ObjectType.POINT; } }
        public XYZ Location { get; set; }
    }

    /// <summary>A filled SOLID, corners in DXF order (10, 11, 12, 13; the outline runs 1-2-4-3).</summary>
    public class Solid : Entity
    {
        public override ObjectType ObjectType { get { return ObjectType.SOLID; } }
        public XYZ FirstCorner { get; set; }
        public XYZ SecondCorner { get; set; }
        public XYZ ThirdCorner { get; set; }
        /// <summary>Group 13; the third corner when absent (a triangle).</summary>
        public XYZ FourthCorner { get; set; }
    }
}
