Namespace ObjLib
''' <summary>One outline to fill: its points in order and the region it belongs to.</summary>
Public Class reginfo
    Public SegmentPtler As Vector()
    Public RegionNo As Integer
End Class

''' <summary>A triangle as three indices into the outline's points.</summary>
Public Structure TriangleEski
    Public P1 As Integer
    Public P2 As Integer
    Public P3 As Integer
End Structure

''' <summary>Splits simple polygons (convex or concave) into triangles by clipping ears.</summary>
Public Class TriangulateEarClipping
    ''' <summary>
    ''' Each item of regions is a reginfo; triangle indices count through the regions' points in
    ''' order, so with one region they index its SegmentPtler. Repeated consecutive points (a
    ''' closing point equal to the first) are skipped. Nothing when no triangle results.
    ''' </summary>
    Public Shared Function Triangulate(ByVal regions As Collection) As List(Of TriangleEski)
        Dim result As New List(Of TriangleEski)
        Dim offset As Integer = 0
        For Each region As reginfo In regions
            Dim pts As Vector() = region.SegmentPtler
            Dim idx As New List(Of Integer)
            For i As Integer = 0 To pts.Length - 1
                If idx.Count = 0 OrElse Not SamePoint(pts(idx(idx.Count - 1)), pts(i)) Then idx.Add(i)
            Next
            If idx.Count > 1 AndAlso SamePoint(pts(idx(0)), pts(idx(idx.Count - 1))) Then idx.RemoveAt(idx.Count - 1)
            Dim area As Double = 0
            For i As Integer = 0 To idx.Count - 1
                Dim a As Vector = pts(idx(i)), b As Vector = pts(idx((i + 1) Mod idx.Count))
                area += a.X * b.Y - b.X * a.Y
            Next
            Dim orient As Double = Math.Sign(area)
            While idx.Count >= 3
                Dim clipped As Boolean = False
                For i As Integer = 0 To idx.Count - 1
                    Dim ip As Integer = idx((i + idx.Count - 1) Mod idx.Count), ic As Integer = idx(i), inx As Integer = idx((i + 1) Mod idx.Count)
                    Dim cross As Double = Cross2(pts(ip), pts(ic), pts(inx))
                    If cross * orient <= 0 Then Continue For
                    Dim inside As Boolean = False
                    For Each j As Integer In idx
                        If j <> ip AndAlso j <> ic AndAlso j <> inx AndAlso InTriangle(pts(j), pts(ip), pts(ic), pts(inx)) Then
                            inside = True
                            Exit For
                        End If
                    Next
                    If inside Then Continue For
                    result.Add(New TriangleEski With {.P1 = ip + offset, .P2 = ic + offset, .P3 = inx + offset})
                    idx.RemoveAt(i)
                    clipped = True
                    Exit For
                Next
                ' Only collinear or self-touching points are left: drop one and go on.
                If Not clipped Then idx.RemoveAt(0)
            End While
            offset += pts.Length
        Next
        If result.Count = 0 Then Return Nothing
        Return result
    End Function

    Private Shared Function SamePoint(ByVal a As Vector, ByVal b As Vector) As Boolean
        Return Math.Abs(a.X - b.X) < 0.000000001 AndAlso Math.Abs(a.Y - b.Y) < 0.000000001
    End Function

    Private Shared Function Cross2(ByVal a As Vector, ByVal b As Vector, ByVal c As Vector) As Double
        Return (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X)
    End Function

    Private Shared Function InTriangle(ByVal p As Vector, ByVal a As Vector, ByVal b As Vector, ByVal c As Vector) As Boolean
        Dim d1 As Double = Cross2(a, b, p), d2 As Double = Cross2(b, c, p), d3 As Double = Cross2(c, a, p)
        Return Not ((d1 < 0 OrElse d2 < 0 OrElse d3 < 0) AndAlso (d1 > 0 OrElse d2 > 0 OrElse d3 > 0))
    End Function
End Class
End Namespace
