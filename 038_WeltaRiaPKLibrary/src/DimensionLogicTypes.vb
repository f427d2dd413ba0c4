''' <summary>
''' SharedLibrary.DesiredSizeToleranceValidation's results as NonCS_DimensionLogic compares them: -1 too small, 0 within
''' the tolerance, 1 too large.
''' </summary>
Public Enum eDesiredSizeValidationResults
    TooSmall = -1
    WithinTolerance = 0
    TooLarge = 1
End Enum

''' <summary>
''' The answers of the Detail Definition dimension that NonCS_DimensionLogic names.
''' </summary>
Public NotInheritable Class ExtendedDetailDefinitionTypes
    ''' <summary>The answer a shape that supports no detail definition takes; never offered while the dimension shows.</summary>
    Public Shared ReadOnly NotSupported As New ExtendedDetailDefinitionTypes("Not Supported")

    Public ReadOnly AnswerName As String

    Private Sub New(ByVal answerName As String)
        Me.AnswerName = answerName
    End Sub
End Class
