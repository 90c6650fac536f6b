' Part of the STAND-IN for SolidWorks, which cannot be had here: the application object (document
' registry, math utility, attribute definitions, frame window) and helpers for the XML documents.
Imports System.Globalization
Imports System.Xml
Imports System.Xml.Linq

Namespace SolidWorks.Interop.sldworks

    ''' <summary>The application: keeps the open documents, keyed by full path (case-insensitive).</summary>
    Public Class SldWorksClass
        Implements SldWorks

        Private ReadOnly Docs As New Dictionary(Of String, ModelDoc2Class)(StringComparer.OrdinalIgnoreCase)
        Private Active As ModelDoc2Class
        Private ReadOnly MathUtil As New MathUtilityClass
        Private FrameObj As FrameClass

        ''' <summary>Returns the open document, or loads it from its XML file (Nothing when missing or unknown).</summary>
        Friend Function Load(fileName As String, activate As Boolean) As ModelDoc2Class
            Dim full = NormPath(fileName)
            Dim d As ModelDoc2Class = Nothing
            If Not Docs.TryGetValue(full, d) Then
                If Not File.Exists(full) Then Return Nothing
                Dim root As XElement
                Try
                    root = XElement.Load(full)
                Catch ex As XmlException
                    Return Nothing
                End Try
                Select Case root.Name.LocalName
                    Case "Part" : d = New PartDocClass(Me, full, root)
                    Case "Assembly" : d = New AssemblyDocClass(Me, full, root)
                    Case Else : Return Nothing
                End Select
                Docs(full) = d
            End If
            If activate Then Active = d
            Return d
        End Function

        ''' <summary>An open document named by its full path or its title.</summary>
        Private Function Find(name As String) As ModelDoc2Class
            If name Is Nothing Then Return Nothing
            Dim full = NormPath(name)
            Return Docs.Values.FirstOrDefault(Function(d) Eq(d.PathName, full) OrElse Eq(d.GetTitle(), name.Trim()))
        End Function

        ''' <summary>Activates and returns the document when it is of the type asked for (1 part, 2 assembly), as SolidWorks opens no part as an assembly or the reverse.</summary>
        Private Function WhenOfType(d As ModelDoc2Class, type As Integer) As ModelDoc2Class
            If d Is Nothing OrElse (TypeOf d Is AssemblyDocClass) <> (type = swconst.swDocumentTypes_e.swDocASSEMBLY) Then Return Nothing
            Active = d
            Return d
        End Function

        ''' <summary>
        ''' Options and Configuration are ignored. Errors is 2 for every failure, including a
        ''' document of the wrong type, and Warnings is always 0, whereas SolidWorks reports a
        ''' different code for each kind of load failure.
        ''' </summary>
        Public Function OpenDoc6(FileName As String, Type As Integer, Options As Integer, Configuration As String, ByRef Errors As Integer, ByRef Warnings As Integer) As ModelDoc2 Implements SldWorks.OpenDoc6
            Dim d = WhenOfType(Load(FileName, False), Type)
            Errors = If(d Is Nothing, 2, 0)
            Warnings = 0
            Return d
        End Function

        Public Function OpenDocSilent(FileName As String, Type As Integer, ByRef Errors As Integer) As ModelDoc2 Implements SldWorks.OpenDocSilent
            Dim d = WhenOfType(Load(FileName, False), Type)
            Errors = If(d Is Nothing, 2, 0)
            Return d
        End Function

        Public Sub CloseDoc(Name As String) Implements SldWorks.CloseDoc
            Dim d = Find(Name)
            If d Is Nothing Then Return
            Docs.Remove(d.PathName)
            If Active Is d Then Active = Nothing
        End Sub

        Public Function ActivateDoc(Name As String) As Object Implements SldWorks.ActivateDoc
            Dim d = Find(Name)
            If d IsNot Nothing Then Active = d
            Return d
        End Function

        Public Function ActivateDoc2(Name As String, Silent As Boolean, ByRef Errors As Integer) As Object Implements SldWorks.ActivateDoc2
            Dim d = ActivateDoc(Name)
            Errors = If(d Is Nothing, 1, 0)
            Return d
        End Function

        Public ReadOnly Property ActiveDoc As Object Implements SldWorks.ActiveDoc
            Get
                Return Active
            End Get
        End Property

        Public Function GetMathUtility() As Object Implements SldWorks.GetMathUtility
            Return MathUtil
        End Function

        Public Function DefineAttribute(Name As String) As Object Implements SldWorks.DefineAttribute
            Return New AttributeDefClass(Name)
        End Function

        ''' <summary>The frame: a real, empty window, opened on the first call.</summary>
        Public Function Frame() As Object Implements SldWorks.Frame
            If FrameObj Is Nothing Then FrameObj = New FrameClass()
            Return FrameObj
        End Function

        Public Function IFrameObject() As Frame Implements SldWorks.IFrameObject
            Return CType(Frame(), Frame)
        End Function

        ''' <summary>
        ''' Every file gets the single name "Default", whereas SolidWorks returns the configurations
        ''' actually stored in the file.
        ''' </summary>
        Public Function GetConfigurationNames(FilePathName As String) As Object Implements SldWorks.GetConfigurationNames
            Return New String() {"Default"}
        End Function

        ''' <summary>
        ''' No preview image is ever returned, whereas SolidWorks gives the saved preview bitmap
        ''' when the file has one.
        ''' </summary>
        Public Function GetPreviewBitmap(FilePathName As String, ConfigName As String) As Object Implements SldWorks.GetPreviewBitmap
            Return Nothing
        End Function
    End Class

    ''' <summary>The main window of the stand-in; forms are shown over it.</summary>
    Public Class FrameClass
        Implements Frame

        Private ReadOnly Window As System.Windows.Forms.Form

        Friend Sub New()
            Window = New System.Windows.Forms.Form With {.Text = "SolidWorks (stand-in)", .StartPosition = System.Windows.Forms.FormStartPosition.Manual, .Bounds = New System.Drawing.Rectangle(0, 0, 1200, 900)}
            Window.Show()
        End Sub

        Public Function GetHWnd() As Integer Implements Frame.GetHWnd
            Return Window.Handle.ToInt32()
        End Function
    End Class

    ''' <summary>Helpers for paths, numbers and the XML documents.</summary>
    Friend Module SwData
        Friend ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        Private ReadOnly EntityElements As String() = {"Feature", "Face", "Circle", "Line"}

        Friend Function NormPath(fileName As String) As String
            Return Path.GetFullPath(fileName.Trim().Replace("\"c, "/"c))
        End Function

        Friend Function Eq(a As String, b As String) As Boolean
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function

        Friend Function Att(el As XElement, name As String) As String
            Dim a = el.Attribute(name)
            Return If(a Is Nothing, Nothing, a.Value)
        End Function

        Friend Function Nums(text As String) As Double()
            If text Is Nothing Then Return New Double() {}
            Return text.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).
                Select(Function(t) Double.Parse(t, Inv)).ToArray()
        End Function

        ''' <summary>A number attribute (default when absent).</summary>
        Friend Function Num(el As XElement, name As String, Optional def As Double = 0) As Double
            Dim t = Att(el, name)
            Return If(t Is Nothing, def, Double.Parse(t, Inv))
        End Function

        ''' <summary>A three-number attribute ("x y z").</summary>
        Friend Function Vec(el As XElement, name As String) As Double()
            Dim v = Nums(Att(el, name))
            ReDim Preserve v(2)
            Return v
        End Function

        Friend Function Fmt(values As IEnumerable(Of Double)) As String
            Return String.Join(" ", values.Select(Function(v) v.ToString("R", Inv)))
        End Function

        ''' <summary>Any .NET array of numbers as a new Double().</summary>
        Friend Function ToDoubles(o As Object) As Double()
            Dim a = CType(o, Array)
            Dim r(a.Length - 1) As Double
            For i = 0 To a.Length - 1
                r(i) = CDbl(a.GetValue(i))
            Next
            Return r
        End Function

        ''' <summary>An Object() of the items, or Nothing when there are none.</summary>
        Friend Function ObjArray(Of T)(items As IEnumerable(Of T)) As Object
            Dim a = items.Cast(Of Object)().ToArray()
            Return If(a.Length = 0, Nothing, a)
        End Function

        Friend Function Cross(a As Double(), b As Double()) As Double()
            Return New Double() {a(1) * b(2) - a(2) * b(1), a(2) * b(0) - a(0) * b(2), a(0) * b(1) - a(1) * b(0)}
        End Function

        Friend Function Unit(a As Double()) As Double()
            Dim len = Math.Sqrt(a(0) * a(0) + a(1) * a(1) + a(2) * a(2))
            Return If(len = 0, CType(a.Clone(), Double()), a.Select(Function(v) v / len).ToArray())
        End Function

        Friend Function Identity() As Double()
            Return New Double() {1, 0, 0, 0, 1, 0, 0, 0, 1, 0, 0, 0, 1, 0, 0, 0}
        End Function

        ''' <summary>The stand-in object for a document element, in the given component context.</summary>
        Friend Function Wrap(doc As ModelDoc2Class, el As XElement, comp As ComponentClass) As Object
            If el Is Nothing Then Return Nothing
            Select Case el.Name.LocalName
                Case "Feature" : Return New FeatureClass(doc, el, comp)
                Case "Face" : Return New Face2Class(doc, el, comp)
                Case "Circle" : Return New EdgeClass(doc, el, comp)
                Case "Line" : Return New SketchLineClass(doc, el, comp)
                Case "Sketch" : Return New SketchClass(doc, el, comp)
                Case "Attribute" : Return New AttributeClass(doc, el, comp)
                Case "RefAxis" : Return New RefAxisClass(doc, el, comp)
                Case "RefPlane" : Return New RefPlaneClass(doc, el, comp)
            End Select
            Return Nothing
        End Function

        ''' <summary>The feature (by name), face, edge or sketch line (by id) of a document, or Nothing.</summary>
        Friend Function FindEntity(doc As ModelDoc2Class, id As String, comp As ComponentClass) As Object
            If doc Is Nothing OrElse String.IsNullOrEmpty(id) Then Return Nothing
            For Each e In doc.Root.Descendants()
                If Array.IndexOf(EntityElements, e.Name.LocalName) >= 0 AndAlso
                   Eq(Att(e, If(e.Name.LocalName = "Feature", "name", "id")), id) Then Return Wrap(doc, e, comp)
            Next
            Return Nothing
        End Function
    End Module

End Namespace
