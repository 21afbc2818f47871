' Loads a DWG drawing with ACadSharp into shared state, wraps each supported entity, compiles
' OpenGL display lists for inserts and hatches, and draws the entities that suit the current view.
' open_file_name fills doc and resets EntList, and regen_quatree then builds a tree of entity
' indexes from each entity's BBox. Per frame, CalcBoundingBox clears and then sets each entity's
' Cizilebilir flag from a screen rectangle and a size threshold, and DrawDwg draws only flagged
' entities. So CalcBoundingBox must run before DrawDwg whenever the view changes.
Imports System.Drawing
Imports System.Windows.Forms
Imports Tao.OpenGl
Imports CSMath
Imports ACadSharp
Imports ACadSharp.Entities
Imports ACadSharp.Tables
Imports ACadSharp.IO

Namespace ObjLib
Public Class DwgShowClass
    ''' <summary>
    ''' Tree nodes store positions in this list, not entity objects, so reordering or removing
    ''' entries after regen_quatree leaves node ids pointing at the wrong entities.
    ''' </summary>
    Public Shared EntList As List(Of cadEntity)
    Public Shared rootNode As QuadNode
    ''' <summary>
    ''' BuildQuadTree returns once depth exceeds this, but depth restarts at 0 after a split that
    ''' keeps one child, so nesting can go deeper than five levels.
    ''' </summary>
    Const maxDepth As Integer = 5
    ''' <summary>
    ''' A node is split only when it holds more ids than this, so a node with 2000 or fewer stays a
    ''' leaf.
    ''' </summary>
    Public Shared MaxLinesPerNode As Integer = 2000
    Public Shared CenterDoc As Vector

    Public Shared doc As ACadSharp.CadDocument

    ''' <summary>
    ''' Both counters are reset by DrawDwg; the first counts leaves drawn by DrawCizQuad, the second
    ''' counts marks made by MarkCizQuad.
    ''' </summary>
    Shared EntIdListCizilebilir As Integer = 0
    Shared Cizilen As Integer = 0
    ''' <summary>
    ''' Dosya Acar 
    ''' </summary>
    ''' <param name="MoveDwgToZero"></param>

    Shared Sub OpenDwg(ByVal MoveDwgToZero As Boolean)
        ' Shows a file dialog and loads the chosen file; the drawing can then be shifted so its
        ' first viewport centre lands at the origin.
        Dim FileDiag As New OpenFileDialog
        FileDiag.Filter = s111
        FileDiag.ShowDialog()
        If FileDiag.FileName <> s49 Then
            open_file_name(FileDiag.FileName)
        End If
        ' The shift uses CadDraw.MoveOffset, the first viewport centre of the drawing just opened;
        ' a cancelled dialog moves nothing.
        If MoveDwgToZero = True AndAlso FileDiag.FileName <> s49 Then
            ActiveDoc1.GetActiveLViewPort.SnapPoint() = New Vector(CadDraw.MoveOffset.X, CadDraw.MoveOffset.Y, 0.0#)
            ' The offset is negated so the centre moves to the origin, e.g. a centre at (500, 200)
            ' shifts every entity by (-500, -200).
            MoveEntities(-CadDraw.MoveOffset.X, -CadDraw.MoveOffset.Y)
            ActiveDoc1.GetActiveLViewPort.SnapPoint() = New Vector(0, 0, 0)
        End If
    End Sub
    ''' <summary>
    ''' doc1 must be a CadDocument at run time or CType throws; the list is stored by reference, so
    ''' later changes through either reference show in both.
    ''' </summary>
    Shared Sub DocAta(ByVal doc1 As Object, ByVal AcaddocEntList1 As List(Of cadEntity))
        doc = CType(doc1, ACadSharp.CadDocument)
        EntList = AcaddocEntList1

    End Sub
    ''' <summary>
    ''' activedoc is late-bound, so it must expose AcadDoc and AcadDocEntList members at run time or
    ''' the assignments fail with a member-not-found error.
    ''' </summary>
    Shared Sub GetDoc(ByVal activedoc As Object)


        activedoc.AcadDoc = doc
        activedoc.AcadDocEntList = EntList
    End Sub

    Shared Sub open_file_name(ByVal FileName As String)
        doc = New CadDocument
        EntList = New List(Of cadEntity)
        ' The reader is disposed at End Using, which closes the file; the empty document made just
        ' above is replaced by the one read here.
        Using reader As DwgReader = New DwgReader(FileName, Nothing)
            doc = reader.Read()
        End Using
        ltscale = doc.Header.LineTypeScale
        insunits = CInt(doc.Header.InsUnits)

        ' Only the first viewport is used. No viewports leaves CadDraw.MoveOffset and the view size
        ' as they were.
        For Each vport In doc.VPorts
            Dim vpheight As Double = vport.ViewHeight
            Dim Vsize As Vector
            CadDraw.MoveOffset = New XYZ(vport.Center.X, vport.Center.Y, 0)
            Vsize = ActiveDoc1.GetActiveLViewPort.ViewSize
            ' View size is inversely proportional to the viewport height, e.g. a ViewHeight of 300
            ' gives 1500 / 600 = 2.5 on both axes.
            Vsize.X = 1500.0# / (2 * vpheight)
            Vsize.Y = Vsize.X
            ActiveDoc1.GetActiveLViewPort.ViewSize = Vsize
            Exit For
        Next
        CenterDoc = New Vector(CadDraw.MoveOffset.X, CadDraw.MoveOffset.Y, 0)
        ' Entity types not listed below are skipped and get no wrapper.
        For Each en As Entities.Entity In doc.Entities
            Select Case en.ObjectType
                Case ACadSharp.ObjectType.LINE
                    Dim l As Entities.Line = CType(en, Entities.Line)
                    Dim lin As New cadLine(l)
                    lin.CalcBoundingBox()
                Case ACadSharp.ObjectType.LWPOLYLINE
                    Dim l2pline As Entities.LwPolyline = CType(en, Entities.LwPolyline)
                    Dim l2p As New cadLwPolyline(l2pline)
                    l2p.CalcBoundingBox()
                Case ACadSharp.ObjectType.POLYLINE_3D
                    Dim pline3D As Polyline3D = CType(en, Polyline3D)
                    Dim p3D As New cadPolyline3D(pline3D)
                    p3D.CalcBoundingBox()
                Case ACadSharp.ObjectType.CIRCLE
                    Dim l As Circle = CType(en, Circle)
                    Dim cir As New cadCircle(l)
                    cir.CalcBoundingBox()
                Case ACadSharp.ObjectType.ARC
                    Dim l As Arc = CType(en, Arc)
                    Dim cArc As New cadArc(l)
                    cArc.CalcBoundingBox()
                Case ACadSharp.ObjectType.TEXT
                    Dim l As TextEntity = CType(en, TextEntity)
                    Dim txt As New cadText(l)
                    txt.CalcBoundingBox()
                Case ACadSharp.ObjectType.MTEXT
                    Dim dwgmtext As Entities.MText = CType(en, Entities.MText)
                    Dim mtxt As New cadMText(dwgmtext)
                    mtxt.CalcBoundingBox()
                    ' Text is regenerated after the box is computed, the same order MoveEntities
                    ' keeps after a shift.
                    mtxt.regentext()
                Case ACadSharp.ObjectType.INSERT
                    Dim l As Insert = CType(en, Insert)
                    Dim blk As New cadInsert(l)
                    blk.CalcBoundingBox()
                Case ACadSharp.ObjectType.POINT
                    Dim l As Entities.Point = CType(en, Entities.Point)
                    Dim p As New cadPoint(l)
                    p.CalcBoundingBox()
                Case ACadSharp.ObjectType.HATCH
                    Dim l As Entities.Hatch = CType(en, Entities.Hatch)
                    Dim a As New cadHatch(l)
                    a.CalcBoundingBox()
                Case ACadSharp.ObjectType.SOLID
                    Dim l As Entities.Solid = CType(en, Entities.Solid)
                    Dim a As New cadSolid(l)
                    a.CalcBoundingBox()
            End Select
        Next

        ' GL_COMPILE records drawalt's commands into each object's list instead of drawing them,
        ' so a current GL context is needed here; the push/pop keeps drawalt's transforms inside
        ' the list.
        For Each e1 As cadEntity In EntList
            Select Case e1.Entsharp.ObjectType
                Case ACadSharp.ObjectType.INSERT
                    Dim b As cadInsert = CType(e1, cadInsert)
                    GL.glNewList(b.glid, GL.GL_COMPILE)
                    GL.glPushMatrix()
                    b.drawalt()
                    GL.glPopMatrix()
                    GL.glEndList()
                Case ACadSharp.ObjectType.HATCH
                    Dim b As cadHatch = CType(e1, cadHatch)
                    GL.glNewList(b.glid, GL.GL_COMPILE)
                    GL.glPushMatrix()
                    b.drawalt()
                    GL.glPopMatrix()
                    GL.glEndList()
            End Select
        Next
    End Sub

    ''' <summary>
    ''' The root rectangle is the union of all entity boxes, e.g. boxes (0,0,10,10) and (20,5,5,30)
    ''' give (0,0,25,35).
    ''' </summary>
    Shared Sub regen_quatree()
        ' These sentinels assume coordinates within ±1e9; with an empty EntList they remain and
        ' the root gets a negative width.
        Dim x1 As Double = 1000000000.0
        Dim y1 As Double = 1000000000.0
        Dim x2 As Double = -1000000000.0
        Dim y2 As Double = -1000000000.0

        For i = 0 To EntList.Count - 1
            Dim en As cadEntity = EntList(i)
            x1 = Math.Min(en.BBox.X, x1)
            y1 = Math.Min(en.BBox.Y, y1)
            x2 = Math.Max(en.BBox.X + en.BBox.Width, x2)
            y2 = Math.Max(en.BBox.Y + en.BBox.Height, y2)
        Next


        rootNode = Nothing
        Dim bounds As New RectangleF(x1, y1, x2 - x1, y2 - y1)
        rootNode = New QuadNode(bounds)
        Dim EntId As Integer
        ' Every id starts in the root, and BuildQuadTree pushes them down into children as it
        ' splits.
        For EntId = 0 To EntList.Count - 1
            rootNode.EntIdList.Add(EntId)
        Next


        BuildQuadTree(rootNode, 0)

    End Sub

    ''' <summary>
    ''' Sets the shared offset to the given delta before each entity's MoveEnd call, then shifts
    ''' each box by the same delta so boxes keep tracking the geometry.
    ''' </summary>
    Shared Sub MoveEntities(ByVal Dx As Double, ByVal dy As Double)
        Dim newDoc As CadDocument = CType(ActiveDoc1.AcadDoc, CadDocument)

        ' This overwrites CadDraw.MoveOffset, which open_file_name set to the viewport centre.
        CadDraw.MoveOffset = New XYZ(Dx, dy, 0)
        For Each en As cadEntity In EntList
            en.MoveEnd(0, 0)
            en.BBox.X += CadDraw.MoveOffset.X
            en.BBox.Y += CadDraw.MoveOffset.Y
            Select Case en.Entsharp.ObjectType
                Case ACadSharp.ObjectType.MTEXT
                    CType(en, cadMText).regentext()
            End Select
        Next
    End Sub

    Shared Sub onNotification(sender As Object, e As NotificationEventArgs)

    End Sub

    ''' <summary>
    ''' Recursively splits an overfull node, copying each id into every child whose rectangle the
    ''' entity's box reaches, so an entity straddling a split line sits in several children.
    ''' </summary>
    Private Shared Sub BuildQuadTree(ByVal pNode As QuadNode, ByVal pDepth As Integer)

        If pDepth > maxDepth Then
            Return
        End If

        Dim bounds As RectangleF = pNode.Bounds
        Dim hw As Single = bounds.Width * 0.5!
        Dim hh As Single = bounds.Height * 0.5!

        If pNode.EntIdList.Count > MaxLinesPerNode Then
            ' A node smaller than 10 units in either direction keeps all its ids and stays a leaf,
            ' which stops subdivision of dense small regions.
            If bounds.Width < 10.0# Or bounds.Height < 10.0# Then
                Exit Sub
            End If
            ' Long thin nodes are halved across the long side only, e.g. 100×40 becomes two 50×40
            ' children; taller-than-twice-wide nodes split top and bottom; otherwise four
            ' quadrants are made.
            If bounds.Width > bounds.Height * 2.0# Then
                pNode.Children = New List(Of QuadNode)()
                pNode.Children.Add(New QuadNode(New RectangleF(bounds.X, bounds.Y, hw, 2.0# * hh)))
                pNode.Children.Add(New QuadNode(New RectangleF(bounds.X + hw, bounds.Y, hw, 2.0# * hh)))
            ElseIf bounds.Height > bounds.Width * 2.0# Then
                pNode.Children = New List(Of QuadNode)()
                pNode.Children.Add(New QuadNode(New RectangleF(bounds.X, bounds.Y, 2.0# * hw, hh)))
                pNode.Children.Add(New QuadNode(New RectangleF(bounds.X, bounds.Y + hh, 2.0# * hw, hh)))
            Else
                pNode.Children = New List(Of QuadNode)()
                pNode.Children.Add(New QuadNode(New RectangleF(bounds.X, bounds.Y, hw, hh)))
                pNode.Children.Add(New QuadNode(New RectangleF(bounds.X + hw, bounds.Y, hw, hh)))
                pNode.Children.Add(New QuadNode(New RectangleF(bounds.X, bounds.Y + hh, hw, hh)))
                pNode.Children.Add(New QuadNode(New RectangleF(bounds.X + hw, bounds.Y + hh, hw, hh)))
            End If
            Dim toRemove As List(Of QuadNode) = New List(Of QuadNode)()
            'ic iceyi arpıyoruz
            For Each ici As QuadNode In pNode.Children
                ' LineRectIntersects judges each entity by its box against the child rectangle.
                ici.EntIdList = pNode.EntIdList.Where(Function(pId) LineRectIntersects(pId, ici.Bounds)).ToList()
                ' Children with no entities are dropped so drawing never visits empty nodes.
                If ici.EntIdList.Count = 0 Then
                    toRemove.Add(ici)
                End If
            Next

            For Each child As QuadNode In toRemove
                pNode.Children.Remove(child)
            Next

            toRemove = Nothing

            ' When every entity falls into one child, that split is not counted against maxDepth;
            ' the 10-unit size check still ends recursion, e.g. halving a 1000-unit side reaches
            ' under 10 after seven splits.
            If pNode.Children.Count = 1 Then
                pDepth = 0
            End If

            For Each child As QuadNode In pNode.Children
                If child.EntIdList.Count > MaxLinesPerNode Then
                    BuildQuadTree(child, pDepth + 1)
                End If
            Next
            'alttn iceriyi tamamen tasindi
            pNode.EntIdList.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Tests an entity's box against a rectangle: false when they don't overlap, true when either
    ''' contains the other, otherwise true only if the box's diagonal from (X, Y) to (X+Width,
    ''' Y+Height) crosses or touches one of the rectangle's four edges.
    ''' </summary>
    Private Shared Function LineRectIntersects(ByVal pLineId As Integer, ByVal pRect As RectangleF) As Boolean
        Dim en As cadEntity = EntList(pLineId)
        If Not pRect.IntersectsWith(en.BBox) Then
            Return False
        End If

        'tamamn icinde
        If pRect.Contains(en.BBox) Then
            Return True
        End If

        If en.BBox.Contains(pRect) Then
            Return True
        End If

        Dim p1 As PointF = New PointF(en.BBox.X, en.BBox.Y)
        Dim p2 As PointF = New PointF(en.BBox.X + en.BBox.Width, en.BBox.Y + en.BBox.Height)

        'sag alt kosesi
        Dim q1 As PointF = New PointF(pRect.X, pRect.Y)
        Dim q2 As PointF = New PointF(pRect.X + pRect.Width, pRect.Y)

        If SegmentsIntersect(p1, p2, q1, q2) Then
            Return True
        End If

        'sag ust kosesi
        q1 = q2
        q2 = New PointF(pRect.X + pRect.Width, pRect.Y + pRect.Height)

        If SegmentsIntersect(p1, p2, q1, q2) Then
            Return True
        End If

        'sol ust kosesi
        q1 = q2
        q2 = New PointF(pRect.X, pRect.Y + pRect.Height)

        If SegmentsIntersect(p1, p2, q1, q2) Then
            Return True
        End If

        'sol alt kosesi
        q1 = q2
        q2 = New PointF(pRect.X, pRect.Y)

        If SegmentsIntersect(p1, p2, q1, q2) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Two segments cross when each one's endpoints lie on opposite sides of the other, e.g.
    ''' (0,0)-(10,10) against (0,10)-(10,0) gives d1 = 100, d2 = -100, d3 = -100, d4 = 100; a zero
    ''' value means collinear and falls through to the endpoint checks.
    ''' </summary>
    Private Shared Function SegmentsIntersect(ByVal p1 As PointF, ByVal p2 As PointF, ByVal q1 As PointF, ByVal q2 As PointF) As Boolean
        Dim d1 As Single = Direction(q1, q2, p1)
        Dim d2 As Single = Direction(q1, q2, p2)
        Dim d3 As Single = Direction(p1, p2, q1)
        Dim d4 As Single = Direction(p1, p2, q2)

        If ((d1 > 0 AndAlso d2 < 0) OrElse (d1 < 0 AndAlso d2 > 0)) AndAlso ((d3 > 0 AndAlso d4 < 0) OrElse (d3 < 0 AndAlso d4 > 0)) Then
            Return True
        End If

        Return (d1 = 0 AndAlso OnSegment(q1, q2, p1)) OrElse (d2 = 0 AndAlso OnSegment(q1, q2, p2)) OrElse (d3 = 0 AndAlso OnSegment(p1, p2, q1)) OrElse (d4 = 0 AndAlso OnSegment(p1, p2, q2))
    End Function

    ''' <summary>
    ''' Cross product of pK - pI with pJ - pI; its sign tells the side of line pI-pJ where pK lies,
    ''' and zero means collinear, which Single rounding makes exact only for well-aligned points.
    ''' </summary>
    Private Shared Function Direction(pI As PointF, pJ As PointF, pK As PointF) As Single
        Return (pK.X - pI.X) * (pJ.Y - pI.Y) - (pJ.X - pI.X) * (pK.Y - pI.Y)
    End Function

    ''' <summary>
    ''' Only a range check on both axes; it decides whether a point lies on the segment only because
    ''' callers use it when Direction returned 0.
    ''' </summary>
    Private Shared Function OnSegment(pI As PointF, pJ As PointF, pK As PointF) As Boolean
        Return (Math.Min(pI.X, pJ.X) <= pK.X) AndAlso (pK.X <= Math.Max(pI.X, pJ.X)) AndAlso (Math.Min(pI.Y, pJ.Y) <= pK.Y) AndAlso (pK.Y <= Math.Max(pI.Y, pJ.Y))
    End Function

    ''' <summary>
    ''' Draws every flagged entity in list order with smoothing and blending off; colour index 256
    ''' is the AutoCAD ByLayer value, so those entities take their layer's RGB.
    ''' </summary>
    Shared Sub DrawDwg(ByVal screenRect As RectangleF, ByVal thresholdFac As Double)

        Dim newDoc As CadDocument = CType(ActiveDoc1.AcadDoc, CadDocument)
        ActiveDocHost.TextObj.TextStyle = ActiveDoc1.TextStyles.GetTextStyle(f2)
        GL.glDisable(GL.GL_BLEND)
        GL.glDisable(GL.GL_LINE_SMOOTH)
        GL.glDisable(GL.GL_POINT_SMOOTH)
        GL.glDisable(GL.GL_POLYGON_SMOOTH)
        EntIdListCizilebilir = 0
        Cizilen = 0

        For Each en As cadEntity In EntList

            If en.Cizilebilir = True Then
                Select Case en.Entsharp.Color.Index
                    Case 256
                        GL.glColor3f(en.Entsharp.Layer.Color.R / 255.0, en.Entsharp.Layer.Color.G / 255.0, en.Entsharp.Layer.Color.B / 255.0)
                    Case Else
                        If en.Entsharp.Color.IsTrueColor = True Then
                            GL.glColor3f(en.Entsharp.Color.R / 255.0, en.Entsharp.Color.G / 255.0, en.Entsharp.Color.B / 255.0)
                        Else
                            GL.glColor3f(en.Entsharp.Color.R / 255.0, en.Entsharp.Color.G / 255.0, en.Entsharp.Color.B / 255.0)
                        End If
                End Select
                GL.glLineWidth(1.0!)
                Select Case en.Entsharp.LineWeight
                    Case LineweightType.Default

                    Case LineweightType.ByBlock

                    Case LineweightType.ByLayer

                End Select
                ' Push and pop keep any transform made inside Draw from leaking into the next
                ' entity.
                GL.glPushMatrix()
                en.Draw(False)
                GL.glPopMatrix()
            End If
        Next
    End Sub

    ''' <summary>
    ''' For a leaf that overlaps the screen rectangle, draws its flagged entities with the same
    ''' colour rules as DrawDwg.
    ''' </summary>
    Private Shared Sub DrawCizQuad(ByVal pScreenRect As RectangleF, ByVal pThreshold As Double, ByVal pNode As QuadNode)

        If pNode.Bounds.IntersectsWith(pScreenRect) Then

            If pNode.Children Is Nothing OrElse pNode.Children.Count = 0 Then

                ' A leaf is skipped only when both sides are under the threshold, e.g. with
                ' threshold 5 a 4×20 leaf is still drawn.
                If Not (pNode.Bounds.Width < pThreshold And pNode.Bounds.Height < pThreshold) Then

                    EntIdListCizilebilir += 1


                    For Each EntId As Integer In pNode.EntIdList
                        Dim Basedr As cadEntity = EntList(EntId)
                        If Basedr.Cizilebilir = True Then


                            Select Case Basedr.Entsharp.Color.Index
                                Case 256
                                    GL.glColor3f(Basedr.Entsharp.Layer.Color.R / 255.0, Basedr.Entsharp.Layer.Color.G / 255.0, Basedr.Entsharp.Layer.Color.B / 255.0)
                                Case Else
                                    If Basedr.Entsharp.Color.IsTrueColor = True Then
                                        GL.glColor3f(Basedr.Entsharp.Color.R / 255.0, Basedr.Entsharp.Color.G / 255.0, Basedr.Entsharp.Color.B / 255.0)
                                    Else
                                        GL.glColor3f(Basedr.Entsharp.Color.R / 255.0, Basedr.Entsharp.Color.G / 255.0, Basedr.Entsharp.Color.B / 255.0)
                                    End If
                            End Select
                            GL.glLineWidth(1.0!)
                            Select Case Basedr.Entsharp.LineWeight
                                Case LineweightType.Default

                                Case LineweightType.ByBlock

                                Case LineweightType.ByLayer

                            End Select
                            GL.glPushMatrix()
                            Basedr.Draw(False)
                            GL.glPopMatrix()
                        End If
                    Next
                End If
            Else

                For Each child As QuadNode In pNode.Children
                Next
            End If

        End If

    End Sub

    ''' <summary>
    '''  Bu Fonk Zooma gore cizilebilir olmayanlari belirler
    ''' </summary>
    ''' <param name="pScreenRect"></param>
    ''' <param name="pThreshold"></param>
    ''' <param name="pNode"></param>
    Private Shared Sub MarkCizQuad(ByVal pScreenRect As RectangleF, ByVal pThreshold As Double, ByVal pNode As QuadNode)
        For Each Basedr As cadEntity In EntList
            'sadece zoom pencerisindekiler ekrana cizilsin

            If Basedr.BBox.Width > pThreshold Or Basedr.BBox.Height > pThreshold Then


                If Basedr.BBox.IntersectsWith(pScreenRect) Then
                    Basedr.Cizilebilir = True
                    Cizilen = Cizilen + 1
                ElseIf pScreenRect.IntersectsWith(Basedr.BBox) Then
                    Basedr.Cizilebilir = True
                    Cizilen = Cizilen + 1
                ElseIf pScreenRect.Contains(Basedr.BBox) Then
                    Basedr.Cizilebilir = True
                    Cizilen = Cizilen + 1
                ElseIf Basedr.BBox.Contains(pScreenRect) Then
                    Basedr.Cizilebilir = True
                    Cizilen = Cizilen + 1
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Clearing every flag first ensures entities that left the view or became too small are no
    ''' longer drawn.
    ''' </summary>
    Shared Sub CalcBoundingBox(ByVal screenrect1 As RectangleF, ByVal thresholdFac As Double)


        For Each en As cadEntity In EntList
            en.Cizilebilir = False
        Next
        MarkCizQuad(screenrect1, thresholdFac, rootNode)

    End Sub

    ''' <summary>
    ''' Repeats the viewport sizing from open_file_name on ActiveDoc1's document and leaves the snap
    ''' point at the origin.
    ''' </summary>
    Shared Sub ZoomExtent()

        For Each vport As VPort In ActiveDoc1.AcadDoc.VPorts
            Dim vpheight As Double = vport.ViewHeight
            Dim Vsize As Vector
            CadDraw.MoveOffset = New XYZ(vport.Center.X, vport.Center.Y, 0)
            Vsize = ActiveDoc1.GetActiveLViewPort.ViewSize
            Vsize.X = 1500.0# / (2 * vpheight)
            Vsize.Y = Vsize.X
            ActiveDoc1.GetActiveLViewPort.ViewSize = Vsize
            Dim OldSnap As Vector = ActiveDoc1.GetActiveLViewPort.SnapPoint
            ActiveDoc1.GetActiveLViewPort.SnapPoint = New Vector(0, 0, 0)
            Exit For
        Next
        CenterDoc = New Vector(CadDraw.MoveOffset.X, CadDraw.MoveOffset.Y, 0)

    End Sub

End Class

''' <summary>
''' Node of the spatial index: a rectangle, the EntList positions it holds and optional children.
''' </summary>
Public Class QuadNode
    Public Property Bounds As RectangleF
    Public Property EntIdList As New List(Of Integer)
    ''' <summary>
    ''' Nothing or an empty list marks a leaf for DrawCizQuad.
    ''' </summary>
    Public Property Children As List(Of QuadNode) = Nothing

    Public Sub New(ByVal bounds As RectangleF)
        Me.Bounds = bounds
    End Sub


    ''' <summary>
    ''' Equality is by rectangle alone, so List.Remove in BuildQuadTree removes the first child
    ''' whose bounds match, whatever ids it holds.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim node As QuadNode = TryCast(obj, QuadNode)

        If node Is Nothing Then
            Return False
        End If

        Return Bounds.Equals(node.Bounds)
    End Function

    ''' <summary>
    ''' Hashes the same rectangle Equals compares, so equal nodes get equal hash codes.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return Bounds.GetHashCode()
    End Function
End Class
End Namespace
