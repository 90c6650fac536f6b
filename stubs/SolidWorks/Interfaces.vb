' STAND-IN for the SolidWorks API (SolidWorks.Interop.sldworks / swconst), which cannot be had here.
' SolidWorks is the host CAD system; this is not a rebuild of it. These are the interfaces that ElreZa
' and its libraries call; the classes in Documents.vb implement them over plain XML files.
Option Strict On
Namespace SolidWorks.Interop.sldworks

    Public Interface SldWorks
        Function GetMathUtility() As Object
        Function DefineAttribute(ByVal Name As String) As Object
        Function OpenDoc6(ByVal FileName As String, ByVal Type As Integer, ByVal Options As Integer, ByVal Configuration As String, ByRef Errors As Integer, ByRef Warnings As Integer) As ModelDoc2
        Function OpenDocSilent(ByVal FileName As String, ByVal Type As Integer, ByRef Errors As Integer) As ModelDoc2
        Sub CloseDoc(ByVal Name As String)
        Function ActivateDoc(ByVal Name As String) As Object
        Function ActivateDoc2(ByVal Name As String, ByVal Silent As Boolean, ByRef Errors As Integer) As Object
        ReadOnly Property ActiveDoc As Object
        Function Frame() As Object
        Function IFrameObject() As Frame
        Function GetConfigurationNames(ByVal FilePathName As String) As Object
        Function GetPreviewBitmap(ByVal FilePathName As String, ByVal ConfigName As String) As Object
    End Interface

    Public Interface Frame
        Function GetHWnd() As Integer
    End Interface

    Public Interface IModelDoc2
        Function [GetType]() As Integer
    End Interface

    Public Interface ModelDoc2
        Inherits IModelDoc2
        Function GetTitle() As String
        Sub ClearSelection2(ByVal All As Boolean)
        Function EditRebuild3() As Boolean
        Sub EditDelete()
        Function DeleteSelection(ByVal YesAll As Boolean) As Boolean
        Sub GraphicsRedraw2()
        Sub ViewZoomtofit2()
        ReadOnly Property ActiveView As Object
        ReadOnly Property Extension As ModelDocExtension
        ReadOnly Property SelectionManager As Object
        Function FeatureByName(ByVal Name As String) As Object
        Property MaterialPropertyValues As Object
        Function GetComponents(ByVal TopLevelOnly As Boolean) As Object
        Function FirstFeature() As Object
        Function GetUnits() As Object
        Function GetPathName() As String
        Function Save3(ByVal Options As Integer, ByRef Errors As Integer, ByRef Warnings As Integer) As Boolean
    End Interface

    Public Interface AssemblyDoc
        Inherits ModelDoc2
        Function AddComponent4(ByVal CompName As String, ByVal ConfigName As String, ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Component2
        Function AddMate3(ByVal MateTypeFromEnum As Integer, ByVal AlignFromEnum As Integer, ByVal Flip As Boolean, ByVal Distance As Double, ByVal DistanceAbsUpperLimit As Double, ByVal DistanceAbsLowerLimit As Double, ByVal GearRatioNumerator As Double, ByVal GearRatioDenominator As Double, ByVal Angle As Double, ByVal AngleAbsUpperLimit As Double, ByVal AngleAbsLowerLimit As Double, ByVal ForPositioningOnly As Boolean, ByRef ErrorStatus As Integer) As Mate2
        Sub EditRebuild()
    End Interface

    Public Interface PartDoc
        Inherits ModelDoc2
    End Interface

    Public Interface ModelDocExtension
        Function StartRecordingUndoObject() As Boolean
        Function FinishRecordingUndoObject(ByVal Name As String) As Boolean
    End Interface


    Public Interface ModelView
        Property EnableGraphicsUpdate As Boolean
        Function GetVisibleBox() As Object
    End Interface

    Public Interface SelectionMgr
        Function CreateSelectData() As SelectData
    End Interface

    Public Interface SelectData
        Property Mark As Integer
    End Interface

    Public Interface Component2
        ReadOnly Property Name2 As String
        Function GetPathName() As String
        Function GetModelDoc() As Object
        Function GetModelDoc2() As Object
        Function GetMates() As Object
        Function FindAttribute(ByVal AttributeDef As Object, ByVal WhichOne As Integer) As Object
        Function FeatureByName(ByVal Name As String) As Feature
        Property MaterialPropertyValues As Object
        Property Transform2 As MathTransform
        Function [Select](ByVal AppendFlag As Boolean) As Boolean
    End Interface

    Public Interface Entity
        Function Select4(ByVal Append As Boolean, ByVal Data As SelectData) As Boolean
    End Interface

    Public Interface Feature
        ReadOnly Property Name As String
        Function GetErrorCode() As Integer
        Function GetFirstSubFeature() As Object
        Function GetSpecificFeature2() As Object
        Function GetFaces() As Object
        Function GetParents() As Object
        Function GetTypeName() As String
        Function GetNextFeature() As Object
        Function GetNextSubFeature() As Object
    End Interface

    Public Interface Face2
        Function GetTessTriangles(ByVal NoConversion As Boolean) As Object
        Function GetEdges() As Object
        ReadOnly Property Normal As Object
    End Interface

    Public Interface Edge
        Function GetCurve() As Object
    End Interface

    Public Interface Curve
        Function IsCircle() As Boolean
        Function IsLine() As Boolean
        ReadOnly Property CircleParams As Object
    End Interface

    Public Interface Sketch
        Property ModelToSketchTransform As MathTransform
        Function GetSketchSegments() As Object
        Function GetReferenceEntity(ByRef EntityType As Integer) As Object
    End Interface

    Public Interface SketchSegment
        Function GetCurve() As Object
        Function Select4(ByVal Append As Boolean, ByVal Data As SelectData) As Boolean
        Function GetSketch() As Sketch
    End Interface


    Public Interface SketchLine
        Inherits SketchSegment
        Function GetStartPoint2() As Object
        Function GetEndPoint2() As Object
    End Interface

    Public Interface SketchPoint
        Property X As Double
        Property Y As Double
        Property Z As Double
    End Interface

    Public Interface RefAxis
        Function GetRefAxisParams() As Object
    End Interface

    Public Interface RefPlane
        Function GetRefPlaneParams() As Object
        ReadOnly Property Transform As MathTransform
    End Interface

    Public Interface Mate2
        Function GetErrorCode2(ByRef IsWarning As Boolean) As Integer
        Function Select2(ByVal Append As Boolean, ByVal Mark As Integer) As Boolean
    End Interface

    Public Interface Attribute
        Function GetParameter(ByVal Name As String) As Object
        Function GetEntity2() As Object
    End Interface

    Public Interface AttributeDef
        Function AddParameter(ByVal NameIn As String, ByVal Type As Integer, ByVal DefaultValue As Double, ByVal Options As Integer) As Boolean
        Function Register() As Boolean
        Function CreateInstance5(ByVal OwnerDoc As ModelDoc2, ByVal OwnerObj As Object, ByVal NameIn As String, ByVal Options As Integer, ByVal ConfigurationOption As Integer) As Attribute
    End Interface

    Public Interface Parameter
        Function GetStringValue() As String
        Function GetDoubleValue() As Double
        Function SetStringValue(ByVal StringValue As String) As Boolean
        Function SetDoubleValue(ByVal Value As Double) As Boolean
    End Interface

    Public Interface MathUtility
        Function CreateTransform(ByVal ArrayDataIn As Object) As MathTransform
        Function CreatePoint(ByVal ArrayDataIn As Object) As MathPoint
        Function CreateVector(ByVal ArrayDataIn As Object) As MathVector
    End Interface

    Public Interface MathTransform
        Function Multiply(ByVal TransformObjIn As MathTransform) As MathTransform
        Function Inverse() As MathTransform
    End Interface

    Public Interface MathVector
        Property ArrayData As Object
        Function MultiplyTransform(ByVal TransformObjIn As MathTransform) As MathVector
        Function Normalise() As MathVector
        Function Cross(ByVal VectorObjIn As MathVector) As MathVector
        Function Dot(ByVal VectorObjIn As MathVector) As Double
    End Interface

    Public Interface MathPoint
        Property ArrayData As Object
        Function MultiplyTransform(ByVal TransformObjIn As MathTransform) As MathPoint
    End Interface

End Namespace

Namespace SolidWorks.Interop.swconst
    ''' <summary>
    ''' Only none (0), part (1) and assembly (2) are declared in this stub; the SolidWorks
    ''' enumeration also defines drawing as 3, and further document types after it.
    ''' </summary>
    Public Enum swDocumentTypes_e
        swDocNONE = 0
        swDocPART = 1
        swDocASSEMBLY = 2
    End Enum
    <System.Flags> Public Enum swOpenDocOptions_e
        swOpenDocOptions_Silent = 1
        swOpenDocOptions_ReadOnly = 2
    End Enum
    ''' <summary>
    ''' The SolidWorks enumeration continues after inches with feet as 4 and further units; this
    ''' stub stops at inches.
    ''' </summary>
    Public Enum swLengthUnit_e
        swMM = 0
        swCM = 1
        swMETER = 2
        swINCHES = 3
    End Enum
    ''' <summary>
    ''' Only coincident and concentric are declared in this stub; SolidWorks defines many more mate
    ''' types, such as parallel, perpendicular, tangent, distance and angle.
    ''' </summary>
    Public Enum swMateType_e
        swMateCOINCIDENT = 0
        swMateCONCENTRIC = 1
    End Enum
    ''' <summary>
    ''' SolidWorks also defines a closest alignment as 2, which this stub does not declare.
    ''' </summary>
    Public Enum swMateAlign_e
        swMateAlignALIGNED = 0
        swMateAlignANTI_ALIGNED = 1
    End Enum
End Namespace
