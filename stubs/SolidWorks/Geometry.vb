' Part of the STAND-IN for SolidWorks, which cannot be had here: faces (with their tessellation),
' circular edges and curves of the XML part documents. Values are in part space, metres.
Imports System.Xml.Linq

Namespace SolidWorks.Interop.sldworks

    Public Class Face2Class
        Inherits EntityClass
        Implements Face2

        Private Const Segments As Integer = 16

        Friend Sub New(doc As ModelDoc2Class, el As XElement, comp As ComponentClass)
            MyBase.New(doc, el, comp)
        End Sub

        ''' <summary>A new Double() on every call, 9 values a triangle: from &lt;Triangles&gt;, or a tessellated
        ''' &lt;Disc&gt; (annulus; inner 0 = full disc) or &lt;Cylinder&gt;, 16 segments round.</summary>
        Public Function GetTessTriangles(NoConversion As Boolean) As Object Implements Face2.GetTessTriangles
            Dim tri = El.Element("Triangles")
            If tri IsNot Nothing Then Return Nums(tri.Value)
            Dim disc = El.Element("Disc"), cyl = El.Element("Cylinder")
            Dim g = If(disc, cyl)
            If g Is Nothing Then Return Nothing
            Dim c = Vec(g, "centre"), ax = Unit(Vec(g, "axis"))
            Dim u = Unit(Cross(ax, If(Math.Abs(ax(0)) < 0.9, New Double() {1, 0, 0}, New Double() {0, 1, 0})))
            Dim v = Cross(ax, u)
            ' point at radius r, segment boundary k, height h along the axis
            Dim P = Function(r As Double, k As Integer, h As Double)
                        Dim a = 2 * Math.PI * k / Segments
                        Return Enumerable.Range(0, 3).Select(Function(i) c(i) + r * (Math.Cos(a) * u(i) + Math.Sin(a) * v(i)) + h * ax(i))
                    End Function
            Dim res As New List(Of Double)
            For k = 0 To Segments - 1
                If disc IsNot Nothing Then
                    Dim ri = Num(disc, "inner"), ro = Num(disc, "outer")
                    If ri > 0 Then
                        res.AddRange(P(ri, k, 0).Concat(P(ro, k, 0)).Concat(P(ro, k + 1, 0)))
                        res.AddRange(P(ri, k, 0).Concat(P(ro, k + 1, 0)).Concat(P(ri, k + 1, 0)))
                    Else
                        res.AddRange(c.Concat(P(ro, k, 0)).Concat(P(ro, k + 1, 0)))
                    End If
                Else
                    Dim r = Num(cyl, "radius"), len = Num(cyl, "length")
                    res.AddRange(P(r, k, 0).Concat(P(r, k + 1, 0)).Concat(P(r, k + 1, len)))
                    res.AddRange(P(r, k, 0).Concat(P(r, k + 1, len)).Concat(P(r, k, len)))
                End If
            Next
            Return res.ToArray()
        End Function

        Public Function GetEdges() As Object Implements Face2.GetEdges
            Return ObjArray(El.Elements("Circle").Select(Function(e) Wrap(Doc, e, Comp)))
        End Function

        ''' <summary>The axis of a disc face; Nothing for other faces.</summary>
        Public ReadOnly Property Normal As Object Implements Face2.Normal
            Get
                Dim disc = El.Element("Disc")
                Return If(disc Is Nothing, Nothing, Vec(disc, "axis"))
            End Get
        End Property
    End Class

    ''' <summary>A circular edge (README's &lt;Circle&gt;).</summary>
    Public Class EdgeClass
        Inherits EntityClass
        Implements Edge

        Friend Sub New(doc As ModelDoc2Class, el As XElement, comp As ComponentClass)
            MyBase.New(doc, el, comp)
        End Sub

        Public Function GetCurve() As Object Implements Edge.GetCurve
            Return New CurveClass(Vec(El, "centre").Concat(Vec(El, "axis")).Concat({Num(El, "radius")}).ToArray())
        End Function
    End Class

    ''' <summary>A circle (with its 7 parameters) or, without parameters, a line.</summary>
    Public Class CurveClass
        Implements Curve

        Private ReadOnly Params As Double()

        Friend Sub New(circleParams As Double())
            Params = circleParams
        End Sub

        Public Function IsCircle() As Boolean Implements Curve.IsCircle
            Return Params IsNot Nothing
        End Function

        Public Function IsLine() As Boolean Implements Curve.IsLine
            Return Params Is Nothing
        End Function

        ''' <summary>Centre (0..2), axis (3..5), radius (6).</summary>
        Public ReadOnly Property CircleParams As Object Implements Curve.CircleParams
            Get
                Return If(Params Is Nothing, Nothing, Params.Clone())
            End Get
        End Property
    End Class

End Namespace
