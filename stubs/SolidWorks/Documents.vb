' Part of the STAND-IN for SolidWorks, which cannot be had here: part and assembly documents over the
' XML files described in README.md, components, mates, selection, view and undo recording.
Imports System.Xml.Linq

Namespace SolidWorks.Interop.sldworks

    ''' <summary>Any document: title, path, features, selection, material.</summary>
    Public MustInherit Class ModelDoc2Class
        Implements ModelDoc2

        Friend ReadOnly App As SldWorksClass
        Friend ReadOnly PathName As String
        Friend Root As XElement
        Friend ReadOnly Selection As New List(Of Object)
        Private Material As Double()
        Private ReadOnly View As New ModelViewClass
        Private ReadOnly Ext As New ModelDocExtensionClass
        Private ReadOnly SelMgr As New SelectionMgrClass

        Friend Sub New(app As SldWorksClass, fullPath As String, root As XElement)
            Me.App = app
            PathName = fullPath
            Me.Root = root
            Dim m = root.Element("Material")
            If m IsNot Nothing Then Material = Nums(m.Value)
        End Sub

        ''' <summary>1 = part, 2 = assembly.</summary>
        Public Shadows Function [GetType]() As Integer Implements IModelDoc2.GetType
            Return If(TypeOf Me Is AssemblyDocClass, swconst.swDocumentTypes_e.swDocASSEMBLY, swconst.swDocumentTypes_e.swDocPART)
        End Function

        Public Function GetTitle() As String Implements ModelDoc2.GetTitle
            Return Path.GetFileName(PathName)
        End Function

        Public Function GetPathName() As String Implements ModelDoc2.GetPathName
            Return PathName
        End Function

        ''' <summary>(0) is the length unit: mm 0, inch 3.</summary>
        Public Function GetUnits() As Object Implements ModelDoc2.GetUnits
            ' Only element (0) carries meaning here. The fraction base, denominator, significant
            ' digits and rounding that SolidWorks fills in are all 0.
            Return New Object() {If(Eq(Att(Root, "unit"), "inch"), 3, 0), 0, 0, 0, 0}
        End Function

        Friend Function FindFeature(name As String, comp As ComponentClass) As FeatureClass
            Dim el = Root.Descendants("Feature").FirstOrDefault(Function(f) Eq(Att(f, "name"), name))
            Return If(el Is Nothing, Nothing, New FeatureClass(Me, el, comp))
        End Function

        Public Function FeatureByName(Name As String) As Object Implements ModelDoc2.FeatureByName
            Return FindFeature(Name, Nothing)
        End Function

        Public Function FirstFeature() As Object Implements ModelDoc2.FirstFeature
            Return Wrap(Me, Root.Element("Feature"), Nothing)
        End Function

        Public Overridable Function GetComponents(TopLevelOnly As Boolean) As Object Implements ModelDoc2.GetComponents
            Return Nothing
        End Function

        ''' <summary>A document without its own material shows the default grey, opaque.</summary>
        Public Property MaterialPropertyValues As Object Implements ModelDoc2.MaterialPropertyValues
            Get
                Return If(Material Is Nothing, New Double() {0.75, 0.75, 0.75, 1, 1, 0.5, 0.3, 0, 0}, Material.Clone())
            End Get
            Set(value As Object)
                Material = If(value Is Nothing, Nothing, ToDoubles(value))
            End Set
        End Property

        ''' <summary>
        ''' All is ignored, and the whole selection list is cleared.
        ''' </summary>
        Public Sub ClearSelection2(All As Boolean) Implements ModelDoc2.ClearSelection2
            Selection.Clear()
        End Sub

        ''' <summary>Removes what is selected (assemblies: components with their mates, and mates).</summary>
        Friend Overridable Sub DeleteSelected()
            Selection.Clear()
        End Sub

        Public Sub EditDelete() Implements ModelDoc2.EditDelete
            DeleteSelected()
        End Sub

        ''' <summary>
        ''' YesAll is ignored, and the result is always True.
        ''' </summary>
        Public Function DeleteSelection(YesAll As Boolean) As Boolean Implements ModelDoc2.DeleteSelection
            DeleteSelected()
            Return True
        End Function

        ''' <summary>
        ''' Nothing is rebuilt, since there is no geometry to recompute, so the result is always
        ''' True.
        ''' </summary>
        Public Function EditRebuild3() As Boolean Implements ModelDoc2.EditRebuild3
            Return True
        End Function

        Public Sub GraphicsRedraw2() Implements ModelDoc2.GraphicsRedraw2
        End Sub

        Public Sub ViewZoomtofit2() Implements ModelDoc2.ViewZoomtofit2
        End Sub

        Public ReadOnly Property ActiveView As Object Implements ModelDoc2.ActiveView
            Get
                Return View
            End Get
        End Property

        Public ReadOnly Property Extension As ModelDocExtension Implements ModelDoc2.Extension
            Get
                Return Ext
            End Get
        End Property

        Public ReadOnly Property SelectionManager As Object Implements ModelDoc2.SelectionManager
            Get
                Return SelMgr
            End Get
        End Property

        ''' <summary>Writes the document back to its file (assemblies only; parts are not changed).</summary>
        Friend Overridable Sub Save()
        End Sub

        ''' <summary>
        ''' Options are ignored, and Errors and Warnings are always 0. A part is never written back
        ''' to disk, whereas SolidWorks saves parts too.
        ''' </summary>
        Public Function Save3(Options As Integer, ByRef Errors As Integer, ByRef Warnings As Integer) As Boolean Implements ModelDoc2.Save3
            Save()
            Errors = 0
            Warnings = 0
            Return True
        End Function
    End Class

    Public Class PartDocClass
        Inherits ModelDoc2Class
        Implements PartDoc

        Friend Sub New(app As SldWorksClass, fullPath As String, root As XElement)
            MyBase.New(app, fullPath, root)
        End Sub
    End Class

    ''' <summary>An assembly: ordered components and the mates between them. No solver.</summary>
    Public Class AssemblyDocClass
        Inherits ModelDoc2Class
        Implements AssemblyDoc

        Friend ReadOnly Components As New List(Of ComponentClass)
        Friend ReadOnly Mates As New List(Of Mate2Class)

        Friend Sub New(app As SldWorksClass, fullPath As String, root As XElement)
            MyBase.New(app, fullPath, root)
            Dim folder = Path.GetDirectoryName(fullPath)
            For Each ce In root.Elements("Component")
                Dim file = Att(ce, "file").Replace("\"c, "/"c)
                Dim full = NormPath(If(Path.IsPathRooted(file), file, Path.Combine(folder, file)))
                Dim c As New ComponentClass(Me, Att(ce, "name"), full, app.Load(full, False))
                If Att(ce, "transform") IsNot Nothing Then c.Xform = Nums(Att(ce, "transform"))
                If ce.Element("Material") IsNot Nothing Then c.Material = Nums(ce.Element("Material").Value)
                c.Attributes.AddRange(ce.Elements("Attribute").Select(Function(a) New XElement(a)))
                Components.Add(c)
            Next
            For Each mx In root.Elements("Mate")
                Dim m As New Mate2Class(Me, CInt(Num(mx, "type")), CInt(Num(mx, "align")), CInt(Num(mx, "error")))
                For Each en In mx.Elements("Entity")
                    Dim compName = Att(en, "component")
                    m.Ends.Add(Tuple.Create(Components.FirstOrDefault(Function(c) Eq(c.Name2, compName)), Att(en, "id")))
                Next
                Mates.Add(m)
            Next
        End Sub

        ''' <summary>
        ''' TopLevelOnly is ignored, and all components the assembly lists are returned.
        ''' </summary>
        Public Overrides Function GetComponents(TopLevelOnly As Boolean) As Object
            Return ObjArray(Components)
        End Function

        ''' <summary>
        ''' ConfigName is ignored, and the component is placed by translation only, with no
        ''' rotation.
        ''' </summary>
        Public Function AddComponent4(CompName As String, ConfigName As String, X As Double, Y As Double, Z As Double) As Component2 Implements AssemblyDoc.AddComponent4
            Dim full = NormPath(CompName)
            Dim d = App.Load(full, False)
            If d Is Nothing Then Return Nothing
            Dim baseName = Path.GetFileNameWithoutExtension(full)
            Dim n = 1
            While Components.Any(Function(c) Eq(c.Name2, baseName & "-" & n))
                n += 1
            End While
            Dim comp As New ComponentClass(Me, baseName & "-" & n, full, d)
            comp.Xform = New Double() {1, 0, 0, 0, 1, 0, 0, 0, 1, X, Y, Z, 1, 0, 0, 0}
            Components.Add(comp)
            Return comp
        End Function

        ''' <summary>Mates the first two selected entities; records it unless ForPositioningOnly. ErrorStatus 1 = no error.</summary>
        Public Function AddMate3(MateTypeFromEnum As Integer, AlignFromEnum As Integer, Flip As Boolean, Distance As Double, DistanceAbsUpperLimit As Double, DistanceAbsLowerLimit As Double, GearRatioNumerator As Double, GearRatioDenominator As Double, Angle As Double, AngleAbsUpperLimit As Double, AngleAbsLowerLimit As Double, ForPositioningOnly As Boolean, ByRef ErrorStatus As Integer) As Mate2 Implements AssemblyDoc.AddMate3
            ' Flip, distance, angle and gear arguments are not stored. No solver runs, so, unlike
            ' in SolidWorks, no component moves.
            Dim ents = Selection.OfType(Of EntityClass)().Take(2).ToList()
            If ents.Count < 2 Then
                ErrorStatus = 0
                Return Nothing
            End If
            ErrorStatus = 1
            If ForPositioningOnly Then Return Nothing
            Dim m As New Mate2Class(Me, MateTypeFromEnum, AlignFromEnum, 0)
            For Each e In ents
                m.Ends.Add(Tuple.Create(e.Comp, e.Id))
            Next
            Mates.Add(m)
            Return m
        End Function

        Public Sub EditRebuild() Implements AssemblyDoc.EditRebuild
        End Sub

        Friend Overrides Sub DeleteSelected()
            Dim gone = Selection.OfType(Of ComponentClass)().ToList()
            Components.RemoveAll(Function(c) gone.Contains(c))
            Mates.RemoveAll(Function(m) Selection.Contains(m) OrElse m.Ends.Any(Function(e) gone.Contains(e.Item1)))
            Selection.Clear()
        End Sub

        Friend Overrides Sub Save()
            Dim folder = Path.GetDirectoryName(PathName) & "/"
            Root = New XElement("Assembly",
                Components.Select(Function(c) New XElement("Component",
                    New XAttribute("name", c.Name2),
                    New XAttribute("file", If(c.PathName.StartsWith(folder, StringComparison.OrdinalIgnoreCase), c.PathName.Substring(folder.Length), c.PathName)),
                    New XAttribute("transform", Fmt(c.Xform)),
                    If(c.Material Is Nothing, Nothing, New XElement("Material", Fmt(c.Material))),
                    c.Attributes)),
                Mates.Select(Function(m) New XElement("Mate",
                    New XAttribute("type", m.MateType), New XAttribute("align", m.Align), New XAttribute("error", m.ErrorCode),
                    m.Ends.Select(Function(e) New XElement("Entity",
                        New XAttribute("component", If(e.Item1 Is Nothing, "", e.Item1.Name2)), New XAttribute("id", e.Item2))))))
            Root.Save(PathName)
        End Sub
    End Class

    ''' <summary>A component of an assembly: a placed part or sub-assembly document.</summary>
    Public Class ComponentClass
        Implements Component2

        Friend ReadOnly Assy As AssemblyDocClass
        Friend ReadOnly Doc As ModelDoc2Class
        Friend ReadOnly PathName As String
        Private ReadOnly CompName As String
        Friend Xform As Double() = Identity()
        Friend Material As Double()
        ''' <summary>Attribute instances, as README's &lt;Attribute&gt; elements.</summary>
        Friend ReadOnly Attributes As New List(Of XElement)

        Friend Sub New(assy As AssemblyDocClass, name As String, fullPath As String, doc As ModelDoc2Class)
            Me.Assy = assy
            CompName = name
            PathName = fullPath
            Me.Doc = doc
        End Sub

        Public ReadOnly Property Name2 As String Implements Component2.Name2
            Get
                Return CompName
            End Get
        End Property

        Public Function GetPathName() As String Implements Component2.GetPathName
            Return PathName
        End Function

        Public Function GetModelDoc() As Object Implements Component2.GetModelDoc
            Return Doc
        End Function

        Public Function GetModelDoc2() As Object Implements Component2.GetModelDoc2
            Return Doc
        End Function

        Public Function GetMates() As Object Implements Component2.GetMates
            Return ObjArray(Assy.Mates.Where(Function(m) m.Ends.Any(Function(e) e.Item1 Is Me)))
        End Function

        Public Function FindAttribute(AttributeDef As Object, WhichOne As Integer) As Object Implements Component2.FindAttribute
            Dim defName = CType(AttributeDef, AttributeDefClass).Name
            Dim el = Attributes.FirstOrDefault(Function(a) Eq(Att(a, "definition"), defName))
            Return If(el Is Nothing, Nothing, New AttributeClass(Assy, el, Me))
        End Function

        Public Function FeatureByName(Name As String) As Feature Implements Component2.FeatureByName
            Return If(Doc Is Nothing, Nothing, Doc.FindFeature(Name, Me))
        End Function

        Public Property MaterialPropertyValues As Object Implements Component2.MaterialPropertyValues
            Get
                Return If(Material Is Nothing, Nothing, Material.Clone())
            End Get
            Set(value As Object)
                Material = If(value Is Nothing, Nothing, ToDoubles(value))
            End Set
        End Property

        Public Property Transform2 As MathTransform Implements Component2.Transform2
            Get
                Return New MathTransformClass(Xform)
            End Get
            Set(value As MathTransform)
                Xform = CType(CType(value, MathTransformClass).D.Clone(), Double())
            End Set
        End Property

        Public Function [Select](AppendFlag As Boolean) As Boolean Implements Component2.Select
            If Not AppendFlag Then Assy.Selection.Clear()
            Assy.Selection.Add(Me)
            Return True
        End Function
    End Class

    ''' <summary>A mate: type, alignment, error code and its two (component, entity id) ends.</summary>
    Public Class Mate2Class
        Implements Mate2

        Friend ReadOnly Assy As AssemblyDocClass
        Friend ReadOnly MateType, Align, ErrorCode As Integer
        Friend ReadOnly Ends As New List(Of Tuple(Of ComponentClass, String))

        Friend Sub New(assy As AssemblyDocClass, mateType As Integer, align As Integer, errorCode As Integer)
            Me.Assy = assy
            Me.MateType = mateType
            Me.Align = align
            Me.ErrorCode = errorCode
        End Sub

        ''' <summary>
        ''' IsWarning is always False, and the code stored in the file or set at creation is
        ''' returned unchanged.
        ''' </summary>
        Public Function GetErrorCode2(ByRef IsWarning As Boolean) As Integer Implements Mate2.GetErrorCode2
            IsWarning = False
            Return ErrorCode
        End Function

        Public Function Select2(Append As Boolean, Mark As Integer) As Boolean Implements Mate2.Select2
            If Not Append Then Assy.Selection.Clear()
            Assy.Selection.Add(Me)
            Return True
        End Function
    End Class

    Public Class ModelViewClass
        Implements ModelView

        Public Property EnableGraphicsUpdate As Boolean = True Implements ModelView.EnableGraphicsUpdate

        ''' <summary>
        ''' Four zeros are always returned, not the view's visible bounds as SolidWorks gives.
        ''' </summary>
        Public Function GetVisibleBox() As Object Implements ModelView.GetVisibleBox
            Return New Double(3) {}
        End Function
    End Class

    Public Class SelectionMgrClass
        Implements SelectionMgr

        Public Function CreateSelectData() As SelectData Implements SelectionMgr.CreateSelectData
            Return New SelectDataClass
        End Function
    End Class

    Public Class SelectDataClass
        Implements SelectData

        Public Property Mark As Integer Implements SelectData.Mark
    End Class

    ''' <summary>Undo recording: counts the finished undo objects and keeps the last name.</summary>
    Public Class ModelDocExtensionClass
        Implements ModelDocExtension

        Public Property UndoCount As Integer
        Public Property LastUndoName As String

        ''' <summary>
        ''' Nothing is recorded at the start, and only FinishRecordingUndoObject counts undo
        ''' objects.
        ''' </summary>
        Public Function StartRecordingUndoObject() As Boolean Implements ModelDocExtension.StartRecordingUndoObject
            Return True
        End Function

        Public Function FinishRecordingUndoObject(Name As String) As Boolean Implements ModelDocExtension.FinishRecordingUndoObject
            UndoCount += 1
            LastUndoName = Name
            Return True
        End Function
    End Class

End Namespace
