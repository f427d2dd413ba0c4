Imports System.IO
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports WeltaRia.Data
Imports WeltaRia
Imports Xunit

''' <summary>PK 210's chain (097 -> 127) as the configurator reaches it: TelvoTia loads library\PK210.dll and creates the
''' generated filtering class (WindowQuestionFiltering, the class 150 names, stands on it), whose rules then run on
''' the windows the test builds.</summary>
Public Class WindowQuestionFilteringTests
    Private Shared Function PKFolder() As String
        Dim folder = New DirectoryInfo(Path.GetDirectoryName(GetType(WindowQuestionFilteringTests).Assembly.Location))
        While folder IsNot Nothing AndAlso Not File.Exists(Path.Combine(folder.FullName, "bin", "library", "PK210.dll"))
            folder = folder.Parent
        End While
        Return Path.Combine(folder.FullName, "bin")
    End Function

    Private Shared Function LoadFiltering() As Object
        Static resolver As New WindowAndDoorConfiguratorAssemblyResolver(PKFolder(), New List(Of String) From {"library"})
        Dim factory As New TelvoTia()
        factory.Initialize(False, Nothing, PKFolder(), Nothing, PKFolder(), Nothing, CompiledPKDLLTypes.VBNET, Nothing,
                           Nothing, -1, False, False, Nothing, False, False, ZALDETIA.CommonLibrary.PKCacheLogLevels.None, False)
        Dim pk = factory.GetObject("pklibrary", "210", "GeneratedScript_WindowQuestionFiltering", 0)
        DirectCast(pk, VSAPKLibrary).DataAccess = New FilteringDataAccess().Access
        DirectCast(pk, VSAPKLibrary).ParadigmPlusAppConfig = New ParadigmPlusAppConfig(CStr(Nothing))
        Return pk
    End Function

    ''' <summary>A question with its answers, all shown by default, the first current.</summary>
    Private Shared Function Q(name As String, ParamArray answers As String()) As Question
        Dim qn As New Question() With {.BackendName = name, .DisplayName = name, .Visible = True, .DefaultVisible = True}
        For Each a In answers
            qn.Answers.Add(New Answer(a) With {.BackendName = a, .DisplayName = a, .StringValue = a, .Visible = True, .DefaultVisible = True})
        Next
        qn.CurrentAnswer = qn.Answers(0)
        Return qn
    End Function

    ''' <summary>A window glazed so, with internal-only options answered so, offering three glass types.</summary>
    Private Shared Function GlazedWindow(glazingMethod As String, internalOnly As String) As Window
        Dim w As New Window()
        Dim unitType As New QuestionGroup("Unit Type") With {.BackendName = "Unit Type"}
        unitType.Questions.Add(Q("Show Additional Options  (Internal Only)", internalOnly))
        Dim glass As New QuestionGroup("Glass") With {.BackendName = "Glass"}
        glass.Questions.Add(Q("Glazing Method", glazingMethod))
        glass.Questions.Add(Q("Glass Type", "Low-E/Argon", "Bronze", "Bronze, Low-E/Argon"))
        w.QuestionGroups.Add(unitType)
        w.QuestionGroups.Add(glass)
        Return w
    End Function

    Private Shared Function Shown(w As Window, answer As String) As Boolean
        Return w.QuestionGroups("Glass").Questions("Glass Type").Answers(answer).Visible
    End Function

    <Fact>
    Public Sub PK210_Filtering_HidesTheGlassTypesASealedUnitDoesNotTake_UnlessInternalOptionsAreShown()
        Dim filtering As Object = LoadFiltering()
        Assert.Equal("PK210.dll", Path.GetFileName(filtering.GetType().Assembly.Location))

        ' a triple sealed unit takes no bronze, nor bronze with Low-E/Argon
        Dim triple = GlazedWindow("Triple - Sealed Unit", "No")
        filtering.WindowQuestionFiltering(triple)
        Assert.False(Shown(triple, "Bronze"))
        Assert.False(Shown(triple, "Bronze, Low-E/Argon"))
        Assert.True(Shown(triple, "Low-E/Argon"))

        ' with the internal-only options shown, bronze with Low-E/Argon is offered again
        Dim internal = GlazedWindow("Triple - Sealed Unit", "Yes")
        filtering.WindowQuestionFiltering(internal)
        Assert.False(Shown(internal, "Bronze"))
        Assert.True(Shown(internal, "Bronze, Low-E/Argon"))

        ' a double sealed unit keeps them all
        Dim double_ = GlazedWindow("Double - Sealed Unit", "No")
        filtering.WindowQuestionFiltering(double_)
        Assert.True(Shown(double_, "Bronze"))
        Assert.True(Shown(double_, "Bronze, Low-E/Argon"))

        ' with the script history shown (the configurator's setting, through the window's library), each hide is logged
        ' under its rule
        Dim config As New ParadigmPlusAppConfig(CStr(Nothing)) With {.CanViewQAScriptHistory = True}
        Dim library = DirectCast(GetType(WeltaRia.Library.Library).Assembly.CreateInstance("WeltaRia.Library.Library", True), MIREVELLibrary)
        library.ParadigmPlusAppConfig = config
        filtering.ParadigmPlusAppConfig = config
        Dim logged = GlazedWindow("Triple - Sealed Unit", "No")
        logged.LibraryObject = library
        filtering.WindowQuestionFiltering(logged)
        Assert.Contains(logged.QAHistoryLogs, Function(e) e.RuleID = 65084)
    End Sub
End Class

''' <summary>The data layer the filtering reads: today's date as the quote's, the standard PK messages' default text.</summary>
Friend Class FilteringDataAccess : Inherits RealProxy
    Public Sub New()
        MyBase.New(GetType(IDataAccess))
    End Sub

    Public ReadOnly Property Access As IDataAccess
        Get
            Return DirectCast(GetTransparentProxy(), IDataAccess)
        End Get
    End Property

    Public Overrides Function Invoke(msg As IMessage) As IMessage
        Dim c = DirectCast(msg, IMethodCallMessage)
        Select Case c.MethodName
            Case "get_EffectiveOrCurrentDate" : Return New ReturnMessage(Date.Today, Nothing, 0, c.LogicalCallContext, c)
            Case "GetStandardPKMessageTranslation" : Return New ReturnMessage(c.GetArg(1), Nothing, 0, c.LogicalCallContext, c)
        End Select
        Return New ReturnMessage(New NotSupportedException(c.MethodName), c)
    End Function
End Class
