' Stand-in for the CAD application that hosts ObjLib and DxfLib (a host program is not rebuilt
' here). ObjLib reaches the open document only late-bound through ActiveDocHost.ActiveDoc1; this
' class serves the members ObjLib calls, under the names it calls, and holds plain tables behind
' them. DxfLib reaches the document only through hidden names, which this stand-in does not serve.
Imports ObjLib

Namespace CadHost
''' <summary>The open document.</summary>
Public Class HostDocument
    ''' <summary>The drawing a DWG viewer opened (an ACadSharp CadDocument) and its wrappers.</summary>
    Public Property AcadDoc As Object
    Public Property AcadDocEntList As Object
    ''' <summary>The document's line type scale.</summary>
    Public Property aGI As Double = 1
    ''' <summary>Line types.</summary>
    Public ReadOnly Cy As New LineTypes
    ''' <summary>Layers, as Cx.CW.Bi(name).</summary>
    Public ReadOnly Cx As New LayerManager
    Public ReadOnly TextStyles As New TextStyleTable
    ''' <summary>Raster images installed in the document, by name.</summary>
    Public ReadOnly InstalledImages As New Dictionary(Of String, InstalledImageStructure)
    Private ReadOnly view As New ViewPort

    Public Function GetActiveLViewPort() As ViewPort
        Return view
    End Function

    Public Function GetInstalledImageIndex(ByVal name As String) As Boolean
        Return InstalledImages.ContainsKey(name)
    End Function

    Public Function GetInstalledImage(ByVal name As String) As InstalledImageStructure
        Return InstalledImages(name)
    End Function
End Class

''' <summary>The view: zoom (ViewSize) and the point the view is centred on (SnapPoint).</summary>
Public Class ViewPort
    Public Property ViewSize As New Vector(1, 1, 0)
    Public Property SnapPoint As Vector
End Class

Public Class LayerManager
    Public ReadOnly CW As New LayerTable
End Class

Public Class LayerTable
    Inherits Dictionary(Of String, Layers)

    Public Function Bi(ByVal name As String) As Layers
        Return Me(name)
    End Function
End Class

''' <summary>Text styles by name; a name the table lacks gets the Standard style.</summary>
Public Class TextStyleTable
    Inherits Dictionary(Of String, TextStylesInfo)

    Public Sub New()
        Add("Standard", New TextStylesInfo With {.Name = "Standard"})
    End Sub

    Public Function GetTextStyle(ByVal name As String) As TextStylesInfo
        If name IsNot Nothing AndAlso ContainsKey(name) Then Return Me(name)
        Return Me("Standard")
    End Function
End Class

''' <summary>Line types by name, numbered from 1 in the order they were added.</summary>
Public Class LineTypes
    Private ReadOnly items As New Collection

    Default Public ReadOnly Property Item(ByVal index As Integer) As CizgiTipi
        Get
            Return CType(items(index), CizgiTipi)
        End Get
    End Property

    ''' <summary>The count.</summary>
    Public ReadOnly Property cD As Integer
        Get
            Return items.Count
        End Get
    End Property

    ''' <summary>Adds a line type under a name.</summary>
    Public Sub dM(ByVal lineType As CizgiTipi, ByVal name As String)
        items.Add(lineType, name)
    End Sub

    ''' <summary>Whether a line type of that name is held.</summary>
    Public Function BI(ByVal name As String) As Boolean
        Return items.Contains(name)
    End Function

    ''' <summary>Whether a line type of that name is held.</summary>
    Public Function ef(ByVal name As String) As Boolean
        Return items.Contains(name)
    End Function

    ''' <summary>The line type of that name.</summary>
    Public Function cH(ByVal name As String) As CizgiTipi
        Return CType(items(name), CizgiTipi)
    End Function
End Class
End Namespace
