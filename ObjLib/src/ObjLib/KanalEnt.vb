' Draws a cable trench cross-section as a block entity: a trapezoid sized from the cables it
' holds, with those cables laid out inside it, dimension lines, level labels and summary text.
' Draw sets up the GL transform and calls drawalt. drawalt places the Kablolar entries in two
' groups through kabloolustur, then derives the trench width and draws everything through the
' private primitive helpers. Those helpers either issue immediate-mode OpenGL calls or, while
' Explode has set explodeMode, create separate Line, PolyLineObj and TextObj entities offset by
' Origin. The cursor fields cx/cy and the kokpoints list are shared between drawalt and
' kabloolustur, so drawalt resets them before each layout.
Imports System.Runtime.Serialization.Formatters.Binary
Imports Tao.OpenGl
Imports System.Math
Imports System.Data.SqlTypes
Imports System.Data.Sql
Imports System.Collections.CollectionBase
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports ACadSharp.Entities
Imports ACadSharp
Imports ACadSharp.Blocks
Imports system.runtime.InteropServices
Imports ACadSharp.Tables
Imports System.Drawing

Namespace ObjLib
Public Class KanalEnt
    Inherits BlockInsert
    ''' <summary>
    ''' Each entry is a ';'-separated record. Field 1 is an integer: non-zero puts the entry in the
    ''' first layout group and zero in the second. Field 3 is the diameter in tenths and is divided
    ''' by 10 when drawn. Field 4 is a '|'-separated list whose parts 1, 2 and 6 are read during
    ''' layout.
    ''' </summary>
    Public Kablolar As New List(Of String)
    Public borulu As Boolean
    ''' <summary>
    ''' Divided by 10 like cable diameters; the pipe circle rests on the row base line under each
    ''' cable when borulu is set.
    ''' </summary>
    Public boruCapi As Double
    ''' <summary>
    ''' X is the bottom width and Y the top width (X + 20), both computed by drawalt; Z is read as
    ''' the trench depth but is not assigned in this class.
    ''' </summary>
    Public KanalBoyut As Vector
    Public KanalUzunluk As Double
    Public YolKenari As String = My_Language.BW
    ''' <summary>
    ''' True continues the second group on the same row to the right of the first; False puts it on
    ''' a second row above the filled strip.
    ''' </summary>
    Public og_ag_yanyana As Boolean
    Public kablogrup As Boolean
    Public TipAdi As String
    ''' <summary>
    ''' This counter and KabloSayAdedi are zeroed at the start of drawalt and incremented per drawn
    ''' pipe or cable in kabloolustur, so they hold counts only after a draw.
    ''' </summary>
    Public BoruAdedi As Integer
    Public KabloSayAdedi As Integer
    ''' <summary>
    ''' Centres of the drawn cables in drawing order, with the radius stored in Z; rebuilt on every
    ''' drawalt and read afterwards for the gap and diameter dimensions.
    ''' </summary>
    Dim kokpoints As New List(Of Vector)
    ''' <summary>
    ''' Enumerated in drawalt without a null check, so it must be assigned before the entity is
    ''' drawn.
    ''' </summary>
    Public kablolar_poly_list As List(Of PolyLineObj)
    Public tuvanen As Boolean
    ''' <summary>
    ''' Layout cursor shared with kabloolustur: after each drawing call it holds the x of the last
    ''' cable centre placed and the row base y.
    ''' </summary>
    Dim cx As Double = 0
    Dim cy As Double = 0
    ''' <summary>
    ''' While True, the drawing helpers build separate entities instead of issuing GL calls; only
    ''' Explode sets it.
    ''' </summary>
    Dim explodeMode As Boolean
    ''' <summary>
    ''' Line type handed to exploded entities; drawalt switches it to the dashed type around
    ''' stippled lines and back to the solid type afterwards.
    ''' </summary>
    Dim cizgi_kapali_akt As CizgiTipi
    ''' <summary>
    ''' Spacing multiplier for small cables in kabloolustur; 1.5 when borulu, which widens the
    ''' 7-unit gap to 10.5.
    ''' </summary>
    Dim z As Double = 1
    ''' <summary>
    ''' Leaves the layer, line type, Handle and sizes unset, so these must be filled before the
    ''' entity is drawn.
    ''' </summary>
    Sub New()
    End Sub
    ''' <summary>
    ''' With a layer present, resolves the line type (only for ID &gt; 0) and allocates the GC
    ''' handle; the handle is added to the layer's entity collection only when ID &gt; 0.
    ''' </summary>
    Sub New(Origin As Vector, Scale As Vector, Rotate As Vector, BlockName1 As String, ID As Integer, LayerName As Layers,
            colors As AciColor, CizgiTip As CizgiTipi, lineweight1 As LineWeight)
        Me.Type = ObjectTypeEnum.KANAL
        Me.Origin = Origin
        Me.Scale = Scale
        Me.Angle = Rotate
        Me.BlockName = My_Language.BH
        Me._Layer = LayerName
        Me._Color = colors
        Me.MyLineType = CizgiTip
        Me._LineTypeScale = ActiveDoc1.aGI
        Me._LineWeight = lineweight1
        Me.ID = ID

        If Not _Layer Is Nothing Then
            If Me.ID > 0 Then
                ' With no line type given, falls back to ActiveDoc1.Cy(1) and replaces the layer
                ' as well.
                If MyLineType Is Nothing Then
                    MyLineType = ActiveDoc1.Cy(1)
                    _Layer = ActiveDoc1.Cx.CW.Bi(My_Language.BW)
                End If
                ' Names cb and cC take the layer's line type; any other name ends up as the cb
                ' line type, whichever way the ef check answers.
                Select Case MyLineType.name
                    Case My_Language.cb, My_Language.cC
                        MyLineType = _Layer.LineType
                    Case Else
                        If ActiveDoc1.Cy.ef(MyLineType.name) Then
                            MyLineType = ActiveDoc1.Cy.cH(My_Language.cb)
                        Else
                            MyLineType = ActiveDoc1.Cy.cH(My_Language.cb)
                        End If
                End Select
            End If

            ' Handle stores this object as an IntPtr that GCHandle.FromIntPtr can turn back into
            ' this instance.
            Dim h As GCHandle = New GCHandle
            h = GCHandle.Alloc(Me)
            Handle = GCHandle.ToIntPtr(h)
            If Me.ID > 0 Then
                _Layer.CollectionEntities.Add(Handle)
            End If
            ' Only the local copy is cleared; the allocated handle stays valid and keeps the
            ' object alive until it is freed through Handle.
            h = Nothing

        End If
    End Sub
    ''' <summary>
    ''' Pushes a matrix that translates to Origin (Z fixed at 0), rotates by Angle.Z degrees about Z
    ''' and scales X and Y both by Scale.Y, then pops it so later entities are unaffected.
    ''' </summary>
    Public Overrides Sub Draw()
        ' Nothing is drawn while clipregionvar is set.
        If clipregionvar = True Then Exit Sub
        Gl.glPushMatrix()
        Gl.glTranslated(Origin.X, Origin.Y, 0)
        If Angle.Z <> 0 Then Gl.glRotated(Angle.Z, 0, 0, 1)
        Gl.glScalef(Scale.Y, Scale.Y, 1)

        If ID = 0 Then
            drawalt()
        Else
            drawalt()
        End If
        Gl.glPopMatrix()
    End Sub
    ''' <summary>
    ''' KanalBoyut is computed here, so BBoxupdate reflects the layout only after this has run.
    ''' </summary>
    Public Overrides Sub drawalt()
        ' Reset first because kabloolustur appends to the list and counters on every draw.
        kokpoints.Clear()
        BoruAdedi = 0
        KabloSayAdedi = 0
        Dim LineTypex = MyLineType
        If MyLineType.name = My_Language.cb Then
            LineTypex = _Layer.LineType
        End If

        ' The shared text object takes this entity's layer before any Drawstring call.
        TextObj._Layer = _Layer

        ' Creates the dashed line type aMa once per document. Its segments are built from a
        ' pattern at scale 0.3, and Lenght is the sum of their absolute lengths. Later draws find
        ' it and skip this block.
        If ActiveDoc1.Cy.BI(My_Language.aMa) = False Then
            Dim cizgix As New CizgiTipi
            cizgix.name = My_Language.aMa
            cizgix.LineTypeScale = 1
            cizgix.description = My_Language.aMB
            cizgix.segments = New Collection

            LineTypeForm.CizgiTipiStringSegmentEkle(My_Language.aMb, 0.3, cizgix.segments)

            For Each SEGMENT As CizgiTipiSegType In cizgix.segments
                cizgix.Lenght += Math.Abs(SEGMENT.length)
            Next
            ' The new id is one past the collection's cD value.
            cizgix.id = ActiveDoc1.Cy.cD + 1
            ActiveDoc1.Cy.dM(cizgix, My_Language.aMa)
            cizgix = Nothing

        End If
        Dim kesik_cizgi As CizgiTipi = ActiveDoc1.Cy.cH(My_Language.aMa)
        Dim cizgi_kapali As CizgiTipi = ActiveDoc1.Cy.cH(My_Language.cb)

        cizgi_kapali_akt = cizgi_kapali

        ' Colour is chosen only when ColorDrawing is not set. ACI index 256 (ByLayer) and 0
        ' (ByBlock) both take the layer colour; true colour and other indexes use the entity's own
        ' colour.
        If Not ColorDrawing Then
            Gl.glColor3f(colorActivedrawingcolor.gl_r, colorActivedrawingcolor.gl_g, colorActivedrawingcolor.gl_b)
            If Me._Color.UseTrueColor Then
                Gl.glColor3f(Me.Color.gl_r, Me.Color.gl_g, Me.Color.gl_b)
            Else
                If Me._Color.Index = 256 Then
                    Gl.glColor3f(Me._Layer.color.gl_r, Me._Layer.color.gl_g, Me._Layer.color.gl_b)
                ElseIf Me._Color.Index = 0 Then
                    Gl.glColor3f(Me._Layer.color.gl_r, Me._Layer.color.gl_g, Me._Layer.color.gl_b)
                Else
                    Gl.glColor3f(Me.Color.gl_r, Me.Color.gl_g, Me.Color.gl_b)
                End If

            End If
            ColorDrawing = False
        End If

        ' An explicit weight changes the GL width only when kalinlik differs from the layer's;
        ' ByLayer uses the layer weight directly.
        If _LineWeight <> LineWeight.ByLayer Then
            If kalinlik <> _Layer.Kalinlik Then
                Gl.glLineWidth(kalinlik)
                Gl.glPointSize(kalinlik)
            End If
        Else
            Gl.glLineWidth(_Layer.Kalinlik)
            Gl.glPointSize(_Layer.Kalinlik)
        End If
        cx = 0
        ' The first row's base is y = 10; kabloolustur puts each cable centre at cy + radius, so
        ' the cables sit on this line.
        cy = 10
        Dim yandakikablolarinyukseklik As Double = 0
        Dim ogAdet As Integer = 0
        Dim agAdet As Integer = 0
        ' Counts the entries in each group so the layout loops can recognise the last entry of a
        ' group.
        For Each a As String In Kablolar
            If CInt(a.Split(";")(1)) <> 0 Then
                ogAdet += 1
            Else
                agAdet += 1
            End If
        Next
        cx = 0

        ' GetGenislik measures from the cursor, so cx is reset to 0 before each call.
        Dim toplam_trafo_grup_gnsligi_3460 As Double = GetGenislik(gerilimtip.kV_36)
        cx = 0
        Dim orta_ray_genisligi As Double = GetGenislik(gerilimtip.kV_1)
        Dim layergenislik As Double = toplam_trafo_grup_gnsligi_3460
        z = 1
        If borulu Then z = 1.5
        Dim ogsayac As Integer = 0
        Dim basX As Double = 0
        Dim ortaX As Double = 0
        Dim ortatumhatvarsa, ogtumhatvarsa As Double
        Dim sonkabloEn As Double
        ' First group, placed left to right. A first small cable gets a 7-unit margin and a first
        ' large one a diameter-wide margin. basX keeps the first cable's left edge.
        For Each a As String In Kablolar
            If CInt(a.Split(";")(1)) <> 0 Then
                ' Field 3 is in tenths, so 50 gives a diameter of 5 drawing units.
                Dim kablocapi = a.Split(";")(3) / 10
                If kablocapi > yandakikablolarinyukseklik Then yandakikablolarinyukseklik = kablocapi
                Dim tumhataVar As Boolean = False
                ' tumhataVar is True when part 1 exists and, after the EX/BH replacement and
                ' upper-casing, does not contain aMC; kabloolustur then draws the three-dot symbol
                ' instead of a solid disc.
                Dim tumhatasp = a.Split(";")(4).Split("|")
                If tumhatasp.Count > 1 Then
                    If tumhatasp(1).Replace(My_Language.EX, My_Language.BH).ToUpper.Contains(My_Language.aMC) Then
                    Else
                        tumhataVar = True
                    End If
                End If
                ' Once the group has entries, ortatumhatvarsa holds its largest diameter but never
                ' less than 7; it serves as the right margin and later reduces kalan_yer_ort.
                If kablocapi <= 7 Then
                    If 7 > ortatumhatvarsa Then
                        ortatumhatvarsa = 7
                    End If
                Else
                    If kablocapi > ortatumhatvarsa Then
                        ortatumhatvarsa = kablocapi
                    End If
                End If
                ' Example with two entries of diameter 5: the first gets cx = 7 + 2.5 = 9.5 and
                ' basX = 7. After drawing, cx becomes 12, and 14 more gives 26. The second adds
                ' 2.5 and sits at 28.5.
                If kablocapi <= 7 Then
                    If cx = 0 Then

                        ' The guard is True throughout this loop, because ortaX stays 0 until the
                        ' last entry has been drawn.
                        If Not (basX = 0 And ortaX <> 0) Then
                            cx += (7 + kablocapi / 2)
                        End If
                        If basX = 0 Then basX = cx - kablocapi / 2
                    Else
                        If cx = 0 Then
                            If ogsayac = 0 Then
                                cx += kablocapi / 2
                            Else
                                cx += 14 + kablocapi / 2
                            End If
                        Else
                            If ogsayac = 0 Then
                                cx = cx + kablocapi / 2
                            Else
                                cx = cx + kablocapi / 2
                            End If
                        End If

                        If basX = 0 Then basX = cx - kablocapi / 2
                    End If
                Else
                    ' A first large cable of diameter 10 sits at 15, leaving a 10-unit margin, and
                    ' basX becomes 10.
                    If cx = 0 Then
                        cx += kablocapi + kablocapi / 2
                    Else
                        cx += kablocapi / 2
                    End If
                    If basX = 0 Then basX = cx - kablocapi / 2
                End If
                ' kabloolustur writes the last centre it drew into the cx field, which is why its
                ' return value is not assigned here.
                kabloolustur(cx, cy, tumhatasp, kablocapi, False, tumhataVar)
                ' Moves the cursor to the right edge of the last cable drawn.
                cx = cx + kablocapi / 2
                ' Between entries the gap is 14 for small cables or twice the diameter for large
                ' ones. After the last entry a half gap is added, and ortaX records the group's
                ' right end including that margin. In the example, 31 + 7 = 38.
                If ogsayac < ogAdet - 1 Then
                    If kablocapi <= 7 Then
                        cx = cx + 14
                    Else
                        cx = cx + 2 * kablocapi
                    End If
                Else
                    If kablocapi <= 7 Then
                        cx = cx + 7
                    Else
                        cx = cx + kablocapi
                    End If
                    ortaX = cx
                End If
                ogsayac += 1
                sonkabloEn = kablocapi
            End If
        Next


        ' Saved right end of the first group; it is the start of a side-by-side second group and
        ' later a floor for cx.
        Dim yandakikablolaryaricap As Double = cx
        cx = 0

        Dim kablosari_tumhat_yukseklik As Double = 5
        ' Stacked layout: the second row's base sits above the tallest first-row cable, a 10-unit
        ' clearance, the 5-unit strip and another 10 units. For diameter-5 cables that is 10 + 5 +
        ' 10 + 5 + 10 = 40.
        If og_ag_yanyana = False Then
            cx = yandakikablolaryaricap / 2 - orta_ray_genisligi / 2
            cy = 10 + yandakikablolarinyukseklik + 10 + kablosari_tumhat_yukseklik + 10

        Else
            ' Side by side, one more half gap is added after the first group, so the two groups
            ' are separated by a full gap. In the example 38 + 7 = 45 becomes the second group's
            ' start.
            If agAdet > 0 And ortaX <> 0 Then
                If sonkabloEn <= 7 Then
                    yandakikablolaryaricap = yandakikablolaryaricap + 7
                Else
                    yandakikablolaryaricap = yandakikablolaryaricap + sonkabloEn
                End If
                ortaX = yandakikablolaryaricap
            End If
        End If
        ' A stacked second group starts at x = 0 and a side-by-side one at ortaX; cy keeps the
        ' value last written by kabloolustur.
        cx = ortaX
        If og_ag_yanyana = False Then
            cx = 0
        End If
        ogsayac = 0
        Dim basX2 As Double = 0
        Dim ortaX_22 As Double = 0
        ' Second group mirrors the first, with basX2 as its first left edge and ogtumhatvarsa as
        ' its largest diameter (at least 7).
        For Each a As String In Kablolar
            If CInt(a.Split(";")(1)) = 0 Then
                Dim kablocapi = a.Split(";")(3) / 10
                If kablocapi > yandakikablolarinyukseklik Then yandakikablolarinyukseklik = kablocapi
                Dim tumhataVar As Boolean = False
                Dim tumhatasp = a.Split(";")(4).Split("|")
                If tumhatasp.Count > 1 Then
                    If tumhatasp(1).Replace(My_Language.EX, My_Language.BH).ToUpper.Contains(My_Language.aMC) Then
                    Else
                        tumhataVar = True
                    End If
                End If
                If kablocapi <= 7 Then
                    If 7 > ogtumhatvarsa Then
                        ogtumhatvarsa = 7
                    End If
                Else
                    If kablocapi > ogtumhatvarsa Then
                        ogtumhatvarsa = kablocapi
                    End If
                End If
                If kablocapi <= 7 Then
                    If cx = 0 Then
                        If Not (basX2 = 0 And ortaX_22 <> 0) Then
                            cx += (7 + kablocapi / 2)
                        End If
                        If basX2 = 0 Then basX2 = cx - kablocapi / 2
                    Else
                        ' Side by side, the cursor already sits at ortaX, so a first small cable
                        ' moves only half its diameter and its left edge lands exactly on ortaX.
                        If basX2 = 0 Then
                            If ogsayac = 0 Then
                                cx += kablocapi / 2
                            Else
                                cx += 14 + kablocapi / 2
                            End If
                        Else
                            If ogsayac = 0 Then
                                cx = cx + kablocapi / 2
                            Else
                                cx = cx + kablocapi / 2
                            End If
                        End If

                        If basX2 = 0 Then basX2 = cx - kablocapi / 2
                    End If
                Else
                    If cx = 0 Then
                        cx += kablocapi + kablocapi / 2
                    Else
                        cx += kablocapi / 2
                    End If
                    If basX2 = 0 Then basX2 = cx - kablocapi / 2
                End If

                kabloolustur(cx, cy, tumhatasp, kablocapi, False, tumhataVar)
                cx = cx + kablocapi / 2
                If ogsayac < agAdet - 1 Then
                    If kablocapi <= 7 Then
                        cx = cx + 14
                    Else
                        cx = cx + 2 * kablocapi
                    End If
                Else
                    ' Unlike ortaX, ortaX_22 is the right edge of the last cable, taken before the
                    ' trailing half gap.
                    ortaX_22 = cx
                    If kablocapi <= 7 Then
                        cx = cx + 7
                    Else
                        cx = cx + kablocapi
                    End If
                End If
                ogsayac += 1
            End If
        Next
        ' Keeps cx at least at the first group's right end when the second group is shorter or
        ' empty.
        If yandakikablolaryaricap > cx Then cx = yandakikablolaryaricap
        Dim tumhat_toplam_yukseklik As Double = cx
        ' Stacked width runs from basX (or basX2 when the first group is empty) to the farther of
        ' each group's right end plus its largest-diameter margin. With only the two diameter-5
        ' cables: (38 + 7) - 7 = 38.
        If og_ag_yanyana = False Then
            Dim sonX As Double = 0
            Dim bassX As Double = 0
            sonX = ortaX_22 + ogtumhatvarsa
            If basX <> 0 Then
                bassX = basX
            Else
                bassX = basX2
            End If
            Dim son As Double = ortaX + ortatumhatvarsa
            Dim bass As Double = basX
            If son > sonX Then
                sonX = son
            End If
            If bass > bassX Then
                bassX = bass
            End If
            layergenislik = sonX - bassX
        Else
            ' Side by side, the width is the cursor's end when the second group has cables,
            ' otherwise the first group's ortaX.
            Dim kablosari As Double = 0
            If ortaX_22 <> 0 Then
                kablosari = cx
            Else
                kablosari = ortaX
            End If
            layergenislik = kablosari
        End If
        ' The unrounded width is kept for the summary text.
        Dim toplamTumhatGenislik As Double = layergenislik

        ' Minimum 40, then rounded up to the next multiple of 10: 38 becomes 40 and 43 becomes 50.
        ' The top width is always 20 more.
        If layergenislik < 40 Then layergenislik = 40
        layergenislik = Math.Ceiling(layergenislik / 10) * 10
        KanalBoyut.X = layergenislik
        KanalBoyut.Y = KanalBoyut.X + 20

        ' Span from the first cable's left edge to the end of the last group, used to centre the
        ' cables in the trench.
        Dim kablosariEN As Double = 0
        If og_ag_yanyana Then
            If basX <> 0 Then
                If ortaX_22 <> 0 Then
                    kablosariEN = ortaX_22 - basX
                Else
                    kablosariEN = ortaX - basX
                End If

            Else
                kablosariEN = ortaX_22 - basX2
            End If
        Else
            If basX <> 0 Then
                kablosariEN = ortaX - basX

            Else
                kablosariEN = ortaX_22 - basX2
            End If

        End If
        ' Centring offset: half the unused width minus the largest-diameter margin, clamped at 0.
        ' Example: (40 - 31) / 2 - 7 = -2.5, so the offset is 0.
        Dim kalan_yer_ort As Double = (layergenislik - kablosariEN) / 2
        If ortatumhatvarsa <> 0 Then
            kalan_yer_ort = kalan_yer_ort - ortatumhatvarsa
        Else
            kalan_yer_ort = kalan_yer_ort - ogtumhatvarsa
        End If

        ' Trapezoid corners: the bottom runs from -kalan_yer_ort over X units at y = 0, and the
        ' top is centred over it and 20 wider at y = Z. With X = 40, Y = 60 and no offset, the top
        ' runs from -10 to 50.
        Dim r1_1, r1_2, r2_1, r2_2 As Vector
        If kalan_yer_ort < 0 Then kalan_yer_ort = 0
        r1_1 = New Vector(-kalan_yer_ort + 0, 0)
        r1_2 = New Vector(-kalan_yer_ort + KanalBoyut.X, 0)
        r2_1 = New Vector(-kalan_yer_ort + KanalBoyut.Y - ((KanalBoyut.Y - KanalBoyut.X) / 2), KanalBoyut.Z)
        r2_2 = New Vector(-kalan_yer_ort - ((KanalBoyut.Y - KanalBoyut.X) / 2), KanalBoyut.Z)

        Line(r1_1, r1_2)
        Line(r2_1, r2_2)
        Line(r1_1, r2_2)
        Line(r1_2, r2_1)

        ' Extension lines are stippled in GL and use the dashed line type when exploded; both
        ' settings are switched back before the solid dimension line.
        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineWidth(1)
        Gl.glLineStipple(3, &HAAAA)

        cizgi_kapali_akt = kesik_cizgi
        ' Draw Line ----------------------------------------------------------------
        Dim ekuzunluk As Double = -10
        ' The bottom-width dimension line lies 10 below the floor, and the extension lines reach 2
        ' units past it.
        Line(New Vector(r1_1.X, -1), New Vector(r1_1.X, ekuzunluk - 2))
        Line(New Vector(r1_2.X, -1), New Vector(r1_2.X, ekuzunluk - 2))
        cizgi_kapali_akt = cizgi_kapali

        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Line(New Vector(r1_1.X, ekuzunluk), New Vector(r1_2.X, ekuzunluk))
        arrow(New Vector(r1_1.X, ekuzunluk), New Vector(r1_1.X + 1.3, ekuzunluk - 0.6), New Vector(r1_1.X + 1.3, ekuzunluk + 0.6))
        arrow(New Vector(r1_2.X, ekuzunluk), New Vector(r1_2.X - 1.3, ekuzunluk + 0.6), New Vector(r1_2.X - 1.3, ekuzunluk - 0.6))

        ' KanalBoyut.X is passed as a Double and converted to text implicitly.
        Drawstring(New Vector(r1_2.X / 2 - 4, ekuzunluk - 10), KanalBoyut.X, 7)

        ' Text lines below the dimension step down 10 units each, and bosluk grows only for lines
        ' actually written.
        Dim bosluk As Double = 20
        If borulu Then
            ' Draw String --------------------------------------------------------------
            Drawstring(New Vector(r1_2.X / 2 - 15, ekuzunluk - bosluk), My_Language.aMc, 5)
            bosluk += 10
        End If

        ' Road-side text appears only for BZ or FW; BW (the default) and BH produce none.
        If YolKenari <> My_Language.BW And YolKenari <> My_Language.BH Then
            Dim yoledeerki As String = My_Language.BH

            If YolKenari = My_Language.BZ Then
                yoledeerki = My_Language.aMD

            ElseIf YolKenari = My_Language.FW Then
                yoledeerki = My_Language.aMd
            End If
            If yoledeerki <> My_Language.BH Then
                Drawstring(New Vector(r1_2.X / 2 - 15, ekuzunluk - bosluk), My_Language.ZR & yoledeerki & My_Language.Zr, 5)
                bosluk += 10
            End If
        End If

        If tuvanen Then
            Drawstring(New Vector(r1_2.X / 2 - 15, ekuzunluk - bosluk), My_Language.aME, 5)
            bosluk += 10
        End If

        ' Shows the unrounded layout width next to the rounded trench width.
        Drawstring(New Vector(r1_2.X / 2 - 15, ekuzunluk - bosluk), My_Language.aMe & Math.Round(toplamTumhatGenislik, 2) & My_Language.aMF & layergenislik & My_Language.aMf, 5)
        bosluk += 10
        Dim kabizyaz As String
        Dim yenibosluk As Integer = 0
        ' Writes one line per polyline that carries an aen attribute, 7 units apart, with its
        ' label and the D value of the attached kablotipleri.
        For Each item In kablolar_poly_list
            kabizyaz = CStr(item.Attributes(My_Language.X_D).DefaultValue)
            Dim birimfiyat As Double = 0

            If item.Attributes.ContainsKey(My_Language.aen) Then
                Dim c As kablotipleri = item.Attributes(My_Language.aen).DefaultValue

                birimfiyat = c.D

                Drawstring(New Vector(r1_2.X / 2 - 15, ekuzunluk - bosluk - (yenibosluk * 7)), item.Etiket & My_Language.aMG & birimfiyat & My_Language.aMg, 5)
                yenibosluk += 1

            End If

        Next


        Drawstring(New Vector(r1_2.X / 2 - 15, ekuzunluk - bosluk - (yenibosluk * 7)), My_Language.aMH & Math.Round(KanalUzunluk, 2) & My_Language.zm, 5)
        ' Volume is length times the mean of the bottom and top widths times the depth, each size
        ' divided by 100. With X = 40, Y = 60, Z = 80 and length 10: 10 × (0.4 + 0.6) / 2 × 0.8 =
        ' 4.
        Dim h1 As Double = KanalBoyut.X / 100
        Dim h2 As Double = KanalBoyut.Y / 100
        Dim h3 As Double = KanalBoyut.Z / 100
        Dim ortalama As Double = Math.Round(KanalUzunluk * (h1 + h2) / 2 * h3, 2)

        yenibosluk += 1
        Drawstring(New Vector(r1_2.X / 2 - 15, ekuzunluk - bosluk - (yenibosluk * 7)), My_Language.aMh & Math.Round(ortalama, 2) & My_Language.aMI, 5)

        ' OUter Dimension
        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineWidth(1)
        Gl.glLineStipple(3, &HAAAA)
        cizgi_kapali_akt = kesik_cizgi
        ' Top-width dimension mirrors the bottom one 10 units above the trench top, with TipAdi
        ' written above it.
        Line(New Vector(r2_1.X, KanalBoyut.Z + 2), New Vector(r2_1.X, KanalBoyut.Z + 12))
        Line(New Vector(r2_2.X, KanalBoyut.Z + 2), New Vector(r2_2.X, KanalBoyut.Z + 12))
        cizgi_kapali_akt = cizgi_kapali

        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Line(New Vector(r2_1.X, KanalBoyut.Z + 10), New Vector(r2_2.X, KanalBoyut.Z + 10))
        arrow(New Vector(r2_2.X, KanalBoyut.Z + 10), New Vector(r2_2.X + 1.3, KanalBoyut.Z + 10 - 0.6), New Vector(r2_2.X + 1.3, KanalBoyut.Z + 10 + 0.6))
        arrow(New Vector(r2_1.X, KanalBoyut.Z + 10), New Vector(r2_1.X - 1.3, KanalBoyut.Z + 10 + 0.6), New Vector(r2_1.X - 1.3, KanalBoyut.Z + 10 - 0.6))
        Drawstring(New Vector((r2_1.X + r2_2.X) / 2 - 4, KanalBoyut.Z + 2), KanalBoyut.Y, 7)
        Drawstring(New Vector((r2_1.X + r2_2.X) / 2 - 10, KanalBoyut.Z + 15), TipAdi, 10)

        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineWidth(1)
        Gl.glLineStipple(3, &HAAAA)
        cizgi_kapali_akt = kesik_cizgi
        ' Depth dimension runs vertically left of the trench, from the floor corner to the top
        ' corner, with its text rotated 90 degrees.
        Line(New Vector(r1_1.X - 2, 0), New Vector(r1_1.X - 8 - 22, 0))
        Line(New Vector(r2_2.X - 2, KanalBoyut.Z), New Vector(r2_2.X - 20, KanalBoyut.Z))
        cizgi_kapali_akt = cizgi_kapali
        Gl.glDisable(Gl.GL_LINE_STIPPLE)

        Line(New Vector(r1_1.X - 8 - 20, 0), New Vector(r2_2.X - 18, KanalBoyut.Z))
        ' Draw Arrow
        arrow(New Vector(r1_1.X - 8 - 20, 0), New Vector(r1_1.X - 8 - 20 + 0.6, 1.3), New Vector(r1_1.X - 8 - 20 - 0.6, 1.3))
        arrow(New Vector(r2_2.X - 18, KanalBoyut.Z), New Vector(r2_2.X - 18 - 0.6, KanalBoyut.Z - 1.3), New Vector(r2_2.X - 18 + 0.6, KanalBoyut.Z - 1.3))
        Drawstring(New Vector(((r1_1.X - 8 - 8) + (r2_2.X - 8)) / 2 - 15, KanalBoyut.Z / 2), KanalBoyut.Z, 7, 90)

        ' Left ticks and rotated labels, with right-hand leaders, mark the heights 10, 10 +
        ' tallest diameter, +10, +5 and +20. These are the same levels the cable rows and the
        ' filled strip use.
        Line(New Vector(r1_1.X - 1.3, 10), New Vector(r1_1.X - 17, 10))
        Line(New Vector(r1_1.X - 13, 0), New Vector(r1_1.X - 13, 10))
        Drawstring(New Vector(r1_1.X - 13 - 2, 4), My_Language.LJ, 5, 90)

        Line(New Vector(r1_2.X + 0.6, 5), New Vector(r1_2.X + 17, 5))
        Drawstring(New Vector(r1_2.X + 13 + 6, 3), My_Language.aMi, 5)

        Line(New Vector(r1_1.X - 1.8, 10 + yandakikablolarinyukseklik), New Vector(r1_1.X - 17, 10 + yandakikablolarinyukseklik))
        Line(New Vector(r1_2.X + 1.6, 10 + yandakikablolarinyukseklik - 2), New Vector(r1_2.X + 17, 10 + yandakikablolarinyukseklik - 2))
        Drawstring(New Vector(r1_2.X + 13 + 6, 10 + yandakikablolarinyukseklik - 4), My_Language.aMJ, 5)

        Line(New Vector(r1_1.X - 3, 10 + yandakikablolarinyukseklik + 10), New Vector(r1_1.X - 17, 10 + yandakikablolarinyukseklik + 10))
        Line(New Vector(r1_1.X - 13, 10 + yandakikablolarinyukseklik), New Vector(r1_1.X - 13, 10 + yandakikablolarinyukseklik + 10))
        Drawstring(New Vector(r1_1.X - 13 - 2, 10 + yandakikablolarinyukseklik + 3), My_Language.LJ, 5, 90)

        Line(New Vector(r1_2.X + 2.3, 10 + yandakikablolarinyukseklik + 10 - 5), New Vector(r1_2.X + 17, 10 + yandakikablolarinyukseklik + 10 - 5))
        Drawstring(New Vector(r1_2.X + 13 + 6, 10 + yandakikablolarinyukseklik + 10 - 7), My_Language.aMi, 5)

        Line(New Vector(r1_1.X - 3, 10 + yandakikablolarinyukseklik + 10 + 5), New Vector(r1_1.X - 17, 10 + yandakikablolarinyukseklik + 10 + 5))
        Line(New Vector(r1_1.X - 13, 10 + yandakikablolarinyukseklik + 5), New Vector(r1_1.X - 13, 10 + yandakikablolarinyukseklik + 10 + 5))
        Drawstring(New Vector(r1_1.X - 13 - 2, 10 + yandakikablolarinyukseklik + 10 + 1.5), My_Language.Ki, 5, 90)

        Line(New Vector(r1_2.X + 3.4, 10 + yandakikablolarinyukseklik + 10 + 5 - 2.5), New Vector(r1_2.X + 17, 10 + yandakikablolarinyukseklik + 10 + 5 - 2.5))
        Drawstring(New Vector(r1_2.X + 13 + 6, 10 + yandakikablolarinyukseklik + 10 + 5 - 5), My_Language.aMj, 5)

        Line(New Vector(r1_1.X - 6.2, 10 + yandakikablolarinyukseklik + 10 + 5 + 20), New Vector(r1_1.X - 17, 10 + yandakikablolarinyukseklik + 10 + 5 + 20))
        Line(New Vector(r1_1.X - 13, 10 + yandakikablolarinyukseklik + 5 + 10), New Vector(r1_1.X - 13, 10 + yandakikablolarinyukseklik + 10 + 5 + 20))
        Drawstring(New Vector(r1_1.X - 13 - 2, 10 + yandakikablolarinyukseklik + 10 + 10 + 1.5), My_Language.LE, 5, 90)

        Line(New Vector(r1_2.X + 4.9, 10 + yandakikablolarinyukseklik + 10 + 5 + 20 - 10), New Vector(r1_2.X + 17, 10 + yandakikablolarinyukseklik + 10 + 5 + 20 - 10))
        Drawstring(New Vector(r1_2.X + 13 + 6, 10 + yandakikablolarinyukseklik + 10 + 5 + 20 - 10 - 2), My_Language.aMK, 5)

        ' With no drawn cable there are no gaps to measure. Otherwise the first and last placed
        ' cables give the gaps between the trench walls and those cables' edges.
        Dim Vw, Vz As Vector
        Dim vm, vm2 As Double
        If kokpoints.Count > 0 Then
            Vw = kokpoints.Item(0)
            Vz = kokpoints.Item(kokpoints.Count - 1)
            ' Gaps are measured at y = -3 from each outer cable edge (centre minus or plus radius)
            ' to the nearest bottom corner.
            Line(New Vector(Vw.X - Vw.Z, -3), New Vector(r1_1.X, -3))
            Line(New Vector(Vz.X + Vz.Z, -3), New Vector(r1_2.X, -3))
            Drawstring(New Vector(((Vw.X - Vw.Z) + r1_1.X) / 2 - 1, -7), Math.Round(Abs((Vw.X - Vw.Z) - r1_1.X), 1), 3)

            vm = Vw.X - Vw.Z
            vm2 = r1_1.X
            arrow(New Vector(vm, -3), New Vector(vm - 0.5, -3 + 0.3), New Vector(vm - 0.5, -3 - 0.3))
            arrow(New Vector(vm2, -3), New Vector(vm2 + 0.5, -3 - 0.3), New Vector(vm2 + 0.5, -3 + 0.3))
            vm = Vz.X + Vz.Z
            vm2 = r1_2.X
            arrow(New Vector(vm, -3), New Vector(vm + 0.5, -3 - 0.3), New Vector(vm + 0.5, -3 + 0.3))
            arrow(New Vector(vm2, -3), New Vector(vm2 - 0.5, -3 + 0.3), New Vector(vm2 - 0.5, -3 - 0.3))
            Drawstring(New Vector(((Vz.X + Vz.Z) + r1_2.X) / 2 - 1, -7), Math.Round(Abs((Vz.X + Vz.Z) - r1_2.X), 1), 3)
        End If

        ' Strip centre: the 10-unit base, the tallest diameter, the 10-unit clearance and half the
        ' 5-unit strip, so the strip spans 20 + D to 25 + D.
        Dim TumHatYukseklik As Double = ((10 + yandakikablolarinyukseklik) + (10) + (kablosari_tumhat_yukseklik / 2))
        Dim i1 As New Vector(-kalan_yer_ort + 0, TumHatYukseklik - (kablosari_tumhat_yukseklik / 2))
        Dim i2 As New Vector(-kalan_yer_ort + KanalBoyut.X, TumHatYukseklik - (kablosari_tumhat_yukseklik / 2))
        Dim i3 As New Vector(-kalan_yer_ort + KanalBoyut.X, TumHatYukseklik + (kablosari_tumhat_yukseklik / 2))
        Dim i4 As New Vector(-kalan_yer_ort + 0, TumHatYukseklik + (kablosari_tumhat_yukseklik / 2))
        Dim i5 As Vector = (i1 + i2) / 2
        Dim i6 As Vector = (i3 + i4) / 2

        ' hole filling
        FilledQuad(New Vector(i1.X, i1.Y), New Vector(i5.X - 2, i2.Y), New Vector(i5.X - 2, i3.Y), New Vector(i4.X, i4.Y))
        ' Together with the previous quad, this leaves a 4-unit gap (i5.X ± 2) at the middle of
        ' the strip.
        FilledQuad(New Vector(i5.X + 2, i1.Y), New Vector(i2.X, i2.Y), New Vector(i2.X, i3.Y), New Vector(i5.X + 2, i3.Y))

        Line(New Vector(i1.X, TumHatYukseklik + ((kablosari_tumhat_yukseklik / 2)) + 20), New Vector(i2.X, TumHatYukseklik + ((kablosari_tumhat_yukseklik / 2)) + 20))
        Line(New Vector(r1_2.X + 6.2, TumHatYukseklik + ((kablosari_tumhat_yukseklik / 2)) + 20), New Vector(r1_2.X + 17, TumHatYukseklik + ((kablosari_tumhat_yukseklik / 2)) + 20))
        Drawstring(New Vector(r1_2.X + 13 + 6, TumHatYukseklik + ((kablosari_tumhat_yukseklik / 2)) + 20 - 2), My_Language.aMk, 5)
        Line(New Vector(r1_2.X + 8, TumHatYukseklik + ((kablosari_tumhat_yukseklik / 2)) + 20 + 15), New Vector(r1_2.X + 17, TumHatYukseklik + ((kablosari_tumhat_yukseklik / 2)) + 20 + 15))
        Drawstring(New Vector(r1_2.X + 13 + 6, TumHatYukseklik + ((kablosari_tumhat_yukseklik / 2)) + 20 + 15 - 2), My_Language.aML, 5)
        ' Ardışık Uzunluklar
        For Y As Integer = 0 To kokpoints.Count - 2 Step 1
            ' For each neighbouring pair this draws stippled edge lines down to -5, the first
            ' cable's diameter at -9 and the edge-to-edge gap at -3 and -7. The last pair also
            ' draws the second cable's edges and diameter. With fewer than two cables the body
            ' never runs.
            Vw = kokpoints.Item(Y)
            Vz = kokpoints.Item(Y + 1)

            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineWidth(1)
            Gl.glLineStipple(3, &HAAAA)
            vm = Vw.X - Vw.Z
            vm2 = Vw.X + Vw.Z
            Line(New Vector(vm, Vw.Y), New Vector(vm, -5))
            Line(New Vector(vm2, Vw.Y), New Vector(vm2, -5))
            Dim vmend As Double = Vz.X - Vz.Z
            Dim vm2end As Double = Vz.X + Vz.Z
            If Y = kokpoints.Count - 2 Then
                Line(New Vector(vmend, Vz.Y), New Vector(vmend, -5))
                Line(New Vector(vm2end, Vz.Y), New Vector(vm2end, -5))
            End If


            Gl.glDisable(Gl.GL_LINE_STIPPLE)
            Dim vtext As String
            ' |vm - vm2| is twice the stored radius, which is the cable diameter.
            vtext = Math.Round(Math.Abs(vm - vm2), 2)
            Drawstring(New Vector(((vm + vm2) / 2) - 0.7, -9), vtext, 3)

            If Y = kokpoints.Count - 2 Then
                vtext = Math.Round(Math.Abs(vmend - vm2end), 2)
                Drawstring(New Vector(((vmend + vm2end) / 2) - 1.5, -9), vtext, 3)
            End If


            ' Gap from one cable's right edge to the next cable's left edge; in the stacked layout
            ' one pair joins the last cable of one row to the first cable of the next.
            Line(New Vector(Vw.X + Vw.Z, -3), New Vector(Vz.X - Vz.Z, -3))
            Drawstring(New Vector(((Vw.X + Vz.X) / 2) - 1, -7), Math.Round(Abs((Vw.X + Vw.Z) - (Vz.X - Vz.Z)), 1), 3)
            ' line Arrow
            Dim x0 As Double = Vw.X + Vw.Z
            Dim xE As Double = Vz.X - Vz.Z
            arrow(New Vector(x0, -3), New Vector(x0 + 0.5, -3 - 0.3), New Vector(x0 + 0.5, -3 + 0.3))
            arrow(New Vector(xE, -3), New Vector(xE - 0.5, -3 + 0.3), New Vector(xE - 0.5, -3 - 0.3))
        Next



    End Sub
    ''' <summary>
    ''' Exploded geometry is offset by Origin alone; the Angle and Scale that Draw applies through
    ''' the GL matrix are not applied to it.
    ''' </summary>
    Private Sub Line(startPt As Vector, endPt As Vector)
        If explodeMode = False Then
            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex2d(startPt.X, startPt.Y)
            Gl.glVertex2d(endPt.X, endPt.Y)
            Gl.glEnd()
        Else
            Dim clines As CizgiTipi = cizgi_kapali_akt
            Dim s As New Line((startPt + Origin), (endPt + Origin), 0, GetGlID,
                                _Layer, _Color, clines, _LineWeight)
            ' Patterned line types get a linetype scale of 0.2.
            If clines.segments.Count > 0 Then s.LinetypeScale = 0.2
            s.BBoxupdate()
            s.regen()
        End If
    End Sub
    ''' <summary>
    ''' With angleStep 0.1 the loop yields about 63 vertices from 0 to 6.2; GL_LINE_LOOP and the
    ''' closed polyline both join the last vertex back to the first.
    ''' </summary>
    Private Sub CircleOutline(center As Vector, radius As Double, angleStep As Double)
        If explodeMode = False Then
            Gl.glBegin(Gl.GL_LINE_LOOP)
            For i As Double = 0 To 2 * Math.PI Step angleStep
                Dim points As New Vector(center.X + radius * System.Math.Cos(i), center.Y + radius * System.Math.Sin(i))
                Gl.glVertex2d(points.X, points.Y)
            Next
            Gl.glEnd()
        Else
            Dim vertiskler As New List(Of PolylineVertex)
            For i As Double = 0 To 2 * Math.PI Step angleStep
                Dim points As New Vector(center.X + radius * System.Math.Cos(i), center.Y + radius * System.Math.Sin(i))
                Dim v As New PolylineVertex
                v.Location = points + Origin
                vertiskler.Add(v)
            Next
            Dim clines As CizgiTipi = cizgi_kapali_akt
            Dim s As New PolyLineObj(0, GetGlID, vertiskler.ToArray, True,
                                _Layer, _Color, False, clines, _LineWeight)
            If clines.segments.Count > 0 Then s.LinetypeScale = 0.2
            s.BBoxupdate()
            s.regen()

        End If

    End Sub
    ''' <summary>
    ''' Same vertex ring as CircleOutline but filled; exploded, it becomes a filled closed polyline
    ''' whose fill is the entity colour.
    ''' </summary>
    Private Sub FilledCircle(center As Vector, radius As Double, angleStep As Double)
        If explodeMode = False Then
            Gl.glBegin(Gl.GL_POLYGON)
            For i As Double = 0 To 2 * Math.PI Step angleStep
                Dim points As New Vector(center.X + radius * System.Math.Cos(i), center.Y + radius * System.Math.Sin(i))
                Gl.glVertex2d(points.X, points.Y)
            Next
            Gl.glEnd()
        Else
            Dim vertiskler As New List(Of PolylineVertex)
            For i As Double = 0 To 2 * Math.PI Step angleStep
                Dim points As New Vector(center.X + radius * System.Math.Cos(i), center.Y + radius * System.Math.Sin(i))
                Dim v As New PolylineVertex
                v.Location = points + Origin
                vertiskler.Add(v)
            Next
            Dim clines As CizgiTipi = cizgi_kapali_akt
            Dim s As New PolyLineObj(0, GetGlID, vertiskler.ToArray, True,
                                _Layer, _Color, True, clines, _LineWeight)
            s._Filled = True
            s._Fillcolor = _Color
            If clines.segments.Count > 0 Then s.LinetypeScale = 0.2
            s.BBoxupdate()
            s.regen()
        End If

    End Sub

    ''' <summary>
    ''' Vertices must be given in order around the quad for both GL_POLYGON and the closed polyline.
    ''' </summary>
    Private Sub FilledQuad(p1 As Vector, p2 As Vector, p3 As Vector, p4 As Vector)
        If explodeMode = False Then
            Gl.glBegin(Gl.GL_POLYGON)
            Gl.glVertex2d(p1.X, p1.Y)
            Gl.glVertex2d(p2.X, p2.Y)
            Gl.glVertex2d(p3.X, p3.Y)
            Gl.glVertex2d(p4.X, p4.Y)
            Gl.glEnd()
        Else
            Dim vertiskler As New List(Of PolylineVertex)
            Dim v As New PolylineVertex
            v.Location = p1 + Origin
            vertiskler.Add(v)
            v = New PolylineVertex
            v.Location = p2 + Origin
            vertiskler.Add(v)
            v = New PolylineVertex
            v.Location = p3 + Origin
            vertiskler.Add(v)
            v = New PolylineVertex
            v.Location = p4 + Origin
            vertiskler.Add(v)
            Dim clines As CizgiTipi = cizgi_kapali_akt
            Dim s As New PolyLineObj(0, GetGlID, vertiskler.ToArray, True,
                                _Layer, _Color, True, clines, _LineWeight)
            s._Filled = True
            s._Fillcolor = _Color
            If clines.segments.Count > 0 Then s.LinetypeScale = 0.2
            s.BBoxupdate()
            s.regen()
        End If

    End Sub

    ' Triangle
    Private Sub arrow(tip As Vector, corner1 As Vector, corner2 As Vector)
        ' Filled triangle used for dimension arrowheads; the first vertex is the tip.
        If explodeMode = False Then
            Gl.glBegin(Gl.GL_TRIANGLES)
            Gl.glVertex3d(tip.X, tip.Y, tip.Z)
            Gl.glVertex3d(corner1.X, corner1.Y, corner1.Z)
            Gl.glVertex3d(corner2.X, corner2.Y, corner2.Z)
            Gl.glEnd()
        Else
            Dim vertiskler As New List(Of PolylineVertex)
            Dim v As New PolylineVertex
            v.Location = tip + Origin
            vertiskler.Add(v)
            v = New PolylineVertex
            v.Location = corner1 + Origin
            vertiskler.Add(v)
            v = New PolylineVertex
            v.Location = corner2 + Origin
            vertiskler.Add(v)
            Dim clines As CizgiTipi = cizgi_kapali_akt
            Dim s As New PolyLineObj(0, GetGlID, vertiskler.ToArray, True,
                                _Layer, _Color, True, clines, _LineWeight)
            s._Filled = True
            s._Fillcolor = _Color
            If clines.segments.Count > 0 Then s.LinetypeScale = 0.2
            s.BBoxupdate()
            s.regen()
        End If

    End Sub

    ''' <summary>
    ''' Draws through the shared TextObj at width factor 0.6 and restores 1 afterwards, so other
    ''' text keeps its normal width. Exploded, a new TextObj entity is created with the shared
    ''' object's style.
    ''' </summary>
    Private Sub Drawstring(position As Vector, text As String, height As Double, Optional rotation As Double = 0)
        If explodeMode = False Then

            TextObj.Height = height
            TextObj.textStr = text
            TextObj.Origin = position
            TextObj.WidthFactor = 0.6
            TextObj.Angle = New Vector(0, 0, rotation)
            TextObj.drawalt()
            TextObj.WidthFactor = 1
        Else
            Dim clines As CizgiTipi = cizgi_kapali_akt
            TextObj._Layer = _Layer
            Dim s As New TextObj(position + Origin, 0, GetGlID, _Layer, _Color,
                                clines, _LineWeight, TextObj.TextStyle, height, text, New Vector(0, 0, rotation), False)
            s.BBoxupdate()
            s.regen()
        End If

    End Sub
    ''' <summary>
    ''' Lays out one cable entry as kabloadet groups of satirsayisi cables each, starting at cx, and
    ''' returns the x of the last cable centre. With measureOnly set nothing is drawn or counted and
    ''' the fields stay untouched, which is how GetGenislik measures without drawing. tumhatasp needs
    ''' at least seven parts because indexes 2 and 6 are read.
    ''' </summary>
    Private Function kabloolustur(cx As Double, cy As Double, tumhatasp As String(), kablodiameter As Double, measureOnly As Boolean, trafogrubu As Boolean) As Double
        ' Cable centre height: the cable rests on the base line cy.
        Dim tumhatyuksekligi As Double = cy + kablodiameter / 2

        ' Both counts come from text parts and are converted implicitly; 0 is treated as 1, so
        ' every entry draws at least one cable.
        Dim kabloadet As Integer = tumhatasp(6)
        Dim satirsayisi As Integer = tumhatasp(2)

        If kabloadet = 0 Then kabloadet = 1
        If satirsayisi = 0 Then satirsayisi = 1
        ' Example with diameter 5, z = 1, satirsayisi 3 and kabloadet 2: centres at cx, +12 and
        ' +24, then +19 to the next group at +43, +55 and +67. The return value is cx + 67.
        For al As Integer = 0 To kabloadet - 1 Step 1
            For bl As Integer = 0 To satirsayisi - 1 Step 1
                If Not measureOnly Then
                    kokpoints.Add(New Vector(cx, tumhatyuksekligi, (kablodiameter / 2)))

                    CircleOutline(New Vector(cx, tumhatyuksekligi), kablodiameter / 2, 0.1)

                    KabloSayAdedi += 1

                    ' The pipe circle also rests on cy, below the cable centre.
                    If borulu Then
                        Dim boruyar As Double = boruCapi / 10

                        CircleOutline(New Vector(cx, cy + (boruyar / 2)), boruyar / 2, 0.1)
                        BoruAdedi += 1
                    End If
                    ' Cables without tumhataVar are filled solid; the others get three dots of
                    ' radius d/7 at offsets d/5 in a triangle.
                    If Not trafogrubu Then

                        FilledCircle(New Vector(cx, tumhatyuksekligi), kablodiameter / 2, 0.1)
                    Else
                        For z1 As Integer = 1 To 3 Step 1
                            Dim cx1 As Double = 0
                            Dim cy1 As Double = 0
                            Select Case z1
                                Case 1
                                    cx1 = -kablodiameter / 5
                                    cy1 = -kablodiameter / 5
                                Case 2
                                    cx1 = kablodiameter / 5
                                    cy1 = -kablodiameter / 5
                                Case 3
                                    cx1 = 0
                                    cy1 = kablodiameter / 5
                            End Select
                            FilledCircle(New Vector(cx + cx1, tumhatyuksekligi + cy1), kablodiameter / 7, 0.1)
                        Next
                    End If
                End If
                ' Within a group the step is 7·z + d for small cables (an edge gap of 7, or 10.5
                ' with pipes) and 2d for large ones.
                If bl < satirsayisi - 1 Then
                    If kablodiameter <= 7 Then
                        cx += (7 * z + kablodiameter)
                    Else
                        cx += kablodiameter + kablodiameter
                    End If

                End If
            Next
            ' Between groups the edge gap is 14 for small cables or 2d for large ones.
            If al < kabloadet - 1 Then
                If kablodiameter <= 7 Then
                    cx += 14 + kablodiameter
                Else
                    cx += kablodiameter + kablodiameter + kablodiameter
                End If
            End If
        Next
        If measureOnly Then
            Return cx
        Else

            ' Only the drawing pass moves the shared cursor.
            If Not measureOnly Then
                Me.cx = cx
                Me.cy = cy

            End If
            Return cx
        End If
    End Function

    ''' <summary>
    ''' Measures every entry from the current cursor without drawing and returns the sum of the
    ''' last-centre x values, with each entry starting from the same cx. drawalt sets cx to 0 and cy
    ''' to 10 before calling.
    ''' </summary>
    Public Function GetGenislik(gerilim As gerilimtip) As Double


        Dim genislik As Double = 0
        For x = 0 To Kablolar.Count - 1
            Dim b = Kablolar.Item(x)
            Dim kablocapi = b.Split(";")(3) / 10
            Dim tumhataVar As Boolean = False
            Dim tumhatasp = b.Split(";")(4).Split("|")
            If tumhatasp.Count > 1 Then
                ' Part 1 is upper-cased here without the EX replacement that drawalt applies.
                If tumhatasp(1).ToUpper.Contains(My_Language.aMC) Then
                Else
                    tumhataVar = True
                End If
            End If
            If gerilim = gerilim Then
                genislik += kabloolustur(cx, cy, tumhatasp, kablocapi, True, tumhataVar)
            End If

        Next
        Return genislik
    End Function
    ''' <summary>
    ''' Uses KanalBoyut from the last drawalt. The box starts half the bottom width left of Origin
    ''' and half the top width below it, with width 2·X and height 2·Z.
    ''' </summary>
    Public Overrides Sub BBoxupdate()
        BOundingBox.X = Origin.X - KanalBoyut.X / 2
        BOundingBox.Y = Origin.Y - KanalBoyut.Y / 2
        BOundingBox.Width = KanalBoyut.X * 2
        BOundingBox.Height = KanalBoyut.Z * 2
    End Sub

    ''' <summary>
    ''' Preview only: offsets Origin, redraws through the same transform as Draw (translating by
    ''' Origin.Z as well), then restores the saved copy. Nothing moves until MoveEnd.
    ''' </summary>
    Public Overrides Sub Move(dx As Double, dy As Double, dz As Double)
        Dim OldOri As New Vector(Origin.X, Origin.Y, Origin.Z)
        Origin.X = Origin.X + dx
        Origin.Y = Origin.Y + dy
        Origin.Z = Origin.Z + dz
        Gl.glPushMatrix()
        Gl.glTranslated(Origin.X, Origin.Y, Origin.Z)
        If Angle.Z <> 0 Then Gl.glRotated(Angle.Z, 0, 0, 1)
        Gl.glScalef(Scale.Y, Scale.Y, 1)
        drawalt()
        Gl.glPopMatrix()
        Origin = OldOri
    End Sub

    ''' <summary>
    ''' Applies the displacement that Move only previewed.
    ''' </summary>
    Public Overrides Sub MoveEnd(dx As Double, dy As Double, dz As Double)
        Origin.X = Origin.X + dx
        Origin.Y = Origin.Y + dy
        Origin.Z = Origin.Z + dz
    End Sub

    ''' <summary>
    ''' Runs drawalt with explodeMode set, so each primitive becomes its own entity. Finally clears
    ''' the flag even if drawing throws, so later draws go back to GL.
    ''' </summary>
    Public Sub Explode()
        explodeMode = True
        Try
            Me.drawalt()
        Finally
            explodeMode = False
        End Try
    End Sub
End Class

End Namespace
