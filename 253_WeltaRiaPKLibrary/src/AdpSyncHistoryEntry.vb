' Extends the history entry with old and new value text for sync records. The base constructor
' stores context, method and message first; then the two extra values get the same null-to-empty
' handling and are stored under their own keys, which the field list appends to the inherited
' ones.
Option Explicit On
Option Strict On
Option Infer On

Imports System.Collections.Generic
Imports System.Linq

Public Class AdpSyncHistoryEntry
    Inherits AdpHistoryEntry

    Public Sub New(ByVal context As String, ByVal method As String, ByVal message As String, ByVal oldvalue As String, ByVal newvalue As String)
        MyBase.New(context, method, message)
        If String.IsNullOrEmpty(oldvalue) Then oldvalue = String.Empty
        If String.IsNullOrEmpty(newvalue) Then newvalue = String.Empty
        Me.OldValue = oldvalue
        Me.NewValue = newvalue
    End Sub

    Public Property OldValue() As String
        Get
            Return GetValue("OldValue")
        End Get
        Set(ByVal value As String)
            SetValue("OldValue", value)
        End Set
    End Property

    Public Property NewValue() As String
        Get
            Return GetValue("NewValue")
        End Get
        Set(ByVal value As String)
            SetValue("NewValue", value)
        End Set
    End Property

    Protected Overrides Function GetUniqueDataFields() As System.Collections.Generic.IEnumerable(Of String)
        ' The parent's list already holds Context, Method and Message, so all five keys are
        ' reported.
        Return MyBase.GetUniqueDataFields.Union(New String() {"OldValue", "NewValue"})
    End Function
End Class
