' Wraps an ACadSharp hatch and draws its boundary paths as filled triangles. Each path becomes a
' vertex list made of polyline vertices, line end points and sampled arcs, and shrafirnew splits
' that list by ear clipping and fills it. MoveEnd shifts the edges by CadDraw.MoveOffset and
' compiles drawalt's output into the OpenGL display list glid. Draw calls that list, or calls
' drawalt directly when glid is zero.
Imports ACadSharp.Entities
Imports CSMath
Imports Tao.OpenGl

Namespace ObjLib
Public Class cadHatch
	Inherits cadEntity
	'
	Public Ent As Hatch
	''' <summary>
	''' Display list id from ActiveDocHost.GetGlID; when it is zero, Draw renders through drawalt
	''' instead of calling a list.
	''' </summary>
	Public glid As Integer
	Public Sub New()
		MyBase.New()
	End Sub
	Public Sub New(ByVal acadent As Hatch)
		MyBase.New
		Ent = acadent	' Hatch
		DwgShowClass.EntList.Add(Me)
		Entsharp = acadent
		glid = ActiveDocHost.GetGlID()
	End Sub
	Public Overrides Sub MoveEnd(dx As Double, dy As Double)

		Dim MoveXY As XY
		MoveXY = New XY(CadDraw.MoveOffset.X, CadDraw.MoveOffset.Y)
		' Every boundary is shifted by CadDraw.MoveOffset; dx and dy are not used.
		For Each Path As Hatch.BoundaryPath In Ent.Paths
			If Path.IsPolyline Then
				' polyline
				For Each polyline As Hatch.BoundaryPath.Polyline In Path.Edges
					For i As Integer = 0 To polyline.Vertices.Count - 1
						Dim v = polyline.Vertices(i)
						v.X += MoveXY.X
						v.Y += MoveXY.Y
						polyline.Vertices(i) = v
					Next
				Next
			Else
				' Line and circular-arc edges are replaced by shifted copies; edges of any other
				' type fall through the Select and keep their position.
				For i As Integer = 0 To Path.Edges.Count - 1
					Dim edge = Path.Edges(i)
					Select Case edge.Type
						Case Hatch.BoundaryPath.EdgeType.Line
							Dim edgel As Hatch.BoundaryPath.Line = Path.Edges(i)
							Dim l1 As Hatch.BoundaryPath.Line = New Hatch.BoundaryPath.Line
							l1.Start = edgel.Start + MoveXY
							l1.End = edgel.End + MoveXY
							Path.Edges(i) = l1
						Case Hatch.BoundaryPath.EdgeType.CircularArc
							Dim edgea As Hatch.BoundaryPath.Arc = Path.Edges(i)
							Dim a1 As New Hatch.BoundaryPath.Arc
							a1.Center = edgea.Center + MoveXY
							a1.Radius = edgea.Radius
							a1.StartAngle = edgea.StartAngle
							a1.EndAngle = edgea.EndAngle
							a1.CounterClockWise = edgea.CounterClockWise
							Path.Edges(i) = a1
					End Select

				Next
			End If
		Next

		' The list holds absolute coordinates, so it is deleted and compiled again from drawalt
		' after the shift; otherwise Draw would keep showing the old place.
		Gl.glDeleteLists(glid, 1)
		Gl.glNewList(glid, Gl.GL_COMPILE)
		Gl.glPushMatrix()
		drawalt()
		Gl.glPopMatrix()
		Gl.glEndList()
	End Sub
	Public Overrides Sub CalcBoundingBox()
		' calculate BBox
		Dim p_bottomleft As XY = New XY(100000000000, 100000000000)
		Dim p_topright As XY = New XY(-100000000000, -100000000000)

		For Each Path As Hatch.BoundaryPath In Ent.Paths
			Dim bbb = Path.GetBoundingBox
			p_bottomleft = New XY(Math.Min(bbb.Min.X, p_bottomleft.X), Math.Min(bbb.Min.Y, p_bottomleft.Y))
			p_topright = New XY(Math.Max(bbb.Max.X, p_topright.X), Math.Max(bbb.Max.Y, p_topright.Y))
		Next
		BBox.X = p_bottomleft.X
		BBox.Y = p_bottomleft.Y
		' The 0.01 margin keeps a boundary that is a single line or point from giving a zero-size
		' box.
		BBox.Width = 0.01 + p_topright.X - p_bottomleft.X
		BBox.Height = 0.01 + p_topright.Y - p_bottomleft.Y
	End Sub
	Public Overrides Sub Draw(ByVal insert_mode As Boolean)
		' Fill mode is switched on only around the hatch and set back to line mode afterwards.
		Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
		If glid <> 0 Then
			Gl.glCallList(glid)
		Else
			drawalt()
		End If
		Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_LINE)
	End Sub
	Public Sub drawalt()
		With Ent
			For Each Path As Hatch.BoundaryPath In Ent.Paths
				If Path.IsPolyline Then
					Dim verts As New List(Of Vector)
					' polyline
					For Each polyline As Hatch.BoundaryPath.Polyline In Path.Edges
						For Each v In polyline.Vertices
							verts.Add(New Vector(v.X, v.Y, 0))
						Next
						' A closed polyline repeats its first vertex at the end of the list.
						If polyline.IsClosed Then
							Dim v0 = polyline.Vertices(0)
							verts.Add(New Vector(v0.X, v0.Y, 0))
						End If
					Next
					' Only predefined patterns are filled; other pattern types build the list and
					' draw nothing.
					If Ent.PatternType = HatchPatternType.Predefined Then
						shrafirnew(verts)
					End If
					verts = Nothing
				Else
					Dim verts1 As New List(Of Vector)
					For i As Integer = 0 To Path.Edges.Count - 1
						Dim edge = Path.Edges(i)
						Select Case edge.Type
							Case Hatch.BoundaryPath.EdgeType.Line
								Dim edgel As Hatch.BoundaryPath.Line = Path.Edges(i)
								' Both ends of each line edge are added, so a corner shared by two
								' edges appears twice in a row.
								verts1.Add(New Vector(edgel.Start.X, edgel.Start.Y, 0))
								verts1.Add(New Vector(edgel.End.X, edgel.End.Y, 0))
							Case Hatch.BoundaryPath.EdgeType.CircularArc
								Dim edgea As Hatch.BoundaryPath.Arc = Path.Edges(i)
								' Arcs are sampled every 0.1 rad. EndAngle itself is added only
								' when it falls on a step. An EndAngle below StartAngle is reached
								' through zero. A clockwise arc's angles are stored mirrored, so it
								' runs from -StartAngle down to -EndAngle.
								Dim endAngle As Double = edgea.EndAngle
								If endAngle < edgea.StartAngle Then endAngle += 2 * Math.PI
								Dim sense As Integer = If(edgea.CounterClockWise, 1, -1)
								For al As Double = edgea.StartAngle To endAngle Step 0.1
									verts1.Add(New Vector(edgea.Center.X + edgea.Radius * Math.Cos(sense * al), edgea.Center.Y + edgea.Radius * Math.Sin(sense * al), 0))
								Next
						End Select

					Next
					If Ent.PatternType = HatchPatternType.Predefined Then
						shrafirnew(verts1)
					End If
					verts1 = Nothing
				End If
			Next
		End With
	End Sub
	''' <summary>
	''' Wraps the points as region 1 of a reginfo and triangulates them; the triangle indices P1 to
	''' P3 refer back to positions in buff.
	''' </summary>
	Private Sub shrafirnew(ByVal buff As List(Of Vector))
		Dim listt1 As New Collection
		Dim ri As New reginfo
		ri.SegmentPtler = buff.ToArray
		ri.RegionNo = 1
		listt1.Add(ri)
		Dim res As List(Of TriangleEski) = TriangulateEarClipping.Triangulate(listt1)
		' A Nothing result draws nothing for this path.
		If res IsNot Nothing Then
			Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_FILL)
			Gl.glBegin(Gl.GL_TRIANGLES)
			For Each t In res
				' vertex 1
				Gl.glVertex2f(buff.Item(t.P1).X, buff.Item(t.P1).Y)
				' vertex 2
				Gl.glVertex2f(buff.Item(t.P2).X, buff.Item(t.P2).Y)
				' vertex3
				Gl.glVertex2f(buff.Item(t.P3).X, buff.Item(t.P3).Y)
				' Each triangle is sent a second time with reversed winding, so one of the two
				' copies faces front whichever way the boundary runs.
				Gl.glVertex2f(buff.Item(t.P3).X, buff.Item(t.P3).Y)
				Gl.glVertex2f(buff.Item(t.P2).X, buff.Item(t.P2).Y)
				Gl.glVertex2f(buff.Item(t.P1).X, buff.Item(t.P1).Y)
			Next
			Gl.glEnd()
			Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_LINE)
		End If
	End Sub

End Class
End Namespace
