/*
 * Checks DxfSave2007 output: Header runs DxfSaveHeader with a chosen global line type scale and
 * returns the written lines, and the tests find values by the group lines before them. The shared
 * collection keeps these tests from running alongside others that use the same ObjLib state.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using App.Text;
using DxfLib;
using ObjLib;
using Xunit;

namespace DxfLib.Tests
{
    [Collection("ObjLib state")]
    public class DxfSave2007Tests
    {
        private static string[] Header(double ltscale)
        {
            ActiveDocHost.globalltscale = ltscale;
            var text = new MemoryStream();
            // UTF8Encoding(false) writes no byte-order mark, so the first line compares exactly;
            // disposing the writer flushes it before ToArray.
            using (var writer = new StreamWriter(text, new UTF8Encoding(false)))
            {
                new DxfSave2007().DxfSaveHeader(writer);
            }
            // The final newline leaves an empty last element, which the end-of-section check
            // expects.
            return Encoding.UTF8.GetString(text.ToArray()).Split(new[] { Environment.NewLine }, StringSplitOptions.None);
        }

        [Fact]
        public void Header_IsOneSection_AndWritesAZeroLineTypeScaleAsOne()
        {
            string[] lines = Header(0d);
            Assert.Equal(new[] { StringTable.Text208(), StringTable.Text37(), StringTable.Text209(), StringTable.Text38() }, lines.Take(4));
            Assert.Equal(new[] { StringTable.Text208(), StringTable.Text36(), "" }, lines.Skip(lines.Length - 3));
            int ltscale = Array.IndexOf(lines, StringTable.Text84());
            Assert.Equal(StringTable.Text245(), lines[ltscale + 1]);
            Assert.Equal(1d.ToString(), lines[ltscale + 2]);
            Assert.Equal(1d, ActiveDocHost.globalltscale);

            // Only an exact zero is replaced.
            lines = Header(-2.5);
            Assert.Equal((-2.5).ToString(), lines[Array.IndexOf(lines, StringTable.Text84()) + 2]);
            Assert.Equal(-2.5, ActiveDocHost.globalltscale);
        }

        [Fact]
        public void RotateVectorEksende_RotatesAboutAUnitAxis()
        {
            var save = new DxfSave2007();
            // Turning (1, 0, 0) a quarter turn about the z axis gives (0, 1, 0), compared to 12
            // decimal places.
            Vector r = save.RotateVectorEksende(new Vector(1, 0, 0), new Vector(0, 0, 1), Math.PI / 2);
            Assert.Equal(0, r.X, 12);
            Assert.Equal(1, r.Y, 12);
            Assert.Equal(0, r.Z, 12);
        }
    }
}
