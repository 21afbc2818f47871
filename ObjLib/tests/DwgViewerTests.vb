Imports System.Drawing
Imports System.IO
Imports ObjLib
Imports Tao.OpenGl

Namespace ObjLibTests
''' <summary>The DWG viewer as a host drives it: open, index, cull, draw, move, zoom.</summary>
<Collection("ObjLib state")>
Public Class DwgViewerTests
    Private ReadOnly host As New CadHost.HostDocument

    Public Sub New()
        Gl.Reset()
        ActiveDocHost.ActiveDoc1 = host
        ActiveDocHost.scaleFactor = 1
        DwgShowClass.MaxLinesPerNode = 2000
    End Sub

    ''' <summary>Writes a drawing in DXF text form: group code, value, group code, value...</summary>
    Friend Shared Function WriteDxf(ParamArray pairs() As Object) As String
        Dim path As String = IO.Path.GetTempFileName()
        Using w As New StreamWriter(path)
            For i As Integer = 0 To pairs.Length - 1 Step 2
                w.WriteLine(pairs(i))
                w.WriteLine(Convert.ToString(pairs(i + 1), Globalization.CultureInfo.InvariantCulture))
            Next
        End Using
        Return path
    End Function

    ''' <summary>A drawing's tables (dashed layer WALLS in red, a viewport) around its entities.</summary>
    Friend Shared Function Drawing(ParamArray entities() As Object) As String
        Dim head As Object() = {0, "SECTION", 2, "HEADER", 9, "$LTSCALE", 40, 2, 9, "$INSUNITS", 70, 4, 0, "ENDSEC",
            0, "SECTION", 2, "TABLES", 0, "TABLE", 2, "LTYPE", 0, "LTYPE", 2, "CONTINUOUS", 73, 0, 40, 0,
            0, "LTYPE", 2, "DASHED", 73, 2, 40, 6, 49, 4, 74, 0, 49, -2, 74, 0, 0, "ENDTAB",
            0, "TABLE", 2, "LAYER", 0, "LAYER", 2, "0", 62, 7, 6, "CONTINUOUS", 0, "LAYER", 2, "WALLS", 62, 1, 6, "DASHED", 0, "ENDTAB",
            0, "TABLE", 2, "STYLE", 0, "STYLE", 2, "Standard", 0, "ENDTAB",
            0, "TABLE", 2, "VPORT", 0, "VPORT", 2, "*ACTIVE", 12, 100, 22, 50, 40, 300, 0, "ENDTAB", 0, "ENDSEC",
            0, "SECTION", 2, "BLOCKS", 0, "BLOCK", 8, "0", 2, "DOOR", 10, 0, 20, 0, 30, 0,
            0, "LINE", 8, "0", 10, 1, 20, 2, 11, 10, 21, 2, 0, "CIRCLE", 8, "WALLS", 10, 5, 20, 5, 40, 2, 0, "ENDBLK", 0, "ENDSEC",
            0, "SECTION", 2, "ENTITIES"}
        Return WriteDxf(head.Concat(entities).Concat({0, "ENDSEC", 0, "EOF"}).ToArray())
    End Function

    ''' <summary>Each entity kind the viewer wraps, on two layers, with the block inserted twice.</summary>
    Friend Shared Function FullDrawing() As String
        Return Drawing(0, "LINE", 8, "0", 10, 0, 20, 0, 11, 200, 21, 0,
            0, "LINE", 8, "WALLS", 10, 0, 20, 100, 11, 200, 21, 100,
            0, "LWPOLYLINE", 8, "0", 90, 3, 70, 1, 10, 10, 20, 10, 10, 30, 20, 10, 42, 1, 10, 30, 20, 30,
            0, "POLYLINE", 8, "WALLS", 66, 1, 70, 8, 0, "VERTEX", 8, "WALLS", 10, 150, 20, 10, 70, 32,
            0, "VERTEX", 8, "WALLS", 10, 190, 20, 40, 30, 5, 70, 32, 0, "SEQEND",
            0, "CIRCLE", 8, "0", 62, 3, 10, 100, 20, 50, 40, 20,
            0, "ARC", 8, "0", 10, 100, 20, 50, 40, 30, 50, 0, 51, 90,
            0, "TEXT", 8, "0", 10, 40, 20, 60, 40, 2.5, 1, "PLAN", 7, "Standard",
            0, "INSERT", 8, "0", 2, "DOOR", 10, 20, 20, 70,
            0, "INSERT", 8, "WALLS", 2, "DOOR", 10, 160, 20, 70, 41, 2, 42, 2, 50, 90,
            0, "POINT", 8, "0", 10, 120, 20, 90,
            0, "HATCH", 8, "0", 2, "SOLID", 70, 1, 91, 1, 92, 1, 93, 4,
            72, 1, 10, 60, 20, 10, 11, 80, 21, 10, 72, 1, 10, 80, 20, 10, 11, 80, 21, 30,
            72, 1, 10, 80, 20, 30, 11, 60, 21, 30, 72, 1, 10, 60, 20, 30, 11, 60, 21, 10, 97, 0, 75, 1, 76, 1, 98, 0,
            0, "SOLID", 8, "WALLS", 10, 120, 20, 20, 11, 140, 21, 20, 12, 120, 22, 30, 13, 140, 23, 30)
    End Function

    Private Shared Function Wrapper(Of T As cadEntity)() As T
        Return DwgShowClass.EntList.OfType(Of T)().First()
    End Function

    <Fact>
    Public Sub OpenWrapsEachEntityWithItsBoxAndSetsTheView()
        DwgShowClass.open_file_name(FullDrawing())

        Assert.Equal(12, DwgShowClass.EntList.Count)
        Assert.Equal(2, DwgShowClass.EntList.OfType(Of cadInsert).Count())
        Assert.Equal(2.0, ActiveDocHost.ltscale)
        Assert.Equal(4, ActiveDocHost.insunits)
        ' The first viewport: centre (100, 50), height 300 gives 1500 / 600.
        Assert.Equal(New Vector(100, 50, 0), DwgShowClass.CenterDoc)
        Assert.Equal(2.5, host.GetActiveLViewPort().ViewSize.X)
        Assert.Equal(New RectangleF(10, 10, 20.01F, 20.01F), Wrapper(Of cadLwPolyline)().BBox)
        Assert.Equal(New RectangleF(80, 30, 40, 40), Wrapper(Of cadCircle)().BBox)
        ' The door spans (1,2)-(10,7); at (160,70), scale 2, it covers (162,74)-(180,84).
        Assert.Equal(New RectangleF(162, 74, 18, 10), DwgShowClass.EntList.OfType(Of cadInsert).Last().BBox)
        ' Inserts and hatches have their display lists compiled: the door's line and circle, the
        ' hatch's triangles.
        Dim door As cadInsert = Wrapper(Of cadInsert)()
        Gl.glCallList(door.glid)
        Gl.glCallList(Wrapper(Of cadHatch)().glid)
        Assert.Equal({Gl.GL_LINES, Gl.GL_LINE_STRIP, Gl.GL_TRIANGLES}, Gl.Primitives.Select(Function(p) p.Mode).ToArray())

        DwgShowClass.GetDoc(host)
        Assert.Same(DwgShowClass.doc, host.AcadDoc)
        Assert.Same(DwgShowClass.EntList, host.AcadDocEntList)
    End Sub

    <Fact>
    Public Sub QuadtreeSplitsOnlyCrowdedNodesAboveTenUnits()
        DwgShowClass.open_file_name(FullDrawing())
        DwgShowClass.regen_quatree()
        ' Under MaxLinesPerNode the root keeps every entity and has no children.
        Assert.Equal(New RectangleF(0, 0, 200.01F, 100.01F), DwgShowClass.rootNode.Bounds)
        Assert.Equal(12, DwgShowClass.rootNode.EntIdList.Count)
        Assert.Null(DwgShowClass.rootNode.Children)

        ' A 200 x 100 box is not twice as wide as high: four quarters, and an empty one is dropped.
        ' Entities spanning a cut land in each child they touch; the parent list is emptied.
        DwgShowClass.MaxLinesPerNode = 11
        DwgShowClass.regen_quatree()
        Dim root As QuadNode = DwgShowClass.rootNode
        Assert.Empty(root.EntIdList)
        Assert.Equal(4, root.Children.Count)
        Dim lineId As Integer = 0
        Assert.Equal(2, root.Children.Where(Function(c) c.EntIdList.Contains(lineId)).Count())

        ' A drawing more than twice as wide as high is cut into two halves; a crowded node under 10
        ' units is not split at all.
        DwgShowClass.open_file_name(Drawing(0, "LINE", 8, "0", 10, 0, 20, 0, 11, 100, 21, 0,
            0, "LINE", 8, "0", 10, 0, 20, 20, 11, 40, 21, 20, 0, "LINE", 8, "0", 10, 60, 20, 20, 11, 100, 21, 20))
        DwgShowClass.MaxLinesPerNode = 1
        DwgShowClass.regen_quatree()
        Assert.Equal(2, DwgShowClass.rootNode.Children.Count)
        Assert.All(DwgShowClass.rootNode.Children, Sub(c) Assert.Equal(50.005F, c.Bounds.Width, 3))
        DwgShowClass.open_file_name(Drawing(0, "POINT", 8, "0", 10, 0, 20, 0, 0, "POINT", 8, "0", 10, 1, 20, 1))
        DwgShowClass.regen_quatree()
        Assert.Null(DwgShowClass.rootNode.Children)
        Assert.Equal(2, DwgShowClass.rootNode.EntIdList.Count)
    End Sub

    <Fact>
    Public Sub CullingMarksWhatTouchesTheScreenAndIsAboveTheThreshold()
        DwgShowClass.open_file_name(FullDrawing())
        DwgShowClass.regen_quatree()
        DwgShowClass.CalcBoundingBox(New RectangleF(0, 0, 100, 50), 0)
        Dim marked = DwgShowClass.EntList.Where(Function(e) e.Cizilebilir).Select(Function(e) e.Entsharp.ObjectType).ToArray()
        Assert.Equal({ACadSharp.ObjectType.LINE, ACadSharp.ObjectType.LWPOLYLINE, ACadSharp.ObjectType.CIRCLE, ACadSharp.ObjectType.ARC, ACadSharp.ObjectType.HATCH}, marked)

        ' A threshold above an entity's sides leaves it out, even inside the screen: the point's box
        ' is 4 x 4.
        DwgShowClass.CalcBoundingBox(New RectangleF(110, 80, 20, 20), 5)
        Assert.DoesNotContain(DwgShowClass.EntList, Function(e) e.Cizilebilir)
        DwgShowClass.CalcBoundingBox(New RectangleF(110, 80, 20, 20), 3)
        Assert.True(Wrapper(Of cadPoint)().Cizilebilir)
    End Sub

    <Fact>
    Public Sub DrawingSendsTheMarkedEntitiesInTheirOrTheirLayersColour()
        DwgShowClass.open_file_name(Drawing(0, "LINE", 8, "WALLS", 10, 0, 20, 0, 11, 30, 21, 0,
            0, "CIRCLE", 8, "0", 62, 3, 10, 100, 20, 50, 40, 20, 0, "TEXT", 8, "0", 10, 0, 20, 40, 40, 20, 1, "AB", 7, "Standard"))
        DwgShowClass.CalcBoundingBox(New RectangleF(-10, -10, 200, 100), 0)
        Gl.Reset()
        DwgShowClass.DrawDwg(New RectangleF(-10, -10, 200, 100), 0)

        ' The line on the red layer takes its layer's colour.
        Assert.Equal({1.0F, 0, 0, 1}, Gl.Primitives(0).Color)
        ' The circle in its own colour 3, green.
        Assert.Equal({0.0F, 1, 0, 1}, Gl.Primitives(1).Color)
        ' The text, 20 high at scale 1, is drawn as glyphs through the shared text drawer, whose
        ' style is the host's standard style.
        Assert.Equal("Standard", ActiveDocHost.TextObj.TextStyle.Name)
        Assert.True(Gl.Primitives.Skip(2).Count() >= 2)
        Assert.All(Gl.Primitives.Skip(2), Sub(p) Assert.Equal(Gl.GL_LINE_LOOP, p.Mode))
    End Sub

    <Fact>
    Public Sub MoveShiftsEveryEntityAndItsBox()
        DwgShowClass.open_file_name(FullDrawing())
        DwgShowClass.GetDoc(host)
        Dim boxes = DwgShowClass.EntList.Select(Function(e) e.BBox).ToArray()
        DwgShowClass.MoveEntities(10, -5)

        For i As Integer = 0 To boxes.Length - 1
            Assert.Equal(boxes(i).X + 10, DwgShowClass.EntList(i).BBox.X, 3)
            Assert.Equal(boxes(i).Y - 5, DwgShowClass.EntList(i).BBox.Y, 3)
        Next
        Assert.Equal(New CSMath.XYZ(10, -5, 0), Wrapper(Of cadLine)().Ent.StartPoint)
        Assert.Equal(New CSMath.XY(20, 5), Wrapper(Of cadLwPolyline)().Ent.Vertices(0).Location)
        Assert.Equal(New CSMath.XYZ(160, 5, 0), Wrapper(Of cadPolyline3D)().Ent.Vertices(0).Location)
        Assert.Equal(New CSMath.XYZ(110, 45, 0), Wrapper(Of cadCircle)().Ent.Center)
        Assert.Equal(New CSMath.XYZ(110, 45, 0), Wrapper(Of cadArc)().Ent.Center)
        Assert.Equal(New CSMath.XYZ(50, 55, 0), Wrapper(Of cadText)().Ent.InsertPoint)
        Assert.Equal(New CSMath.XYZ(30, 65, 0), Wrapper(Of cadInsert)().Ent.InsertPoint)
        Assert.Equal(New CSMath.XYZ(130, 85, 0), Wrapper(Of cadPoint)().Ent.Location)
        Assert.Equal(New CSMath.XYZ(130, 15, 0), Wrapper(Of cadSolid)().Ent.FirstCorner)
        ' The hatch's list is recompiled from the moved edges.
        Gl.Primitives.Clear()
        Gl.glCallList(Wrapper(Of cadHatch)().glid)
        Assert.Equal(70.0, Gl.Primitives.Single().Vertices.Min(Function(v) v(0)), 3)
    End Sub

    <Fact>
    Public Sub ZoomExtentSetsTheViewFromTheFirstViewport()
        DwgShowClass.open_file_name(FullDrawing())
        DwgShowClass.GetDoc(host)
        DwgShowClass.MoveEntities(10, -5)
        host.GetActiveLViewPort().ViewSize = New Vector(9, 9, 0)
        host.GetActiveLViewPort().SnapPoint = New Vector(3, 4, 0)

        DwgShowClass.ZoomExtent()
        Assert.Equal(New Vector(2.5, 2.5, 0), host.GetActiveLViewPort().ViewSize)
        Assert.Equal(New Vector(0, 0, 0), host.GetActiveLViewPort().SnapPoint)
        Assert.Equal(New Vector(100, 50, 0), DwgShowClass.CenterDoc)

        ' DocAta hands a document and list back to the viewer.
        Dim list As New List(Of cadEntity)
        DwgShowClass.DocAta(New ACadSharp.CadDocument, list)
        Assert.Same(list, DwgShowClass.EntList)
    End Sub

    <Fact>
    Public Sub Polylines_BulgesDrawArcsThroughTheirMidpoint_AClosed3DPolylineReturnsToItsStart()
        ' Bulge 1 from (30, 10) to (30, 30): a half circle round (30, 20) on the right of the chord,
        ' through (40, 20), straight right of the centre.
        DwgShowClass.open_file_name(Drawing(0, "LWPOLYLINE", 8, "0", 90, 2, 70, 0, 10, 30, 20, 10, 42, 1, 10, 30, 20, 30))
        Gl.Reset()
        Wrapper(Of cadLwPolyline)().Draw(False)
        Dim pts = Gl.Primitives.Single().Vertices
        Assert.All(pts, Sub(v) Assert.Equal(10.0, Math.Sqrt((v(0) - 30) ^ 2 + (v(1) - 20) ^ 2), 3))
        Assert.Equal(40.0, pts.Max(Function(v) v(0)), 3)
        Assert.Equal({30.0, 10.0}, {Math.Round(pts(0)(0), 3), Math.Round(pts(0)(1), 3)})
        Assert.Equal({30.0, 30.0}, {Math.Round(pts.Last()(0), 3), Math.Round(pts.Last()(1), 3)})

        ' Widths: each segment is its start vertex's StartWidth wide there and its EndWidth wide at
        ' the next vertex: 2 to 4, then a taper from 2 to a point.
        DwgShowClass.open_file_name(Drawing(0, "LWPOLYLINE", 8, "0", 90, 3, 70, 0, 10, 0, 20, 0, 40, 2, 41, 4,
            10, 10, 20, 0, 40, 2, 41, 0, 10, 20, 20, 0))
        Gl.Reset()
        Wrapper(Of cadLwPolyline)().Draw(False)
        Dim quads = Gl.Primitives.Where(Function(p) p.Mode = Gl.GL_POLYGON).Select(Function(p) p.Vertices.Select(Function(v) v(1)).ToArray()).ToList()
        Assert.Equal({New Double() {-1, -2, 2, 1}, New Double() {-1, 0, 0, 1}}, quads)

        ' A closed 3D polyline (flag 1 with 8): its four corners, then the first again.
        DwgShowClass.open_file_name(Drawing(0, "POLYLINE", 8, "0", 66, 1, 70, 9, 0, "VERTEX", 8, "0", 10, 0, 20, 0, 70, 32,
            0, "VERTEX", 8, "0", 10, 9, 20, 0, 70, 32, 0, "VERTEX", 8, "0", 10, 9, 20, 9, 70, 32, 0, "VERTEX", 8, "0", 10, 0, 20, 9, 70, 32, 0, "SEQEND"))
        Gl.Reset()
        Wrapper(Of cadPolyline3D)().Draw(False)
        pts = Gl.Primitives.Single().Vertices
        Assert.Equal(5, pts.Count)
        Assert.Equal(pts(0), pts(4))
    End Sub

    <Fact>
    Public Sub DashPatternRepeatsAlongTheLineAndEndsSolid()
        ' Lines on WALLS are DASHED: a dash of 4, a gap of 2. Four patterns fit in 25; the rest is
        ' drawn solid from the last gap's end. A line shorter than one pattern is drawn solid.
        DwgShowClass.open_file_name(Drawing(0, "LINE", 8, "WALLS", 10, 0, 20, 0, 11, 25, 21, 0,
            0, "LINE", 8, "WALLS", 10, 0, 20, 5, 11, 5, 21, 5, 0, "CIRCLE", 8, "WALLS", 48, 2, 10, 0, 20, 0, 40, 40))
        Gl.Reset()
        DwgShowClass.EntList(0).Draw(False)
        DwgShowClass.EntList(1).Draw(False)
        Dim xs = Gl.Primitives(0).Vertices.Select(Function(v) v(0)).ToArray()
        Assert.Equal({0.0, 4, 6, 10, 12, 16, 18, 22, 24, 25}, xs)
        Assert.Equal({New Double() {0, 5, 0}, New Double() {5, 5, 0}}, Gl.Primitives(1).Vertices)

        ' A circle whose chords (9.65) are shorter than its pattern scaled by 2 (12) is drawn solid.
        Gl.Reset()
        DwgShowClass.EntList(2).Draw(False)
        Assert.Equal(Gl.GL_LINE_STRIP, Gl.Primitives.Single().Mode)
    End Sub

    ''' <summary>The area of triangles sent twice each, the second time reversed.</summary>
    Private Shared Function TriangleArea(ByVal v As List(Of Double())) As Double
        Dim area As Double = 0
        For t As Integer = 0 To v.Count - 1 Step 6
            area += Math.Abs((v(t + 1)(0) - v(t)(0)) * (v(t + 2)(1) - v(t)(1)) - (v(t + 2)(0) - v(t)(0)) * (v(t + 1)(1) - v(t)(1))) / 2
        Next
        Return area
    End Function

    <Fact>
    Public Sub HatchAndSolidFillTheirOutlinesWithEarTriangles()
        ' An L-shaped polyline boundary: six corners, area 300.
        DwgShowClass.open_file_name(Drawing(0, "HATCH", 8, "0", 2, "SOLID", 70, 1, 91, 1, 92, 2, 72, 0, 73, 1, 93, 6,
            10, 0, 20, 0, 10, 20, 20, 0, 10, 20, 20, 10, 10, 10, 20, 10, 10, 10, 20, 20, 10, 0, 20, 20, 97, 0, 75, 1, 76, 1, 98, 0))
        Gl.Reset()
        Wrapper(Of cadHatch)().drawalt()
        Dim v = Gl.Primitives.Single().Vertices
        ' Each triangle is sent twice, the second time reversed: 4 triangles, 24 vertices.
        Assert.Equal(24, v.Count)
        Assert.Equal(300.0, TriangleArea(v), 6)

        ' Arc edges of radius 10: counter-clockwise from 270 to 90 degrees runs through zero (the
        ' right half disc); a clockwise one (73 = 0) from 0 to 180 is stored mirrored and runs
        ' below its centre (the lower half disc).
        DwgShowClass.open_file_name(Drawing(0, "HATCH", 8, "0", 2, "SOLID", 70, 1, 91, 2,
            92, 1, 93, 2, 72, 1, 10, 0, 20, 10, 11, 0, 21, -10, 72, 2, 10, 0, 20, 0, 40, 10, 50, 270, 51, 90, 73, 1, 97, 0,
            92, 1, 93, 2, 72, 2, 10, 0, 20, 0, 40, 10, 50, 0, 51, 180, 73, 0, 72, 1, 10, -10, 20, 0, 11, 10, 21, 0, 97, 0,
            75, 1, 76, 1, 98, 0))
        Gl.Reset()
        Wrapper(Of cadHatch)().drawalt()
        Assert.Equal(2, Gl.Primitives.Count)
        Assert.All(Gl.Primitives(0).Vertices, Sub(p) Assert.True(p(0) > -0.000001))
        Assert.All(Gl.Primitives(1).Vertices, Sub(p) Assert.True(p(1) < 0.000001))
        Assert.All(Gl.Primitives, Sub(p) Assert.InRange(TriangleArea(p.Vertices), 150, 157.1))

        ' A solid's corners run 1, 2, 4, 3 round its outline: the 20 x 10 one fills its whole area.
        DwgShowClass.open_file_name(Drawing(0, "SOLID", 8, "0", 10, 0, 20, 0, 11, 20, 21, 0, 12, 0, 22, 10, 13, 20, 23, 10))
        Gl.Reset()
        DwgShowClass.EntList(0).Draw(False)
        Assert.Equal(200.0, TriangleArea(Gl.Primitives.Single().Vertices), 6)
    End Sub
End Class
End Namespace
