using System;
using System.IO;

namespace DxfLib
{
    public partial class DxfMain
    {
        // The record and section readers opendxf calls; not written yet.
        private void readRecord() { throw new NotImplementedException(); }
        private bool IsBinary(FileStream stream) { throw new NotImplementedException(); }
        private void readHeader() { throw new NotImplementedException(); }
        private void readClasses() { throw new NotImplementedException(); }
        private void readTables() { throw new NotImplementedException(); }
        private void ReadBlocks() { throw new NotImplementedException(); }
        private void ReadEntities(bool LayerChanged) { throw new NotImplementedException(); }
        private void ReadObjects() { throw new NotImplementedException(); }
    }
}
