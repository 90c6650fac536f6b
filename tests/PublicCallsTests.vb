''' <summary>The calls a host makes on an Assembly interface it does not show.</summary>
Public Class PublicCallsTests
    Private Shared Function Manifold(ByVal doc As ModelDoc2) As Component2
        ' Takes element 0 of the component array as the manifold; the tests below expect
        ' Manifold-1 in that position.
        Return CType(CType(doc.GetComponents(False), Object())(0), Component2)
    End Function

    Private Shared Function Cavity(ByVal form As frmAssemblyInterface, ByVal doc As ModelDoc2, ByVal compId As String) As CavityInfo
        Dim list As New CavCollect()
        ' False reads every cavity rather than only the X ports; the assertion fails the test if
        ' reading the list fails, before the lookup by component ID.
        Assert.True(form.GetCavList(list, Manifold(doc), False))
        Return list.Item(compId)
    End Function

    <Fact>
    Public Sub ResolveExistingMatesDeletesThePartsWhoseCavityIsGone()
        Dim host As New Host()
        Dim doc As ModelDoc2 = host.Open()
        Using boxes As New MessageBoxes()
            ' The whole manifold is assembled first, so there are placed parts for
            ' ResolveExistingMates to check.
            Call New CAssemble(host.App, doc, "1000").Assemble()
            host.WaitForForms()
        End Using
        host.TagWithAGoneCavity(doc, "XPlug8-1")
        Call New frmAssemblyInterface(host.App, doc, "1000").ResolveExistingMates(host.App, doc, Manifold(doc))
        ' Only XPlug8-1, whose cavity was tagged as gone, is removed; the manifold and XPlug10-1
        ' remain in order.
        Assert.Equal({"Manifold-1", "XPlug10-1"}, CType(doc.GetComponents(False), Object()).Cast(Of Component2)().Select(Function(c) c.Name2).ToArray())
    End Sub

    <Fact>
    Public Sub AssembleComponentPlacesValveAndCoilInASpotFaceCavity()
        Dim host As New Host()
        Dim doc As ModelDoc2 = host.Open()
        Dim form As New frmAssemblyInterface(host.App, doc, "1000")
        Dim library As String = Path.Combine(host.Folder, "CADModels")
        ' The valve assembly's extension in lower case, as a user may save it.
        File.Move(Path.Combine(library, "SolenoidValve.SLDASM"), Path.Combine(library, "Valve.tmp"))
        File.Move(Path.Combine(library, "Valve.tmp"), Path.Combine(library, "SolenoidValve.sldasm"))
        Using boxes As New MessageBoxes()
            ' The valve with the lower-case extension and the coil go into cavity C1; the call
            ' must report success and show no message.
            Assert.True(form.AssembleComponent(Manifold(doc), Cavity(form, doc, "C1"), Path.Combine(library, "SolenoidValve.sldasm"), Path.Combine(library, "Coil.sldprt"), ""))
            Assert.Equal("", boxes.All)
        End Using
        ' Skip(1) drops the manifold, leaving the placed components in the order they were added.
        Dim placed = CType(doc.GetComponents(False), Object()).Skip(1).Cast(Of Component2)().ToList()
        Assert.Equal({"SolenoidValve-1", "Coil-1"}, placed.Select(Function(c) c.Name2).ToArray())
        ' Each placed component must have mates.
        Assert.All(placed, Sub(c) Assert.NotNull(c.GetMates()))
    End Sub

    <Fact>
    Public Sub AssembleOrificePlacesAnOrificeDiscInItsCavity()
        Dim host As New Host()
        Dim doc As ModelDoc2 = host.Open()
        Dim form As New frmAssemblyInterface(host.App, doc, "1000")
        Using boxes As New MessageBoxes()
            Assert.True(form.AssembleOrifice(Manifold(doc), Cavity(form, doc, "O1"), Path.Combine(host.Folder, "CADModels", "OrificeDisc.sldprt"), "", "", True))
            Assert.Equal("", boxes.All)
        End Using
        ' Exactly one part is placed, the disc file paired with the ID that Placed reports for it.
        Assert.Equal({"OrificeDisc.sldprt -> 5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a09"}, AutoAssembleTests.Placed(host, doc))
        Assert.NotNull(CType(CType(doc.GetComponents(False), Object())(1), Component2).GetMates())
    End Sub

    <Fact>
    Public Sub AssembleOrificeTurnsAPlugFacingAgainstItsCavityWithoutMirroringIt()
        Dim host As New Host("Manifold2")
        Dim doc As ModelDoc2 = host.Open()
        Dim form As New frmAssemblyInterface(host.App, doc, "1000")
        Using boxes As New MessageBoxes()
            Assert.True(form.AssembleOrifice(Manifold(doc), Cavity(form, doc, "F21"), Path.Combine(host.Folder, "CADModels", "OrificePlug.sldprt"), "", "", False))
        End Using
        Dim placed As MathTransform = CType(CType(doc.GetComponents(False), Object())(1), Component2).Transform2
        ' Applies the placed plug's transform to a direction, giving that direction in assembly
        ' coordinates.
        Dim turn = Function(v As Double()) CType(host.App.GetMathUtility(), MathUtility).CreateVector(v).MultiplyTransform(placed)
        ' The plug's bore normal Z is turned onto the port's axis -Z, and X, Y, Z stay right-handed.
        Assert.Equal({0.0, 0.0, -1.0}, CType(turn({0, 0, 1}).ArrayData, Double()).Select(Function(d) Math.Round(d, 6)))
        ' The triple product of the turned axes is 1 for a pure rotation and -1 for a mirrored
        ' placement, so a reflected plug fails here.
        Assert.Equal(1, turn({1, 0, 0}).Cross(turn({0, 1, 0})).Dot(turn({0, 0, 1})), 6)
    End Sub
    <Fact>
    Public Sub GetCavListReadsEachCavityOrOnlyTheXPorts()
        Dim host As New Host()
        Dim doc As ModelDoc2 = host.Open()
        Dim form As New frmAssemblyInterface(host.App, doc, "1000")
        Dim xPorts As New CavCollect()
        ' True restricts the list to the X ports; the three are read back by 1-based index in the
        ' order X1, X2, X3.
        Assert.True(form.GetCavList(xPorts, Manifold(doc), True))
        Assert.Equal({"X1 XP10", "X2 XP8", "X3 XP12"}, Enumerable.Range(1, xPorts.Count).Select(Function(i) xPorts.Item(i).CompID & " " & xPorts.Item(i).CavityNameInLibrary).ToArray())
        Dim all As New CavCollect()
        Assert.True(form.GetCavList(all, Manifold(doc), False))
        ' Nine cavities are read when no restriction is set.
        Assert.Equal(9, all.Count)
        Assert.Equal({"CV", "90"}, {all.Item("C1").CavityType, CStr(all.Item("C1").Step0Angle)})
        Assert.True(all.Item("P1").IsWorkPort)
        Assert.Equal("5b0d2a8e-6f1c-4e3a-9d7b-1a2c3e4f5a06", all.Item("F1BH1").FootPrintID)
        Assert.Equal({"0", "2"}, {all.Item("O1").CavityTypeForOrifice, CStr(all.Item("O1").OrificeStartIndex)})
    End Sub
End Class
