Imports System.IO
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports WeltaRia
Imports WeltaRia.Data
Imports WeltaRia.PKLibrary
Imports Xunit

''' <summary>The PK library chains that 150's Library and 082's Common call by id, as the configurator reaches them:
''' TelvoTia loads library\PK&lt;id&gt;.dll from the installation's PK folder and creates WeltaRia.PKLibrary.&lt;class&gt;,
''' whose functions then run (late bound) on windows built through 003.</summary>
Public Class PKChainTests
    ' bin\ at the checkout's root, beside the programs: TelvoTia reads library\PK<id>.dll from there.
    Private Shared Function PKFolder() As String
        Dim folder = New DirectoryInfo(Path.GetDirectoryName(GetType(PKChainTests).Assembly.Location))
        While folder IsNot Nothing AndAlso Not File.Exists(Path.Combine(folder.FullName, "bin", "library", "PK205.dll"))
            folder = folder.Parent
        End While
        Return Path.Combine(folder.FullName, "bin")
    End Function

    ''' <summary>The PK library class of that id, created by the configurator's class factory, with the data layer it is given.</summary>
    Friend Shared Function LoadPK(id As Integer, className As String) As Object
        ' the configurator's domain resolves the libraries a chain references (PK1, PK200, WeltaRia.PKLibrary, ...) with
        ' its own resolver, here over the PK folder's library\
        Static resolver As New WindowAndDoorConfiguratorAssemblyResolver(PKFolder(), New List(Of String) From {"library"})
        Dim factory As New TelvoTia()
        factory.Initialize(False, Nothing, PKFolder(), Nothing, PKFolder(), Nothing, CompiledPKDLLTypes.VBNET, Nothing,
                           Nothing, -1, False, False, Nothing, False, False, ZALDETIA.CommonLibrary.PKCacheLogLevels.None, False)
        Dim pk = factory.GetObject("pklibrary", CStr(id), className, 0)
        DirectCast(pk, VSAPKLibrary).DataAccess = New MessageDataAccess().Access
        Return pk
    End Function

    Private Shared Function NewWindow(productType As Integer) As Window
        Dim w As New Window()
        w.ProductType = CType(productType, ProductTypes)
        Return w
    End Function

    <Fact>
    Public Sub PK205_AfterLayoutChanges_GrowsTheWindowsetOnlyForTheGrowingProductTypes()
        Dim setup As Object = LoadPK(205, "WindowsetInitialSetup")
        Assert.Equal("WeltaRia.PKLibrary.WindowsetInitialSetup", setup.GetType().FullName)

        ' a slider (28) or a fixed unit (39) beside a sidelite (29) lets the whole set grow
        Dim ws As New Windowset()
        ws.Windows.Add(NewWindow(29))
        ws.Windows.Add(NewWindow(39))
        setup.AfterWindowSetApplyLayoutChanges(ws)
        Assert.True(ws.GrowSize)

        ' a sidelite alone does not
        Dim sidelites As New Windowset()
        sidelites.Windows.Add(NewWindow(29))
        setup.AfterWindowSetApplyLayoutChanges(sidelites)
        Assert.False(sidelites.GrowSize)
    End Sub

    <Fact>
    Public Sub PK225_ApplyAvailableLimitations_RefusesAFrameBeyondItsLimit_AndPassesOneAtIt()
        Dim limits As Object = LoadPK(225, "CalcLimitations")
        Assert.Equal("WeltaRia.PKLibrary.CalcLimitations", limits.GetType().FullName)

        Dim common As New VSACommon()
        common.LimitationErrors = New LimitationList()
        Dim metaList As New SharedLibrary.LimitationMetaDataList()
        metaList.Add(FrameWidthLimit(60, SharedLibrary.StandardLimitations.MaxFrameWidth, 48))
        metaList.Add(FrameWidthLimit(48, SharedLibrary.StandardLimitations.MaxFrameWidth, 48))
        metaList.Add(FrameWidthLimit(20, SharedLibrary.StandardLimitations.MinFrameWidth, 24))
        limits.ApplyAvailableLimitations(common, metaList)

        ' 60 over a maximum of 48 and 20 under a minimum of 24 are refused; 48 at its maximum passes
        Assert.Equal(2, common.LimitationErrors.Count)
        Assert.Contains("cannot be greater than 48", common.LimitationErrors(0).Message)
        Assert.Contains("cannot be less than 24", common.LimitationErrors(1).Message)
    End Sub

    ' A standard frame width limitation of a window whose frame is that wide.
    Private Shared Function FrameWidthLimit(frameWidth As Single, type As SharedLibrary.StandardLimitations, limit As Double) As SharedLibrary.LimitationMetaData
        Dim w As New Window()
        w.Dimensions.Add(New Dimension() With {.BackendName = "Frame Width", .Value = frameWidth})
        Dim meta As New SharedLibrary.LimitationMetaData(New SharedLibrary.MetaLimitationRequiredData(w))
        meta.oDataAccess = New MessageDataAccess().Access
        meta.Type = SharedLibrary.MetaLimitationTypes.General
        Assert.True(meta.SetStandardType(type, limit))
        Return meta
    End Function
End Class

''' <summary>A data layer that answers the standard PK messages with their default text (the configurator's, untranslated).</summary>
Friend Class MessageDataAccess : Inherits RealProxy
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
        If c.MethodName = "GetStandardPKMessageTranslation" Then Return New ReturnMessage(c.GetArg(1), Nothing, 0, c.LogicalCallContext, c)
        Return New ReturnMessage(New NotSupportedException(c.MethodName), c)
    End Function
End Class
