' Keeps a group of entities as GCHandle pointers and turns them into OpenGL drawing, printed
' output and a bounding box relative to Origin. Each method turns every entry of Objects back into
' an Entity with GCHandle.FromIntPtr, so every pointer must come from a live GCHandle. Draw
' compiles drawalt's output into the display list numbered by ID. drawalt picks how to draw each
' child by its Type and recurses into nested inserts. bboxupdate writes the minimum corner to
' BBox1 and the width and height to BBoxGen.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices
Imports Tao.OpenGl

Namespace ObjLib

Public Class Block
    Public Name As String
    Public ID As Integer
    ''' <summary>
    ''' Holds GCHandle.ToIntPtr values. Each loop below casts the handle's Target to Entity, so
    ''' every entry must point to an Entity.
    ''' </summary>
    Public Objects As New List(Of IntPtr)
    ''' <summary>
    ''' The minimum corner of the children's extents, relative to Origin, written by bboxupdate.
    ''' </summary>
    Public BBox1 As New Vector
    ''' <summary>
    ''' Width in X and height in Y of the extents, written by bboxupdate and never below 0.01 after
    ''' an update.
    ''' </summary>
    Public BBoxGen As New Vector
    Public Fixscale As Boolean
    Public Scale As Vector
    Public FixsHeight As Double
    Public Origin As New Vector
    Public Cathegory As String = ""
    Public Handledxf As String
    Public colorfilled As AciColor


    ''' <summary>
    ''' Stores only Object1.Handle, so the entity must already have a GCHandle pointer in Handle
    ''' before it is added.
    ''' </summary>
    Public Sub AddEntity(ByVal Object1 As Entity, ByVal BasePt As Vector)
        Objects.Add(Object1.Handle)
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies every field as it stands. Only Objects is rebuilt, with each child
    ''' cloned through Entity.Clone and given its own new GCHandle.
    ''' </summary>
    Public Function Clone() As Block
        Dim bloktemp As Block = CType(Me.MemberwiseClone(), Block)
        ' Without a new list, the clone and the original would share one list, and adding the
        ' copies would also change the original.
        bloktemp.Objects = New List(Of IntPtr)

        For Each childHandle As IntPtr In Me.Objects
            Dim child As Entity = CType(GCHandle.FromIntPtr(childHandle).Target, Entity)
            Dim copy As Entity = Nothing
            child.Clone(copy)
            Dim gch As New GCHandle()

            ' The new handle keeps the copy alive. Storing its pointer in copy.Handle lets later
            ' loops find the copy with FromIntPtr.
            gch = GCHandle.Alloc(copy)
            copy.Handle = GCHandle.ToIntPtr(gch)
            ' The handle is owned through copy.Handle and is not released in this method.
            gch = Nothing

            bloktemp.Objects.Add(copy.Handle)
        Next

        Return bloktemp
    End Function

    ''' <summary>
    ''' Deletes and then recompiles the list numbered by ID. GL_COMPILE records the calls without
    ''' running them, so the block appears only when the list is called.
    ''' </summary>
    Public Sub Draw()

        Gl.glDeleteLists(ID, 1)
        Gl.glNewList(ID, Gl.GL_COMPILE)
        Gl.glPushMatrix()
        Call drawalt()
        Gl.glPopMatrix()
        Gl.glEndList()

    End Sub

    ''' <summary>
    ''' Runs in immediate mode or inside an open display list. Each child is wrapped in its own push
    ''' and pop, so a transform set for one child does not carry over to the next.
    ''' </summary>
    Public Sub drawalt(Optional ByVal colorVar As Integer = 0)

        Dim image As Images
        Dim nestedInsert As BlockInsert

        For Each childHandle As IntPtr In Me.Objects
            Dim child As Entity
            Dim gch As GCHandle
            gch = GCHandle.FromIntPtr(childHandle)
            child = CType(gch.Target, Entity)

            ' Every child has ID cleared here. A nested insert holds 1 only while its own drawalt
            ' runs and is set back to 0 afterwards.
            child.ID = 0

            If child.Type = EntTypeEnum.InstalledImage Then
                image = CType(child, Images)
                Dim installedImage As InstalledImageStructure
                Dim i As Integer
                Gl.glPushMatrix()
                Gl.glTranslated(image._origin.X, image._origin.Y, 0)
                Gl.glRotated(image._Rotation, 0, 0, 1)
                Gl.glEnable(Gl.GL_ALPHA_TEST)
                If image._ImageName Is Nothing = False Then
                    If ActiveDocHost.ActiveDoc1.GetInstalledImageIndex(image._ImageName) Then
                        installedImage = ActiveDocHost.ActiveDoc1.GetInstalledImage(image._ImageName)

                        ' A map image in non-colour mode is drawn in white with alpha
                        ' mapcoloralpha, which the alpha test enabled above can use to drop
                        ' pixels.
                        If installedImage.MapImage And ActiveDocHost.ColorDrawing = False Then
                            Gl.glColor4f(1, 1, 1, ActiveDocHost.mapcoloralpha)
                        End If
                        Gl.glEnable(Gl.GL_TEXTURE_2D)
                        Gl.glBindTexture(Gl.GL_TEXTURE_2D, installedImage.ID)
                        Gl.glBegin(Gl.GL_POLYGON)
                        ' Points and TextCoordinate share one index. A texture coordinate of 0.5
                        ' with ImageScaleX 2 is sent as 1.0.
                        For i = 0 To (image.Points.Count() - 1)
                            Gl.glTexCoord2f(CSng(image.TextCoordinate(i).X * image.ImageScaleX), CSng(image.TextCoordinate(i).Y * image.ImageScaley))
                            Gl.glVertex3f(CSng(image.Points(i).X), CSng(image.Points(i).Y), 0)
                        Next
                        Gl.glEnd()

                        Gl.glDisable(Gl.GL_TEXTURE_2D)
                    End If
                End If
                Gl.glDisable(Gl.GL_ALPHA_TEST)
                Gl.glPopMatrix()
            ElseIf child.Type = EntTypeEnum.Ins Then
                ' The OpenGL matrix applies the last call first, so the nested block's geometry is
                ' scaled, then turned about Z by Angle.Z degrees, then moved to Origin.
                nestedInsert = CType(child, BlockInsert)
                nestedInsert.ID = 1
                Gl.glPushMatrix()
                Gl.glTranslated(nestedInsert.Origin.X, nestedInsert.Origin.Y, nestedInsert.Origin.Z)
                If nestedInsert.Angle.Z <> 0 Then
                    Gl.glRotated(nestedInsert.Angle.Z, 0, 0, 1)
                End If
                Gl.glScalef(CSng(nestedInsert.Scale.X), CSng(nestedInsert.Scale.Y), 1)
                nestedInsert.drawalt()
                Gl.glPopMatrix()
                nestedInsert.ID = 0
            ElseIf child.Type = EntTypeEnum.MText AndAlso CType(child, TextObj).AttributeName <> "" Then
                ' Attribute texts are skipped; other texts are drawn as the other entities below.
                Continue For
            ElseIf child.Type = EntTypeEnum.Polyline Then
                Dim polyline As PolyLineObj = CType(child, PolyLineObj)
                Gl.glPushMatrix()
                If Not polyline._Filled Then
                    polyline.drawalt()
                Else
                    ' The fill is drawn before the border, so the outline lies over the filled
                    ' area.
                    polyline.Drawaltfilled()
                    If polyline._Border Then
                        polyline.drawalt()
                    End If
                End If
                Gl.glPopMatrix()

            Else
                ' ColorDrawing is forced to True only while this child draws. It is then restored,
                ' so later siblings and callers see the earlier value.
                Dim previusdrawing As Boolean = ActiveDocHost.ColorDrawing
                ActiveDocHost.ColorDrawing = True
                Gl.glPushMatrix()
                child.drawalt()
                Gl.glPopMatrix()
                ActiveDocHost.ColorDrawing = previusdrawing
            End If

        Next
    End Sub

    ''' <summary>
    ''' Children are printed with a zero pan vector and scale1. A filled polyline has its fill
    ''' colour replaced by pen1's colour, and that change stays on the entity after printing.
    ''' </summary>
    Public Sub Print(ByVal Gr As System.Drawing.Graphics, ByVal pen1 As System.Drawing.Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        For Each childHandle As IntPtr In Me.Objects

            Dim gch As GCHandle
            gch = GCHandle.FromIntPtr(childHandle)
            Dim child As Entity = DirectCast(gch.Target, Entity)
            If child.Type = EntTypeEnum.Polyline Then
                Dim polyline As PolyLineObj = DirectCast(child, PolyLineObj)
                If polyline.Filled Then
                    polyline._Fillcolor = New AciColor(pen1.Color.R, pen1.Color.G, pen1.Color.B)
                End If

            End If
            child.Print(Gr, pen1, New Vector(0, 0, 0), scale1)
        Next
    End Sub

    ''' <summary>
    ''' Scans every child except MText, shifts its BOundingBox corners by Origin, and keeps the
    ''' smallest corner in BBox1 and the largest in bbmax. With an empty Objects list, BBox1 and
    ''' BBoxGen are left unchanged.
    ''' </summary>
    Public Sub bboxupdate()
        Dim bbmax, bbmin As Vector
        Dim bblarghezza As Double
        Dim bbaltezza As Double

        If Objects.Count > 0 Then
            ' Start values of 1e11 and -1e11 are replaced by the first real corner.
            BBox1.X = 100000000000
            BBox1.Y = 100000000000
            bbmax = New Vector
            bbmax.X = -100000000000
            bbmax.Y = -100000000000
            ' An exception from any child ends the loop, and the extents gathered up to that point
            ' are still used below.
            Try
                For Each childHandle As IntPtr In Objects

                    Dim gch As GCHandle
                    gch = GCHandle.FromIntPtr(childHandle)
                    Dim child As Entity = CType(gch.Target, Entity)
                    If child.Type = EntTypeEnum.MText Then
                        Continue For
                    End If

                    Dim tlx, tly, brx, bry As Double
                    bbmin = New Vector(child.BOundingBox.X, child.BOundingBox.Y, 0) - Origin
                    Dim bbentmax As New Vector
                    bbentmax.X = child.BOundingBox.X + child.BOundingBox.Width - Origin.X
                    bbentmax.Y = child.BOundingBox.Y + child.BOundingBox.Height - Origin.Y
                    tlx = bbmin.X
                    tly = bbmin.Y
                    brx = bbentmax.X
                    bry = bbentmax.Y
                    ' Both corners are tested against both the minimum and the maximum, so a box
                    ' with its corners in either order still counts.
                    If tlx < BBox1.X Then BBox1.X = tlx
                    If tly < BBox1.Y Then BBox1.Y = tly
                    If tlx > bbmax.X Then bbmax.X = tlx
                    If tly > bbmax.Y Then bbmax.Y = tly
                    If brx < BBox1.X Then BBox1.X = brx
                    If bry < BBox1.Y Then BBox1.Y = bry
                    If brx > bbmax.X Then bbmax.X = brx
                    If bry > bbmax.Y Then bbmax.Y = bry
                Next

            Catch ex As Exception

            End Try
            ' A child box with X 2, Y 3, Width 4 and Height 1, with Origin (1,1), gives a minimum
            ' of (1,2), a maximum of (5,3) and BBoxGen (4,1). If every child is MText, the start
            ' values stay and the width becomes 2e11.
            bblarghezza = Math.Abs(BBox1.X - bbmax.X)
            bbaltezza = Math.Abs(BBox1.Y - bbmax.Y)
            ' A block made of a single point or a horizontal line would otherwise have a zero
            ' size. Sizes below 0.001 become 0.01.
            If bblarghezza < 0.001 Then bblarghezza = 0.01
            If bbaltezza < 0.001 Then bbaltezza = 0.01
            BBoxGen.X = bblarghezza
            BBoxGen.Y = bbaltezza
        End If

    End Sub

End Class
End Namespace
