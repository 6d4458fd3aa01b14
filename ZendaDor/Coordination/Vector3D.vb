Namespace Coordination
    ''' <summary>
    ''' A Cartesian vector for the satellite and earth station geometry of CommonRoutines.
    ''' Normalize scales this vector in place, so callers Clone first to keep the original.
    ''' </summary>
    Public Class Vector3D
        Public X As Double
        Public Y As Double
        Public Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub

        Public Shared Function Zero() As Vector3D
            Return New Vector3D(0, 0, 0)
        End Function

        Public Function Clone() As Vector3D
            Return New Vector3D(X, Y, Z)
        End Function

        ''' <summary>
        ''' Scales this vector to unit length and returns it. A zero vector is left as it is.
        ''' </summary>
        Public Function Normalize() As Vector3D
            Dim length As Double = Math.Sqrt(DotProduct(Me))
            If length > 0 Then
                X /= length : Y /= length : Z /= length
            End If
            Return Me
        End Function

        Public Function DotProduct(v As Vector3D) As Double
            Return X * v.X + Y * v.Y + Z * v.Z
        End Function

        Public Function CrossProduct(v As Vector3D) As Vector3D
            Return New Vector3D(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X)
        End Function

        Public Shared Operator -(a As Vector3D, b As Vector3D) As Vector3D
            Return New Vector3D(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
    End Class
End Namespace
