Imports ZALDETIA.CommonLibrary
Imports WeltaRia.Interface

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

    ''' <summary>
    ''' Width bands are tested top to bottom and the first match wins, so each threshold must
    ''' stay above the one before it. Within a band, height picks the result: under 60, under
    ''' 84, else. For example, width 34 and height 50 fall in the "&lt; 35.625" band and the
    ''' "&lt; 60" row, giving 17.5625.
    ''' </summary>
    Private Function GetShortSidefromWidth(ByVal windowset As AWindowset) As Single

        Select Case windowset.Width
            Case Is < 29.625
                Select Case windowset.Height
                    Case Is < 60
                        Return 23.4375
                    Case Is < 84
                        Return 35.4375
                    Case Else
                        Return 59.4375
                End Select
            Case Is < 31.625
                Select Case windowset.Height
                    Case Is < 60
                        Return 22.125
                    Case Is < 84
                        Return 34.125
                    Case Else
                        Return 58.125
                End Select
            Case Is < 33.625
                Select Case windowset.Height
                    Case Is < 60
                        Return 18.1875
                    Case Is < 84
                        Return 30.1875
                    Case Else
                        Return 54.1875
                End Select
            Case Is < 35.625
                Select Case windowset.Height
                    Case Is < 60
                        Return 17.5625
                    Case Is < 84
                        Return 29.5625
                    Case Else
                        Return 53.5625
                End Select
            Case Is < 37.625
                Select Case windowset.Height
                    Case Is < 60
                        Return 16.9375
                    Case Is < 84
                        Return 28.9375
                    Case Else
                        Return 52.9375
                End Select
            Case Is < 41.625
                Select Case windowset.Height
                    Case Is < 60
                        Return 13.0
                    Case Is < 84
                        Return 25.0
                    Case Else
                        Return 49.0
                End Select
            ' From here down, bands have only two height rows, so heights under 60 get the "<
            ' 84" result.
            Case Is < 43.3125
                Select Case windowset.Height
                    Case Is < 60
                        Return 11.75
                    Case Is < 84
                        Return 23.75
                    Case Else
                        Return 47.75
                End Select
            Case Is < 45.3125
                Select Case windowset.Height
                    Case Is < 84
                        Return 19.875
                    Case Else
                        Return 43.875
                End Select

            Case Is < 47.3125
                Select Case windowset.Height
                    Case Is < 84
                        Return 19.125
                    Case Else
                        Return 43.125
                End Select
            Case Is < 51.3125
                Select Case windowset.Height
                    Case Is < 84
                        Return 18.625
                    Case Else
                        Return 42.625
                End Select
            ' Widths of 51.3125 and above all land here.
            Case Else
                Select Case windowset.Height
                    Case Is < 84
                        Return 14.0625
                    Case Else
                        Return 38.0625
                End Select
        End Select


    End Function

    ''' <summary>
    ''' Keeps the Standard Radius choices in line with the frame width. It may pick a new
    ''' standard radius and copy it into Overall Frame Radius. It does nothing when the window
    ''' set has no Standard Radius dimension.
    ''' </summary>
    Private Sub ValidateRadius(ByVal ChangedDimension As Dimension, ByVal windowset As AWindowset)
        Dim poRadius As Dimension = Nothing
        Dim answer As Answer
        Dim enable As Boolean = False
        Dim value As Single

        'set all the answer values
        Dim lsWidth As Single = windowset.Dimensions("Overall Frame Width").Value
        Dim lsCurrentRadius As Single = windowset.Dimensions("Overall Frame Radius").Value

        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            poRadius = windowset.Dimensions("Standard Radius")
            'loop thru all the answers, make Radius values invisible that value
            'is smaller than the rough opening. If value is bigger than the Rough opening, set the value
            'to the biggest value that is still smaller than the rough opening
            Dim radiusAnswer As Answer
            For Each radiusAnswer In poRadius.Answers
                ' Negative answers are hidden only for GrowSize window sets. Otherwise they
                ' stay visible, because the test on the next line only hides positive values.
                If windowset.GrowSize And (radiusAnswer.FloatValue) < 0 Then
                    radiusAnswer.Visible = False
                Else
                    ' Hides positive radii no larger than half the width. For example, width
                    ' 40 hides 20 and below and keeps 24, 30 and 36.
                    If (radiusAnswer.FloatValue <= (lsWidth / 2)) And radiusAnswer.FloatValue > 0 Then
                        radiusAnswer.Visible = False
                    Else
                        radiusAnswer.Visible = True
                    End If
                End If
            Next

            enable = False 'reset the enable value to False.
            ' A new radius is picked when there is no current answer, when the current one was
            ' just hidden, or when a width dimension changed.
            If Not IsNothing(poRadius.CurrentAnswer) Then
                If poRadius.CurrentAnswer.Visible = False Then
                    enable = True
                ElseIf InStr(ChangedDimension.BackendName, "Width") > 0 Then
                    enable = True
                End If
            Else
                enable = True
            End If

            'need to set the value
            If enable Then
                ' Picks the visible answer closest to the full width. A value of 0 means
                ' nothing has been picked yet. For example, width 40 with 24, 30 and 36
                ' visible picks 36.
                For Each answer In poRadius.Answers
                    If answer.Visible Then
                        If value = 0 Or (Math.Abs(lsWidth - value) > Math.Abs(lsWidth - answer.FloatValue)) Then
                            value = answer.FloatValue
                        End If
                    End If
                Next

                'if a closer value is found then use this to set the rough value
                'otherwise leave the rough alone
                If value > 0 Then
                    lsCurrentRadius = value
                    ' The answer is looked up by the string form of the Single, so answer keys
                    ' must match what CStr produces, for example "36".
                    poRadius.SetCurrentAnswerAndAnsweredBy(poRadius.Answers(CStr(lsCurrentRadius)), AnsweredBy.Program)
                    windowset.TrackDimensionChange(windowset.Dimensions("Overall Frame Radius"), lsCurrentRadius, AnsweredBy.Program)
                End If
            End If


            ' A negative Standard Radius value shows Overall Frame Radius for manual entry.
            ' Any other value hides it and drives it from the standard choice.
            If poRadius.Value < 0 Then
                windowset.Dimensions("Overall Frame Radius").Visible = True
            Else
                windowset.Dimensions("Overall Frame Radius").Visible = False
                windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(poRadius.Value, AnsweredBy.Program)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gothic eyebrow version. Choices are measured against the minimum radius from CalcRadius,
    ''' not against half the width.
    ''' </summary>
    Private Sub ValidateRadiusGothicEyebrow(ByVal ChangedDimension As Dimension, ByVal windowset As AWindowset)
        Dim answer As Answer
        Dim enable As Boolean = False
        Dim lsMinRadius As Single
        Dim lsMatchAnswer As Answer = Nothing
        Dim MatchedValue As Single

        'set all the answer values
        Dim lsWidth As Single = windowset.Dimensions("Overall Frame Width").Value

        ' Overall Frame Radius is synced from the drop-down first, so the current radius read
        ' below reflects the drop-down's choice.
        If Not IsNothing(windowset.Dimensions("Std/Cust Radius Drop Down List")) Then
            If windowset.Dimensions("Std/Cust Radius Drop Down List").Value < 0 Then
                windowset.Dimensions("Overall Frame Radius").Visible = True
            Else
                windowset.Dimensions("Overall Frame Radius").Visible = False
                windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(windowset.Dimensions("Std/Cust Radius Drop Down List").Value, AnsweredBy.Program)
            End If
        End If

        Dim lsCurrentRadius As Single = windowset.Dimensions("Overall Frame Radius").Value

        'set the values in the radius arraylist to invisible that are smaller than this value
        If lsWidth > 0 And windowset.Height > 0 Then
            lsMinRadius = CalcRadius(windowset)
            If Not IsNothing(windowset.Dimensions("Std/Cust Radius Drop Down List")) Then
                For Each answer In windowset.Dimensions("Std/Cust Radius Drop Down List").Answers
                    ' Positive choices at or below the minimum are hidden. Non-positive
                    ' entries stay visible.
                    If (answer.FloatValue <= lsMinRadius) And answer.FloatValue > 0 Then
                        answer.Visible = False
                    Else
                        answer.Visible = True
                    End If
                Next
            End If

            enable = False 'reset the enable value to False.
            'Need to set probe answer if radius answer gets set to invisible.  Need to do this
            'in case a previously selected radius gets set to an invisible answer because the
            'changed width is smaller than the selected radius.
            If Not IsNothing(windowset.Dimensions("Std/Cust Radius Drop Down List")) Then
                If Not IsNothing(windowset.Dimensions("Std/Cust Radius Drop Down List").CurrentAnswer) Then
                    If windowset.Dimensions("Std/Cust Radius Drop Down List").CurrentAnswer.Visible = False Then
                        enable = True
                    End If
                End If
            End If
            'The following code detects whether or not the logic should run.  Generally, the width and
            'height (or something that affects either radius) have changed or Overall radius is less than
            'the calculated radius.  However, Gothic Eyebrow custom radius options never roundup so it is
            'impossible for the user to enter an invalid poevall radius for a changed width.  If a roundup
            'property is added to the Gothic Eyebrow product, then the following code will have to be
            'evaluated to determine whether or not logic should run.
            If InStr(ChangedDimension.BackendName, "Width") > 0 Or InStr(ChangedDimension.BackendName, "Height") > 0 Then
                enable = True
            Else
                If lsCurrentRadius < lsMinRadius Then
                    enable = True
                End If
            End If

            'need to set the value
            If enable Then
                If Not IsNothing(windowset.Dimensions("Std/Cust Radius Drop Down List")) Then
                    ' A drop-down value of 0 or less leaves both the selection and the frame
                    ' radius untouched.
                    If windowset.Dimensions("Std/Cust Radius Drop Down List").Value > 0 Then
                        'need to get the closest value to the minimum that is still a valid selection.
                        For Each answer In windowset.Dimensions("Std/Cust Radius Drop Down List").Answers
                            If answer.Visible Then
                                ' Picks the visible answer closest to the minimum radius.
                                ' MatchedValue 0 means nothing has been picked yet.
                                If MatchedValue = 0 Or (Math.Abs(lsMinRadius - MatchedValue) > Math.Abs(lsMinRadius - answer.FloatValue)) Then
                                    MatchedValue = answer.FloatValue
                                    lsMatchAnswer = answer
                                End If
                            End If
                        Next
                        If MatchedValue > 0 Then
                            lsCurrentRadius = MatchedValue
                        End If

                        ' If no visible answer exists, the selection falls back to the
                        ' "Custom" entry.
                        If IsNothing(lsMatchAnswer) Then
                            windowset.Dimensions("Std/Cust Radius Drop Down List").SetCurrentAnswerAndAnsweredBy(windowset.Dimensions("Std/Cust Radius Drop Down List").Answers("Custom"), AnsweredBy.Program)
                        Else
                            windowset.Dimensions("Std/Cust Radius Drop Down List").SetCurrentAnswerAndAnsweredBy(lsMatchAnswer, AnsweredBy.Program)
                        End If

                        windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(lsCurrentRadius, AnsweredBy.Program)
                    End If
                Else
                    ' Without a drop-down, the frame radius is set straight to the minimum.
                    windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(lsMinRadius, AnsweredBy.Program)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only raises Overall Frame Radius to the minimum, never lowers it. It is skipped when
    ''' CalcMinRadius returns -1.
    ''' </summary>
    Private Sub ValidateRadiusQuarterEyebrowAboveSpringline(ByVal windowset As AWindowset)
        Dim lsMinRadius As Single = 0

        lsMinRadius = CalcMinRadius(windowset)
        'set the overall frame radius = to lsMinRadius if the overall radius is currently set lower than the min radius
        If lsMinRadius > 0 AndAlso Not IsNothing(windowset.Dimensions("Overall Frame Radius")) AndAlso windowset.Dimensions("Overall Frame Radius").Value < lsMinRadius Then
            windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(lsMinRadius, AnsweredBy.Program)
        End If
    End Sub
    ''' <summary>
    ''' The rise passed on is height minus short side. For example, width 48, height 60 and
    ''' short side 20 call CalcMinRadius(48, 40). Returns -1 if any of the three dimensions is
    ''' missing or not positive.
    ''' </summary>
    Private Function CalcMinRadius(ByVal windowset As AWindowset) As Single
        Dim poWidth As Dimension = Nothing
        Dim poHeight As Dimension = Nothing
        Dim poShortSide As Dimension = Nothing

        poWidth = windowset.Dimensions("Overall Frame Width")
        poHeight = windowset.Dimensions("Overall Frame Height")
        poShortSide = windowset.Dimensions("Overall Frame Short Side")

        If Not IsNothing(poWidth) AndAlso Not IsNothing(poHeight) AndAlso Not IsNothing(poShortSide) AndAlso poWidth.Value > 0 AndAlso poHeight.Value > 0 AndAlso poShortSide.Value > 0 Then
            Return CalcMinRadius(poWidth.Value, poHeight.Value - poShortSide.Value)
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Quarter eyebrow version, using the full frame height. If width or height is not
    ''' positive, lsMinRadius stays 0 and every choice stays visible.
    ''' </summary>
    Private Sub ValidateRadiusQuarterEyebrow(ByVal ChangedDimension As Dimension, ByVal windowset As AWindowset)
        Dim answer As Answer
        Dim lsMinRadius As Single
        Dim enable As Boolean = False
        Dim value As Single

        'set all the answer values
        If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 Then
            lsMinRadius = Me.CalcMinRadius(windowset.Dimensions("Overall Frame Width").Value, windowset.Dimensions("Overall Frame Height").Value)
        End If

        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then

            For Each answer In windowset.Dimensions("Standard Radius").Answers
                ' Only choices strictly below the minimum are hidden. A choice equal to the
                ' minimum stays selectable.
                If answer.FloatValue < lsMinRadius And answer.FloatValue > 0 Then
                    answer.Visible = False
                Else
                    answer.Visible = True
                End If
            Next
        End If
        'Need to set probe answer if radius answer gets set to invisible.  Need to do this
        'in case a previously selected radius gets set to an invisible answer because the
        'changed width is smaller than the selected radius.
        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            If Not IsNothing(windowset.Dimensions("Standard Radius").CurrentAnswer) Then
                If windowset.Dimensions("Standard Radius").CurrentAnswer.Visible = False Then
                    enable = True
                End If
            End If
        ElseIf InStr(ChangedDimension.BackendName, "Width") > 0 Then
            enable = True
        End If


        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            ' A Standard Radius value of 0 or less is kept as the user's pick and not
            ' overwritten.
            If windowset.Dimensions("Standard Radius").Value <= 0 Then
                enable = False
            End If
        Else
            ' Without a Standard Radius list, a width or height change sets the frame radius
            ' directly to the minimum.
            If (InStr(ChangedDimension.BackendName, "Width") > 0 Or InStr(ChangedDimension.BackendName, "Height") > 0) And _
               (windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0) Then
                windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(lsMinRadius, AnsweredBy.Program)
            End If
        End If
        'need to set the value
        If enable Then
            If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
                For Each answer In windowset.Dimensions("Standard Radius").Answers
                    If answer.Visible Then
                        ' Closest visible choice to the minimum. Because choices below the
                        ' minimum are hidden, this is normally the smallest one at or above
                        ' it.
                        If value = 0 Or (Math.Abs(lsMinRadius - value) > Math.Abs(lsMinRadius - answer.FloatValue)) Then
                            value = answer.FloatValue
                        End If
                    End If
                Next

                'if a closer value is found then use this to set the rough value
                'otherwise leave the rough alone
                If value > 0 Then
                    ' Selects the first answer whose value matches. Exact equality holds
                    ' because the value was read from these same answers.
                    For Each answer In windowset.Dimensions("Standard Radius").Answers
                        If answer.FloatValue = value Then
                            windowset.Dimensions("Standard Radius").SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.Program)
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        ' When the list exists with a value of 0 or less, the visibility of Overall Frame
        ' Radius is left as it is.
        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            If windowset.Dimensions("Standard Radius").Value > 0 Then
                windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(windowset.Dimensions("Standard Radius").Value, AnsweredBy.Program)
                windowset.Dimensions("Overall Frame Radius").Visible = False
            End If
        Else
            windowset.Dimensions("Overall Frame Radius").Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Same steps as ValidateRadiusQuarterEyebrow, but the rise is height minus short side. For
    ''' example, height 60 and short side 20 give 40. Short side must also be positive.
    ''' </summary>
    Private Sub ValidateRadiusQuarterEyebrowAboveSpringline(ByVal ChangedDimension As Dimension, ByVal windowset As AWindowset)
        Dim answer As Answer
        Dim lsMinRadius As Single
        Dim enable As Boolean = False
        Dim value As Single

        'set all the answer values
        If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
            lsMinRadius = Me.CalcMinRadius(windowset.Dimensions("Overall Frame Width").Value, windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value)
        End If

        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then

            For Each answer In windowset.Dimensions("Standard Radius").Answers
                If answer.FloatValue < lsMinRadius And answer.FloatValue > 0 Then
                    answer.Visible = False
                Else
                    answer.Visible = True
                End If
            Next
        End If
        'Need to set probe answer if radius answer gets set to invisible.  Need to do this
        'in case a previously selected radius gets set to an invisible answer because the
        'changed width is smaller than the selected radius.
        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            If Not IsNothing(windowset.Dimensions("Standard Radius").CurrentAnswer) Then
                If windowset.Dimensions("Standard Radius").CurrentAnswer.Visible = False Then
                    enable = True
                End If
            End If
        ElseIf InStr(ChangedDimension.BackendName, "Width") > 0 Then
            enable = True
        End If

        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            If windowset.Dimensions("Standard Radius").Value <= 0 Then
                enable = False
            End If
        Else
            ' The short side is tested as well, so the frame radius is only set once a
            ' minimum has been calculated.
            If (InStr(ChangedDimension.BackendName, "Width") > 0 Or InStr(ChangedDimension.BackendName, "Height") > 0) And _
               (windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Height").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0) Then
                windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(lsMinRadius, AnsweredBy.Program)
            End If
        End If
        'need to set the value
        If enable Then
            If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
                For Each answer In windowset.Dimensions("Standard Radius").Answers
                    If answer.Visible Then
                        If value = 0 Or (Math.Abs(lsMinRadius - value) > Math.Abs(lsMinRadius - answer.FloatValue)) Then
                            value = answer.FloatValue
                        End If
                    End If
                Next

                'if a closer value is found then use this to set the rough value
                'otherwise leave the rough alone
                If value > 0 Then
                    For Each answer In windowset.Dimensions("Standard Radius").Answers
                        If answer.FloatValue = value Then
                            windowset.Dimensions("Standard Radius").SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.Program)
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        If Not IsNothing(windowset.Dimensions("Standard Radius")) Then
            If windowset.Dimensions("Standard Radius").Value > 0 Then
                windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(windowset.Dimensions("Standard Radius").Value, AnsweredBy.Program)
                windowset.Dimensions("Overall Frame Radius").Visible = False
            End If
        Else
            windowset.Dimensions("Overall Frame Radius").Visible = True
        End If


    End Sub

    ''' <summary>
    ''' Keeps each window's height equal to the window set height, except in configurations
    ''' where the windows keep their own heights.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicRectangle(ByVal NewDimension As Dimension, ByVal OldDimension As Dimension, ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[Rectangle]>")

        Select Case windowset.ProductConfiguration
            ' In these two configurations every window takes the full window set height.
            Case ProductConfigurations.Clerestory_PartialArch_Top, ProductConfigurations.PartialArch_Bottom
                For Each poWindow As AWindow In windowset.Windows
                    poWindow.Height = windowset.Height
                Next

            Case ProductConfigurations.Clerestory_PartialArch_Bottom, ProductConfigurations.PartialArch_Top
                'the window heights are left unchanged for these configurations

            Case Else
                ' When the look workflow is enabled, window heights are left alone.
                If Not PkLook.LookWorkflowEnabled(windowset) Then
                    For Each poWindow As AWindow In windowset.Windows
                        poWindow.Height = windowset.Height
                    Next
                End If

        End Select
    End Sub


End Class
