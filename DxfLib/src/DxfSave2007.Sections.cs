/*
 * Writes the DXF sections after the header as two-line code/value pairs through WritePair: a
 * classes section with no classes, the tables, the blocks and the model-space entities. Handles
 * come from NextHandle, and the tables section gives out the handles that later sections point
 * back to. Each document block's record handle goes into its Handledxf, and dxfsaveBlocks then
 * uses it as the owner of that block and its entities, so tables must be written before blocks.
 * The three block records of LayoutSpaces use fixed handles, and model-space entities name the
 * first of them as their owner. Inserts and images keep the handles written for them so
 * SaveObjects can refer to them.
 */
using App.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ObjLib;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace DxfLib
{
    public partial class DxfSave2007
    {
        private static void WritePair(StreamWriter file, string code, string value)
        {
            // Each pair is two lines, the code line and then the value line, which readRecord
            // reads back in the same order.
            file.WriteLine(code);
            file.WriteLine(value);
        }

        /// <summary>A number as the header and objects writers write one.</summary>
        private static string Number(double value)
        {
            // value.ToString uses the current culture. Every occurrence of the Text97 string is
            // then replaced with Text96 (start 1, count -1 means all).
            return Strings.Replace(value.ToString(), StringTable.Text97(), StringTable.Text96(), 1, -1, CompareMethod.Binary);
        }

        private static void WritePoint(StreamWriter file, Vector point, string x, string y, string z)
        {
            // Each coordinate goes under its own code, in X, Y, Z order.
            WritePair(file, x, Number(point.X));
            WritePair(file, y, Number(point.Y));
            WritePair(file, z, Number(point.Z));
        }

        /// <summary>
        /// The model and paper space blocks: name, block record handle and the handle of the layout
        /// SaveObjects writes for it (each layout names that block record as its own).
        /// </summary>
        private static string[][] LayoutSpaces()
        {
            // Each entry's second item is the block record handle, written in the tables and used
            // as owner in the blocks. The first entry's handle is the owner dxfsaveEntities gives
            // model-space entities.
            return new string[][]
            {
                new string[] { StringTable.Text1090(), StringTable.Text698(), StringTable.Text701() },
                new string[] { StringTable.Text1091(), StringTable.Text1048(), StringTable.Text1005() },
                new string[] { StringTable.Text1092(), StringTable.Text739(), StringTable.Text745() }
            };
        }

        /// <summary>Writes an empty classes section: nothing written needs a class of its own.</summary>
        private void dxfsaveClasses(StreamWriter file)
        {
            // Writes the heading, the section name and the section end, with nothing between them.
            WritePair(file, StringTable.Text24(), StringTable.Text37());
            WritePair(file, StringTable.Text121(), StringTable.Text39());
            WritePair(file, StringTable.Text24(), StringTable.Text36());
        }

        private string WriteTableHead(StreamWriter file, string name, int count)
        {
            // The table's handle is taken first and returned so its records can name it as their
            // owner.
            string handle = NextHandle();
            WritePair(file, StringTable.Text24(), StringTable.Text1069());
            WritePair(file, StringTable.Text121(), name);
            WritePair(file, StringTable.Text573(), handle);
            WritePair(file, StringTable.Text554(), StringTable.Text24());
            WritePair(file, StringTable.Text555(), StringTable.Text1080());
            // count must equal the number of records written after the head. Callers pass the list
            // sizes, and 3 plus the number of blocks for block records.
            WritePair(file, StringTable.Text576(), count.ToString());
            return handle;
        }

        private static void WriteRecordHead(StreamWriter file, string kind, string handle, string owner, string subclass, string name)
        {
            WritePair(file, StringTable.Text24(), kind);
            // A dimension style has its handle under a code of its own.
            WritePair(file, kind == StringTable.Text1078() ? StringTable.Text1110() : StringTable.Text573(), handle);
            WritePair(file, StringTable.Text554(), owner);
            WritePair(file, StringTable.Text555(), StringTable.Text1081());
            WritePair(file, StringTable.Text555(), subclass);
            WritePair(file, StringTable.Text121(), name);
            // Every record is written with the same fixed flags value.
            WritePair(file, StringTable.Text576(), StringTable.Text239());
        }

        private static void WriteColor(StreamWriter file, AciColor color)
        {
            // A null colour writes no group, so the reader falls back to its default colour.
            if (color == null)
            {
                return;
            }

            if (color.UseTrueColor)
            {
                // Channels from 0 to 1 are scaled to 0–255 and packed. Red 1, green 0.5 and blue 0
                // give 255, Math.Round(127.5) = 128 (rounding to even) and 0, so 255 << 16 | 128
                // << 8 = 16744448, which Color in DxfMain unpacks back to 255, 128, 0.
                int rgb = (int)Math.Round(color.gl_r * 255.0) << 16 | (int)Math.Round(color.gl_g * 255.0) << 8 | (int)Math.Round(color.gl_b * 255.0);
                WritePair(file, StringTable.Text1112(), rgb.ToString());
            }
            else
            {
                WritePair(file, StringTable.Text252(), color.Index.ToString());
            }
        }

        /// <summary>
        /// Writes the tables: the active viewport the model layout names, the document's line types,
        /// layers, text styles and dimension styles, and a block record for the model and paper
        /// spaces and for each of the document's blocks (its handle kept in the block's Handledxf).
        /// </summary>
        private void dxfsaveTables(StreamWriter file)
        {
            // SaveObjects writes the multiline-style dictionary under the handle in MlineStyleDictionaryHandle, which
            // nothing else sets.
            MlineStyleDictionaryHandle = NextHandle();
            // Each collection is read from the active document by property name at run time and
            // copied into a list, so its count is fixed when the table head is written.
            List<CizgiTipi> lineTypes = ((IEnumerable)NewLateBinding.LateGet(ActiveDoc, null, StringTable.Text13(), new object[0], null, null, null)).Cast<CizgiTipi>().ToList();
            List<Layers> layers = ((IEnumerable)NewLateBinding.LateGet(NewLateBinding.LateGet(NewLateBinding.LateGet(ActiveDoc, null, StringTable.Text21(), new object[0], null, null, null), null, StringTable.Text22(), new object[0], null, null, null), null, StringTable.Text649(), new object[0], null, null, null)).Cast<Layers>().ToList();
            Dictionary<string, TextStylesInfo> textStyles = (Dictionary<string, TextStylesInfo>)NewLateBinding.LateGet(ActiveDoc, null, StringTable.Text28(), new object[0], null, null, null);
            Dictionary<string, DimensionStyle> dimStyles = (Dictionary<string, DimensionStyle>)NewLateBinding.LateGet(ActiveDoc, null, StringTable.Text27(), new object[0], null, null, null);
            List<Block> blocks = ((IEnumerable)NewLateBinding.LateGet(ActiveDoc, null, StringTable.Text25(), new object[0], null, null, null)).Cast<Block>().ToList();
            // Line-type segments name their text style by its handle, so the styles get theirs first.
            Dictionary<TextStylesInfo, string> styleHandles = textStyles.Values.ToDictionary(style => style, style => NextHandle());

            // Every table below is written as a head, its records and then the same closing pair.
            WritePair(file, StringTable.Text24(), StringTable.Text37());
            WritePair(file, StringTable.Text121(), StringTable.Text40());

            // The viewport table holds one record with a fixed handle, and its remaining groups
            // are fixed values.
            string owner = WriteTableHead(file, StringTable.Text1071(), 1);
            WriteRecordHead(file, StringTable.Text1071(), StringTable.Text1051(), owner, StringTable.Text1082(), StringTable.Text1089());
            WritePair(file, StringTable.Text226(), StringTable.Text227());
            WritePair(file, StringTable.Text228(), StringTable.Text227());
            WritePair(file, StringTable.Text776(), StringTable.Text248());
            WritePair(file, StringTable.Text714(), StringTable.Text248());
            WritePair(file, StringTable.Text24(), StringTable.Text1070());

            owner = WriteTableHead(file, StringTable.Text1072(), lineTypes.Count);
            foreach (CizgiTipi lineType in lineTypes)
            {
                // Each line type gets a fresh handle. Its segment count is written before the
                // pattern length and the segments.
                WriteRecordHead(file, StringTable.Text1072(), NextHandle(), owner, StringTable.Text1083(), lineType.name);
                WritePair(file, StringTable.Text223(), lineType.description);
                WritePair(file, StringTable.Text751(), StringTable.Text1111());
                WritePair(file, StringTable.Text833(), lineType.segments.Count.ToString());
                WritePair(file, StringTable.Text245(), Number(lineType.Lenght));
                foreach (CizgiTipiSegType segment in lineType.segments)
                {
                    WritePair(file, StringTable.Text661(), Number(segment.length));
                    WritePair(file, StringTable.Text887(), segment.type.ToString());
                    string styleHandle;
                    // A segment's style handle is written only when its style is among the
                    // document's text styles; otherwise the group is left out.
                    if (segment.TextStyle != null && styleHandles.TryGetValue(segment.TextStyle, out styleHandle))
                    {
                        WritePair(file, StringTable.Text675(), styleHandle);
                    }
                }
            }

            WritePair(file, StringTable.Text24(), StringTable.Text1070());

            owner = WriteTableHead(file, StringTable.Text1073(), layers.Count);
            foreach (Layers layer in layers)
            {
                // Records are owned by the handle returned for the table head.
                WriteRecordHead(file, StringTable.Text1073(), NextHandle(), owner, StringTable.Text1084(), layer.Name);
                WriteColor(file, layer.color);
                // A layer with no line type is written under Text19, the name readTables falls
                // back to.
                WritePair(file, StringTable.Text251(), layer.LineType == null ? StringTable.Text19() : layer.LineType.name);
                // Plot becomes 1 or 0, and the reader treats any non-zero value as plotted.
                WritePair(file, StringTable.Text434(), (layer.Plot ? 1 : 0).ToString());
                WritePair(file, StringTable.Text429(), ((int)layer._LineWeight).ToString());
            }

            WritePair(file, StringTable.Text24(), StringTable.Text1070());

            owner = WriteTableHead(file, StringTable.Text1074(), textStyles.Count);
            foreach (TextStylesInfo style in textStyles.Values)
            {
                // Styles reuse the handles given out before any table was written, so line-type
                // segments written earlier can already point at them.
                WriteRecordHead(file, StringTable.Text1074(), styleHandles[style], owner, StringTable.Text1085(), style.Name);
                // Every style gets the same fixed height and width values rather than its own.
                WritePair(file, StringTable.Text245(), StringTable.Text227());
                WritePair(file, StringTable.Text683(), StringTable.Text248());
            }

            WritePair(file, StringTable.Text24(), StringTable.Text1070());

            foreach (string table in new string[] { StringTable.Text1075(), StringTable.Text1076(), StringTable.Text1077() })
            {
                // These three tables are written empty with a count of 0, but each still uses up a
                // handle.
                WriteTableHead(file, table, 0);
                WritePair(file, StringTable.Text24(), StringTable.Text1070());
            }

            owner = WriteTableHead(file, StringTable.Text1078(), dimStyles.Count);
            // The dimension style table carries one more subclass pair after its head.
            WritePair(file, StringTable.Text555(), StringTable.Text1086());
            foreach (DimensionStyle dimStyle in dimStyles.Values)
            {
                WriteRecordHead(file, StringTable.Text1078(), NextHandle(), owner, StringTable.Text1087(), dimStyle.Name);
            }

            WritePair(file, StringTable.Text24(), StringTable.Text1070());

            // The count adds the three LayoutSpaces records to the document's blocks.
            owner = WriteTableHead(file, StringTable.Text1079(), 3 + blocks.Count);
            foreach (string[] space in LayoutSpaces())
            {
                WriteRecordHead(file, StringTable.Text1079(), space[1], owner, StringTable.Text1088(), space[0]);
                // Each space record names its layout's handle.
                WritePair(file, StringTable.Text675(), space[2]);
            }

            foreach (Block block in blocks)
            {
                // A fresh handle replaces whatever Handledxf held, such as one read from a file.
                // dxfsaveBlocks relies on it being set here.
                block.Handledxf = NextHandle();
                WriteRecordHead(file, StringTable.Text1079(), block.Handledxf, owner, StringTable.Text1088(), block.Name);
            }

            WritePair(file, StringTable.Text24(), StringTable.Text1070());
            WritePair(file, StringTable.Text24(), StringTable.Text36());
        }

        /// <summary>Writes the model and paper space blocks, empty, and each of the document's blocks with its entities.</summary>
        private void dxfsaveBlocks(StreamWriter file)
        {
            WritePair(file, StringTable.Text24(), StringTable.Text37());
            WritePair(file, StringTable.Text121(), StringTable.Text41());
            foreach (string[] space in LayoutSpaces())
            {
                // The spaces are written empty, with the default Vector as base point.
                WriteBlock(file, space[0], space[1], default(Vector), new List<IntPtr>());
            }

            // The blocks are enumerated again from the document; these are the same objects that
            // got their Handledxf in the tables.
            foreach (Block block in (IEnumerable)NewLateBinding.LateGet(ActiveDoc, null, StringTable.Text25(), new object[0], null, null, null))
            {
                WriteBlock(file, block.Name, block.Handledxf, block.Origin, block.Objects);
            }

            WritePair(file, StringTable.Text24(), StringTable.Text36());
        }

        private void WriteBlock(StreamWriter file, string name, string record, Vector basePoint, List<IntPtr> objects)
        {
            WritePair(file, StringTable.Text24(), StringTable.Text1093());
            // Each block uses two handles of its own, for its begin and end records, plus one per
            // entity.
            WritePair(file, StringTable.Text573(), NextHandle());
            WritePair(file, StringTable.Text554(), record);
            WritePair(file, StringTable.Text555(), StringTable.Text1095());
            // Block records go on the layer named by Text24.
            WritePair(file, StringTable.Text250(), StringTable.Text24());
            WritePair(file, StringTable.Text555(), StringTable.Text1096());
            WritePair(file, StringTable.Text121(), name);
            WritePair(file, StringTable.Text576(), StringTable.Text239());
            WritePoint(file, basePoint, StringTable.Text226(), StringTable.Text228(), StringTable.Text229());
            // The name is repeated under the description code.
            WritePair(file, StringTable.Text223(), name);
            foreach (IntPtr pointer in objects)
            {
                // Block entities are written with the block record as owner, not the model-space
                // handle.
                WriteEntity(file, (Entity)GCHandle.FromIntPtr(pointer).Target, record);
            }

            // The closing record repeats the owner and layer of the opening one and takes a fresh
            // handle.
            WritePair(file, StringTable.Text24(), StringTable.Text1094());
            WritePair(file, StringTable.Text573(), NextHandle());
            WritePair(file, StringTable.Text554(), record);
            WritePair(file, StringTable.Text555(), StringTable.Text1095());
            WritePair(file, StringTable.Text250(), StringTable.Text24());
            WritePair(file, StringTable.Text555(), StringTable.Text1097());
        }

        /// <summary>Writes the entities of every layer into model space; in selection mode only the selected ones.</summary>
        private void dxfsaveEntities(StreamWriter file)
        {
            WritePair(file, StringTable.Text24(), StringTable.Text37());
            WritePair(file, StringTable.Text121(), StringTable.Text42());
            // The layer list is fetched through three late-bound properties, as in dxfSaveModule
            // and dxfsaveTables.
            object layerSource = NewLateBinding.LateGet(NewLateBinding.LateGet(NewLateBinding.LateGet(ActiveDoc, null, StringTable.Text21(), new object[0], null, null, null), null, StringTable.Text22(), new object[0], null, null, null), null, StringTable.Text649(), new object[0], null, null, null);
            foreach (Layers layer in (IEnumerable)layerSource)
            {
                foreach (IntPtr pointer in layer.CollectionEntities)
                {
                    Entity entity = (Entity)GCHandle.FromIntPtr(pointer).Target;
                    // In selection mode, only entities whose Selected flag dxfSaveModule set are
                    // written; otherwise every entity is written.
                    if (!SelectionOnly || entity.Selected)
                    {
                        // Model-space entities are owned by the handle of the first LayoutSpaces
                        // record.
                        WriteEntity(file, entity, StringTable.Text698());
                    }
                }
            }

            WritePair(file, StringTable.Text24(), StringTable.Text36());
        }

        private string WriteEntityHead(StreamWriter file, Entity entity, string kind, string owner, string subclass)
        {
            // The handle is taken before anything is written and returned for the callers that
            // keep it.
            string handle = NextHandle();
            WritePair(file, StringTable.Text24(), kind);
            WritePair(file, StringTable.Text573(), handle);
            WritePair(file, StringTable.Text554(), owner);
            WritePair(file, StringTable.Text555(), StringTable.Text1095());
            // An entity without a layer goes on the layer named by Text24.
            WritePair(file, StringTable.Text250(), entity._Layer == null ? StringTable.Text24() : entity._Layer.Name);
            if (entity.MyLineType != null)
            {
                // The line-type group is written only when the entity has one, so the reader uses
                // its default otherwise.
                WritePair(file, StringTable.Text251(), entity.MyLineType.name);
            }

            WriteColor(file, entity._Color);
            // The weight is written as its integer value, which the reader casts back.
            WritePair(file, StringTable.Text429(), ((int)entity._LineWeight).ToString());
            WritePair(file, StringTable.Text555(), subclass);
            return handle;
        }

        /// <summary>Writes a line, polyline, text, multiline text, insert or image; other entities are left out.</summary>
        private void WriteEntity(StreamWriter file, Entity entity, string owner)
        {
            if (entity is ObjLib.Line line)
            {
                WriteEntityHead(file, entity, StringTable.Text1098(), owner, StringTable.Text1104());
                WritePoint(file, line.StartPoint, StringTable.Text226(), StringTable.Text228(), StringTable.Text229());
                WritePoint(file, line.EndPoint, StringTable.Text776(), StringTable.Text714(), StringTable.Text777());
            }
            else if (entity is PolyLineObj polyline)
            {
                WriteEntityHead(file, entity, StringTable.Text1099(), owner, StringTable.Text1105());
                // The vertex count goes first, then an x and a y per vertex, which the reader
                // pairs by order. z is not written.
                WritePair(file, StringTable.Text526(), polyline.Points.Length.ToString());
                // Closed sets bit 1, the only bit the reader tests.
                WritePair(file, StringTable.Text576(), (polyline.Closed ? 1 : 0).ToString());
                foreach (PolylineVertex vertex in polyline.Points)
                {
                    WritePair(file, StringTable.Text226(), Number(vertex.Location.X));
                    WritePair(file, StringTable.Text228(), Number(vertex.Location.Y));
                }
            }
            else if (entity is TextObj text)
            {
                WriteEntityHead(file, entity, StringTable.Text1100(), owner, StringTable.Text1106());
                WritePoint(file, text.Origin, StringTable.Text226(), StringTable.Text228(), StringTable.Text229());
                WritePair(file, StringTable.Text245(), Number(text.FontSize));
                WritePair(file, StringTable.Text218(), text.textStr);
                WritePair(file, StringTable.Text360(), Number(text.Angle.Z));
                WritePair(file, StringTable.Text683(), Number(text.WidthFactor));
                WritePair(file, StringTable.Text249(), text.TextStyle == null ? StringTable.Text51() : text.TextStyle.Name);
                // Backward is written as bit 2, the bit the reader tests.
                WritePair(file, StringTable.Text674(), (text.Backward ? 2 : 0).ToString());
                // The subclass pair is written a second time, after the text's groups.
                WritePair(file, StringTable.Text555(), StringTable.Text1106());
            }
            else if (entity is Mtext mtext)
            {
                WriteEntityHead(file, entity, StringTable.Text1101(), owner, StringTable.Text1107());
                WritePoint(file, mtext.Origin, StringTable.Text226(), StringTable.Text228(), StringTable.Text229());
                WritePair(file, StringTable.Text245(), Number(mtext.FontSize));
                WritePair(file, StringTable.Text683(), Number(mtext.MLineWidth));
                WritePair(file, StringTable.Text674(), mtext.AttachmentPoint.ToString());
                WritePair(file, StringTable.Text249(), mtext.TextStyle == null ? StringTable.Text51() : mtext.TextStyle.Name);
                WritePair(file, StringTable.Text360(), Number(mtext.Rotation));
                WritePair(file, StringTable.Text686(), Number(mtext.MlineSpacing));
                // A value line holds at most 250 characters: longer text goes first in such pieces.
                string rest = mtext.textStr;
                // Example: 600 characters give two 250-character pieces under the description code
                // and 100 under the main code. Exactly 250 characters go whole under the main
                // code.
                for (; rest.Length > 250; rest = rest.Substring(250))
                {
                    WritePair(file, StringTable.Text223(), rest.Substring(0, 250));
                }

                WritePair(file, StringTable.Text218(), rest);
            }
            else if (entity is BlockInsert insert)
            {
                // SaveObjects names the insert by this handle.
                insert.dxfhandle = WriteEntityHead(file, entity, StringTable.Text1102(), owner, StringTable.Text1108());
                WritePair(file, StringTable.Text121(), insert.BlockName);
                WritePoint(file, insert.Origin, StringTable.Text226(), StringTable.Text228(), StringTable.Text229());
                WritePair(file, StringTable.Text683(), Number(insert.Scale.X));
                WritePair(file, StringTable.Text684(), Number(insert.Scale.Y));
                WritePair(file, StringTable.Text685(), Number(insert.Scale.Z));
                WritePair(file, StringTable.Text360(), Number(insert.Angle.Z));
            }
            else if (entity is Images image)
            {
                // The image has as many pixels as SaveObjects' definition gives it; the two vectors
                // are one pixel along its bottom and left edges.
                double width = double.Parse(StringTable.Text1037(), CultureInfo.InvariantCulture);
                // Both counts are parsed with the invariant culture from the same table strings
                // written below as the image size, so the scaling and the stated size agree.
                double height = double.Parse(StringTable.Text855(), CultureInfo.InvariantCulture);
                // SaveObjects writes the image's definition and its reactor under these handles.
                image.dxfhandle = WriteEntityHead(file, entity, StringTable.Text1103(), owner, StringTable.Text1109());
                // The definition and reactor handles are taken right after the entity's own, so
                // the three handles are consecutive.
                image.HandleDefinition = NextHandle();
                image.HandleReactor = NextHandle();
                WritePair(file, StringTable.Text526(), StringTable.Text501());
                WritePoint(file, image.Points[0], StringTable.Text226(), StringTable.Text228(), StringTable.Text229());
                // Dividing the bottom edge by the width gives a per-pixel vector: an edge of 6.4
                // over 640 pixels writes 0.01, which ReadEntity multiplies back.
                WritePoint(file, (image.Points[1] - image.Points[0]) / width, StringTable.Text776(), StringTable.Text714(), StringTable.Text777());
                // Points[3] − Points[0] is the left edge, matching the corner order ReadEntity
                // builds.
                WritePoint(file, (image.Points[3] - image.Points[0]) / height, StringTable.Text557(), StringTable.Text701(), StringTable.Text854());
                WritePair(file, StringTable.Text738(), StringTable.Text1037());
                WritePair(file, StringTable.Text739(), StringTable.Text855());
                // ReadObjects matches images by this definition handle.
                WritePair(file, StringTable.Text675(), image.HandleDefinition);
                WritePair(file, StringTable.Text576(), StringTable.Text241());
                WritePair(file, StringTable.Text664(), image.HandleReactor);
            }
        }
    }
}
