' Wraps an ACadSharp circle for display. Draw approximates it by equal chords and sends them
' either as one solid line strip or, when the linetype has a dash pattern, chord by chord to
' CadDraw.DrawLineType.
Imports ACadSharp.Entities
Imports CSMath
Imports Tao.OpenGl

Namespace ObjLib
Public Class cadCircle
	Inherits cadEntity
	'
	Public Ent As Circle
	'
	Public Sub New()
		MyBase.New
	End Sub
	Public Sub New(ByVal acadent As Circle)
		MyBase.New
		Ent = acadent	' circle
		DwgShowClass.EntList.Add(Me)
		Entsharp = acadent
	End Sub
	''' <summary>
	''' dx and dy are not used. The shift always comes from CadDraw.MoveOffset.
	''' </summary>
	Public Overrides Sub MoveEnd(dx As Double, dy As Double)
		Ent.Center += CadDraw.MoveOffset
	End Sub
	Public Overrides Sub CalcBoundingBox()
		BBox.X = Ent.Center.X - Ent.Radius
		BBox.Y = Ent.Center.Y - Ent.Radius
		BBox.Width = Ent.Radius * 2
		BBox.Height = Ent.Radius * 2
	End Sub
	Public Overrides Sub Draw(ByVal insert_mode As Boolean)
		With Ent
			Dim step_alfa As Double
			' A linetype with no segments has no pattern, so the plain strip is used.
			If .LineType.Segments.Count = 0 Then
			' solid line........................................................
				Gl.glBegin(Gl.GL_LINE_STRIP)
				step_alfa = 0.15707963267948966
				For alfa As Double = 0 To 2 * Math.PI Step step_alfa
					Gl.glVertex2f(.Center.X + .Radius * Math.Cos(alfa), .Center.Y + .Radius * Math.Sin(alfa))
				Next
				Gl.glEnd()
			Else
			' Dashed line (linetype)............................................
				step_alfa = 0.241660973353061
				' The dashed branch uses a coarser step, and each chord p1-p2 gets its own copy of
				' the pattern.
				For alfa As Double = 0 To 2 * Math.PI Step step_alfa
					Dim p1 As New Vector(.Center.X + .Radius * Math.Cos(alfa), .Center.Y + .Radius * Math.Sin(alfa), 0)
					Dim p2 As New Vector(.Center.X + .Radius * Math.Cos(alfa + step_alfa), .Center.Y + .Radius * Math.Sin(alfa + step_alfa), 0)
					' All chords have the same length, so this test gives the same answer on every
					' pass and is settled on the first one. When one scaled pattern repeat is
					' longer than a chord, the dashes cannot fit, and the whole circle is drawn
					' solid before the method returns.
					If .LineType.PatternLength * .LineTypeScale > (p1 - p2).Lenght Then
						' draw solid
						Dim _step_alfa As Double = 0.15707963267948966
						Gl.glBegin(Gl.GL_LINE_STRIP)
						For _alfa As Double = 0 To 2 * Math.PI Step _step_alfa
							Gl.glVertex2f(.Center.X + .Radius * Math.Cos(_alfa), .Center.Y + .Radius * Math.Sin(_alfa))
						Next
						Gl.glEnd()
						Exit Sub
					End If
					CadDraw.DrawLineType(p1, p2, .LineType, .LineTypeScale)
				Next
			End If
		End With
	End Sub
End Class
End Namespace
