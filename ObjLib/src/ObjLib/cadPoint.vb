Imports Tao.OpenGl
Imports ACadSharp
Imports ACadSharp.Entities
Namespace ObjLib
Public Class cadPoint
    Inherits cadEntity
    Public Ent As Entities.Point

    Public Sub New()
    End Sub

    Public Sub New(ByVal acadent As Entities.Point)
        Ent = acadent

        DwgShowClass.EntList.Add(Me)
        Entsharp = Ent
    End Sub

    Public Overrides Sub MoveEnd(dx As Double, dy As Double)

        Ent.Location += CadDraw.MoveOffset

    End Sub
    Public Overrides Sub CalcBoundingBox()


        ' A fixed 4-by-4 box centred on the point: location (10,5) gives X 8 and Y 3 at any zoom.
        BBox.X = Ent.Location.X - 2
        BBox.Y = Ent.Location.Y - 2
        BBox.Width = 4
        BBox.Height = 4

    End Sub
    Public Overrides Sub Draw(insert_mode As Boolean)
        Gl.glBegin(Gl.GL_POINTS)

        Gl.glVertex2f(Ent.Location.X, Ent.Location.Y)

        Gl.glEnd()

    End Sub


End Class
End Namespace
