' Holds shared drawing state and one reusable wrapper per entity kind, plus two immediate-mode
' OpenGL helpers. DrawLineType draws the dash pattern of an ACadSharp line type along one segment.
' DrawArc3Points sends only glVertex calls for the arc through three points, so the caller must
' already have glBegin open. The cadEntity subclasses wrap ACadSharp entities: a constructor that
' takes one adds itself to DwgShowClass.EntList, and the wrappers fill BBox, move by
' CadDraw.MoveOffset and draw. Lines and polylines switch to DrawLineType when their line type has
' segments, and polyline bulges pass through DrawBulge into DrawArc3Points.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Drawing
Imports Tao.OpenGl
Imports CSMath

Namespace ObjLib
Module CadDraw

    ''' <summary>
    ''' Read by the MoveEnd overrides, so it must be set before MoveEnd is called.
    ''' </summary>
    Public MoveOffset As CSMath.XYZ
    Public GridSpacing As Double
    Public GridScale As Double = 1
    Public UnitMode As Double = 1
    ''' <summary>
    ''' UnitMode matters only while this is True. Mode 4 multiplies the line type scale by 1000 and
    ''' mode 5 by 100.
    ''' </summary>
    Public UnitConversion As Boolean
    Public GridOrigin As CSMath.XYZ
    ''' <summary>
    ''' True while cadInsert.drawalt draws a block's entities, which are relative to InsertBase.
    ''' </summary>
    Public InInsert As Boolean
    Public InsertBase As CSMath.XYZ

    ''' <summary>
    ''' These use the parameterless constructors, so they are not added to DwgShowClass.EntList and
    ''' their Ent stays Nothing until it is assigned.
    ''' </summary>
    Public LineEntity As New ObjLib.cadLine 'oggetto entita line
    Public LwPolylineEntity As New ObjLib.cadLwPolyline 'oggetto entita polyline
    Public Polyline3DEntity As New ObjLib.cadPolyline3D 'oggetto entita polyline3d
    Public PointEntity As New ObjLib.cadPoint 'oggetto entita point
    Public CircleEntity As New ObjLib.cadCircle 'oggetto entita circle
    Public ArcEntity As New ObjLib.cadArc 'oggetto entita arc
    Public InsertEntity As New ObjLib.cadInsert 'oggetto entita insert
    Public TextEntity As New ObjLib.cadText 'oggetto entita text
    Public MTextEntity As New ObjLib.cadMText 'oggetto entita mtext
    Public HatchEntity As New ObjLib.cadHatch 'oggetto entita hatch
    Public SolidEntity As New ObjLib.cadSolid 'oggetto entita solid

    ''' <summary>
    ''' Repeats the line type's segments from startPt toward endPt, then draws the rest of the line
    ''' up to endPt as one solid piece. Callers use it only when the line type has at least one
    ''' segment.
    ''' </summary>
    Public Sub DrawLineType(ByVal startPt As ObjLib.Vector, ByVal endPt As ObjLib.Vector, ByVal ltype As ACadSharp.Tables.LineType, ByVal typeScale As Double)

        Dim direction As ObjLib.Vector = endPt - startPt
        Dim totalLength As Double = direction.Lenght
        If UnitConversion Then
            Select Case UnitMode
                Case 4
                    typeScale *= 1000
                Case 5
                    typeScale *= 100
            End Select
        End If
        Dim patternLength As Double = ltype.PatternLength * typeScale
        ' A line shorter than one full pattern is drawn solid.
        If totalLength < patternLength Then
            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex2f(CSng(startPt.X), CSng(startPt.Y))
            Gl.glVertex2f(CSng(endPt.X), CSng(endPt.Y))
            Gl.glEnd()
            Exit Sub
        End If

        direction = direction.norm
        Dim stepFraction As Double = patternLength / totalLength
        ' A line longer than 1000 patterns gets a share of 0.01, which limits the loop to about
        ' 100 repeats. The tail drawn after the loop covers the rest.
        If stepFraction < 0.001 Then stepFraction = 0.01

        Dim current As New ObjLib.Vector(startPt.X, startPt.Y)
        Dim segStart As ObjLib.Vector
        Dim segEnd As ObjLib.Vector = Nothing

        ' Dots are short dashes of 2 units on each side, divided by ActiveDocHost.scaleFactor.
        Dim dotHalf As Double = 2 / ObjLib.ActiveDocHost.scaleFactor
        Gl.glBegin(Gl.GL_LINES)
        Dim lastStep As Double = 1 - stepFraction
        For position As Double = 0 To lastStep Step stepFraction
            For Each seg As Global.ACadSharp.Tables.LineType.Segment In ltype.Segments
                If seg.IsLine Then
                    segStart = current
                    ' A dash runs from current along the unit direction for seg.Length times
                    ' typeScale, and current moves to its end.
                    segEnd = current + seg.Length * typeScale * direction
                    Gl.glVertex2f(CSng(segStart.X), CSng(segStart.Y))
                    Gl.glVertex2f(CSng(segEnd.X), CSng(segEnd.Y))
                    current = segEnd
                ElseIf seg.IsSpace Then
                    ' The length is negated, so a space stored with a negative length, as in the
                    ' DXF pattern convention, moves current forward without drawing.
                    segEnd = current + seg.Length * typeScale * direction * -1
                    current = segEnd
                ElseIf seg.IsPoint Then
                    segStart = current - dotHalf * direction
                    segEnd = current + dotHalf * direction
                    Gl.glVertex2f(CSng(segStart.X), CSng(segStart.Y))
                    Gl.glVertex2f(CSng(segEnd.X), CSng(segEnd.Y))
                End If
            Next
        Next

        ' Draws from the end of the last segment to endPt, which covers the part of the line the
        ' whole repeats did not reach.
        If (current - segEnd).Lenght <> totalLength Then
            Gl.glVertex2f(CSng(segEnd.X), CSng(segEnd.Y))
            Gl.glVertex2f(CSng(endPt.X), CSng(endPt.Y))
        End If

        Gl.glEnd()
    End Sub

    ''' <summary>
    ''' Does nothing when FindCircle_3Point reports no circle. Otherwise each point's angle is
    ''' measured from +X in [0, 2π), the sweep is chosen so it passes through pt2, and vertices run
    ''' from pt1's end of the arc to the other.
    ''' </summary>
    Public Sub DrawArc3Points(ByVal pt1 As ObjLib.Vector, ByVal pt2 As ObjLib.Vector, ByVal pt3 As ObjLib.Vector)
        Dim circlecenter As New ObjLib.Vector
        Dim circleradius As Double
        If ObjLib.ActiveDocHost.FindCircle_3Point(pt1, pt2, pt3, circlecenter, circleradius) Then
            Dim startinganglecircle, endinganglecircle As Double
            Dim middleanglecircle As Double
            Dim angstep As Double
            Dim Vectorx As New ObjLib.Vector(1, 0, 0)
            Dim startingangleVectorxy As New ObjLib.Vector
            Dim endingangleVectorxy As New ObjLib.Vector
            Dim middleangleVectorxy As New ObjLib.Vector

            startingangleVectorxy = (pt1 - circlecenter).norm()
            ' Acos gives only 0 to π, so the sign of Y picks the lower half. For the direction
            ' (0,-1), acos(0) is π/2, which becomes 3π/2.
            startinganglecircle = Acos(Vectorx.dot_product(Vectorx, startingangleVectorxy))
            If startingangleVectorxy.Y < 0 Then startinganglecircle = 2 * PI - startinganglecircle
            endingangleVectorxy = (pt3 - circlecenter).norm()
            endinganglecircle = Acos(Vectorx.dot_product(Vectorx, endingangleVectorxy))
            If endingangleVectorxy.Y < 0 Then endinganglecircle = 2 * PI - endinganglecircle
            middleangleVectorxy = (pt2 - circlecenter).norm()
            middleanglecircle = Acos(Vectorx.dot_product(Vectorx, middleangleVectorxy))
            If middleangleVectorxy.Y < 0 Then middleanglecircle = 2 * PI - middleanglecircle
            ' With start 0.5, end 2 and middle 4, the middle lies outside [0.5, 2], so the ends
            ' swap. The 2π added below then makes the sweep 2 to 6.78, which contains 4.
            If startinganglecircle < endinganglecircle Then
                If middleanglecircle < startinganglecircle Or middleanglecircle > endinganglecircle Then
                    Dim temp As Double
                    temp = startinganglecircle
                    startinganglecircle = endinganglecircle
                    endinganglecircle = temp
                End If
            Else
                ' When start is above end, the sweep wraps through 0, and the middle must lie
                ' above start or below end. If it does neither, the ends swap.
                If Not (middleanglecircle > startinganglecircle And middleanglecircle < 2 * PI) AndAlso Not (middleanglecircle >= 0 And middleanglecircle < endinganglecircle) Then
                    Dim temp As Double
                    temp = startinganglecircle
                    startinganglecircle = endinganglecircle
                    endinganglecircle = temp
                End If
            End If
            Dim stxs, stys As Double
            stxs = circlecenter.X + circleradius * Cos(startinganglecircle)
            stys = circlecenter.Y + circleradius * Sin(startinganglecircle)
            ' distToStart and distToEnd tell which end of the sweep pt1 sits at. The vertices then
            ' continue from pt1 into the open strip.
            Dim distToStart As Double = Sqrt((pt1.X - stxs) ^ 2 + (pt1.Y - stys) ^ 2)
            stxs = circlecenter.X + circleradius * Cos(endinganglecircle)
            stys = circlecenter.Y + circleradius * Sin(endinganglecircle)
            Dim distToEnd As Double = Sqrt((pt1.X - stxs) ^ 2 + (pt1.Y - stys) ^ 2)

            ' Keeps the angle rising from start to end, so the step loops need no wrap-around
            ' test.
            If startinganglecircle > endinganglecircle Then
                endinganglecircle += 2 * PI
            End If
            ' A sweep of π with segmentsayisi 100 gives 0.0314, which is raised to 0.1, giving
            ' about 32 vertices.
            angstep = Abs(startinganglecircle - endinganglecircle) / ObjLib.ActiveDocHost.segmentsayisi
            If angstep < 0.05 Then angstep = 0.1
            If distToStart < distToEnd Then
                Dim startingpt As New ObjLib.Vector(0, 0, 0)

                Dim s As Double = startinganglecircle
                Dim e As Double = endinganglecircle - angstep
                Dim step1 As Double = angstep

                ' Stops one step short of the end angle, and the exact end vertex is added after
                ' the loop, so the arc always finishes on pt3's side exactly.
                For pointangle As Double = s To e Step step1

                    startingpt.X = circlecenter.X + circleradius * Cos(pointangle)
                    startingpt.Y = circlecenter.Y + circleradius * Sin(pointangle)

                    Gl.glVertex2f(CSng(startingpt.X), CSng(startingpt.Y))

                Next

                startingpt.X = circlecenter.X + circleradius * Cos(endinganglecircle)
                startingpt.Y = circlecenter.Y + circleradius * Sin(endinganglecircle)


                Gl.glVertex2f(CSng(startingpt.X), CSng(startingpt.Y))

            Else
                Dim startingpt As New ObjLib.Vector(0, 0, 0)

                Dim s As Double = endinganglecircle
                Dim e As Double = startinganglecircle + angstep
                Dim step1 As Double = -angstep

                ' Walks the angle downward from the end angle, which is pt1's side here, and
                ' finishes with the exact start-angle vertex.
                For pointangle As Double = s To e Step step1
                    startingpt = New ObjLib.Vector
                    startingpt.X = circlecenter.X + circleradius * Cos(pointangle)
                    startingpt.Y = circlecenter.Y + circleradius * Sin(pointangle)

                    Gl.glVertex2f(CSng(startingpt.X), CSng(startingpt.Y))

                Next


                Dim startingptc As New ObjLib.Vector
                startingptc.X = circlecenter.X + circleradius * Cos(startinganglecircle)
                startingptc.Y = circlecenter.Y + circleradius * Sin(startinganglecircle)

                Gl.glVertex2f(CSng(startingptc.X), CSng(startingptc.Y))
            End If
        End If
    End Sub

End Module

End Namespace

Namespace ObjLib
''' <summary>
''' Base for the ACadSharp wrappers. Entsharp holds the wrapped entity as its base type, and BBox is
''' filled by CalcBoundingBox.
''' </summary>
Public MustInherit Class cadEntity
    Public Entsharp As Global.ACadSharp.Entities.Entity
    Public BBox As RectangleF
    Public Cizilebilir As Boolean

    Public MustOverride Sub Draw(ByVal insert_mode As Boolean)
    Public MustOverride Sub CalcBoundingBox()
    ''' <summary>
    ''' cadLine and cadLwPolyline move by CadDraw.MoveOffset.
    ''' </summary>
    Public MustOverride Sub MoveEnd(ByVal dx As Double, ByVal dy As Double)
End Class

Public Class cadLine : Inherits cadEntity 'acadline class'
    Public Ent As Global.ACadSharp.Entities.Line 'linepointer

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Adds itself to DwgShowClass.EntList, so each wrapper built from an ACadSharp line is
    ''' registered once per construction.
    ''' </summary>
    Public Sub New(ByVal acadent As Global.ACadSharp.Entities.Line)
        Ent = acadent
        DwgShowClass.EntList.Add(Me)
        MyBase.Entsharp = acadent
    End Sub

    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double)

        ' Both ends move by the same XYZ offset, Z included.
        Ent.StartPoint += CadDraw.MoveOffset
        Ent.EndPoint += CadDraw.MoveOffset
    End Sub

    Public Overrides Sub CalcBoundingBox()
        ' A start of (3,5) and an end of (1,2) give X 1, Y 2, Width 2.01 and Height 3.01. The
        ' added 0.01 keeps a vertical or horizontal line from having zero size.
        Dim g1 As New CSMath.XY(Min(Ent.StartPoint.X, Ent.EndPoint.X), Min(Ent.StartPoint.Y, Ent.EndPoint.Y))
        Dim g2 As New CSMath.XY(Max(Ent.StartPoint.X, Ent.EndPoint.X), Max(Ent.StartPoint.Y, Ent.EndPoint.Y))
        BBox.X = g1.X
        BBox.Y = g1.Y
        BBox.Width = 0.01 + g2.X - g1.X
        BBox.Height = 0.01 + g2.Y - g1.Y
    End Sub

    Public Overrides Sub Draw(ByVal insert_mode As Boolean)
        If Ent.LineType.Segments.Count = 0 Then
            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex2f(CSng(Ent.StartPoint.X), CSng(Ent.StartPoint.Y))
            Gl.glVertex2f(CSng(Ent.EndPoint.X), CSng(Ent.EndPoint.Y))
            Gl.glEnd()
            Exit Sub
        End If
        ' A line type with segments draws through DrawLineType, using only X and Y.
        CadDraw.DrawLineType(New Vector(Ent.StartPoint.X, Ent.StartPoint.Y), New Vector(Ent.EndPoint.X, Ent.EndPoint.Y), Ent.LineType, Ent.LineTypeScale)

    End Sub

End Class

Public Class cadLwPolyline : Inherits cadEntity 'acadline class'
    Public Ent As Global.ACadSharp.Entities.LwPolyline  'lineptrofline

    Public Sub New()
    End Sub

    Public Sub New(ByVal acadent As Global.ACadSharp.Entities.LwPolyline)
        Ent = acadent
        DwgShowClass.EntList.Add(Me)
        MyBase.Entsharp = acadent
    End Sub

    Public Overrides Sub MoveEnd(dx As Double, dy As Double)
        ' Vertices are XY, so only the X and Y of the offset are applied.
        Dim basePt As New CSMath.XY(CadDraw.MoveOffset.X, CadDraw.MoveOffset.Y)
        For Each vertex In Ent.Vertices
            vertex.Location += basePt
        Next
    End Sub

    Public Overrides Sub CalcBoundingBox()
        ' With no vertices the start values remain, giving a BBox at 1e11 with a negative width
        ' and height.
        Dim minp As New CSMath.XY(1.0E+11, 1.0E+11)
        Dim maxp As New CSMath.XY(-1.0E+11, -1.0E+11)

        For Each vertex In Ent.Vertices
            minp = New CSMath.XY(Min(vertex.Location.X, minp.X), Min(vertex.Location.Y, minp.Y))
            maxp = New CSMath.XY(Max(vertex.Location.X, maxp.X), Max(vertex.Location.Y, maxp.Y))
        Next

        BBox.X = minp.X
        BBox.Y = minp.Y
        BBox.Width = 0.01 + maxp.X - minp.X
        BBox.Height = 0.01 + maxp.Y - minp.Y
    End Sub

    ''' <summary>
    ''' Without a pattern, the outline is one GL_LINE_STRIP. It is closed for each wide segment and
    ''' opened again afterwards, while arc vertices from DrawBulge go straight into the open strip.
    ''' </summary>
    Public Overrides Sub Draw(insert_mode As Boolean)
        With Ent
            If .LineType.Segments.Count = 0 Then
                Gl.glBegin(Gl.GL_LINE_STRIP)

                For i As Integer = 0 To .Vertices.Count - 1
                    Dim vertex = .Vertices(i)
                    If vertex.Bulge = 0 Then
                        If vertex.StartWidth = 0 And vertex.EndWidth = 0 Then
                            Gl.glVertex2f(CSng(vertex.Location.X), CSng(vertex.Location.Y))
                        ElseIf i < .Vertices.Count - 1 Then
                            Dim vertex_suc = .Vertices(i + 1)
                            Dim normal = (vertex_suc.Location - vertex.Location).Normalize()
                            Dim perpendicular = normal.Perpendicular()
                            Dim pStart1 As CSMath.XY = vertex.Location
                            Dim pStart2 As CSMath.XY = vertex.Location
                            Dim pEnd1 As CSMath.XY = vertex_suc.Location
                            Dim pEnd2 As CSMath.XY = vertex_suc.Location
                            ' The segment is StartWidth wide at this vertex and EndWidth wide at
                            ' the next; a zero width leaves that edge a point. A width of 2 puts
                            ' the corners 1 unit on each side.
                            If vertex.StartWidth <> 0 Then
                                pStart1 = vertex.Location - perpendicular * vertex.StartWidth / 2
                                pStart2 = vertex.Location + perpendicular * vertex.StartWidth / 2
                            End If

                            If vertex.EndWidth <> 0 Then
                                pEnd1 = vertex_suc.Location - perpendicular * vertex.EndWidth / 2
                                pEnd2 = vertex_suc.Location + perpendicular * vertex.EndWidth / 2
                            End If

                            ' OpenGL does not allow glBegin inside glBegin, so the strip is ended
                            ' before the polygon and opened again after it.
                            Gl.glEnd()

                            ' The fill polygon mode stays in effect after this method returns.
                            Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
                            Gl.glBegin(Gl.GL_POLYGON)

                            Gl.glVertex2f(CSng(pStart1.X), CSng(pStart1.Y))
                            Gl.glVertex2f(CSng(pEnd1.X), CSng(pEnd1.Y))
                            Gl.glVertex2f(CSng(pEnd2.X), CSng(pEnd2.Y))
                            Gl.glVertex2f(CSng(pStart2.X), CSng(pStart2.Y))

                            Gl.glEnd()
                            Gl.glBegin(Gl.GL_LINE_STRIP)
                        End If
                    ElseIf i < .Vertices.Count - 1 Then
                        Dim vertex_suc = .Vertices(i + 1)
                        ' The arc starts at this vertex, so the vertex is not also sent as a plain
                        ' point.
                        DrawBulge(vertex, vertex_suc, vertex.Bulge)
                    ' On a closed polyline, a bulged last vertex arcs back to the first vertex.
                    ElseIf .IsClosed Then
                        Dim vertex_suc0 = .Vertices(0)
                        DrawBulge(vertex, vertex_suc0, vertex.Bulge)
                    End If
                Next

                ' A bulged last vertex was already joined to the first by DrawBulge, so the
                ' straight closing vertex is added only when the last bulge is 0.
                If .Flags.HasFlag(Global.ACadSharp.Entities.LwPolylineFlags.Closed) AndAlso
                .Vertices(.Vertices.Count - 1).Bulge = 0 Then
                    Gl.glVertex2f(CSng(.Vertices(0).Location.X), CSng(.Vertices(0).Location.Y))
                End If

                Gl.glEnd()

            Else
                ' With a pattern, each edge is drawn as a straight patterned line, and bulges and
                ' widths are not used in this branch.
                For i As Integer = 0 To .Vertices.Count - 2
                    Dim P1 As CSMath.XY = .Vertices(i).Location
                    Dim p2 As CSMath.XY = .Vertices(i + 1).Location
                    CadDraw.DrawLineType(New Vector(P1.X, P1.Y), New Vector(p2.X, p2.Y), .LineType, .LineTypeScale)
                Next

                If .Flags.HasFlag(Global.ACadSharp.Entities.LwPolylineFlags.Closed) Then
                    Dim P1 As CSMath.XY = .Vertices(.Vertices.Count - 1).Location
                    Dim p2 As CSMath.XY = .Vertices(0).Location
                    CadDraw.DrawLineType(New Vector(P1.X, P1.Y), New Vector(p2.X, p2.Y), .LineType, .LineTypeScale)
                End If

            End If
        End With
    End Sub

    ''' <summary>
    ''' Finds the arc's middle point by moving from the chord midpoint, at right angles to the
    ''' chord, by half the chord times bulge. For (0,0) to (2,0) with bulge 1, that is 1 unit off
    ''' (1,0), a half circle. DrawArc3Points then sends the arc's vertices.
    ''' </summary>
    Private Sub DrawBulge(ByVal vertex1 As ACadSharp.Entities.LwPolyline.Vertex, ByVal vertex2 As ACadSharp.Entities.LwPolyline.Vertex, ByVal bulge As Double)
        Dim midPt As CSMath.XY = (vertex2.Location + vertex1.Location) / 2
        Dim distToMidpt As Double = ((vertex1.Location - vertex2.Location).GetLength() / 2) * bulge
        Dim nz As New Vector(0, 0, 1)
        Dim ptrv1v2 = (vertex1.Location - vertex2.Location).Normalize()
        Dim perpVector As New Vector
        perpVector = perpVector.crossProduct(New Vector(ptrv1v2.X, ptrv1v2.Y, 0), nz) * -1
        Dim intrmMidPt As New Vector
        intrmMidPt.X = midPt.X + distToMidpt * perpVector.X
        intrmMidPt.Y = midPt.Y + distToMidpt * perpVector.Y

        CadDraw.DrawArc3Points(New Vector(vertex1.Location.X, vertex1.Location.Y, 0), intrmMidPt, New Vector(vertex2.Location.X, vertex2.Location.Y, 0))

    End Sub


End Class


End Namespace
