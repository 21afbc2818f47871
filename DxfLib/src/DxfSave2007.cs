/*
 * Writes fixed sections of an output file through a caller-supplied StreamWriter, taking every
 * line from StringTable, and holds per-save state that the constructor resets. Neither writer
 * method opens, flushes or closes the stream, so the caller owns its lifetime and the order of the
 * sections.
 */
using System.IO;
using App.Text;

namespace DxfLib
{
    public partial class DxfSave2007
    {
        // Methods
        public DxfSave2007()
        {
            // All the string fields set here start from the same table entry, and the numeric
            // counters start at zero except NextHandle2, which starts at one.
            this.FileFlags = 0;
            this.HeaderText = StringTable.Text4();
            this.Position = 0L;
            this.NextHandle2 = 1L;
            this.Comments = StringTable.Text4();
            this.Description = StringTable.Text4();
            this.Author = StringTable.Text4();
            this.Precision = 0;
            this.ProductName = StringTable.Text4();
            this.ProductVersion = StringTable.Text4();
            this.MlineStyleDictionaryHandle = StringTable.Text4();
            // NextHandle steps this before each use, so the first handle is 30001.
            this.LastHandle = 30000;
        }

        /// <summary>
        /// Emits a fixed two-line sequence and neither reads nor changes any instance state.
        /// </summary>
        public void dxfEof(StreamWriter file)
        {
            file.WriteLine(StringTable.Text24());
            file.WriteLine(StringTable.Text207());
        }

        public void dxfsaveTHUMBNAILIMAGE(StreamWriter file)
        {
            file.WriteLine(StringTable.Text208());
            file.WriteLine(StringTable.Text37());
            file.WriteLine(StringTable.Text209());
            file.WriteLine(StringTable.Text210());
            file.WriteLine(StringTable.Text211());
            file.WriteLine(StringTable.Text212());
            file.WriteLine(StringTable.Text213());
            file.WriteLine(StringTable.Text214());
            // Each pass writes two lines, so 200 passes add 400 lines between the eight opening
            // lines and the four closing lines, for 412 lines in total.
            for (int line = 0; line < 200; line++)
            {
                file.WriteLine(StringTable.Text213());
                file.WriteLine(StringTable.Text215());
            }
            file.WriteLine(StringTable.Text213());
            file.WriteLine(StringTable.Text216());
            file.WriteLine(StringTable.Text208());
            file.WriteLine(StringTable.Text36());
        }

        // Fields
        private int FileFlags;
        private string HeaderText;
        private long Position;
        private long NextHandle2;
        /// <summary>
        /// The constructor does not set these object fields or the two bool fields, so they start
        /// as null or false.
        /// </summary>
        private object MainForm;
        private object ActiveDoc;
        private object Payload;
        private string Comments;
        private string Description;
        private string Author;
        private int Precision;
        private string ProductName;
        private string ProductVersion;
        private bool IsEmbedded;
        private bool SelectionOnly;
        private string MlineStyleDictionaryHandle;
        private int LastHandle;
    }
}
