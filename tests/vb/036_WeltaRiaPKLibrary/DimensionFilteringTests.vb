Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports WeltaRia
Imports WeltaRia.Data
Imports Xunit

''' <summary>The dimension filtering of PK215's WindowDimensionLogic, as 150's Library runs it on a door the test builds.</summary>
Public Class DimensionFilteringTests
    <Fact>
    Public Sub StandardFiltering_OfAHingedDoorWithoutPanelWidth_StillSetsTheRoughOpeningHeight()
        Dim logic As Object = PKChainTests.LoadPK(215, "WindowDimensionLogic")

        ' a hinged door of frame height 82, with no Panel Width dimension, alone in its set and common
        Dim w As New Window() With {.ProductType = ProductTypes.HingedDoor, .SeriesID = 1}
        w.Dimensions.Add(New Dimension("Frame Width", MeasurementTypes.Width, QuestionTypes.FreeNumeric) With {.BackendName = "Frame Width", .Value = 36})
        w.Dimensions.Add(New Dimension("Frame Height", MeasurementTypes.Height, QuestionTypes.FreeNumeric) With {.BackendName = "Frame Height", .Value = 82})
        w.Dimensions.Add(New Dimension("Opening Height", MeasurementTypes.Height, QuestionTypes.FreeNumeric) With {.BackendName = "Opening Height", .Value = 0})
        Dim frame As New QuestionGroup("Frame") With {.BackendName = "Frame"}
        frame.Questions.Add(GrillePatternTests.Q("Brickmould or Nail Fin", 0, "None"))
        w.QuestionGroups.Add(frame)
        Dim ws As New Windowset()
        ws.Windows.Add(w)
        w.ParentWindowset = ws
        Dim common As New VSACommon()
        common.WindowSets.Add(ws)
        w.ParentCommon = common
        w.DataAccess = New EmptyDataAccess().Access

        logic.StandardWindowDimensionFiltering(ws, w)
        ' the rough opening height is the door's top, with no brickmould allowance
        Assert.Equal(82.0F, common.ROHeight)
        Assert.Equal(82.0F, w.Dimensions("Opening Height").Value)
    End Sub
End Class

''' <summary>A data layer with nothing in it: every call answers its type's default (no catalog answers, no rows).</summary>
Friend Class EmptyDataAccess : Inherits RealProxy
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
        Dim t = DirectCast(c.MethodBase, Reflection.MethodInfo).ReturnType
        Return New ReturnMessage(If(t.IsValueType AndAlso t IsNot GetType(Void), Activator.CreateInstance(t), Nothing), Nothing, 0, c.LogicalCallContext, c)
    End Function
End Class
