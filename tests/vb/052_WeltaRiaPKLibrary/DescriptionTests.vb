Imports WeltaRia
Imports Xunit

''' <summary>The description PK library (id 230: 146's NonCS_Description, 052's Description) as 082's Common calls it,
''' loaded from library\PK230.dll through TelvoTia, on windows the test builds.</summary>
Public Class DescriptionTests
    ''' <summary>A common of one windowset of one window whose "Unit Type" group holds one text question.</summary>
    Private Shared Function NewCommon(question As String, value As String, Optional visible As Boolean = True) As VSACommon
        Dim w As New Window()
        Dim unitType As New QuestionGroup("Unit Type") With {.BackendName = "Unit Type"}
        unitType.Questions.Add(New Question() With {.BackendName = question, .DisplayName = question, .Visible = visible,
                                                    .QuestionType = QuestionTypes.FreeText, .CurrentStringValue = value})
        w.QuestionGroups.Add(unitType)
        Dim ws As New Windowset()
        ws.Windows.Add(w)
        w.ParentWindowset = ws
        Dim common As New VSACommon()
        common.WindowSets.Add(ws)
        common.Windows.Add(w)
        Return common
    End Function

    <Fact>
    Public Sub Tag_DescribesTheVisibleUnitTag_AndLeavesADashOut()
        Dim description As Object = PKChainTests.LoadPK(230, "Description")
        Assert.Equal("WeltaRia.PKLibrary.Description", description.GetType().FullName)

        Assert.Equal("Tag : Kitchen 2", description.GenerateDescription_Tag(NewCommon("UnitTag", "Kitchen 2")))
        ' a tag of dashes only, or a hidden one, gives no tag line
        Assert.Equal("", description.GenerateDescription_Tag(NewCommon("UnitTag", " - ")))
        Assert.Equal("", description.GenerateDescription_Tag(NewCommon("UnitTag", "Kitchen 2", visible:=False)))
    End Sub

    <Fact>
    Public Sub LeadTime_IsTheWindowsProductionLeadTime_ElseAWeek()
        Dim description As Object = PKChainTests.LoadPK(230, "Description")
        Assert.Equal(10, CInt(description.GetLeadTimeCommon(NewCommon("Production Lead Time", "10 days"), 3)))
        Assert.Equal(7, CInt(description.GetLeadTimeCommon(NewCommon("Production Lead Time", "to be confirmed"), 3)))
    End Sub
End Class
