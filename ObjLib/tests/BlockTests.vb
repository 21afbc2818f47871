Imports System.Drawing
Imports System.Runtime.InteropServices
Imports CadHost
Imports ObjLib
Imports Tao.OpenGl

''' <summary>
''' Tests in one xUnit collection never run in parallel, which matters because every test here
''' resets and reads the shared static Gl recorder and ActiveDocHost state.
''' </summary>
<Collection("ObjLib state")>
Public Class BlockTests
    Private ReadOnly layer As New Layers With {.Name = "0"}

    ''' <summary>
    ''' xUnit builds a fresh instance for each test, so this runs before every test: the recorded
    ''' primitives are cleared and a new host document replaces whatever an earlier test left.
    ''' </summary>
    Public Sub New()
        Gl.Reset()
        ActiveDocHost.ActiveDoc1 = New HostDocument
        ActiveDocHost.ColorDrawing = False
        ActiveDocHost.mapcoloralpha = 1
    End Sub

    ''' <summary>Gives an entity made without a layer the GCHandle a block keeps.</summary>
    Private Shared Function Own(Of T As Entity)(ByVal e As T) As T
        ' GCHandle.Alloc keeps the entity reachable, and ToIntPtr gives the value that Child turns
        ' back into the object, so a block's Objects list can refer to the entity by handle.
        e.Handle = GCHandle.ToIntPtr(GCHandle.Alloc(e))
        Return e
    End Function

    Private Shared Function Child(ByVal b As Block, ByVal i As Integer) As Entity
        Return CType(GCHandle.FromIntPtr(b.Objects(i)).Target, Entity)
    End Function

    ''' <summary>
    ''' Corners run anticlockwise from (x,0); x shifts the whole square right, so two squares can
    ''' sit side by side without overlapping.
    ''' </summary>
    Private Function Square(ByVal size As Double, ByVal color As AciColor, ByVal filled As Boolean, Optional ByVal x As Double = 0) As PolyLineObj
        Dim v = {New Vector(x, 0), New Vector(x + size, 0), New Vector(x + size, size), New Vector(x, size)}.Select(Function(p) New PolylineVertex With {.Location = p}).ToArray()
        Return New PolyLineObj(0, 0, v, True, layer, color, filled, Nothing, LineWeight.ByLayer)
    End Function

    ''' <summary>
    ''' Coordinates come as flat x,y pairs, so {0,10,10,10} means two vertices; each is compared to
    ''' six decimal places.
    ''' </summary>
    Private Shared Sub AssertVertices(ByVal p As Gl.Primitive, ParamArray xy As Double())
        Assert.Equal(xy.Length \ 2, p.Vertices.Count)
        For i As Integer = 0 To p.Vertices.Count - 1
            Assert.Equal(xy(2 * i), p.Vertices(i)(0), 6)
            Assert.Equal(xy(2 * i + 1), p.Vertices(i)(1), 6)
        Next
    End Sub

    <Fact>
    Public Sub Block_WithLineFilledPolylineAndInsert_IsClonedDrawnAndMeasured()
        Dim inner As New Block With {.ID = ActiveDocHost.GetGlID()}
        Dim innerLine As New Line(New Vector(0, 0), New Vector(1, 0), 0, 0, layer, New AciColor(3), Nothing, LineWeight.ByLayer)
        innerLine.BBoxupdate()
        inner.AddEntity(innerLine, New Vector)
        Dim ins = Own(New BlockInsert With {.Block = inner, .Origin = New Vector(20, 5), .Angle = New Vector(0, 0, 90), .Scale = New Vector(2, 2, 1)})
        Dim fill = Square(4, New AciColor(5), True)
        fill._Border = True
        Dim src As New Block With {.ID = ActiveDocHost.GetGlID(), .Origin = New Vector(10, 0)}
        For Each e As Entity In {New Line(New Vector(0, 10), New Vector(10, 10), 0, 0, layer, New AciColor(1), Nothing, LineWeight.ByLayer), fill, ins}
            e.BBoxupdate()
            src.AddEntity(e, New Vector)
        Next

        ' Draw only compiles the clone's display list under its ID, so nothing is recorded until
        ' glCallList replays it.
        Dim copy As Block = src.Clone()
        copy.Draw()
        Assert.Empty(Gl.Primitives)
        Gl.glCallList(copy.ID)
        Dim prims = Gl.Primitives
        ' Primitives follow the order of AddEntity: the line, the square's fill and then its
        ' border loop (because _Border is set), then the insert's nested line.
        Assert.Equal({Gl.GL_LINES, Gl.GL_TRIANGLES, Gl.GL_LINE_LOOP, Gl.GL_LINES}, prims.Select(Function(p) p.Mode))
        ' The line keeps the colour already set (white), not its own red; the fill is blue.
        Assert.Equal({1.0F, 1, 1, 1}, prims(0).Color)
        AssertVertices(prims(0), 0, 10, 10, 10)
        Assert.Equal({0.0F, 0, 1, 1}, prims(1).Color)
        Assert.Equal(Gl.GL_FILL, prims(1).PolygonMode)
        ' Under GL_TRIANGLES six vertices are two triangles.
        Assert.Equal(6, prims(1).Vertices.Count)
        ' The nested line (0,0)-(1,0): scaled by 2, turned 90 degrees, moved to (20,5).
        AssertVertices(prims(3), 20, 5, 20, 7)
        ' Drawing the block must leave ColorDrawing switched off, as the constructor set it.
        Assert.False(ActiveDocHost.ColorDrawing)

        ' Boxes: line (0,10)-(10,10), square (0,0)-(4,4), insert the point (20,5); Origin (10,0).
        copy.bboxupdate()
        ' The smallest corner over all children is (0,0); taking away Origin (10,0) gives (-10,0),
        ' and the size is the largest corner (20,10) minus (0,0).
        Assert.Equal(New Vector(-10, 0), copy.BBox1)
        Assert.Equal(New Vector(20, 10), copy.BBoxGen)
    End Sub

    <Fact>
    Public Sub Clone_SharesNoChildWithItsSource()
        Dim src As New Block
        Dim mt = Own(New Mtext With {.UnformattedText = "AB"})
        mt.RegenTextData()
        src.AddEntity(Square(4, New AciColor(5), True), New Vector)
        src.AddEntity(mt, New Vector)

        Dim copy As Block = src.Clone()
        For i As Integer = 0 To 1
            ' Each clone slot holds a new handle to a new child object, and that child's own
            ' Handle field matches the slot, so no child is shared between source and copy.
            Assert.NotEqual(src.Objects(i), copy.Objects(i))
            Assert.NotSame(Child(src, i), Child(copy, i))
            Assert.Equal(copy.Objects(i), Child(copy, i).Handle)
        Next
        CType(Child(copy, 0), PolyLineObj).Points(0).Location = New Vector(9, 9)
        Dim mtCopy = CType(Child(copy, 1), Mtext)
        mtCopy.UnformattedText = "ABCD"
        mtCopy.RegenTextData()

        ' Changing the copy's first vertex and text leaves the source polyline at (0,0) and the
        ' source text box at the width its two letters gave.
        Assert.Equal(New Vector(0, 0), CType(Child(src, 0), PolyLineObj).Points(0).Location)
        mt.BBoxupdate()
        Assert.Equal(2.0F, mt.BOundingBox.Width)
    End Sub

    <Fact>
    Public Sub Bboxupdate_GivesCornerRelativeToOrigin_MinimumSize_AndLeavesTextsOut()
        ' An entity box at (10,5) sized 4x2 with Origin (10,0) gives corners (0,5) and (4,7), also
        ' when the box is given with a negative width; texts do not count.
        For Each box In {New RectangleF(10, 5, 4, 2), New RectangleF(14, 5, -4, 2)}
            ' The negative-width box (14,5,-4,2) spans x 10 to 14, the same as the first box, so
            ' both pass through to the same corner.
            Dim b As New Block With {.Origin = New Vector(10, 0)}
            b.AddEntity(Own(New Entity With {.BOundingBox = box}), New Vector)
            b.AddEntity(Own(New TextObj With {.BOundingBox = New RectangleF(100, 100, 5, 5)}), New Vector)
            b.bboxupdate()
            Assert.Equal(New Vector(0, 5), b.BBox1)
            Assert.Equal(New Vector(4, 2), b.BBoxGen)
        Next

        ' A straight line still gets a size of 0.01 across; an empty block is left as it is.
        Dim flat As New Block
        flat.AddEntity(Own(New Entity With {.BOundingBox = New RectangleF(0, 3, 6, 0)}), New Vector)
        flat.bboxupdate()
        ' Only a zero side is raised to 0.01; the width of 6 is kept as it is, not padded.
        Assert.Equal(New Vector(6, 0.01), flat.BBoxGen)
        ' With no children the update changes nothing: BBox1 keeps the value set here and BBoxGen
        ' stays at its default of zero.
        Dim empty As New Block With {.BBox1 = New Vector(1, 2)}
        empty.bboxupdate()
        Assert.Equal(New Vector(1, 2), empty.BBox1)
        Assert.Equal(New Vector(0, 0), empty.BBoxGen)
    End Sub

    <Fact>
    Public Sub Print_FillsFilledPolylinesWithThePenColourForGood()
        Dim blue As New AciColor(5)
        Dim filled = Square(4, blue, True)
        Dim outline = Square(4, blue, False, 10)
        Dim b As New Block
        b.AddEntity(filled, New Vector)
        b.AddEntity(outline, New Vector)

        ' At scale 2 the filled square covers x 0 to 8 and the open square x 20 to 28 on the
        ' 40-pixel bitmap; pixel 24 lies inside the open square's outline.
        Using bmp As New Bitmap(40, 20), g As Graphics = Graphics.FromImage(bmp), pen As New Pen(Color.Red)
            g.Clear(Color.White)
            b.Print(g, pen, New Vector(0, 0), New Vector(2, 2))
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(4, 4).ToArgb())
            ' The open square is outlined in the pen colour, not filled.
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(20, 4).ToArgb())
            Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(24, 4).ToArgb())
        End Using

        ' The pen colour stays the fill colour: the block now fills it red on screen too.
        b.drawalt()
        ' After Print the filled polyline's fill colour is the pen's red, not its own blue, while
        ' the open square keeps its blue fill colour object.
        Assert.Equal({1.0F, 0, 0, 1}, Gl.Primitives.Single(Function(p) p.Mode = Gl.GL_TRIANGLES).Color)
        Assert.Same(blue, outline._Fillcolor)
    End Sub

    <Fact>
    Public Sub Drawalt_DrawsInstalledImagesTintedAndPlainTexts_AndSkipsMissingImagesAndAttributeTexts()
        ' Only "map" is installed, so the second image named "other" draws nothing; mapcoloralpha
        ' 0.5 becomes the tint's alpha.
        CType(ActiveDocHost.ActiveDoc1, HostDocument).InstalledImages("map") = New InstalledImageStructure With {.MapImage = True, .ID = 7}
        ActiveDocHost.mapcoloralpha = 0.5
        Dim corners = {New Vector(0, 0), New Vector(1, 0), New Vector(1, 1), New Vector(0, 1)}
        Dim img As New Images(0, New Vector(5, 0), corners, corners, layer, 2, "map", Nothing, Nothing, LineWeight.ByLayer) With {._Rotation = 90, .ImageScaley = 3}
        Dim b As New Block
        b.AddEntity(img, New Vector)
        b.AddEntity(New Images(0, New Vector(5, 0), corners, corners, layer, 2, "other", Nothing, Nothing, LineWeight.ByLayer), New Vector)
        b.AddEntity(Own(New TextObj With {.textStr = "X", .AttributeName = "TAG"}), New Vector)
        b.AddEntity(Own(New TextObj With {.textStr = "Y", .Origin = New Vector(100, 0)}), New Vector)

        b.drawalt()
        ' The plain text's glyph outlines follow the image; the attribute text draws nothing.
        Dim glyphs = Gl.Primitives.Skip(1).ToList()
        Assert.NotEmpty(glyphs)
        Assert.All(glyphs, Sub(g) Assert.True(g.Mode = Gl.GL_LINE_LOOP AndAlso g.Vertices.Min(Function(v) v(0)) > 99))
        Dim p = Gl.Primitives(0)
        Assert.Equal(Gl.GL_POLYGON, p.Mode)
        Assert.Equal({1.0F, 1, 1, 0.5F}, p.Color)
        ' Turned 90 degrees about (0,0), then moved to the image origin (5,0).
        AssertVertices(p, 5, 0, 5, 1, 4, 1, 4, 0)
        ' The v coordinate reaches 3, following ImageScaley.
        Assert.Equal({New Single() {0, 0}, New Single() {2, 0}, New Single() {2, 3}, New Single() {0, 3}}, p.TexCoords)
    End Sub
End Class
