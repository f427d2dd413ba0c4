Partial Public Class GeneratedScript_WindowQuestionFiltering

    ''' <summary>
    ''' The generated rules' check of what they rely on (that the window they are handed is the one their window info
    ''' holds): a false condition stops the rule with the standard PK error of that message. Declared nowhere in the first
    ''' commit: written from those callers.
    ''' </summary>
    Private Shared Sub Assert(ByVal condition As Boolean, ByVal message As String)
        If Not condition Then Throw SharedLibrary.GenerateStandardPKError(message)
    End Sub

    ''' <summary>
    ''' The generated question lookups' test of a group, question or window they may not have found (the window info's
    ''' InitQuestions): True when there is none.
    ''' </summary>
    Private Shared Function IsNull(ByVal value As Object) As Boolean
        Return value Is Nothing
    End Function

End Class
