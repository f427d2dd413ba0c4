''' <summary>
''' Keeps named parametric values, each a String or a Single, in an untyped ArrayList, with typed
''' access by index or by name. Name lookups are linear scans that take the first match. A missing
''' name makes the getters return Nothing or the supplied default and makes the setters do nothing,
''' except Remove by name, which fails. The Get functions return a value only when the stored type
''' matches the one asked for, and each SetValue overload also switches the parameter's type to that
''' of the value given.
''' </summary>
Public Class ParametricParameterList
    Inherits ArrayList

#Region " Public Default Properties "

    Default Public Overloads Property Item(ByVal index As Integer) As ParametricParameter

        Get
            ' DirectCast throws InvalidCastException if the ArrayList holds anything other than a
            ' ParametricParameter at that index.
            Return DirectCast(MyBase.Item(index), ParametricParameter)
        End Get

        Set(ByVal Value As ParametricParameter)
            MyBase.Item(index) = Value
        End Set

    End Property

    Default Public Overloads Property Item(ByVal ParameterName As String) As ParametricParameter

        Get

            Dim iCount As Integer

            ' Linear scan. With duplicate names, only the first is found.
            For iCount = 0 To MyBase.Count - 1

                If DirectCast(MyBase.Item(iCount), ParametricParameter).Name = ParameterName Then
                    Return DirectCast(MyBase.Item(iCount), ParametricParameter)
                End If

            Next iCount

            Return Nothing

        End Get

        Set(ByVal Value As ParametricParameter)

            Dim iCount As Integer

            ' Replaces the first parameter with that name. An unknown name adds nothing, so new
            ' parameters must go through Add.
            For iCount = 0 To MyBase.Count - 1

                If DirectCast(MyBase.Item(iCount), ParametricParameter).Name = ParameterName Then
                    MyBase.Item(iCount) = Value
                    Exit For
                End If

            Next iCount

        End Set

    End Property

#End Region

#Region " Public Overrides "

    Public Function Add(ByVal Value As ParametricParameter) As Integer
        Return MyBase.Add(Value)
    End Function

    ''' <summary>
    ''' Add does not check for an existing name, so duplicates can be added, and only the first of
    ''' them stays reachable by name.
    ''' </summary>
    Public Function Add(ByVal ParameterName As String, ByVal ParameterValue As String) _
        As Integer

        Dim NewParameter As New ParametricParameter(ParameterName, ParameterValue)

        Return MyBase.Add(NewParameter)

    End Function

    Public Function Add(ByVal ParameterName As String, ByVal ParameterValue As Single) _
        As Integer

        Dim NewParameter As New ParametricParameter(ParameterName, ParameterValue)

        Return MyBase.Add(NewParameter)

    End Function

    Public Sub Remove(ByVal Value As ParametricParameter)
        MyBase.Remove(Value)
    End Sub

    Public Sub Remove(ByVal ParameterName As String)

        ' An absent name makes IndexOf return -1, which RemoveAt rejects with
        ' ArgumentOutOfRangeException, so the name must be present.
        MyBase.RemoveAt(Me.IndexOf(ParameterName))

    End Sub

    Public Overloads Function Contains(ByVal item As Object) As Boolean
        Return MyBase.Contains(item)
    End Function

    Public Overloads Function Contains(ByVal ParameterName As String) As Boolean

        ' Goes through the name indexer, so it is a linear scan that finds any parameter with that
        ' name, whatever its value.
        If Me.Item(ParameterName) IsNot Nothing Then

            Return True

        Else

            Return False

        End If

    End Function

    Public Overloads Function IndexOf(ByVal item As Object) As Integer
        Return MyBase.IndexOf(item)
    End Function

    Public Overloads Function IndexOf(ByVal ParameterName As String) As Integer

        Dim iCount As Integer

        For iCount = 0 To Me.Count - 1

            If Me.Item(iCount).Name = ParameterName Then
                Return iCount
            End If

        Next iCount

        Return -1

    End Function

#End Region

#Region " Public Get Value Functions "

    ''' <summary>
    ''' Returns DefaultValue when the index is out of range, the slot is Nothing or the parameter
    ''' holds a string. No conversion is tried, so a string "2.5" gives the default. The default of
    ''' -1 matches what FloatValue returns for a non-float value.
    ''' </summary>
    Public Function GetFloatValue(ByVal index As Integer, Optional ByVal DefaultValue As Single = -1) As Single

        If (index >= 0 And index <= Me.Count - 1) AndAlso _
            Not Me.Item(index) Is Nothing AndAlso _
            Me.Item(index).ValueType = ParametricParameter.ValueTypes.FloatValue Then

            Return Me.Item(index).FloatValue

        End If

        Return DefaultValue

    End Function

    Public Function GetFloatValue(ByVal ParameterName As String, _
        Optional ByVal DefaultValue As Single = -1) As Single

        ' Each Item(ParameterName) call rescans the list, so up to three scans run per call.
        If Not Me.Item(ParameterName) Is Nothing AndAlso _
            Me.Item(ParameterName).ValueType = ParametricParameter.ValueTypes.FloatValue Then

            Return Me.Item(ParameterName).FloatValue

        End If

        Return DefaultValue

    End Function

    Public Function GetStringValue(ByVal index As Integer, Optional ByVal DefaultValue As String = "") As String

        If (index >= 0 And index <= Me.Count - 1) AndAlso _
            Not Me.Item(index) Is Nothing AndAlso _
            Me.Item(index).ValueType = ParametricParameter.ValueTypes.StringValue Then

            Return Me.Item(index).StringValue

        End If

        Return DefaultValue

    End Function

    Public Function GetStringValue(ByVal ParameterName As String, _
        Optional ByVal DefaultValue As String = "") As String

        If Not Me.Item(ParameterName) Is Nothing AndAlso _
            Me.Item(ParameterName).ValueType = ParametricParameter.ValueTypes.StringValue Then

            Return Me.Item(ParameterName).StringValue

        End If

        Return DefaultValue

    End Function

#End Region

#Region " Public Set Value Functions "

    ''' <summary>
    ''' Out-of-range indexes are ignored. Writing through StringValue also makes the parameter a
    ''' string, so a parameter that held a float then reads as the default from GetFloatValue.
    ''' </summary>
    Public Sub SetValue(ByVal index As Integer, ByVal Value As String)

        If (index >= 0 And index <= Me.Count - 1) AndAlso _
            Not Me.Item(index) Is Nothing Then

            Me.Item(index).StringValue = Value

        End If

    End Sub

    Public Sub SetValue(ByVal index As Integer, ByVal Value As Single)

        If (index >= 0 And index <= Me.Count - 1) AndAlso _
            Not Me.Item(index) Is Nothing Then

            Me.Item(index).FloatValue = Value

        End If

    End Sub

    Public Sub SetValue(ByVal ParameterName As String, ByVal Value As String)

        ' An unknown name gives index -1, which the index overload ignores, so no parameter is
        ' created.
        Call SetValue(Me.IndexOf(ParameterName), Value)

    End Sub

    Public Sub SetValue(ByVal ParameterName As String, ByVal Value As Single)

        Call SetValue(Me.IndexOf(ParameterName), Value)

    End Sub

#End Region

End Class

Public Class ParametricParameter

#Region " Nested Types "

    Public Enum ValueTypes

        Unknown = -1
        StringValue = 0
        FloatValue = 1

    End Enum

#End Region

#Region " Private Variables "

    Private sName As String
    Private oValue As Object
    Private oValueType As ValueTypes

#End Region

#Region " Public Properties "

    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(ByVal value As String)
            sName = value
        End Set
    End Property

    Public Property Value() As Object
        Get
            Return oValue
        End Get
        Set(ByVal value As Object)

            oValue = value

            ' Only exact String and Single are recognised. Assigning a Double such as 2.5, or
            ' Nothing, stores it but marks it Unknown, so FloatValue then returns -1.
            If value Is Nothing Then
                oValueType = ValueTypes.Unknown
            ElseIf value.GetType Is GetType(String) Then
                oValueType = ValueTypes.StringValue
            ElseIf value.GetType Is GetType(Single) Then
                oValueType = ValueTypes.FloatValue
            Else
                oValueType = ValueTypes.Unknown
            End If

        End Set
    End Property

    ''' <summary>
    ''' Changed only by the Value, StringValue and FloatValue setters and by the constructors.
    ''' </summary>
    Public ReadOnly Property ValueType() As ValueTypes
        Get
            Return oValueType
        End Get
    End Property

    Public Property StringValue() As String

        Get
            ' A parameter holding a Single reads as "" here; it is not converted.
            If oValueType = ValueTypes.StringValue Then
                Return CType(oValue, String)
            Else
                Return ""
            End If
        End Get

        Set(ByVal Value As String)
            oValue = Value
            oValueType = ValueTypes.StringValue
        End Set

    End Property

    Public Property FloatValue() As Single

        Get
            ' A non-float value reads as -1, which looks the same as a stored -1 unless ValueType
            ' is checked.
            If oValueType = ValueTypes.FloatValue Then
                Return CType(oValue, Single)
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

#Region " Constructors / Destructors "

    ''' <summary>
    ''' The other constructors chain back here, so the name starts empty and the type Unknown before
    ''' they set their own values.
    ''' </summary>
    Public Sub New()
        sName = ""
        oValue = Nothing
        oValueType = ValueTypes.Unknown
    End Sub

    Public Sub New(ByVal NewName As String)
        Me.New()
        sName = NewName
    End Sub

    ''' <summary>
    ''' Marks the value as a string even when NewValue is Nothing, unlike the Value setter, which
    ''' marks Nothing as Unknown.
    ''' </summary>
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

End Class
