' Test double for the bill of materials tests: the PK data layer's BOM tables, one window template with one assembly
' that holds one part.
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports WeltaRia
Imports WeltaRia.BillOfMaterials
Imports WeltaRia.Data

''' <summary>Answers the BOM calls of IDataAccess: template 1 for the window short description "Test Unit",
''' assembly 10 ("Frame") at its top with part 20 ("Frame Jamb"); every other call fails.</summary>
Friend Class BomDataAccess : Inherits RealProxy
    Public Sub New()
        MyBase.New(GetType(IDataAccess))
    End Sub

    Public ReadOnly Property Access As IDataAccess
        Get
            Return DirectCast(GetTransparentProxy(), IDataAccess)
        End Get
    End Property

    ''' <summary>
    ''' Maps the intercepted member name to a fixed result; property getters arrive as "get_" names.
    ''' Any name not listed reaches the Throw, which Invoke turns into a fault.
    ''' </summary>
    Private Shared Function Answer(name As String) As Object
        Select Case name
            Case "GetBomTemplates"
                Return New List(Of BomTemplate) From {New BomTemplate(1, 1, "Test Unit", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)}
            Case "GetBomTemplateAssignments"
                ' The first list gives template 1 assembly 10, and the dictionary keyed by 10
                ' gives that assembly part 20; the other maps are empty.
                Return New BomTemplateAssignments(New List(Of BomTemplateAssignment) From {New BomTemplateAssignment(1, 10)},
                    New Dictionary(Of Integer, List(Of BomTemplateAssignment)),
                    New Dictionary(Of Integer, List(Of BomTemplateAssignment)),
                    New Dictionary(Of Integer, List(Of BomTemplateAssignment)) From {{10, New List(Of BomTemplateAssignment) From {New BomTemplateAssignment(1, 20)}}},
                    New Dictionary(Of Integer, List(Of BomTemplateAssignment)),
                    New Dictionary(Of Integer, Dictionary(Of Integer, List(Of BomTemplateAssignment))))
            Case "GetBomAssemblyDefinitions"
                ' Ids 10 and 20 match the assignments, so a generated BOM shows "Frame" holding
                ' "Frame Jamb".
                Return New Dictionary(Of Integer, AssemblyDefinition) From {{10, New AssemblyDefinition(10, "Frame", 1, ZALDETIA.CommonLibrary.BomAssemblyTypes.Window, Nothing, Nothing, Nothing)}}
            Case "GetBomPartDefinitions"
                Return New Dictionary(Of Integer, PartDefinition) From {{20, New PartDefinition(20, "Frame Jamb", 1, Nothing, Nothing)}}
            Case "GetBomInstructionDefinitions"
                ' Instruction, routing, and unit-of-measure lookups return empty collections
                ' rather than failing.
                Return New Dictionary(Of Integer, InstructionDefinition)
            Case "GetBomRoutingCodeDefinitions"
                Return New Dictionary(Of Integer, RoutingCodeDefinition)
            Case "GetBomUnitsOfMeasure"
                Return New List(Of UnitOfMeasureDefinition)
            Case "GetBomInstructionUnitsOfMeasure"
                Return New Dictionary(Of Integer, IReadOnlyList(Of InstructionUnitOfMeasure))
            Case "get_DebugMode"
                Return False
            Case "CreateConnectionObject"
                Return New SqlClient.SqlConnection()
            Case "get_ConnectionString"
                Return ""
        End Select
        Throw New NotSupportedException(name)
    End Function

    ''' <summary>
    ''' Only NotSupportedException is caught; anything else thrown by Answer propagates out of
    ''' Invoke.
    ''' </summary>
    Public Overrides Function Invoke(msg As IMessage) As IMessage
        Dim c = DirectCast(msg, IMethodCallMessage)
        Try
            Return New ReturnMessage(Answer(c.MethodName), Nothing, 0, c.LogicalCallContext, c)
        Catch ex As NotSupportedException
            ' A fault message makes the transparent proxy rethrow the exception to the caller.
            Return New ReturnMessage(ex, c)
        End Try
    End Function
End Class
