/*
 * Loads a drawing file into a document reached only through late-bound property names from
 * StringTable, and returns that document. opendxf first saves the document's projection vector and
 * puts the conversion settings in DxfState. When a Text14 value of the document's Text13
 * collection, which holds CizgiTipi items, equals zero, it seeds three line types. It then reads
 * the file with readRecord and hands each named section to readHeader, readClasses, readTables,
 * ReadBlocks, ReadEntities or ReadObjects, which share this class's fields such as reader,
 * lastValue, lineNumber, activeDoc and entityCount. Afterwards it restores the saved vector, wraps
 * the collected entities in an Images object in external-reference mode, gives text styles to
 * line-type segments and clears blockTable and textStyleTable.
 */
using ObjLib;
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using App.Text;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;

namespace DxfLib
{
    public partial class DxfMain
    {
        /// <summary>
        /// ToolStripKoordinat1 is the progress control updated while reading. KaynakEpsg1 and
        /// HedefEpgs1 are the two codes used for conversion. ToplamEnt receives entityCount once
        /// reading stops. The return value is activeDoc, the same object passed in as MyActivedoc1.
        /// </summary>
        public object opendxf(string FileName, object myMainForm1, object MyActivedoc1, object ToolStripKoordinat1, ref int ToplamEnt, bool mapConvert1, int KaynakEpsg1, int HedefEpgs1)
        {
            // Holds the projection vector as it was before any change, so it can be written back
            // at the end. It stays default when MyActivedoc1 is null.
            Vector vector = default(Vector);
            // Stored in the static DxfState rather than a local, so the flag outlives this call
            // and is visible wherever DxfState is read.
            DxfState.ConvertMap = mapConvert1;
            if (MyActivedoc1 != null)
            {
                // This is the same Text5, Text6, Text7 chain that the non-converting branch below
                // rewrites and that the cleanup step restores.
                object savedProjection = NewLateBinding.LateGet(NewLateBinding.LateGet(NewLateBinding.LateGet(MyActivedoc1, null, StringTable.Text5(), new object[0], null, null, null), null, StringTable.Text6(), new object[0], null, null, null), null, StringTable.Text7(), new object[0], null, null, null);
                vector = savedProjection == null ? default(Vector) : (Vector)savedProjection;
            }

            // Integer arithmetic inside this block throws OverflowException instead of wrapping.
            checked
            {
                Vector proj;
                // With conversion on, the two codes go to DxfState. Otherwise, if the document's
                // Text8 flag is true, the DxfState codes are zeroed and the codes are stored in
                // the projection vector's X and Y instead, e.g. 4326 and 3857 give X = 4326 and Y
                // = 3857.
                if (DxfState.ConvertMap)
                {
                    DxfState.SourceEpsg = KaynakEpsg1;
                    DxfState.TargetEpsg = HedefEpgs1;
                }
                else if (Conversions.ToBoolean(NewLateBinding.LateGet(MyActivedoc1, null, StringTable.Text8(), new object[0], null, null, null)))
                {
                    DxfState.SourceEpsg = 0;
                    DxfState.TargetEpsg = 0;
                    if (MyActivedoc1 != null)
                    {
                        object drawing = NewLateBinding.LateGet(NewLateBinding.LateGet(MyActivedoc1, null, StringTable.Text5(), new object[0], null, null, null), null, StringTable.Text6(), new object[0], null, null, null);
                        object projection = NewLateBinding.LateGet(drawing, null, StringTable.Text7(), new object[0], null, null, null);
                        // A null projection yields a default Vector before X and Y are set.
                        // Because vector was captured from this same chain earlier, the restore
                        // after reading puts the old X and Y back, so this change holds only while
                        // the file is read.
                        proj = projection == null ? default(Vector) : (Vector)projection;
                        proj.X = KaynakEpsg1;
                        proj.Y = HedefEpgs1;
                        // Writes proj back through the Text7 property so the drawing holds the new
                        // X and Y during reading.
                        NewLateBinding.LateSetComplex(drawing, null, StringTable.Text7(), new object[] { proj }, null, null, false, true);
                    }
                }

                // Reset on every call so a value from an earlier read does not carry over.
                entityHandle = 0L;
                // GetSetting returns the default string "True" when no value is stored, so a
                // missing setting makes hasEntityData true. A stored string that ToBoolean cannot
                // parse throws.
                hasEntityData = Conversions.ToBoolean(Interaction.GetSetting(StringTable.Text9(), StringTable.Text10(), StringTable.Text11(), Conversions.ToString(true)));
                if (DxfState.ConvertMap)
                {
                    // The converter is fetched from the host's main form only when conversion is
                    // on; otherwise DxfState.Converter keeps whatever it held before.
                    DxfState.Converter = RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(ActiveDocHost.ActiveMainform1, null, StringTable.Text12(), new object[0], null, null, null));
                }

                mainForm = RuntimeHelpers.GetObjectValue(myMainForm1);
                activeDoc = RuntimeHelpers.GetObjectValue(MyActivedoc1);
                // Runs only when the Text14 value of the Text13 collection equals zero. Text15 is
                // called on that collection, then three CizgiTipi items with ids 1, 2 and 3 are
                // added, each keyed by its own name.
                if (Operators.ConditionalCompareObjectEqual(NewLateBinding.LateGet(NewLateBinding.LateGet(activeDoc, null, StringTable.Text13(), new object[0], null, null, null), null, StringTable.Text14(), new object[0], null, null, null), 0, false))
                {
                    NewLateBinding.LateCall(NewLateBinding.LateGet(activeDoc, null, StringTable.Text13(), new object[0], null, null, null), null, StringTable.Text15(), new object[0], null, null, null, true);

                    CizgiTipi lineType = new CizgiTipi();
                    lineType.name = StringTable.Text16();
                    lineType.id = 1;
                    NewLateBinding.LateCall(NewLateBinding.LateGet(activeDoc, null, StringTable.Text13(), new object[0], null, null, null), null, StringTable.Text17(), new object[] { lineType, StringTable.Text16() }, null, null, null, true);

                    lineType = new CizgiTipi();
                    lineType.name = StringTable.Text18();
                    lineType.id = 2;
                    NewLateBinding.LateCall(NewLateBinding.LateGet(activeDoc, null, StringTable.Text13(), new object[0], null, null, null), null, StringTable.Text17(), new object[] { lineType, StringTable.Text18() }, null, null, null, true);

                    lineType = new CizgiTipi();
                    lineType.name = StringTable.Text19();
                    lineType.id = 3;
                    NewLateBinding.LateCall(NewLateBinding.LateGet(activeDoc, null, StringTable.Text13(), new object[0], null, null, null), null, StringTable.Text17(), new object[] { lineType, StringTable.Text19() }, null, null, null, true);

                    // The value 3 written here equals the number of CizgiTipi items just added.
                    // Within this method, entityCount is restarted only in this branch.
                    NewLateBinding.LateSet(activeDoc, null, StringTable.Text20(), new object[] { 3 }, null, null);
                    entityCount = 0;
                }

                // These fields are shared state for the rest of this class. defaultLayer is found
                // by looking up Text24 in the same Text21, Text22 object that is kept in
                // documentLayers.
                currentColor = new AciColor((short)256);
                defaultLineType = RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(activeDoc, null, StringTable.Text13(), new object[] { 1 }, null, null, null));
                documentLayers = RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(NewLateBinding.LateGet(activeDoc, null, StringTable.Text21(), new object[0], null, null, null), null, StringTable.Text22(), new object[0], null, null, null));
                documentLineTypes = RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(activeDoc, null, StringTable.Text13(), new object[0], null, null, null));
                defaultLayer = RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(NewLateBinding.LateGet(NewLateBinding.LateGet(activeDoc, null, StringTable.Text21(), new object[0], null, null, null), null, StringTable.Text22(), new object[0], null, null, null), null, StringTable.Text23(), new object[] { StringTable.Text24() }, null, null, null));
                // Local flag passed to ReadEntities; nothing in this method changes it before that
                // call.
                bool LayerChanged = false;
                isExternalReference = false;
                // References to the host document's collections are taken before reading. In
                // external-reference mode they are assigned back to the same properties after the
                // file's entities have been moved into an image.
                var blocks = (Collection)NewLateBinding.LateGet(ActiveDocHost.ActiveDoc1, null, StringTable.Text25(), new object[0], null, null, null);
                var objectCollection = (Collection)NewLateBinding.LateGet(ActiveDocHost.ActiveDoc1, null, StringTable.Text26(), new object[0], null, null, null);
                var lineTypes = (Collection)NewLateBinding.LateGet(ActiveDocHost.ActiveDoc1, null, StringTable.Text13(), new object[0], null, null, null);
                var dimStyle = (Dictionary<string, DimensionStyle>)NewLateBinding.LateGet(ActiveDocHost.ActiveDoc1, null, StringTable.Text27(), new object[0], null, null, null);
                var txtStyle = (Dictionary<string, TextStylesInfo>)NewLateBinding.LateGet(ActiveDocHost.ActiveDoc1, null, StringTable.Text28(), new object[0], null, null, null);
                var layer = (Dictionary<string, Layers>)NewLateBinding.LateGet(NewLateBinding.LateGet(ActiveDocHost.ActiveDoc1, null, StringTable.Text21(), new object[0], null, null, null), null, StringTable.Text22(), new object[0], null, null, null);
                // A name containing Text29 switches on external-reference mode and loses its last
                // 18 characters before the file is opened, e.g. a 40-character name keeps its
                // first 22. A name shorter than 18 characters gives Strings.Left a negative
                // length, which throws outside the try below.
                if (FileName.Contains(StringTable.Text29()))
                {
                    FileName = Strings.Left(FileName, checked(FileName.Length - 18));
                    isExternalReference = true;
                    // A fresh list is made for this mode; after reading it is attached to the
                    // image and each of its entities is detached from its layer.
                    entities = new List<Entity>();
                }

                progressBar = RuntimeHelpers.GetObjectValue(ToolStripKoordinat1);
                var fileInfo = new FileInfo(FileName);
                FileStream inStream = null;
                try
                {
                    // FileShare.Read lets other readers open the file while it is held. A failure
                    // to open is caught below and shown as a message, and the cleanup still runs.
                    inStream = File.Open(FileName, FileMode.Open, FileAccess.Read, FileShare.Read);
                    // A file that IsBinary accepts is not parsed; only a message is shown before
                    // the method moves on to cleanup.
                    if (IsBinary(inStream))
                    {
                        Interaction.MsgBox(ActiveDocHost.GetStr(StringTable.Text30()));
                    }
                    else
                    {
                        // The whole file is first decoded with Windows code page 1254 only to
                        // search for Text31; if Text31 is found, the reader uses UTF-8 instead.
                        var encoding = Encoding.GetEncoding(1254);
                        if (Microsoft.VisualBasic.FileIO.FileSystem.ReadAllText(FileName, Encoding.GetEncoding(1254)).Contains(StringTable.Text31()))
                        {
                            encoding = Encoding.UTF8;
                        }

                        // lineCount sets the progress range and also ends the main loop once
                        // lineNumber reaches it. Text32 gets lineCount + 2, Text33 starts at 0 and
                        // Text34 gets a tenth of the count; with 5000 lines these are 5002, 0 and
                        // 500.0.
                        lineCount = Enumerable.Count(File.ReadAllLines(FileName));
                        NewLateBinding.LateSet(progressBar, null, StringTable.Text32(), new object[] { lineCount + 2L }, null, null);
                        NewLateBinding.LateSet(progressBar, null, StringTable.Text33(), new object[] { 0 }, null, null);
                        NewLateBinding.LateSet(progressBar, null, StringTable.Text34(), new object[] { lineCount / 10.0 }, null, null);
                        NewLateBinding.LateSet(progressBar, null, StringTable.Text35(), new object[] { ProgressBarStyle.Continuous }, null, null);
                        lineNumber = 0L;
                        // The reader wraps the already open inStream rather than the path, so both
                        // share one file handle.
                        reader = new StreamReader(inStream, encoding);
                        // Primes lastValue before the loop. The loop ends when lastValue turns
                        // null or when lineNumber equals lineCount.
                        readRecord();
                        while (lastValue != null)
                        {
                            // A Text36 record is consumed here, so the Text37 test below sees the
                            // record after it.
                            if (Operators.CompareString(lastValue, StringTable.Text36(), false) == 0)
                            {
                                readRecord();
                            }

                            // Checked after that step, so the loop stops as soon as the last
                            // counted line has been consumed.
                            if (lineNumber == lineCount)
                            {
                                break;
                            }

                            // After a Text37 record, the next record is a name that picks the
                            // reader. Each reader except ReadEntities is followed by a progress
                            // update.
                            if (Operators.CompareString(lastValue, StringTable.Text37(), false) == 0)
                            {
                                readRecord();
                                var text = lastValue;
                                if (Operators.CompareString(text, StringTable.Text38(), false) == 0)
                                {
                                    readHeader();
                                    // Progress is set to lineNumber only while lineNumber is below
                                    // the Text44 value, so the control is never given a value at
                                    // or above that bound.
                                    if (Operators.ConditionalCompareObjectLess(lineNumber, NewLateBinding.LateGet(progressBar, null, StringTable.Text44(), new object[0], null, null, null), false))
                                    {
                                        NewLateBinding.LateSet(progressBar, null, StringTable.Text33(), new object[] { lineNumber }, null, null);
                                    }
                                }
                                else if (Operators.CompareString(text, StringTable.Text39(), false) == 0)
                                {
                                    readClasses();
                                    if (Operators.ConditionalCompareObjectLess(lineNumber, NewLateBinding.LateGet(progressBar, null, StringTable.Text44(), new object[0], null, null, null), false))
                                    {
                                        NewLateBinding.LateSet(progressBar, null, StringTable.Text33(), new object[] { lineNumber }, null, null);
                                    }
                                }
                                else if (Operators.CompareString(text, StringTable.Text40(), false) == 0)
                                {
                                    readTables();
                                    if (Operators.ConditionalCompareObjectLess(lineNumber, NewLateBinding.LateGet(progressBar, null, StringTable.Text44(), new object[0], null, null, null), false))
                                    {
                                        NewLateBinding.LateSet(progressBar, null, StringTable.Text33(), new object[] { lineNumber }, null, null);
                                    }
                                }
                                else if (Operators.CompareString(text, StringTable.Text41(), false) == 0)
                                {
                                    ReadBlocks();
                                    if (Operators.ConditionalCompareObjectLess(lineNumber, NewLateBinding.LateGet(progressBar, null, StringTable.Text44(), new object[0], null, null, null), false))
                                    {
                                        NewLateBinding.LateSet(progressBar, null, StringTable.Text33(), new object[] { lineNumber }, null, null);
                                    }
                                }
                                else if (Operators.CompareString(text, StringTable.Text42(), false) == 0)
                                {
                                    // No progress update follows ReadEntities; the position is
                                    // next set after a later reader or at cleanup.
                                    ReadEntities(LayerChanged);
                                }
                                else if (Operators.CompareString(text, StringTable.Text43(), false) == 0)
                                {
                                    ReadObjects();
                                    if (Operators.ConditionalCompareObjectLess(lineNumber, NewLateBinding.LateGet(progressBar, null, StringTable.Text44(), new object[0], null, null, null), false))
                                    {
                                        NewLateBinding.LateSet(progressBar, null, StringTable.Text33(), new object[] { lineNumber }, null, null);
                                    }
                                }
                                else
                                {
                                    // An unrecognized name is skipped one record at a time until a
                                    // Text36 record appears. That record is then consumed at the
                                    // top of the loop.
                                    while (Operators.CompareString(lastValue, StringTable.Text36(), false) != 0)
                                    {
                                        readRecord();
                                    }
                                }
                            }
                            else
                            {
                                // Any record other than Text37 is stepped over one at a time.
                                readRecord();
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Errors during reading are shown to the user and not rethrown, so the steps
                    // below still run on whatever was read before the failure.
                    Interaction.MsgBox(ex.Message);
                }

                // entityCount is zeroed only in the seeding branch above, so otherwise ToplamEnt
                // continues from its earlier value.
                ToplamEnt = entityCount;
                if (Operators.ConditionalCompareObjectLess(lineNumber, NewLateBinding.LateGet(progressBar, null, StringTable.Text44(), new object[0], null, null, null), false))
                {
                    NewLateBinding.LateSet(progressBar, null, StringTable.Text33(), new object[] { lineNumber }, null, null);
                }

                // reader is set to null at the end of every call that reaches this point, so it is
                // null here when the file was binary or opening failed.
                if (reader != null)
                {
                    reader.Close();
                }

                if (inStream != null)
                {
                    inStream.Close();
                }

                reader = null;
                // Writes back the projection vector captured at the start, replacing the X and Y
                // stored by the non-converting branch.
                if (MyActivedoc1 != null)
                {
                    NewLateBinding.LateSetComplex(NewLateBinding.LateGet(NewLateBinding.LateGet(MyActivedoc1, null, StringTable.Text5(), new object[0], null, null, null), null, StringTable.Text6(), new object[0], null, null, null), null, StringTable.Text7(), new object[] { vector }, null, null, false, true);
                }

                // External-reference mode makes sure a layer named Text46 exists, builds an image
                // on it that carries the read entities, and assigns back the collections captured
                // before reading.
                if (isExternalReference)
                {
                    // A false result from the Text45 test with Text46 means that layer must be
                    // created here.
                    if (Operators.ConditionalCompareObjectEqual(NewLateBinding.LateGet(NewLateBinding.LateGet(NewLateBinding.LateGet(activeDoc, null, StringTable.Text21(), new object[0], null, null, null), null, StringTable.Text22(), new object[0], null, null, null), null, StringTable.Text45(), new object[] { StringTable.Text46() }, null, null, null), false, false))
                    {
                        layers = new Layers();
                        layers.color = new AciColor(1f, 1f, 1f);
                        layers.Name = StringTable.Text46();
                        // The layer's line type is the CizgiTipi added under Text19 in the seeding
                        // step.
                        layers.LineType = (CizgiTipi)NewLateBinding.LateGet(NewLateBinding.LateGet(activeDoc, null, StringTable.Text13(), new object[0], null, null, null), null, StringTable.Text47(), new object[] { StringTable.Text19() }, null, null, null);
                        layers.Plot = true;
                        layers._LineWeight = LineWeight.ByDefaultİndex;
                        // The document counter Text48 is incremented first and its new value
                        // becomes this layer's GlID, e.g. 41 becomes 42 and GlID is 42.
                        NewLateBinding.LateSet(activeDoc, null, StringTable.Text48(), new object[] { Operators.AddObject(NewLateBinding.LateGet(activeDoc, null, StringTable.Text48(), new object[0], null, null, null), 1) }, null, null);
                        layers.GlID = Conversions.ToInteger(NewLateBinding.LateGet(activeDoc, null, StringTable.Text48(), new object[0], null, null, null));
                        // A Normal GCHandle keeps the layer reachable until the handle is freed;
                        // its IntPtr form is stored as the layer's Handle.
                        GCHandle gCHandle = GCHandle.Alloc(layers);
                        layers.Handle = GCHandle.ToIntPtr(gCHandle);
                        object[] Arguments = new object[2]
                        {
                            StringTable.Text46(),
                            layers
                        };
                        // CopyBack marks the second argument as by-reference. If the late-bound
                        // add reports it changed, the returned object replaces layers before its
                        // line weight is applied.
                        bool[] CopyBack = new bool[2] { false, true };
                        NewLateBinding.LateCall(NewLateBinding.LateGet(NewLateBinding.LateGet(activeDoc, null, StringTable.Text5(), new object[0], null, null, null), null, StringTable.Text22(), new object[0], null, null, null), null, StringTable.Text17(), Arguments, null, null, CopyBack, true);
                        if (CopyBack[1])
                        {
                            layers = (Layers)Conversions.ChangeType(RuntimeHelpers.GetObjectValue(Arguments[1]), typeof(Layers));
                        }

                        layers.LineKalinlikAyarla((int)layers._LineWeight);
                    }

                    // The image layer is looked up by the same Text46 name just ensured, and Sinir
                    // is the line type added under Text16.
                    Layers imageLayer = (Layers)NewLateBinding.LateGet(NewLateBinding.LateGet(NewLateBinding.LateGet(activeDoc, null, StringTable.Text21(), new object[0], null, null, null), null, StringTable.Text22(), new object[0], null, null, null), null, StringTable.Text47(), new object[] { StringTable.Text46() }, null, null, null);
                    CizgiTipi Sinir = (CizgiTipi)NewLateBinding.LateGet(NewLateBinding.LateGet(activeDoc, null, StringTable.Text13(), new object[0], null, null, null), null, StringTable.Text47(), new object[] { StringTable.Text16() }, null, null, null);
                    object origin = NewLateBinding.LateGet(NewLateBinding.LateGet(NewLateBinding.LateGet(activeDoc, null, StringTable.Text21(), new object[0], null, null, null), null, StringTable.Text49(), new object[0], null, null, null), null, StringTable.Text7(), new object[0], null, null, null);
                    // The image sits at the negated Text49 origin. E.g. origin (10, 20, 0) gives a
                    // = (-10, -20, 0) and corners (-110, -120), (90, -120), (90, 80) and (-110,
                    // 80). The second array is the matching square from -1 to 1.
                    Vector a = (origin == null ? default(Vector) : (Vector)origin) * -1.0;
                    int getGlID = ActiveDocHost.GetGlID();
                    AciColor color = new AciColor((short)256);
                    Images img = new Images(getGlID, a, new Vector[4]
                    {
                        a + new Vector(-100.0, -100.0, 0.0),
                        a + new Vector(100.0, -100.0, 0.0),
                        a + new Vector(100.0, 100.0, 0.0),
                        a + new Vector(-100.0, 100.0, 0.0)
                    }, new Vector[4]
                    {
                        new Vector(-1.0, -1.0, 0.0),
                        new Vector(1.0, -1.0, 0.0),
                        new Vector(1.0, 1.0, 0.0),
                        new Vector(-1.0, 1.0, 0.0)
                    }, imageLayer, 1.0, FileName, color, Sinir, LineWeight.ByLayerIndex);
                    img.FixRatio = true;
                    img._ImageName = FileName;
                    img.TypeAlt = 779;
                    // The entities read from the file are attached to the image, then each is
                    // removed from its layer's CollectionEntities by Handle, so afterwards they
                    // are reached through the image's list instead of their layers.
                    img.ext_ref_obj_list = entities;
                    foreach (Entity extRefLstEnt in entities)
                    {
                        extRefLstEnt._Layer.CollectionEntities.Remove(extRefLstEnt.Handle);
                    }

                    // Assigns the collections captured before reading back to the same host
                    // properties.
                    NewLateBinding.LateSet(ActiveDocHost.ActiveDoc1, null, StringTable.Text25(), new object[] { blocks }, null, null);
                    NewLateBinding.LateSet(ActiveDocHost.ActiveDoc1, null, StringTable.Text26(), new object[] { objectCollection }, null, null);
                    NewLateBinding.LateSet(ActiveDocHost.ActiveDoc1, null, StringTable.Text13(), new object[] { lineTypes }, null, null);
                    NewLateBinding.LateSet(ActiveDocHost.ActiveDoc1, null, StringTable.Text27(), new object[] { dimStyle }, null, null);
                    NewLateBinding.LateSet(ActiveDocHost.ActiveDoc1, null, StringTable.Text28(), new object[] { txtStyle }, null, null);
                    NewLateBinding.LateSetComplex(NewLateBinding.LateGet(ActiveDocHost.ActiveDoc1, null, StringTable.Text21(), new object[0], null, null, null), null, StringTable.Text22(), new object[] { layer }, null, null, false, true);
                }

                // Cleared on every call, whether or not this one was an external reference.
                isExternalReference = false;
                // Every line type's segments are rebuilt, in their original order, into a new
                // Collection. Null entries become default segments, and segments of type 2 or 4
                // get a TextStyle before they are added.
                foreach (CizgiTipi item in (IEnumerable)NewLateBinding.LateGet(activeDoc, null, StringTable.Text13(), new object[0], null, null, null))
                {
                    Collection collection = new Collection();
                    foreach (object segment in item.segments)
                    {
                        CizgiTipiSegType cizgiTipiSegType = segment == null ? default(CizgiTipiSegType) : (CizgiTipiSegType)segment;
                        if (cizgiTipiSegType.type == 2 | cizgiTipiSegType.type == 4)
                        {
                            // A segment whose handle is found in textStyleTable gets the document
                            // style looked up through that entry's Text50 value. A null or unknown
                            // handle falls back to the style stored under Text51.
                            if (cizgiTipiSegType.textstylehandle != null)
                            {
                                if (textStyleTable.Contains(cizgiTipiSegType.textstylehandle))
                                {
                                    var style = RuntimeHelpers.GetObjectValue(textStyleTable[cizgiTipiSegType.textstylehandle]);
                                    object textStyles = NewLateBinding.LateGet(ActiveDocHost.ActiveDoc1, null, StringTable.Text28(), new object[0], null, null, null);
                                    object[] arguments = new object[1]
                                    {
                                        NewLateBinding.LateGet(style, null, StringTable.Text50(), new object[0], null, null, null)
                                    };
                                    // A copyBack flag of true lets the late-bound lookup pass its
                                    // argument by reference. If it reports a change, the new value
                                    // is written back to the entry's Text50 property.
                                    bool[] copyBack = new bool[1]
                                    {
                                        true
                                    };
                                    object obj = NewLateBinding.LateGet(textStyles, null, StringTable.Text47(), arguments, null, null, copyBack);
                                    if (copyBack[0])
                                    {
                                        NewLateBinding.LateSetComplex(style, null, StringTable.Text50(), new object[1]
                                        {
                                            arguments[0]
                                        }, null, null, true, false);
                                    }

                                    cizgiTipiSegType.TextStyle = (TextStylesInfo)obj;
                                }
                                else
                                {
                                    cizgiTipiSegType.TextStyle = (TextStylesInfo)NewLateBinding.LateGet(ActiveDocHost.ActiveDoc1, null, StringTable.Text28(), new object[1]
                                    {
                                        StringTable.Text51()
                                    }, null, null, null);
                                }
                            }
                            else
                            {
                                cizgiTipiSegType.TextStyle = (TextStylesInfo)NewLateBinding.LateGet(ActiveDocHost.ActiveDoc1, null, StringTable.Text28(), new object[1]
                                {
                                    StringTable.Text51()
                                }, null, null, null);
                            }

                            collection.Add(cizgiTipiSegType);
                        }
                        else
                        {
                            collection.Add(cizgiTipiSegType);
                        }
                    }

                    // The new Collection replaces the old one, so the line type afterwards holds
                    // the segments built here, with any TextStyle set.
                    item.segments = collection;
                    collection = null;
                }

                // Text55 is called on the main form's Text52 object only when that object exists
                // and the layer dictionary's Text53 test with Text54 returns true.
                if (NewLateBinding.LateGet(ActiveDocHost.ActiveMainform1, null, StringTable.Text52(), new object[0], null, null, null) != null && Conversions.ToBoolean(NewLateBinding.LateGet(NewLateBinding.LateGet(NewLateBinding.LateGet(ActiveDocHost.ActiveDoc1, null, StringTable.Text21(), new object[0], null, null, null), null, StringTable.Text22(), new object[0], null, null, null), null, StringTable.Text53(), new object[] { StringTable.Text54() }, null, null, null)))
                {
                    NewLateBinding.LateCall(NewLateBinding.LateGet(ActiveDocHost.ActiveMainform1, null, StringTable.Text52(), new object[0], null, null, null), null, StringTable.Text55(), new object[0], null, null, null, true);
                }

                // The tables are cleared only after the segment pass above, which still reads
                // textStyleTable, so the next call starts with empty tables.
                blockTable.Clear();
                textStyleTable.Clear();
                return activeDoc;
            }
        }
    }
}
