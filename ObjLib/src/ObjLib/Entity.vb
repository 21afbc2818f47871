Imports System.Drawing
Imports System.Runtime.InteropServices
Imports Tao.OpenGl

Namespace ObjLib
''' <summary>Type codes of Entity.Type.</summary>
Public Enum EntTypeEnum
    Polyline = 3
    Ins = 4
    MText = 7
    InstalledImage = 40
End Enum

Public Enum ObjectTypeEnum
    KANAL = 100
End Enum

''' <summary>DXF line weights (group 370): the negative values, or hundredths of a millimetre.</summary>
Public Enum LineWeight
    ByLayer = -1
    ByLayerIndex = -1
    ByDefaultİndex = -3
End Enum

Public Enum gerilimtip
    kV_36
    kV_1
End Enum

Public Enum enhNoktaTip
    Normal
    Baslangic
    Bitis
    Kazik
    Some
End Enum

''' <summary>An AutoCAD colour index (ACI) or a true colour, with its OpenGL channels.</summary>
Public Class AciColor
    ''' <summary>1..255; 0 is ByBlock and 256 ByLayer.</summary>
    Public Index As Short
    Public UseTrueColor As Boolean
    Public gl_r As Single
    Public gl_g As Single
    Public gl_b As Single

    Public Sub New(ByVal index As Short)
        Me.Index = index
        Dim rgb As Double() = AciRgb(index)
        gl_r = CSng(rgb(0))
        gl_g = CSng(rgb(1))
        gl_b = CSng(rgb(2))
    End Sub

    Public Sub New(ByVal r As Byte, ByVal g As Byte, ByVal b As Byte)
        Me.New(r / 255.0!, g / 255.0!, b / 255.0!)
    End Sub

    ''' <summary>A true colour from channels in 0..1.</summary>
    Public Sub New(ByVal r As Single, ByVal g As Single, ByVal b As Single)
        UseTrueColor = True
        gl_r = r
        gl_g = g
        gl_b = b
    End Sub

    Public Function ToColor() As Color
        Return Color.FromArgb(CInt(gl_r * 255), CInt(gl_g * 255), CInt(gl_b * 255))
    End Function

    ''' <summary>
    ''' The standard colours 1..9; 10..249 run through the hue circle in steps of 15 degrees, ten
    ''' shades a hue (even: full colour, odd: half saturated; darker every two); 250..255 are greys.
    ''' ByBlock and ByLayer give white.
    ''' </summary>
    Private Shared Function AciRgb(ByVal i As Integer) As Double()
        Select Case i
            Case 1 : Return {1, 0, 0}
            Case 2 : Return {1, 1, 0}
            Case 3 : Return {0, 1, 0}
            Case 4 : Return {0, 1, 1}
            Case 5 : Return {0, 0, 1}
            Case 6 : Return {1, 0, 1}
            Case 8 : Return {0.5, 0.5, 0.5}
            Case 9 : Return {0.75, 0.75, 0.75}
            Case 10 To 249
                Dim hue As Double = ((i - 10) \ 10) * 15
                Dim shade As Integer = (i - 10) Mod 10
                Dim value As Double = {1, 0.8, 0.6, 0.5, 0.3}(shade \ 2)
                Dim sat As Double = If(shade Mod 2 = 0, 1, 0.5)
                Dim rgb(2) As Double
                For c As Integer = 0 To 2
                    ' Distance of this channel's hue (0, 120, 240) from the colour's hue.
                    Dim d As Double = Math.Abs(((hue - c * 120 + 540) Mod 360) - 180)
                    Dim level As Double = Math.Min(1, Math.Max(0, 2 - d / 60))
                    rgb(c) = value * (1 - sat + sat * level)
                Next
                Return rgb
            Case 250 To 255
                Dim g As Double = 0.2 + (i - 250) * 0.16
                Return {g, g, g}
            Case Else
                Return {1, 1, 1}
        End Select
    End Function
End Class

''' <summary>One element of a line type: a dash (length above 0), a space (below 0) or a dot (0).</summary>
Public Structure CizgiTipiSegType
    ''' <summary>The DXF element flags (group 74): 2 a text, 4 a shape; 0 a plain dash.</summary>
    Public type As Integer
    Public length As Double
    Public textstylehandle As String
    Public TextStyle As TextStylesInfo
End Structure

Public Class CizgiTipi
    Public name As String
    Public id As Integer
    Public description As String
    Public LineTypeScale As Double = 1
    ''' <summary>The pattern length: the sum of the absolute segment lengths.</summary>
    Public Lenght As Double
    ''' <summary>CizgiTipiSegType items; empty for a continuous line.</summary>
    Public segments As New Collection
End Class

Public Class TextStylesInfo
    Public Name As String
End Class

Public Class DimensionStyle
    Public Name As String
End Class

Public Structure MultiLineElement
    Public offset As Double
End Structure

Public Structure MultilineStructure
    Public Name As String
    Public handle As String
    Public Elements As MultiLineElement()
End Structure

Public Structure InstalledImageStructure
    Public MapImage As Boolean
    ''' <summary>The texture id.</summary>
    Public ID As Integer
    Public imageName As String
End Structure

Public Class Layers
    Public Name As String
    Public color As New AciColor(7)
    Public LineType As CizgiTipi
    ''' <summary>The OpenGL line width of the layer's lines.</summary>
    Public Kalinlik As Single = 1
    Public _LineWeight As LineWeight = LineWeight.ByDefaultİndex
    Public Plot As Boolean = True
    Public GlID As Integer
    Public Handle As IntPtr
    ''' <summary>GCHandle IntPtrs of the layer's entities.</summary>
    Public CollectionEntities As New List(Of IntPtr)

    ''' <summary>
    ''' Sets Kalinlik from a line weight in hundredths of a millimetre: a pixel a quarter
    ''' millimetre, at least 1; the negative (ByLayer, ByBlock, default) weights give 1.
    ''' </summary>
    Public Sub LineKalinlikAyarla(ByVal weight As Integer)
        Kalinlik = CSng(Math.Max(1, weight / 25))
    End Sub
End Class

''' <summary>A value an entity carries under a name, as a block attribute does.</summary>
Public Class EntityAttribute
    Public DefaultValue As Object
End Class

Public Class kablotipleri
    ''' <summary>The unit price.</summary>
    Public D As Double
End Class

''' <summary>
''' The base of ObjLib's drawing objects. An entity made with a layer holds a GCHandle to itself in
''' Handle and is listed in the layer's CollectionEntities. Draw replays the display list GlID that
''' regen compiles from drawalt.
''' </summary>
Public Class Entity
    Public Type As Integer
    Public TypeAlt As Integer
    Public ID As Integer
    Public GlID As Integer
    Public Handle As IntPtr
    Public Selected As Boolean
    Public _Layer As Layers
    Public _Color As AciColor
    Public MyLineType As CizgiTipi
    Public _LineTypeScale As Double = 1
    Public _LineWeight As LineWeight = LineWeight.ByLayer
    Public kalinlik As Single = 1
    Public Origin As Vector
    Public Angle As Vector
    Public BOundingBox As RectangleF

    Public Property Color As AciColor
        Get
            Return _Color
        End Get
        Set(value As AciColor)
            _Color = value
        End Set
    End Property

    Public Property LinetypeScale As Double
        Get
            Return _LineTypeScale
        End Get
        Set(value As Double)
            _LineTypeScale = value
        End Set
    End Property

    ''' <summary>The shared text drawer, under the name the entity classes use.</summary>
    Public Shared ReadOnly Property TextObj As TextObj
        Get
            Return ActiveDocHost.TextObj
        End Get
    End Property

    Protected Sub Init(ByVal id As Integer, ByVal glid As Integer, ByVal layer As Layers, ByVal color As AciColor, ByVal lineType As CizgiTipi, ByVal weight As LineWeight)
        Me.ID = id
        Me.GlID = glid
        _Layer = layer
        _Color = color
        MyLineType = lineType
        _LineWeight = weight
        If layer IsNot Nothing Then
            Handle = GCHandle.ToIntPtr(GCHandle.Alloc(Me))
            layer.CollectionEntities.Add(Handle)
        End If
    End Sub

    ''' <summary>The entity's colour, or its layer's for ByLayer (256) and ByBlock (0).</summary>
    Public Function DrawColor() As AciColor
        Return DrawColor(_Color)
    End Function

    ''' <summary>color, or the layer's colour when color is ByLayer (256), ByBlock (0) or missing.</summary>
    Protected Function DrawColor(ByVal color As AciColor) As AciColor
        If color Is Nothing OrElse (Not color.UseTrueColor AndAlso (color.Index = 256 OrElse color.Index = 0)) Then
            If _Layer IsNot Nothing Then Return _Layer.color
            Return ActiveDocHost.colorActivedrawingcolor
        End If
        Return color
    End Function

    ''' <summary>Sets the GL colour, unless ColorDrawing keeps the colour already set.</summary>
    Protected Sub SetGlColor()
        If ActiveDocHost.ColorDrawing Then Exit Sub
        Dim c As AciColor = DrawColor()
        Gl.glColor3f(c.gl_r, c.gl_g, c.gl_b)
    End Sub

    Public Overridable Sub Draw()
        If GlID <> 0 Then
            Gl.glCallList(GlID)
        Else
            drawalt()
        End If
    End Sub

    ''' <summary>Sends the entity's geometry to OpenGL; the base entity has none.</summary>
    Public Overridable Sub drawalt()
    End Sub

    ''' <summary>Compiles drawalt into the display list GlID.</summary>
    Public Overridable Sub regen()
        If GlID = 0 Then Exit Sub
        Gl.glDeleteLists(GlID, 1)
        Gl.glNewList(GlID, Gl.GL_COMPILE)
        drawalt()
        Gl.glEndList()
    End Sub

    ''' <summary>Sets BOundingBox; the base entity is a point at Origin.</summary>
    Public Overridable Sub BBoxupdate()
        BOundingBox = New RectangleF(CSng(Origin.X), CSng(Origin.Y), 0, 0)
    End Sub

    ''' <summary>Draws the entity displaced by (dx, dy, dz) while it is dragged; nothing changes.</summary>
    Public Overridable Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Gl.glPushMatrix()
        Gl.glTranslated(dx, dy, dz)
        drawalt()
        Gl.glPopMatrix()
    End Sub

    ''' <summary>Moves the entity by (dx, dy, dz) for good.</summary>
    Public Overridable Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Origin += New Vector(dx, dy, dz)
        BBoxupdate()
        regen()
    End Sub

    ''' <summary>Prints onto Gr; a point p lands at ((p + Panpt) * scale1) per axis.</summary>
    Public Overridable Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
    End Sub

    Protected Shared Function ToPrint(ByVal p As Vector, ByVal Panpt As Vector, ByVal scale1 As Vector) As PointF
        Return New PointF(CSng((p.X + Panpt.X) * scale1.X), CSng((p.Y + Panpt.Y) * scale1.Y))
    End Function

    ''' <summary>A copy that shares no mutable part with this entity; Handle is left for the caller.</summary>
    Public Overridable Sub Clone(ByRef copy As Entity)
        copy = CType(MemberwiseClone(), Entity)
        copy.Handle = IntPtr.Zero
    End Sub
End Class

''' <summary>A block placed at Origin, rotated by Angle.Z degrees and scaled by Scale.</summary>
Public Class BlockInsert
    Inherits Entity
    Public Scale As New Vector(1, 1, 1)
    Public BlockName As String
    ''' <summary>The block this insert shows.</summary>
    Public Block As Block
    Public dxfhandle As String

    Public Sub New()
        Type = EntTypeEnum.Ins
    End Sub

    ''' <summary>Draws the block's entities in block coordinates; the caller applies the transform.</summary>
    Public Overrides Sub drawalt()
        If Block IsNot Nothing Then Block.drawalt()
    End Sub

    ''' <summary>Prints the block's entities moved to Origin and scaled (rotation is left out).</summary>
    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        If Block Is Nothing Then Exit Sub
        Dim state = Gr.Save()
        Dim p As PointF = ToPrint(Origin, Panpt, scale1)
        Gr.TranslateTransform(p.X, p.Y)
        Gr.ScaleTransform(CSng(Scale.X), CSng(Scale.Y))
        Block.Print(Gr, pen1, New Vector(0, 0, 0), scale1)
        Gr.Restore(state)
    End Sub
End Class
End Namespace
