''' <summary>
''' Function definition that names one of a fixed set of standard functions and keeps a positional
''' parameter list. Reading Value dispatches on the name and calls a QnAHelpers routine with the
''' parameters cast by position. Every constructor chains back to the parameterless one, so the type
''' is set to StandardFunction before the name and parameters are assigned. The two
''' Get...CurrentAnswerName cases return the helper's result; every other name, including the two
''' visibility setters, returns Nothing.
''' </summary>
Public Class StandardFunctionDefinition
    Inherits AFunctionDefinition


    ''' <summary>
    ''' Lists all available standard functions.
    ''' </summary>
    Public Enum StandardFunctionNames
        NotSpecified
        GetSeriesName
        GetProductTypeName
        GetShapeName
        GetDimensionCurrentAnswerName
        GetQuestionCurrentAnswerName
        SetQuestionVisibility
        SetAnswerVisibility
    End Enum

    Private oFunctionName As StandardFunctionNames = StandardFunctionNames.NotSpecified
    ''' <summary>
    ''' Starts as an empty list, so reading Value for a function that needs parameters fails by
    ''' index until a list is supplied.
    ''' </summary>
    Private oFunctionParameters As New List(Of Object)

    Public Overrides ReadOnly Property Value() As Object
        Get
            ' Parameters are read strictly by index. Too few entries throw
            ' ArgumentOutOfRangeException, and an entry that cannot be converted throws
            ' InvalidCastException. For example, GetQuestionCurrentAnswerName needs four entries
            ' (a window, two strings and a NameTypes value), while GetDimensionCurrentAnswerName
            ' needs three (a window, one string and NameTypes).
            Select Case FunctionName
                Case StandardFunctionNames.GetQuestionCurrentAnswerName
                    Return SharedLibrary.QnAHelpers.GetCurrentAnswersName(DirectCast(FunctionParameters(0), AWindow) _
                                                                      , CStr(FunctionParameters(1)), CStr(FunctionParameters(2)), CType(FunctionParameters(3), SharedLibrary.NameTypes))
                Case StandardFunctionNames.GetDimensionCurrentAnswerName
                    Return SharedLibrary.QnAHelpers.GetCurrentAnswersName(DirectCast(FunctionParameters(0), AWindow) _
                                                                         , CStr(FunctionParameters(1)), CType(FunctionParameters(2), SharedLibrary.NameTypes) _
                                                                         )
                ' The visibility cases work only by side effect and fall through to the final
                ' Return Nothing. SetAnswerVisibility needs five entries, one more string than
                ' SetQuestionVisibility.
                Case StandardFunctionNames.SetQuestionVisibility
                    SharedLibrary.QnAHelpers.SetVisibility(DirectCast(FunctionParameters(0), AWindow), CStr(FunctionParameters(1)), CStr(FunctionParameters(2)), CBool(FunctionParameters(3)))
                Case StandardFunctionNames.SetAnswerVisibility
                    SharedLibrary.QnAHelpers.SetVisibility(DirectCast(FunctionParameters(0), AWindow), CStr(FunctionParameters(1)), CStr(FunctionParameters(2)), CStr(FunctionParameters(3)), CBool(FunctionParameters(4)))
            End Select
            Return Nothing

        End Get
    End Property

    Public Property FunctionParameters() As List(Of Object)
        Get
            Return oFunctionParameters
        End Get
        Set(ByVal value As List(Of Object))
            Me.oFunctionParameters = value
            Me.OnPropertyChanged("FunctionParameters")
        End Set
    End Property
    Public Sub New()
        MyBase.New()
        SetType(FunctionDefinitionTypes.StandardFunction)
    End Sub
    Public Sub New(ByVal NewFunctionName As StandardFunctionNames)
        Me.New()
        Me.FunctionName = NewFunctionName
    End Sub
    Public Sub New(ByVal NewFunctionName As StandardFunctionNames, ByVal NewFunctionParameters As List(Of Object))
        Me.New(NewFunctionName)
        Me.FunctionParameters = NewFunctionParameters
    End Sub
    Public Sub New(ByVal NewFunctionName As StandardFunctionNames, ByVal ParamArray NewFunctionParameters() As Object)
        ' The ParamArray values are copied into a new list, so later changes to the caller's array
        ' do not reach FunctionParameters.
        Me.New(NewFunctionName, New List(Of Object)(NewFunctionParameters))
    End Sub
    Public Property FunctionName() As StandardFunctionNames
        Get
            Return oFunctionName
        End Get
        Set(ByVal value As StandardFunctionNames)
            oFunctionName = value
            OnPropertyChanged("FunctionName")
        End Set
    End Property
End Class
