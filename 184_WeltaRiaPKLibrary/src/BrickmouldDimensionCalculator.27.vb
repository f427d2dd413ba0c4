' Keeps the jamb-depth questions of a window's frame group consistent with each other, and
' rewrites interior/exterior wording on frame and colour questions according to swing orientation.
' ManageJambDepth_GetBiggestBaseJamb picks one reference answer from the list returned by
' ManageJambDepth_GetValidBaseJambs. ManageJambDepth_RestrictOverallJambDepth raises or caps the
' custom overall depth question. ManageJambDepth_RestrictExteriorJambExtension derives the
' exterior extension depth from the overall and base depths it is given. All four methods work by
' mutating the Question and Answer objects held by the Window passed in, and the three jamb-depth
' methods swallow any exception they hit.
Imports WeltaRia

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

    ''' <summary>
    ''' Picks one base-jamb answer from the valid depths for this window. It returns Nothing when
    ''' the valid list is empty, when the lookup inside the Try throws, or when an all-PVC sill has
    ''' no 5.5 answer among several candidates, so callers must handle Nothing.
    ''' </summary>
    Private Function ManageJambDepth_GetBiggestBaseJamb(ByVal oW As Window, ByVal overallJambDepth As Single, ByVal minimumExtensionDepth As Single) As Answer
        Dim largestBaseJamb As Answer = Nothing
        Dim isAllPVCSill As Boolean = False

        ' This sill check runs before the Try, so anything thrown by it reaches the caller instead
        ' of being swallowed. The upper-cased backend name must match "ALL PVC SILL" exactly, not
        ' just contain it.
        If (CSSharedFunctions.GetAnswerBackendName(oW, qgFRAME, qFRAME__SILL_TYPE).ToUpper() = "ALL PVC SILL") Then
            isAllPVCSill = True
        End If

        Try
            'on multi-width windows we want access to all valid base jamb depths
            Dim validBaseJambDepths As List(Of Answer) = ManageJambDepth_GetValidBaseJambs(oW, overallJambDepth, minimumExtensionDepth)

            'if there's only one valid depth we don't need to worry what the largest width is
            If validBaseJambDepths.Count = 1 Then
                ' A single candidate is returned as is, even for an all-PVC sill where it is not
                ' 5.5.
                largestBaseJamb = validBaseJambDepths(0)
            Else

                ' Worked example with valid depths 4.5, 5.5 and 6.5: series 21 gives 6.5; any
                ' other series with an all-PVC sill gives 5.5; any other series without it gives
                ' 6.5. If an all-PVC sill list holds no 5.5, nothing matches and the result stays
                ' Nothing.
                For Each baseJambDepth As Answer In validBaseJambDepths
                    Select Case oW.SeriesID
                        ' For series 21 to 24 the sill type is ignored and the strictly larger
                        ' value wins, so among equal depths the first one seen is kept.
                        Case 21, 22, 23, 24 'returns the widest depth
                            If largestBaseJamb Is Nothing OrElse baseJambDepth.FloatValue > largestBaseJamb.FloatValue Then
                                largestBaseJamb = baseJambDepth

                            End If
                        Case Else 'returns the widest depth, or 5.5 for all PVC sills
                            If isAllPVCSill Then
                                ' Only an exact 5.5 is accepted here. If several answers equal
                                ' 5.5, the last one in list order is the one returned.
                                If baseJambDepth.FloatValue = 5.5 Then
                                    largestBaseJamb = baseJambDepth
                                End If
                            Else
                                If largestBaseJamb Is Nothing OrElse baseJambDepth.FloatValue > largestBaseJamb.FloatValue Then
                                    largestBaseJamb = baseJambDepth

                                End If
                            End If

                    End Select
                Next baseJambDepth
            End If
        Catch ex As Exception

        End Try

        ' Nothing reaches here whenever no branch assigned a candidate, including an empty valid
        ' list, which falls into the loop branch and iterates zero times.
        Return largestBaseJamb
    End Function

    ''' <summary>
    ''' Raises a custom overall jamb depth that is too shallow, and caps it for hinged doors
    ''' that extend everything to the exterior. The reference depth picked by the loop is not
    ''' always the largest answer. Several branches take the smallest positive answer or one
    ''' fixed depth. If no answer matches, the active base jamb depth passed in is used as the
    ''' reference instead.
    ''' </summary>
    Private Sub ManageJambDepth_RestrictOverallJambDepth(ByVal oW As Window, ByVal minimumExtensionDepth As Single, ByVal baseJambDepth As Single)
        Try
            'let's ensure our overall extension depth is always at least the minimum extension depth greater than the active base jamb depth
            Dim baseJambDepthQuestion As Question
            ' The loop below scans every answer offered by the base jamb depth question, not its
            ' current answer, to choose the reference depth.
            baseJambDepthQuestion = CSSharedFunctions.GetQuestion(oW, qgFRAME, qFRAME__BASE_JAMB_DEPTH)
            Dim largestActiveJambDepth As Answer = Nothing
            ' Computed once before the loop because only the series 18 complete-door branch reads
            ' it.
            Dim isLumaOldFrame As Boolean = HasLumaOldFrame(oW)
            For Each availableAnswer As Answer In baseJambDepthQuestion.Answers
                ' Zero and negative answers never become the reference.
                If availableAnswer.FloatValue > 0 Then
                    If oW.SeriesName.ToUpper() = "LUMA" OrElse oW.SeriesName.ToUpper() = "2PLUS2" Then
                        ' For complete doors the result depends on answer order. A 7.75 ends the
                        ' scan at once. A 7.5 is remembered and the scan goes on, so answers [3.5,
                        ' 7.5, 7.75] give 7.75. The exception is series 18 with an old frame,
                        ' where the first 7.5 also ends the scan and is kept.
                        If CSSharedFunctions.GetAnswerBackendName(oW, qgFRAME, qFRAME__COMPLETE_DOOR).Contains("COMPLETE DOOR") Then
                            If availableAnswer.FloatValue = 7.5 Then
                                largestActiveJambDepth = availableAnswer
                            ElseIf availableAnswer.FloatValue = 7.75 Then
                                largestActiveJambDepth = availableAnswer
                                Exit For
                            End If

                            If oW.SeriesID = 18 Then
                                If isLumaOldFrame Then
                                    If availableAnswer.FloatValue = 7.5 Then
                                        largestActiveJambDepth = availableAnswer
                                        Exit For
                                    End If
                                Else
                                    If availableAnswer.FloatValue = 7.75 Then
                                        largestActiveJambDepth = availableAnswer
                                        Exit For
                                    End If
                                End If
                            Else

                                If availableAnswer.FloatValue = 7.5 Then
                                    largestActiveJambDepth = availableAnswer
                                End If
                            End If
                        Else
                            ' Without a complete door, Luma takes its first 3.5 answer and 2Plus2
                            ' its first 3.75. If no such answer exists, the reference stays
                            ' Nothing.
                            If oW.SeriesName.ToUpper() = "LUMA" AndAlso availableAnswer.FloatValue = 3.5 Then
                                largestActiveJambDepth = availableAnswer
                                Exit For
                            ElseIf oW.SeriesName.ToUpper() = "2PLUS2" AndAlso availableAnswer.FloatValue = 3.75 Then
                                largestActiveJambDepth = availableAnswer
                                Exit For
                            End If
                        End If
                    ElseIf oW.SeriesName.ToUpper() = "TRANSOM" Then
                        ' Transom frames: a wood material takes the smallest positive answer. Any
                        ' other material, or no material chosen yet, takes the first 4.5625
                        ' answer.
                        Dim transomFrameMaterialQuestion As Question = CSSharedFunctions.GetQuestion(oW, qgFRAME, qFRAME__TRANSOM_FRAME_MATERIAL)
                        If transomFrameMaterialQuestion.CurrentAnswer IsNot Nothing Then
                            If transomFrameMaterialQuestion.CurrentAnswerBackendName.ToUpper().Contains("WOOD") Then
                                'use the smallest answer
                                If largestActiveJambDepth Is Nothing OrElse availableAnswer.FloatValue < largestActiveJambDepth.FloatValue Then
                                    largestActiveJambDepth = availableAnswer
                                End If
                            Else
                                If availableAnswer.FloatValue = 4.5625 Then
                                    largestActiveJambDepth = availableAnswer
                                    Exit For
                                End If
                            End If
                        Else
                            If availableAnswer.FloatValue = 4.5625 Then
                                largestActiveJambDepth = availableAnswer
                                Exit For
                            End If
                        End If
                    Else
                        'use the smallest answer
                        If largestActiveJambDepth Is Nothing OrElse availableAnswer.FloatValue < largestActiveJambDepth.FloatValue Then
                            ' Every other series uses the smallest positive answer, for example
                            ' 2.5 out of [2.5, 4.5, 6.5].
                            largestActiveJambDepth = availableAnswer
                        End If
                    End If
                End If
            Next
            Dim customOverallDepthQuestion As Question = CSSharedFunctions.GetQuestion(oW, qgFRAME, qFRAME__CUSTOM_JAMB_OVERALL_WIDTH)
            ' Falls back to the active base jamb depth passed in when the scan found nothing.
            Dim referenceJambDepth As Single = baseJambDepth
            If largestActiveJambDepth IsNot Nothing Then referenceJambDepth = CSng(largestActiveJambDepth.FloatValue)
            ' A current value of -1 is never raised. Example: a reference of 3.5 with a minimum
            ' extension of 1 lifts a custom depth of 4 up to 4.5, while 4.5 or more is left alone.
            If customOverallDepthQuestion.CurrentFloatValue <> -1 AndAlso customOverallDepthQuestion.CurrentFloatValue < referenceJambDepth + minimumExtensionDepth Then
                customOverallDepthQuestion.CurrentFloatValue = referenceJambDepth + minimumExtensionDepth
            ElseIf CSSharedFunctions.IsThisAHingeDoor(oW) Then
                If customOverallDepthQuestion.CurrentFloatValue > baseJambDepth + 5 Then
                    If CSSharedFunctions.GetAnswerBackendName(oW, qgFRAME, qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_WIDTH) = "EXTEND ALL TO THE EXTERIOR" Then

                        customOverallDepthQuestion.CurrentFloatValue = baseJambDepth + 5
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets the exterior jamb extension depth question from the overall and base depths supplied by
    ''' the caller. It then locks or unlocks that question depending on whether the extension goes
    ''' fully to the exterior, is partial, or is none.
    ''' </summary>
    Private Sub ManageJambDepth_RestrictExteriorJambExtension(ByVal oW As Window, ByVal overallJambDepth As Single, ByVal baseJambDepth As Single)
        Try
            Dim exteriorJambExtensionDepthQuestion As Question = CSSharedFunctions.GetQuestion(oW, qgFRAME, qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_DEPTH)
            ' Some configurations have no extension depth question, and then there is nothing to
            ' adjust.
            If exteriorJambExtensionDepthQuestion Is Nothing Then Return

            If CSSharedFunctions.GetAnswerBackendName(oW, qgFRAME, qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_WIDTH) = "EXTEND ALL TO THE EXTERIOR" Then
                ' A full exterior extension is the whole gap between overall and base depth, for
                ' example 8 - 4.5 = 3.5. The question is shown but locked so the user cannot
                ' change it.
                exteriorJambExtensionDepthQuestion.CurrentFloatValue = overallJambDepth - baseJambDepth
                exteriorJambExtensionDepthQuestion.Visible = True
                exteriorJambExtensionDepthQuestion.Locked = True
            Else
                'either a partial extension depth is entered, or there is no extension
                If CSSharedFunctions.GetAnswerFloatValue(oW, qgFRAME, qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_DEPTH) > 0 Then
                    exteriorJambExtensionDepthQuestion.Locked = False
                    'restrict extension to 5 for hinged doors only
                    If CSSharedFunctions.IsThisAHingeDoor(oW) AndAlso exteriorJambExtensionDepthQuestion.CurrentFloatValue > 5 Then
                        exteriorJambExtensionDepthQuestion.CurrentFloatValue = 5
                    End If
                Else
                    'no extension selected, so reset the depth
                    If CSSharedFunctions.GetAnswerBackendName(oW, qgFRAME, qFRAME__CUSTOM_EXTERIOR_JAMB_EXTENSION_WIDTH).Contains("NONE") Then
                        exteriorJambExtensionDepthQuestion.CurrentFloatValue = 0
                        exteriorJambExtensionDepthQuestion.Visible = True
                        exteriorJambExtensionDepthQuestion.Locked = True
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rewrites interior/exterior wording on frame and colour questions and their answers in both
    ''' English and French. For an outswing unit the words are swapped. For any other orientation,
    ''' or no orientation chosen, nothing is done unless an answer exists, and then the wording is
    ''' swapped back. Unlike the jamb-depth methods, it has no exception handling.
    ''' </summary>
    Private Sub OutswingExtensionRenaming(ByVal oW As Window)
        Dim unitgroup As QuestionGroup = oW.QuestionGroups(qgUNITTYPE)
        Dim vendorPart As String = ""
        Dim framegroup As QuestionGroup = oW.QuestionGroups(qgFRAME)
        Dim colorgroup As QuestionGroup = oW.QuestionGroups(qgCOLORFINISH)


        ' With no swing orientation question or no answer to it, the method leaves every question
        ' untouched.
        If unitgroup.Questions(qSWINGORIENTATION) IsNot Nothing AndAlso unitgroup.Questions(qSWINGORIENTATION).CurrentAnswer IsNot Nothing Then
            ' Each question is rewritten in one direction chosen from its backend name, which is
            ' never changed. A second outswing pass therefore finds nothing left to replace, and
            ' the non-outswing pass below reverses the change. Example: an "Interior Extension"
            ' display name becomes "Exterior Extension" here and returns to "Interior Extension"
            ' there.
            If unitgroup.Questions(qSWINGORIENTATION).CurrentAnswer.BackendName.ToUpper().Contains("OUTSWING") Then
                For Each q As Question In framegroup.Questions
                    If q IsNot Nothing Then
                        ' Replace is case sensitive, so only the capitalised forms "Interior",
                        ' "Exterior", "Intérieur" and "Extérieur" are swapped. A backend name
                        ' containing both words is handled by whichever check comes first.
                        If q.BackendName.ToUpper.Contains("INTERIOR") Then
                            q.DisplayName = q.DisplayName.Replace("Interior", "Exterior")
                            q.DisplayName = q.DisplayName.Replace("Intérieur", "Extérieur")
                        ElseIf q.BackendName.ToUpper.Contains("EXTERIOR") Then
                            q.DisplayName = q.DisplayName.Replace("Exterior", "Interior")
                            q.DisplayName = q.DisplayName.Replace("Extérieur", "Intérieur")
                        ElseIf q.BackendName = "Wood Extension Type" Then
                            q.DisplayName = q.DisplayName.Replace("Exterior", "Interior")
                            q.DisplayName = q.DisplayName.Replace("Extérieur", "Intérieur")
                        End If

                        ' Answers are rewritten in both DisplayName and StringValue under the same
                        ' rule as their question.
                        For Each ans As Answer In q.Answers
                            If ans IsNot Nothing Then
                                If q.BackendName.ToUpper.Contains("INTERIOR") Then
                                    ans.DisplayName = ans.DisplayName.Replace("Interior", "Exterior")
                                    ans.DisplayName = ans.DisplayName.Replace("Intérieur", "Extérieur")
                                    ans.StringValue = ans.StringValue.Replace("Interior", "Exterior")
                                    ans.StringValue = ans.StringValue.Replace("Intérieur", "Extérieur")
                                ElseIf q.BackendName.ToUpper.Contains("EXTERIOR") Then
                                    ans.DisplayName = ans.DisplayName.Replace("Exterior", "Interior")
                                    ans.DisplayName = ans.DisplayName.Replace("Extérieur", "Intérieur")
                                    ans.StringValue = ans.StringValue.Replace("Exterior", "Interior")
                                    ans.StringValue = ans.StringValue.Replace("Extérieur", "Intérieur")
                                ElseIf q.BackendName = "Wood Extension Type" Then
                                    ans.DisplayName = ans.DisplayName.Replace("Exterior", "Interior")
                                    ans.DisplayName = ans.DisplayName.Replace("Extérieur", "Intérieur")
                                    ans.StringValue = ans.StringValue.Replace("Exterior", "Interior")
                                    ans.StringValue = ans.StringValue.Replace("Extérieur", "Intérieur")
                                End If
                            End If
                        Next

                        ' Refreshes the question's stored string from its rewritten current
                        ' answer, otherwise the selected value would still show the old wording.
                        If q.CurrentAnswer IsNot Nothing Then
                            q.CurrentStringValue = q.CurrentAnswer.StringValue
                        End If
                    End If
                Next
                ' Colour questions describing both sides, or the "PAINT COLOR" question, keep
                ' their own label. The qCOLORFINISH__PAINT question is handled per answer, and
                ' only answers naming one side are swapped.
                If colorgroup IsNot Nothing Then
                    For Each q As Question In colorgroup.Questions
                        If q.BackendName.ToUpper.Contains("EXTERIOR AND INTERIOR") OrElse q.BackendName.ToUpper.Contains("EXTÉRIEUR ET INTÉRIEUR") OrElse q.BackendName = "PAINT COLOR" Then
                        ElseIf q.BackendName.ToUpper.Contains("INTERIOR") Then
                            q.DisplayName = q.DisplayName.Replace("Interior", "Exterior")
                            q.DisplayName = q.DisplayName.Replace("Intérieur", "Extérieur")
                        ElseIf q.BackendName.ToUpper.Contains("EXTERIOR") Then
                            q.DisplayName = q.DisplayName.Replace("Exterior", "Interior")
                            q.DisplayName = q.DisplayName.Replace("Extérieur", "Intérieur")
                        End If

                        For Each ans As Answer In q.Answers
                            If ans IsNot Nothing Then
                                If q.BackendName.ToUpper.Contains("EXTERIOR AND INTERIOR") OrElse q.BackendName.ToUpper.Contains("EXTÉRIEUR ET INTÉRIEUR") OrElse q.BackendName = "PAINT COLOR" Then
                                    'Skip Interior/Exterior
                                ElseIf q.BackendName.ToUpper.Contains("INTERIOR") Then
                                    ans.DisplayName = ans.DisplayName.Replace("Interior", "Exterior")
                                    ans.DisplayName = ans.DisplayName.Replace("Intérieur", "Extérieur")
                                    ans.StringValue = ans.StringValue.Replace("Interior", "Exterior")
                                    ans.StringValue = ans.StringValue.Replace("Intérieur", "Extérieur")
                                ElseIf q.BackendName.ToUpper.Contains("EXTERIOR") Then
                                    ans.DisplayName = ans.DisplayName.Replace("Exterior", "Interior")
                                    ans.DisplayName = ans.DisplayName.Replace("Extérieur", "Intérieur")
                                    ans.StringValue = ans.StringValue.Replace("Exterior", "Interior")
                                    ans.StringValue = ans.StringValue.Replace("Extérieur", "Intérieur")
                                ElseIf q.BackendName = qCOLORFINISH__PAINT AndAlso Not ans.BackendName.ToUpper().Contains("AND") Then
                                    If ans.BackendName.ToUpper().Contains("INTERIOR") Then
                                        ans.DisplayName = ans.DisplayName.Replace("Interior", "Exterior")
                                        ans.DisplayName = ans.DisplayName.Replace("Intérieur", "Extérieur")
                                        ans.StringValue = ans.StringValue.Replace("Interior", "Exterior")
                                        ans.StringValue = ans.StringValue.Replace("Intérieur", "Extérieur")
                                    ElseIf ans.BackendName.ToUpper().Contains("EXTERIOR") Then
                                        ans.DisplayName = ans.DisplayName.Replace("Exterior", "Interior")
                                        ans.DisplayName = ans.DisplayName.Replace("Extérieur", "Intérieur")
                                        ans.StringValue = ans.StringValue.Replace("Exterior", "Interior")
                                        ans.StringValue = ans.StringValue.Replace("Extérieur", "Intérieur")
                                    End If
                                End If
                            End If
                        Next

                        If q.CurrentAnswer IsNot Nothing Then
                            q.CurrentStringValue = q.CurrentAnswer.StringValue
                        End If
                    Next

                End If

            Else
                ' Non-outswing pass: every rewrite of the outswing pass is applied in the opposite
                ' direction, restoring the original wording. Text that already reads correctly is
                ' left as it is.
                For Each q As Question In framegroup.Questions
                    If q IsNot Nothing Then
                        If q.BackendName.ToUpper.Contains("EXTERIOR") Then
                            q.DisplayName = q.DisplayName.Replace("Interior", "Exterior")
                            q.DisplayName = q.DisplayName.Replace("Intérieur", "Extérieur")
                        ElseIf q.BackendName.ToUpper.Contains("INTERIOR") Then
                            q.DisplayName = q.DisplayName.Replace("Exterior", "Interior")
                            q.DisplayName = q.DisplayName.Replace("Extérieur", "Intérieur")
                        ElseIf q.BackendName = "Wood Extension Type" Then
                            q.DisplayName = q.DisplayName.Replace("Interior", "Exterior")
                            q.DisplayName = q.DisplayName.Replace("Intérieur", "Extérieur")
                        End If

                        For Each ans As Answer In q.Answers
                            If ans IsNot Nothing Then

                                If q.BackendName.ToUpper.Contains("EXTERIOR") Then
                                    ' Answers whose backend name is exactly "None" keep their text
                                    ' on exterior questions in this direction.
                                    If ans.BackendName = "None" Then
                                        'Skip
                                    Else
                                        ans.DisplayName = ans.DisplayName.Replace("Interior", "Exterior")
                                        ans.DisplayName = ans.DisplayName.Replace("Intérieur", "Extérieur")
                                        ans.StringValue = ans.StringValue.Replace("Interior", "Exterior")
                                        ans.StringValue = ans.StringValue.Replace("Intérieur", "Extérieur")
                                    End If
                                ElseIf q.BackendName.ToUpper.Contains("INTERIOR") Then
                                    ans.DisplayName = ans.DisplayName.Replace("Exterior", "Interior")
                                    ans.DisplayName = ans.DisplayName.Replace("Extérieur", "Intérieur")
                                    ans.StringValue = ans.StringValue.Replace("Exterior", "Interior")
                                    ans.StringValue = ans.StringValue.Replace("Extérieur", "Intérieur")
                                ElseIf q.BackendName = "Wood Extension Type" Then
                                    ans.DisplayName = ans.DisplayName.Replace("Interior", "Exterior")
                                    ans.DisplayName = ans.DisplayName.Replace("Intérieur", "Extérieur")
                                    ans.StringValue = ans.StringValue.Replace("Interior", "Exterior")
                                    ans.StringValue = ans.StringValue.Replace("Intérieur", "Extérieur")
                                End If
                            End If
                        Next

                        ' As in the outswing pass, the current string is refreshed after its
                        ' answer's text may have changed.
                        If q.CurrentAnswer IsNot Nothing Then
                            q.CurrentStringValue = q.CurrentAnswer.StringValue
                        End If
                    End If
                Next
                ' Mirrors the colour handling above with the direction reversed. Questions for
                ' both sides and the "PAINT COLOR" question still keep their labels.
                If colorgroup IsNot Nothing Then
                    For Each q As Question In colorgroup.Questions
                        If q.BackendName.ToUpper.Contains("EXTERIOR AND INTERIOR") OrElse q.BackendName.ToUpper.Contains("EXTÉRIEUR ET INTÉRIEUR") OrElse q.BackendName = "PAINT COLOR" Then
                        ElseIf q.BackendName.ToUpper.Contains("EXTERIOR") Then
                            q.DisplayName = q.DisplayName.Replace("Interior", "Exterior")
                            q.DisplayName = q.DisplayName.Replace("Intérieur", "Extérieur")
                        ElseIf q.BackendName.ToUpper.Contains("INTERIOR") Then
                            q.DisplayName = q.DisplayName.Replace("Exterior", "Interior")
                            q.DisplayName = q.DisplayName.Replace("Extérieur", "Intérieur")
                        End If

                        For Each ans As Answer In q.Answers
                            If ans IsNot Nothing Then
                                If q.BackendName.ToUpper.Contains("EXTERIOR AND INTERIOR") OrElse q.BackendName.ToUpper.Contains("EXTÉRIEUR ET INTÉRIEUR") OrElse q.BackendName = "PAINT COLOR" Then
                                    'Skip Interior/Exterior
                                ElseIf q.BackendName.ToUpper.Contains("EXTERIOR") Then
                                    ans.DisplayName = ans.DisplayName.Replace("Interior", "Exterior")
                                    ans.DisplayName = ans.DisplayName.Replace("Intérieur", "Extérieur")
                                    ans.StringValue = ans.StringValue.Replace("Interior", "Exterior")
                                    ans.StringValue = ans.StringValue.Replace("Intérieur", "Extérieur")
                                ElseIf q.BackendName.ToUpper.Contains("INTERIOR") Then
                                    ans.DisplayName = ans.DisplayName.Replace("Exterior", "Interior")
                                    ans.DisplayName = ans.DisplayName.Replace("Extérieur", "Intérieur")
                                    ans.StringValue = ans.StringValue.Replace("Exterior", "Interior")
                                    ans.StringValue = ans.StringValue.Replace("Extérieur", "Intérieur")
                                ElseIf q.BackendName = qCOLORFINISH__PAINT AndAlso Not ans.BackendName.ToUpper().Contains("AND") Then
                                    If ans.BackendName.ToUpper().Contains("EXTERIOR") Then
                                        ans.DisplayName = ans.DisplayName.Replace("Interior", "Exterior")
                                        ans.DisplayName = ans.DisplayName.Replace("Intérieur", "Extérieur")
                                        ans.StringValue = ans.StringValue.Replace("Interior", "Exterior")
                                        ans.StringValue = ans.StringValue.Replace("Intérieur", "Extérieur")
                                    ElseIf ans.BackendName.ToUpper().Contains("INTERIOR") Then
                                        ans.DisplayName = ans.DisplayName.Replace("Exterior", "Interior")
                                        ans.DisplayName = ans.DisplayName.Replace("Extérieur", "Intérieur")
                                        ans.StringValue = ans.StringValue.Replace("Exterior", "Interior")
                                        ans.StringValue = ans.StringValue.Replace("Extérieur", "Intérieur")
                                    End If
                                End If
                            End If
                        Next

                        ' Keeps the displayed selection in step with the restored answer text.
                        If q.CurrentAnswer IsNot Nothing Then
                            q.CurrentStringValue = q.CurrentAnswer.StringValue
                        End If
                    Next

                End If

            End If
        End If
    End Sub

End Class
