Imports System.Drawing
Imports WeltaRia
Imports Xunit

''' <summary>The custom shared functions (PK200: 035's CSSharedFunctions) as the PK libraries reach them through 150's
''' Library.RunCustomPKFunction, loaded from library\PK200.dll by the configurator's class factory.</summary>
Public Class SharedFunctionsTests
    Private Shared Function Run(functionName As String, ParamArray args As Object()) As Object
        Dim library = DirectCast(GetType(WeltaRia.Library.Library).Assembly.CreateInstance("WeltaRia.Library.Library", True), MIREVELLibrary)
        library.DataAccess = New FactoryDataAccess(PkLibraryLoadingTests.NewFactory()).Access
        Return library.RunCustomPKFunction(New RunCustomPKFunctionParams With {.LibraryID = 200, .FunctionName = functionName, .Parameters = args})
    End Function

    <Fact>
    Public Sub ThermoCode_TakesSingleGlazingAsTheAnswerReadsIt()
        Assert.Equal("S", Run("GenerateRoboverThermoCodeThermotype_Code", "Single Glazing"))
    End Sub

    <Fact>
    Public Sub RoboverPaneThickness_OfAPaneEightyWide_TakesItsWidthBand()
        ' 80 is in the first width band (3); the area of 46.67 sq ft gives 5, the larger
        Assert.Equal(5, CInt(Run("GetRoboverGlassPaneThickness", 80.0F, 84.0F)))
    End Sub

    <Fact>
    Public Sub HingeGlassSize_DropsTheLeftRightSuffix()
        Assert.Equal(New PointF(24, 36), Run("DecodeHingeGlassSize", "24 X 36 Left/Right"))
    End Sub
End Class
