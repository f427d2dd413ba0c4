Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports WeltaRia
Imports WeltaRia.Data
Imports Xunit

''' <summary>097's NonCS_WindowQuestionFiltering under PK 210's chain, as the configurator loads it (library\PK210.dll).</summary>
Public Class WindowQuestionFilteringBaseTests
    Private Shared Function LoadFiltering() As Object
        Return PKChainTests.LoadPK(210, "GeneratedScript_WindowQuestionFiltering")
    End Function

    <Fact>
    Public Sub CopyGrilles_OnlyPaneAnswersToAWindowWithoutGrilleEngine_FailsWithItsMessage()
        Dim filtering As Object = LoadFiltering()
        Dim options As New CopyGrilleOptions() With {.CopyGrilleApp = False, .CopyGrillePattern = False}
        Dim errors As New List(Of String)
        Dim copied As Boolean = filtering.CopyGrilles(New Window(), New Window(), options, errors)
        Assert.False(copied)
        Assert.Contains(errors, Function(m) m.Contains("grille engine does not exist"))
    End Sub

    <Fact>
    Public Sub ResetStopType_ClearsEveryFlag_WithASubUnitOutsideTheWindowsetAndGlassWithoutPattern()
        Dim filtering As Object = LoadFiltering()
        Dim unit As New Window()
        Dim subUnit As New Window()
        unit.SubUnits.Add(subUnit)
        unit.ParentWindowset = New Windowset()
        subUnit.ParentWindowset = Nothing
        Dim paneQuestion As New Question() With {.BackendName = "Grille Color", .StopType = ZALDETIA.CommonLibrary.StopTypeEnum.Stop}
        Dim pane As New Glass()
        pane.Questions.Add(paneQuestion)
        unit.glass.Add(pane)

        filtering.ResetStopType(unit)

        Assert.Equal(ZALDETIA.CommonLibrary.StopTypeEnum.None, paneQuestion.StopType)
    End Sub

    <Fact>
    Public Sub GetWindowDimensionAttributeValue_ShowsFeetAndInches_ForAFractionalFeetInchesUser()
        Dim filtering As Object = LoadFiltering()
        filtering.DataAccess = New AnsweringDataAccess(New Dictionary(Of String, Object) From {
            {"get_UserMeasurementType", ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes.Fractional_Feet_Inches}}).Access
        filtering.ParadigmPlusAppConfig = New ParadigmPlusAppConfig(CStr(Nothing)) With {.AlternateUOM = "FEETANDINCHES", .AlternateUOMFractionalTolerance = 0.0625F}
        Dim width As New Dimension("Width") With {.ShowAlternateUOM = True, .Value = 42}

        Dim shown As String = filtering.GetWindowDimensionAttributeValue("42", New Window(), width)

        Assert.Equal("42   -   " & ZALDETIA.CommonLibrary.GeneralMath.GetFeetInchesAndFraction(42.0F, 0.0625F), shown)
    End Sub

    <Fact>
    Public Sub QuestionCombinationFiltering_HidesTheAnswersNoTableRowHolds()
        Dim filtering As Object = LoadFiltering()
        filtering.DataAccess = New AnsweringDataAccess(New Dictionary(Of String, Object) From {
            {"LookupQAFilteringTable", New String()() {New String() {"White"}, New String() {"Tan"}}}}).Access
        Dim unit As New Window()
        Dim frame As New QuestionGroup("Frame") With {.BackendName = "Frame"}
        Dim color As New Question() With {.BackendName = "Frame Color", .DisplayName = "Frame Color", .Visible = True, .DefaultVisible = True}
        For Each a In {"White", "Tan", "Black"}
            color.Answers.Add(New Answer(a) With {.BackendName = a, .DisplayName = a, .StringValue = a, .Visible = True, .DefaultVisible = True})
        Next
        color.CurrentAnswer = color.Answers(0)
        frame.Questions.Add(color)
        unit.QuestionGroups.Add(frame)
        Dim pk = filtering.GetType().Assembly
        Dim info As Object = pk.CreateInstance("WeltaRia.PKLibrary.NonCS_WindowQuestionFiltering+CombinationQuestionInfo")
        info.Initialize(1, "Frame Color", 0) ' from the window
        Dim params As Object = pk.CreateInstance("WeltaRia.PKLibrary.NonCS_WindowQuestionFiltering+QACombinationFilterParams")
        params.Window = unit
        params.GroupID = 7
        params.Questions.Add(info)

        filtering.QuestionCombinationFiltering(params)

        Assert.True(color.Answers("Tan").Visible)
        Assert.False(color.Answers("Black").Visible)
    End Sub
End Class

''' <summary>A data layer that answers the named members with the given values.</summary>
Friend Class AnsweringDataAccess : Inherits RealProxy
    Private ReadOnly answers As Dictionary(Of String, Object)

    Public Sub New(answers As Dictionary(Of String, Object))
        MyBase.New(GetType(IDataAccess))
        Me.answers = answers
    End Sub

    Public ReadOnly Property Access As IDataAccess
        Get
            Return DirectCast(GetTransparentProxy(), IDataAccess)
        End Get
    End Property

    Public Overrides Function Invoke(msg As IMessage) As IMessage
        Dim c = DirectCast(msg, IMethodCallMessage)
        If answers.ContainsKey(c.MethodName) Then Return New ReturnMessage(answers(c.MethodName), Nothing, 0, c.LogicalCallContext, c)
        Return New ReturnMessage(New NotSupportedException(c.MethodName), c)
    End Function
End Class
