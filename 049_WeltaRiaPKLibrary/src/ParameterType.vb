' Provides a list of parameters that can be addressed by name, each holding either a string or a
' single-precision number tagged with its type. The list wraps ArrayList with typed indexers and
' Add overloads. Lookups by name scan linearly and use the first match, so duplicate names are
' allowed but only the first one is reachable by name. Getters return a caller-supplied default
' when an index is out of range, the name is absent or the stored type differs. Setters by name or
' index do nothing in those cases, and AddOrSetValue is the call that creates a missing entry.
Option Explicit On
Option Strict On

Imports System.Collections.Generic

Public Class ParametricParameterList : Inherits ArrayList

#Region "Parameter Property"

    ''' <summary>
    ''' Casts the stored object, so a slot holding anything other than a ParametricParameter makes
    ''' the cast throw.
    ''' </summary>
    Default Public Shadows Property Item(ByVal index As Integer) As ParametricParameter
        Get
            Return DirectCast(MyBase.Item(index), ParametricParameter)
        End Get
        Set(ByVal Value As ParametricParameter)
            MyBase.Item(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the first parameter whose name equals ParameterName, or Nothing when none does.
    ''' </summary>
    Default Public Shadows Property Item(ByVal ParameterName As String) As ParametricParameter

        Get

            For i As Integer = 0 To MyBase.Count - 1

                ' Check the parameter name of the Nth parameter (which requires an explicit cast) against the item sought.
                If DirectCast(MyBase.Item(i), ParametricParameter).Name = ParameterName Then
                    Return DirectCast(MyBase.Item(i), ParametricParameter)
                End If

            Next

            Return Nothing

        End Get
        Set(ByVal Value As ParametricParameter)
            ' The setter replaces only the first match and adds nothing when the name is absent.
            For i As Integer = 0 To MyBase.Count - 1
                If DirectCast(MyBase.Item(i), ParametricParameter).Name = ParameterName Then
                    MyBase.Item(i) = Value
                    Exit For
                End If
            Next
        End Set

    End Property


#End Region

#Region " Typed Methods "

    Public Overloads Function Add(ByVal Value As ParametricParameter) As Integer
        Return MyBase.Add(Value)
    End Function

    Public Overloads Function Add(ByVal ParameterName As String, ByVal ParameterValue As String) As Integer
        Dim Parameter As New ParametricParameter(ParameterName, ParameterValue)
        Return MyBase.Add(Parameter)
    End Function

    Public Overloads Function Add(ByVal ParameterName As String, ByVal ParameterValue As Single) As Integer
        Dim Parameter As New ParametricParameter(ParameterName, ParameterValue)
        Return MyBase.Add(Parameter)
    End Function

    Public Overloads Sub Remove(ByVal Value As ParametricParameter)
        MyBase.Remove(Value)
    End Sub

    ''' <summary>
    ''' The name must be in the list, because IndexOf otherwise returns -1 and RemoveAt rejects that
    ''' with an exception. Only the first match is removed.
    ''' </summary>
    Public Overloads Sub Remove(ByVal ParameterName As String)
        MyBase.RemoveAt(Me.IndexOf(ParameterName))
    End Sub

#End Region

#Region "Retrieve Value Methods"
    Public Overloads Function Contains(ByVal item As Object) As Boolean
        Return MyBase.Contains(item)
    End Function

    ''' <summary>
    ''' True when a parameter with this name exists. A String argument picks this overload rather
    ''' than the Object one.
    ''' </summary>
    Public Overloads Function Contains(ByVal ParameterName As String) As Boolean
        If Me(ParameterName) IsNot Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overloads Function IndexOf(ByVal item As Object) As Integer
        Return MyBase.IndexOf(item)
    End Function

    ''' <summary>
    ''' Linear scan that returns the first matching index, or -1 when there is none. SetValue and
    ''' AddOrSetValue rely on -1 meaning absent.
    ''' </summary>
    Public Overloads Function IndexOf(ByVal ParameterName As String) As Integer
        Dim i As Integer
        For i = 0 To Me.Count - 1
            If Me(i).Name = ParameterName Then
                Return i
            End If
        Next i
        Return -1
    End Function

    ''' <summary>
    ''' Returns the stored number only when the slot is in range, not empty and typed FloatValue. A
    ''' string parameter, for example, yields DefaultValue, which is -1 unless the caller gives
    ''' another.
    ''' </summary>
    Public Overloads Function GetFloatValue(ByVal index As Integer, Optional ByVal DefaultValue As Single = -1) As Single
        If index >= 0 And index <= (Me.Count() - 1) Then
            If Me(index) IsNot Nothing Then
                If Me(index).ValueType = ParametricParameter.ValueTypes.FloatValue Then
                    Return Me(index).FloatValue
                End If
            End If
        End If
        Return DefaultValue
    End Function

    ''' <summary>
    ''' Applies the same checks by name. With Width stored as 12 and Label stored as a string,
    ''' GetFloatValue("Width") gives 12 while GetFloatValue("Label", 0) gives 0.
    ''' </summary>
    Public Overloads Function GetFloatValue(ByVal ParameterName As String, Optional ByVal DefaultValue As Single = -1) As Single
        Dim oParameter As ParametricParameter = Me(ParameterName)
        If oParameter IsNot Nothing Then
            If oParameter.ValueType = ParametricParameter.ValueTypes.FloatValue Then
                Return oParameter.FloatValue
            End If
        End If
        Return DefaultValue
    End Function

    Public Overloads Function GetStringValue(ByVal index As Integer, Optional ByVal DefaultValue As String = "") As String
        If index >= 0 And index <= (Me.Count() - 1) Then
            If Me(index) IsNot Nothing Then
                If Me(index).ValueType = ParametricParameter.ValueTypes.StringValue Then
                    Return Me(index).StringValue
                End If
            End If
        End If
        Return DefaultValue
    End Function

    Public Overloads Function GetStringValue(ByVal ParameterName As String, Optional ByVal DefaultValue As String = "") As String
        Dim oParameter As ParametricParameter = Me(ParameterName)
        If oParameter IsNot Nothing Then
            If oParameter.ValueType = ParametricParameter.ValueTypes.StringValue Then
                Return oParameter.StringValue
            End If
        End If
        Return DefaultValue
    End Function
#End Region

#Region " Set Value Methods "

    ''' <summary>
    ''' Out-of-range or empty slots are ignored. Assigning a string changes the parameter's type to
    ''' StringValue, even if it held a number before.
    ''' </summary>
    Public Overloads Sub SetValue(ByVal index As Integer, ByVal Value As String)
        If index >= 0 And index <= (Me.Count() - 1) Then
            If Me(index) IsNot Nothing Then
                Me(index).StringValue = Value
            End If
        End If
    End Sub

    Public Overloads Sub SetValue(ByVal index As Integer, ByVal Value As Single)
        If index >= 0 And index <= (Me.Count() - 1) Then
            If Me(index) IsNot Nothing Then
                Me(index).FloatValue = Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' An absent name gives index -1, which fails the range check, so nothing is set and nothing is
    ''' added.
    ''' </summary>
    Public Overloads Sub SetValue(ByVal ParameterName As String, ByVal Value As String)
        Me.SetValue(Me.IndexOf(ParameterName), Value)
    End Sub

    Public Overloads Sub SetValue(ByVal ParameterName As String, ByVal Value As Single)
        Me.SetValue(Me.IndexOf(ParameterName), Value)
    End Sub

    ''' <summary>
    ''' Adds a new string parameter when the name is absent. Otherwise it overwrites the first match
    ''' and retypes it as a string.
    ''' </summary>
    Public Sub AddOrSetValue(ByVal ParameterName As String, ByVal Value As String)
        Dim i As Integer = Me.IndexOf(ParameterName)
        If i < 0 Then
            Me.Add(ParameterName, Value)
        Else
            Me.Item(i).StringValue = Value
        End If
    End Sub

    Public Sub AddOrSetValue(ByVal ParameterName As String, ByVal Value As Single)
        Dim i As Integer = Me.IndexOf(ParameterName)
        If i < 0 Then
            Me.Add(ParameterName, Value)
        Else
            Me.Item(i).FloatValue = Value
        End If
    End Sub
#End Region

#Region "Specialized Method"
    ''' <summary>
    ''' Returns a new list holding the same parameter objects that pass the predicate, so editing a
    ''' parameter in the result also changes the one in this list.
    ''' </summary>
    Public Function FindAll(ByVal filterFunction As Predicate(Of ParametricParameter)) As ParametricParameterList
        Dim results As New ParametricParameterList()
        Dim qPar As ParametricParameter
        For Each qPar In Me
            If filterFunction(qPar) Then
                results.Add(qPar)
            End If
        Next
        Return results
    End Function
#End Region

End Class

Public Class ParametricParameter

    ''' <summary>
    ''' Every setter keeps oValue and oValueType in step, and the getters trust oValueType to decide
    ''' how to read oValue.
    ''' </summary>
    Private sName As String
    Private oValue As Object
    Private oValueType As ValueTypes

    Public Enum ValueTypes As Integer
        Unknown = -1
        StringValue = 0
        FloatValue = 1
        ' Members the PK libraries name (appended): the same value types under other names.
        [String] = StringValue
        Float = FloatValue
        FloatType = FloatValue
    End Enum

#Region "New and Value Type Handlers"

    Public Sub New()
        sName = ""
        oValue = Nothing
        oValueType = ValueTypes.Unknown
    End Sub

    Public Sub New(ByVal NewName As String)
        Me.New()
        sName = NewName
    End Sub

    Public Sub New(ByVal NewName As String, ByVal NewValue As String)
        Me.New(NewName)
        oValue = NewValue
        oValueType = ValueTypes.StringValue
    End Sub

    Public Sub New(ByVal NewName As String, ByVal NewValue As Single)
        Me.New(NewName)
        oValue = NewValue
        oValueType = ValueTypes.FloatValue
    End Sub

#End Region

#Region "Properties"

    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(ByVal Value As String)
            sName = Value
        End Set
    End Property

    ''' <summary>
    ''' The type is taken from the runtime type. A boxed Single gives FloatValue and a String gives
    ''' StringValue. Anything else, such as a Double 2.5 or an Integer 3, gives Unknown, after which
    ''' FloatValue reads -1.
    ''' </summary>
    Public Property Value() As Object
        Get
            Return oValue
        End Get
        Set(ByVal Value As Object)
            oValue = Value

            If Value Is Nothing Then
                oValueType = ValueTypes.Unknown
            ElseIf Value.GetType Is GetType(String) Then
                oValueType = ValueTypes.StringValue
            ElseIf Value.GetType Is GetType(Single) Then
                oValueType = ValueTypes.FloatValue
            Else
                oValueType = ValueTypes.Unknown
            End If
        End Set
    End Property

    Public ReadOnly Property ValueType() As ValueTypes
        Get
            Return oValueType
        End Get
    End Property

    ''' <summary>
    ''' A parameter not typed as a string reads as an empty string rather than failing.
    ''' </summary>
    Public Property StringValue() As String
        Get

            If oValueType = ValueTypes.StringValue Then
                Return CStr(oValue)
            Else
                Return ""
            End If

        End Get
        Set(ByVal Value As String)

            oValue = Value
            oValueType = ValueTypes.StringValue

        End Set
    End Property

    ''' <summary>
    ''' Returns -1 for any non-float parameter, so a stored -1 cannot be told apart from a missing
    ''' number without checking ValueType.
    ''' </summary>
    Public Property FloatValue() As Single
        Get

            If oValueType = ValueTypes.FloatValue Then
                Return CSng(oValue)
            Else
                Return -1
            End If

        End Get
        Set(ByVal Value As Single)

            oValue = Value
            oValueType = ValueTypes.FloatValue

        End Set
    End Property
#End Region

#Region "Overridden ToString Method"

    ''' <summary>
    ''' Formats the name, the value and a one-letter type tag. A float parameter Width holding 12
    ''' gives "Width = 12 (f)" and a string parameter gets (s). Anything else gets (o), with
    ''' "Nothing" written for an empty value.
    ''' </summary>
    Public Overrides Function ToString() As String

        Select Case ValueType

            Case ValueTypes.FloatValue
                Return String.Format("{0} = {1} ({2})", Me.Name, Me.FloatValue, "f")
            Case ValueTypes.StringValue
                Return String.Format("{0} = {1} ({2})", Me.Name, Me.StringValue, "s")
            Case Else
                If Value Is Nothing Then
                    Return String.Format("{0} = {1} ({2})", Me.Name, "Nothing", "o")
                Else
                    Return String.Format("{0} = {1} ({2})", Me.Name, Value.ToString, "o")
                End If

        End Select

    End Function

#End Region

End Class
