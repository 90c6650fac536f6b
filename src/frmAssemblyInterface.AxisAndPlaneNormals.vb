Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Environment
Imports System.Management
Imports Microsoft.Win32
Imports System.Security.Permissions
Imports Microsoft.WindowsAPICodePack.Dialogs

Partial Public Class frmAssemblyInterface
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when reference axis oAxis1, placed by oMathTrans1, and sketch line oLine,
    ''' placed by oMathTrans2, have the same unit direction in assembly space. The axis direction is
    ''' its second stored point minus its first after both are transformed. The line direction is
    ''' built the same way from its end points, which first go from sketch to model coordinates.
    ''' Parallel but reversed directions give False.
    ''' </summary>
    Private Function IsAxisNormalToLine(ByRef oAxis1 As Entity, ByRef oMathTrans1 As MathTransform, ByRef oLine As SketchSegment, ByRef oMathTrans2 As MathTransform) As Boolean
        Dim StdVect(2) As Double
        Dim Axis1Vect(2) As Double
        Dim Axis2Vect(2) As Double
        Dim Axis2StartEndVect(2) As Double

        Dim Axis2End As SketchPoint
        Dim Axis2Start As SketchPoint
        Dim swSketch As Sketch
        Dim myTrans As MathTransform

        Dim SAxis1MathAxisVect As MathVector
        Dim SAxis1MathAxisVectTemp As MathVector
        Dim MagSum As Double
        Dim IsNormal As Boolean

        Dim swFeature As Feature
        Dim swAxisFeat As RefAxis
        ' oAxis1 must be a Feature whose specific feature is a RefAxis, or the implicit cast and
        ' the GetRefAxisParams call fail.
        swFeature = oAxis1
        swAxisFeat = swFeature.GetSpecificFeature2

        Dim AxisParams As Object
        AxisParams = swAxisFeat.GetRefAxisParams

        ' The first three parameter values are one point on the axis and the next three another
        ' point; only their difference is used, so which point is which only sets the sign of the
        ' direction.
        Axis1Vect(0) = AxisParams(0)
        Axis1Vect(1) = AxisParams(1)
        Axis1Vect(2) = AxisParams(2)

        Axis2Vect(0) = AxisParams(3)
        Axis2Vect(1) = AxisParams(4)
        Axis2Vect(2) = AxisParams(5)


        SAxis1MathAxisVect = swMathUtil.CreateVector(Axis1Vect)
        SAxis1MathAxisVect = SAxis1MathAxisVect.MultiplyTransform(oMathTrans1)

        SAxis1MathAxisVectTemp = swMathUtil.CreateVector(Axis2Vect)
        SAxis1MathAxisVectTemp = SAxis1MathAxisVectTemp.MultiplyTransform(oMathTrans1)

        ' Subtracting the two transformed points cancels any offset the transform carries, leaving
        ' the axis direction rotated into assembly space; for example, points (0,0,0) and (0,0,3)
        ' give (0,0,3).
        StdVect(0) = SAxis1MathAxisVectTemp.ArrayData(0) - SAxis1MathAxisVect.ArrayData(0)
        StdVect(1) = SAxis1MathAxisVectTemp.ArrayData(1) - SAxis1MathAxisVect.ArrayData(1)
        StdVect(2) = SAxis1MathAxisVectTemp.ArrayData(2) - SAxis1MathAxisVect.ArrayData(2)

        'U Convert the normal to a unit normal:

        MagSum = (StdVect(0) ^ 2 + StdVect(1) ^ 2.0 + StdVect(2) ^ 2.0) ^ 0.5

        ' Continuing the example, MagSum is 3 and the direction becomes (0,0,1). When the two
        ' points coincide MagSum is 0, and the vector is left as zeros instead of being divided by
        ' zero.
        If MagSum <> 0 Then

            StdVect(0) = StdVect(0) / MagSum
            StdVect(1) = StdVect(1) / MagSum
            StdVect(2) = StdVect(2) / MagSum

        End If

        ' CObj makes these calls late-bound; the points they return are in the sketch's own
        ' coordinates, not the model's.
        Axis2Start = CObj(oLine).GetStartPoint2()
        Axis2End = CObj(oLine).GetEndPoint2()

        swSketch = oLine.GetSketch()
        ' ModelToSketchTransform maps model to sketch coordinates, so its Inverse below carries
        ' the line's end points back into the model.
        myTrans = swSketch.ModelToSketchTransform

        Axis1Vect(0) = Axis2Start.X
        Axis1Vect(1) = Axis2Start.Y
        Axis1Vect(2) = Axis2Start.Z

        Axis2Vect(0) = Axis2End.X
        Axis2Vect(1) = Axis2End.Y
        Axis2Vect(2) = Axis2End.Z

        SAxis1MathAxisVect = swMathUtil.CreateVector(Axis1Vect)
        ' The order matters: sketch-to-model first, then oMathTrans2 into assembly space. Swapping
        ' them would apply the component placement to sketch coordinates.
        SAxis1MathAxisVect = SAxis1MathAxisVect.MultiplyTransform(myTrans.Inverse)
        SAxis1MathAxisVect = SAxis1MathAxisVect.MultiplyTransform(oMathTrans2)

        SAxis1MathAxisVectTemp = swMathUtil.CreateVector(Axis2Vect)
        SAxis1MathAxisVectTemp = SAxis1MathAxisVectTemp.MultiplyTransform(myTrans.Inverse)
        SAxis1MathAxisVectTemp = SAxis1MathAxisVectTemp.MultiplyTransform(oMathTrans2)

        ' As with the axis, subtracting start from end after the same transforms cancels offsets
        ' and gives the line's direction from start to end.
        Axis2StartEndVect(0) = SAxis1MathAxisVectTemp.ArrayData(0) - SAxis1MathAxisVect.ArrayData(0)
        Axis2StartEndVect(1) = SAxis1MathAxisVectTemp.ArrayData(1) - SAxis1MathAxisVect.ArrayData(1)
        Axis2StartEndVect(2) = SAxis1MathAxisVectTemp.ArrayData(2) - SAxis1MathAxisVect.ArrayData(2)

        'U Convert the normal to a unit normal:

        MagSum = (Axis2StartEndVect(0) ^ 2 + Axis2StartEndVect(1) ^ 2.0 + Axis2StartEndVect(2) ^ 2.0) ^ 0.5

        If MagSum <> 0 Then

            Axis2StartEndVect(0) = Axis2StartEndVect(0) / MagSum
            Axis2StartEndVect(1) = Axis2StartEndVect(1) / MagSum
            Axis2StartEndVect(2) = Axis2StartEndVect(2) / MagSum

        End If


        ' All three component differences must pass IsTendsToZero, and And evaluates every call.
        ' For example, (0,0,1) against (0,0,-1) differs by 2 in Z, so a line drawn opposite to the
        ' axis reports False.
        If oUtility.IsTendsToZero(StdVect(0) - Axis2StartEndVect(0)) And oUtility.IsTendsToZero(StdVect(1) - Axis2StartEndVect(1)) And oUtility.IsTendsToZero(StdVect(2) - Axis2StartEndVect(2)) Then
            IsNormal = True
        Else
            IsNormal = False
        End If


        ' Dropping these references before returning doesn't affect the result.
        swFeature = Nothing
        swAxisFeat = Nothing
        swSketch = Nothing
        myTrans = Nothing
        SAxis1MathAxisVect = Nothing
        SAxis1MathAxisVectTemp = Nothing
        Axis2Start = Nothing
        Axis2End = Nothing

        Return IsNormal
    End Function

    ''' <summary>
    ''' Compares two reference axes, each placed by its own transform, and returns True when their
    ''' assembly-space unit directions match component by component. Each direction is derived as
    ''' for the axis in IsAxisNormalToLine: transform both stored points, subtract, then normalise.
    ''' Both entities must be Features holding a RefAxis.
    ''' </summary>
    Private Function IsAxisNormalToAxis(ByVal oAxis1 As Entity, ByVal oMathTrans1 As MathTransform, ByVal oAxis2 As Entity, ByVal oMathTrans2 As MathTransform) As Boolean
        Dim StdVect(2) As Double
        Dim Axis2StdVect(2) As Double
        Dim AxisStartVect(2) As Double
        Dim AxisEndVect(2) As Double

        Dim SAxis1MathAxisVect As MathVector
        Dim SAxis1MathAxisVectTemp As MathVector
        Dim MagSum As Double
        Dim IsNormal As Boolean

        Dim swFeature As Feature
        Dim swAxisFeat As RefAxis
        Dim swAxisFeat2 As RefAxis
        Dim swSketch As Sketch
        Dim Axis2Start As SketchPoint
        Dim Axis2End As SketchPoint
        Dim myTrans As MathTransform

        swFeature = oAxis1
        swAxisFeat = swFeature.GetSpecificFeature2

        Dim AxisParams As Object
        AxisParams = swAxisFeat.GetRefAxisParams

        AxisStartVect(0) = AxisParams(0)
        AxisStartVect(1) = AxisParams(1)
        AxisStartVect(2) = AxisParams(2)

        AxisEndVect(0) = AxisParams(3)
        AxisEndVect(1) = AxisParams(4)
        AxisEndVect(2) = AxisParams(5)


        SAxis1MathAxisVect = swMathUtil.CreateVector(AxisStartVect)
        SAxis1MathAxisVect = SAxis1MathAxisVect.MultiplyTransform(oMathTrans1)

        SAxis1MathAxisVectTemp = swMathUtil.CreateVector(AxisEndVect)
        SAxis1MathAxisVectTemp = SAxis1MathAxisVectTemp.MultiplyTransform(oMathTrans1)

        StdVect(0) = SAxis1MathAxisVectTemp.ArrayData(0) - SAxis1MathAxisVect.ArrayData(0)
        StdVect(1) = SAxis1MathAxisVectTemp.ArrayData(1) - SAxis1MathAxisVect.ArrayData(1)
        StdVect(2) = SAxis1MathAxisVectTemp.ArrayData(2) - SAxis1MathAxisVect.ArrayData(2)

        'U Convert the normal to a unit normal:

        MagSum = (StdVect(0) ^ 2 + StdVect(1) ^ 2.0 + StdVect(2) ^ 2.0) ^ 0.5

        If MagSum <> 0 Then

            StdVect(0) = StdVect(0) / MagSum
            StdVect(1) = StdVect(1) / MagSum
            StdVect(2) = StdVect(2) / MagSum

        End If

        ' swFeature and AxisParams are reused for the second axis; the first axis's direction is
        ' already kept in StdVect, so overwriting them here is harmless.
        swFeature = oAxis2
        swAxisFeat2 = swFeature.GetSpecificFeature2

        AxisParams = swAxisFeat2.GetRefAxisParams

        AxisStartVect(0) = AxisParams(0)
        AxisStartVect(1) = AxisParams(1)
        AxisStartVect(2) = AxisParams(2)

        AxisEndVect(0) = AxisParams(3)
        AxisEndVect(1) = AxisParams(4)
        AxisEndVect(2) = AxisParams(5)

        ' The second axis goes through oMathTrans2, so the two axes can sit in differently placed
        ' components and still be compared in one space.
        SAxis1MathAxisVect = swMathUtil.CreateVector(AxisStartVect)
        SAxis1MathAxisVect = SAxis1MathAxisVect.MultiplyTransform(oMathTrans2)

        SAxis1MathAxisVectTemp = swMathUtil.CreateVector(AxisEndVect)
        SAxis1MathAxisVectTemp = SAxis1MathAxisVectTemp.MultiplyTransform(oMathTrans2)

        Axis2StdVect(0) = SAxis1MathAxisVectTemp.ArrayData(0) - SAxis1MathAxisVect.ArrayData(0)
        Axis2StdVect(1) = SAxis1MathAxisVectTemp.ArrayData(1) - SAxis1MathAxisVect.ArrayData(1)
        Axis2StdVect(2) = SAxis1MathAxisVectTemp.ArrayData(2) - SAxis1MathAxisVect.ArrayData(2)

        'U Convert the normal to a unit normal:

        MagSum = (Axis2StdVect(0) ^ 2 + Axis2StdVect(1) ^ 2.0 + Axis2StdVect(2) ^ 2.0) ^ 0.5

        ' A zero-length second axis stays all zeros here, just as the first does above.
        If MagSum <> 0 Then

            Axis2StdVect(0) = Axis2StdVect(0) / MagSum
            Axis2StdVect(1) = Axis2StdVect(1) / MagSum
            Axis2StdVect(2) = Axis2StdVect(2) / MagSum

        End If


        ' The same component-wise rule applies: (1,0,0) against (0.6,0.8,0) differs by 0.4 in X
        ' and 0.8 in Y, so it returns False.
        If oUtility.IsTendsToZero(StdVect(0) - Axis2StdVect(0)) And oUtility.IsTendsToZero(StdVect(1) - Axis2StdVect(1)) And oUtility.IsTendsToZero(StdVect(2) - Axis2StdVect(2)) Then
            IsNormal = True
        Else
            IsNormal = False
        End If


        swFeature = Nothing
        swAxisFeat = Nothing
        swAxisFeat2 = Nothing
        swSketch = Nothing
        myTrans = Nothing
        SAxis1MathAxisVect = Nothing
        SAxis1MathAxisVectTemp = Nothing
        Axis2Start = Nothing
        Axis2End = Nothing

        Return IsNormal
    End Function

    ''' <summary>
    ''' Compares the normal of reference plane oPlane1, placed by oTrans1, with the normal of face
    ''' oPlane2, placed by oTrans2, and returns True when their assembly-space unit normals point
    ''' the same way. For each, the origin and the normal are transformed and the transformed origin
    ''' is subtracted, then the result is normalised.
    ''' </summary>
    Private Function IsPlaneNormalToFace(ByRef oPlane1 As Entity, ByRef oTrans1 As MathTransform, ByRef oPlane2 As Entity, ByRef oTrans2 As MathTransform) As Boolean

        'Gets plane and face normal vector  and checks if they are normal to each other

        Dim PlaneVect(2) As Double
        Dim PlaneNormal(2) As Double
        Dim FaceNormal(2) As Double
        Dim MagSum As Double
        Dim IsNormal As Boolean

        Dim swPlane As Face2

        Dim swFeature As Feature
        Dim swPlaneFeat As RefPlane
        ' oPlane1 must be a Feature holding a RefPlane, and oPlane2 further down must be a Face2.
        swFeature = oPlane1
        swPlaneFeat = swFeature.GetSpecificFeature2

        Dim PlaneVectMath As MathVector
        Dim FaceNormalMath As MathVector

        Dim PlaneParams As Object
        PlaneParams = swPlaneFeat.GetRefPlaneParams

        ' The origin is transformed so it can be subtracted from the transformed normal below,
        ' cancelling any offset in oTrans1.
        PlaneVect(0) = 0
        PlaneVect(1) = 0
        PlaneVect(2) = 0


        PlaneVectMath = swMathUtil.CreateVector(PlaneVect)
        PlaneVectMath = PlaneVectMath.MultiplyTransform(oTrans1)

        Dim swNormals As Object

        ' Elements 6 to 8 of the plane parameters are taken as the plane's normal vector.
        PlaneVect(0) = PlaneParams(6)
        PlaneVect(1) = PlaneParams(7)
        PlaneVect(2) = PlaneParams(8)


        FaceNormalMath = swMathUtil.CreateVector(PlaneVect)
        FaceNormalMath = FaceNormalMath.MultiplyTransform(oTrans1)

        PlaneNormal(0) = FaceNormalMath.ArrayData(0) - PlaneVectMath.ArrayData(0)
        PlaneNormal(1) = FaceNormalMath.ArrayData(1) - PlaneVectMath.ArrayData(1)
        PlaneNormal(2) = FaceNormalMath.ArrayData(2) - PlaneVectMath.ArrayData(2)

        'U Convert the normal to a unit normal:

        MagSum = (PlaneNormal(0) ^ 2 + PlaneNormal(1) ^ 2 + PlaneNormal(2) ^ 2) ^ 0.5

        ' For example, a normal of (0,0,2) becomes (0,0,1); a zero result is left as zeros.
        If MagSum <> 0 Then

            PlaneNormal(0) = PlaneNormal(0) / MagSum
            PlaneNormal(1) = PlaneNormal(1) / MagSum
            PlaneNormal(2) = PlaneNormal(2) / MagSum
        End If


        ' The face normal is read in the face's own model coordinates, so it goes through oTrans2
        ' with the same origin subtraction as the plane.
        swPlane = oPlane2

        swNormals = swPlane.Normal

        PlaneVect(0) = 0
        PlaneVect(1) = 0
        PlaneVect(2) = 0

        PlaneVectMath = swMathUtil.CreateVector(PlaneVect)
        PlaneVectMath = PlaneVectMath.MultiplyTransform(oTrans2)

        PlaneVect(0) = swNormals(0)
        PlaneVect(1) = swNormals(1)
        PlaneVect(2) = swNormals(2)


        FaceNormalMath = swMathUtil.CreateVector(PlaneVect)
        FaceNormalMath = FaceNormalMath.MultiplyTransform(oTrans2)

        FaceNormal(0) = FaceNormalMath.ArrayData(0) - PlaneVectMath.ArrayData(0)
        FaceNormal(1) = FaceNormalMath.ArrayData(1) - PlaneVectMath.ArrayData(1)
        FaceNormal(2) = FaceNormalMath.ArrayData(2) - PlaneVectMath.ArrayData(2)

        MagSum = (FaceNormal(0) ^ 2 + FaceNormal(1) ^ 2 + FaceNormal(2) ^ 2) ^ 0.5

        If MagSum <> 0 Then

            FaceNormal(0) = FaceNormal(0) / MagSum
            FaceNormal(1) = FaceNormal(1) / MagSum
            FaceNormal(2) = FaceNormal(2) / MagSum

        End If

        ' A plane normal (0,0,1) and a face normal (0,0,-1) differ by 2 in Z, so a plane and a
        ' face that are parallel but facing opposite ways return False.
        If oUtility.IsTendsToZero(PlaneNormal(0) - FaceNormal(0)) And oUtility.IsTendsToZero(PlaneNormal(1) - FaceNormal(1)) And oUtility.IsTendsToZero(PlaneNormal(2) - FaceNormal(2)) Then
            IsNormal = True
        Else
            IsNormal = False
        End If


        ' Releasing these references before returning leaves IsNormal unchanged.
        swFeature = Nothing
        swPlaneFeat = Nothing
        swPlane = Nothing
        PlaneVectMath = Nothing
        FaceNormalMath = Nothing

        Return IsNormal
    End Function

End Class
