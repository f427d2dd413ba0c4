' Test doubles for the VB tests: a data layer that hands out one recording PK library per request.
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports WeltaRia
Imports WeltaRia.Data

''' <summary>Answers IDataAccess.GetPKLibrary only, with a RecordingPk; notes each "ID:Class" asked for.</summary>
Friend Class PkDataAccess : Inherits RealProxy
    Public ReadOnly Requested As New List(Of String)
    Public ReadOnly Calls As New List(Of String)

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
        If c.MethodName <> "GetPKLibrary" Then Return New ReturnMessage(New NotSupportedException(c.MethodName), c)
        Requested.Add(c.GetArg(0) & ":" & c.GetArg(1))
        Return New ReturnMessage(New RecordingPk(Calls), Nothing, 0, c.LogicalCallContext, c)
    End Function
End Class

''' <summary>A PK library class whose functions note their calls and answer fixed rules.</summary>
Public Class RecordingPk : Inherits VSAPKLibrary
    Private ReadOnly m_calls As List(Of String)

    Public Sub New(calls As List(Of String))
        m_calls = calls
    End Sub

    Public Sub CalculateDPRatings(item As Object, ByRef neg As Single, ByRef pos As Single)
        neg = -50 : pos = 50
    End Sub

    Public Function GetLeadTimeCommon(item As Object, baseLeadTime As Integer) As Object
        Return baseLeadTime + 5
    End Function

    Public Sub CalculateLimitations(item As Object)
        m_calls.Add("CalculateLimitations")
    End Sub

    Public Sub SetStopTypes(item As Object)
        m_calls.Add("SetStopTypes")
    End Sub

    Public Function Echo(value As Object) As Object
        Return value
    End Function
End Class
