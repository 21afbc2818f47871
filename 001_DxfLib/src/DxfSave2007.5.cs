using System;
using System.IO;

namespace DxfLib
{
    public partial class DxfSave2007
    {
        // The section writers dxfSaveModule calls between the header and the objects; not written yet.
        private void dxfsaveClasses(StreamWriter file) { throw new NotImplementedException(); }
        private void dxfsaveTables(StreamWriter file) { throw new NotImplementedException(); }
        private void dxfsaveBlocks(StreamWriter file) { throw new NotImplementedException(); }
        private void dxfsaveEntities(StreamWriter file) { throw new NotImplementedException(); }
    }
}
