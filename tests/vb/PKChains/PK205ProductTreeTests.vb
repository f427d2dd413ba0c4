Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports WeltaRia
Imports WeltaRia.Data
Imports Xunit

' PK205's product tree for a client of a group, through the loader of PKChainTests.
Partial Public Class PKChainTests
    ' Without a database the attribute lookups find no table: the group's client gets the tree as it stands.
    <Fact>
    Public Sub PK205_ProductTreeOfAGroupsClient_WithNoAttributeTable_IsReturnedAsItStands()
        Dim setup As Object = LoadPK(205, "WindowsetInitialSetup")
        setup.LibraryObject = New VSALibrary() With {.DataAccess = New NoDatabaseAccess().Access}
        Dim client As New ZALDETIA.CommonLibrary.ClientInfo()
        client.set_ExtraField(5, "Dealers")
        setup.clientInfo = client
        Dim tree As New TreeNodeList()
        tree.Add(New NormalTreeNode() With {.ID = 4, .DisplayName = "Casement"})

        Dim result As TreeNodeList = setup.ModifyProductTree(tree, 0)

        Assert.Equal({"Casement"}, result.Select(Function(n) n.DisplayName).ToArray())
    End Sub
End Class

''' <summary>A data layer with no database: a connection without a connection string; every other call fails.</summary>
Friend Class NoDatabaseAccess : Inherits RealProxy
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
        If c.MethodName = "CreateConnectionObject" Then Return New ReturnMessage(New SqlClient.SqlConnection(), Nothing, 0, c.LogicalCallContext, c)
        If c.MethodName = "get_ConnectionString" Then Return New ReturnMessage("", Nothing, 0, c.LogicalCallContext, c)
        Return New ReturnMessage(New NotSupportedException(c.MethodName), c)
    End Function
End Class
