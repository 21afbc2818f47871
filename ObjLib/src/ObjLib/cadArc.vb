' Wraps an ACadSharp arc so the viewer can box, move and draw it: the constructor registers the
' wrapper in DwgShowClass.EntList, and Draw samples the arc into an OpenGL line strip.
Imports ACadSharp.Entities
Imports CSMath
Imports Tao.OpenGl

Namespace ObjLib
Public Class cadArc
	Inherits cadEntity
	'
	Public Ent As Arc
	'
	Public Sub New()
		MyBase.New
	End Sub
	Public Sub New(ByVal acadent As Arc)
		MyBase.New
		Ent = acadent	' arc
		DwgShowClass.EntList.Add(Me)
		Entsharp = acadent
	End Sub
	Public Overrides Sub CalcBoundingBox()
		' The box is the square of the full circle, not only the swept part.
		BBox.X = Ent.Center.X - Ent.Radius
		BBox.Y = Ent.Center.Y - Ent.Radius
		BBox.Width = Ent.Radius * 2
		BBox.Height = Ent.Radius * 2
	End Sub
	Public Overrides Sub MoveEnd(dx As Double, dy As Double)
		Ent.Center += CadDraw.MoveOffset
	End Sub
	Public Overrides Sub Draw(ByVal insert_mode As Boolean)
		With Ent
			If .StartAngle >= 360 Then
				.StartAngle = 2 * Math.PI
			End If
			If .EndAngle >= 360 Then
				.EndAngle = 2 * Math.PI
			End If
			' A start past the end is reached through zero: start 5 and end 1 become end 1 + 2π.
			If .StartAngle > .EndAngle Then
				.EndAngle += 2 * Math.PI
			End If
			Gl.glBegin(Gl.GL_LINE_STRIP)
			Dim step_alfa As Double = 0.15707963267948966
			' The loop stops one step short, and the end point is added after it, so the strip
			' always ends exactly on EndAngle.
			For ArcAngle As Double = .StartAngle To .EndAngle - step_alfa Step step_alfa
				Gl.glVertex2f(.Center.X + .Radius * Math.Cos(ArcAngle), .Center.Y + .Radius * Math.Sin(ArcAngle))
			Next

			Gl.glVertex2f((.Center.X + .Radius * Math.Cos(.EndAngle)), (.Center.Y + .Radius * Math.Sin(.EndAngle)))

			Gl.glEnd()
		End With
	End Sub
End Class
End Namespace
