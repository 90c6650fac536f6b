Imports SolidWorks.Interop
Imports SolidWorks.Interop.swconst
Imports VESTDatabaseutility960
Imports VESTReadCavityData960
Imports VESTLockCheck960

Partial Public Class frmAssemblyInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the transformed, unit-length axis of oEdge matches the transformed,
    ''' unit-length normal of oPlane or its reverse, that is, when the two are parallel. The ByRef
    ''' arguments are never reassigned here, so the caller's references are left as they were.
    ''' </summary>
    Private Function IsEdgeNormalToPlane(ByRef oEdge As SldWorks.Entity, ByRef oTransED As SldWorks.MathTransform, ByRef oPlane As SldWorks.Entity, ByRef oTransPL As SldWorks.MathTransform) As Boolean
        Dim vPoint As Object
        Dim Pnt1Arr(2) As Double
        Dim Pnt2Arr(2) As Double
        Dim SubMathVector(2) As Double
        Dim intI As Integer
        Dim isGtZero As Double
        Dim bRetVal As Boolean
        Dim swCurve As SldWorks.Curve
        Dim FeatPL As SldWorks.Feature
        Dim FeatParPL As SldWorks.RefPlane
        Dim vMathVector1 As SldWorks.MathVector
        Dim vMathVector2 As SldWorks.MathVector

        ' GetCurve is called late-bound through CObj, so oEdge must really be an edge object at
        ' run time or this call fails.
        swCurve = CObj(oEdge).GetCurve()

        ' Elements 3 to 5 of CircleParams are read below as the circle's axis direction, so the
        ' edge is expected to be circular.
        vPoint = swCurve.CircleParams


        Pnt1Arr(0) = 0
        Pnt1Arr(1) = 0
        Pnt1Arr(2) = 0

        ' The transformed origin is subtracted from the transformed axis point, so the difference
        ' is the axis direction after oTransED is applied.
        vMathVector1 = swMathUtil.CreateVector(Pnt1Arr)

        vMathVector1 = vMathVector1.MultiplyTransform(oTransED)


        Pnt1Arr(0) = vPoint(3)
        Pnt1Arr(1) = vPoint(4)
        Pnt1Arr(2) = vPoint(5)

        vMathVector2 = swMathUtil.CreateVector(Pnt1Arr)

        vMathVector2 = vMathVector2.MultiplyTransform(oTransED)

        SubMathVector(0) = vMathVector2.ArrayData(0) - vMathVector1.ArrayData(0)
        SubMathVector(1) = vMathVector2.ArrayData(1) - vMathVector1.ArrayData(1)
        SubMathVector(2) = vMathVector2.ArrayData(2) - vMathVector1.ArrayData(2)

        ' Euclidean length of the direction, for example 5 for (3, 0, 4), which normalises to
        ' (0.6, 0, 0.8).
        isGtZero = ((SubMathVector(0) ^ 2) + (SubMathVector(1) ^ 2) + (SubMathVector(2) ^ 2)) ^ 0.5

        ' A zero length skips normalising and leaves the vector all zeros; two all-zero vectors
        ' then pass the first comparison and give True.
        If isGtZero <> 0 Then
            SubMathVector(0) = SubMathVector(0) / isGtZero
            SubMathVector(1) = SubMathVector(1) / isGtZero
            SubMathVector(2) = SubMathVector(2) / isGtZero
        End If

        ' oPlane must be a Feature whose specific feature is a RefPlane, or the assignment or the
        ' GetSpecificFeature2 cast fails.
        FeatPL = oPlane
        FeatParPL = FeatPL.GetSpecificFeature2

        ' Elements 6 to 8 of the plane parameters are read below as the plane's normal.
        vPoint = FeatParPL.GetRefPlaneParams()


        Pnt1Arr(0) = 0
        Pnt1Arr(1) = 0
        Pnt1Arr(2) = 0

        vMathVector1 = swMathUtil.CreateVector(Pnt1Arr)

        vMathVector1 = vMathVector1.MultiplyTransform(oTransPL)

        Pnt1Arr(0) = vPoint(6)
        Pnt1Arr(1) = vPoint(7)
        Pnt1Arr(2) = vPoint(8)

        vMathVector2 = swMathUtil.CreateVector(Pnt1Arr)

        vMathVector2 = vMathVector2.MultiplyTransform(oTransPL)

        Pnt2Arr(0) = vMathVector2.ArrayData(0) - vMathVector1.ArrayData(0)
        Pnt2Arr(1) = vMathVector2.ArrayData(1) - vMathVector1.ArrayData(1)
        Pnt2Arr(2) = vMathVector2.ArrayData(2) - vMathVector1.ArrayData(2)

        isGtZero = ((Pnt2Arr(0) ^ 2) + (Pnt2Arr(1) ^ 2) + (Pnt2Arr(2) ^ 2)) ^ 0.5

        If isGtZero <> 0 Then
            Pnt2Arr(0) = Pnt2Arr(0) / isGtZero
            Pnt2Arr(1) = Pnt2Arr(1) / isGtZero
            Pnt2Arr(2) = Pnt2Arr(2) / isGtZero
        End If

        ' The first branch accepts equal unit vectors and the second opposite ones. For example,
        ' axis (0.6, 0.8, 0) against normal (−0.6, −0.8, 0) passes the second branch, while
        ' (0.6, −0.8, 0) is not parallel and matches no branch, giving False.
        If oUtility.IsTendsToZero(SubMathVector(0) - Pnt2Arr(0)) And oUtility.IsTendsToZero(SubMathVector(1) - Pnt2Arr(1)) And oUtility.IsTendsToZero(SubMathVector(2) - Pnt2Arr(2)) Then
            bRetVal = True
        ElseIf oUtility.IsTendsToZero(SubMathVector(0) + Pnt2Arr(0)) And oUtility.IsTendsToZero(SubMathVector(1) + Pnt2Arr(1)) And oUtility.IsTendsToZero(SubMathVector(2) + Pnt2Arr(2)) Then
            bRetVal = True
        Else
            bRetVal = False
        End If


        ' Releases the COM wrappers and arrays before returning, whichever branch was taken.
        FeatPL = Nothing
        FeatParPL = Nothing
        vMathVector1 = Nothing
        vMathVector2 = Nothing
        swCurve = Nothing
        Erase SubMathVector
        Erase Pnt1Arr
        Erase Pnt2Arr

        Return bRetVal
    End Function

    ''' <summary>
    ''' Same procedure as IsEdgeNormalToPlane, except that the second direction is oEdge2's circle
    ''' axis transformed by oTransED2 rather than a plane normal.
    ''' </summary>
    Private Function IsEdgeNormalToEdge(ByRef oEdge1 As SldWorks.Entity, ByRef oTransED1 As SldWorks.MathTransform, ByRef oEdge2 As SldWorks.Entity, ByRef oTransED2 As SldWorks.MathTransform) As Boolean
        Dim vPoint As Object
        Dim Pnt1Arr(2) As Double
        Dim Pnt2Arr(2) As Double
        Dim SubMathVector(2) As Double
        Dim intI As Integer
        Dim isGtZero As Double
        Dim bRetVal As Boolean
        Dim swCurve As SldWorks.Curve
        Dim vMathVector1 As SldWorks.MathVector
        Dim vMathVector2 As SldWorks.MathVector

        swCurve = CObj(oEdge1).GetCurve()

        vPoint = swCurve.CircleParams


        Pnt1Arr(0) = 0
        Pnt1Arr(1) = 0
        Pnt1Arr(2) = 0

        vMathVector1 = swMathUtil.CreateVector(Pnt1Arr)

        vMathVector1 = vMathVector1.MultiplyTransform(oTransED1)


        Pnt1Arr(0) = vPoint(3)
        Pnt1Arr(1) = vPoint(4)
        Pnt1Arr(2) = vPoint(5)

        vMathVector2 = swMathUtil.CreateVector(Pnt1Arr)

        vMathVector2 = vMathVector2.MultiplyTransform(oTransED1)

        SubMathVector(0) = vMathVector2.ArrayData(0) - vMathVector1.ArrayData(0)
        SubMathVector(1) = vMathVector2.ArrayData(1) - vMathVector1.ArrayData(1)
        SubMathVector(2) = vMathVector2.ArrayData(2) - vMathVector1.ArrayData(2)

        isGtZero = ((SubMathVector(0) ^ 2) + (SubMathVector(1) ^ 2) + (SubMathVector(2) ^ 2)) ^ 0.5

        If isGtZero <> 0 Then
            SubMathVector(0) = SubMathVector(0) / isGtZero
            SubMathVector(1) = SubMathVector(1) / isGtZero
            SubMathVector(2) = SubMathVector(2) / isGtZero
        End If

        ' swCurve and vPoint are reused for the second edge; the first edge's unit axis is already
        ' held in SubMathVector.
        swCurve = CObj(oEdge2).GetCurve()

        vPoint = swCurve.CircleParams

        Pnt1Arr(0) = 0
        Pnt1Arr(1) = 0
        Pnt1Arr(2) = 0

        vMathVector1 = swMathUtil.CreateVector(Pnt1Arr)

        vMathVector1 = vMathVector1.MultiplyTransform(oTransED2)

        Pnt1Arr(0) = vPoint(3)
        Pnt1Arr(1) = vPoint(4)
        Pnt1Arr(2) = vPoint(5)

        vMathVector2 = swMathUtil.CreateVector(Pnt1Arr)

        vMathVector2 = vMathVector2.MultiplyTransform(oTransED2)

        Pnt2Arr(0) = vMathVector2.ArrayData(0) - vMathVector1.ArrayData(0)
        Pnt2Arr(1) = vMathVector2.ArrayData(1) - vMathVector1.ArrayData(1)
        Pnt2Arr(2) = vMathVector2.ArrayData(2) - vMathVector1.ArrayData(2)

        isGtZero = ((Pnt2Arr(0) ^ 2) + (Pnt2Arr(1) ^ 2) + (Pnt2Arr(2) ^ 2)) ^ 0.5

        If isGtZero <> 0 Then
            Pnt2Arr(0) = Pnt2Arr(0) / isGtZero
            Pnt2Arr(1) = Pnt2Arr(1) / isGtZero
            Pnt2Arr(2) = Pnt2Arr(2) / isGtZero
        End If

        ' Uses the same two tests as the plane version, so (0, 1, 0) against (0, −1, 0) is
        ' accepted by the second branch.
        If oUtility.IsTendsToZero(SubMathVector(0) - Pnt2Arr(0)) And oUtility.IsTendsToZero(SubMathVector(1) - Pnt2Arr(1)) And oUtility.IsTendsToZero(SubMathVector(2) - Pnt2Arr(2)) Then
            bRetVal = True
        ElseIf oUtility.IsTendsToZero(SubMathVector(0) + Pnt2Arr(0)) And oUtility.IsTendsToZero(SubMathVector(1) + Pnt2Arr(1)) And oUtility.IsTendsToZero(SubMathVector(2) + Pnt2Arr(2)) Then
            bRetVal = True
        Else
            bRetVal = False
        End If


        vMathVector1 = Nothing
        vMathVector2 = Nothing
        swCurve = Nothing
        Erase SubMathVector
        Erase Pnt1Arr
        Erase Pnt2Arr

        Return bRetVal
    End Function

    ''' <summary>
    ''' Variant taking its arguments ByVal; it relies on MathVector.Normalise instead of manual
    ''' division and does not subtract a transformed origin.
    ''' </summary>
    Private Function IsEdgeNormalToPlaneNew(ByVal oEdge As SldWorks.Entity, ByVal oTransED As SldWorks.MathTransform, ByVal oPlane As SldWorks.Entity, ByVal oTransPL As SldWorks.MathTransform) As Boolean
        Dim vPoint As Object
        Dim Pnt1Arr(2) As Double
        Dim Pnt2Arr(2) As Double
        Dim Pnt3Arr(2) As Double
        Dim bRetVal As Boolean
        Dim swCurve As SldWorks.Curve
        Dim FeatPL As SldWorks.Feature
        Dim FeatParPL As SldWorks.RefPlane
        Dim vMathVector1 As SldWorks.MathVector
        Dim vMathVector2 As SldWorks.MathVector

        swCurve = CObj(oEdge).GetCurve()

        vPoint = swCurve.CircleParams


        Pnt1Arr(0) = vPoint(3)
        Pnt1Arr(1) = vPoint(4)
        Pnt1Arr(2) = vPoint(5)

        vMathVector1 = swMathUtil.CreateVector(Pnt1Arr)

        vMathVector1 = vMathVector1.MultiplyTransform(oTransED)
        ' Normalise returns a vector rather than changing vMathVector1 in place, so its result is
        ' assigned back.
        vMathVector1 = vMathVector1.Normalise
        Pnt2Arr(0) = vMathVector1.ArrayData(0)
        Pnt2Arr(1) = vMathVector1.ArrayData(1)
        Pnt2Arr(2) = vMathVector1.ArrayData(2)


        FeatPL = oPlane
        FeatParPL = FeatPL.GetSpecificFeature2

        ' As in IsEdgeNormalToPlane, oPlane must be a reference plane feature, and elements 6 to 8
        ' are taken as its normal.
        vPoint = FeatParPL.GetRefPlaneParams()


        Pnt1Arr(0) = vPoint(6)
        Pnt1Arr(1) = vPoint(7)
        Pnt1Arr(2) = vPoint(8)

        vMathVector2 = swMathUtil.CreateVector(Pnt1Arr)

        vMathVector2 = vMathVector2.MultiplyTransform(oTransPL)
        vMathVector2 = vMathVector2.Normalise
        Pnt3Arr(0) = vMathVector2.ArrayData(0)
        Pnt3Arr(1) = vMathVector2.ArrayData(1)
        Pnt3Arr(2) = vMathVector2.ArrayData(2)

        ' Only matching directions pass: axis (0, 0, 1) against normal (0, 0, 1) gives True, but
        ' (0, 0, 1) against (0, 0, −1) gives False.
        If oUtility.IsTendsToZero(Pnt2Arr(0) - Pnt3Arr(0)) And oUtility.IsTendsToZero(Pnt2Arr(1) - Pnt3Arr(1)) And oUtility.IsTendsToZero(Pnt2Arr(2) - Pnt3Arr(2)) Then
            bRetVal = True
        Else
            bRetVal = False
        End If


        ' Releases references; the arrays are erased, which sets them to Nothing.
        FeatPL = Nothing
        FeatParPL = Nothing
        vMathVector1 = Nothing
        vMathVector2 = Nothing
        swCurve = Nothing
        Erase Pnt1Arr
        Erase Pnt2Arr
        Erase Pnt3Arr
        Return bRetVal
    End Function

    ''' <summary>
    ''' Edge-to-edge variant of the New check: both circle axes are transformed by their own
    ''' transforms, normalised with MathVector.Normalise, and must point the same way.
    ''' </summary>
    Private Function IsEdgeNormalToEdgeNew(ByVal oEdge1 As SldWorks.Entity, ByVal oTransED1 As SldWorks.MathTransform, ByVal oEdge2 As SldWorks.Entity, ByVal oTransED2 As SldWorks.MathTransform) As Boolean
        Dim vPoint As Object
        Dim Pnt1Arr(2) As Double
        Dim Pnt2Arr(2) As Double
        Dim Pnt3Arr(2) As Double
        Dim bRetVal As Boolean
        Dim swCurve As SldWorks.Curve
        Dim vMathVector1 As SldWorks.MathVector
        Dim vMathVector2 As SldWorks.MathVector

        swCurve = CObj(oEdge1).GetCurve()

        vPoint = swCurve.CircleParams


        Pnt1Arr(0) = vPoint(3)
        Pnt1Arr(1) = vPoint(4)
        Pnt1Arr(2) = vPoint(5)

        vMathVector1 = swMathUtil.CreateVector(Pnt1Arr)

        vMathVector1 = vMathVector1.MultiplyTransform(oTransED1)
        vMathVector1 = vMathVector1.Normalise
        Pnt2Arr(0) = vMathVector1.ArrayData(0)
        Pnt2Arr(1) = vMathVector1.ArrayData(1)
        Pnt2Arr(2) = vMathVector1.ArrayData(2)


        ' The first edge's unit axis has already been copied into Pnt2Arr, so swCurve and Pnt1Arr
        ' can be reused for the second edge.
        swCurve = CObj(oEdge2).GetCurve()

        vPoint = swCurve.CircleParams


        Pnt1Arr(0) = vPoint(3)
        Pnt1Arr(1) = vPoint(4)
        Pnt1Arr(2) = vPoint(5)

        vMathVector2 = swMathUtil.CreateVector(Pnt1Arr)

        vMathVector2 = vMathVector2.MultiplyTransform(oTransED2)
        vMathVector2 = vMathVector2.Normalise
        Pnt3Arr(0) = vMathVector2.ArrayData(0)
        Pnt3Arr(1) = vMathVector2.ArrayData(1)
        Pnt3Arr(2) = vMathVector2.ArrayData(2)

        ' Uses a fixed absolute tolerance of 0.0000005 per component instead of
        ' oUtility.IsTendsToZero. A component difference of 0.0000004 passes, 0.000001 fails, and
        ' opposite axes always fail.
        If Math.Abs(Pnt2Arr(0) - Pnt3Arr(0)) < 0.0000005 And Math.Abs(Pnt2Arr(1) - Pnt3Arr(1)) < 0.0000005 And Math.Abs(Pnt2Arr(2) - Pnt3Arr(2)) < 0.0000005 Then
            bRetVal = True
        Else
            bRetVal = False
        End If

        ' Releases the COM wrappers; the local arrays are left for the garbage collector.
        vMathVector1 = Nothing
        vMathVector2 = Nothing
        swCurve = Nothing
        Return bRetVal
    End Function
End Class
