' Checks that copying a grid layout keeps its columns, child items and column shares, and that
' PKDataAccess runs a new query after one has failed. The data-access test wires a library to
' SqliteAccess, a RealProxy implementing IDataAccess that answers only the connection string and
' the connection and adapter factories, with SQLite objects.
Imports System.Data.SQLite
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports WeltaRia.Data
Imports WeltaRia.PKLibrary
Imports Xunit

Public Class GridLayoutAndDataAccessTests
    <Fact>
    Public Sub GridLayout_CopiedIntoANewLayout_KeepsItsColumnsChildrenAndFixedShares()
        Dim source As New GridLayoutParametric
        source.Width = 300 : source.Height = 100
        source.ColumnCount = 3
        ' One column is fixed at half; the assertion expects the other two to share the other
        ' half, 0.25 each.
        source.SetColumnProportion(1, 0.5)
        Dim child As New GenericEUEFParametric
        source.GridItems(0, 2).ChildItem = child

        Dim copy As New GridLayoutParametric
        copy.CopyFromExisting(source)

        Assert.Equal(3, copy.ColumnCount)
        ' Same, not Equal: the copy holds the very child object, not a clone of it.
        Assert.Same(child, copy.GridItems(0, 2).ChildItem)
        Assert.Equal(New Double() {0.5, 0.25, 0.25}, copy.ColumnProportions)
    End Sub

    <Fact>
    Public Sub PKDataAccess_AfterAFailedQuery_RunsTheNextOne()
        Dim library = NewLibrary()
        library.DataAccess = New SqliteAccess().Access
        Using pk As New WeltaRia.PKLibrary.PKDataAccess(library)
            Assert.ThrowsAny(Of Exception)(Function() pk.ExecuteReader("SELECT * FROM NoSuchTable"))
            ' SQLite returns integers as Int64, hence 1L.
            Assert.Equal(1L, pk.ExecuteQuery("SELECT 1").Tables(0).Rows(0)(0))
            Assert.ThrowsAny(Of Exception)(Function() pk.ExecuteQuery("SELECT * FROM NoSuchTable"))
            Assert.Equal(2L, pk.ExecuteQuery("SELECT 2").Tables(0).Rows(0)(0))
        End Using
    End Sub

    Private Shared Function NewLibrary() As WeltaRia.MIREVELLibrary
        ' The second argument makes the type name lookup ignore case.
        Return DirectCast(GetType(WeltaRia.Library.Library).Assembly.CreateInstance("WeltaRia.Library.Library", True), WeltaRia.MIREVELLibrary)
    End Function

    ''' <summary>Answers only what PKDataAccess asks of the data layer, with an in-memory SQLite database.</summary>
    Private Class SqliteAccess : Inherits RealProxy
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
            Dim result As Object
            Select Case c.MethodName
                ' Each SQLite connection to :memory: opens its own empty database, so no table
                ' exists.
                Case "get_ConnectionString" : result = "Data Source=:memory:"
                Case "CreateConnectionObject" : result = New SQLiteConnection()
                Case "CreateDataAdapterObject" : result = New SQLiteDataAdapter()
                ' Any other member raises NotSupportedException in the caller.
                Case Else : Return New ReturnMessage(New NotSupportedException(c.MethodName), c)
            End Select
            Return New ReturnMessage(result, Nothing, 0, c.LogicalCallContext, c)
        End Function
    End Class
End Class
