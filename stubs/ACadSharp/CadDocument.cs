// Stand-in for ACadSharp (the real one is not served by any registry), written from the callers
// in ObjLib: the document, its header, colours and the enums the callers compare with.
using System;
using System.Collections.Generic;
using ACadSharp.Blocks;
using ACadSharp.Entities;
using ACadSharp.Tables;

namespace ACadSharp
{
    /// <summary>A drawing: header values, viewport records and the model-space entities in file order.</summary>
    public class CadDocument
    {
        public CadHeader Header { get; } = new CadHeader();
        /// <summary>Model-space entities in file order (paper-space ones, group 67 = 1, are left out).</summary>
        public List<Entity> Entities { get; } = new List<Entity>();
        /// <summary>The VPORT table records in file order.</summary>
        public List<VPort> VPorts { get; } = new List<VPort>();

        // Tables the reader resolves names against (names compare ignoring case, as in the DXF).
        internal readonly Dictionary<string, Layer> LayerTable = new Dictionary<string, Layer>(StringComparer.OrdinalIgnoreCase);
        internal readonly Dictionary<string, LineType> LineTypeTable = new Dictionary<string, LineType>(StringComparer.OrdinalIgnoreCase);
        internal readonly Dictionary<string, TextStyle> StyleTable = new Dictionary<string, TextStyle>(StringComparer.OrdinalIgnoreCase);
        internal readonly Dictionary<string, BlockRecord> BlockTable = new Dictionary<string, BlockRecord>(StringComparer.OrdinalIgnoreCase);

        /// <summary>The named line type; "Continuous" (no segments) when the name is unknown.</summary>
        internal LineType GetLineType(string name)
        {
            LineType lt;
            if (!string.IsNullOrEmpty(name) && LineTypeTable.TryGetValue(name, out lt)) return lt;
            if (!LineTypeTable.TryGetValue("Continuous", out lt))
                LineTypeTable["Continuous"] = lt = new LineType { Name = "Continuous" };
            return lt;
        }

        /// <summary>The named layer; an unknown name makes a layer with colour 7 and Continuous.</summary>
        internal Layer GetLayer(string name)
        {
            if (string.IsNullOrEmpty(name)) name = "0";
            Layer layer;
            if (!LayerTable.TryGetValue(name, out layer))
                LayerTable[name] = layer = new Layer { Color = new Color(7), LineType = GetLineType(null) };
            return layer;
        }

        internal TextStyle GetTextStyle(string name)
        {
            if (string.IsNullOrEmpty(name)) name = "Standard";
            TextStyle style;
            if (!StyleTable.TryGetValue(name, out style)) StyleTable[name] = style = new TextStyle { Name = name };
            return style;
        }

        /// <summary>The named block; an unknown name makes an empty block based at the origin.</summary>
        internal BlockRecord GetBlock(string name)
        {
            name = name ?? "";
            BlockRecord block;
            if (!BlockTable.TryGetValue(name, out block))
                BlockTable[name] = block = new BlockRecord { BlockEntity = new Block() };
            return block;
        }
    }

    /// <summary>The header variables the callers read.</summary>
    public class CadHeader
    {
        /// <summary>$LTSCALE, the global line type scale (1 when absent).</summary>
        public double LineTypeScale { get; set; } = 1.0;
        /// <summary>$INSUNITS, the DXF drawing-units code (0 unitless, 1 inches, 4 mm, 6 m, ...).</summary>
        public int InsUnits { get; set; }
    }

    /// <summary>
    /// An AutoCAD colour: an index (1..255; 0 = ByBlock, 256 = ByLayer) or a true colour (group 420).
    /// R, G and B give the index colour's RGB (ByBlock and ByLayer read as white).
    /// </summary>
    public struct Color
    {
        private readonly short _aci;
        private readonly bool _true;
        private readonly int _rgb;

        public Color(short index) { _aci = index; _true = false; _rgb = AciToRgb(index); }

        /// <summary>A true colour from a 0xRRGGBB value; index is the nearest index colour, or -1 when none was given.</summary>
        internal Color(int rgb, short index) { _aci = index; _true = true; _rgb = rgb & 0xFFFFFF; }

        internal static Color ByLayer { get { return new Color(256); } }

        public short Index { get { return _aci; } }
        public bool IsTrueColor { get { return _true; } }
        public byte R { get { return (byte)(_rgb >> 16); } }
        public byte G { get { return (byte)(_rgb >> 8); } }
        public byte B { get { return (byte)_rgb; } }

        /// <summary>
        /// RGB of an index colour: 1..7 the standard colours, 8 and 9 greys, 10..249 from their hue
        /// (15 degrees per group of ten), shade and pastel pattern, 250..255 the greys; others white.
        /// </summary>
        private static int AciToRgb(int i)
        {
            switch (i)
            {
                case 1: return 0xFF0000;
                case 2: return 0xFFFF00;
                case 3: return 0x00FF00;
                case 4: return 0x00FFFF;
                case 5: return 0x0000FF;
                case 6: return 0xFF00FF;
                case 8: return 0x808080;
                case 9: return 0xC0C0C0;
            }
            if (i >= 250 && i <= 255)
            {
                int grey = (int)(51 + (i - 250) * 40.8);
                return grey << 16 | grey << 8 | grey;
            }
            if (i < 10 || i > 249) return 0xFFFFFF;
            double hue = (i / 10 - 1) * 15.0;
            double shade = new[] { 1.0, 0.65, 0.5, 0.3, 0.15 }[(i % 10) / 2];
            bool pastel = i % 2 == 1;
            Func<double, int> part = n =>
            {
                double k = (n + hue / 60.0) % 6.0;
                double c = 1.0 - Math.Max(0.0, Math.Min(Math.Min(k, 4.0 - k), 1.0));
                if (pastel) c = 0.5 + 0.5 * c;
                return (int)Math.Round(c * shade * 255.0);
            };
            return part(5) << 16 | part(3) << 8 | part(1);
        }
    }

    /// <summary>The kind of an entity, as the callers switch on it.</summary>
    public enum ObjectType
    {
        LINE, LWPOLYLINE, POLYLINE_3D, CIRCLE, ARC, TEXT, MTEXT, INSERT, POINT, HATCH, SOLID
    }

    /// <summary>Line weight (group 370): the three special values; other values are hundredths of a millimetre.</summary>
    public enum LineweightType : short
    {
        Default = -3,
        ByBlock = -2,
        ByLayer = -1,
    }
}
