Imports System.Runtime.InteropServices
Imports CadHost
Imports ObjLib
Imports Tao.OpenGl

' The cable trench (KanalEnt) as the host places it: on a layer of a host document that holds the
' host's ByLayer line type (My_Language.cb) and the layer My_Language.BW. Expected numbers are
' worked out from the layout rules in KanalEnt.vb. Every entry below is one row of one group unless
' said otherwise; diameters are in tenths (50 is 5).
<Collection("ObjLib state")>
Public Class KanalEntTests
    Private doc As HostDocument

    Private Function NewDoc() As Layers
        Gl.Reset()
        ActiveDocHost.ColorDrawing = False
        ActiveDocHost.clipregionvar = False
        doc = New HostDocument
        doc.Cy.dM(New CizgiTipi With {.name = My_Language.cb}, My_Language.cb)
        Dim layer As New Layers With {.Name = My_Language.BW, .LineType = New CizgiTipi With {.name = "Continuous"}}
        doc.Cx.CW.Add(My_Language.BW, layer)
        ActiveDocHost.ActiveDoc1 = doc
        Return layer
    End Function

    ' Field 1 picks the group, field 3 is the diameter, parts 2 and 6 of field 4 the rows and groups.
    Private Shared Function Kablo(grp As Integer, tenths As Integer, Optional rows As Integer = 1, Optional groups As Integer = 1) As String
        Return "k;" & grp & ";0;" & tenths & ";0|0|" & rows & "|0|0|0|" & groups
    End Function

    Private Shared Function Place(layer As Layers, sideBySide As Boolean, ParamArray kablolar As String()) As KanalEnt
        Dim k As New KanalEnt(New Vector(1000, 2000), New Vector(1, 1, 1), New Vector(0, 0, 0), "", 1, layer,
                              New AciColor(256), layer.LineType, LineWeight.ByLayer)
        k.Kablolar.AddRange(kablolar)
        k.og_ag_yanyana = sideBySide
        k.kablolar_poly_list = New List(Of PolyLineObj)
        Return k
    End Function

    ' The first vertex of each of the first n open circles drawn: a cable or pipe centre plus (r, 0).
    Private Shared Function Circles(n As Integer) As List(Of Double())
        Return Gl.Primitives.Where(Function(p) p.Mode = Gl.GL_LINE_LOOP).Take(n).Select(Function(p) p.Vertices(0)).ToList()
    End Function

    Private Shared Sub AssertAt(x As Double, y As Double, v As Double())
        Assert.Equal(x, v(0), 6)
        Assert.Equal(y, v(1), 6)
    End Sub

    Private Shared Function Held(layer As Layers) As List(Of Object)
        Return layer.CollectionEntities.Select(Function(h) GCHandle.FromIntPtr(h).Target).ToList()
    End Function

    Private Shared Function Price(etiket As String, d As Double?) As PolyLineObj
        Dim p As New PolyLineObj With {.Etiket = etiket}
        p.Attributes(My_Language.X_D) = New EntityAttribute With {.DefaultValue = etiket}
        If d.HasValue Then p.Attributes(My_Language.aen) = New EntityAttribute With {.DefaultValue = New kablotipleri With {.D = d.Value}}
        Return p
    End Function

    <Fact>
    Public Sub PlacedTrench_Draws_GivesWidth_AndMoves()
        Dim layer = NewDoc()
        ' Three cables of 5 in the first group and two of 6 in the second, side by side.
        Dim k = Place(layer, True, Kablo(1, 50), Kablo(0, 60), Kablo(2, 50), Kablo(0, 60), Kablo(1, 50))
        k.KanalBoyut.Z = 80
        k.kablolar_poly_list.Add(Price("E1", 12))
        Assert.Same(k, Held(layer).Single())

        k.Draw()
        ' Group 1: centres 9.5, 28.5, 47.5 (edge 7, gaps 14), right end 50 + 7 = 57; group 2 starts
        ' one more clearance on, at 64: centres 67, 87, right end 90 + 7 = 97, so the width is 100.
        Dim c = Circles(5)
        AssertAt(1012, 2012.5, c(0)) : AssertAt(1031, 2012.5, c(1)) : AssertAt(1050, 2012.5, c(2))
        AssertAt(1070, 2013, c(3)) : AssertAt(1090, 2013, c(4))
        Assert.Equal(New Vector(100, 120, 80), k.KanalBoyut)
        ' Span 90 - 7 = 83: shift (100 - 83) / 2 - 7 = 1.5, so the bottom runs from -1.5 to 98.5.
        Dim bottom = Gl.Primitives.First(Function(p) p.Mode = Gl.GL_LINES)
        AssertAt(998.5, 2000, bottom.Vertices(0)) : AssertAt(1098.5, 2000, bottom.Vertices(1))
        ' The labels went through the shared drawer; the last is the gap between the last two cables.
        Assert.Same(layer, ActiveDocHost.TextObj._Layer)
        Assert.Equal("14", ActiveDocHost.TextObj.textStr)
        Assert.Equal(1, ActiveDocHost.TextObj.WidthFactor)

        Gl.Reset()
        k.Move(5, 5, 0)
        bottom = Gl.Primitives.First(Function(p) p.Mode = Gl.GL_LINES)
        AssertAt(1003.5, 2005, bottom.Vertices(0))
        Assert.Equal(New Vector(1000, 2000), k.Origin)
        k.MoveEnd(5, 5, 0)
        k.BBoxupdate()
        Assert.Equal(New Vector(1005, 2005), k.Origin)
        Assert.Equal(New Drawing.RectangleF(955, 1945, 200, 160), k.BOundingBox)
    End Sub

    <Fact>
    Public Sub Constructor_ResolvesLineTypeAndLayer_AndRegistersOnlyAboveIdZero()
        Dim bw = NewDoc()
        doc.aGI = 2.5
        Dim dashed As New CizgiTipi With {.name = "DASHED"}
        doc.Cy.dM(dashed, "DASHED")
        Dim layer As New Layers With {.LineType = New CizgiTipi With {.name = "L"}}
        Dim make = Function(id As Integer, lt As CizgiTipi) New KanalEnt(New Vector(0, 0), New Vector(1, 1), New Vector(0, 0), "", id, layer, New AciColor(256), lt, LineWeight.ByLayer)

        ' cb and cC defer to the layer's line type.
        Dim k = make(1, New CizgiTipi With {.name = My_Language.cC})
        Assert.Same(layer.LineType, k.MyLineType)
        Assert.Equal(2.5, k._LineTypeScale)
        ' Any other name takes the host's cb line type.
        Assert.Same(doc.Cy.cH(My_Language.cb), make(2, dashed).MyLineType)
        ' No line type: Cy(1) (here cb, so the layer's type) on the BW layer.
        k = make(3, Nothing)
        Assert.Same(bw, k._Layer)
        Assert.Same(bw.LineType, k.MyLineType)
        Assert.Same(k, Held(bw).Single())
        ' ID 0: nothing resolved and not registered, though a handle is allocated.
        k = make(0, dashed)
        Assert.Same(dashed, k.MyLineType)
        Assert.Same(k, GCHandle.FromIntPtr(k.Handle).Target)
        Assert.Equal(2, layer.CollectionEntities.Count)
    End Sub

    <Fact>
    Public Sub Draw_AddsDashedTypeOnce_AndKeepsTrenchOrLayerColourAndWeight()
        Dim layer = NewDoc()
        layer.color = New AciColor(1)
        layer.Kalinlik = 3
        Dim k = Place(layer, False, Kablo(1, 50))
        k.Draw()
        Dim dashed = doc.Cy.cH(My_Language.aMa)
        Assert.Equal(My_Language.aMa, dashed.name)
        Assert.Equal(2, dashed.id)
        k.Draw()
        Assert.Equal(2, doc.Cy.cD)

        ' ByLayer colour (256) and weight: everything red, walls at the layer's width, dimensions at 1.
        Assert.All(Gl.Primitives, Sub(p) Assert.Equal({1.0F, 0, 0, 1}, p.Color))
        Dim lines = Gl.Primitives.Where(Function(p) p.Mode = Gl.GL_LINES).ToList()
        Assert.Equal(3, lines(0).LineWidth)
        Assert.True(lines(4).Stippled)
        Assert.Equal(1, lines(4).LineWidth)

        ' Own colour and weight.
        k._Color = New AciColor(3)
        k._LineWeight = 25
        k.kalinlik = 2
        Gl.Reset()
        k.Draw()
        Assert.All(Gl.Primitives, Sub(p) Assert.Equal({0F, 1, 0, 1}, p.Color))
        Assert.Equal(2, Gl.Primitives.First(Function(p) p.Mode = Gl.GL_LINES).LineWidth)

        ' A true colour is drawn as it is.
        k._Color = New AciColor(0.5F, 0.25F, 1.0F)
        Gl.Reset()
        k.Draw()
        Assert.All(Gl.Primitives, Sub(p) Assert.Equal({0.5F, 0.25F, 1, 1}, p.Color))

        ' ColorDrawing keeps the colour the caller set.
        ActiveDocHost.ColorDrawing = True
        Gl.Reset()
        Gl.glColor3f(0, 0, 1)
        k.Draw()
        ActiveDocHost.ColorDrawing = False
        Assert.All(Gl.Primitives, Sub(p) Assert.Equal({0F, 0, 1, 1}, p.Color))
    End Sub

    <Fact>
    Public Sub GetGenislik_SumsTheSpansInsideEachEntry()
        Dim k = Place(NewDoc(), False, Kablo(1, 50, 3, 2), Kablo(0, 100, 2, 2))
        ' 5: rows step 7 + 5 = 12, groups 14 + 5 = 19: 2 * 2 * 12 + 19 = 67.
        ' 10: rows step 20, groups 30: 2 * 20 + 30 = 70.
        Assert.Equal(137, k.GetGenislik(gerilimtip.kV_1))
    End Sub

    <Fact>
    Public Sub Layout_SmallLargePipesRowsAndGroups_WithMinimumAndRoundedWidth()
        Dim layer = NewDoc()
        ' Small cable, two rows, in pipes of 10: first centre 7 + 2.5, rows step 7 * 1.5 + 5 = 15.5;
        ' each pipe rests on the baseline 10. Right end 25 + 2.5 + 7 = 34.5: width 40 at least.
        Dim k = Place(layer, False, Kablo(1, 50, 2))
        k.borulu = True
        k.boruCapi = 100
        k.Draw()
        Dim c = Circles(4)
        AssertAt(1012, 2012.5, c(0)) : AssertAt(1014.5, 2015, c(1))
        AssertAt(1027.5, 2012.5, c(2)) : AssertAt(1030, 2015, c(3))
        Assert.Equal(New Vector(40, 60, 0), k.KanalBoyut)

        ' Large cable of 10, two rows in two groups: first centre 15, rows step 20, groups 30;
        ' right end 85 + 5 + 10 = 100. Its fill: three circles of 10 / 7 offset by 10 / 5.
        k = Place(layer, True, Kablo(1, 100, 2, 2))
        Gl.Reset()
        k.Draw()
        c = Circles(4)
        AssertAt(1020, 2015, c(0)) : AssertAt(1040, 2015, c(1)) : AssertAt(1070, 2015, c(2)) : AssertAt(1090, 2015, c(3))
        Dim fill = Gl.Primitives.Where(Function(p) p.Mode = Gl.GL_POLYGON).Take(3).Select(Function(p) p.Vertices(0)).ToList()
        AssertAt(1015 - 2 + 10 / 7, 2015 - 2, fill(0)) : AssertAt(1015 + 2 + 10 / 7, 2013, fill(1)) : AssertAt(1015 + 10 / 7, 2017, fill(2))
        Assert.Equal(100, k.KanalBoyut.X)

        ' Two large cables of 7.2: centres 10.8 and 32.4, right end 36 + 7.2 = 43.2: rounded up to 50.
        k = Place(layer, True, Kablo(1, 72), Kablo(1, 72))
        k.Draw()
        Assert.Equal(New Vector(50, 70, 0), k.KanalBoyut)

        ' Large cables of 10 in the second group step as in the first: centres 15 and 45, right
        ' end 60.
        k = Place(layer, True, Kablo(0, 100), Kablo(0, 100))
        Gl.Reset()
        k.Draw()
        c = Circles(2)
        AssertAt(1020, 2015, c(0)) : AssertAt(1050, 2015, c(1))
        Assert.Equal(60, k.KanalBoyut.X)
    End Sub

    <Fact>
    Public Sub Layout_StackedPutsSecondGroupOnItsOwnRow()
        Dim layer = NewDoc()
        ' Stacked: the second row's baseline is 10 + 5 + 10 + 5 + 10 = 40, and the width is the
        ' first row's, 57, rounded to 60; centred with (60 - 50) / 2 - 7 < 0, so from x = 0. The
        ' second row starts 7 in, as the first does: centres 10 and 30.
        Dim k = Place(layer, False, Kablo(1, 50), Kablo(1, 50), Kablo(1, 50), Kablo(0, 60), Kablo(0, 60))
        k.Draw()
        Dim c = Circles(5)
        Assert.All(c.Take(3), Sub(v) Assert.Equal(2012.5, v(1), 6))
        AssertAt(1013, 2043, c(3)) : AssertAt(1033, 2043, c(4))
        Assert.Equal(New Vector(60, 80, 0), k.KanalBoyut)
        AssertAt(1000, 2000, Gl.Primitives.First(Function(p) p.Mode = Gl.GL_LINES).Vertices(0))
    End Sub

    <Fact>
    Public Sub Explode_CreatesLinesCirclesFillsAndLabels_DashedOnesScaled()
        Dim layer = NewDoc()
        layer.color = New AciColor(1)
        ' A document that already holds the dashed type, with segments.
        Dim dashed As New CizgiTipi With {.name = My_Language.aMa}
        LineTypeForm.CizgiTipiStringSegmentEkle("A,.5,-.25", 1, dashed.segments)
        doc.Cy.dM(dashed, My_Language.aMa)
        Dim k = Place(layer, False, Kablo(1, 50, 2))
        k.KanalBoyut.Z = 80
        k.borulu = True
        k.boruCapi = 100
        k.tuvanen = True
        k.YolKenari = My_Language.BZ
        k.kablolar_poly_list.AddRange({Price("E1", 12), Price("E2", Nothing)})
        k.Explode()

        Dim ents = Held(layer)
        Dim lines = ents.OfType(Of ObjLib.Line)().ToList()
        Dim polys = ents.OfType(Of PolyLineObj)().ToList()
        Assert.Equal(32 + 3 + 2, lines.Count)
        Assert.Equal(2 + 2, polys.Where(Function(p) Not p._Filled).Count())
        Assert.Equal(2 * 3 + 12 + 2, polys.Where(Function(p) p._Filled).Count())
        ' Pipe, road side, tray and one priced label over the 20 fixed ones, and 3 for the pair.
        Assert.Equal(20 + 4 + 3, ents.OfType(Of TextObj)().Count())
        Assert.Equal(1 + 37 + 4 + 20 + 27, ents.Count)
        ' The dashed lines: two under each dimension, the depth's two.
        Dim scaled = lines.Where(Function(l) l.LinetypeScale = 0.2).ToList()
        Assert.Equal(6, scaled.Count)
        Assert.All(scaled, Sub(l) Assert.Same(dashed, l.MyLineType))
        Assert.All(lines.Except(scaled), Sub(l) Assert.Same(doc.Cy.cH(My_Language.cb), l.MyLineType))

        ' The bottom wall from -0 to 40 (span 34.5 - 7 = 27.5 leaves no shift), boxed.
        Assert.Equal(New Drawing.RectangleF(1000, 2000, 40, 0), lines(0).BOundingBox)
        Assert.Empty(Gl.Primitives)
        ' A fill's list fills it in the trench's ByLayer colour: the layer's red.
        Gl.glCallList(polys.First(Function(p) p._Filled).GlID)
        Assert.Equal({1.0F, 0, 0, 1}, Gl.Primitives.Single(Function(p) p.Mode = Gl.GL_TRIANGLES).Color)

        ' A trench with no cables yet is still drawn, 40 wide and centred (from -20 to 20), and
        ' explodes.
        Dim empty = Place(layer, False)
        Gl.Reset()
        empty.Draw()
        AssertAt(1020, 2000, Gl.Primitives.First(Function(p) p.Mode = Gl.GL_LINES).Vertices(1))
        empty.Explode()
        Assert.True(Held(layer).Count > ents.Count + 1)
    End Sub
End Class
