/*
 * Declares the shared state of a DXF reading class: a StreamReader with line and pair counters,
 * lists for header and raw lines, the current layer, line type, style, block, hatch and colour,
 * and tables of blocks and text styles. The constructor gives part of this state starting values;
 * every other field keeps the language default until it is set.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using ObjLib;

namespace DxfLib
{
    public partial class DxfMain
    {
        private ObjLib.Line currentLine;
        
        // File I/O
        private StreamReader reader;
        private int pairIndex;
        private string lastValue;
        private long lineNumber;
        private long lineCount;
        
        // DXF Parse Objects
        private object mainForm;
        private object activeDoc;
        private object progressBar;
        private List<string> headerLines;
        private List<string> rawLines;
        private Vector normalVector;
        
        // Collections to host objects
        private bool isExternalReference;
        private List<Entity> entities;
        
        // Objects read from file 
        private string[] pendingFields;
        private bool hasPendingGroup;
        private string layerName;
        private string lineTypeName;
        private string styleName;
        private Block currentBlock;
        private Layers layers;
        
        // Global Colections
        private Collection blockTable;
        private Collection textStyleTable;
        
        // Flags and Counters
        private bool hasEntityData;
        private AciColor currentColor;
        private object defaultLineType;
        private object documentLayers;
        private object documentLineTypes;
        private object defaultLayer;
        private Collection pendingImages;
        private long entityHandle;
        private int entityCount;
        private string currentSection;
        private Hatch currentHatch;

        /// <summary>
        /// Fields not set here, such as reader, entities, layers, currentBlock and currentHatch,
        /// stay null, and hasEntityData stays false.
        /// </summary>
        public DxfMain()
        {
            this.currentLine = new ObjLib.Line();
            this.pairIndex = 0;
            // The same Text4() value seeds lastValue, layerName, lineTypeName, styleName and
            // currentSection, so these strings all start equal.
            this.lastValue = App.Text.StringTable.Text4();
            this.lineNumber = 0L;
            // opendxf sets the file's real line count before it reads.
            this.lineCount = 1L;
            this.headerLines = new List<string>();
            this.rawLines = new List<string>();
            this.isExternalReference = false;
            this.layerName = App.Text.StringTable.Text4();
            this.lineTypeName = App.Text.StringTable.Text4();
            this.styleName = App.Text.StringTable.Text4();
            // Both tables are Visual Basic Collections, whose positional indexes start at 1; they
            // are created empty here, so they can be filled without a null check.
            this.blockTable = new Collection();
            this.textStyleTable = new Collection();
            // Left null on purpose, unlike blockTable and textStyleTable, which are created empty
            // just above.
            this.pendingImages = null;
            // The handle and entity counters start at zero for each new instance.
            this.entityHandle = 0L;
            this.entityCount = 0;
            this.currentSection = App.Text.StringTable.Text4();
        }
    }
}
