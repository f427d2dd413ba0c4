' Applies shape-specific rules after one dimension of a window set changes, for quarter eyebrow
' above springline, quarter round, quarter round above springline, right triangle, trapezoid and
' truncated hip frames. Each handler logs its entry, then branches on the changed dimension's
' BackendName, reads the related dimensions from windowset.Dimensions, and either writes derived
' values back marked as answered by logic or puts the old value back into the new dimension when a
' rule fails. Some handlers end by setting each window's Height to the set's Height, and several
' flag the parent window group to recompute start Ys when custom mulling is on. Radius checks go
' through ValidateRadiusQuarterEyebrowAboveSpringline, CalcSide and CalcMinRadius.
Imports WeltaRia.CommonLibrary
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface
Imports Math = System.Math

Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary

#Region " Dimension Change Logic "

    ''' <summary>
    ''' Handles a change to one dimension of a quarter eyebrow above springline set in three stages.
    ''' First it sets lock flags on short side, radius and height. Next it recomputes whichever of
    ''' short side, height or radius depends on the changed value, or reverts that value. Last it
    ''' gives each window the set height. Height, short side and radius are linked as radius =
    ''' height - short side, so each case edits at most the other two of these dimensions.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicQuarterEyebrowAboveSpringline(ByVal NewDimension As Dimension, _
                                                                             ByVal OldDimension As Dimension, _
                                                                             ByVal windowset As AWindowset)

        ' The bracketed shape name in this log line is the only trace of which geometric handler
        ' ran for a change.
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[QuarterEyebrowAboveSpringline]>")

        'Collapses the window out(e.g. 444 or 333) along with the qtr rnds interactions. If the width is changed, then calculate the overall frame short side and override its current value only if the overall frame height is greater than 0. Otherwise, calculate the overall frame height and override
        'its current value.
        'If the frame height, width or SS dim is changed, calculate the radius in floating dim
        'cell(s) up front to support subsequent validations. If the new value is less than the
        'minimum radius then treat new value as invalid. Display a warning message if swingdoor
        'or hinge vent is loaded in the window set.
        Dim dimensionChanged As Boolean = False
        Dim newHeight, newWidth, newRadius, oldHeight, oldSS, oldWidth, oldRadius, minimumRadius As Single
        Dim frameWidthDimension, overallFrameRadiusDimension, overallFrameHeightDimension As Dimension
        Dim defaultRoughOpeningWidth As Dimension = Nothing
        Dim defaultFrameHeight As Dimension = Nothing
        Dim window As AWindow
        Dim currentDimension As Dimension = Nothing

        'The following code is to keep the sash heights equal to the window set height definition of the above spring line compo products.
        If Not windowset.Dimensions("Overall Frame Width") Is Nothing Then
            'If windowset is growing & the call width dimension has a value
            If windowset.GrowSize Then
                'and if narrow windows is called in only one window in a window set,
                Dim flag As Boolean
                flag = False
                ' The short side is locked only when exactly one window is in the set and that
                ' window has a Call Width greater than 0. With two or more windows, or a missing
                ' or zero Call Width, flag stays False.
                If windowset.Windows.Count = 1 Then
                    If Not windowset.Windows.Item(0).Dimensions("Call Width") Is Nothing Then
                        If windowset.Windows.Item(0).Dimensions("Call Width").Value > 0 Then
                            flag = True
                        End If
                    End If
                End If
                ' While the set is growing, the short side lock follows flag, and radius and
                ' height are both locked. Otherwise the short side is unlocked and radius is
                ' locked, and the height lock keeps whatever state it had before.
                windowset.Dimensions("Overall Frame Short Side").Locked = flag
                windowset.Dimensions("Overall Frame Radius").Locked = True 'Rule - 1 & 2
                'Rule - 3
                windowset.Dimensions("Overall Frame Height").Locked = True
            Else
                windowset.Dimensions("Overall Frame Short Side").Locked = False
                windowset.Dimensions("Overall Frame Radius").Locked = True 'Rule - 1 & 2
            End If
        End If
        'Rule - 3
        '*******************************************************************************************************************************
        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                ' When both height and short side are already positive, the radius follows
                ' directly from them. For example, height 60 and short side 40 give newRadius 20.
                ' No dimension is written in this branch, only the local value.
                If windowset.Dimensions("Overall Frame Height").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                    'Calculating the Radius.
                    newRadius = windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value
                    If newRadius > windowset.Dimensions("Overall Frame Width").Value Then
                        'set warning message?
                    End If
                Else
                    'Back Calculating radius.
                    '************************************************************************
                    newRadius = CType(windowset.Dimensions("Overall Frame Radius").Value _
                    - Math.Sqrt(((windowset.Dimensions("Overall Frame Radius").Value) ^ 2) - ((windowset.Dimensions("Overall Frame Width").Value / 2) ^ 2)), Single)
                    'Rule - 4
                    'If entered value is invalid then back calculate short side from radius and override it.
                    If windowset.Dimensions("Overall Frame Height").Value > newRadius Then
                        ' newRadius above is the rise of a circular arc over a chord: radius -
                        ' sqrt(radius² - (width/2)²). For radius 50 and width 60 this is 50 -
                        ' sqrt(2500 - 900) = 50 - 40 = 10. It needs the radius to be at least half
                        ' the width. When height exceeds the rise, the short side is set to height
                        ' minus rise, so height 60 gives short side 50.
                        windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Height").Value - newRadius, AnsweredBy.Logic)
                    Else
                        If windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                            ' Height is at most the rise here, so height is rebuilt as short side
                            ' plus rise instead. This happens only when a short side is already
                            ' known. With short side 0, nothing is written.
                            windowset.Dimensions("Overall Frame Height").SetValueAndAnsweredBy(windowset.Dimensions("Overall Frame Short Side").Value + newRadius, AnsweredBy.Logic)
                        End If
                        'End Validations
                    End If
                    '************************************************************************
                End If
                ' This validation runs after any short side or height override above, so it sees
                ' the values already adjusted for the new width.
                ValidateRadiusQuarterEyebrowAboveSpringline(NewDimension, windowset)

            Case "Overall Frame Height"
                ' Validation runs before the Rule 1 check. A height at or below the short side is
                ' then put back to the previous height, because the arc part (height - short side)
                ' must stay positive.
                ValidateRadiusQuarterEyebrowAboveSpringline(NewDimension, windowset)
                'Rule - 1
                If Not windowset.Dimensions("Overall Frame Short Side") Is Nothing Then
                    If windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                    End If
                End If

                'Rule - 2
                If Not IsNothing(windowset.Dimensions("Standard Radius")) Then 'Supports water table
                    ' This branch applies only to sets that carry a Standard Radius dimension with
                    ' a positive value. The short side is recomputed by CalcSide only if height
                    ' still does not exceed it.
                    If windowset.Dimensions("Standard Radius").Value > 0 Then
                        If windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                            windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(CalcSide(windowset), AnsweredBy.Logic)
                        End If

                    End If
                Else
                    ' Sets without a Standard Radius act only once a short side or a radius is
                    ' known. The rise is then height - short side. For example, height 60 and
                    ' short side 40 give 20.
                    If windowset.Dimensions("Overall Frame Short Side").Value > 0 Or windowset.Dimensions("Overall Frame Radius").Value > 0 Then
                        'Calculating the Radius.
                        '***000***
                        newRadius = windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value
                        ' A rise wider than the frame or below zero cannot form the quarter arc,
                        ' so the short side is recomputed by CalcSide rather than kept.
                        If newRadius > windowset.Dimensions("Overall Frame Width").Value Or newRadius < 0 Then
                            windowset.Dimensions("Overall Frame Short Side").SetValueAndAnsweredBy(CalcSide(windowset), AnsweredBy.Logic)
                        Else
                            'Back Calculating radius.
                            '************************************************************************
                            minimumRadius = CalcMinRadius(windowset.Dimensions("Overall Frame Width").Value, newRadius)

                            ' CalcMinRadius takes the width and the rise. The stored radius is
                            ' raised to that minimum only when it is smaller, and a larger radius
                            ' is left as it is.
                            If windowset.Dimensions("Overall Frame Radius").Value < minimumRadius Then
                                windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(minimumRadius, AnsweredBy.Logic)
                            End If
                            'End Validations
                            '************************************************************************
                        End If
                    Else
                        'set warning message
                    End If
                End If

            ' Short side edits mirror the height case. The new value is first put back if it
            ' reaches the height, then the radius is raised to its minimum for the new rise, and
            ' validation runs last.
            Case "Overall Frame Short Side"

                'Rule - 1
                If Not windowset.Dimensions("Overall Frame Height") Is Nothing Then
                    ' Equality also reverts, because a short side equal to the height would leave
                    ' a zero arc rise.
                    If windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then
                        NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                    End If
                End If
                'Rule - 2
                'No changes is entered short side dimension when width is 0

                If Not IsNothing(windowset.Dimensions("Standard Radius")) Then 'Supports water table
                    If windowset.Dimensions("Standard Radius").Value > 0 Then
                    End If
                Else
                    ' When no Standard Radius dimension exists and the short side is positive, a
                    ' negative rise (short side above height) puts back the previous short side.
                    ' Otherwise the radius is raised to at least CalcMinRadius(width, rise).
                    If windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                        'Calculating the Radius.
                        '***000***
                        newRadius = windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value
                        If newRadius < 0 Then
                            NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                        Else
                            'Back Calculating radius.
                            '************************************************************************
                            minimumRadius = CalcMinRadius(windowset.Dimensions("Overall Frame Width").Value, newRadius)

                            If windowset.Dimensions("Overall Frame Radius").Value < minimumRadius Then
                                windowset.Dimensions("Overall Frame Radius").SetValueAndAnsweredBy(minimumRadius, AnsweredBy.Logic)
                            End If
                            'End Validations
                            '************************************************************************
                        End If
                    End If
                End If
                'Rule - 3
                ValidateRadiusQuarterEyebrowAboveSpringline(NewDimension, windowset)

            Case "Standard Radius"
                ' A Standard Radius change only triggers validation, and no dimension is
                ' recomputed here.
                ValidateRadiusQuarterEyebrowAboveSpringline(NewDimension, windowset)

            ' The rise used for the minimum is height - short side. If the set's stored radius is
            ' below CalcMinRadius for that rise and the width, the new radius dimension gets the
            ' old value back.
            Case "Overall Frame Radius"
                'Rule - 1
                minimumRadius = CalcMinRadius(windowset.Dimensions("Overall Frame Width").Value, windowset.Dimensions("Overall Frame Height").Value - windowset.Dimensions("Overall Frame Short Side").Value)

                If windowset.Dimensions("Overall Frame Radius").Value < minimumRadius Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                End If
        End Select
        ' This runs after every case, including names that match no case, so all windows end up
        ' with the set's Height property.
        For Each window In windowset.Windows
            window.Height = windowset.Height
        Next
        ' With custom mulling, window heights may have changed, so the parent group is told to
        ' recompute its start Ys. Nothing is set when there is no parent group.
        If windowset.CustomMulling Then
            If Not windowset.ParentWindowGroup Is Nothing Then
                windowset.ParentWindowGroup.ForceCalculateStartYs = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps a quarter round frame square. A positive new height is copied into the width, but only
    ''' when the set is not growing and a width dimension exists. Every other dimension change is
    ''' logged and otherwise ignored.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicQuarterRound(ByVal NewDimension As Dimension, _
                                                            ByVal OldDimension As Dimension, _
                                                            ByVal windowset As AWindowset)

        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[QuarterRound]>")

        Select Case NewDimension.BackendName

            Case "Overall Frame Height"
                'rule 1
                'If the value of height is change then width should be change to same
                If NewDimension.Value > 0 Then
                    If Not windowset.GrowSize Then
                        Dim widthDimension As Dimension = windowset.Dimensions("Overall Frame Width")
                        If Not widthDimension Is Nothing Then
                            widthDimension.SetValueAndAnsweredBy(NewDimension.Value, AnsweredBy.Logic)
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Handles quarter round above springline sets, where height = short side + width. With one
    ''' window wide, that window's Frame Radius Point Offset is taken off the width. Each case fills
    ''' in the dependent dimension, and a final check puts back a height or short side that breaks
    ''' height &gt; short side.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicQuarterRoundAboveSpringline(ByVal NewDimension As Dimension, _
    ByVal OldDimension As Dimension, _
    ByVal windowset As AWindowset)
        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[QuarterRoundAboveSpringline]>")

        Select Case NewDimension.BackendName
            Case "Overall Frame Width"
                ' Height above width means the arc fits under the height, so the short side is
                ' derived from it. Otherwise a known short side is used to rebuild the height.
                If windowset.Dimensions("Overall Frame Height").Value > windowset.Dimensions("Overall Frame Width").Value Then
                    'Calculate Short Side.
                    If windowset.NumberWide = 1 Then
                        ' Only the first window's Frame Radius Point Offset is used. For example,
                        ' set Height 60, width 30 and offset 2 give short side 60 - (30 - 2) = 32.
                        ' With more than one window wide the result would be 30.
                        windowset.Dimensions("Overall Frame Short Side").Value = windowset.Height - (windowset.Dimensions("Overall Frame Width").Value - windowset.Windows.Item(0).Dimensions("Frame Radius Point Offset").Value)
                    Else
                        windowset.Dimensions("Overall Frame Short Side").Value = windowset.Height - windowset.Dimensions("Overall Frame Width").Value
                    End If
                    ' Value is written directly and AnsweredBy is set separately, so the result is
                    ' marked as logic-derived just as SetValueAndAnsweredBy would mark it.
                    windowset.Dimensions("Overall Frame Short Side").AnsweredBy = AnsweredBy.Logic
                Else
                    'Calculate Height.
                    If windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                        If windowset.NumberWide = 1 Then
                            ' For example, short side 32, width 30 and offset 2 give height 32 +
                            ' 30 - 2 = 60, the inverse of the short side formula above.
                            windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + windowset.Dimensions("Overall Frame Width").Value - windowset.Windows.Item(0).Dimensions("Frame Radius Point Offset").Value
                        Else
                            windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + windowset.Dimensions("Overall Frame Width").Value
                        End If
                        windowset.Dimensions("Overall Frame Height").AnsweredBy = AnsweredBy.Logic
                    End If
                End If
            Case "Overall Frame Height"
                ' A height that still exceeds the width keeps the user's value and only updates
                ' the short side.
                If windowset.Dimensions("Overall Frame Height").Value > windowset.Dimensions("Overall Frame Width").Value Then
                    'Calculate Short Side.
                    If windowset.NumberWide = 1 Then
                        windowset.Dimensions("Overall Frame Short Side").Value = windowset.Height - (windowset.Dimensions("Overall Frame Width").Value - windowset.Windows.Item(0).Dimensions("Frame Radius Point Offset").Value)
                    Else
                        windowset.Dimensions("Overall Frame Short Side").Value = windowset.Height - windowset.Dimensions("Overall Frame Width").Value
                    End If
                    windowset.Dimensions("Overall Frame Short Side").AnsweredBy = AnsweredBy.Logic
                Else
                    ' A height at or below the width is first put back to the old value. It is
                    ' then replaced by width + short side when both are positive. This formula
                    ' ignores the radius point offset even for single-wide sets. For example,
                    ' width 30 and short side 20 give 50.
                    NewDimension.Value = OldDimension.Value
                    'Calculate Height.
                    If Not IsNothing(windowset.Dimensions("Overall Frame Width")) And Not IsNothing(windowset.Dimensions("Overall Frame Short Side")) Then
                        If windowset.Dimensions("Overall Frame Width").Value > 0 And windowset.Dimensions("Overall Frame Short Side").Value > 0 Then
                            NewDimension.Value = windowset.Dimensions("Overall Frame Width").Value + windowset.Dimensions("Overall Frame Short Side").Value
                        Else
                            NewDimension.Value = OldDimension.Value
                        End If
                    Else
                        NewDimension.Value = OldDimension.Value
                    End If
                    ' This marks the new height as logic-derived on every path of this branch,
                    ' including the plain restore of the old value.
                    NewDimension.AnsweredBy = AnsweredBy.Logic
                End If
                'rule 2
            Case "Overall Frame Short Side"
                ' A short side change is applied only once a positive width is known. Then height
                ' = short side + width, less the first window's offset when one wide.
                If windowset.Dimensions("Overall Frame Width").Value > 0 Then
                    'Calculate Height.
                    If windowset.NumberWide = 1 Then
                        windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + windowset.Dimensions("Overall Frame Width").Value - windowset.Windows.Item(0).Dimensions("Frame Radius Point Offset").Value
                    Else
                        windowset.Dimensions("Overall Frame Height").Value = windowset.Dimensions("Overall Frame Short Side").Value + windowset.Dimensions("Overall Frame Width").Value
                    End If
                    windowset.Dimensions("Overall Frame Height").AnsweredBy = AnsweredBy.Logic
                    ' Only this case copies the set height into each window inside the handler.
                    ' The height and width cases do not.
                    For Each window As AWindow In windowset.Windows
                        window.Height = windowset.Height
                    Next
                End If
        End Select
        'if user tried to change the height less then width then reset the answer
        If Not windowset.Dimensions("Overall Frame Height") Is Nothing AndAlso Not windowset.Dimensions("Overall Frame Short Side") Is Nothing Then
            ' This check runs after the case logic, so it tests the values the case just wrote. A
            ' height not above the short side is put back to the old height.
            If NewDimension.BackendName = "Overall Frame Height" Then
                If windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                End If
            End If
            'rule 3
            If NewDimension.BackendName = "Overall Frame Short Side" Then
                ' A short side that reaches the height is likewise put back, keeping the strict
                ' height > short side order.
                If windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                End If
            End If
        End If
        If windowset.CustomMulling Then
            If Not windowset.ParentWindowGroup Is Nothing Then
                windowset.ParentWindowGroup.ForceCalculateStartYs = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles right triangle sets, where a roof pitch ties height to width as height = width ×
    ''' rise / run. For example, rise 6 and run 12 give pitch 0.5, so width 40 gives height 20.
    ''' Pitch is applied only when Roof Pitch Entry is answered Yes and the rise is positive.
    ''' Otherwise width and height change on their own.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicRightTriangle(ByVal NewDimension As Dimension, _
                                                             ByVal OldDimension As Dimension, _
                                                             ByVal windowset As AWindowset)

        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[RightTriangle]>")
        Dim HasRoofPitch As Boolean
        Dim roofPitch As Single
        Dim roofPitchDimension As Dimension
        Dim frameHeightDimension As Dimension = windowset.Dimensions("Overall Frame Height")
        Dim frameWidthDimension As Dimension = windowset.Dimensions("Overall Frame Width")

        'Setting the flag if Roof Pitch is Yes
        '*****000*****
        If NewDimension.BackendName = "Roof Pitch Entry" Then
            roofPitchDimension = NewDimension
            If NewDimension.CurrentAnswer.BackendName = "Yes" Then
                windowset.Dimensions("Roof Pitch Run").SetValueAndAnsweredBy(12.0#, AnsweredBy.Logic)
            End If
        Else
            roofPitchDimension = windowset.Dimensions("Roof Pitch Entry")
        End If
        '*****000*****

        'Setting default roof pitch
        'Will be defaulted to Non-existing Pitch = 0.0
        '************************************************************************
        HasRoofPitch = False
        ' Answers are compared by reference, so the pitch applies only when the current answer is
        ' the same object as Answers("Yes"). A zero or missing rise keeps HasRoofPitch False.
        If roofPitchDimension.CurrentAnswer Is roofPitchDimension.Answers("Yes") Then
            If windowset.Dimensions("Roof Pitch Rise").Value > 0 Then
                HasRoofPitch = True
                roofPitch = windowset.Dimensions("Roof Pitch Rise").Value / windowset.Dimensions("Roof Pitch Run").Value
            End If
        End If
        '************************************************************************

        Select Case NewDimension.BackendName

            Case "Overall Frame Width"
                frameWidthDimension = NewDimension
                'Override the value of frame height only if
                'set by user and are different by a tolerance value.
                '************************************************
                If HasRoofPitch Then
                    ' 1/128 is the tolerance: height is pushed through TrackDimensionChange only
                    ' when it differs from width × pitch by more than 0.0078125. This leaves
                    ' near-equal heights untouched.
                    If Math.Abs(frameHeightDimension.Value - (frameWidthDimension.Value * roofPitch)) > (1 / 128) Then 'Tolerance Value
                        windowset.TrackDimensionChange(frameHeightDimension, frameWidthDimension.Value * roofPitch, AnsweredBy.Logic)
                    End If
                End If
                '************************************************
            Case "Overall Frame Height"
                'Override the value of frame width only if
                'set by user and are different by a tolerance value.
                frameHeightDimension = NewDimension
                '************************************************************************
                If HasRoofPitch Then
                    ' Height drives width as height / pitch, so height 20 at pitch 0.5 gives width
                    ' 40. This is written straight through SetValueAndAnsweredBy with no tolerance
                    ' check.
                    frameWidthDimension.SetValueAndAnsweredBy(frameHeightDimension.Value / roofPitch, AnsweredBy.Logic)
                End If
                '************************************************************************

            Case "Roof Pitch Entry"
                ' Choosing Yes derives the rise from the current shape, rise = run × height /
                ' width. For example, run 12, height 20 and width 40 give 6. Height is then locked
                ' even when width or height is zero and no rise was written.
                If NewDimension.CurrentAnswer Is NewDimension.Answers("Yes") Then
                    'Calculating Roof Pitch Rise...
                    '******000******
                    If frameHeightDimension.Value > 0 And frameWidthDimension.Value > 0 Then
                        windowset.Dimensions("Roof Pitch Rise").SetValueAndAnsweredBy(windowset.Dimensions("Roof Pitch Run").Value * frameHeightDimension.Value / frameWidthDimension.Value, AnsweredBy.Logic)
                    End If
                    windowset.Dimensions("Overall Frame Height").Locked = True
                End If
            Case "Roof Pitch Rise"
                ' A zero or negative rise would remove the slope, so the previous rise is put
                ' back.
                If NewDimension.Value <= 0 Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                Else
                    ' The pitch is recomputed from the new rise and the stored run. Height is then
                    ' set to width × pitch when a positive width exists and the difference exceeds
                    ' the tolerance.
                    roofPitch = NewDimension.Value / windowset.Dimensions("Roof Pitch Run").Value
                    'Override the value of frame width only if
                    'set by user and are different by a tolerance value.
                    '************************************************
                    If frameWidthDimension.Value > 0 Then
                        If Math.Abs(frameHeightDimension.Value - (frameWidthDimension.Value * roofPitch)) > (1 / 128) Then 'Tolerance Value
                            windowset.TrackDimensionChange(frameHeightDimension, frameWidthDimension.Value * roofPitch, AnsweredBy.Logic)
                        End If
                    End If
                    '************************************************
                End If

            Case "Roof Pitch Run"
                ' The run is divided into the rise, so a zero or negative run is put back to the
                ' old value before any division happens.
                If NewDimension.Value <= 0 Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                Else
                    ' Both width and height must be positive before the pitch is recomputed with
                    ' the new run. Otherwise only the run itself changes.
                    If frameWidthDimension.Value > 0 And frameHeightDimension.Value > 0 Then 'Calculation Condition
                        roofPitch = windowset.Dimensions("Roof Pitch Rise").Value / NewDimension.Value
                        'Override the value of frame width only if
                        'set by user and are different by a tolerance value.
                        '************************************************
                        If Math.Abs(frameHeightDimension.Value - (frameWidthDimension.Value * roofPitch)) > (1 / 128) Then 'Tolerance Value
                            windowset.TrackDimensionChange(frameHeightDimension, frameWidthDimension.Value * roofPitch, AnsweredBy.Logic)
                        End If
                        '************************************************
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Handles trapezoid sets, where height = short side + width × pitch and pitch = rise / run.
    ''' Each case keeps that relation by moving the short side or the height. Without a roof pitch,
    ''' the slope is taken from the height and short side before the change. A final check puts back
    ''' a height or short side that breaks height &gt; short side.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicTrapezoid(ByVal NewDimension As Dimension, _
                                                         ByVal OldDimension As Dimension, _
                                                         ByVal windowset As AWindowset)

        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[Trapezoid]>")
        Dim HasRoofPitch As Boolean
        Dim newWidth, newHeight, newSS, oldHeight As Single
        Dim roofPitch As Single

        Dim SSdimension As Dimension
        Dim HeightDimension As Dimension
        Dim WidthDimension As Dimension
        Dim HeadLengthDimension As Dimension
        Dim roofPitchDimension As Dimension
        ' The rise and run dimension names are kept in locals and used for every lookup of those
        ' two dimensions in this method.
        Dim RoofPitchRiseDimensionString As String = "Roof Pitch Rise"
        Dim RoofPitchRunDimensionString As String = "Roof Pitch Run"


        'Setting Dimensions.
        SSdimension = windowset.Dimensions("Overall Frame Short Side")
        HeightDimension = windowset.Dimensions("Overall Frame Height")
        WidthDimension = windowset.Dimensions("Overall Frame Width")
        HeadLengthDimension = windowset.Dimensions("Overall Frame Head Length")
        'Setting the flag if Roof Pitch is Yes
        '*****000*****
        If NewDimension.BackendName = "Roof Pitch Entry" Then
            roofPitchDimension = NewDimension
            If NewDimension.CurrentAnswer.BackendName = "Yes" Then
                windowset.Dimensions("Roof Pitch Run").SetValueAndAnsweredBy(12.0#, AnsweredBy.Logic)
            End If
        Else
            roofPitchDimension = windowset.Dimensions("Roof Pitch Entry")
        End If
        '*****000*****
        'Setting default roof pitch
        'Will be defaulted to Non-existing Pitch = 0.0
        '************************************************************************
        HasRoofPitch = False
        If roofPitchDimension.CurrentAnswer Is roofPitchDimension.Answers("Yes") Then
            If windowset.Dimensions(RoofPitchRiseDimensionString).Value > 0 Then
                HasRoofPitch = True
                roofPitch = windowset.Dimensions(RoofPitchRiseDimensionString).Value / windowset.Dimensions(RoofPitchRunDimensionString).Value
            End If
        End If
        'Setting complete
        '************************************************************************

        Select Case NewDimension.BackendName

            Case "Overall Frame Width"
                If windowset.GrowSize = False Then
                    'Set status message requesting head width to be 0
                End If
                WidthDimension = NewDimension
                'Trying to override the value of SS dimension if the 'has roof pitch' criteria is satisfied,
                'along with other criteria.
                '***********************************************************************************************
                If HasRoofPitch Then 'Calculation condition set
                    ' With a pitch, the short side is what remains of the height after the slope.
                    ' For example, height 50, width 40 and pitch 0.5 give short side 30. If that
                    ' is zero or less, say height 15, the height is raised to short side + 20
                    ' instead.
                    newSS = HeightDimension.Value - (WidthDimension.Value * roofPitch)
                    If newSS <= 0 Then
                        HeightDimension.SetValueAndAnsweredBy(SSdimension.Value + (WidthDimension.Value * roofPitch), AnsweredBy.Logic)
                    Else
                        SSdimension.SetValueAndAnsweredBy(newSS, AnsweredBy.Logic)
                    End If
                End If
                '***********************************************************************************************

            Case "Overall Frame Height"
                If windowset.GrowSize = False Then
                    'Set status message requesting head width to be 0
                End If

                HeightDimension = NewDimension
                'Trying to override the value of SS dimension if the 'has roof pitch' criteria is satisfied,
                'along with other criteria.
                '***********************************************************************************************
                If HasRoofPitch Then 'Calculation condition set
                    ' Here the user chose the height, so a result that would leave no short side
                    ' puts the old height back instead of raising it.
                    newSS = HeightDimension.Value - (WidthDimension.Value * roofPitch)
                    If newSS <= 0 Then
                        HeightDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                    Else
                        SSdimension.SetValueAndAnsweredBy(newSS, AnsweredBy.Logic)
                    End If
                    '**00001**
                ElseIf HeightDimension.Value <= SSdimension.Value Then
                    ' Without a pitch, a height at or below the short side keeps the old slope.
                    ' For example, old height 50, short side 30 and width 40 give pitch 0.5. A new
                    ' height of 25 then gives short side 25 - 20 = 5, which passes the final
                    ' height > short side check.
                    roofPitch = (OldDimension.Value - SSdimension.Value) / WidthDimension.Value
                    newSS = HeightDimension.Value - (WidthDimension.Value * roofPitch)
                    If newSS <= 0 Then
                        HeightDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                    Else
                        SSdimension.SetValueAndAnsweredBy(newSS, AnsweredBy.Logic)
                    End If
                End If
                '***********************************************************************************************


            Case "Overall Frame Short Side"
                If windowset.GrowSize = False Then
                    'Set status message requesting head width to be 0
                End If

                SSdimension = NewDimension
                'Trying to override the value of height if the 'has roof pitch' criteria is satisfied,
                'along with other criteria.
                '***********************************************************************************************
                If HasRoofPitch Then 'Calculation condition set
                    ' With a pitch, the height follows the new short side as short side + width ×
                    ' pitch, within the 1/128 tolerance.
                    If Math.Abs(HeightDimension.Value - (SSdimension.Value + (WidthDimension.Value * roofPitch))) > (1 / 128) Then ' Tolerance value
                        windowset.TrackDimensionChange(HeightDimension, SSdimension.Value + (WidthDimension.Value * roofPitch), AnsweredBy.Logic)
                    End If
                ElseIf SSdimension.Value >= HeightDimension.Value Then
                    ' Without a pitch, a short side that reaches the height keeps the old slope.
                    ' For example, height 50, old short side 30 and width 40 give pitch 0.5. A new
                    ' short side of 55 then pushes the height to 75.
                    If OldDimension.Value > 0 Then
                        roofPitch = (HeightDimension.Value - OldDimension.Value) / WidthDimension.Value
                        If Math.Abs(HeightDimension.Value - (SSdimension.Value + (WidthDimension.Value * roofPitch))) > (1 / 128) Then ' Tolerance value
                            windowset.TrackDimensionChange(HeightDimension, SSdimension.Value + (WidthDimension.Value * roofPitch), AnsweredBy.Logic)
                        End If
                    Else
                        ' With no earlier positive short side there is no slope to keep, so the
                        ' previous short side value is put back.
                        SSdimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                    End If
                End If
                '***********************************************************************************************

            Case "Roof Pitch Entry"
                If NewDimension.CurrentAnswer Is NewDimension.Answers("Yes") Then
                    'Calculating Roof Pitch Rise...
                    '******000******
                    If SSdimension.Value > 0 And HeightDimension.Value > 0 And WidthDimension.Value > 0 Then
                        ' All three of short side, height and width must be positive. Then rise =
                        ' run × (height - short side) / width. For example, run 12, height 50,
                        ' short side 30 and width 40 give 6.
                        windowset.Dimensions(RoofPitchRiseDimensionString).SetValueAndAnsweredBy(windowset.Dimensions(RoofPitchRunDimensionString).Value * (HeightDimension.Value - SSdimension.Value) / WidthDimension.Value, AnsweredBy.Logic)
                    End If
                End If
            Case "Roof Pitch Rise"

                If NewDimension.Value <= 0 Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                Else
                    roofPitch = NewDimension.Value / windowset.Dimensions(RoofPitchRunDimensionString).Value
                    ' A rise change needs a positive width and either a positive short side or a
                    ' positive height before shape values are recomputed.
                    If (WidthDimension.Value > 0 And (SSdimension.Value > 0 Or HeightDimension.Value > 0)) Then
                        newSS = HeightDimension.Value - (WidthDimension.Value * roofPitch)
                        ' If the new slope leaves no short side, the height is raised to short
                        ' side + width × pitch. Otherwise the short side absorbs the change and
                        ' the height stays as entered.
                        If newSS <= 0 Then
                            If Math.Abs(HeightDimension.Value - (SSdimension.Value + (WidthDimension.Value * roofPitch))) > (1 / 128) Then ' Tolerance value
                                windowset.TrackDimensionChange(HeightDimension, SSdimension.Value + (WidthDimension.Value * roofPitch), AnsweredBy.Logic)
                            End If
                        Else
                            SSdimension.SetValueAndAnsweredBy(newSS, AnsweredBy.Logic)
                        End If
                    End If
                End If

            Case "Roof Pitch Run"
                If NewDimension.Value <= 0 Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                Else
                    If (WidthDimension.Value > 0 And (SSdimension.Value > 0 Or HeightDimension.Value > 0)) Then
                        ' The run case repeats the rise logic with pitch = stored rise / new run,
                        ' so a larger run flattens the slope and lengthens the short side.
                        roofPitch = windowset.Dimensions(RoofPitchRiseDimensionString).Value / NewDimension.Value
                        newSS = HeightDimension.Value - (WidthDimension.Value * roofPitch)
                        If newSS <= 0 Then
                            If Math.Abs(HeightDimension.Value - (SSdimension.Value + (WidthDimension.Value * roofPitch))) > (1 / 128) Then ' Tolerance value
                                windowset.TrackDimensionChange(HeightDimension, SSdimension.Value + (WidthDimension.Value * roofPitch), AnsweredBy.Logic)
                            End If
                        Else
                            SSdimension.SetValueAndAnsweredBy(newSS, AnsweredBy.Logic)
                        End If
                    End If
                End If
        End Select
        'if user tried to change the height less then width then reset the answer
        If Not windowset.Dimensions("Overall Frame Height") Is Nothing AndAlso Not windowset.Dimensions("Overall Frame Short Side") Is Nothing Then
            ' As in the quarter round handler, this runs after the cases. A height at or below the
            ' short side, or a short side at or above the height, gets its old value back.
            If NewDimension.BackendName = "Overall Frame Height" Then
                If windowset.Dimensions("Overall Frame Height").Value <= windowset.Dimensions("Overall Frame Short Side").Value Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                End If
            End If
            'rule 3
            If NewDimension.BackendName = "Overall Frame Short Side" Then
                If windowset.Dimensions("Overall Frame Short Side").Value >= windowset.Dimensions("Overall Frame Height").Value Then
                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                End If
            End If
        End If
        ' With custom mulling, the parent group, when present, is flagged to recompute start Ys
        ' after the shape values changed.
        If windowset.CustomMulling Then
            If Not windowset.ParentWindowGroup Is Nothing Then
                windowset.ParentWindowGroup.ForceCalculateStartYs = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles truncated hip sets, where the head length must stay shorter than the frame width. A
    ''' width change that reaches the head length rewrites the head length. A head length change
    ''' that reaches the width is put back to the old value.
    ''' </summary>
    Public Overridable Sub DimensionChangeLogicTruncatedHip(ByVal NewDimension As Dimension, _
                                                            ByVal OldDimension As Dimension, _
                                                            ByVal windowset As AWindowset)

        StatusLogging.WriteSimpleLogMessage("<BeforeWindowsetDimensionChangeLogic -> GeometricDimensionChangeLogic[TruncatedHip]>")
        Dim width, headLength As Dimension

        Dim height As Dimension = Nothing
        Dim frameWidth As Dimension = Nothing
        headLength = Nothing

        height = windowset.Dimensions("Overall Frame Height")
        frameWidth = windowset.Dimensions("Overall Frame Width")
        headLength = windowset.Dimensions("Overall Frame Head Length")

        ' A missing new dimension makes the method do nothing.
        If (Not NewDimension Is Nothing) Then
            Select Case NewDimension.BackendName
                Case "Overall Frame Width"
                    ' Only a positive new width against a positive head length is checked. Zero or
                    ' missing values skip the rule.
                    If NewDimension.Value > 0 Then
                        If Not headLength Is Nothing Then
                            If headLength.Value > 0 Then
                                If NewDimension.Value <= headLength.Value Then
                                    ' A width at or below the head length sets the head length to
                                    ' -1 and marks it AnsweredBy.Ignore, rather than shrinking it
                                    ' to fit.
                                    headLength.SetValueAndAnsweredBy(-1, AnsweredBy.Ignore)
                                End If
                            End If
                        End If
                    End If
                Case "Overall Frame Head Length"
                    If Not frameWidth Is Nothing Then
                        If frameWidth.Value > 0 Then
                            ' Equality also fails, because the head must be strictly shorter than
                            ' the width. The old value is used only when an old dimension was
                            ' passed in.
                            If NewDimension.Value >= frameWidth.Value Then
                                If Not OldDimension Is Nothing Then
                                    NewDimension.SetValueAndAnsweredBy(OldDimension.Value, AnsweredBy.Logic)
                                End If
                            End If
                        End If
                    End If
            End Select
        End If
    End Sub

#End Region


End Class
