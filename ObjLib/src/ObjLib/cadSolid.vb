' Wraps an ACadSharp solid so the drawing code can move it, measure its bounds and paint it filled
' with OpenGL. Building one from a solid stores the entity in both Ent and Entsharp and registers
' the wrapper in DwgShowClass.EntList. Draw either replays a prebuilt display list or, when there
' is none, triangulates the four corners and sends the triangles directly.
Imports ACadSharp
Imports Tao.OpenGl
Namespace ObjLib
Public Class cadSolid : Inherits cadEntity

    Public Ent As Entities.Solid
    ''' <summary>
    ''' Display list handle; zero means none exists, and Draw then draws the corners directly.
    ''' </summary>
    Public glid As Integer
    Sub New()
    End Sub
    Sub New(ByVal acadent As Entities.Solid)
        Ent = acadent
        DwgShowClass.EntList.Add(Me)
        Entsharp = acadent
    End Sub


    ''' <summary>
    ''' Shifts all four corners by the same planar offset read from CadDraw.MoveOffset; the offset's
    ''' Z is zero, so corner elevations stay unchanged.
    ''' </summary>
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double)
        Dim dpoint As New CSMath.XYZ(CadDraw.MoveOffset.X, CadDraw.MoveOffset.Y, 0)
        Ent.FirstCorner += dpoint
        Ent.SecondCorner += dpoint
        Ent.ThirdCorner += dpoint
        Ent.FourthCorner += dpoint
    End Sub


    Public Overrides Sub CalcBoundingBox()
        ' Starts from sentinels at plus and minus 1e11 so the first corner's coordinates replace
        ' them in the min and max steps.
        Dim a As New CSMath.XY(100000000000, 100000000000)
        Dim b As New CSMath.XY(-100000000000, -100000000000)
        a = New CSMath.XY(Math.Min(Ent.FirstCorner.X, a.X), Math.Min(Ent.FirstCorner.Y, a.Y))
        b = New CSMath.XY(Math.Max(Ent.FirstCorner.X, b.X), Math.Max(Ent.FirstCorner.Y, b.Y))
        a = New CSMath.XY(Math.Min(Ent.SecondCorner.X, a.X), Math.Min(Ent.SecondCorner.Y, a.Y))
        b = New CSMath.XY(Math.Max(Ent.SecondCorner.X, b.X), Math.Max(Ent.SecondCorner.Y, b.Y))
        a = New CSMath.XY(Math.Min(Ent.ThirdCorner.X, a.X), Math.Min(Ent.ThirdCorner.Y, a.Y))
        b = New CSMath.XY(Math.Max(Ent.ThirdCorner.X, b.X), Math.Max(Ent.ThirdCorner.Y, b.Y))
        a = New CSMath.XY(Math.Min(Ent.FourthCorner.X, a.X), Math.Min(Ent.FourthCorner.Y, a.Y))
        b = New CSMath.XY(Math.Max(Ent.FourthCorner.X, b.X), Math.Max(Ent.FourthCorner.Y, b.Y))
        BBox.X = a.X
        BBox.Y = a.Y
        ' The 0.01 padding keeps a flat solid from getting zero width or height; corners (0,0),
        ' (10,0), (0,5) and (10,5) give X 0, Y 0, Width 10.01 and Height 5.01.
        BBox.Width = 0.01 + b.X - a.X
        BBox.Height = 0.01 + b.Y - a.Y
    End Sub
    Public Overrides Sub Draw(ByVal insert_mode As Boolean)


        Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)

        If glid <> 0 Then
            Gl.glCallList(glid)
        Else
            drawalt()
        End If

        ' Puts both faces back into outline mode so entities drawn afterwards are not filled.
        Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_LINE)


    End Sub
    ''' <summary>
    ''' A solid's outline runs first, second, fourth, third corner; it is filled in triangles, so a
    ''' concave outline fills correctly too.
    ''' </summary>
    Public Sub drawalt()
        With Ent
            drawfilled(New List(Of Vector) From {New Vector(.FirstCorner.X, .FirstCorner.Y), New Vector(.SecondCorner.X, .SecondCorner.Y),
                                                 New Vector(.FourthCorner.X, .FourthCorner.Y), New Vector(.ThirdCorner.X, .ThirdCorner.Y)})
        End With
    End Sub
    Private Sub drawfilled(ByVal DrawPts As List(Of Vector))

        Dim RgnList As New Collection
        Dim Item As New reginfo
        Item.SegmentPtler = DrawPts.ToArray
        Item.RegionNo = 1
        RgnList.Add(Item)
        ' The triangles hold P1 to P3 as indices into DrawPts, so the point list must keep the
        ' order it was passed in.
        Dim Tris As List(Of TriangleEski) = TriangulateEarClipping.Triangulate(RgnList)

        If Tris Is Nothing = False Then

            Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
            Gl.glBegin(Gl.GL_TRIANGLES)

            For Each tri As TriangleEski In Tris

                ' Each triangle is sent twice, the second time with reversed winding, so one copy
                ' faces front whichever way the corners turn.
                Gl.glVertex2f(DrawPts(tri.P1).X, DrawPts(tri.P1).Y)
                Gl.glVertex2f(DrawPts(tri.P2).X, DrawPts(tri.P2).Y)
                Gl.glVertex2f(DrawPts(tri.P3).X, DrawPts(tri.P3).Y)
                Gl.glVertex2f(DrawPts(tri.P3).X, DrawPts(tri.P3).Y)
                Gl.glVertex2f(DrawPts(tri.P2).X, DrawPts(tri.P2).Y)
                Gl.glVertex2f(DrawPts(tri.P1).X, DrawPts(tri.P1).Y)

            Next

            Gl.glEnd()

            ' Only the front face is switched back here; Draw resets both faces after this
            ' returns.
            Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_LINE)

        End If

    End Sub


End Class
End Namespace
