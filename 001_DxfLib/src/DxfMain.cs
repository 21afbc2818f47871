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
        private long currentHandle;
        private long handleIncrement;
        
        // DXF Parse Objects
        private object pendingObject;
        private object currentObject;
        private object lastObject;
        private List<string> headerLines;
        private List<string> rawLines;
        private Vector normalVector;
        
        // Collections to host objects
        private bool isReadingEntities;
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
        private Collection lineTypeTable;
        
        // Flags and Counters
        private bool hasEntityData;
        private AciColor currentColor;
        private object currentEntityState;
        private object pendingHandle;
        private object cachedValue;
        private object defaultObject;
        private Collection groupTable;
        private long entityHandle;
        private int groupCodeDepth;
        private string currentSection;
        private Hatch currentHatch;

        /// <summary>
        /// Only some fields are set here; entities, reader, layers, currentBlock, currentHatch and
        /// the other object fields keep their default null until other code assigns them.
        /// </summary>
        public DxfMain()
        {
            this.currentLine = new ObjLib.Line();
            this.pairIndex = 0;
            // The name, section and last-value strings all start from the same string-table entry
            // rather than null, so string comparisons on them before any file is read do not meet
            // a null.
            this.lastValue = App.Text.StringTable.Text4();
            this.currentHandle = 0L;
            // Starts at 1 so that stepping currentHandle by it from 0 gives 1, 2, 3 rather than
            // repeating 0.
            this.handleIncrement = 1L;
            this.headerLines = new List<string>();
            this.rawLines = new List<string>();
            this.isReadingEntities = false;
            this.layerName = App.Text.StringTable.Text4();
            this.lineTypeName = App.Text.StringTable.Text4();
            this.styleName = App.Text.StringTable.Text4();
            this.blockTable = new Collection();
            this.lineTypeTable = new Collection();
            // Left null on purpose, unlike blockTable and lineTypeTable, which are created empty
            // just above.
            this.groupTable = null;
            this.entityHandle = 0L;
            this.groupCodeDepth = 0;
            this.currentSection = App.Text.StringTable.Text4();
        }
    }
}
