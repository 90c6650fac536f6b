' Part of the STAND-IN for SolidWorks, which cannot be had here: the math utility. Transforms use the
' row-vector convention p' = (p·R)·s + T: R rows are [0..2], [3..5], [6..8], T = [9..11], s = [12]
' (0 is taken as 1). A.Multiply(B) applies A, then B.

Namespace SolidWorks.Interop.sldworks

    Public Class MathUtilityClass
        Implements MathUtility

        Public Function CreateTransform(ArrayDataIn As Object) As MathTransform Implements MathUtility.CreateTransform
            Return New MathTransformClass(ToDoubles(ArrayDataIn))
        End Function

        Public Function CreatePoint(ArrayDataIn As Object) As MathPoint Implements MathUtility.CreatePoint
            Return New MathPointClass(ToDoubles(ArrayDataIn))
        End Function

        Public Function CreateVector(ArrayDataIn As Object) As MathVector Implements MathUtility.CreateVector
            Return New MathVectorClass(ToDoubles(ArrayDataIn))
        End Function
    End Class

    Public Class MathTransformClass
        Implements MathTransform

        Friend ReadOnly D(15) As Double

        Friend Sub New(values As Double())
            Array.Copy(values, D, Math.Min(values.Length, 16))
        End Sub

        Friend ReadOnly Property Scale As Double
            Get
                Return If(D(12) = 0, 1, D(12))
            End Get
        End Property

        ''' <summary>(p·R)·s, plus T when translate.</summary>
        Friend Function Apply(p As Double(), translate As Boolean) As Double()
            Dim r(2) As Double
            For j = 0 To 2
                r(j) = (p(0) * D(j) + p(1) * D(3 + j) + p(2) * D(6 + j)) * Scale + If(translate, D(9 + j), 0)
            Next
            Return r
        End Function

        Public Function Multiply(TransformObjIn As MathTransform) As MathTransform Implements MathTransform.Multiply
            Dim b = CType(TransformObjIn, MathTransformClass)
            Dim r(15) As Double
            For i = 0 To 2
                For j = 0 To 2
                    r(3 * i + j) = D(3 * i) * b.D(j) + D(3 * i + 1) * b.D(3 + j) + D(3 * i + 2) * b.D(6 + j)
                Next
            Next
            Array.Copy(b.Apply(New Double() {D(9), D(10), D(11)}, True), 0, r, 9, 3)
            r(12) = Scale * b.Scale
            Return New MathTransformClass(r)
        End Function

        Public Function Inverse() As MathTransform Implements MathTransform.Inverse
            Dim a = D(0), b = D(1), c = D(2), d_ = D(3), e = D(4), f = D(5), g = D(6), h = D(7), k = D(8)
            Dim det = a * (e * k - f * h) - b * (d_ * k - f * g) + c * (d_ * h - e * g)
            Dim r(15) As Double
            Dim inv = New Double() {e * k - f * h, c * h - b * k, b * f - c * e,
                                    f * g - d_ * k, a * k - c * g, c * d_ - a * f,
                                    d_ * h - e * g, b * g - a * h, a * e - b * d_}
            For i = 0 To 8
                r(i) = inv(i) / det
            Next
            r(12) = 1 / Scale
            For j = 0 To 2
                r(9 + j) = -(D(9) * r(j) + D(10) * r(3 + j) + D(11) * r(6 + j)) / Scale
            Next
            Return New MathTransformClass(r)
        End Function
    End Class

    Public Class MathVectorClass
        Implements MathVector

        Private ReadOnly D(2) As Double

        Friend Sub New(values As Double())
            Array.Copy(values, D, Math.Min(values.Length, 3))
        End Sub

        ''' <summary>Get: a new Double(2). Set: replaces this vector's values.</summary>
        Public Property ArrayData As Object Implements MathVector.ArrayData
            Get
                Return D.Clone()
            End Get
            Set(value As Object)
                Dim v = ToDoubles(value)
                Array.Copy(v, D, Math.Min(v.Length, 3))
            End Set
        End Property

        ''' <summary>Rotation and scale, no translation.</summary>
        Public Function MultiplyTransform(TransformObjIn As MathTransform) As MathVector Implements MathVector.MultiplyTransform
            Return New MathVectorClass(CType(TransformObjIn, MathTransformClass).Apply(D, False))
        End Function

        Public Function Normalise() As MathVector Implements MathVector.Normalise
            Return New MathVectorClass(Unit(D))
        End Function

        Public Function Cross(VectorObjIn As MathVector) As MathVector Implements MathVector.Cross
            Return New MathVectorClass(SwData.Cross(D, CType(VectorObjIn, MathVectorClass).D))
        End Function

        Public Function Dot(VectorObjIn As MathVector) As Double Implements MathVector.Dot
            Dim o = CType(VectorObjIn, MathVectorClass).D
            Return D(0) * o(0) + D(1) * o(1) + D(2) * o(2)
        End Function
    End Class

    Public Class MathPointClass
        Implements MathPoint

        Private ReadOnly D(2) As Double

        Friend Sub New(values As Double())
            Array.Copy(values, D, Math.Min(values.Length, 3))
        End Sub

        Public Property ArrayData As Object Implements MathPoint.ArrayData
            Get
                Return D.Clone()
            End Get
            Set(value As Object)
                Dim v = ToDoubles(value)
                Array.Copy(v, D, Math.Min(v.Length, 3))
            End Set
        End Property

        ''' <summary>Rotation, scale and translation.</summary>
        Public Function MultiplyTransform(TransformObjIn As MathTransform) As MathPoint Implements MathPoint.MultiplyTransform
            Return New MathPointClass(CType(TransformObjIn, MathTransformClass).Apply(D, True))
        End Function
    End Class

End Namespace
