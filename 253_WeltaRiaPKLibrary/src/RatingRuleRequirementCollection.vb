' Merges rating rule requirements into this list, skipping any whose question group, question,
' answer and requirement group ID all match an entry already present. Each incoming item is
' checked by a linear scan of the list, so an item appended earlier in the same call also blocks a
' later duplicate in the incoming list.
Imports System.collections.generic

Public Class RatingRuleRequirementCollection
    Inherits List(Of RatingRuleRequirement)

    ''' <summary> 
    ''' Add new requirements to existing list, 
    ''' but don't add duplicate QuestionGroup/QuestionName/AnswerName 
    ''' combinations 
    ''' </summary>
    ''' <param name="RequirementList"></param>
    ''' <remarks></remarks>
    Public Sub AddRequirements(ByVal RequirementList As RatingRuleRequirementCollection)
        For Each req As RatingRuleRequirement In RequirementList
            ' Don't add duplicates
            Dim AlreadyAdded As Boolean = True


            For Each oneReq As RatingRuleRequirement In Me
                If (req.QuestionGroupName = oneReq.QuestionGroupName AndAlso
                    req.QuestionName = oneReq.QuestionName AndAlso
                    req.AnswerName = oneReq.AnswerName AndAlso
                    req.RatingRequirementGroupID = oneReq.RatingRequirementGroupID) Then
                    AlreadyAdded = False
                    Exit For

                End If

            Next
            ' AlreadyAdded is still True only when the scan found no match, so True here means the
            ' item is new.
            If (AlreadyAdded = True) Then
                Add(req)
            End If
        Next

    End Sub


End Class
