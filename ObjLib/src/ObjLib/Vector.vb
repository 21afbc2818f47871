Imports System.Math

Namespace ObjLib
''' <summary>A point or direction in drawing units; a value, copied on assignment.</summary>
Public Structure Vector
    Public X As Double
    Public Y As Double
    Public Z As Double

    ''' <summary>
    ''' Z is optional and defaults to 0, so a point built from two coordinates lies in the XY plane.
    ''' </summary>
    Public Sub New(ByVal x As Double, ByVal y As Double, Optional ByVal z As Double = 0)
        Me.X = x
        Me.Y = y
        Me.Z = z
    End Sub

    Public Shared Operator +(ByVal a As Vector, ByVal b As Vector) As Vector
        Return New Vector(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
    End Operator

    Public Shared Operator -(ByVal a As Vector, ByVal b As Vector) As Vector
        Return New Vector(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
    End Operator

    Public Shared Operator *(ByVal k As Double, ByVal a As Vector) As Vector
        Return New Vector(k * a.X, k * a.Y, k * a.Z)
    End Operator

    Public Shared Operator *(ByVal a As Vector, ByVal k As Double) As Vector
        ' Delegates to the scalar-first form, so the scalar may sit on either side.
        Return k * a
    End Operator

    Public Shared Operator /(ByVal a As Vector, ByVal k As Double) As Vector
        ' A zero k follows Double division, giving infinite or NaN components, not an exception.
        Return New Vector(a.X / k, a.Y / k, a.Z / k)
    End Operator

    Public ReadOnly Property Lenght As Double
        Get
            ' Euclidean length; for example (3, 4, 0) gives 5.
            Return Sqrt(X * X + Y * Y + Z * Z)
        End Get
    End Property

    ''' <summary>The unit vector of the same direction; a zero vector stays zero.</summary>
    Public Function norm() As Vector
        Dim l As Double = Lenght
        ' Without this check a zero vector would divide 0 by 0 and get NaN components.
        If l = 0 Then Return Me
        Return Me / l
    End Function

    ''' <summary>
    ''' Reads only its two arguments, never Me; for example (1, 2, 3) and (4, 5, 6) give 32.
    ''' </summary>
    Public Function dot_product(ByVal a As Vector, ByVal b As Vector) As Double
        Return a.X * b.X + a.Y * b.Y + a.Z * b.Z
    End Function

    Public Function crossProduct(ByVal a As Vector, ByVal b As Vector) As Vector
        ' Also ignores Me; (1, 0, 0) crossed with (0, 1, 0) gives (0, 0, 1).
        Return New Vector(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X)
    End Function
End Structure
End Namespace
