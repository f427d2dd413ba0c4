Imports WeltaRia
Imports Xunit

' The window group (WindowGroup.dll) as the configurator loads it, pricing each mull group through Pricing (235).
Public Class WindowGroupTests
    <Fact>
    Public Sub CalculateBOM_AGroupWithoutItsOwnCommonDoesNotPassOnTheGroupBeforesCustomProcess()
        Dim failed As Exception = Nothing
        Dim wg = DirectCast(GrillePatternTests.NewFactory().GetObject("windowgroup", 0, failed), WeltaRia.WindowGroup)
        Dim da As New GrilleDataAccess(Nothing)
        Dim library = DirectCast(GetType(WeltaRia.Library.Library).Assembly.CreateInstance("WeltaRia.Library.Library", True), MIREVELLibrary)
        library.DataAccess = da.Access
        wg.LibraryObject = library
        ' a priced group (its custom process set), then a group with no common of its own whose sub-group has a line
        Dim priced As New MullWindowGroups() With {.CommonDLL = New VSACommon()}
        Dim subLine As New VSACommon()
        Dim subGroup As New MullWindowGroups() With {.CommonDLL = New VSACommon()}
        subGroup.CommonDLL.Children.Add(subLine)
        Dim bare As New MullWindowGroups()
        bare.Children.Add(subGroup)
        wg.mullWindowGroups.Add(priced)
        wg.mullWindowGroups.Add(bare)

        wg.CalculateBOM()
        Assert.True(priced.CommonDLL.CustomProcess)
        Assert.False(subLine.CustomProcess)
    End Sub
End Class
