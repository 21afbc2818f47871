' Example: does the host's part of opening, indexing, culling, drawing and moving a drawing with
' ObjLib's DWG viewer. Usage: ObjLibExample.exe <drawing> <dx> <dy>
Imports System.Drawing
Imports ObjLib
Imports Tao.OpenGl

Module Program
    Function Box(ByVal r As RectangleF) As String
        Return String.Format("({0:0.##}, {1:0.##}) {2:0.##} x {3:0.##}", r.X, r.Y, r.Width, r.Height)
    End Function

    Sub Main(ByVal args As String())
        Dim host As New CadHost.HostDocument
        ActiveDocHost.ActiveDoc1 = host
        Dim fileName As String = If(args.Length > 0, args(0), "sample.dxf")
        Dim dx As Double = If(args.Length > 1, Double.Parse(args(1), Globalization.CultureInfo.InvariantCulture), 10)
        Dim dy As Double = If(args.Length > 2, Double.Parse(args(2), Globalization.CultureInfo.InvariantCulture), -5)

        DwgShowClass.open_file_name(fileName)
        DwgShowClass.GetDoc(host)
        Console.WriteLine("Opened {0}: {1} entities, ltscale {2}, insunits {3}", fileName, DwgShowClass.EntList.Count, ActiveDocHost.ltscale, ActiveDocHost.insunits)
        For Each kind In DwgShowClass.EntList.GroupBy(Function(e) e.Entsharp.ObjectType)
            Console.WriteLine("  {0,-11} {1}", kind.Key, kind.Count())
        Next
        For Each en As cadEntity In DwgShowClass.EntList
            Console.WriteLine("  {0,-11} box {1}", en.Entsharp.ObjectType, Box(en.BBox))
        Next
        Console.WriteLine("View size {0} x {1}, centre ({2}, {3}); display lists compiled: {4}",
                          host.GetActiveLViewPort().ViewSize.X, host.GetActiveLViewPort().ViewSize.Y, DwgShowClass.CenterDoc.X, DwgShowClass.CenterDoc.Y, Gl.Lists.Count)

        DwgShowClass.regen_quatree()
        Dim all As RectangleF = DwgShowClass.rootNode.Bounds
        Console.WriteLine("Quadtree root {0}", Box(all))
        Dim screen As New RectangleF(all.X, all.Y, all.Width / 2, all.Height / 2)
        DwgShowClass.CalcBoundingBox(screen, 0)
        Console.WriteLine("Screen rectangle {0}: {1} entities marked", Box(screen), DwgShowClass.EntList.LongCount(Function(e) e.Cizilebilir))
        Gl.Primitives.Clear()
        DwgShowClass.DrawDwg(screen, 0)
        Console.WriteLine("Drawn: {0} primitives, {1} vertices", Gl.Primitives.Count, Gl.Primitives.Sum(Function(p) p.Vertices.Count))

        DwgShowClass.MoveEntities(dx, dy)
        Console.WriteLine("Moved by ({0}, {1}): first entity box {2}", dx, dy, Box(DwgShowClass.EntList(0).BBox))
        DwgShowClass.ZoomExtent()
        Console.WriteLine("Zoom extent: view size {0}, snap point ({1}, {2})", host.GetActiveLViewPort().ViewSize.X, host.GetActiveLViewPort().SnapPoint.X, host.GetActiveLViewPort().SnapPoint.Y)
    End Sub
End Module
