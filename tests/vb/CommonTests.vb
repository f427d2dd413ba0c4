' Builds the PK Library and Common by name through reflection, as the configurator does, joins
' them over a PkDataAccess that records what it is asked for, and checks what Common returns and
' requests. NewCommon takes the library NewLibrary returns; the second test also passes Nothing to
' see Common run without one.
Imports WeltaRia
Imports Xunit

Public Class CommonTests
    ' The configurator makes both PK classes by name from their assemblies, as here.
    Friend Shared Function NewLibrary(da As PkDataAccess) As MIREVELLibrary
        Dim library = DirectCast(GetType(WeltaRia.Library.Library).Assembly.CreateInstance("WeltaRia.Library.Library", True), MIREVELLibrary)
        library.DataAccess = da.Access
        Return library
    End Function

    Private Shared Function NewCommon(library As MIREVELLibrary) As MIREVELCommon
        Dim common = DirectCast(GetType(WeltaRia.Common.Common).Assembly.CreateInstance("WeltaRia.Common.Common", True), MIREVELCommon)
        common.LibraryObject = library
        Return common
    End Function

    <Fact>
    Public Sub Common_RunsDescriptionFunctions_AndReadsRatingsBack()
        Dim da As New PkDataAccess()
        Dim common = NewCommon(NewLibrary(da))
        ' Both start at values the call must overwrite: 1 and 2 come back as -50 and 50.
        Dim neg As Single = 1, pos As Single = 2
        common.CalculateDPRatings(neg, pos)
        Assert.Equal(-50.0F, neg)
        Assert.Equal(50.0F, pos)
        Assert.Equal(42, common.GetLeadTime(37))
        ' one Description class for both calls: the library keeps it
        Assert.Equal(New String() {"230:Description"}, da.Requested.ToArray())
    End Sub

    <Fact>
    Public Sub CalcLimitations_RunsBothSteps_AndSkipsWithoutLibrary()
        Dim da As New PkDataAccess()
        ' Without a library this call asks the data layer for nothing, so Requested holds just the
        ' second call's single entry.
        NewCommon(Nothing).CalcLimitations()
        NewCommon(NewLibrary(da)).CalcLimitations()
        Assert.Equal(New String() {"225:CalcLimitations"}, da.Requested.ToArray())
        Assert.Equal(New String() {"CalculateLimitations", "SetStopTypes"}, da.Calls.ToArray())
    End Sub
End Class
