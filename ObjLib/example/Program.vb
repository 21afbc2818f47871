' Example: does the host's part of opening, indexing, culling, drawing and moving a drawing with
' ObjLib's DWG viewer, then of placing, drawing and exploding a cable trench.
' Usage: ObjLibExample.exe <drawing> <dx> <dy>
Imports System.Drawing
Imports ObjLib
Imports Tao.OpenGl

Module Program
    ''' <summary>
    ''' Formats a rectangle as its corner and size with at most two decimals: X 1.5, Y 2, width
    ''' 3.333, height 4 gives "(1.5, 2) 3.33 x 4".
    ''' </summary>
    Function Box(ByVal r As RectangleF) As String
        Return String.Format("({0:0.##}, {1:0.##}) {2:0.##} x {3:0.##}", r.X, r.Y, r.Width, r.Height)
    End Function

    Sub Main(ByVal args As String())
        Dim host As New CadHost.HostDocument
        ' The host goes into ActiveDocHost.ActiveDoc1 before any ObjLib call, since ObjLib reaches
        ' the open document only late-bound through that field.
        ActiveDocHost.ActiveDoc1 = host
        ' Missing arguments fall back to sample.dxf and a move of (10, -5).
        Dim fileName As String = If(args.Length > 0, args(0), "sample.dxf")
        ' Parsing uses the invariant culture, so "2.5" is read the same on every locale; text that
        ' is not a number throws FormatException.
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
        ' The screen rectangle is the quarter of the root bounds at the root's X, Y corner: a root
        ' at (0, 0) sized 100 x 60 gives (0, 0) 50 x 30.
        Dim screen As New RectangleF(all.X, all.Y, all.Width / 2, all.Height / 2)
        DwgShowClass.CalcBoundingBox(screen, 0)
        ' Counts the entities whose Cizilebilir flag is set after CalcBoundingBox has run with
        ' this rectangle.
        Console.WriteLine("Screen rectangle {0}: {1} entities marked", Box(screen), DwgShowClass.EntList.LongCount(Function(e) e.Cizilebilir))
        ' The recorded primitives are cleared so the counts printed next hold only what DrawDwg
        ' sends.
        Gl.Primitives.Clear()
        DwgShowClass.DrawDwg(screen, 0)
        Console.WriteLine("Drawn: {0} primitives, {1} vertices", Gl.Primitives.Count, Gl.Primitives.Sum(Function(p) p.Vertices.Count))

        DwgShowClass.MoveEntities(dx, dy)
        ' EntList(0) throws when the drawing has no entities.
        Console.WriteLine("Moved by ({0}, {1}): first entity box {2}", dx, dy, Box(DwgShowClass.EntList(0).BBox))
        DwgShowClass.ZoomExtent()
        Console.WriteLine("Zoom extent: view size {0}, snap point ({1}, {2})", host.GetActiveLViewPort().ViewSize.X, host.GetActiveLViewPort().SnapPoint.X, host.GetActiveLViewPort().SnapPoint.Y)

        ' A cable trench on a layer of the host's document: the host holds its ByLayer line type and
        ' the layer the trench's constructor looks up, both under their (hidden) names.
        host.Cy.dM(New CizgiTipi With {.name = My_Language.cb}, My_Language.cb)
        Dim layer As New Layers With {.Name = My_Language.BW, .LineType = New CizgiTipi With {.name = "Continuous"}}
        host.Cx.CW.Add(layer.Name, layer)
        Dim trench As New KanalEnt(New Vector(500, 0), New Vector(1, 1, 1), New Vector(0, 0, 0), "", 1, layer, New AciColor(256), layer.LineType, LineWeight.ByLayer)
        ' Entries: name; group; -; diameter in tenths; parts of which 2 is the rows and 6 the groups.
        trench.Kablolar.AddRange({"N2XSY;1;0;50;0|0|1|0|0|0|1", "N2XSY;1;0;50;0|0|1|0|0|0|1", "NYY;0;0;120;0|0|2|0|0|0|1"})
        trench.og_ag_yanyana = True
        trench.KanalBoyut.Z = 80
        trench.kablolar_poly_list = New List(Of PolyLineObj)
        ' Cleared again so the trench's primitive count excludes the drawing drawn before.
        Gl.Primitives.Clear()
        trench.Draw()
        trench.BBoxupdate()
        Console.WriteLine("Trench at ({0}, {1}): {2} cables, width {3} (top {4}), box {5}; drawn {6} primitives",
                          trench.Origin.X, trench.Origin.Y, trench.KabloSayAdedi, trench.KanalBoyut.X, trench.KanalBoyut.Y, Box(trench.BOundingBox), Gl.Primitives.Count)
        trench.Explode()
        Console.WriteLine("Exploded: its layer holds {0} entities", layer.CollectionEntities.Count)
        ' Each CollectionEntities entry is a GCHandle IntPtr, so its Target is the entity itself;
        ' grouping by runtime type name counts each kind that the explode put on the layer.
        For Each kind In layer.CollectionEntities.Select(Function(h) Runtime.InteropServices.GCHandle.FromIntPtr(h).Target).GroupBy(Function(o) o.GetType().Name)
            Console.WriteLine("  {0,-11} {1}", kind.Key, kind.Count())
        Next
    End Sub
End Module
