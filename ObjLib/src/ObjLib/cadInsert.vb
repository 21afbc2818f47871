' Wraps an ACadSharp insert, which places a block, and draws the block's entities through the
' shared drawers in CadDraw. Draw builds the placement transform and then calls the display list
' glid, or drawalt when glid is zero. MoveEnd shifts InsertPoint by CadDraw.MoveOffset and
' recompiles that list from drawalt. drawalt sets each entity's colour and dispatches it by type,
' and nested inserts recurse through CadDraw.InsertEntity.
Imports ACadSharp.Entities
Imports CSMath
Imports Tao.OpenGl

Namespace ObjLib
Public Class cadInsert
	Inherits cadEntity
	'
	Public Ent As Insert
	'
	Public glid As Integer
	'
	Public Sub New()
		MyBase.New
	End Sub
	Public Sub New(ByVal acadent As Insert)
		MyBase.New
		Ent = acadent	' block
		DwgShowClass.EntList.Add(Me)
		Entsharp = acadent
		glid = ActiveDocHost.GetGlID()
	End Sub
	Public Overrides Sub MoveEnd(dx As Double, dy As Double)
		Ent.InsertPoint += CadDraw.MoveOffset
		Gl.glDeleteLists(glid, 1)
		Gl.glNewList(glid, Gl.GL_COMPILE)
		Gl.glPushMatrix()
		drawalt()
		Gl.glPopMatrix()
		Gl.glEndList()

	End Sub
	Public Overrides Sub CalcBoundingBox()
		BBox.X = Ent.InsertPoint.X
		BBox.Y = Ent.InsertPoint.Y


		' Extreme start corners that the first entity's points replace. Entity types without a
		' Case here, such as hatch or solid, add nothing to the box.
		Dim p_bottomleft As XY = New XY(+1000000000, +1000000000)
		Dim p_topright As XY = New XY(-1000000000, -1000000000)
		' calculate BBox
		For Each AEnt In Ent.Block.Entities
			Select Case AEnt.ObjectType

				Case ACadSharp.ObjectType.LINE
					Dim ml As ACadSharp.Entities.Line = AEnt
					Dim v1 = ml.StartPoint
					Dim v2 = ml.EndPoint
					p_bottomleft = New XY(Math.Min(v1.X, p_bottomleft.X), Math.Min(v1.Y, p_bottomleft.Y))
					p_bottomleft = New XY(Math.Min(v2.X, p_bottomleft.X), Math.Min(v2.Y, p_bottomleft.Y))
					p_topright = New XY(Math.Max(v1.X, p_topright.X), Math.Max(v1.Y, p_topright.Y))
					p_topright = New XY(Math.Max(v2.X, p_topright.X), Math.Max(v2.Y, p_topright.Y))
				Case ACadSharp.ObjectType.LWPOLYLINE
					' polyline
					Dim ml As ACadSharp.Entities.LwPolyline = AEnt
					For Each v In ml.Vertices
						p_bottomleft = New XY(Math.Min(v.Location.X, p_bottomleft.X), Math.Min(v.Location.Y, p_bottomleft.Y))
						p_topright = New XY(Math.Max(v.Location.X, p_topright.X), Math.Max(v.Location.Y, p_topright.Y))
					Next
				Case ACadSharp.ObjectType.POLYLINE_3D
					' polyline
					Dim ml As ACadSharp.Entities.Polyline3D = AEnt
					For Each v In ml.Vertices
						p_bottomleft = New XY(Math.Min(v.Location.X, p_bottomleft.X), Math.Min(v.Location.Y, p_bottomleft.Y))
						p_topright = New XY(Math.Max(v.Location.X, p_topright.X), Math.Max(v.Location.Y, p_topright.Y))
					Next
				Case ACadSharp.ObjectType.CIRCLE
					Dim cc As Circle = AEnt
					' A circle counts through its four axis points, which give its exact extent.
					Dim v1 = cc.Center + New XYZ(cc.Radius, 0, 0)
					Dim v2 = cc.Center + New XYZ(-cc.Radius, 0, 0)
					p_bottomleft = New XY(Math.Min(v2.X, p_bottomleft.X), Math.Min(v2.Y, p_bottomleft.Y))
					p_topright = New XY(Math.Max(v1.X, p_topright.X), Math.Max(v1.Y, p_topright.Y))
					v1 = cc.Center + New XYZ(0, cc.Radius, 0)
					v2 = cc.Center + New XYZ(0, -cc.Radius, 0)
					p_bottomleft = New XY(Math.Min(v2.X, p_bottomleft.X), Math.Min(v2.Y, p_bottomleft.Y))
					p_topright = New XY(Math.Max(v1.X, p_topright.X), Math.Max(v1.Y, p_topright.Y))
				Case ACadSharp.ObjectType.ARC
					Dim cc As Arc = AEnt
					' An arc counts as its full circle, so the box can be larger than the swept
					' part.
					Dim v1 = cc.Center + New XYZ(cc.Radius, 0, 0)
					Dim v2 = cc.Center + New XYZ(-cc.Radius, 0, 0)
					p_bottomleft = New XY(Math.Min(v2.X, p_bottomleft.X), Math.Min(v2.Y, p_bottomleft.Y))
					p_topright = New XY(Math.Max(v1.X, p_topright.X), Math.Max(v1.Y, p_topright.Y))
					v1 = cc.Center + New XYZ(0, cc.Radius, 0)
					v2 = cc.Center + New XYZ(0, -cc.Radius, 0)
					p_bottomleft = New XY(Math.Min(v2.X, p_bottomleft.X), Math.Min(v2.Y, p_bottomleft.Y))
					p_topright = New XY(Math.Max(v1.X, p_topright.X), Math.Max(v1.Y, p_topright.Y))
				Case ACadSharp.ObjectType.TEXT
					Dim cc As TextEntity = AEnt
					' Text, MText, points and nested inserts add only their insertion point; their
					' own size is not included.
					Dim v1 = cc.InsertPoint
					p_bottomleft = New XY(Math.Min(v1.X, p_bottomleft.X), Math.Min(v1.Y, p_bottomleft.Y))
					p_topright = New XY(Math.Max(v1.X, p_topright.X), Math.Max(v1.Y, p_topright.Y))
				Case ACadSharp.ObjectType.MTEXT
					Dim cc As ACadSharp.Entities.MText = AEnt
					Dim v1 = cc.InsertPoint
					p_bottomleft = New XY(Math.Min(v1.X, p_bottomleft.X), Math.Min(v1.Y, p_bottomleft.Y))
					p_topright = New XY(Math.Max(v1.X, p_topright.X), Math.Max(v1.Y, p_topright.Y))
				Case ACadSharp.ObjectType.POINT
					Dim cc As ACadSharp.Entities.Point = AEnt
					Dim v1 = cc.Location
					p_bottomleft = New XY(Math.Min(v1.X, p_bottomleft.X), Math.Min(v1.Y, p_bottomleft.Y))
					p_topright = New XY(Math.Max(v1.X, p_topright.X), Math.Max(v1.Y, p_topright.Y))
				Case ACadSharp.ObjectType.INSERT
					Dim cc As Insert = AEnt
					Dim v1 = cc.InsertPoint
					p_bottomleft = New XY(Math.Min(v1.X, p_bottomleft.X), Math.Min(v1.Y, p_bottomleft.Y))
					p_topright = New XY(Math.Max(v1.X, p_topright.X), Math.Max(v1.Y, p_topright.Y))
			End Select

		Next
		' Size scales with the magnitude of each factor; the sign is handled below.
		BBox.Width = (p_topright.X - p_bottomleft.X) * Math.Abs(Ent.XScale)
		BBox.Height = (p_topright.Y - p_bottomleft.Y) * Math.Abs(Ent.YScale)
		' Rotation and BasePoint do not enter the box. InsertPoint.X 10, block min X 2 and XScale
		' 3 give BBox.X 16.
		BBox.X = Ent.InsertPoint.X +  p_bottomleft.X * Ent.XScale
		BBox.Y = Ent.InsertPoint.Y +  p_bottomleft.Y * Ent.YScale
		'
		If Ent.XScale  < 0 Then
			BBox.X -=  BBox.Width
		End If
		If Ent.YScale  < 0 Then
			BBox.Y -=  BBox.Height
		End If
		'
		If BBox.Width = 0 Then BBox.Width = 4
		If BBox.Height = 0 Then BBox.Height = 4

	End Sub
	Public Overrides Sub Draw(insert_mode As Boolean)
		' The calls below act on vertices in reverse order: a block point has BasePoint
		' subtracted, is scaled, is rotated (Rotation is in radians and converted to degrees), and
		' is moved to InsertPoint. With XScale 2 and Rotation π/2, a point 1 unit right of
		' BasePoint ends up 2 units above InsertPoint. Push and pop keep this transform from
		' reaching later entities.
		Gl.glPushMatrix()
		'set adjustment point..................................................
		With Ent
			' offset...........................................................
			Gl.glTranslatef(.InsertPoint.X, .InsertPoint.Y, 0)
			' set rotation.....................................................
			Gl.glRotatef(.Rotation * 180 / Math.PI, 0, 0, 1)
			' scale............................................................
			Gl.glScalef(.XScale, .YScale, 0)
			' offset back to center............................................
			Gl.glTranslatef(-.Block.BlockEntity.BasePoint.X, -.Block.BlockEntity.BasePoint.Y, 0)
		End With

		' A nonzero glid counts as True and calls the compiled list.
		If glid Then
			Gl.glCallList(glid)
		Else
			drawalt()
		End If
		Gl.glPopMatrix()
	End Sub
	Public Sub drawalt()
		' InInsert and InsertBase are set while the block contents are drawn, and InInsert is
		' cleared at the end.
		CadDraw.InInsert = True
		CadDraw.InsertBase = Ent.InsertPoint

		With Ent
			For Each AEnt In .Block.Entities
				' Colour indexes 0 and 256 (ByBlock and ByLayer in the DXF scheme) both take the
				' layer's colour; byte values are divided by 255 to fit the 0 to 1 range of
				' glColor3f.
				Select Case AEnt.Color.Index
					Case 0, 256
						Gl.glColor3f(AEnt.Layer.Color.R / 255, AEnt.Layer.Color.G / 255, AEnt.Layer.Color.B / 255)
					Case Else
						Gl.glColor3f(AEnt.Color.R / 255, AEnt.Color.G / 255, AEnt.Color.B / 255)
				End Select
				Select Case AEnt.ObjectType

					Case ACadSharp.ObjectType.LINE
						' The drawers in CadDraw are shared. Each is pointed at the current
						' entity before Draw, so a drawer holds the last entity set.
						CadDraw.LineEntity.Ent = AEnt
						CadDraw.LineEntity.Draw(False)
					Case ACadSharp.ObjectType.LWPOLYLINE
						' polyline
						CadDraw.LwPolylineEntity.Ent = AEnt
						CadDraw.LwPolylineEntity.Draw(False)
					Case ACadSharp.ObjectType.POLYLINE_3D
						' polyline
						CadDraw.Polyline3DEntity.Ent = AEnt
						CadDraw.Polyline3DEntity.Draw(False)
					Case ACadSharp.ObjectType.POINT
						CadDraw.PointEntity.Ent = AEnt
						CadDraw.PointEntity.Draw(False)
					Case ACadSharp.ObjectType.CIRCLE
						CadDraw.CircleEntity.Ent = AEnt
						CadDraw.CircleEntity.Draw(False)
					Case ACadSharp.ObjectType.ARC
						CadDraw.ArcEntity.Ent = AEnt
						CadDraw.ArcEntity.Draw(False)
					Case ACadSharp.ObjectType.TEXT
						CadDraw.TextEntity.Ent = AEnt
						CadDraw.TextEntity.Draw(False)

					Case ACadSharp.ObjectType.MTEXT
						CadDraw.MTextEntity.Ent = AEnt
						CadDraw.MTextEntity.Draw(False)
					Case ACadSharp.ObjectType.HATCH
						CadDraw.HatchEntity.Ent = AEnt
						' Hatch, solid and nested insert drawing is wrapped in push and pop, so
						' matrix changes made inside stay local.
						Gl.glPushMatrix()
						CadDraw.HatchEntity.Draw(False)
						Gl.glPopMatrix()

					Case ACadSharp.ObjectType.SOLID
						CadDraw.SolidEntity.Ent = AEnt
						Gl.glPushMatrix()
						CadDraw.SolidEntity.Draw(False)
						Gl.glPopMatrix()

					Case ACadSharp.ObjectType.INSERT

						Gl.glPushMatrix()
						CadDraw.InsertEntity.Ent = AEnt
						' The nested insert multiplies its own placement onto the current one, so
						' its block lands inside this block's frame; recursion depth follows the
						' block nesting.
						CadDraw.InsertEntity.Draw(True)
						Gl.glPopMatrix()

				End Select
			Next
		End With
		CadDraw.InInsert = False
	End Sub
End Class
End Namespace
