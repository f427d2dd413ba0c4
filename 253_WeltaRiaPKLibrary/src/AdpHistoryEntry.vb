' Defines a script history entry that holds context, method and message text, each stored through
' the base class's keyed GetValue/SetValue rather than in fields. The constructor turns null into
' empty strings before storing, and the overridden field list adds these three keys to those the
' base class reports.
Option Explicit On
Option Strict On
Option Infer On

Imports System.Collections.Generic
Imports System.Linq

Public Class AdpHistoryEntry
    Inherits GenericPkScriptHistoryEntry

    Public Sub New(ByVal context As String, ByVal method As String, ByVal message As String)
        ' Null or empty arguments become String.Empty, so SetValue is never handed Nothing.
        If String.IsNullOrEmpty(context) Then context = String.Empty
        If String.IsNullOrEmpty(method) Then method = String.Empty
        If String.IsNullOrEmpty(message) Then message = String.Empty
        Me.Context = context
        Me.Method = method
        Me.Message = message
    End Sub

    Public Property Context() As String
        Get
            Return GetValue("Context")
        End Get
        Set(ByVal value As String)
            SetValue("Context", value)
        End Set
    End Property

    Public Property Method() As String
        Get
            Return GetValue("Method")
        End Get
        Set(ByVal value As String)
            SetValue("Method", value)
        End Set
    End Property

    Public Property Message() As String
        Get
            Return GetValue("Message")
        End Get
        Set(ByVal value As String)
            SetValue("Message", value)
        End Set
    End Property

    Protected Overrides Function GetUniqueDataFields() As System.Collections.Generic.IEnumerable(Of String)
        ' Union drops duplicates, so a key the base already lists appears only once.
        Return MyBase.GetUniqueDataFields.Union(New String() {"Context", "Method", "Message"})
    End Function
End Class
