// Stand-in for ACadSharp (the real one is not served by any registry), written from the callers
// in ObjLib. A DWG decoder would outgrow every caller, so this DwgReader reads the drawing
// from its DXF text form: lines in pairs, a group code and then its value.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using ACadSharp.Entities;
using ACadSharp.Tables;
using CSMath;

namespace ACadSharp.IO
{
    /// <summary>
    /// Reads a drawing from ASCII DXF text rather than binary DWG, unlike the library's DwgReader,
    /// which decodes the binary format. The text is split into pairs of group code and value, and
    /// the HEADER, TABLES, BLOCKS and ENTITIES sections are walked in file order. Names are turned
    /// into layers, line types, blocks and text styles only after everything has been read. Only
    /// lines, lightweight and 3D polylines, circles, arcs, text, mtext, inserts, points, hatches
    /// and solids become entities. Every other kind, including 2D and mesh POLYLINEs, which the
    /// library reads, is counted and reported once per kind through the notification callback.
    /// </summary>
    public class NotificationEventArgs : EventArgs
    {
        public string Message { get; }
        public NotificationEventArgs(string message) { Message = message; }
    }

    public delegate void NotificationEventHandler(object sender, NotificationEventArgs e);

    /// <summary>
    /// Reads a drawing saved as ASCII DXF (whatever the file's extension). Notes on what was
    /// skipped go to the notification handler, which may be null.
    /// </summary>
    public class DwgReader : IDisposable
    {
        private readonly string _fileName;
        private readonly NotificationEventHandler _notification;

        public DwgReader(string fileName, NotificationEventHandler notification)
        {
            _fileName = fileName;
            _notification = notification;
        }

        public CadDocument Read()
        {
            // The whole file is loaded as text; a file that is not ASCII DXF fails in the parser's
            // constructor as soon as a line that should hold a group code is not an integer.
            string text = File.ReadAllText(_fileName);
            return new DxfTextParser(text, _fileName, m => _notification?.Invoke(this, new NotificationEventArgs(m))).Parse();
        }

        /// <summary>
        /// Nothing is held open here, because Read loads the file in a single call, so this does
        /// nothing, whereas the library's reader releases its file stream.
        /// </summary>
        public void Dispose() { }
    }

    /// <summary>Turns DXF text into a CadDocument. Unknown sections, tables, entities and group codes are skipped.</summary>
    internal class DxfTextParser
    {
        private readonly int[] _code;
        private readonly string[] _value;
        private readonly Action<string> _notify;
        private readonly CadDocument _doc = new CadDocument();
        private readonly List<Entity> _all = new List<Entity>();
        private readonly SortedDictionary<string, int> _skipped = new SortedDictionary<string, int>();

        internal DxfTextParser(string text, string fileName, Action<string> notify)
        {
            _notify = notify;
            string[] lines = text.TrimStart('\uFEFF').Split('\n');
            var codes = new List<int>();
            var values = new List<string>();
            for (int i = 0; i + 1 < lines.Length; i += 2)
            {
                string c = lines[i].Trim();
                int code;
                if (!int.TryParse(c, NumberStyles.Integer, CultureInfo.InvariantCulture, out code))
                    throw new InvalidDataException($"{fileName}, line {i + 1}: a group code was expected, found \"{c}\" (not an ASCII DXF file?)");
                codes.Add(code);
                values.Add(lines[i + 1].TrimEnd('\r'));
            }
            _code = codes.ToArray();
            _value = values.ToArray();
        }

        internal CadDocument Parse()
        {
            int p = 0;
            while (p < _code.Length)
            {
                if (!IsRecord(p, "SECTION")) { p++; continue; }
                // The section's name pair; the HEADER's variables follow it with no group 0 between.
                bool named = p + 1 < _code.Length && _code[p + 1] == 2;
                string name = named ? Str(p + 1) : "";
                p = named ? p + 2 : p + 1;
                switch (name)
                {
                    case "HEADER": p = ReadHeader(p); break;
                    case "TABLES": p = ReadTables(p); break;
                    case "BLOCKS": p = ReadBlocks(p); break;
                    case "ENTITIES": p = ReadEntities(p, _doc.Entities, true); break;
                    default: p = SkipSection(p); break;
                }
            }
            Resolve();
            foreach (var kv in _skipped)
                _notify($"{kv.Key}: {kv.Value} skipped (not read by this stand-in)");
            return _doc;
        }

        // ---- pair access ----

        private bool IsRecord(int p, string type) { return _code[p] == 0 && _value[p].Trim() == type; }

        /// <summary>The index of the next group code 0 after p (or the end).</summary>
        private int RecordEnd(int p)
        {
            do p++; while (p < _code.Length && _code[p] != 0);
            return p;
        }

        private string Str(int i) { return _value[i].Trim(); }

        private double Dbl(int i)
        {
            double d;
            if (double.TryParse(_value[i].Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out d)) return d;
            _notify($"group {_code[i]}: \"{_value[i]}\" is not a number; 0 used");
            return 0;
        }

        private int Int(int i)
        {
            int n;
            if (int.TryParse(_value[i].Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out n)) return n;
            return (int)Dbl(i);
        }

        private static double Rad(double degrees) { return degrees * Math.PI / 180.0; }

        /// <summary>Group values of one record by code, the first of each code winning.</summary>
        private Dictionary<int, int> Groups(int start, int end)
        {
            var g = new Dictionary<int, int>();
            for (int i = start + 1; i < end; i++)
                if (!g.ContainsKey(_code[i])) g[_code[i]] = i;
            return g;
        }

        private double D(Dictionary<int, int> g, int code, double otherwise = 0)
        {
            int i;
            return g.TryGetValue(code, out i) ? Dbl(i) : otherwise;
        }

        private string S(Dictionary<int, int> g, int code)
        {
            int i;
            return g.TryGetValue(code, out i) ? Str(i) : null;
        }

        private XYZ Pt(Dictionary<int, int> g, int code) { return new XYZ(D(g, code), D(g, code + 10), D(g, code + 20)); }

        private int SkipSection(int p)
        {
            while (p < _code.Length && !IsRecord(p, "ENDSEC")) p = RecordEnd(p);
            return p < _code.Length ? RecordEnd(p) : p;
        }

        // ---- sections ----

        private int ReadHeader(int p)
        {
            string variable = "";
            for (; p < _code.Length && !IsRecord(p, "ENDSEC"); p++)
            {
                if (_code[p] == 9) variable = Str(p);
                else if (variable == "$LTSCALE" && _code[p] == 40) _doc.Header.LineTypeScale = Dbl(p);
                else if (variable == "$INSUNITS" && _code[p] == 70) _doc.Header.InsUnits = Int(p);
            }
            return SkipSection(p);
        }

        private int ReadTables(int p)
        {
            while (p < _code.Length && !IsRecord(p, "ENDSEC"))
            {
                int end = RecordEnd(p);
                var g = Groups(p, end);
                switch (_code[p] == 0 ? Str(p) : "")
                {
                    case "LTYPE":
                        var lt = new LineType { Name = S(g, 2) ?? "" };
                        double sum = 0;
                        for (int i = p + 1; i < end; i++)
                            if (_code[i] == 49)
                            {
                                var segment = new LineType.Segment { Length = Dbl(i) };
                                lt.Segments.Add(segment);
                                sum += Math.Abs(segment.Length);
                            }
                        lt.PatternLength = D(g, 40, sum);
                        _doc.LineTypeTable[lt.Name] = lt;
                        break;
                    case "LAYER":
                        var layer = _doc.GetLayer(S(g, 2));
                        layer.Color = MakeColor(g.ContainsKey(62) ? Math.Abs(Int(g[62])) : 7, g.ContainsKey(420) ? Int(g[420]) : (int?)null);
                        layer.LineType = null;
                        _layerLineTypes[layer] = S(g, 6);
                        break;
                    case "STYLE":
                        _doc.GetTextStyle(S(g, 2));
                        break;
                    case "VPORT":
                        _doc.VPorts.Add(new VPort { Center = new XY(D(g, 12), D(g, 22)), ViewHeight = D(g, 40) });
                        break;
                }
                p = end;
            }
            return SkipSection(p);
        }

        private readonly Dictionary<Layer, string> _layerLineTypes = new Dictionary<Layer, string>();

        private int ReadBlocks(int p)
        {
            while (p < _code.Length && !IsRecord(p, "ENDSEC"))
            {
                if (!IsRecord(p, "BLOCK")) { p = RecordEnd(p); continue; }
                int end = RecordEnd(p);
                var g = Groups(p, end);
                BlockRecord block = _doc.GetBlock(S(g, 2) ?? S(g, 3));
                block.BlockEntity.BasePoint = Pt(g, 10);
                p = ReadEntities(end, block.Entities, false);
            }
            return SkipSection(p);
        }

        /// <summary>Reads entities into target up to ENDBLK or ENDSEC; returns the index after that record (after ENDBLK) or at ENDSEC.</summary>
        private int ReadEntities(int p, List<Entity> target, bool modelSpaceOnly)
        {
            while (p < _code.Length)
            {
                if (IsRecord(p, "ENDBLK")) return RecordEnd(p);
                if (IsRecord(p, "ENDSEC")) return modelSpaceOnly ? RecordEnd(p) : p;
                string type = _code[p] == 0 ? Str(p) : "";
                int end = RecordEnd(p);
                Entity entity = null;
                switch (type)
                {
                    case "LINE": entity = ReadLine(p, end); break;
                    case "LWPOLYLINE": entity = ReadLwPolyline(p, end); break;
                    case "POLYLINE": entity = ReadPolyline(p, ref end); break;
                    case "CIRCLE": case "ARC": entity = ReadCircle(p, end, type == "ARC"); break;
                    case "TEXT": entity = ReadText(p, end); break;
                    case "MTEXT": entity = ReadMText(p, end); break;
                    case "INSERT": entity = ReadInsert(p, end); break;
                    case "POINT": entity = ReadPoint(p, end); break;
                    case "HATCH": entity = ReadHatch(p, end); break;
                    case "SOLID": entity = ReadSolid(p, end); break;
                    case "SEQEND": case "": break;
                    default: Skipped(type); break;
                }
                if (entity != null)
                {
                    bool paperSpace = false;
                    for (int i = p + 1; i < end && _code[i] != 0; i++)
                        if (_code[i] == 67) paperSpace = Int(i) == 1;
                    _all.Add(entity);
                    if (!(modelSpaceOnly && paperSpace)) target.Add(entity);
                }
                p = end;
            }
            return p;
        }

        private void Skipped(string what)
        {
            int n;
            _skipped.TryGetValue(what, out n);
            _skipped[what] = n + 1;
        }

        /// <summary>An index colour, or a true colour when group 420 was given (its index is the 62 value if 1..255, else -1).</summary>
        private static Color MakeColor(int index, int? rgb)
        {
            return rgb.HasValue ? new Color(rgb.Value, (short)(index >= 1 && index <= 255 ? index : -1)) : new Color((short)index);
        }

        /// <summary>Reads the groups every entity has (8, 62, 420, 6, 48, 370) over the whole record.</summary>
        private T Common<T>(T e, int start, int end) where T : Entity
        {
            int aci = 256;
            int? rgb = null;
            for (int i = start + 1; i < end; i++)
            {
                switch (_code[i])
                {
                    case 8: e.LayerName = Str(i); break;
                    case 62: aci = Int(i); break;
                    case 420: rgb = Int(i); break;
                    case 6: e.LineTypeName = Str(i); break;
                    case 48: e.LineTypeScale = Dbl(i); break;
                    case 370: e.LineWeight = (LineweightType)Int(i); break;
                }
            }
            e.Color = MakeColor(aci, rgb);
            return e;
        }

        // ---- entities ----

        private Entity ReadLine(int p, int end)
        {
            var g = Groups(p, end);
            return Common(new Line { StartPoint = Pt(g, 10), EndPoint = Pt(g, 11) }, p, end);
        }

        private Entity ReadLwPolyline(int p, int end)
        {
            var pl = new LwPolyline();
            LwPolyline.Vertex v = null;
            double constantWidth = 0;
            for (int i = p + 1; i < end; i++)
            {
                switch (_code[i])
                {
                    case 70: pl.Flags = (LwPolylineFlags)Int(i); break;
                    case 43: constantWidth = Dbl(i); break;
                    case 10: pl.Vertices.Add(v = new LwPolyline.Vertex { Location = new XY(Dbl(i), 0) }); break;
                    case 20: if (v != null) v.Location = new XY(v.Location.X, Dbl(i)); break;
                    case 40: if (v != null) v.StartWidth = Dbl(i); break;
                    case 41: if (v != null) v.EndWidth = Dbl(i); break;
                    case 42: if (v != null) v.Bulge = Dbl(i); break;
                }
            }
            if (constantWidth != 0)
                foreach (var w in pl.Vertices.Where(w => w.StartWidth == 0 && w.EndWidth == 0))
                    w.StartWidth = w.EndWidth = constantWidth;
            return Common(pl, p, end);
        }

        /// <summary>A POLYLINE and its VERTEX records up to SEQEND; end moves past them. Only 3D polylines are kept.</summary>
        private Entity ReadPolyline(int p, ref int end)
        {
            var flags = (PolylineFlags)(int)D(Groups(p, end), 70);
            var pl = new Polyline3D { Flags = flags };
            int q = end;
            while (q < _code.Length && IsRecord(q, "VERTEX"))
            {
                int vend = RecordEnd(q);
                var g = Groups(q, vend);
                // Spline frame control points (vertex flag 16) are not on the curve.
                if (((int)D(g, 70) & 16) == 0)
                    pl.Vertices.Add(new Vertex3D { Location = Pt(g, 10), Bulge = D(g, 42) });
                q = vend;
            }
            if (q < _code.Length && IsRecord(q, "SEQEND")) q = RecordEnd(q);
            Entity result = null;
            if ((flags & PolylineFlags.Is3D) != 0) result = Common(pl, p, end);
            else Skipped((flags & (PolylineFlags.PolygonMesh | PolylineFlags.PolyfaceMesh)) != 0 ? "POLYLINE (mesh)" : "POLYLINE (2D)");
            end = q;
            return result;
        }

        private Entity ReadCircle(int p, int end, bool isArc)
        {
            var g = Groups(p, end);
            Circle c = isArc ? new Arc { StartAngle = Rad(D(g, 50)), EndAngle = Rad(D(g, 51)) } : new Circle();
            c.Center = Pt(g, 10);
            c.Radius = D(g, 40);
            return Common(c, p, end);
        }

        private Entity ReadText(int p, int end)
        {
            var g = Groups(p, end);
            return Common(new TextEntity
            {
                Value = g.ContainsKey(1) ? _value[g[1]] : "",
                InsertPoint = Pt(g, 10),
                Height = D(g, 40),
                Rotation = Rad(D(g, 50)),
                StyleName = S(g, 7),
            }, p, end);
        }

        private Entity ReadMText(int p, int end)
        {
            var g = Groups(p, end);
            var text = new StringBuilder();
            for (int i = p + 1; i < end; i++)
                if (_code[i] == 3 || _code[i] == 1) text.Append(_value[i]);
            double rotation = g.ContainsKey(50) ? Rad(D(g, 50))
                            : g.ContainsKey(11) ? Math.Atan2(D(g, 21), D(g, 11)) : 0;
            return Common(new MText
            {
                Value = text.ToString(),
                InsertPoint = Pt(g, 10),
                Height = D(g, 40),
                RectangleWidth = D(g, 41),
                AttachmentPoint = (AttachmentPointType)(int)D(g, 71, 1),
                LineSpacing = D(g, 44, 1),
                Rotation = rotation,
                HorizontalWidth = D(g, 42),
                VerticalHeight = D(g, 43),
                StyleName = S(g, 7),
            }, p, end);
        }

        private Entity ReadInsert(int p, int end)
        {
            var g = Groups(p, end);
            return Common(new Insert
            {
                BlockName = S(g, 2),
                InsertPoint = Pt(g, 10),
                XScale = D(g, 41, 1),
                YScale = D(g, 42, 1),
                Rotation = Rad(D(g, 50)),
            }, p, end);
        }

        private Entity ReadPoint(int p, int end)
        {
            return Common(new Point { Location = Pt(Groups(p, end), 10) }, p, end);
        }

        private Entity ReadSolid(int p, int end)
        {
            var g = Groups(p, end);
            return Common(new Solid
            {
                FirstCorner = Pt(g, 10),
                SecondCorner = Pt(g, 11),
                ThirdCorner = Pt(g, 12),
                FourthCorner = g.ContainsKey(13) ? Pt(g, 13) : Pt(g, 12),
            }, p, end);
        }

        // ---- hatch: its groups repeat, so they are read in order with a cursor ----

        private int _at, _stop;

        private bool At(int code) { return _at < _stop && _code[_at] == code; }

        /// <summary>The value of the next group if it has this code (and steps past it); 0 otherwise.</summary>
        private double Take(int code) { return At(code) ? Dbl(_at++) : 0; }

        private XY TakeXY(int code) { double x = Take(code); return new XY(x, Take(code + 10)); }

        private Entity ReadHatch(int p, int end)
        {
            var hatch = new Hatch();
            _at = p + 1;
            _stop = end;
            while (_at < _stop)
            {
                switch (_code[_at])
                {
                    case 91:
                        int paths = (int)Take(91);
                        for (int k = 0; k < paths && _at < _stop; k++) hatch.Paths.Add(ReadBoundaryPath());
                        continue;
                    case 76: hatch.PatternType = (HatchPatternType)(int)Take(76); continue;
                    case 98:
                        // seed points: skip their 10/20 pairs so they are not taken for anything else
                        _at++;
                        while (At(10) || At(20)) _at++;
                        continue;
                }
                _at++;
            }
            return Common(hatch, p, end);
        }

        private Hatch.BoundaryPath ReadBoundaryPath()
        {
            var path = new Hatch.BoundaryPath();
            int flags = (int)Take(92);
            if ((flags & 2) != 0)
            {
                var pl = new Hatch.BoundaryPath.Polyline();
                Take(72);
                pl.IsClosed = Take(73) != 0;
                int n = (int)Take(93);
                for (int k = 0; k < n && _at < _stop; k++)
                {
                    pl.Vertices.Add(TakeXY(10));
                    Take(42); // a bulge, present when group 72 (has bulge) is set
                }
                path.Edges.Add(pl);
            }
            else
            {
                int n = (int)Take(93);
                for (int k = 0; k < n && _at < _stop; k++)
                {
                    int type = (int)Take(72);
                    switch (type)
                    {
                        case 1:
                            path.Edges.Add(new Hatch.BoundaryPath.Line { Start = TakeXY(10), End = TakeXY(11) });
                            break;
                        case 2:
                            path.Edges.Add(new Hatch.BoundaryPath.Arc
                            {
                                Center = TakeXY(10), Radius = Take(40), StartAngle = Rad(Take(50)), EndAngle = Rad(Take(51)),
                                CounterClockWise = Take(73) != 0,
                            });
                            break;
                        default:
                            _notify($"HATCH: boundary edge type {type} not understood; the rest of the path is skipped");
                            while (_at < _stop && !At(97) && !At(92) && !At(75)) _at++;
                            k = n;
                            break;
                    }
                }
            }
            // source boundary objects: a count and that many handles
            int sources = (int)Take(97);
            for (int k = 0; k < sources && At(330); k++) _at++;
            return path;
        }

        // ---- names to objects, once everything is read ----

        private void Resolve()
        {
            foreach (var kv in _layerLineTypes) kv.Key.LineType = _doc.GetLineType(kv.Value);
            foreach (Entity e in _all)
            {
                e.Layer = _doc.GetLayer(e.LayerName);
                string lt = e.LineTypeName;
                if (string.IsNullOrEmpty(lt) || lt.Equals("ByLayer", StringComparison.OrdinalIgnoreCase))
                    e.LineType = e.Layer.LineType ?? _doc.GetLineType(null);
                else
                    e.LineType = _doc.GetLineType(lt.Equals("ByBlock", StringComparison.OrdinalIgnoreCase) ? null : lt);
                var insert = e as Insert;
                if (insert != null) insert.Block = _doc.GetBlock(insert.BlockName);
                var text = e as TextEntity;
                if (text != null) text.Style = _doc.GetTextStyle(text.StyleName);
                var mtext = e as MText;
                if (mtext != null) mtext.Style = _doc.GetTextStyle(mtext.StyleName);
            }
        }
    }
}
