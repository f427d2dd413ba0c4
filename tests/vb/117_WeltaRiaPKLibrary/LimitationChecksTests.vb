Imports WeltaRia
Imports Xunit

''' <summary>Checks of the limitations PK library (id 225) loaded from library\PK225.dll through TelvoTia, on
''' windows the test builds: equal dimensions, two different grille kinds, and a commercial sill with no jamb depth yet.</summary>
Public Class LimitationChecksTests
    Private Shared Function Limits() As Object
        Dim pk As Object = PKChainTests.LoadPK(225, "CalcLimitations")
        pk.DebugMode = True
        pk.DataAccess = New NoLimitValuesDataAccess().Access
        Return pk
    End Function

    ''' <summary>A common of one window set holding the given windows, on a library without a quote.</summary>
    Private Shared Function CommonOf(ParamArray windows As Window()) As VSACommon
        Dim ws As New Windowset()
        Dim common As New VSACommon()
        common.LimitationErrors = New LimitationList()
        common.LibraryObject = CommonTests.NewLibrary(New PkDataAccess())
        For Each w In windows
            ws.Windows.Add(w)
            w.ParentWindowset = ws
            w.ParentCommon = common
            common.Windows.Add(w)
        Next
        common.WindowSets.Add(ws)
        Return common
    End Function

    Private Shared Function Messages(common As VSACommon) As List(Of String)
        Return common.LimitationErrors.Cast(Of Limitations).Select(Function(l) l.Message).ToList()
    End Function

    Private Shared Function WindowOfWidth(width As Single) As Window
        Dim w As New Window()
        w.Dimensions.Add(New Dimension("Frame Width", MeasurementTypes.Width, QuestionTypes.FreeNumeric) With {.BackendName = "Frame Width", .Value = width, .Visible = True})
        Return w
    End Function

    <Fact>
    Public Sub DimensionSameAcrossAllWindows_TakesTwoEqualWidthsOf24_3AsEqual()
        Dim same = CommonOf(WindowOfWidth(24.3F), WindowOfWidth(24.3F))
        Limits().ValidateDimensionSameAcrossAllWindows(same, "Frame Width", LimitationLevels.Recommendation)
        Assert.Empty(Messages(same))

        Dim different = CommonOf(WindowOfWidth(24.3F), WindowOfWidth(24.5F))
        Limits().ValidateDimensionSameAcrossAllWindows(different, "Frame Width", LimitationLevels.Recommendation)
        Assert.Single(Messages(different))
    End Sub

    <Fact>
    Public Sub GrilleTypes_AUnitWithGrille1BesideOneWithGrille12IsFlagged()
        Dim grilled = Function(gai As Integer)
                          Dim w As New Window()
                          w.Grilleapp = New clsGrilleApp() With {.GAI = gai, .DisplayName = "Grille " & gai}
                          Return w
                      End Function
        Dim common = CommonOf(grilled(12), grilled(1))
        Limits().CalculateLimitations(common)
        Assert.Contains(Messages(common), Function(m) m IsNot Nothing AndAlso (m.Contains("different types of grille") OrElse m.Contains("plusieurs types de grille")))
    End Sub

    ''' <summary>A window with a shown handicapped sill that deep and a shown custom jamb depth question at that value.</summary>
    Private Shared Function HandicappedSill(jambDepth As Single, sillDepth As Single) As Window
        Dim w As New Window()
        Dim frame As New QuestionGroup("Frame") With {.BackendName = "Frame"}
        Dim sillType As New Question() With {.BackendName = "Sill Type", .DisplayName = "Sill Type", .Visible = True}
        sillType.Answers.Add(New Answer() With {.BackendName = "Handicapped"})
        sillType.CurrentAnswer = sillType.Answers(0)
        frame.Questions.Add(sillType)
        frame.Questions.Add(New Question() With {.BackendName = "Custom Jamb Overall Width", .DisplayName = "Custom Jamb Overall Width", .Visible = True,
                                                 .QuestionType = QuestionTypes.FreeNumeric, .CurrentFloatValue = jambDepth})
        Dim sill As New Question() With {.BackendName = "Handicapped Sill Depth", .DisplayName = "Handicapped Sill Depth", .Visible = True}
        sill.Answers.Add(New Answer() With {.BackendName = sillDepth.ToString(), .FloatValue = sillDepth})
        sill.CurrentAnswer = sill.Answers(0)
        frame.Questions.Add(sill)
        w.QuestionGroups.Add(frame)
        Return w
    End Function

    <Fact>
    Public Sub CommercialSill_IsNotRefusedWhileTheJambDepthIsUnset_ButIsWhenTheJambIsTooDeep()
        Const tooShallow = "A commercial sill must be at least 1.5 inches deeper than the jamb."
        Dim unsetJamb = CommonOf(HandicappedSill(0, 6))
        Limits().CalculateLimitations(unsetJamb)
        Assert.DoesNotContain(tooShallow, Messages(unsetJamb))

        Dim deepJamb = CommonOf(HandicappedSill(4.75F, 6))
        Limits().CalculateLimitations(deepJamb)
        Assert.Contains(tooShallow, Messages(deepJamb))
    End Sub
End Class
