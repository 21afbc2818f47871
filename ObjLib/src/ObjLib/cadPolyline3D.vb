' Wraps an ACadSharp Polyline3D for the drawing list and moves, bounds and draws it in the XY
' plane; Z is never used. Draw takes one of two paths. A linetype without segments gives one GL
' line strip, with bulged spans drawn as arcs through DrawArc. Any patterned linetype draws each
' straight span with CadDraw.DrawLineType and ignores bulges.
Imports Tao.OpenGl
Imports ACadSharp
Imports ACadSharp.Entities
Imports CSMath

Namespace ObjLib
Public Class cadPolyline3D
    Inherits cadEntity
    Public Ent As Entities.Polyline3D

    Public Sub New()
    End Sub

    Public Sub New(ByVal acadent As Entities.Polyline3D)
        Ent = acadent


        DwgShowClass.EntList.Add(Me)
        Entsharp = acadent
    End Sub

    Public Overrides Sub MoveEnd(dx As Double, dy As Double)


        ' dx and dy are ignored; every vertex shifts by the shared CadDraw.MoveOffset.
        For Each v As Vertex3D In Ent.Vertices


            v.Location += CadDraw.MoveOffset
        Next

    End Sub
    Public Overrides Sub CalcBoundingBox()

        ' These are sentinels of ±1e11. An empty vertex list leaves them in place, which gives a
        ' negative width and height.
        Dim min As CSMath.XY = New CSMath.XY(100000000000.0, 100000000000.0)
        Dim max As CSMath.XY = New CSMath.XY(-100000000000.0, -100000000000.0)

        For Each v As Vertex3D In Ent.Vertices

            min = New CSMath.XY(Math.Min(v.Location.X, min.X), Math.Min(v.Location.Y, min.Y))
            max = New CSMath.XY(Math.Max(v.Location.X, max.X), Math.Max(v.Location.Y, max.Y))
        Next

        BBox.X = min.X
        BBox.Y = min.Y
        ' The 0.01 pad keeps a vertical, horizontal or single-vertex polyline from getting a
        ' zero-size box.
        BBox.Width = 0.01 + max.X - min.X
        BBox.Height = 0.01 + max.Y - min.Y

    End Sub
    Public Overrides Sub Draw(insert_mode As Boolean)

        Dim acPoly As Entities.Polyline3D = Ent
        If acPoly.LineType.Segments.Count = 0 Then
            Gl.glBegin(Gl.GL_LINE_STRIP)

            For ip As Integer = 0 To acPoly.Vertices.Count - 1

                Dim p = acPoly.Vertices.Item(ip)

                If p.Bulge = 0 Then
                    Gl.glVertex2f(p.Location.X, p.Location.Y)
                Else

                    ' A bulge describes the arc from this vertex to the next one. The last vertex
                    ' has a next one only when the polyline is closed, so on an open polyline a
                    ' bulged last vertex emits nothing.
                    If ip < acPoly.Vertices.Count - 1 Then
                        Dim pnext As Vertex3D = acPoly.Vertices.Item(ip + 1)

                        DrawArc(New CSMath.XY(p.Location.X, p.Location.Y), New CSMath.XY(pnext.Location.X, pnext.Location.Y), p.Bulge)

                    Else
                        If acPoly.IsClosed Then
                            Dim pnext = acPoly.Vertices.Item(0)

                            DrawArc(New CSMath.XY(p.Location.X, p.Location.Y), New CSMath.XY(pnext.Location.X, pnext.Location.Y), p.Bulge)
                        End If
                    End If
                End If
            Next

            If acPoly.IsClosed Then

                ' The closing span back to vertex 0 is added here only when it is straight; a
                ' bulged closing span was already drawn as an arc inside the loop.
                If acPoly.Vertices.Item(acPoly.Vertices.Count - 1).Bulge = 0 Then

                    Gl.glVertex2f(acPoly.Vertices.Item(0).Location.X, acPoly.Vertices.Item(0).Location.Y)
                End If

            End If


            Gl.glEnd()

        Else
            For ip As Integer = 0 To acPoly.Vertices.Count - 2

                Dim p = acPoly.Vertices.Item(ip)
                Dim pnext = acPoly.Vertices.Item(ip + 1)


                CadDraw.DrawLineType(New Vector(p.Location.X, p.Location.Y, 0.0), New Vector(pnext.Location.X, pnext.Location.Y, 0.0), acPoly.LineType, acPoly.LineTypeScale)



            Next

            If acPoly.IsClosed Then

                Dim p = acPoly.Vertices.Item(acPoly.Vertices.Count - 1)
                Dim pnext = acPoly.Vertices.Item(0)


                CadDraw.DrawLineType(New Vector(p.Location.X, p.Location.Y, 0.0), New Vector(pnext.Location.X, pnext.Location.Y, 0.0), acPoly.LineType, acPoly.LineTypeScale)


            End If


        End If


    End Sub
    Private Sub DrawArc(StartPoint As CSMath.XY, endPoint As CSMath.XY, bulge As Double)

        ' h is the arc's sagitta, half the chord times the bulge. For example, chord (0,0)-(2,0)
        ' with bulge 1 gives midpoint (1,0) and h 1.
        Dim centerPoint As CSMath.XY = (StartPoint + endPoint) / 2.0
        Dim h As Double = ((StartPoint - endPoint).GetLength() / 2.0) * bulge
        Dim Normal As New Vector(0.0, 0.0, 1.0)
        Dim dirver As CSMath.XY = (StartPoint - endPoint).Normalize()

        Dim XAxis As New Vector

        XAxis = XAxis.crossProduct(New Vector(dirver.X, dirver.Y, 0.0), Normal) * -1

        Dim p3 As New Vector

        ' The third point for DrawArc3Points is the midpoint moved h along XAxis, the negated
        ' cross product of the chord direction with +Z. A negative bulge puts it on the other side
        ' of the chord.
        p3.X = centerPoint.X + h * XAxis.X
        p3.Y = centerPoint.Y + h * XAxis.Y

        CadDraw.DrawArc3Points(New Vector(StartPoint.X, StartPoint.Y, 0.0), p3, New Vector(endPoint.X, endPoint.Y, 0.0))

    End Sub

End Class
End Namespace
