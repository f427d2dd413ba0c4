Imports System.IO
Imports System.Reflection
Imports WeltaRia
Imports Xunit

''' <summary>184's question filtering class (on PK210's base), built into library\PKBrickmouldDimensionCalculator.dll
''' as 241's CodeProvider names a PK library; no id names it, so the test loads it from the PK folder in the configurator's
''' way (its resolver over library\) and runs its filtering on the windows it builds.</summary>
Public Class BrickmouldDimensionCalculatorTests
    Private Shared Function PKFolder() As String
        Dim folder = New DirectoryInfo(Path.GetDirectoryName(GetType(BrickmouldDimensionCalculatorTests).Assembly.Location))
        While folder IsNot Nothing AndAlso Not File.Exists(Path.Combine(folder.FullName, "bin", "library", "PKBrickmouldDimensionCalculator.dll"))
            folder = folder.Parent
        End While
        Return Path.Combine(folder.FullName, "bin")
    End Function

    Friend Shared Function LoadCalculator() As Object
        Static resolver As New WindowAndDoorConfiguratorAssemblyResolver(PKFolder(), New List(Of String) From {"library"})
        Dim pk = Assembly.LoadFrom(Path.Combine(PKFolder(), "library", "PKBrickmouldDimensionCalculator.dll")).CreateInstance("WeltaRia.PKLibrary.BrickmouldDimensionCalculator")
        DirectCast(pk, VSAPKLibrary).DataAccess = New FilteringDataAccess().Access
        DirectCast(pk, VSAPKLibrary).ParadigmPlusAppConfig = New ParadigmPlusAppConfig(CStr(Nothing))
        Return pk
    End Function

    ''' <summary>A question with its answers (backend name and float value), all shown, the first current.</summary>
    Private Shared Function Q(name As String, ParamArray answers As Object()) As Question
        Dim qn As New Question() With {.BackendName = name, .DisplayName = name, .Visible = True, .DefaultVisible = True}
        For i = 0 To answers.Length - 1 Step 2
            Dim a = CStr(answers(i))
            qn.Answers.Add(New Answer(a) With {.BackendName = a, .DisplayName = a, .StringValue = a, .FloatValue = CSng(answers(i + 1)), .Visible = True, .DefaultVisible = True})
        Next
        If qn.Answers.Count > 0 Then qn.CurrentAnswer = qn.Answers(0)
        Return qn
    End Function

    <Fact>
    Public Sub SliderOnThe2016Pricebook_CapsATypedOverallJambDepth_AndBuildsTheInteriorExtensionFromTheCap()
        Dim calculator As Object = LoadCalculator()
        Dim w As New Window() With {.ProductType = ProductTypes.BellevueSlider}
        Dim unitType As New QuestionGroup("Unit Type") With {.BackendName = "Unit Type"}
        unitType.Questions.Add(Q("Price List Override", "Slider USD 2016", 0))
        Dim frame As New QuestionGroup("Frame") With {.BackendName = "Frame"}
        frame.Questions.Add(Q("Jamb Width", "Other (Jamb Extension Included)", 0))
        frame.Questions.Add(Q("Other Jamb Extension Width", "Custom", 0))
        frame.Questions.Add(Q("Custom Jamb Overall Width"))
        frame.Questions.Add(Q("Base Jamb Depth", "4 9/16", 4.5625, "6 9/16", 6.5625))
        frame.Questions.Add(Q("Custom Interior Jamb Extension Width"))
        frame.Questions("Custom Jamb Overall Width").CurrentFloatValue = 10
        w.QuestionGroups.Add(unitType)
        w.QuestionGroups.Add(frame)

        calculator.WindowQuestionFiltering(w)

        Assert.Equal(8.625F, frame.Questions("Custom Jamb Overall Width").CurrentFloatValue)
        ' the interior extension is the capped 8 5/8 less the 6 9/16 base jamb the cap leaves room for
        Assert.Equal(6.5625F, frame.Questions("Base Jamb Depth").CurrentAnswer.FloatValue)
        Assert.Equal(2.0625F, frame.Questions("Custom Interior Jamb Extension Width").CurrentFloatValue)
    End Sub
End Class
