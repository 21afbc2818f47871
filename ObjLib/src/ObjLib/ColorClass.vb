' Gives Windows Forms tool strips and menus a custom colour scheme by handing a
' ProfessionalColorTable subclass to the professional renderer. ColorClass builds its base with a
' new ColorTableBlack. The base renderer reads that table's properties whenever it paints grips,
' separators, borders, gradients and highlights, and any property a table does not override keeps
' the base table's default. ColorTableGray is a much fuller table, and several of its properties
' return another of its own properties so linked surfaces change together. The tables hold no
' state: each read builds its Color afresh.
Imports System.Windows.Forms
Imports System.Drawing

Namespace ObjLib
''' <summary>
''' Assigning this renderer to a tool strip applies the black table's colours, while the painting
''' logic itself stays the professional renderer's.
''' </summary>
Public Class ColorClass : Inherits ToolStripProfessionalRenderer
    Public Sub New()
        ' The colour table is fixed here at construction, and the base renderer queries it on each
        ' paint, so the gray table takes effect only through a renderer built with a
        ' ColorTableGray instance.
        MyBase.New(New ColorTableBlack)

    End Sub

    ''' <summary>
    ''' Defers straight to the base painting, so the background comes from the table's
    ''' ToolStripGradient colours, which the black table leaves at their defaults; drawing added
    ''' before or after the base call would land under or over it.
    ''' </summary>
    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
        MyBase.OnRenderToolStripBackground(e)
    End Sub

    ''' <summary>
    ''' Also defers to the base, which paints with the table's ToolStripBorder colour; both tables
    ''' make that colour transparent.
    ''' </summary>
    Protected Overrides Sub OnRenderToolStripBorder(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
        MyBase.OnRenderToolStripBorder(e)
    End Sub

    ''' <summary>
    ''' Overrides only grip, separator and border colours; every other surface keeps the base
    ''' table's default.
    ''' </summary>
    Public Class ColorTableBlack : Inherits ProfessionalColorTable


        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Grip dots use a dark gray of 111 with a white highlight, the same pair ColorTableGray
        ''' uses.
        ''' </summary>
        Public Overrides ReadOnly Property GripDark As Color
            Get
                Return Color.FromArgb(111, 111, 111)
            End Get
        End Property

        Public Overrides ReadOnly Property GripLight As Color
            Get
                Return Color.White
            End Get
        End Property


        ''' <summary>
        ''' Separators are light here, with a dark line of 200 and a light line of 235, against 111
        ''' and 185 in the gray table.
        ''' </summary>
        Public Overrides ReadOnly Property SeparatorDark As Color
            Get
                Return Color.FromArgb(200, 200, 200)
            End Get
        End Property

        Public Overrides ReadOnly Property SeparatorLight As Color
            Get
                Return Color.FromArgb(235, 235, 235)
            End Get
        End Property

        ''' <summary>
        ''' Transparent hides the tool strip border without changing how the base draws it.
        ''' </summary>
        Public Overrides ReadOnly Property ToolStripBorder As Color
            Get
                Return Color.Transparent
            End Get
        End Property



    End Class

    ''' <summary>
    ''' A dark-gray theme that overrides button, check, menu, image margin, panel, drop-down and
    ''' overflow colours as well as grips and separators.
    ''' </summary>
    Public Class ColorTableGray : Inherits ProfessionalColorTable

        ''' <summary>
        ''' Selected, pressed and checked highlights and their borders are all plain white.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonSelectedHighlight As Color
            Get
                Return Color.White
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonSelectedHighlightBorder As Color
            Get
                Return Color.White
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonPressedHighlight As Color
            Get
                Return Color.White
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonPressedHighlightBorder As Color
            Get
                Return Color.White
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonCheckedHighlight As Color
            Get
                Return Color.White
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonCheckedHighlightBorder As Color
            Get
                Return Color.White
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonPressedBorder As Color
            Get
                Return Color.FromArgb(155, 155, 155)
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonSelectedBorder As Color
            Get
                ' With four arguments the first is alpha, so this is black at alpha 212 of 255: a
                ' slightly see-through border, unlike the opaque three-argument colours elsewhere.
                Return Color.FromArgb(212, 0, 0, 0)
            End Get
        End Property

        ''' <summary>
        ''' Checked buttons shade from 150,150,125 through 150,150,195 to 150,150,255, with only the
        ''' blue channel rising.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonCheckedGradientBegin As Color
            Get
                Return Color.FromArgb(150, 150, 125)
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonCheckedGradientMiddle As Color
            Get
                Return Color.FromArgb(150, 150, 195)
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonCheckedGradientEnd As Color
            Get
                Return Color.FromArgb(150, 150, 255)
            End Get
        End Property

        ''' <summary>
        ''' Selected buttons shade from 155 gray through 195 to white, and menu items reuse the
        ''' begin and end of this gradient.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonSelectedGradientBegin As Color
            Get
                Return Color.FromArgb(155, 155, 155)
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonSelectedGradientMiddle As Color
            Get
                Return Color.FromArgb(195, 195, 195)
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonSelectedGradientEnd As Color
            Get
                Return Color.FromArgb(255, 255, 255)
            End Get
        End Property

        ''' <summary>
        ''' Pressed buttons use a purple tint, running 155,100,155 through 250,150,250 to
        ''' 255,200,255.
        ''' </summary>
        Public Overrides ReadOnly Property ButtonPressedGradientBegin As Color
            Get
                Return Color.FromArgb(155, 100, 155)
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonPressedGradientMiddle As Color
            Get
                Return Color.FromArgb(250, 150, 250)
            End Get
        End Property

        Public Overrides ReadOnly Property ButtonPressedGradientEnd As Color
            Get
                Return Color.FromArgb(255, 200, 255)
            End Get
        End Property

        Public Overrides ReadOnly Property CheckBackground As Color
            Get
                Return Color.FromArgb(198, 198, 198)
            End Get
        End Property

        Public Overrides ReadOnly Property CheckSelectedBackground As Color
            Get
                Return Color.FromArgb(158, 158, 158)
            End Get
        End Property

        ''' <summary>
        ''' Reads CheckSelectedBackground, so pressed and selected checks share the same 158 gray,
        ''' and changing that property changes both.
        ''' </summary>
        Public Overrides ReadOnly Property CheckPressedBackground As Color
            Get
                Return CheckSelectedBackground
            End Get
        End Property

        Public Overrides ReadOnly Property GripDark As Color
            Get
                Return Color.FromArgb(111, 111, 111)
            End Get
        End Property

        Public Overrides ReadOnly Property GripLight As Color
            Get
                Return Color.White
            End Get
        End Property

        ''' <summary>
        ''' The image margin is a flat 158 gray because its begin, middle and end are equal.
        ''' </summary>
        Public Overrides ReadOnly Property ImageMarginGradientBegin As Color
            Get
                Return Color.FromArgb(158, 158, 158)
            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginGradientMiddle As Color
            Get
                Return Color.FromArgb(158, 158, 158)
            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginGradientEnd As Color
            Get
                Return Color.FromArgb(158, 158, 158)
            End Get
        End Property

        ''' <summary>
        ''' The revealed margin chains back to ImageMarginGradientBegin, and its middle and end read
        ''' this begin, so all three revealed colours follow that one value of 158 gray.
        ''' </summary>
        Public Overrides ReadOnly Property ImageMarginRevealedGradientBegin As Color
            Get
                Return ImageMarginGradientBegin
            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginRevealedGradientMiddle As Color
            Get
                Return ImageMarginRevealedGradientBegin
            End Get
        End Property

        Public Overrides ReadOnly Property ImageMarginRevealedGradientEnd As Color
            Get
                Return ImageMarginRevealedGradientBegin
            End Get
        End Property

        ''' <summary>
        ''' Menu strips shade from 255,0,100 at the start to a dark gray of 70 at the end.
        ''' </summary>
        Public Overrides ReadOnly Property MenuStripGradientBegin As Color
            Get
                Return Color.FromArgb(255, 0, 100)
            End Get
        End Property

        Public Overrides ReadOnly Property MenuStripGradientEnd As Color
            Get
                Return Color.FromArgb(70, 70, 70)
            End Get
        End Property

        Public Overrides ReadOnly Property MenuItemSelected As Color
            Get
                Return Color.FromArgb(155, 155, 155)
            End Get
        End Property

        Public Overrides ReadOnly Property MenuItemBorder As Color
            Get
                Return Color.FromArgb(200, 200, 200)
            End Get
        End Property

        Public Overrides ReadOnly Property MenuBorder As Color
            Get
                Return Color.FromArgb(230, 230, 230)
            End Get
        End Property

        ''' <summary>
        ''' Selected menu items borrow the button selected gradient, 155 gray to white, so they
        ''' highlight the same way buttons do.
        ''' </summary>
        Public Overrides ReadOnly Property MenuItemSelectedGradientBegin As Color
            Get
                Return ButtonSelectedGradientBegin
            End Get
        End Property

        Public Overrides ReadOnly Property MenuItemSelectedGradientEnd As Color
            Get
                Return ButtonSelectedGradientEnd
            End Get
        End Property

        ''' <summary>
        ''' Pressed menu items darken from 150 through 130 to 100.
        ''' </summary>
        Public Overrides ReadOnly Property MenuItemPressedGradientBegin As Color
            Get
                Return Color.FromArgb(150, 150, 150)
            End Get
        End Property

        Public Overrides ReadOnly Property MenuItemPressedGradientMiddle As Color
            Get
                Return Color.FromArgb(130, 130, 130)
            End Get
        End Property

        Public Overrides ReadOnly Property MenuItemPressedGradientEnd As Color
            Get
                Return Color.FromArgb(100, 100, 100)
            End Get
        End Property

        ''' <summary>
        ''' Rafting containers run from a near-black 50 to white.
        ''' </summary>
        Public Overrides ReadOnly Property RaftingContainerGradientBegin As Color
            Get
                Return Color.FromArgb(50, 50, 50)
            End Get
        End Property

        Public Overrides ReadOnly Property RaftingContainerGradientEnd As Color
            Get
                Return Color.White
            End Get
        End Property

        Public Overrides ReadOnly Property SeparatorDark As Color
            Get
                Return Color.FromArgb(111, 111, 111)
            End Get
        End Property

        Public Overrides ReadOnly Property SeparatorLight As Color
            Get
                Return Color.FromArgb(185, 185, 185)
            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripBorder As Color
            Get
                Return Color.Transparent
            End Get
        End Property

        ''' <summary>
        ''' Drop-down backgrounds are a flat 188 gray.
        ''' </summary>
        Public Overrides ReadOnly Property ToolStripDropDownBackground As Color
            Get
                Return Color.FromArgb(188, 188, 188)
            End Get
        End Property

        ''' <summary>
        ''' Tool strips darken from 100 through 88 to 50.
        ''' </summary>
        Public Overrides ReadOnly Property ToolStripGradientBegin As Color
            Get
                Return Color.FromArgb(100, 100, 100)
            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripGradientMiddle As Color
            Get
                Return Color.FromArgb(88, 88, 88)
            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripGradientEnd As Color
            Get
                Return Color.FromArgb(50, 50, 50)
            End Get
        End Property

        ''' <summary>
        ''' Content and tool strip panels both start at 100 gray, and the content panel ends at
        ''' white.
        ''' </summary>
        Public Overrides ReadOnly Property ToolStripContentPanelGradientBegin As Color
            Get
                Return Color.FromArgb(100, 100, 100)
            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripContentPanelGradientEnd As Color
            Get
                Return Color.FromArgb(255, 255, 255)
            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripPanelGradientBegin As Color
            Get
                Return Color.FromArgb(100, 100, 100)
            End Get
        End Property

        ''' <summary>
        ''' Ends on MenuStripGradientEnd, so the panel gradient finishes in the same dark 70 gray as
        ''' menu strips and follows that value if it changes.
        ''' </summary>
        Public Overrides ReadOnly Property ToolStripPanelGradientEnd As Color
            Get
                Return MenuStripGradientEnd
            End Get
        End Property

        ''' <summary>
        ''' Overflow buttons repeat the tool strip gradient's 100, 88 and 50 as literal copies
        ''' rather than references, so editing one trio does not update the other.
        ''' </summary>
        Public Overrides ReadOnly Property OverflowButtonGradientBegin As Color
            Get
                Return Color.FromArgb(100, 100, 100)
            End Get
        End Property

        Public Overrides ReadOnly Property OverflowButtonGradientMiddle As Color
            Get
                Return Color.FromArgb(88, 88, 88)
            End Get
        End Property

        Public Overrides ReadOnly Property OverflowButtonGradientEnd As Color
            Get
                Return Color.FromArgb(50, 50, 50)
            End Get
        End Property
    End Class
End Class
End Namespace
