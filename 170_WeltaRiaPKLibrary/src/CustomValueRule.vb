''' <summary>
''' A Custom value rule that stores no value: each read calls a caller-supplied delegate with this
''' rule and its identifier string, so one delegate can serve several rules. Setting either property
''' raises a change notification through the base class.
''' </summary>
Public Class CustomValueRule
    Inherits AValueRule

    Private oCustomHook As CustomHookDelegate
    Private sHookIdentifier As String = ""

    Public Delegate Function CustomHookDelegate(ByVal sender As Object, ByVal HookIdentifier As String) As Object

    Public Sub New()
        MyBase.New()
        ' Both overloaded constructors chain here, so every instance is tagged Custom before its
        ' hook is assigned.
        Me.SetType(ValueRuleTypes.Custom)
    End Sub

    Public Sub New(ByVal NewCustomHook As CustomHookDelegate)
        Me.New()
        Me.CustomHook = NewCustomHook
    End Sub
    Public Sub New(ByVal NewCustomHook As CustomHookDelegate, ByVal NewHookIdentifier As String)
        Me.New()
        Me.CustomHook = NewCustomHook
        Me.HookIdentifier = NewHookIdentifier
    End Sub

    Public Overrides ReadOnly Property Value() As Object
        Get
            ' The hook must be assigned first, because Invoke on a Nothing delegate throws
            ' NullReferenceException.
            Return Me.CustomHook.Invoke(Me, Me.HookIdentifier)
        End Get
    End Property

    Public Property CustomHook() As CustomHookDelegate
        Get
            Return oCustomHook
        End Get
        Set(ByVal value As CustomHookDelegate)
            oCustomHook = value
            Me.OnPropertyChanged("CustomHook")
        End Set
    End Property
    Public Property HookIdentifier() As String
        Get
            Return sHookIdentifier
        End Get
        Set(ByVal value As String)
            sHookIdentifier = value
            Me.OnPropertyChanged("HookIdentifier")
        End Set
    End Property
End Class
