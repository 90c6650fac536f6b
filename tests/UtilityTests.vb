Imports VESTReadCavityData960.Extensions.classes

''' <summary>The size parsing and unit conversion that the placement routines rest on.</summary>
Public Class UtilityTests
    <Fact>
    Public Sub SizesParseAsFractionsAndConvertBetweenMetresAndTheDatabaseUnit()
        Dim utility As New Utility()
        Assert.Equal({0, 12.5, 0.75, 1.5}, {"", "12.5", "3/4", "1-1/2"}.Select(Function(s) utility.EvaluateCircleDia(s)).ToArray())
        Assert.Equal(1.0, utility.GetValueFromInternalUnit(0.0254, swLengthUnit_e.swINCHES), 9)
        Assert.Equal(25.4, utility.GetValueFromInternalUnit(0.0254, swLengthUnit_e.swMM), 9)
        Assert.Equal(0.0254, utility.ChangeValueInInternalUnit(1, swLengthUnit_e.swINCHES), 9)
        Assert.Equal(0.0125, utility.ChangeValueInInternalUnit(12.5, swLengthUnit_e.swMM), 9)
    End Sub
End Class
