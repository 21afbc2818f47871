/*
 * Reads a text DXF drawing into the active document, one section at a time, through a cursor of
 * two fields: readRecord loads the next group code into lastCode and its value into lastValue, and
 * every reader tests that pair with Code and SectionEnd. Table entries, blocks, entities and
 * objects are first gathered by ReadGroups into code/value pairs, from which Group, Number, Point
 * and Color pick values with defaults. Inserts find their block in blockTable by name, so the
 * blocks section must be read before the entities that insert them. Images wait in pendingImages
 * until ReadObjects gives them file names. New layers and entities are kept reachable through
 * GCHandles and are referred to by the resulting pointers.
 */
using ObjLib;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using App.Text;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;

namespace DxfLib
{
    public partial class DxfMain
    {
        // The group code of the record readRecord read last, trimmed; lastValue holds its value.
        private string lastCode;

        /// <summary>
        /// Reads one record: a group-code line and a value line. lineNumber counts the lines
        /// read. At the end of the file lastValue becomes null, and a call after that ends the read
        /// with an exception.
        /// </summary>
        private void readRecord()
        {
            // The first read past the end nulls both fields so the loops can see the end. A second
            // read throws, so a loop waiting for a section end in a truncated file stops instead
            // of spinning.
            if (reader.EndOfStream)
            {
                if (lastValue == null)
                {
                    throw new EndOfStreamException();
                }

                lastCode = null;
                lastValue = null;
                return;
            }

            // Trim lets a code padded with spaces match the unpadded codes the readers compare
            // with; the value line keeps its spaces.
            lastCode = reader.ReadLine().Trim();
            lastValue = reader.ReadLine();
            // A missing value line counts as one line rather than two, and checked makes an
            // overflow throw.
            lineNumber = checked(lineNumber + (lastValue == null ? 1L : 2L));
        }

        /// <summary>A binary DXF starts with its sentinel; the stream is left at its start.</summary>
        private bool IsBinary(FileStream stream)
        {
            // The buffer is as long as the sentinel text. A shorter file reads fewer bytes, and
            // count limits the comparison, which then fails.
            byte[] start = new byte[StringTable.Text1068().Length];
            int count = stream.Read(start, 0, start.Length);
            // Rewinding lets the caller read from the first byte, whichever reader it chooses.
            stream.Position = 0L;
            return Encoding.ASCII.GetString(start, 0, count) == StringTable.Text1068();
        }

        private bool Code(string code)
        {
            // lastCode is already trimmed, so trimming the argument makes padding on either side
            // irrelevant. After the end of file lastCode is null and nothing matches.
            return lastCode == code.Trim();
        }

        private bool SectionEnd()
        {
            // The readers' loops stop on this value alone, whatever code carries it.
            return lastValue == StringTable.Text36();
        }

        /// <summary>
        /// Reads the groups of the record whose code-0 group is current, up to the next code-0
        /// group, which is left current. Each group is its code and value.
        /// </summary>
        private List<string[]> ReadGroups()
        {
            List<string[]> groups = new List<string[]>();
            readRecord();
            // The first record read is the one after the opening code-0 group, so that group is
            // not among those returned. An end of file inside the record adds a null pair and then
            // throws on the following read.
            while (!Code(StringTable.Text24()))
            {
                groups.Add(new string[] { lastCode, lastValue });
                readRecord();
            }

            return groups;
        }

        private static string Group(List<string[]> groups, string code, string otherwise)
        {
            // The first group with the code wins and a later duplicate is ignored. The requested
            // code is trimmed to match the stored trimmed codes.
            string[] group = groups.FirstOrDefault(g => g[0] == code.Trim());
            return group == null ? otherwise : group[1];
        }

        private static double Number(string value)
        {
            // The invariant culture keeps a decimal point meaning a point whatever the machine's
            // locale. Text that is not a number throws FormatException.
            return double.Parse(value, NumberStyles.Float, CultureInfo.InvariantCulture);
        }

        private static double Number(List<string[]> groups, string code, double otherwise)
        {
            // A missing group gives the default, but a group that is present and does not parse
            // throws.
            string value = Group(groups, code, null);
            return value == null ? otherwise : Number(value);
        }

        private static Vector Point(List<string[]> groups, string x, string y, string z)
        {
            // Each missing coordinate becomes 0.
            return new Vector(Number(groups, x, 0.0), Number(groups, y, 0.0), Number(groups, z, 0.0));
        }

        /// <summary>The colour index group, or the true-colour group after it; otherwise the default.</summary>
        private static AciColor Color(List<string[]> groups, AciColor otherwise)
        {
            string index = Group(groups, StringTable.Text252(), null);
            string rgb = Group(groups, StringTable.Text1112(), null);
            // The true-colour group wins whenever it is present, even with an index group beside
            // it.
            if (rgb != null)
            {
                // Any fraction is dropped by the cast.
                int value = (int)Number(rgb);
                // The byte casts keep the low eight bits of each shift: 16744448 gives 255 from >>
                // 16, 65408 from >> 8 (whose low byte is 128) and 0 from the value itself, so red
                // 255, green 128, blue 0.
                return new AciColor((byte)(value >> 16), (byte)(value >> 8), (byte)value);
            }

            // A negative index is a layer that is switched off; the colour is its absolute value.
            return index == null ? otherwise : new AciColor((short)Math.Abs((int)Number(index)));
        }

        private CizgiTipi LineType(string name, CizgiTipi otherwise)
        {
            Collection lineTypes = (Collection)documentLineTypes;
            // A null name, or one the document's line-type collection lacks, gives the default.
            return name != null && lineTypes.Contains(name) ? (CizgiTipi)lineTypes[name] : otherwise;
        }

        /// <summary>Steps the document's id counter of that name, as opendxf does for a new layer, and returns it.</summary>
        private int NextId(string counter)
        {
            // The counter is read, increased by one and written back through late binding, so the
            // property name is only checked at run time.
            NewLateBinding.LateSet(activeDoc, null, counter, new object[] { Operators.AddObject(NewLateBinding.LateGet(activeDoc, null, counter, new object[0], null, null, null), 1) }, null, null);
            // The value is read back after the write, so the result is what the property holds
            // then; a counter at 5 returns 6.
            return Conversions.ToInteger(NewLateBinding.LateGet(activeDoc, null, counter, new object[0], null, null, null));
        }

        private TextStylesInfo TextStyle(string name)
        {
            // The text styles come from a property of the active document fetched by name at run
            // time. If the fallback style is also missing, the indexer below throws
            // KeyNotFoundException.
            Dictionary<string, TextStylesInfo> styles = (Dictionary<string, TextStylesInfo>)NewLateBinding.LateGet(activeDoc, null, StringTable.Text28(), new object[0], null, null, null);
            TextStylesInfo style;
            // A style the document lacks falls back to the one opendxf gives such line types.
            return styles.TryGetValue(name, out style) ? style : styles[StringTable.Text51()];
        }

        /// <summary>Reads the header; only the line type scale, which the writer takes from the drawing, is kept.</summary>
        private void readHeader()
        {
            // This is the first record after the section heading; each loop pass then looks at one
            // record.
            readRecord();
            while (!SectionEnd())
            {
                // A record whose value names the wanted header variable is followed by the record
                // that carries its number.
                if (Code(StringTable.Text217()) && lastValue == StringTable.Text84())
                {
                    // This second read moves onto that number, and the parse throws if it is not
                    // numeric.
                    readRecord();
                    ActiveDocHost.globalltscale = Number(lastValue);
                }

                // Advances past the record just examined, or past the number when one was taken.
                readRecord();
            }
        }

        private void readClasses()
        {
            // do/while reads at least once, so the heading record current on entry is never taken
            // for the section end.
            do
            {
                readRecord();
            }
            while (!SectionEnd());
        }

        /// <summary>
        /// Gives the document the file's line types, layers, text styles and dimension styles it
        /// lacks (by name). The text styles are also kept in textStyleTable by their handle, the
        /// handle the line-type segments name them by.
        /// </summary>
        private void readTables()
        {
            readRecord();
            while (!SectionEnd())
            {
                // Only code-0 records start a table entry; anything else is stepped over one
                // record at a time.
                if (!Code(StringTable.Text24()))
                {
                    readRecord();
                    continue;
                }

                // The entry's kind is its code-0 value, saved before ReadGroups moves the cursor.
                string kind = lastValue;
                // ReadGroups leaves the next code-0 record current, so every branch below can
                // continue the loop without another read.
                List<string[]> groups = ReadGroups();
                string name = Group(groups, StringTable.Text121(), null);
                if (name == null)
                {
                    // Entries without a name group are dropped; the cursor has already moved past
                    // them.
                    continue;
                }

                if (kind == StringTable.Text1072())
                {
                    Collection lineTypes = (Collection)documentLineTypes;
                    CizgiTipi lineType = new CizgiTipi();
                    lineType.name = name;
                    lineType.description = Group(groups, StringTable.Text223(), null);
                    lineType.Lenght = Number(groups, StringTable.Text245(), 0.0);
                    // Each segment starts with its length; its type and text style follow it.
                    CizgiTipiSegType segment = default(CizgiTipiSegType);
                    // open is set by the first length group. Type or style groups seen before it
                    // go into a segment that is then replaced and lost.
                    bool open = false;
                    foreach (string[] group in groups)
                    {
                        // Example: lengths 0.5 then -0.25, with a type 0 between them, give two
                        // segments, (0.5, type 0) and (-0.25). The last segment is added after the
                        // loop.
                        if (group[0] == StringTable.Text661().Trim())
                        {
                            if (open)
                            {
                                lineType.segments.Add(segment);
                            }

                            segment = new CizgiTipiSegType();
                            segment.length = Number(group[1]);
                            open = true;
                        }
                        else if (group[0] == StringTable.Text887().Trim())
                        {
                            segment.type = (int)Number(group[1]);
                        }
                        else if (group[0] == StringTable.Text675().Trim())
                        {
                            segment.textstylehandle = group[1];
                        }
                    }

                    if (open)
                    {
                        lineType.segments.Add(segment);
                    }

                    // An existing line type of that name is kept and the one built here is
                    // discarded, so the id counter advances only for new line types.
                    if (!lineTypes.Contains(name))
                    {
                        lineType.id = NextId(StringTable.Text20());
                        lineTypes.Add(lineType, name);
                    }
                }
                else if (kind == StringTable.Text1073())
                {
                    Dictionary<string, Layers> layerTable = (Dictionary<string, Layers>)documentLayers;
                    // An existing layer of that name is left untouched, and nothing from this
                    // entry is used.
                    if (layerTable.ContainsKey(name))
                    {
                        continue;
                    }

                    // layers and lineTypeName are shared fields of the class. Each layer entry
                    // overwrites them, and each entity read also overwrites lineTypeName.
                    layers = new Layers();
                    layers.Name = name;
                    layers.color = Color(groups, layers.color);
                    lineTypeName = Group(groups, StringTable.Text251(), null);
                    // A line type the document lacks falls back to the one named by Text19, and to
                    // null if that one is missing too.
                    layers.LineType = LineType(lineTypeName, LineType(StringTable.Text19(), null));
                    // A missing plot group counts as plotted; only an explicit zero turns plotting
                    // off.
                    layers.Plot = Number(groups, StringTable.Text434(), 1.0) != 0.0;
                    layers._LineWeight = (LineWeight)(int)Number(groups, StringTable.Text429(), (int)LineWeight.ByDefaultİndex);
                    layers.GlID = NextId(StringTable.Text48());
                    // A normal GCHandle keeps the layer reachable until the handle is freed, and
                    // Handle stores its pointer.
                    layers.Handle = GCHandle.ToIntPtr(GCHandle.Alloc(layers));
                    layerTable.Add(name, layers);
                    layers.LineKalinlikAyarla((int)layers._LineWeight);
                }
                else if (kind == StringTable.Text1074())
                {
                    Dictionary<string, TextStylesInfo> styles = (Dictionary<string, TextStylesInfo>)NewLateBinding.LateGet(activeDoc, null, StringTable.Text28(), new object[0], null, null, null);
                    TextStylesInfo style = new TextStylesInfo();
                    style.Name = name;
                    // A style name already in the document keeps the document's object; the object
                    // built here is added only when the name is absent.
                    if (!styles.ContainsKey(name))
                    {
                        styles.Add(name, style);
                    }

                    string handle = Group(groups, StringTable.Text573(), null);
                    // textStyleTable maps the entry's handle to the object built here, whether or
                    // not the document kept it. A repeated handle keeps its first style.
                    if (handle != null && !textStyleTable.Contains(handle))
                    {
                        textStyleTable.Add(style, handle);
                    }
                }
                else if (kind == StringTable.Text1078())
                {
                    // Dimension styles are carried over by name only; their other groups are not
                    // read.
                    Dictionary<string, DimensionStyle> dimStyles = (Dictionary<string, DimensionStyle>)NewLateBinding.LateGet(activeDoc, null, StringTable.Text27(), new object[0], null, null, null);
                    if (!dimStyles.ContainsKey(name))
                    {
                        DimensionStyle dimStyle = new DimensionStyle();
                        dimStyle.Name = name;
                        dimStyles.Add(name, dimStyle);
                    }
                }
            }
        }

        /// <summary>
        /// Reads each block with its entities into an ObjLib Block, kept in blockTable by its
        /// handle. Blocks other than the model and paper space blocks also go to the document.
        /// </summary>
        private void ReadBlocks()
        {
            readRecord();
            while (!SectionEnd())
            {
                // Only block-opening records start a block. Everything else, including the
                // block-end record the inner loop stops on, is stepped over.
                if (!Code(StringTable.Text24()) || lastValue != StringTable.Text1093())
                {
                    readRecord();
                    continue;
                }

                // After ReadGroups, the current record is the block's first entity or its end
                // record.
                List<string[]> groups = ReadGroups();
                currentBlock = new Block();
                // A block without a name group gets a null name. This keeps it out of the
                // document's blocks, but it still goes into blockTable if it has a handle.
                currentBlock.Name = Group(groups, StringTable.Text121(), null);
                currentBlock.Origin = Point(groups, StringTable.Text226(), StringTable.Text228(), StringTable.Text229());
                currentBlock.Handledxf = Group(groups, StringTable.Text573(), null);
                currentBlock.ID = ActiveDocHost.GetGlID();
                // Each ReadEntity consumes one record up to the next code-0 group. The section-end
                // test stops a block with no end record from running past its section.
                while (lastValue != StringTable.Text1094() && !SectionEnd())
                {
                    Entity entity = ReadEntity();
                    // Unsupported kinds return null and are skipped; their groups are already
                    // consumed.
                    if (entity != null)
                    {
                        // A block's entities belong to no layer's list: they are drawn through inserts.
                        entity.Handle = GCHandle.ToIntPtr(GCHandle.Alloc(entity));
                        currentBlock.AddEntity(entity, currentBlock.Origin);
                    }
                }

                // Blocks without a handle stay out of blockTable, and a repeated handle keeps the
                // first block, so inserts cannot find the others there by name.
                if (currentBlock.Handledxf != null && !blockTable.Contains(currentBlock.Handledxf))
                {
                    blockTable.Add(currentBlock, currentBlock.Handledxf);
                }

                // The document's block collection is fetched by property name at run time.
                Collection documentBlocks = (Collection)NewLateBinding.LateGet(activeDoc, null, StringTable.Text25(), new object[0], null, null, null);
                // The two prefix tests ignore case. A name already present keeps the document's
                // block.
                if (currentBlock.Name != null && !currentBlock.Name.StartsWith(StringTable.Text1090(), StringComparison.OrdinalIgnoreCase) && !currentBlock.Name.StartsWith(StringTable.Text1091(), StringComparison.OrdinalIgnoreCase) && !documentBlocks.Contains(currentBlock.Name))
                {
                    documentBlocks.Add(currentBlock, currentBlock.Name);
                }
            }
        }

        /// <summary>
        /// Reads the entities into the drawing: each is registered on its layer and counted; when
        /// an external reference is read, they are also collected in entities.
        /// </summary>
        private void ReadEntities(bool LayerChanged)
        {
            readRecord();
            while (!SectionEnd())
            {
                // Records other than code-0 groups are stepped over one at a time.
                if (!Code(StringTable.Text24()))
                {
                    readRecord();
                    continue;
                }

                Entity entity = ReadEntity();
                if (entity != null)
                {
                    // The layer stores only the GCHandle pointer. DxfSave2007 recovers the entity
                    // with GCHandle.FromIntPtr.
                    entity.Handle = GCHandle.ToIntPtr(GCHandle.Alloc(entity));
                    entity._Layer.CollectionEntities.Add(entity.Handle);
                    // entityCount counts only entities that were placed on a layer, and checked
                    // makes an overflow throw.
                    entityCount = checked(entityCount + 1);
                    if (isExternalReference)
                    {
                        entities.Add(entity);
                    }
                }
            }
        }

        /// <summary>Reads the image definitions: each gives its file name to the images that name it.</summary>
        private void ReadObjects()
        {
            readRecord();
            while (!SectionEnd())
            {
                // Only image definition records are read; other objects are stepped over.
                if (!Code(StringTable.Text24()) || lastValue != StringTable.Text127())
                {
                    readRecord();
                    continue;
                }

                List<string[]> groups = ReadGroups();
                string handle = Group(groups, StringTable.Text573(), null);
                // With no images read, or a definition without a handle, nothing is matched.
                if (pendingImages != null && handle != null)
                {
                    foreach (Images image in pendingImages)
                    {
                        // Every pending image with a matching definition handle takes the name, so
                        // several images can share one definition. A definition without a name
                        // group sets the name to null.
                        if (image.HandleDefinition == handle)
                        {
                            image.ImageName = Group(groups, StringTable.Text218(), null);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Reads the entity whose code-0 group is current and leaves the next code-0 group current.
        /// Lines, polylines, texts, multiline texts, inserts and images give an entity, with its
        /// layer set but not yet registered on it; other kinds give null.
        /// </summary>
        private Entity ReadEntity()
        {
            // The kind must be saved before ReadGroups moves the cursor on.
            string kind = lastValue;
            List<string[]> groups = ReadGroups();
            // layerName, lineTypeName and styleName are class fields shared with readTables. A
            // missing layer group gives the layer named by Text24.
            layerName = Group(groups, StringTable.Text250(), StringTable.Text24());
            lineTypeName = Group(groups, StringTable.Text251(), null);
            styleName = Group(groups, StringTable.Text249(), StringTable.Text51());
            Layers layer;
            // A layer name the document lacks puts the entity on defaultLayer rather than creating
            // a new layer.
            if (!((Dictionary<string, Layers>)documentLayers).TryGetValue(layerName, out layer))
            {
                layer = (Layers)defaultLayer;
            }

            CizgiTipi lineType = LineType(lineTypeName, (CizgiTipi)defaultLineType);
            // Without a colour group the entity takes currentColor.
            AciColor color = Color(groups, currentColor);
            // Without a weight group the weight is ByLayer.
            LineWeight weight = (LineWeight)(int)Number(groups, StringTable.Text429(), (int)LineWeight.ByLayer);
            Vector origin = Point(groups, StringTable.Text226(), StringTable.Text228(), StringTable.Text229());
            // The angle is read for every kind, but lines, polylines and images do not use it.
            double angle = Number(groups, StringTable.Text360(), 0.0);
            Entity entity;
            if (kind == StringTable.Text1098())
            {
                // A missing end coordinate becomes 0, like a missing start coordinate.
                entity = new ObjLib.Line(origin, Point(groups, StringTable.Text776(), StringTable.Text714(), StringTable.Text777()), 0, ActiveDocHost.GetGlID(), null, color, lineType, weight);
            }
            else if (kind == StringTable.Text1099())
            {
                // Vertices pair x and y groups by their order in the record, so the third x goes
                // with the third y.
                List<string[]> xs = groups.Where(g => g[0] == StringTable.Text226().Trim()).ToList();
                List<string[]> ys = groups.Where(g => g[0] == StringTable.Text228().Trim()).ToList();
                // Coordinates beyond the shorter list are dropped, and z is always 0.
                PolylineVertex[] points = new PolylineVertex[Math.Min(xs.Count, ys.Count)];
                for (int i = 0; i < points.Length; i++)
                {
                    points[i].Location = new Vector(Number(xs[i][1]), Number(ys[i][1]), 0.0);
                }

                // Only bit 1 of the flags matters: flags 129 gives 129 & 1 = 1, which means
                // closed.
                bool closed = ((int)Number(groups, StringTable.Text576(), 0.0) & 1) != 0;
                entity = new PolyLineObj(0, ActiveDocHost.GetGlID(), points, closed, null, color, false, lineType, weight);
            }
            else if (kind == StringTable.Text1100())
            {
                // Bit 2 of the flags group marks backward text: 6 & 2 = 2 gives true, and 4 & 2 =
                // 0 gives false.
                bool backward = ((int)Number(groups, StringTable.Text674(), 0.0) & 2) != 0;
                // Height defaults to 1 and the text to the Text4 string. The angle becomes the Z
                // of the rotation vector.
                TextObj text = new TextObj(origin, 0, ActiveDocHost.GetGlID(), null, color, lineType, weight, TextStyle(styleName), Number(groups, StringTable.Text245(), 1.0), Group(groups, StringTable.Text218(), StringTable.Text4()), new Vector(0.0, 0.0, angle), backward);
                // A missing width factor gives 1.
                text.WidthFactor = Number(groups, StringTable.Text683(), 1.0);
                entity = text;
            }
            else if (kind == StringTable.Text1101())
            {
                // Text past 250 characters comes first, in pieces under the description code.
                string textStr = string.Concat(groups.Where(g => g[0] == StringTable.Text223().Trim()).Select(g => g[1])) + Group(groups, StringTable.Text218(), StringTable.Text4());
                // Example: a 600-character text written by DxfSave2007 arrives as two
                // 250-character pieces plus a 100-character main group, and the concatenation
                // above joins them back in file order.
                Mtext mtext = new Mtext { Origin = origin, Angle = new Vector(0.0, 0.0, angle), Rotation = angle, GlID = ActiveDocHost.GetGlID(), _Color = color, MyLineType = lineType, _LineWeight = weight };
                mtext.TextStyle = TextStyle(styleName);
                mtext.FontSize = Number(groups, StringTable.Text245(), 1.0);
                mtext.MLineWidth = Number(groups, StringTable.Text683(), 0.0);
                // The attachment point defaults to 1, line spacing to 1 and line width to 0.
                mtext.AttachmentPoint = (int)Number(groups, StringTable.Text674(), 1.0);
                mtext.MlineSpacing = Number(groups, StringTable.Text686(), 1.0);
                mtext.textStr = textStr;
                mtext.UnformattedText = textStr;
                // RegenTextData runs after every property is set, so it sees the final text and
                // style.
                mtext.RegenTextData();
                entity = mtext;
            }
            else if (kind == StringTable.Text1102())
            {
                BlockInsert insert = new BlockInsert { Origin = origin, Angle = new Vector(0.0, 0.0, angle), GlID = ActiveDocHost.GetGlID(), _Color = color, MyLineType = lineType, _LineWeight = weight };
                insert.BlockName = Group(groups, StringTable.Text121(), null);
                // Each scale factor defaults to 1.
                insert.Scale = new Vector(Number(groups, StringTable.Text683(), 1.0), Number(groups, StringTable.Text684(), 1.0), Number(groups, StringTable.Text685(), 1.0));
                // The block is looked up by name, ignoring case, among the blocks read so far. The
                // first match wins, and a missing block leaves Block null.
                insert.Block = blockTable.Cast<Block>().FirstOrDefault(b => string.Equals(b.Name, insert.BlockName, StringComparison.OrdinalIgnoreCase));
                entity = insert;
            }
            else if (kind == StringTable.Text1103())
            {
                // The two vectors are one pixel along the image's bottom and left edges.
                Vector u = Point(groups, StringTable.Text776(), StringTable.Text714(), StringTable.Text777()) * Number(groups, StringTable.Text738(), 1.0);
                // Each per-pixel vector is multiplied by its pixel count: 0.01 along X times a
                // width of 640 gives an edge of 6.4.
                Vector v = Point(groups, StringTable.Text557(), StringTable.Text701(), StringTable.Text854()) * Number(groups, StringTable.Text739(), 1.0);
                // The corners run origin, origin+u, origin+u+v, origin+v, matching the texture
                // corners (0,0), (1,0), (1,1) and (0,1).
                Images image = new Images(ActiveDocHost.GetGlID(), origin, new Vector[4]
                {
                    origin,
                    origin + u,
                    origin + u + v,
                    origin + v
                }, new Vector[4]
                {
                    new Vector(0.0, 0.0, 0.0),
                    new Vector(1.0, 0.0, 0.0),
                    new Vector(1.0, 1.0, 0.0),
                    new Vector(0.0, 1.0, 0.0)
                }, null, 1.0, null, color, lineType, weight);
                // ReadObjects matches images against this definition handle.
                image.HandleDefinition = Group(groups, StringTable.Text675(), null);
                image.HandleReactor = Group(groups, StringTable.Text664(), null);
                // The file name comes with the image's definition in the objects section.
                if (pendingImages == null)
                {
                    // pendingImages is created on the first image and then kept across entities.
                    pendingImages = new Collection();
                }

                pendingImages.Add(image);
                entity = image;
            }
            else
            {
                // ReadGroups has already consumed an unsupported kind, so returning null leaves
                // the cursor on the next entity.
                return null;
            }

            // Only the layer is set here. ReadEntities adds the pointer to the layer's list, and
            // ReadBlocks leaves it off.
            entity._Layer = layer;
            return entity;
        }
    }
}
