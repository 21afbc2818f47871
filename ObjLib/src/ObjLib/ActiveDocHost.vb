Imports System.Math

Namespace ObjLib
''' <summary>
''' The state that ObjLib shares with the application that hosts it and with DxfLib. The host puts
''' its open document in ActiveDoc1 and its main form in ActiveMainform1; ObjLib reaches both only
''' late-bound.
''' </summary>
Public Module ActiveDocHost
    Public ActiveDoc1 As Object
    Public ActiveMainform1 As Object
    Public globalltscale As Double
    Public ltscale As Double
    Public insunits As Integer
    ''' <summary>The shared text drawer: callers set its fields, then call drawalt.</summary>
    Public TextObj As New TextObj
    ''' <summary>Screen pixels per drawing unit.</summary>
    Public scaleFactor As Double = 1
    ''' <summary>How many chords an arc is drawn with.</summary>
    Public segmentsayisi As Integer = 36
    ''' <summary>When True, entities keep the colour already set instead of their own.</summary>
    Public ColorDrawing As Boolean
    Public mapcoloralpha As Single = 1
    Public colorActivedrawingcolor As New AciColor(7)
    Public clipregionvar As Boolean
    Private lastGlID As Integer

    ''' <summary>A display-list id not handed out before.</summary>
    Public Function GetGlID() As Integer
        lastGlID += 1
        Return lastGlID
    End Function

    ''' <summary>The text to show for a message; this library holds no translations.</summary>
    Public Function GetStr(ByVal text As String) As String
        Return text
    End Function

    ''' <summary>
    ''' The circle through three points. False when they lie on one line (or two coincide).
    ''' </summary>
    Public Function FindCircle_3Point(ByVal p1 As Vector, ByVal p2 As Vector, ByVal p3 As Vector, ByRef center As Vector, ByRef radius As Double) As Boolean
        Dim d As Double = 2 * (p1.X * (p2.Y - p3.Y) + p2.X * (p3.Y - p1.Y) + p3.X * (p1.Y - p2.Y))
        If Abs(d) < 0.000000000001 Then Return False
        Dim s1 As Double = p1.X * p1.X + p1.Y * p1.Y
        Dim s2 As Double = p2.X * p2.X + p2.Y * p2.Y
        Dim s3 As Double = p3.X * p3.X + p3.Y * p3.Y
        center = New Vector((s1 * (p2.Y - p3.Y) + s2 * (p3.Y - p1.Y) + s3 * (p1.Y - p2.Y)) / d,
                            (s1 * (p3.X - p2.X) + s2 * (p1.X - p3.X) + s3 * (p2.X - p1.X)) / d, 0)
        radius = (p1 - center).Lenght
        Return True
    End Function
End Module
End Namespace
