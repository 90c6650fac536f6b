' Checks how size strings such as fractions are parsed and how lengths convert between metres and
' inches or millimetres, then drives a shared method of ElreZa.Globals through reflection to see
' how the orifice parts of a footprint group are regrouped under its port.
Imports VESTReadCavityData960.Extensions.classes

''' <summary>The size parsing and unit conversion that the placement routines rest on.</summary>
Public Class UtilityTests
    <Fact>
    Public Sub SizesParseAsFractionsAndConvertBetweenMetresAndTheDatabaseUnit()
        Dim utility As New Utility()
        ' An empty string gives 0, "3/4" gives 0.75 and "1-1/2" gives 1 + 1/2 = 1.5.
        Assert.Equal({0, 12.5, 0.75, 1.5}, {"", "12.5", "3/4", "1-1/2"}.Select(Function(s) utility.EvaluateCircleDia(s)).ToArray())
        Assert.Equal(1.0, utility.GetValueFromInternalUnit(0.0254, swLengthUnit_e.swINCHES), 9)
        ' 0.0254 m reads as 1 inch or 25.4 mm; the reverse calls turn 12.5 mm into 0.0125 m.
        Assert.Equal(25.4, utility.GetValueFromInternalUnit(0.0254, swLengthUnit_e.swMM), 9)
        Assert.Equal(0.0254, utility.ChangeValueInInternalUnit(1, swLengthUnit_e.swINCHES), 9)
        Assert.Equal(0.0125, utility.ChangeValueInInternalUnit(12.5, swLengthUnit_e.swMM), 9)
    End Sub

    <Fact>
    Public Sub BothOrificePartsOfAFootprintGroupMoveToItsPortGroup()
        Dim g As Type = GetType(CAssemble).Assembly.GetType("ElreZa.Globals")
        ' The Globals types are reached by reflection, so a List of PartFile is built at run time
        ' and its members are set through late binding on Object.
        Dim parts As Object = Activator.CreateInstance(GetType(List(Of )).MakeGenericType(g.GetNestedType("PartFile")))
        For Each kind As Integer In {0, 1} ' orifice plug, orifice disc
            Dim part As Object = Activator.CreateInstance(g.GetNestedType("PartFile"))
            part.PartFileType = kind
            parts.Add(part)
        Next
        Dim group As Object = Activator.CreateInstance(g.GetNestedType("AssembledComponent"))
        group.CompID = "F1" : group.PartFiles = parts
        Dim groups As New Collection()
        groups.Add(group, "F1")
        Dim cavities As New CavCollect()
        cavities.Add(New CavityInfo With {.CompID = "F1", .IsFootPrint = True, .CavityID = "f", .FootPrintID = "f", .PortApplicationName = "P"}, "F1")
        ' After the shared method runs, group F1 is gone and F1-P, built from the component ID and
        ' the port name P, holds both parts.
        g.GetMethod("UpdateAssembledCollForrifice").Invoke(Nothing, {groups, cavities})
        Assert.False(groups.Contains("F1"))
        Assert.Equal(2, groups("F1-P").PartFiles.Count)
    End Sub
End Class
