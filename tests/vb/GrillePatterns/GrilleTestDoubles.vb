' Test doubles for the grille tests: a data layer that hands out the pattern given and one PK
' class for WindowQuestionFiltering (210) and Pricing (235) that notes its calls.
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports WeltaRia
Imports WeltaRia.Data

''' <summary>Answers IDataAccess.GetGrillePattern with the pattern given and GetPKLibrary with a GrilleHooksPk.</summary>
Friend Class GrilleDataAccess : Inherits RealProxy
    Public ReadOnly Calls As New List(Of String)
    Private ReadOnly m_pattern As AGrillePattern

    Public Sub New(pattern As AGrillePattern)
        MyBase.New(GetType(IDataAccess))
        m_pattern = pattern
    End Sub

    Public ReadOnly Property Access As IDataAccess
        Get
            Return DirectCast(GetTransparentProxy(), IDataAccess)
        End Get
    End Property

    Public Overrides Function Invoke(msg As IMessage) As IMessage
        Dim c = DirectCast(msg, IMethodCallMessage)
        Select Case c.MethodName
            Case "GetGrillePattern"
                Calls.Add("GetGrillePattern:" & c.GetArg(0))
                Return New ReturnMessage(m_pattern, Nothing, 0, c.LogicalCallContext, c)
            Case "GetPKLibrary"
                Return New ReturnMessage(New GrilleHooksPk(Calls), Nothing, 0, c.LogicalCallContext, c)
        End Select
        Return New ReturnMessage(New NotSupportedException(c.MethodName), c)
    End Function
End Class

''' <summary>The hooks the grille engine calls after a change, noted by name.</summary>
Public Class GrilleHooksPk : Inherits VSAPKLibrary
    Private ReadOnly m_calls As List(Of String)

    Public Sub New(calls As List(Of String))
        m_calls = calls
    End Sub

    Public Sub AfterGrillePatternChangedLogic(newPattern As Object, oldPattern As Object, window As Object)
        m_calls.Add("AfterGrillePatternChangedLogic")
    End Sub

    Public Sub RunGrilleAppAndPatternFiltering(window As Object)
        m_calls.Add("RunGrilleAppAndPatternFiltering")
    End Sub

    Public Function GrilleAppIsNone(app As Object) As Object
        Return False
    End Function

    ''' <summary>Pattern 0 stands for no grilles.</summary>
    Public Function GrillePatternIsNone(pattern As Object) As Object
        Return DirectCast(pattern, AGrillePattern).GPI = 0
    End Function

    Public Function SetupCustomSteps(group As Object, defaultSteps As Object) As Object
        Return Nothing
    End Function

    ' Pricing (235): notes each common priced and gives it a custom process
    Public Sub Pricing(common As Object)
        m_calls.Add("Pricing")
    End Sub

    Public Sub SetCustomProcess(common As Object)
        DirectCast(common, MIREVELCommon).CustomProcess = True
    End Sub
End Class
