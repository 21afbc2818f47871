Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Tao.OpenGl

Namespace ObjLib
Public Class Line
    Inherits Entity
    Public StartPoint As Vector
    Public EndPoint As Vector

    Public Sub New()
    End Sub

    Public Sub New(ByVal startPt As Vector, ByVal endPt As Vector, ByVal id As Integer, ByVal glid As Integer, ByVal layer As Layers,
                   ByVal color As AciColor, ByVal lineType As CizgiTipi, ByVal weight As LineWeight)
        StartPoint = startPt
        EndPoint = endPt
        Origin = startPt
        Init(id, glid, layer, color, lineType, weight)
    End Sub

    Public Overrides Sub drawalt()
        SetGlColor()
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex2d(StartPoint.X, StartPoint.Y)
        Gl.glVertex2d(EndPoint.X, EndPoint.Y)
        Gl.glEnd()
    End Sub

    Public Overrides Sub BBoxupdate()
        BOundingBox = BoxOf({StartPoint, EndPoint})
    End Sub

    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        Gr.DrawLine(pen1, ToPrint(StartPoint, Panpt, scale1), ToPrint(EndPoint, Panpt, scale1))
    End Sub

    ''' <summary>The smallest box around the points.</summary>
    Friend Shared Function BoxOf(ByVal pts As IEnumerable(Of Vector)) As RectangleF
        If Not pts.Any() Then Return RectangleF.Empty
        Return RectangleF.FromLTRB(CSng(pts.Min(Function(p) p.X)), CSng(pts.Min(Function(p) p.Y)), CSng(pts.Max(Function(p) p.X)), CSng(pts.Max(Function(p) p.Y)))
    End Function
End Class

Public Structure PolylineVertex
    Public Location As Vector
End Structure

''' <summary>A polyline, open or closed; a filled one is drawn with its fill colour.</summary>
Public Class PolyLineObj
    Inherits Entity
    Public Points As PolylineVertex()
    Public Closed As Boolean
    Public _Filled As Boolean
    Public _Border As Boolean
    Public _Fillcolor As AciColor
    Public Etiket As String
    Public Attributes As New Dictionary(Of String, EntityAttribute)
    ''' <summary>GCHandle IntPtr of the insert that clips this polyline, or IntPtr.Zero.</summary>
    Public spatial_filter_ref_handle As IntPtr

    Public Property Filled As Boolean
        Get
            Return _Filled
        End Get
        Set(value As Boolean)
            _Filled = value
        End Set
    End Property

    Public Sub New()
        Type = EntTypeEnum.Polyline
    End Sub

    Public Sub New(ByVal id As Integer, ByVal glid As Integer, ByVal vertices As PolylineVertex(), ByVal closed As Boolean, ByVal layer As Layers,
                   ByVal color As AciColor, ByVal filled As Boolean, ByVal lineType As CizgiTipi, ByVal weight As LineWeight)
        Me.New()
        Points = vertices
        Me.Closed = closed
        _Filled = filled
        _Fillcolor = color
        If vertices.Length > 0 Then Origin = vertices(0).Location
        Init(id, glid, layer, color, lineType, weight)
    End Sub

    Private Function Locations() As Vector()
        Return Points.Select(Function(v) v.Location).ToArray()
    End Function

    Public Overrides Sub drawalt()
        SetGlColor()
        Gl.glBegin(If(Closed, Gl.GL_LINE_LOOP, Gl.GL_LINE_STRIP))
        For Each v As PolylineVertex In Points
            Gl.glVertex2d(v.Location.X, v.Location.Y)
        Next
        Gl.glEnd()
    End Sub

    ''' <summary>Fills the outline with _Fillcolor, in triangles cut by TriangulateEarClipping.</summary>
    Public Sub Drawaltfilled()
        Dim pts As Vector() = Locations()
        Dim regions As New Collection
        regions.Add(New reginfo With {.SegmentPtler = pts, .RegionNo = 1})
        Dim tris As List(Of TriangleEski) = TriangulateEarClipping.Triangulate(regions)
        If tris Is Nothing Then Exit Sub
        Dim c As AciColor = DrawColor(If(_Fillcolor, _Color))
        If Not ActiveDocHost.ColorDrawing Then Gl.glColor3f(c.gl_r, c.gl_g, c.gl_b)
        Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
        Gl.glBegin(Gl.GL_TRIANGLES)
        For Each t As TriangleEski In tris
            For Each i As Integer In {t.P1, t.P2, t.P3}
                Gl.glVertex2d(pts(i).X, pts(i).Y)
            Next
        Next
        Gl.glEnd()
        Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_LINE)
    End Sub

    ''' <summary>Compiles the fill, then the border where set; or the outline alone.</summary>
    Public Overrides Sub regen()
        If GlID = 0 Then Exit Sub
        Gl.glDeleteLists(GlID, 1)
        Gl.glNewList(GlID, Gl.GL_COMPILE)
        If _Filled Then
            Drawaltfilled()
            If _Border Then drawalt()
        Else
            drawalt()
        End If
        Gl.glEndList()
    End Sub

    Public Overrides Sub BBoxupdate()
        BOundingBox = Line.BoxOf(Locations())
    End Sub

    ''' <summary>A filled polyline is filled with _Fillcolor; the outline is drawn unless only filled.</summary>
    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        Dim pts As PointF() = Locations().Select(Function(p) ToPrint(p, Panpt, scale1)).ToArray()
        If pts.Length < 2 Then Exit Sub
        If _Filled AndAlso pts.Length > 2 Then
            Using brush As New SolidBrush(DrawColor(If(_Fillcolor, _Color)).ToColor())
                Gr.FillPolygon(brush, pts)
            End Using
            If Not _Border Then Exit Sub
        End If
        If Closed Then Gr.DrawPolygon(pen1, pts) Else Gr.DrawLines(pen1, pts)
    End Sub

    Public Overrides Sub Clone(ByRef copy As Entity)
        MyBase.Clone(copy)
        Dim p As PolyLineObj = CType(copy, PolyLineObj)
        p.Points = CType(Points.Clone(), PolylineVertex())
        p.Attributes = New Dictionary(Of String, EntityAttribute)(Attributes)
    End Sub
End Class

''' <summary>
''' A line of text at Origin, FontSize high, rotated by Angle.Z degrees. Drawn as the outlines of
''' its glyphs, squeezed by WidthFactor.
''' </summary>
Public Class TextObj
    Inherits Entity
    Public TextStyle As New TextStylesInfo
    Public textStr As String = ""
    Public FontSize As Double = 1
    Public WidthFactor As Double = 1
    ''' <summary>The attribute tag when the text is a block attribute, else empty.</summary>
    Public AttributeName As String = ""
    ''' <summary>Drawn mirrored in X (DXF text generation flag 2).</summary>
    Public Backward As Boolean

    Public Property Height As Double
        Get
            Return FontSize
        End Get
        Set(value As Double)
            FontSize = value
        End Set
    End Property

    Public Sub New()
        Type = EntTypeEnum.MText
    End Sub

    Public Sub New(ByVal origin As Vector, ByVal id As Integer, ByVal glid As Integer, ByVal layer As Layers, ByVal color As AciColor,
                   ByVal lineType As CizgiTipi, ByVal weight As LineWeight, ByVal style As TextStylesInfo, ByVal height As Double,
                   ByVal text As String, ByVal angle As Vector, ByVal backward As Boolean)
        Me.New()
        Me.Origin = origin
        TextStyle = style
        FontSize = height
        textStr = text
        Me.Angle = angle
        Me.Backward = backward
        Init(id, glid, layer, color, lineType, weight)
    End Sub

    Public Overrides Sub drawalt()
        ' The shared drawer (ActiveDocHost.TextObj) has no colour of its own: it keeps its caller's.
        If _Color IsNot Nothing Then SetGlColor()
        DrawText(textStr, Origin, FontSize, If(Backward, -WidthFactor, WidthFactor), Angle.Z)
    End Sub

    ''' <summary>
    ''' Sends the glyph outlines of text as line loops, its baseline starting at origin, capitals
    ''' height high. The glyphs come from the system's sans-serif font.
    ''' </summary>
    Friend Shared Sub DrawText(ByVal text As String, ByVal origin As Vector, ByVal height As Double, ByVal widthFactor As Double, ByVal angleDeg As Double)
        If String.IsNullOrEmpty(text) OrElse height <= 0 Then Exit Sub
        Const Em As Single = 100
        Dim a As Double = angleDeg * Math.PI / 180
        Dim cosA As Double = Math.Cos(a), sinA As Double = Math.Sin(a)
        Dim family As FontFamily = FontFamily.GenericSansSerif
        Using path As New GraphicsPath
            path.AddString(text, family, FontStyle.Regular, Em, New PointF(0, 0), StringFormat.GenericTypographic)
            If path.PointCount = 0 Then Exit Sub
            path.Flatten()
            Dim k As Double = height / (Em * family.GetCellAscent(FontStyle.Regular) / family.GetEmHeight(FontStyle.Regular) * 0.72)
            Dim baseline As Double = Em * family.GetCellAscent(FontStyle.Regular) / family.GetEmHeight(FontStyle.Regular)
            Dim pts As PointF() = path.PathPoints, types As Byte() = path.PathTypes
            For i As Integer = 0 To pts.Length - 1
                If (types(i) And 7) = 0 Then Gl.glBegin(Gl.GL_LINE_LOOP)
                Dim x As Double = pts(i).X * k * widthFactor, y As Double = (baseline - pts(i).Y) * k
                Gl.glVertex2d(origin.X + x * cosA - y * sinA, origin.Y + x * sinA + y * cosA)
                If (types(i) And &H80) <> 0 OrElse i = pts.Length - 1 OrElse (types(i + 1) And 7) = 0 Then Gl.glEnd()
            Next
        End Using
    End Sub

    ''' <summary>An estimate: each character as wide as the text is high, times WidthFactor.</summary>
    Public Overrides Sub BBoxupdate()
        BOundingBox = New RectangleF(CSng(Origin.X), CSng(Origin.Y), CSng(If(textStr, "").Length * FontSize * Math.Abs(WidthFactor)), CSng(FontSize))
    End Sub

    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        Dim size As Single = CSng(Math.Abs(FontSize * scale1.Y))
        If size <= 0 OrElse String.IsNullOrEmpty(textStr) Then Exit Sub
        Using font As New Font(FontFamily.GenericSansSerif, size, GraphicsUnit.Pixel), brush As New SolidBrush(pen1.Color)
            Gr.DrawString(textStr, font, brush, ToPrint(Origin, Panpt, scale1))
        End Using
    End Sub
End Class

''' <summary>Multiline text: textStr split at paragraph marks and wrapped to MLineWidth.</summary>
Public Class Mtext
    Inherits Entity
    Public TextStyle As TextStylesInfo
    Public Rotation As Double
    Public MLineWidth As Double
    Public AttachmentPoint As Integer = 1
    Public MlineSpacing As Double = 1
    Public textStr As String = ""
    Public UnformattedText As String = ""
    Public FontSize As Double = 1
    Private lines As New List(Of String)

    ''' <summary>
    ''' Splits UnformattedText into the lines to draw: at \P and line breaks, and where a line
    ''' would be wider than MLineWidth (a character as wide as the text is high).
    ''' </summary>
    Public Sub RegenTextData()
        lines.Clear()
        Dim maxChars As Integer = If(MLineWidth > 0 AndAlso FontSize > 0, Math.Max(1, CInt(Math.Floor(MLineWidth / FontSize))), Integer.MaxValue)
        For Each paragraph As String In If(UnformattedText, "").Replace("\P", vbLf).Replace(vbCrLf, vbLf).Split(CChar(vbLf))
            Dim current As String = ""
            For Each word As String In paragraph.Split(" "c)
                Dim candidate As String = If(current = "", word, current & " " & word)
                If candidate.Length > maxChars AndAlso current <> "" Then
                    lines.Add(current)
                    current = word
                Else
                    current = candidate
                End If
            Next
            lines.Add(current)
        Next
    End Sub

    ''' <summary>
    ''' Each line is drawn below the one before, MlineSpacing times 5/3 of the height apart, the
    ''' first line's top at Origin.
    ''' </summary>
    Public Overrides Sub drawalt()
        SetGlColor()
        Dim a As Double = Angle.Z * Math.PI / 180
        Dim down As New Vector(Math.Sin(a), -Math.Cos(a))
        For i As Integer = 0 To lines.Count - 1
            Dim baseline As Vector = Origin + (FontSize + i * FontSize * MlineSpacing * 5 / 3) * down
            ObjLib.TextObj.DrawText(lines(i), baseline, FontSize, 1, Angle.Z)
        Next
    End Sub

    Public Overrides Sub BBoxupdate()
        Dim w As Double = If(lines.Count = 0, 0, lines.Max(Function(l) l.Length)) * FontSize
        Dim h As Double = FontSize * (1 + Math.Max(0, lines.Count - 1) * MlineSpacing * 5 / 3)
        BOundingBox = New RectangleF(CSng(Origin.X), CSng(Origin.Y - h), CSng(w), CSng(h))
    End Sub

    Public Overrides Sub Clone(ByRef copy As Entity)
        MyBase.Clone(copy)
        CType(copy, Mtext).lines = New List(Of String)(lines)
    End Sub
End Class

''' <summary>
''' A raster image drawn as a textured polygon: Points are its corners, TextCoordinate the texture
''' coordinates at each corner (scaled by ImageScaleX and ImageScaley).
''' </summary>
Public Class Images
    Inherits Entity
    Public _origin As Vector
    ''' <summary>Degrees about Z.</summary>
    Public _Rotation As Double
    Public _ImageName As String
    Public Points As Vector()
    Public TextCoordinate As Vector()
    Public ImageScaleX As Double = 1
    Public ImageScaley As Double = 1
    Public FixRatio As Boolean
    ''' <summary>The entities of an external reference shown through this image.</summary>
    Public ext_ref_obj_list As List(Of Entity)
    Public dxfhandle As String
    Public HandleReactor As String
    Public HandleDefinition As String

    Public Property ImageName As String
        Get
            Return _ImageName
        End Get
        Set(value As String)
            _ImageName = value
        End Set
    End Property

    Public Sub New(ByVal glid As Integer, ByVal origin As Vector, ByVal corners As Vector(), ByVal textureCoords As Vector(), ByVal layer As Layers,
                   ByVal imageScale As Double, ByVal fileName As String, ByVal color As AciColor, ByVal lineType As CizgiTipi, ByVal weight As LineWeight)
        Type = EntTypeEnum.InstalledImage
        _origin = origin
        Me.Origin = origin
        Points = corners
        TextCoordinate = textureCoords
        ImageScaleX = imageScale
        ImageScaley = imageScale
        _ImageName = fileName
        Init(0, glid, layer, color, lineType, weight)
    End Sub

    Public Overrides Sub Clone(ByRef copy As Entity)
        MyBase.Clone(copy)
        Dim img As Images = CType(copy, Images)
        img.Points = CType(Points.Clone(), Vector())
        img.TextCoordinate = CType(TextCoordinate.Clone(), Vector())
    End Sub
End Class

''' <summary>Line-type pattern text, as in a .lin file.</summary>
Public Class LineTypeForm
    ''' <summary>
    ''' Adds a segment to segments for each number of pattern ("A,.5,-.25,0"): a dash above 0, a
    ''' space below 0, a dot at 0, each length times scale. Fields that are not numbers (the
    ''' alignment letter) are passed over.
    ''' </summary>
    Public Shared Sub CizgiTipiStringSegmentEkle(ByVal pattern As String, ByVal scale As Double, ByVal segments As Collection)
        For Each field As String In pattern.Split(","c)
            Dim length As Double
            If Double.TryParse(field.Trim(), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, length) Then
                segments.Add(New CizgiTipiSegType With {.length = length * scale})
            End If
        Next
    End Sub
End Class
End Namespace
