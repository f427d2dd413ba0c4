Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports WeltaRia
Imports WeltaRia.Data
Imports Xunit

' The grille engine as TelvoTia loads it: an application picked for all windows by its display
' name goes only to the windows that offer an application of that name.
Public Class GrilleEngineCommonAppTests
    ''' <summary>Answers IDataAccess.GetGrilleApp with the window's application of that GAI.</summary>
    Private Class AppsDataAccess : Inherits RealProxy
        Private ReadOnly m_apps As GrilleAppList

        Public Sub New(apps As GrilleAppList)
            MyBase.New(GetType(IDataAccess))
            m_apps = apps
        End Sub

        Public Overrides Function Invoke(msg As IMessage) As IMessage
            Dim c = DirectCast(msg, IMethodCallMessage)
            If c.MethodName = "GetGrilleApp" Then
                Dim found = m_apps.Cast(Of AGrilleApp)().FirstOrDefault(Function(a) a.GAI = CInt(c.GetArg(0)))
                Return New ReturnMessage(found, Nothing, 0, c.LogicalCallContext, c)
            End If
            Return New ReturnMessage(New NotSupportedException(c.MethodName), c)
        End Function
    End Class

    <Fact>
    Public Sub CommonApp_LeavesAWindowWithoutThatAppAsItIs()
        Dim f = GrillePatternTests.NewFactory()
        Dim w = GrillePatternTests.NewSash(f, Nothing)
        Dim colonial As New clsGrilleApp() With {.DisplayName = "Colonial", .GAI = 1, .BarThickness = 1}
        Dim prairie As New clsGrilleApp() With {.DisplayName = "Prairie", .GAI = 2, .BarThickness = 1}
        w.AllGrilleApps = New GrilleAppList()
        w.AllGrilleApps.Add(colonial)
        w.AllGrilleApps.Add(prairie)
        w.DataAccess = DirectCast(New AppsDataAccess(w.AllGrilleApps).GetTransparentProxy(), IDataAccess)
        w.Grilleapp = colonial
        Dim diamond As New clsGrilleApp() With {.DisplayName = "Diamond", .GAI = 3}

        ' this window offers no "Diamond": it keeps its own application, not the last one it lists
        w.GrilleEngine.ApplyCommonGrilleAppToAllWindowSets(diamond)
        Assert.Same(colonial, w.Grilleapp)
        w.GrilleEngine.ApplyCommonGrilleAppToWindowSet(diamond, w.ParentWindowset)
        Assert.Same(colonial, w.Grilleapp)

        ' one it offers is applied
        w.GrilleEngine.ApplyCommonGrilleAppToAllWindowSets(New clsGrilleApp() With {.DisplayName = "Prairie", .GAI = 2})
        Assert.Same(prairie, w.Grilleapp)
    End Sub
End Class
