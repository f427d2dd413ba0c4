' Sets which grille questions and answers a glass offers, and locks the count questions so the
' chosen pattern stays consistent. SetBringThroughVisibility decides whether the horizontal and
' vertical bars of the previous glass can be carried through. When they are, it forces Number
' High, Number Wide or Number of Radius Bars to the matching counts and locks them.
' SetAnswerVisibility limits the Lower Rectangle Pattern, Number Wide and Number High answers
' using the daylight-opening geometry and the minimum bar spacing in Grilleapp. Both routines
' refresh the shared JoineryI field themselves, so neither depends on the other having set it.
Option Explicit On

Imports ZALDETIA.CommonLibrary
Imports WeltaRia.Interface
Imports WeltaRia.WindowClassLibrary
Partial Public Class GP13
    Inherits clsGrillePattern


#Region " Program the visibility of the bring through answer "
    ''' <summary>
    ''' Works in two passes: first the horizontal bring-through question, then the vertical one. The
    ''' horizontal pass always runs, but on Half_Round_Arch_Picture glass it makes the vertical pass
    ''' collapse into hiding the vertical question. Whatever a pass leaves selected as "Yes" (or
    ''' "Custom Aligned") is written into the matching count question, which is then locked.
    ''' </summary>
    Private Sub SetBringThroughVisibility(ByVal oglass As Glass)
        Dim bSetBringVerticalBarsThrough As Boolean
        Dim rFacingType As FacingTypes
        Dim rWindowType As WindowTypes
        Dim bMustMatch As Boolean
        Dim bMustMatchVertical As Boolean
        Dim bMustMatchHorizontal As Boolean
        Dim iCompNumRadBars As Integer
        Dim iCompNumWide As Integer
        Dim iPrevAllowableNumWide As Integer
        Dim iPrevAllowablePatternNum As Integer
        Dim iPrevCustomPhantomPatternNum As Integer
        Dim bAllowAtLeastOneOption As Boolean
        Dim bChangeAnswer As Boolean
        Dim oanswer As Answer
        Dim oquestion As Question
        Dim oquestionNum As Question
        Dim oprevBarsNum As GrilleBarList
        Dim iAllowablePrevHorizNum As Integer
        Dim bDisableThroughOptions As Boolean

        ' JoineryI supplies BringThroughOption and WideHighReference for every decision below, so
        ' it must be set before they are read.
        JoineryI = GetJoineryTypeForPattern(oglass)
        'Set Bring Through Horizontal Option Visibility

        GetGlassShape(oglass, rWindowType, rFacingType)

        Dim BarThickness As Single = Grilleapp.BarThickness
        ' An exact "Typical" leaves matching off. Any other value that contains "Typical" requires
        ' counts to match. "None" only hides the through questions; the rest of the logic still
        ' runs.
        If oglass.Questions("Grille Division Type").CurrentStringValue = "Typical" Then
        ElseIf InStr(oglass.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 Then
            bMustMatch = True
        ElseIf (oglass.Questions("Grille Division Type").CurrentStringValue = "None") Then
            bDisableThroughOptions = True
        End If

        ' A BringThroughOption not listed here leaves both flags False, so neither direction has
        ' to match.
        Select Case JoineryI.BringThroughOption
            Case BringThroughOptions.MustMatch
                bMustMatchHorizontal = bMustMatch
                bMustMatchVertical = bMustMatch
            Case BringThroughOptions.HorizontalVaries
                bMustMatchVertical = bMustMatch
                bMustMatchHorizontal = False
            Case BringThroughOptions.VerticalVaries
                bMustMatchVertical = False
                bMustMatchHorizontal = bMustMatch
        End Select


        ' Read once, before this method changes anything, so the visibility on entry decides which
        ' count question is forced and locked later.
        Dim bRadiusChangeable As Boolean = oglass.Questions("Number of Radius Bars").Visible
        Dim bDaylightChangeable As Boolean = oglass.Questions("Number Wide").Visible

        'Bring Horizontal Bars Through
        oprevBarsNum = GetPreviousHorizontalGrilleBars(oglass)
        iAllowablePrevHorizNum = oprevBarsNum.Count
        ' Number High that bringing these bars through selects. Outside Venetian and custom arches,
        ' daylight counts are one more than the bars brought through. For example, 2 previous bars
        ' select Number High answer "3".
        Dim iExpectedHigh As Integer = iAllowablePrevHorizNum
        If JoineryI.WideHighReference = WideHighReference.Daylight_Opening AndAlso oglass.GlassShape <> WindowTypes.Venetian_Picture AndAlso oglass.GlassShape <> WindowTypes.Custom_Arch_Picture Then iExpectedHigh = iAllowablePrevHorizNum + 1

        '*** Bring Horizontal Bars Through

        oquestion = oglass.Questions("Bring Horizontal Bars Through")

        If iAllowablePrevHorizNum >= 1 Then

            ' Defaults to Yes only when the question was hidden. A question that is newly shown
            ' starts at Yes, while one already on screen keeps the user's choice.
            If oquestion.Visible = False Then oquestion.CurrentAnswer = oquestion.Answers("Yes")
            oquestion.Visible = (bDisableThroughOptions = False)
            oquestion.Locked = False
            ' Setting this flag sends control to the final Else branch, which forces "Bring
            ' Vertical Bars Through" to No and hides it.
            If Me.window.WindowType = WindowTypes.Half_Round_Arch_Picture Then
                bSetBringVerticalBarsThrough = True
            End If

            If bMustMatchHorizontal Then
                ' When matching is required, Yes is hidden unless Number High equals the count that
                ' bringing the previous horizontal bars through would select.
                If oglass.Questions("Number High").CurrentFloatValue <> iExpectedHigh Then
                    oquestion.Answers("Yes").Visible = False
                    ' Falling back to No keeps the current answer on a visible choice once Yes is
                    ' hidden.
                    If oquestion.CurrentStringValue = "Yes" Then
                        oquestion.CurrentAnswer = oquestion.Answers("No")
                    End If
                End If
            End If
        Else
            oquestion.Visible = False
            oquestion.CurrentAnswer = oquestion.Answers("No")
        End If

        If oquestion.CurrentStringValue = "Yes" Then
            ' A visible Number Wide means the daylight counts are editable, so Number High gets
            ' the daylight-based count. Otherwise Number of Radius Bars gets the raw bar count
            ' without the +1. For example, 2 previous bars give Number High "3" under a daylight
            ' reference, but Radius Bars "2".
            If bDaylightChangeable Then
                oquestionNum = oglass.Questions("Number High")
                oquestionNum.CurrentAnswer = oquestionNum.Answers(CStr(iExpectedHigh))
                oquestionNum.Locked = True

            Else
                oquestionNum = oglass.Questions("Number of Radius Bars")
                oquestionNum.CurrentAnswer = oquestionNum.Answers(CStr(iAllowablePrevHorizNum))
                oquestionNum.Locked = True
            End If
        End If
        '* Bring Vertical Bars Through

        If Not bSetBringVerticalBarsThrough Then
            oquestion = oglass.Questions("Bring Vertical Bars Through")
            oquestion.Locked = False
            oprevBarsNum = GetPreviousVerticalGrilleBars(oglass)
            ' The two counts passed here are what the matching test and the later locking compare
            ' against. The +1 on Number_Of_Bars below shows that iPrevAllowableNumWide is taken in
            ' daylight-opening terms.
            Dim bAllowVerticalThrough As Boolean = Me.ValidatePreviousGrilleBars(oglass, oprevBarsNum, iPrevAllowableNumWide, iPrevAllowablePatternNum)

            If bMustMatchVertical And bAllowVerticalThrough Then
                If bDaylightChangeable Then
                    iCompNumWide = oglass.Questions("Number Wide").CurrentFloatValue
                    ' Converts Number Wide to daylight terms before comparing. For example, under
                    ' Number_Of_Bars, Number Wide 2 is compared as 3 openings against the previous
                    ' glass.
                    Select Case JoineryI.WideHighReference
                        Case WideHighReference.Number_Of_Bars
                            iCompNumWide = iCompNumWide + 1
                    End Select
                    If iPrevAllowableNumWide <> iCompNumWide Then bAllowVerticalThrough = False

                ElseIf iPrevAllowablePatternNum <> oglass.Questions("Number of Radius Bars").CurrentFloatValue Then
                    bAllowVerticalThrough = False
                End If
            End If

            'Only shows options for vertical bars if there are other vertical bars.
            If oprevBarsNum.Count > 0 Then
                If oquestion.Visible = False Then oquestion.CurrentAnswer = oquestion.Answers("Yes")
                oquestion.Visible = (bDisableThroughOptions = False)
            Else
                oquestion.Visible = False
                oquestion.CurrentAnswer = oquestion.Answers("No")
            End If

            If bAllowVerticalThrough Then
                ' When Yes reappears after being hidden, a current No, probably left over from the
                ' hiding, is switched back to Yes. If Yes was already visible, the user's No
                ' stays.
                If Not oquestion.Answers("Yes").Visible And oquestion.CurrentStringValue = "No" Then
                    oquestion.CurrentAnswer = oquestion.Answers("Yes")
                End If
                oquestion.Answers("Yes").Visible = True
            Else
                oquestion.Answers("Yes").Visible = False
            End If

            ' Custom Aligned is judged separately, from the previous glass's points, so it can
            ' stay available even when Yes is not.
            oprevBarsNum = GetPreviousPoints(oglass)
            bAllowAtLeastOneOption = Me.ValidatePreviousGrilleBars(oglass, oprevBarsNum, iPrevCustomPhantomPatternNum)

            If bAllowAtLeastOneOption Then
                oquestion.Answers("Custom Aligned").Visible = True
            Else
                oquestion.Answers("Custom Aligned").Visible = False
            End If

            ' If the selected answer has just been hidden, the first visible answer in collection
            ' order becomes current, so the order of the answers sets the fallback. If none are
            ' visible, the answer is left unchanged.
            If oquestion.Visible Then
                For Each oanswer In oquestion.Answers
                    If oanswer.StringValue = oquestion.CurrentStringValue Then
                        If oanswer.Visible = False Then bChangeAnswer = True
                    End If
                Next
                If bChangeAnswer Then
                    For Each oanswer In oquestion.Answers
                        If oanswer.Visible Then
                            oquestion.CurrentAnswer = oanswer
                            Exit For
                        End If
                    Next
                End If
            End If

            ' Converts the previous daylight count into Number Wide's own terms: used as is under
            ' Daylight_Opening, otherwise reduced by one. For example, 3 openings become "2" bars.
            ' Locking stops the user from breaking the alignment.
            If oquestion.CurrentStringValue = "Yes" Then
                oquestionNum = oglass.Questions("Number Wide")
                If bDaylightChangeable Then
                    If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                        oquestionNum.CurrentAnswer = oquestionNum.Answers(CStr(iPrevAllowableNumWide))
                    Else
                        oquestionNum.CurrentAnswer = oquestionNum.Answers(CStr(iPrevAllowableNumWide - 1))
                    End If


                    oquestionNum.Locked = True
                End If
                oquestionNum = oglass.Questions("Number of Radius Bars")
                ' A negative pattern number from the validation leaves Number of Radius Bars
                ' untouched.
                If bRadiusChangeable And iPrevAllowablePatternNum >= 0 Then
                    oquestionNum.CurrentAnswer = oquestionNum.Answers(CStr(iPrevAllowablePatternNum))
                    oquestionNum.Locked = True
                End If
            ElseIf oquestion.CurrentStringValue = "Custom Aligned" Then
                ' Same conversion as for Yes, but based on the custom phantom pattern count.
                oquestionNum = oglass.Questions("Number Wide")
                If bDaylightChangeable Then
                    If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                        oquestionNum.CurrentAnswer = oquestionNum.Answers(CStr(iPrevCustomPhantomPatternNum))
                    Else
                        oquestionNum.CurrentAnswer = oquestionNum.Answers(CStr(iPrevCustomPhantomPatternNum - 1))
                    End If
                    oquestionNum.Locked = True
                End If

                oquestionNum = oglass.Questions("Number of Radius Bars")
                If bRadiusChangeable Then
                    oquestionNum.CurrentAnswer = oquestionNum.Answers(CStr(iCompNumRadBars))
                    oquestionNum.Locked = True
                End If
            End If

        Else
            ' Reached only for Half_Round_Arch_Picture glass with previous horizontal bars.
            oquestion = oglass.Questions("Bring Vertical Bars Through")
            oquestion.CurrentAnswer = oquestion.Answers("No")
            oquestion.Visible = False

        End If


    End Sub
#End Region

#Region " Program Answer Visibility"
    'Program Visibility of  answers for the following questions.
    Private Sub SetAnswerVisibility(ByVal oActiveGlass As Glass)
        ' Hides answers the glass cannot hold. Lower Rectangle Pattern depends on the glass shape
        ' and the straight vertical legs. Number Wide and Number High are capped by GetMaxNum over
        ' the available width or head height, and Number Wide also has a floor set by the joinery
        ' reference. Any current answer that becomes hidden is moved to the nearest allowed value.
        Dim iMinMaxPattern As Integer
        Dim iMinMaxDaylight As Integer
        Dim iactualdistance As Single
        Dim rFacingType As FacingTypes
        Dim rWindowType As WindowTypes
        Dim glasshead As Single

        GetGlassShape(oActiveGlass, rWindowType, rFacingType)
        ' MinDistance is the spacing GetMaxNum uses to turn a length into the largest count
        ' allowed.
        Dim dDistance As Single = Grilleapp.MinDistance  'global setting to make number of radius bars available
        GetCompanyMaximums(oActiveGlass, iMinMaxDaylight, iMinMaxPattern)
        JoineryI = GetJoineryTypeForPattern(oActiveGlass)


        'Program visibility of lower rectangle
        Select Case rWindowType
            ' These shapes never offer a lower rectangle, so Yes is hidden and No is forced.
            Case WindowTypes.Square_Rectangle_Picture, WindowTypes.Trapezoid_Picture, WindowTypes.Symetrical_Triangle_Picture, WindowTypes.Right_Triangle_Picture, WindowTypes.Pentagon_Picture, _
            WindowTypes.Radius_Top_Picture, WindowTypes.Finished_Panel, WindowTypes.Half_Round_Arch_Picture, WindowTypes.European_Gable_Picture
                oActiveGlass.Questions("Lower Rectangle Pattern").Answers("Yes").Visible = False
                oActiveGlass.Questions("Lower Rectangle Pattern").CurrentAnswer = oActiveGlass.Questions("Lower Rectangle Pattern").Answers("No")
            Case Else
                ' Only some questions carry the phantom springline answer. It is hidden first and
                ' shown again only when the joinery allows a phantom springline bar.
                If Not IsNothing(oActiveGlass.Questions("Lower Rectangle Pattern").Answers("No - With Phantom Springline")) Then
                    oActiveGlass.Questions("Lower Rectangle Pattern").Answers("No - With Phantom Springline").Visible = False
                    If JoineryI.PhantomSpringlineBarValid Then
                        oActiveGlass.Questions("Lower Rectangle Pattern").Answers("No - With Phantom Springline").Visible = True
                    End If
                End If

                ' Leg checks only run while Yes is still offered, and only for the curved-top
                ' shapes listed below.
                If oActiveGlass.Questions("Lower Rectangle Pattern").Answers("Yes").Visible Then
                    Select Case oActiveGlass.GlassShape
                        Case WindowTypes.Cathedral_Picture, WindowTypes.Arch_Picture, WindowTypes.Venetian_Picture, WindowTypes.Custom_Arch_Picture, _
                        WindowTypes.Circle_Bullseye_Picture, WindowTypes.Eyebrow_Picture, WindowTypes.Oval_Picture

                            Dim oSegment As ISegment
                            Dim index As Integer = 0
                            Dim ideg90 As Integer
                            For Each oSegment In oActiveGlass.DOSegments
                                If oSegment.SegmentType = SegmentTypes.Line Then
                                    Dim oline As LineSegment
                                    oline = oSegment

                                    ' A line counts as a vertical leg when its X ends differ by
                                    ' under 0.00001. Its length is then just its vertical drop,
                                    ' which is compared with the joinery's minimum leg height.
                                    If Math.Abs(oline.StartX - oline.EndX) < 0.00001 Then
                                        ideg90 = ideg90 + 1
                                        Dim dDistance2 As Single = Math.Sqrt((oline.StartX - oline.EndX) ^ 2 + (oline.StartY - oline.EndY) ^ 2)
                                        If dDistance2 < JoineryI.LowerRectangleMinimumDLOLegHeight Then
                                            oActiveGlass.Questions("Lower Rectangle Pattern").Answers("Yes").Visible = False
                                            Exit For
                                        End If
                                    End If

                                End If
                            Next
                            If oActiveGlass.Questions("Lower Rectangle Pattern").Answers("Yes").Visible Then
                                ' index is never changed from 0, so the count test always passes.
                                ' Yes survives only with exactly two vertical legs. An arch with
                                ' two side legs and an arc keeps Yes, while an oval with no
                                ' straight legs loses it.
                                Select Case ideg90
                                    Case 2 'Do Nothing
                                    Case Else
                                        If oActiveGlass.DOSegments.Count >= index Then oActiveGlass.Questions("Lower Rectangle Pattern").Answers("Yes").Visible = False
                                End Select
                            End If
                    End Select
                End If
                'Eliminates any springline geometry.
                If Not IsNothing(oActiveGlass.Questions("Springline Type")) Then
                    ' A Ladder Bar springline overrides the leg checks and forces the lower
                    ' rectangle to Yes.
                    If oActiveGlass.Questions("Springline Type").CurrentStringValue = "Ladder Bar" Then
                        oActiveGlass.Questions("Lower Rectangle Pattern").Answers("Yes").Visible = True
                        oActiveGlass.Questions("Lower Rectangle Pattern").Answers("No").Visible = False
                    End If
                End If

        End Select

        ValidateCurrentAnswer(oActiveGlass.Questions("Lower Rectangle Pattern"))
        ' With only one visible choice, locking keeps the user from reopening a question that has
        ' nothing to choose.
        If oActiveGlass.Questions("Lower Rectangle Pattern").VisibleAnswerCount = 1 Then
            oActiveGlass.Questions("Lower Rectangle Pattern").Locked = True
        End If
        ''**************************************   Program Number Wide    ******************************************
        ''Set AnswerActual properties, make visible of all answers correspodning to the question "Number Wide"


        Dim oquestion1 As Question = oActiveGlass.Questions("Number Wide")
        If oquestion1.Visible Then
            ' A maximum of 0 or less skips the loop, so every Number Wide answer keeps its current
            ' visibility.
            Dim dMaxNum As Single = GetMaxNum(oActiveGlass.DOWidth, dDistance)
            If dMaxNum > 0 Then
                Dim oanswer1 As Answer
                For Each oanswer1 In oquestion1.Answers
                    If oanswer1.FloatValue > dMaxNum Then
                        oanswer1.Visible = False
                        ' The current answer moves to the answer keyed by the maximum. CStr of a
                        ' whole Single such as 4 gives "4".
                        If oquestion1.CurrentFloatValue = oanswer1.FloatValue Then oquestion1.CurrentAnswer = oquestion1.Answers(CStr(dMaxNum))
                    Else
                        ' Answers within the maximum are re-shown here, so hiding done on an
                        ' earlier call is undone each time.
                        oanswer1.Visible = True
                    End If
                Next oanswer1
            End If
        End If

        ' Any other reference leaves the minimum at 0, so this floor hides nothing.
        Dim iMinimum As Integer
        If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
            iMinimum = 2
        ElseIf JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
            iMinimum = 1
        End If


        ' This loop runs after the maximum loop, which re-shows answers, and it runs even when
        ' Number Wide is hidden. Under Daylight_Opening, answers 0 and 1 are hidden and a current
        ' "1" moves to "2".
        For Each oanswer1 As Answer In oquestion1.Answers
            If oanswer1.FloatValue < iMinimum Then
                oanswer1.Visible = False
                If oquestion1.CurrentFloatValue = oanswer1.FloatValue Then oquestion1.CurrentAnswer = oquestion1.Answers(CStr(iMinimum))
            End If
        Next oanswer1


        ''**************************************   Program Number High    ******************************************
        ''Set AnswerActual properties, make visible of all answers correspodning to the question "Number High"
        ''Get head height of active window

        oquestion1 = oActiveGlass.Questions("Number High")
        If oquestion1.Visible Then
            ' Only these shapes get a head height. For every other shape glasshead stays 0, and
            ' Number High is not capped.
            Select Case rWindowType
                Case WindowTypes.Circle_Bullseye_Picture
                    glasshead = window.Dimensions("Frame Short Side").Value
                Case WindowTypes.Venetian_Picture
                    If Not IsNothing(window.Dimensions("Frame Short Side")) Then
                        glasshead = window.Dimensions("Frame Short Side").Value
                    Else
                        ' Without a frame short side dimension, the head is estimated as the
                        ' daylight-opening height minus half the glass width, measured from
                        ' DOStartY.
                        glasshead = oActiveGlass.DOStartY + (oActiveGlass.DOHeight - oActiveGlass.Width / 2)
                    End If
                Case WindowTypes.Oval_Picture
                    glasshead = window.Dimensions("Frame Short Side").Value
                Case WindowTypes.Cathedral_Picture
                    ' Measured from the window start, like the frame dimension the other shapes
                    ' use.
                    glasshead = oActiveGlass.StartY + (oActiveGlass.Height - oActiveGlass.Width / 2) - window.StartY
                Case WindowTypes.Eyebrow_Picture
                    glasshead = window.Dimensions("Frame Short Side").Value
                Case WindowTypes.Custom_Arch_Picture
                    glasshead = window.Dimensions("Frame Short Side").Value
                Case WindowTypes.Arch_Picture
                    glasshead = window.Dimensions("Frame Short Side").Value
            End Select

            If glasshead > 0 Then

                'need to get actual distance from df glass and window - and substract that.
                iactualdistance = oActiveGlass.DOStartY - window.StartY
                ' Removes the opening's offset inside the window, half a bar and the head offset.
                ' For example, a head of 30 with the opening starting 2 higher, a bar of 1 and an
                ' offset of 0.5 leaves 30 − 2 − 0.5 − 0.5 = 27.
                glasshead = glasshead - iactualdistance - Grilleapp.BarThickness / 2 - Grilleapp.LightSpeedOffsetHead
                Dim dMaxNum As Single = GetMaxNum(glasshead, dDistance)
                If dMaxNum > 0 Then

                    Dim oanswer1 As Answer
                    For Each oanswer1 In oquestion1.Answers
                        If oanswer1.FloatValue > dMaxNum Then
                            oanswer1.Visible = False
                            If oquestion1.CurrentFloatValue = oanswer1.FloatValue Then oquestion1.CurrentAnswer = oquestion1.Answers(CStr(dMaxNum))
                        Else
                            oanswer1.Visible = True
                        End If
                    Next oanswer1
                End If
            End If
        End If
        ''turn off the -- number wide/high.
        oquestion1 = oActiveGlass.Questions("Number Wide")
        If Not IsNothing(oquestion1) Then
            ' Runs last so the loops above, which set Visible True on answers within range, cannot
            ' show the first answer again.
            oquestion1.Answers.Item(0).Visible = False
        End If

        oquestion1 = oActiveGlass.Questions("Number High")
        If Not IsNothing(oquestion1) Then
            oquestion1.Answers.Item(0).Visible = False
        End If
    End Sub

#End Region

End Class
