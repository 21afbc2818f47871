// Stand-in for ACadSharp (the real one is not served by any registry), written from the callers
// in ObjLib: the table records (layers, line types, text styles, viewports, blocks).
using System.Collections.Generic;
using ACadSharp.Entities;
using CSMath;

namespace ACadSharp.Tables
{
    /// <summary>A LAYER record.</summary>
    public class Layer
    {
        /// <summary>Group 62 (its sign, which marks a layer off, is dropped) or 420 true colour.</summary>
        public Color Color { get; set; } = new Color(7);
        /// <summary>Group 6, resolved in the LTYPE table; Continuous when unknown.</summary>
        public LineType LineType { get; set; }
    }

    /// <summary>An LTYPE record: a dash pattern.</summary>
    public class LineType
    {
        public string Name { get; set; }
        /// <summary>Group 40, the length of one repeat of the pattern.</summary>
        public double PatternLength { get; set; }
        /// <summary>The pattern elements (group 49 each); empty for a solid line such as Continuous.</summary>
        public List<Segment> Segments { get; } = new List<Segment>();

        /// <summary>One pattern element: a positive length draws a dash, a negative one leaves a gap, 0 is a dot.</summary>
        public class Segment
        {
            public double Length { get; set; }
            public bool IsLine { get { return Length > 0; } }
            public bool IsSpace { get { return Length < 0; } }
            public bool IsPoint { get { return Length == 0; } }
        }
    }

    /// <summary>A STYLE record (text style); only its name is kept.</summary>
    public class TextStyle
    {
        public string Name { get; set; }
    }

    /// <summary>A VPORT record.</summary>
    public class VPort
    {
        /// <summary>Groups 12/22, the view centre.</summary>
        public XY Center { get; set; }
        /// <summary>Group 40, the view height.</summary>
        public double ViewHeight { get; set; }
    }

    /// <summary>A block definition: its BLOCK entity (base point) and the entities up to ENDBLK.</summary>
    public class BlockRecord
    {
        public Blocks.Block BlockEntity { get; set; }
        public List<Entity> Entities { get; } = new List<Entity>();
    }
}

namespace ACadSharp.Blocks
{
    /// <summary>The BLOCK entity that opens a block definition.</summary>
    public class Block
    {
        /// <summary>Groups 10/20/30: the point of the block that an insert places at its insert point.</summary>
        public XYZ BasePoint { get; set; }
    }
}
