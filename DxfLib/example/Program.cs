using System;
using System.IO;
using CadHost;
using DxfLib;
using ObjLib;

namespace DxfLibExample
{
    /// <summary>
    /// Runs DxfLib as the CAD application would, on the host stand-in's document: exports its
    /// drawing to the DXF file named first on the command line, then imports a DXF file (the second
    /// argument, or the file just written) into it, and prints what each did or where it stopped.
    /// </summary>
    internal static class Program
    {
        private static int Main(string[] args)
        {
            if (args.Length < 1)
            {
                Console.Error.WriteLine("usage: DxfLibExample.exe out.dxf [in.dxf]");
                return 2;
            }

            // A small drawing: one layer holding a line.
            HostDocument document = new HostDocument();
            ActiveDocHost.ActiveDoc1 = document;
            Layers layer = new Layers { Name = "0" };
            document.Cx.CW.Add(layer.Name, layer);
            new Line(new Vector(0, 0, 0), new Vector(10, 5, 0), 0, ActiveDocHost.GetGlID(), layer, new AciColor(7), null, LineWeight.ByLayer);

            int total = 0;
            try
            {
                new DxfSave2007().dxfSaveModule(args[0], null, document, null, ref total, false, 0, 0, false);
                Console.WriteLine("export: wrote {0} ({1} bytes)", args[0], new FileInfo(args[0]).Length);
            }
            catch (Exception ex)
            {
                Console.WriteLine("export stopped: {0}: {1}", ex.GetType().Name, ex.Message);
            }

            string input = args.Length > 1 ? args[1] : args[0];
            try
            {
                new DxfMain().opendxf(input, null, document, null, ref total, false, 0, 0);
                Console.WriteLine("import: read {0}, {1} entities", input, total);
            }
            catch (Exception ex)
            {
                Console.WriteLine("import stopped: {0}: {1}", ex.GetType().Name, ex.Message);
            }

            return 0;
        }
    }
}
