Imports System.IO
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports WeltaRia
Imports WeltaRia.Data
Imports Xunit

Public Class PkLibraryLoadingTests
    ''' <summary>The program's bin folder, where the PK libraries stand in library\ (found from this test assembly).</summary>
    Private Shared ReadOnly Property BinFolder As String
        Get
            Dim testFolder = Path.GetDirectoryName(GetType(PkLibraryLoadingTests).Assembly.Location)
            Return Path.GetFullPath(Path.Combine(testFolder, "..", "..", "..", "bin"))
        End Get
    End Property

    ''' <summary>The class factory as the configurator sets it up for compiled (VB.NET) PK libraries in a test folder.</summary>
    Friend Shared Function NewFactory() As TelvoTia
        Dim factory As New TelvoTia()
        factory.Initialize(False, "", BinFolder, "", BinFolder, Nothing, CompiledPKDLLTypes.VBNET, Nothing, Nothing, -1,
                           False, False, "", False, False, CType(0, ZALDETIA.CommonLibrary.PKCacheLogLevels), False)
        Return factory
    End Function

    <Fact>
    Public Sub CustomSharedFunctions_AreLoadedFromPK200_ByTheLibrarysId()
        Dim da As New FactoryDataAccess(NewFactory())
        Dim library = DirectCast(GetType(WeltaRia.Library.Library).Assembly.CreateInstance("WeltaRia.Library.Library", True), MIREVELLibrary)
        library.DataAccess = da.Access

        Dim p As New RunCustomPKFunctionParams With {.LibraryID = 200, .FunctionName = "GenerateRoboverThermoCodeTempering_Code", .Parameters = New Object() {"Non-Tempered"}}
        Assert.Equal("N", library.RunCustomPKFunction(p))
        p.Parameters = New Object() {"Tempered"}
        Assert.Equal("T", library.RunCustomPKFunction(p))

        Assert.Equal(New String() {"200:CSSharedFunctions"}, da.Requested.ToArray())
        Assert.Equal("PK200.dll", Path.GetFileName(da.Loaded(0).GetType().Assembly.Location))
    End Sub

    <Fact>
    Public Sub Factory_RefusesAClassThePKLibraryDoesNotHold()
        Dim ex = Assert.Throws(Of ApplicationException)(Function() NewFactory().GetObject("pklibrary", "200", "CS_SharedFunctions", 0))
        Assert.Contains("WeltaRia.PKLibrary.CS_SharedFunctions", ex.Message)
    End Sub
End Class

''' <summary>A data layer that answers IDataAccess.GetPKLibrary as the configurator's does: through its class factory.</summary>
Friend Class FactoryDataAccess : Inherits RealProxy
    Public ReadOnly Requested As New List(Of String)
    Public ReadOnly Loaded As New List(Of Object)
    Private ReadOnly m_factory As TelvoTia

    Public Sub New(factory As TelvoTia)
        MyBase.New(GetType(IDataAccess))
        m_factory = factory
    End Sub

    Public ReadOnly Property Access As IDataAccess
        Get
            Return DirectCast(GetTransparentProxy(), IDataAccess)
        End Get
    End Property

    Public Overrides Function Invoke(msg As IMessage) As IMessage
        Dim c = DirectCast(msg, IMethodCallMessage)
        If c.MethodName <> "GetPKLibrary" Then Return New ReturnMessage(New NotSupportedException(c.MethodName), c)
        Requested.Add(c.GetArg(0) & ":" & c.GetArg(1))
        Dim pk = m_factory.GetObject("pklibrary", CStr(c.GetArg(0)), CStr(c.GetArg(1)), 0)
        Loaded.Add(pk)
        Return New ReturnMessage(pk, Nothing, 0, c.LogicalCallContext, c)
    End Function
End Class
