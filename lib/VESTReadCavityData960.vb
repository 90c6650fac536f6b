' Reads cavity parameters and geometry from a manifold part and converts sizes and units.
' CavityData finds the attribute sub-feature that carries a CavityID parameter, and each property
' then looks up one string parameter by name. Numeric properties go through
' Utility.EvaluateCircleDia, so an empty value reads as 0. Centre and axis come from the first
' SketchLine of the cavity's first sub-feature, mapped into model space by the inverse of the
' sketch's model-to-sketch transform. LayoutVariables reads and writes key=value lines in a
' settings file and reports each document's length unit, its cavity features and whether it is a
' virtual design.
Imports System.Globalization

Namespace VESTReadCavityData960.Extensions.classes

    ''' <summary>How a placed part is ordered within its cavity (stored as its assembly order).</summary>
    Public Enum CyclingFeature_e
        Undefined = -1
        Nocycle = 0
    End Enum

    ''' <summary>
    ''' One cavity feature of a manifold part. The values are the string parameters of the cavity's
    ''' attribute sub-feature (the one holding "CavityID"); centre and axis come from the first line
    ''' of the cavity's sketch, its first sub-feature. Sizes are the stored strings, in the part's unit
    ''' whatever unit is passed; centre and axis are in metres.
    ''' </summary>
    Public Class CavityData

        Private ReadOnly app As SldWorks
        Private ReadOnly cavityFeature As Feature
        ''' <summary>
        ''' Filled by PrepareCavityForRead, or by Text on first use. It stays Nothing when the
        ''' feature has no cavity attribute, and every text property then reads "".
        ''' </summary>
        Private data As SolidWorks.Interop.sldworks.Attribute

        Public Sub New(ByVal app As SldWorks, ByVal cavityFeature As Object, ByVal doc As Object, ByVal unit As swLengthUnit_e)
            Me.app = app
            ' TryCast leaves the field Nothing when the object is not a Feature; reads then give
            ' "" and the geometry calls return False instead of throwing.
            Me.cavityFeature = TryCast(cavityFeature, Feature)
        End Sub

        ''' <summary>Finds the cavity's data attribute; False when the feature has none.</summary>
        Public Function PrepareCavityForRead() As Boolean
            ' Stores the attribute for later reads; calling again searches afresh.
            data = FindCavityAttribute(cavityFeature)
            Return data IsNot Nothing
        End Function

        ''' <summary>The attribute sub-feature of the feature that holds a "CavityID" parameter, or Nothing.</summary>
        Friend Shared Function FindCavityAttribute(ByVal feature As Feature) As SolidWorks.Interop.sldworks.Attribute
            If feature Is Nothing Then Return Nothing
            ' Walks the sub-features in order and returns the first attribute that has a CavityID
            ' parameter, so a second such attribute on the same feature is never read.
            Dim subFeature As Feature = TryCast(feature.GetFirstSubFeature(), Feature)
            While subFeature IsNot Nothing
                Dim attr As SolidWorks.Interop.sldworks.Attribute = TryCast(subFeature.GetSpecificFeature2(), SolidWorks.Interop.sldworks.Attribute)
                If attr IsNot Nothing AndAlso attr.GetParameter("CavityID") IsNot Nothing Then Return attr
                subFeature = TryCast(subFeature.GetNextSubFeature(), Feature)
            End While
            Return Nothing
        End Function

        ''' <summary>The named string parameter, or "" when absent.</summary>
        Private Function Text(ByVal name As String) As String
            ' Finds the attribute here when PrepareCavityForRead was not called, so the properties
            ' work either way; a Nothing result is searched for again on each call.
            If data Is Nothing Then data = FindCavityAttribute(cavityFeature)
            If data Is Nothing Then Return ""
            Dim p As Parameter = TryCast(data.GetParameter(name), Parameter)
            If p Is Nothing Then Return ""
            Dim value As String = p.GetStringValue()
            If value Is Nothing Then Return ""
            Return value
        End Function

        Private Function Flag(ByVal name As String, Optional ByVal absent As Boolean = False) As Boolean
            Dim value As String = Text(name).Trim()
            ' An absent or blank parameter returns the caller's default; any text other than "1"
            ' or "true" in any case reads False.
            If value = "" Then Return absent
            Return value = "1" OrElse String.Equals(value, "True", StringComparison.OrdinalIgnoreCase)
        End Function

        Private Function Number(ByVal name As String) As Double
            ' Uses the same fraction parser as the diameters, so "" gives 0 and "1-1/2" gives 1.5;
            ' text that is not a number makes Double.Parse throw out of the property.
            Return New Utility().EvaluateCircleDia(Text(name))
        End Function

        Public ReadOnly Property CavityVersion As Double
            Get
                ' Read as a number, so a stored "2" and "2.0" both give 2.
                Return Number("CavityVersion")
            End Get
        End Property

        Public ReadOnly Property IsActiveCavity As Boolean
            Get
                ' Defaults to True, so a cavity without this parameter counts as active.
                Return Flag("IsActiveCavity", True)
            End Get
        End Property

        Public ReadOnly Property CavityType As String
            Get
                Return Text("CavityType")
            End Get
        End Property

        Public ReadOnly Property CavityID As String
            Get
                Return Text("CavityID")
            End Get
        End Property

        Public ReadOnly Property ComponentID As String
            Get
                Return Text("ComponentID")
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return Text("DisplayName")
            End Get
        End Property

        Public ReadOnly Property CavityName As String
            Get
                Return Text("CavityName")
            End Get
        End Property

        Public ReadOnly Property IsFootPrint As Boolean
            Get
                Return Flag("IsFootPrint")
            End Get
        End Property

        Public ReadOnly Property FootPrintID As String
            Get
                Return Text("FootPrintID")
            End Get
        End Property

        Public ReadOnly Property PortApplicationName As String
            Get
                Return Text("PortApplicationName")
            End Get
        End Property

        Public ReadOnly Property IsSunCavity As Boolean
            Get
                Return Flag("IsSunCavity")
            End Get
        End Property

        Public ReadOnly Property LSCircleNumber As Integer
            Get
                ' CInt rounds halves to even, so a stored 2.5 gives 2 and 3.5 gives 4.
                Return CInt(Number("LSCircleNumber"))
            End Get
        End Property

        ''' <summary>The step-0 angle in degrees (0 when absent); 90 means a spot-face step.</summary>
        Public ReadOnly Property Circle0Angle As Double
            Get
                Return Number("Circle0Angle")
            End Get
        End Property

        Public Function GetCircleDia(ByVal index As Integer) As String
            ' The parameter name is built from the index, so 3 reads "Circle3Dia"; an index with
            ' no such parameter gives "".
            Return Text("Circle" & index & "Dia")
        End Function

        Public Function GetCircleDepth(ByVal index As Integer) As String
            Return Text("Circle" & index & "Depth")
        End Function

        Public ReadOnly Property Circle1Dia As String
            Get
                Return GetCircleDia(1)
            End Get
        End Property

        Public ReadOnly Property Circle1Depth As String
            Get
                Return GetCircleDepth(1)
            End Get
        End Property

        Public ReadOnly Property Circle12Dia As String
            Get
                Return GetCircleDia(12)
            End Get
        End Property

        Public ReadOnly Property Circle12Depth As String
            Get
                Return GetCircleDepth(12)
            End Get
        End Property

        Public ReadOnly Property Free1 As String
            Get
                Return Text("Free1")
            End Get
        End Property

        Public ReadOnly Property Free6 As String
            Get
                Return Text("Free6")
            End Get
        End Property

        Public ReadOnly Property ThreadCircle As String
            Get
                Return Text("ThreadCircle")
            End Get
        End Property

        Public ReadOnly Property PlugHeadHeight As Double
            Get
                Return Number("PlugHeadHeight")
            End Get
        End Property

        Public ReadOnly Property InsertionDepth As String
            Get
                Return Text("InsertionDepth")
            End Get
        End Property

        Public ReadOnly Property NumberOfPorts As Integer
            Get
                Return CInt(Number("NumberOfPorts"))
            End Get
        End Property

        Public Function GetPortDiameter(ByVal index As Integer) As String
            ' Index 2 reads "Port2Diameter". The index is not checked against NumberOfPorts, and a
            ' missing parameter just gives "".
            Return Text("Port" & index & "Diameter")
        End Function

        Public Function GetPortDepth(ByVal index As Integer) As String
            Return Text("Port" & index & "Depth")
        End Function

        Public ReadOnly Property AddedOrificeData As String
            Get
                Return Text("AddedOrificeData")
            End Get
        End Property

        ''' <summary>The cavity centre (start of the sketch's first line) in model coordinates, metres.</summary>
        Public Function CavityCenterModelCord(ByRef point As MathPoint) As Boolean
            Dim a As Double() = Nothing, b As Double() = Nothing
            ' Only the start point a of the axis line is used here; b is discarded.
            If Not AxisLine(a, b) Then Return False
            point = CType(app.GetMathUtility(), MathUtility).CreatePoint(a)
            Return point IsNot Nothing
        End Function

        ''' <summary>The cavity axis (unit vector along the sketch's first line) in model coordinates.</summary>
        Public Function CavityAxis(ByRef vector As MathVector) As Boolean
            Dim a As Double() = Nothing, b As Double() = Nothing
            If Not AxisLine(a, b) Then Return False
            ' Direction from start to end. A start of (0,0,0) and an end of (0,0,0.02) give length
            ' 0.02 and the vector (0,0,1).
            Dim d As Double() = {b(0) - a(0), b(1) - a(1), b(2) - a(2)}
            Dim length As Double = Math.Sqrt(d(0) * d(0) + d(1) * d(1) + d(2) * d(2))
            ' A line whose ends coincide has no direction, so False is returned and vector is left
            ' as it was.
            If length = 0 Then Return False
            vector = CType(app.GetMathUtility(), MathUtility).CreateVector(New Double() {d(0) / length, d(1) / length, d(2) / length})
            Return vector IsNot Nothing
        End Function

        ''' <summary>Start and end of the first line of the cavity's sketch, in model coordinates.</summary>
        Private Function AxisLine(ByRef startPoint As Double(), ByRef endPoint As Double()) As Boolean
            If app Is Nothing OrElse cavityFeature Is Nothing Then Return False
            ' The cavity's first sub-feature is taken to be its sketch; if it is anything else,
            ' the TryCast below gives Nothing and the result is False.
            Dim sketchFeature As Feature = TryCast(cavityFeature.GetFirstSubFeature(), Feature)
            If sketchFeature Is Nothing Then Return False
            Dim sk As Sketch = TryCast(sketchFeature.GetSpecificFeature2(), Sketch)
            If sk Is Nothing Then Return False
            Dim segments As Object() = TryCast(sk.GetSketchSegments(), Object())
            If segments Is Nothing Then Return False
            ' The first SketchLine in segment order defines the axis; arcs and other segments
            ' before it are passed over.
            Dim line As Object = segments.FirstOrDefault(Function(s) TypeOf s Is SketchLine)
            If line Is Nothing Then Return False
            ' ModelToSketchTransform maps model to sketch, so its inverse carries sketch points
            ' back into model space.
            Dim sketchToModel As MathTransform = sk.ModelToSketchTransform.Inverse()
            Dim mu As MathUtility = CType(app.GetMathUtility(), MathUtility)
            ' line is an Object, so GetStartPoint2 here and the X, Y and Z members read in ToModel
            ' are resolved late-bound at run time.
            startPoint = ToModel(mu, line.GetStartPoint2(), sketchToModel)
            endPoint = ToModel(mu, line.GetEndPoint2(), sketchToModel)
            Return True
        End Function

        Private Shared Function ToModel(ByVal mu As MathUtility, ByVal sketchPoint As Object, ByVal transform As MathTransform) As Double()
            Dim p As MathPoint = mu.CreatePoint(New Double() {CDbl(sketchPoint.X), CDbl(sketchPoint.Y), CDbl(sketchPoint.Z)})
            ' Only the first three entries of ArrayData are kept, in a new array.
            Dim a As Double() = CType(p.MultiplyTransform(transform).ArrayData, Double())
            Return New Double() {a(0), a(1), a(2)}
        End Function

        ''' <summary>Scales a size in pixels at 96 DPI to the form's DPI.</summary>
        Public Shared Function ChangeDimValueAccordingToDPI(ByVal value As Double, ByVal form As Form) As Double
            ' For example, 100 at 144 DPI gives 150, and at 96 DPI the value is unchanged; the
            ' Graphics is disposed once the value is computed.
            Using g = form.CreateGraphics()
                Return value * g.DpiX / 96
            End Using
        End Function

    End Class

    ''' <summary>Unit and number helpers.</summary>
    Public Class Utility

        ''' <summary>A size string as a number: "" gives 0; "12.5", "3/4" and "1-1/2" are read (invariant culture).</summary>
        Public Function EvaluateCircleDia(ByVal value As String) As Double
            If value Is Nothing Then Return 0
            value = value.Trim()
            If value = "" Then Return 0
            ' The search starts at index 1, so a leading minus sign is never taken as the
            ' whole/fraction separator.
            Dim dash As Integer = value.IndexOf("-"c, 1)
            ' A dash counts as the separator only when a slash follows it: "1-1/2" is split, while
            ' "1-2" falls through to Parse, which throws.
            If dash > 0 AndAlso value.IndexOf("/"c) > dash Then
                Dim whole As Double = Parse(value.Substring(0, dash))
                Dim fraction As Double = EvaluateCircleDia(value.Substring(dash + 1))
                ' A negative whole part subtracts the fraction: "-1-1/2" gives -1 - 0.5 = -1.5,
                ' while "2-3/4" gives 2.75.
                Return If(value.StartsWith("-"), whole - fraction, whole + fraction)
            End If
            Dim slash As Integer = value.IndexOf("/"c)
            ' A simple fraction: "3/4" gives 0.75. A slash at index 0 is not treated as a
            ' fraction, and Parse throws on the whole text.
            If slash > 0 Then Return Parse(value.Substring(0, slash)) / Parse(value.Substring(slash + 1))
            Return Parse(value)
        End Function

        Private Shared Function Parse(ByVal value As String) As Double
            ' With the invariant culture a dot is always the decimal separator, so "12.5" reads as
            ' 12.5 whatever the machine's regional settings.
            Return Double.Parse(value.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A length in metres expressed in the unit (swMM, swCM, swINCHES; metres otherwise).</summary>
        Public Function GetValueFromInternalUnit(ByVal value As Double, ByVal unit As Integer) As Double
            ' For example, 0.0254 metres in swINCHES gives 1, and 0.005 metres in swMM gives 5.
            Return value / UnitInMetres(unit)
        End Function

        ''' <summary>A length in the unit expressed in metres.</summary>
        Public Function ChangeValueInInternalUnit(ByVal value As Double, ByVal unit As Integer) As Double
            ' For example, 2 in swMM gives 0.002 metres.
            Return value * UnitInMetres(unit)
        End Function

        Private Shared Function UnitInMetres(ByVal unit As Integer) As Double
            Select Case unit
                Case swLengthUnit_e.swMM : Return 0.001
                Case swLengthUnit_e.swCM : Return 0.01
                Case swLengthUnit_e.swINCHES : Return 0.0254
                ' swMETER and every other unit land here, so the value passes through unchanged.
                Case Else : Return 1
            End Select
        End Function

        ''' <summary>True when the value is within 0.000002 of zero.</summary>
        Public Function IsTendsToZero(ByVal value As Double) As Boolean
            ' A strict less-than, so a value of exactly 0.000002 does not count as zero.
            Return Math.Abs(value) < 0.000002
        End Function

    End Class

    ''' <summary>
    ''' Library paths from the plain settings file (ELREZA_SETTINGS, else ElreZa/ElreZa.ini in the
    ''' application data folder) and per-document facts of the manifold part.
    ''' </summary>
    Public Class LayoutVariables

        Private Const LibraryKey As String = "LibraryPath"
        Private Const AssemblyLibraryKey As String = "AssemblyLibraryPath"
        Private Const VirtualFeatureName As String = "VirtualCavityDesign"

        Private ReadOnly doc As ModelDoc2

        Public Sub New(Optional ByVal app As SldWorks = Nothing, Optional ByVal doc As ModelDoc2 = Nothing)
            ' Only the document is kept; getMDToolsUnitOfMeasurement falls back to it when it is
            ' given Nothing.
            Me.doc = doc
        End Sub

        ''' <summary>The plug library folder, or "" when not set.</summary>
        Public ReadOnly Property LibraryPath As String
            Get
                Return ReadPath(LibraryKey)
            End Get
        End Property

        ''' <summary>The CAD model library folder, or "" when not set.</summary>
        Public ReadOnly Property GetAssemblyLibraryPath As String
            Get
                Return ReadPath(AssemblyLibraryKey)
            End Get
        End Property

        ''' <summary>Writes AssemblyLibraryPath into the settings file, keeping its other lines.</summary>
        Public Sub SetAssemblyLibraryPath(ByVal path As String)
            Dim file As String = SettingsFile()
            Dim lines As New List(Of String)
            ' A missing file starts an empty list; the file's other lines, including any without
            ' "=", are written back as read.
            If IO.File.Exists(file) Then lines.AddRange(IO.File.ReadAllLines(file))
            Dim entry As String = AssemblyLibraryKey & "=" & path
            ' Keys match regardless of case and surrounding spaces. Only the first matching line
            ' is replaced, and if none matches the entry is appended.
            Dim index As Integer = lines.FindIndex(Function(l) KeyOf(l) = AssemblyLibraryKey.ToLowerInvariant())
            If index >= 0 Then lines(index) = entry Else lines.Add(entry)
            Dim folder As String = IO.Path.GetDirectoryName(file)
            ' Creates the settings folder when it does not exist yet, so that WriteAllLines has a
            ' folder to write into.
            If folder <> "" Then Directory.CreateDirectory(folder)
            IO.File.WriteAllLines(file, lines)
        End Sub

        ''' <summary>"MM" when the part's length unit is millimetres, else "Inch".</summary>
        Public Function GetDatabaseUnit(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal flag As Boolean) As String
            ' Every unit other than millimetres, centimetres and metres included, maps to "Inch".
            If getMDToolsUnitOfMeasurement(app, doc, flag) = swLengthUnit_e.swMM Then Return "MM"
            Return "Inch"
        End Function

        ''' <summary>swMM when the part's length unit is millimetres, else swINCHES.</summary>
        Public Function getMDToolsUnitOfMeasurement(ByVal app As SldWorks, ByVal doc As ModelDoc2, Optional ByVal flag As Boolean = True) As swLengthUnit_e
            ' Falls back to the document given at construction; with neither, the result is
            ' swINCHES.
            If doc Is Nothing Then doc = Me.doc
            ' GetUnits returns an array whose first entry is the length unit.
            If doc IsNot Nothing AndAlso CInt(doc.GetUnits()(0)) = swLengthUnit_e.swMM Then Return swLengthUnit_e.swMM
            Return swLengthUnit_e.swINCHES
        End Function

        ''' <summary>The part's cavity features (features with a cavity data attribute), in order.</summary>
        Public Function GetAllCavityCollection(ByVal app As SldWorks, ByVal doc As ModelDoc2, ByVal flag As Boolean, ByVal unit As swLengthUnit_e) As Collection
            Dim result As New Collection
            If doc Is Nothing Then Return result
            ' Follows the top-level feature list with GetNextFeature, so the result keeps tree
            ' order; sub-features are not visited.
            Dim feature As Feature = TryCast(doc.FirstFeature(), Feature)
            While feature IsNot Nothing
                If CavityData.FindCavityAttribute(feature) IsNot Nothing Then result.Add(feature)
                feature = TryCast(feature.GetNextFeature(), Feature)
            End While
            Return result
        End Function

        ''' <summary>True when the part is a virtual cavity design (has a feature "VirtualCavityDesign").</summary>
        Public Shared Function IsVirtualMode(ByVal app As SldWorks, ByVal doc As ModelDoc2, Optional ByVal flag As Boolean = False) As Boolean
            If doc Is Nothing Then Return False
            ' Only the presence of a feature with exactly this name counts; its content is not
            ' examined.
            Return doc.FeatureByName(VirtualFeatureName) IsNot Nothing
        End Function

        Private Shared Function SettingsFile() As String
            ' A non-empty ELREZA_SETTINGS path overrides the default location in the application
            ' data folder.
            Dim file As String = Environment.GetEnvironmentVariable("ELREZA_SETTINGS")
            If String.IsNullOrEmpty(file) Then
                file = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ElreZa", "ElreZa.ini")
            End If
            Return ToLocal(file)
        End Function

        Private Shared Function KeyOf(ByVal line As String) As String
            Dim eq As Integer = line.IndexOf("="c)
            ' A line without "=" has no key and never matches a lookup.
            If eq < 0 Then Return Nothing
            Return line.Substring(0, eq).Trim().ToLowerInvariant()
        End Function

        ''' <summary>The key's value as a full path (relative values from the settings file's folder), or "".</summary>
        Private Shared Function ReadPath(ByVal key As String) As String
            Dim file As String = SettingsFile()
            If Not IO.File.Exists(file) Then Return ""
            For Each line As String In IO.File.ReadAllLines(file)
                ' The first line whose key matches wins; later lines with the same key are
                ' ignored.
                If KeyOf(line) = key.ToLowerInvariant() Then
                    Dim value As String = ToLocal(line.Substring(line.IndexOf("="c) + 1).Trim())
                    If value = "" Then Return ""
                    ' Path.Combine returns an absolute value unchanged, so only relative values
                    ' are resolved against the settings file's folder; with settings in folder S,
                    ' the value lib gives S/lib.
                    Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(file)), value))
                End If
            Next
            Return ""
        End Function

        Private Shared Function ToLocal(ByVal path As String) As String
            ' Stored paths may use backslashes, and converting them to the platform separator lets
            ' the same settings file work where the separator is a slash.
            Return path.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function

    End Class

End Namespace
