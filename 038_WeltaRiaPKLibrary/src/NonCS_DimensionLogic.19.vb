' Sets which answers of a windowset's "Split Dimension" are offered, and how tip-to-tip dimensions
' are shown and named. SplitDimensionLogic hides every answer when the "TipToTip Measurement Type"
' answer is "Call Size". Otherwise it keeps answers whose backend name contains "Custom" and keeps
' other non-blank answers only when their dash-separated fractions match the window count and add
' up to 1. It then validates the current answer and may hide the whole dimension. The private
' helpers show and lock display-only tip-to-tip dimensions and rename tip-to-tip dimensions with
' an identifier string.
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.Framework.DimensionEntity
Imports WeltaRia
Imports WeltaRia.PKLibrary.SharedLibrary

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary
    Public Sub SplitDimensionLogic(ByVal Sourcewindowset As AWindowset)
        If Not Sourcewindowset Is Nothing Then
            If Not Sourcewindowset.Dimensions("Split Dimension") Is Nothing Then

                Dim MyDim As Dimension = Sourcewindowset.Dimensions("Split Dimension")
                Dim measureDim As Dimension = Sourcewindowset.Dimensions("TipToTip Measurement Type")
                Dim CallSizeSelected As Boolean = False
                ' CallSizeSelected stays False when the measurement dimension is missing or has no
                ' current answer, so the fraction rules below apply.
                If measureDim IsNot Nothing AndAlso measureDim.CurrentAnswer Is Nothing = False Then
                    Dim SelectanswerBackendName As String = measureDim.CurrentAnswer.BackendName
                    If SelectanswerBackendName = "Call Size" Then
                        CallSizeSelected = True
                    End If
                End If

                ' The branch order matters: Call Size hides even Custom and blank answers. A blank
                ' answer whose name lacks "Custom" matches no branch and keeps its earlier
                ' visibility.
                For Each myAnswer As Answer In MyDim.Answers
                    If CallSizeSelected Then
                        myAnswer.Visible = False
                    ElseIf myAnswer.BackendName.Contains("Custom") Then
                        myAnswer.Visible = True
                    ElseIf Not myAnswer.BackendName.Contains("Custom") AndAlso Not myAnswer.IsBlankAnswer Then
                        ' Example: "1/2 - 1/2" becomes "1/2-1/2" and splits into two parts, so it
                        ' stays visible only in a windowset with exactly two windows.
                        Dim answers As String() = Split(myAnswer.BackendName.Replace(" ", ""), "-")
                        If answers.Length <> Sourcewindowset.Windows.Count Then
                            myAnswer.Visible = False
                        Else
                            myAnswer.Visible = True
                        End If
                        ' The fractions are summed for every non-blank answer, even one already
                        ' hidden by the count check.
                        Dim total As Single = 0
                        For Each num As String In answers
                            num = num.Replace(" ", "")
                            Dim value As Single = ZALDETIA.CommonLibrary.GeneralMath.ConvertFractionToDecimal(num)
                            total = total + value
                        Next
                        ' This check can only hide an answer, never show it again. A count
                        ' mismatch therefore always hides, and so does a total that is not 1 after
                        ' rounding with a 0.0078125 increment.
                        If ZALDETIA.CommonLibrary.GeneralMath.Round(total, 0.0078125F, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest) <> 1 Then
                            myAnswer.Visible = False
                        End If
                    End If
                Next

                ' The count is read after the loop so that it reflects the visibility just set.
                Dim count As Integer = MyDim.Answers.VisibleAnswerCount
                ' This only turns the dimension on; it is turned off in the Else branch below when
                ' no answer is visible.
                If count > 0 Then
                    MyDim.Visible = True
                End If
                If MyDim.Answers IsNot Nothing AndAlso count > 0 Then
                    ' Validation runs before the Custom-99 check, so that check sees the current
                    ' answer as left by validation.
                    SharedLibrary.QnAHelpers.ValidateCurrentAnswerShared(MyDim, SharedLibrary.IsNomenclatureBrand(Me))
                    ' if there are 1 or 2 answers and the custom answer 99 is the current visible answer:
                    '    - make the containing dimension invisible if every visible answer is blank or the custom answer 99
                    If count <= 2 Then
                        If Not MyDim.CurrentAnswer Is Nothing AndAlso MyDim.CurrentAnswerBackendName = "Custom-99" AndAlso MyDim.CurrentAnswer.Visible Then
                            ' Despite its name, this counts the visible answers that are blank or
                            ' "Custom-99". When it reaches count, every visible answer is one of
                            ' those. Example: count 2 with a blank answer and Custom-99 gives 2,
                            ' and the dimension is hidden; Custom-99 with "1/2-1/2" gives 1, and
                            ' it stays visible.
                            Dim atLeastOneAnswerIsVisible As Integer = 0

                            For Each myAnswer As Answer In MyDim.Answers
                                If myAnswer.Visible = True Then
                                    If myAnswer.IsBlankAnswer() Or (myAnswer.BackendName = "Custom-99") Then
                                        atLeastOneAnswerIsVisible += 1

                                        If atLeastOneAnswerIsVisible = count Then
                                            MyDim.Visible = False
                                            Exit For ' no need to continue to see if other answers are visible and have values in them.
                                        End If
                                    End If
                                End If
                            Next

                        End If
                    End If
                Else
                    ' No visible answers: the whole dimension is hidden.
                    MyDim.Visible = False
                End If
            End If
        End If
    End Sub

    Private Sub ShowReadOnlyTipToTipDimensionsForAvailableMeasurementTypes(ByVal tipToTipType As TipToTipTypes, ByVal dimensions As DimensionList, ByVal showTipToTipShortSide As Boolean)
        ' For each listed type other than the current one, finds the inside and outside
        ' display-only dimensions, and the short side one when asked, then makes each found one
        ' visible and locked. Missing dimensions are skipped.
        Dim availableTypes As IList(Of TipToTipTypes) = GetTipToTipTypesForDisplayOnly(dimensions)
        For Each availableType As TipToTipTypes In availableTypes
            Select Case availableType
                Case TipToTipTypes.NA, TipToTipTypes.Unique
                    ' Ignore these two situations because there is a readonly measured dimension.
                Case Else
                    ' The current type is skipped, so only the other types get read-only
                    ' dimensions.
                    If availableType <> tipToTipType Then
                        Dim dim2 As Dimension = QnAHelpers.FindTipToTipDisplayOnlyDimension(dimensions, availableType, MeasurementTypes.Inside)
                        If dim2 IsNot Nothing Then
                            dim2.Visible = True
                            dim2.Locked = True
                        End If
                        dim2 = QnAHelpers.FindTipToTipDisplayOnlyDimension(dimensions, availableType, MeasurementTypes.Outside)
                        If dim2 IsNot Nothing Then
                            dim2.Visible = True
                            dim2.Locked = True
                        End If
                        If showTipToTipShortSide Then
                            dim2 = QnAHelpers.FindTipToTipDisplayOnlyDimension(dimensions, availableType, MeasurementTypes.ShortSide)
                            If dim2 IsNot Nothing Then
                                dim2.Visible = True
                                dim2.Locked = True
                            End If
                        End If
                    End If
            End Select
        Next
    End Sub

    Private Sub UpdateTipToTipDimensionDisplayNames(ByVal eTipToTipType As TipToTipTypes, ByVal Dimensions As DimensionList, ByVal oWFSettings As DimensionWorkflowSettingsTS)
        ' When the identifier is null or empty, no display names change.
        Dim tipToTipIdentifierString As String = GetTipToTipIdentifierString(eTipToTipType, True, oWFSettings)

        If String.IsNullOrEmpty(tipToTipIdentifierString) = False Then
            For Each Dim1 As Dimension In Dimensions
                ' The empty Case groups fall through to the rename below. Any other backend name
                ' is skipped by Continue For.
                Select Case Dim1.BackendName
                    Case "TipToTip Width", "TipToTip Height", "TipToTip Short Side", "TipToTip Head Length", "TipToTip Radius", "TipToTip Minor Radius", "TipToTip Major Radius"
                    Case "Desired TipToTip Width", "Desired TipToTip Height"
                    Case "TipToTip Side 1 Width", "TipToTip Side 2 Width"
                    Case Else
                        Continue For
                End Select

                Dim1.DisplayName = QnAHelpers.FormatTipToTipDimensionName(Dim1.BackendName, tipToTipIdentifierString, False)
            Next
        End If
    End Sub

    Private Function GetTipToTipIdentifierString(ByVal eTipToTipType As TipToTipTypes, ByVal dimensionWorkFlowLogic As Boolean, ByVal wfSettings As DimensionWorkflowSettingsTS) As String
        ' The shared helper gives the default identifier. The rest can only replace it, and
        ' wfSettings is read only when dimensionWorkFlowLogic is True.
        Dim tipToTipIdentifierString As String = QnAHelpers.GetTipToTipIdentifierString(eTipToTipType)

        ' Here are exceptions to the above logic... some people want to call the head opening a finished opening vs rough opening. It is the same tip to tip dimension.
        ' This decision could be made in the QnAHelper Function GetTipToTipIdentifierString but to minimize the possible effects of this change, here is the code to implement.
        If dimensionWorkFlowLogic Then
            ' Only the Repair workflow with the Head type and RoughOpeningIsFinishedOpening set
            ' changes the result; every other combination returns the helper's string unchanged.
            Select Case wfSettings.CurrentWorkFlow
                Case DimensionWorkflowSettingsTS.WorkflowTypes.Repair
                    Select Case eTipToTipType
                        Case TipToTipTypes.Head
                            If wfSettings.RoughOpeningIsFinishedOpening Then
                                ' Change [Head] to [Finished Opening] in the Dimension Name.
                                tipToTipIdentifierString = "Finished Opening"
                            End If
                    End Select

            End Select
        End If

        Return tipToTipIdentifierString
    End Function


End Class
