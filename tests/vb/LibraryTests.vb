' Checks that RunCustomPKFunction runs the named function on the PK class fetched for library 250,
' and returns Nothing for an unknown id.
Imports WeltaRia
Imports Xunit

Public Class LibraryTests
    <Fact>
    Public Sub RunCustomPKFunction_RoutesTheIdToItsClass_AndSkipsUnknownIds()
        Dim da As New PkDataAccess()
        Dim library = CommonTests.NewLibrary(da)
        Dim p As New RunCustomPKFunctionParams With {.LibraryID = 250, .FunctionName = "Echo", .Parameters = New Object() {"x"}}
        Assert.Equal("x", library.RunCustomPKFunction(p))
        p.LibraryID = 999
        Assert.Null(library.RunCustomPKFunction(p))
        ' The unknown id 999 never reaches the data layer; only library 250's request, for class
        ' UnitTest, is noted.
        Assert.Equal(New String() {"250:UnitTest"}, da.Requested.ToArray())
    End Sub
End Class
