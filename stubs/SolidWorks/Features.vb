' Part of the STAND-IN for SolidWorks, which cannot be had here: features, sketches, reference axes
' and planes, attributes and parameters of the XML part documents. Every object reached through a
' component remembers it (Comp), so that selecting it in the assembly and mating it refer to it.
Imports System.Xml.Linq

Namespace SolidWorks.Interop.sldworks

    ''' <summary>An element of a document, seen in a component context (Comp Nothing: the part itself).</summary>
    Public MustInherit Class PartObject
        Friend ReadOnly Doc As ModelDoc2Class
        Friend ReadOnly El As XElement
        Friend ReadOnly Comp As ComponentClass

        Friend Sub New(doc As ModelDoc2Class, el As XElement, comp As ComponentClass)
            Me.Doc = doc
            Me.El = el
            Me.Comp = comp
        End Sub
    End Class

    ''' <summary>Anything selectable: features, faces, edges, sketch lines.</summary>
    Public MustInherit Class EntityClass
        Inherits PartObject
        Implements Entity

        Friend Sub New(doc As ModelDoc2Class, el As XElement, comp As ComponentClass)
            MyBase.New(doc, el, comp)
        End Sub

        ''' <summary>The name a mate records for this entity.</summary>
        Friend Overridable ReadOnly Property Id As String
            Get
                Return Att(El, "id")
            End Get
        End Property

        ''' <summary>Adds (component, entity) to the assembly's selection, or to the part's without a component.</summary>
        Public Function Select4(Append As Boolean, Data As SelectData) As Boolean Implements Entity.Select4
            Dim sel = If(Comp Is Nothing, Doc.Selection, Comp.Assy.Selection)
            If Not Append Then sel.Clear()
            sel.Add(Me)
            Return True
        End Function
    End Class

    Public Class FeatureClass
        Inherits EntityClass
        Implements Feature

        Friend Sub New(doc As ModelDoc2Class, el As XElement, comp As ComponentClass)
            MyBase.New(doc, el, comp)
        End Sub

        Friend Overrides ReadOnly Property Id As String
            Get
                Return Name
            End Get
        End Property

        Public ReadOnly Property Name As String Implements Feature.Name
            Get
                Return Att(El, "name")
            End Get
        End Property

        Public Function GetTypeName() As String Implements Feature.GetTypeName
            Return Att(El, "type")
        End Function

        Public Function GetErrorCode() As Integer Implements Feature.GetErrorCode
            Return CInt(Num(El, "error"))
        End Function

        Public Function GetFirstSubFeature() As Object Implements Feature.GetFirstSubFeature
            Return Wrap(Doc, El.Element("Feature"), Comp)
        End Function

        Public Function GetNextSubFeature() As Object Implements Feature.GetNextSubFeature
            Return Wrap(Doc, El.ElementsAfterSelf("Feature").FirstOrDefault(), Comp)
        End Function

        Public Function GetNextFeature() As Object Implements Feature.GetNextFeature
            Return GetNextSubFeature()
        End Function

        Public Function GetParents() As Object Implements Feature.GetParents
            Dim names = If(Att(El, "parents"), "").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Return ObjArray(names.Select(Function(n) Doc.FindFeature(n, Comp)).Where(Function(f) f IsNot Nothing))
        End Function

        Public Function GetFaces() As Object Implements Feature.GetFaces
            Return ObjArray(El.Elements("Face").Select(Function(f) Wrap(Doc, f, Comp)))
        End Function

        ''' <summary>The Sketch, Attribute, RefAxis or RefPlane object of the feature, or Nothing.</summary>
        Public Function GetSpecificFeature2() As Object Implements Feature.GetSpecificFeature2
            Return Wrap(Doc, El.Elements().FirstOrDefault(Function(e) e.Name.LocalName <> "Feature" AndAlso e.Name.LocalName <> "Face"), Comp)
        End Function
    End Class

    Public Class SketchClass
        Inherits PartObject
        Implements Sketch

        Friend Sub New(doc As ModelDoc2Class, el As XElement, comp As ComponentClass)
            MyBase.New(doc, el, comp)
        End Sub

        Public Property ModelToSketchTransform As MathTransform Implements Sketch.ModelToSketchTransform
            Get
                Dim t = Att(El, "toSketch")
                Return New MathTransformClass(If(t Is Nothing, Identity(), Nums(t)))
            End Get
            Set(value As MathTransform)
                El.SetAttributeValue("toSketch", Fmt(CType(value, MathTransformClass).D))
            End Set
        End Property

        Public Function GetSketchSegments() As Object Implements Sketch.GetSketchSegments
            Return ObjArray(El.Elements("Line").Select(Function(l) Wrap(Doc, l, Comp)))
        End Function

        ''' <summary>The plane or face the sketch lies on (its "reference"), or Nothing.</summary>
        Public Function GetReferenceEntity(ByRef EntityType As Integer) As Object Implements Sketch.GetReferenceEntity
            Return FindEntity(Doc, Att(El, "reference"), Comp)
        End Function
    End Class

    ''' <summary>A sketch line segment; points are in sketch coordinates.</summary>
    Public Class SketchLineClass
        Inherits EntityClass
        Implements SketchLine

        Friend Sub New(doc As ModelDoc2Class, el As XElement, comp As ComponentClass)
            MyBase.New(doc, el, comp)
        End Sub

        ''' <summary>The line's id, or else "sketch feature name/n" (n counts the lines from 1).</summary>
        Friend Overrides ReadOnly Property Id As String
            Get
                Return If(Att(El, "id"), Att(El.Parent.Parent, "name") & "/" & (El.ElementsBeforeSelf("Line").Count() + 1))
            End Get
        End Property

        Public Function GetCurve() As Object Implements SketchSegment.GetCurve
            Return New CurveClass(Nothing)
        End Function

        Public Function GetSketch() As Sketch Implements SketchSegment.GetSketch
            Return New SketchClass(Doc, El.Parent, Comp)
        End Function

        Private Function SegmentSelect4(Append As Boolean, Data As SelectData) As Boolean Implements SketchSegment.Select4
            Return Select4(Append, Data)
        End Function

        Public Function GetStartPoint2() As Object Implements SketchLine.GetStartPoint2
            Return New SketchPointClass(Vec(El, "start"))
        End Function

        Public Function GetEndPoint2() As Object Implements SketchLine.GetEndPoint2
            Return New SketchPointClass(Vec(El, "end"))
        End Function
    End Class

    Public Class SketchPointClass
        Implements SketchPoint

        Friend Sub New(p As Double())
            X = p(0)
            Y = p(1)
            Z = p(2)
        End Sub

        Public Property X As Double Implements SketchPoint.X
        Public Property Y As Double Implements SketchPoint.Y
        Public Property Z As Double Implements SketchPoint.Z
    End Class

    Public Class RefAxisClass
        Inherits PartObject
        Implements RefAxis

        Friend Sub New(doc As ModelDoc2Class, el As XElement, comp As ComponentClass)
            MyBase.New(doc, el, comp)
        End Sub

        ''' <summary>Point 1 (0..2) and point 2 (3..5), part space.</summary>
        Public Function GetRefAxisParams() As Object Implements RefAxis.GetRefAxisParams
            Return Vec(El, "p1").Concat(Vec(El, "p2")).ToArray()
        End Function
    End Class

    Public Class RefPlaneClass
        Inherits PartObject
        Implements RefPlane

        Friend Sub New(doc As ModelDoc2Class, el As XElement, comp As ComponentClass)
            MyBase.New(doc, el, comp)
        End Sub

        ''' <summary>Origin (0..2), x direction (3..5), normal (6..8).</summary>
        Public Function GetRefPlaneParams() As Object Implements RefPlane.GetRefPlaneParams
            Return Vec(El, "origin").Concat(Vec(El, "xdir")).Concat(Vec(El, "normal")).ToArray()
        End Function

        ''' <summary>Rotation rows x direction, normal × x direction, normal; translation the origin.</summary>
        Public ReadOnly Property Transform As MathTransform Implements RefPlane.Transform
            Get
                Dim x = Vec(El, "xdir"), n = Vec(El, "normal")
                Return New MathTransformClass(x.Concat(Cross(n, x)).Concat(n).Concat(Vec(El, "origin")).Concat({1.0, 0, 0, 0}).ToArray())
            End Get
        End Property
    End Class

    ''' <summary>An attribute: of an attribute feature (part) or an instance on a component (assembly).</summary>
    Public Class AttributeClass
        Inherits PartObject
        Implements Attribute

        Friend Sub New(doc As ModelDoc2Class, el As XElement, comp As ComponentClass)
            MyBase.New(doc, el, comp)
        End Sub

        Public Function GetParameter(Name As String) As Object Implements Attribute.GetParameter
            Dim p = El.Elements("Parameter").FirstOrDefault(Function(e) Eq(Att(e, "name"), Name))
            Return If(p Is Nothing, Nothing, New ParameterClass(p))
        End Function

        ''' <summary>The feature, face or edge named by "entity", in the same component context.</summary>
        Public Function GetEntity2() As Object Implements Attribute.GetEntity2
            Return FindEntity(Doc, Att(El, "entity"), Comp)
        End Function
    End Class

    ''' <summary>A parameter, loosely typed: its value is kept as text (invariant culture).</summary>
    Public Class ParameterClass
        Implements Parameter

        Private ReadOnly El As XElement

        Friend Sub New(el As XElement)
            Me.El = el
        End Sub

        Public Function GetStringValue() As String Implements Parameter.GetStringValue
            Return If(Att(El, "value"), "")
        End Function

        Public Function GetDoubleValue() As Double Implements Parameter.GetDoubleValue
            Dim d As Double
            Double.TryParse(GetStringValue(), Globalization.NumberStyles.Float, Inv, d)
            Return d
        End Function

        Public Function SetStringValue(StringValue As String) As Boolean Implements Parameter.SetStringValue
            El.SetAttributeValue("value", StringValue)
            Return True
        End Function

        Public Function SetDoubleValue(Value As Double) As Boolean Implements Parameter.SetDoubleValue
            El.SetAttributeValue("value", Value.ToString("R", Inv))
            Return True
        End Function
    End Class

    ''' <summary>An attribute definition; instances are matched to it by its name.</summary>
    Public Class AttributeDefClass
        Implements AttributeDef

        Friend ReadOnly Name As String
        Private ReadOnly Params As New List(Of Tuple(Of String, Integer, Double))

        Friend Sub New(name As String)
            Me.Name = name
        End Sub

        ''' <summary>Type 1 is a string parameter; any other type is a number.</summary>
        Public Function AddParameter(NameIn As String, Type As Integer, DefaultValue As Double, Options As Integer) As Boolean Implements AttributeDef.AddParameter
            If Not Params.Any(Function(p) Eq(p.Item1, NameIn)) Then Params.Add(Tuple.Create(NameIn, Type, DefaultValue))
            Return True
        End Function

        Public Function Register() As Boolean Implements AttributeDef.Register
            Return True
        End Function

        ''' <summary>Puts a new attribute on the component; throws when the document already has one of that name.</summary>
        Public Function CreateInstance5(OwnerDoc As ModelDoc2, OwnerObj As Object, NameIn As String, Options As Integer, ConfigurationOption As Integer) As Attribute Implements AttributeDef.CreateInstance5
            Dim assy = CType(OwnerDoc, AssemblyDocClass)
            If assy.Components.Any(Function(c) c.Attributes.Any(Function(a) Eq(Att(a, "name"), NameIn))) Then
                Throw New InvalidOperationException("The document already has an attribute named " & NameIn & ".")
            End If
            Dim el As New XElement("Attribute", New XAttribute("name", NameIn), New XAttribute("definition", Name),
                Params.Select(Function(p) New XElement("Parameter", New XAttribute("name", p.Item1),
                    New XAttribute("type", If(p.Item2 = 1, "string", "number")),
                    New XAttribute("value", If(p.Item2 = 1, "", p.Item3.ToString("R", Inv))))))
            Dim comp = CType(OwnerObj, ComponentClass)
            comp.Attributes.Add(el)
            Return New AttributeClass(assy, el, comp)
        End Function
    End Class

End Namespace
