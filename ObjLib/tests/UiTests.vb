Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports ObjLib

''' <summary>
''' Light and Dark carry descriptions and Plain carries none, so the tests reach both the
''' description path and the field-name fallback.
''' </summary>
Public Enum Shade
    <Description("Light grey")> Light
    <Description("Dark grey")> Dark
    Plain
End Enum

''' <summary>
''' TypeDescriptor and PropertyGrid read these TypeConverter attributes to choose the converters
''' under test. Point starts as "Bitis", one of the names ListTypeConverter offers.
''' </summary>
Public Class ShadeHolder
    <TypeConverter(GetType(EnumDescriptionTypeConverter))>
    Public Property Kind As Shade = Shade.Light
    <TypeConverter(GetType(ListTypeConverter))>
    Public Property Point As String = "Bitis"
End Class

<Collection("ObjLib state")>
Public Class UiTests
    ''' <summary>
    ''' Gathers every distinct colour inside r. Rectangle.Right and Bottom lie just outside it,
    ''' hence the "- 1". A set lets an assert ask whether a colour appears anywhere in the area,
    ''' wherever it lies.
    ''' </summary>
    Private Shared Function Colours(ByVal bmp As Bitmap, ByVal r As Rectangle) As HashSet(Of Color)
        Dim s As New HashSet(Of Color)
        For x As Integer = r.Left To r.Right - 1
            For y As Integer = r.Top To r.Bottom - 1
                s.Add(bmp.GetPixel(x, y))
            Next
        Next
        Return s
    End Function

    ''' <summary>
    ''' Renders the strip at its laid-out size into a new bitmap, which the caller must dispose. It
    ''' is only meaningful after the owning form has been shown.
    ''' </summary>
    Private Shared Function Drawn(ByVal ts As ToolStrip) As Bitmap
        Dim bmp As New Bitmap(ts.Width, ts.Height)
        ts.DrawToBitmap(bmp, New Rectangle(0, 0, ts.Width, ts.Height))
        Return bmp
    End Function

    ''' <summary>The row of a property as a PropertyGrid on a shown form lists it.</summary>
    Private Shared Function GridRow(ByVal f As Form, ByVal shown As Object, ByVal label As String) As GridItem
        ' Showing the form and pumping messages lets the grid build its items. SelectedGridItem is
        ' then set, and its parent chain leads to the root.
        Dim grid As New PropertyGrid With {.Dock = DockStyle.Fill, .SelectedObject = shown}
        f.Controls.Add(grid)
        f.Show()
        Application.DoEvents()
        Dim root As GridItem = grid.SelectedGridItem
        While root.Parent IsNot Nothing
            root = root.Parent
        End While
        ' The root's children are categories and theirs are property rows. Single throws unless
        ' exactly one row across all categories has this label.
        Return root.GridItems.Cast(Of GridItem).SelectMany(Function(c) c.GridItems.Cast(Of GridItem)).Single(Function(i) i.Label = label)
    End Function

    <Fact>
    Public Sub ColorClass_DrawsToolStripWithBlackTable_ColorTableGrayServesAProfessionalRenderer()
        ' Disposing the form disposes both strips with it.
        Using f As New Form
            Dim black As New ToolStrip With {.Renderer = New ColorClass, .GripStyle = ToolStripGripStyle.Visible}
            black.Items.AddRange({New ToolStripButton("A"), New ToolStripSeparator, New ToolStripButton("B")})
            Dim gray As New ToolStrip With {.Renderer = New ToolStripProfessionalRenderer(New ColorClass.ColorTableGray)}
            gray.Items.Add(New ToolStripButton("C"))
            f.Controls.AddRange({black, gray})
            f.Show()
            ' Lets the strips lay out their items before GripRectangle, Bounds and DrawToBitmap
            ' are read.
            Application.DoEvents()

            Using bmp As Bitmap = Drawn(black)
                Dim grip = Colours(bmp, black.GripRectangle)
                Assert.Contains(Color.FromArgb(111, 111, 111), grip)
                Assert.Contains(Color.FromArgb(255, 255, 255), grip)
                Dim separator = Colours(bmp, black.Items(1).Bounds)
                Assert.Contains(Color.FromArgb(200, 200, 200), separator)
                Assert.Contains(Color.FromArgb(235, 235, 235), separator)
                ' The transparent border draws no bottom line: the last row goes on with the background.
                Dim last As Color = bmp.GetPixel(bmp.Width - 10, bmp.Height - 1), above As Color = bmp.GetPixel(bmp.Width - 10, bmp.Height - 2)
                ' Sums the channel differences between the last two pixel rows. A drawn border
                ' line would push the sum well past 3.
                Assert.InRange(Math.Abs(CInt(last.R) - above.R) + Math.Abs(CInt(last.G) - above.G) + Math.Abs(CInt(last.B) - above.B), 0, 3)
            End Using

            ' The gray table's strip gradient runs from 100 at the top to 50 at the bottom. A hovered
            ' button's border is black at 212, so a little of what lies under it shows through.
            gray.Items(0).Select()
            Using bmp As Bitmap = Drawn(gray)
                ' The button's top-left pixel lies on its hover border.
                Dim border As Color = bmp.GetPixel(gray.Items(0).Bounds.Left, gray.Items(0).Bounds.Top)
                Assert.True(border.R = border.G AndAlso border.G = border.B)
                ' A grey check plus a range, not an exact value, since the border's blend depends
                ' on the gradient beneath it.
                Assert.InRange(border.R, 10, 60)
                ' The pixels sit 10 from the right edge, away from the button, so they show only
                ' the strip background.
                Dim top As Color = bmp.GetPixel(bmp.Width - 10, 0), bottom As Color = bmp.GetPixel(bmp.Width - 10, bmp.Height - 1)
                Assert.True(top.R = top.G AndAlso top.G = top.B AndAlso bottom.R = bottom.G AndAlso bottom.G = bottom.B)
                ' Ranges leave a few steps of slack for gradient rounding at the first and last
                ' rows.
                Assert.InRange(top.R, 95, 100)
                Assert.InRange(bottom.R, 50, 55)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub EnumDescriptionTypeConverter_ShowsAndReadsDescriptionsInAPropertyGrid()
        Dim holder As New ShadeHolder
        Using f As New Form
            Dim row As GridItem = GridRow(f, holder, "Kind")
            Dim conv As TypeConverter = row.PropertyDescriptor.Converter
            Assert.IsType(Of EnumDescriptionTypeConverter)(conv)
            ' The current value Light is shown as its description.
            Assert.Equal("Light grey", conv.ConvertToString(row.Value))
            ' Standard values come back in declaration order, each shown as the grid would list
            ' it.
            Assert.Equal({"Light grey", "Dark grey", "Plain"}, conv.GetStandardValues().Cast(Of Object).Select(Function(v) conv.ConvertToString(v)))
            ' Writes through the PropertyDescriptor, as the grid does when a dropdown entry is
            ' picked.
            row.PropertyDescriptor.SetValue(holder, conv.ConvertFromString("Dark grey"))
            Assert.Equal(Shade.Dark, holder.Kind)
        End Using
    End Sub

    <Fact>
    Public Sub EnumDescriptionTypeConverter_FallsBackForValuesWithoutDescriptionAndUnknownText()
        ' The converter is read straight from TypeDescriptor, so no grid or form is needed.
        Dim conv As TypeConverter = TypeDescriptor.GetProperties(GetType(ShadeHolder))("Kind").Converter
        ' No description: the field name; not a single field: its number.
        Assert.Equal("Plain", conv.ConvertToString(Shade.Plain))
        Assert.Equal("9", conv.ConvertToString(CType(9, Shade)))
        ' Text: a field name is read as well as a description; unknown text comes back unchanged.
        Assert.Equal(Shade.Plain, conv.ConvertFromString("Plain"))
        ' Unknown text raises no exception and comes back as the same string, not as a Shade.
        Assert.Equal("Pale", conv.ConvertFromString("Pale"))
        ' An enum value read in comes back as its description; a field name shown as text too.
        Assert.Equal("Dark grey", conv.ConvertFrom(Shade.Dark))
        Assert.Equal("Light grey", conv.ConvertTo("Light", GetType(String)))
    End Sub

    <Fact>
    Public Sub ListTypeConverter_OffersOnlyTheEnhNoktaTipNamesInAPropertyGrid()
        Using f As New Form
            ' The form only hosts the grid; the row's descriptor yields the converter chosen by
            ' the attribute.
            Dim conv As TypeConverter = GridRow(f, New ShadeHolder, "Point").PropertyDescriptor.Converter
            Assert.IsType(Of ListTypeConverter)(conv)
            Assert.True(conv.GetStandardValuesSupported())
            ' Exclusive means the grid allows only the listed values and no free text.
            Assert.True(conv.GetStandardValuesExclusive())
            ' Both the names and their order must match exactly.
            Assert.Equal({"Normal", "Baslangic", "Bitis", "Kazik", "Some"}, conv.GetStandardValues().Cast(Of String))
        End Using
    End Sub
End Class
