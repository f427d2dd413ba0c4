' Holds rule methods that each check one window's settings and, when a rule fires, build a
' Limitations entry with CreateLimitation and add it to SourceCommon.LimitationErrors unless an
' equal entry is already in the list. The methods share one calling shape: the common results
' object plus the grille, wrap, window, window-set and window-group info objects. Language tests
' go through CustomCondition under the names "IsEnglish" and "IsFrench". Each result is cached on
' the WindowInfo_LIM object with a CFNotSet flag, so every method here reads the same stored
' answer and only the first one to need it makes the call. Numeric rules compare entered values
' against fixed thresholds and require the questions involved to be visible. Two methods always
' build a limitation and pass it to a custom action instead of adding it to the list.
Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations


#Region " BEGIN LIMITATIONS "

    ''' <summary>
    ''' Adds one limitation per language (English, then French) when the call height value is one of
    ''' four specific codes, the frame height is below that code's threshold, both questions are
    ''' visible, and the language condition holds.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R61286( _
            ByVal SourceCommon As MIREVELCommon, _
            ByVal gaProps As GrilleAppInfo_LIM, _
            ByVal wrapProps As WrapInfo_LIM, _
            ByVal winProps As WindowInfo_LIM, _
            ByVal wsProps As WindowSetInfo_LIM, _
            ByVal wgProps As WindowGroupInfo_LIM)

        ' First of four alternatives: -99 pairs with a frame height limit of 74, -98 with 91, -97
        ' with 79 and -96 with 71.875. Each alternative also requires both the call height and
        ' frame height questions to be visible.
        Dim conditionMet As Boolean = winProps.DV58_CallHeightValue = -99 AndAlso IsVisible(winProps.D58_CallHeightFree)
        conditionMet = conditionMet AndAlso winProps.DV1_FrameHeightValue < 74 AndAlso IsVisible(winProps.D1_FrameHeightFree)
        If conditionMet Then
            ' The language test runs only while its cached result is marked unset, so
            ' CustomCondition runs at most once here even though four branches contain the call.
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = _
                    CustomCondition( _
                        "IsEnglish", _
                        New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, _
                        wsProps.windowSet, winProps.oWindow) _
                    )
                ' Clearing the flag makes this method and the other rule methods reuse
                ' CF_IsEnglish from now on instead of calling CustomCondition again.
                winProps.CFNotSet_IsEnglish = False
            End If
            ' The result now depends on the language. If it is False, the next alternatives are
            ' still tried, but DV58 is tested for equality and can match only one code, so none of
            ' them can succeed on its numbers.
            conditionMet = winProps.CF_IsEnglish
        End If

        ' Reached only if the first alternative failed on its numbers, its visibility checks or
        ' the language test.
        If Not conditionMet Then
            conditionMet = winProps.DV58_CallHeightValue = -98 AndAlso IsVisible(winProps.D58_CallHeightFree)
            conditionMet = conditionMet AndAlso winProps.DV1_FrameHeightValue < 91 AndAlso IsVisible(winProps.D1_FrameHeightFree)
            If conditionMet Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = _
                        CustomCondition( _
                            "IsEnglish", _
                            New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, _
                            wsProps.windowSet, winProps.oWindow) _
                        )
                    winProps.CFNotSet_IsEnglish = False
                End If
                conditionMet = winProps.CF_IsEnglish
            End If
        End If

        If Not conditionMet Then
            conditionMet = winProps.DV58_CallHeightValue = -97 AndAlso IsVisible(winProps.D58_CallHeightFree)
            conditionMet = conditionMet AndAlso winProps.DV1_FrameHeightValue < 79 AndAlso IsVisible(winProps.D1_FrameHeightFree)
            If conditionMet Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = _
                        CustomCondition( _
                            "IsEnglish", _
                            New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, _
                            wsProps.windowSet, winProps.oWindow) _
                        )
                    winProps.CFNotSet_IsEnglish = False
                End If
                conditionMet = winProps.CF_IsEnglish
            End If
        End If

        ' The last threshold is fractional, unlike the three before it: a frame height of 71.9
        ' fails here even though it would pass under code -99.
        If Not conditionMet Then
            conditionMet = winProps.DV58_CallHeightValue = -96 AndAlso IsVisible(winProps.D58_CallHeightFree)
            conditionMet = conditionMet AndAlso winProps.DV1_FrameHeightValue < 71.875F AndAlso IsVisible(winProps.D1_FrameHeightFree)
            If conditionMet Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = _
                        CustomCondition( _
                            "IsEnglish", _
                            New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, _
                            wsProps.windowSet, winProps.oWindow) _
                        )
                    winProps.CFNotSet_IsEnglish = False
                End If
                conditionMet = winProps.CF_IsEnglish
            End If
        End If

        ' Worked example: call height -98 and frame height 80 fails the first alternative (-98 is
        ' not -99) but passes the second (80 < 91), so if IsEnglish is True, message 61285 is
        ' raised.
        If conditionMet Then

            Dim lim As Limitations
            ' The limitation is attached to the slab height question, not to the call height or
            ' frame height questions that were tested.
            lim = CreateLimitation( _
                GetRuleMessage_61285, _
                LimitationLevels.Width_Height_INPUT, _
                LimitationTypes.Modelless, _
                winProps.D59_SlabHeightFree _
            )
            ' The Contains check keeps a repeat run for the same results object from adding a
            ' second equal entry.
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If


        ' conditionMet is recomputed from scratch, so the French check runs whatever the English
        ' outcome was. Both limitations can be added only if both language conditions are true.
        conditionMet = winProps.DV58_CallHeightValue = -99 AndAlso IsVisible(winProps.D58_CallHeightFree)
        conditionMet = conditionMet AndAlso winProps.DV1_FrameHeightValue < 74 AndAlso IsVisible(winProps.D1_FrameHeightFree)
        If conditionMet Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = _
                    CustomCondition( _
                        "IsFrench", _
                        New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, _
                        wsProps.windowSet, winProps.oWindow) _
                    )
                winProps.CFNotSet_IsFrench = False
            End If
            conditionMet = winProps.CF_IsFrench
        End If

        If Not conditionMet Then
            conditionMet = winProps.DV58_CallHeightValue = -98 AndAlso IsVisible(winProps.D58_CallHeightFree)
            conditionMet = conditionMet AndAlso winProps.DV1_FrameHeightValue < 91 AndAlso IsVisible(winProps.D1_FrameHeightFree)
            If conditionMet Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = _
                        CustomCondition( _
                            "IsFrench", _
                            New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, _
                            wsProps.windowSet, winProps.oWindow) _
                        )
                    winProps.CFNotSet_IsFrench = False
                End If
                conditionMet = winProps.CF_IsFrench
            End If
        End If

        If Not conditionMet Then
            conditionMet = winProps.DV58_CallHeightValue = -97 AndAlso IsVisible(winProps.D58_CallHeightFree)
            conditionMet = conditionMet AndAlso winProps.DV1_FrameHeightValue < 79 AndAlso IsVisible(winProps.D1_FrameHeightFree)
            If conditionMet Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = _
                        CustomCondition( _
                            "IsFrench", _
                            New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, _
                            wsProps.windowSet, winProps.oWindow) _
                        )
                    winProps.CFNotSet_IsFrench = False
                End If
                conditionMet = winProps.CF_IsFrench
            End If
        End If

        If Not conditionMet Then
            conditionMet = winProps.DV58_CallHeightValue = -96 AndAlso IsVisible(winProps.D58_CallHeightFree)
            conditionMet = conditionMet AndAlso winProps.DV1_FrameHeightValue < 71.875F AndAlso IsVisible(winProps.D1_FrameHeightFree)
            If conditionMet Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = _
                        CustomCondition( _
                            "IsFrench", _
                            New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, _
                            wsProps.windowSet, winProps.oWindow) _
                        )
                    winProps.CFNotSet_IsFrench = False
                End If
                conditionMet = winProps.CF_IsFrench
            End If
        End If

        ' Same numeric alternatives as the English block, but this one raises message 61287 and
        ' depends on the cached French result.
        If conditionMet Then

            Dim lim As Limitations
            lim = CreateLimitation( _
                GetRuleMessage_61287, _
                LimitationLevels.Width_Height_INPUT, _
                LimitationTypes.Modelless, _
                winProps.D59_SlabHeightFree _
            )
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

    End Sub

    ''' <summary>
    ''' Adds a Vision_IMP limitation on the door panel steel slab style question for English (69132)
    ''' and another for French (69134), with no other condition.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R69133( _
            ByVal SourceCommon As MIREVELCommon, _
            ByVal gaProps As GrilleAppInfo_LIM, _
            ByVal wrapProps As WrapInfo_LIM, _
            ByVal winProps As WindowInfo_LIM, _
            ByVal wsProps As WindowSetInfo_LIM, _
            ByVal wgProps As WindowGroupInfo_LIM)

        ' Fills the English cache if no earlier rule has already done so. Otherwise the stored
        ' result from that rule is reused.
        If winProps.CFNotSet_IsEnglish Then
            winProps.CF_IsEnglish = _
                CustomCondition( _
                    "IsEnglish", _
                    New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, _
                    wsProps.windowSet, winProps.oWindow) _
                )
            winProps.CFNotSet_IsEnglish = False
        End If

        ' Checks the cached result directly, so the check above must run first or a stale or
        ' default CF_IsEnglish would be read.
        If winProps.CF_IsEnglish = True Then

            Dim lim As Limitations
            lim = CreateLimitation( _
                GetRuleMessage_69132, _
                LimitationLevels.Vision_IMP, _
                LimitationTypes.Modelless, _
                winProps.Q40_DoorPanel_SteelSlabStyle _
            )
            ' Links the limitation back to the question that caused it, alongside the question
            ' passed to CreateLimitation.
            lim.SetSourceWindowQuestions(winProps.Q40_DoorPanel_SteelSlabStyle)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If


        ' The French check is independent of the English one; a window for which both conditions
        ' hold gets both entries.
        If winProps.CFNotSet_IsFrench Then
            winProps.CF_IsFrench = _
                CustomCondition( _
                    "IsFrench", _
                    New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, _
                    wsProps.windowSet, winProps.oWindow) _
                )
            winProps.CFNotSet_IsFrench = False
        End If

        If winProps.CF_IsFrench = True Then

            Dim lim As Limitations
            lim = CreateLimitation( _
                GetRuleMessage_69134, _
                LimitationLevels.Vision_IMP, _
                LimitationTypes.Modelless, _
                winProps.Q40_DoorPanel_SteelSlabStyle _
            )
            lim.SetSourceWindowQuestions(winProps.Q40_DoorPanel_SteelSlabStyle)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

    End Sub

    ''' <summary>
    ''' Same pattern as R69133 but on the interior post material question. French is checked before
    ''' English, so when both hold, the French entry (69443) is added to the list before the English
    ''' one (69444).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R69445( _
            ByVal SourceCommon As MIREVELCommon, _
            ByVal gaProps As GrilleAppInfo_LIM, _
            ByVal wrapProps As WrapInfo_LIM, _
            ByVal winProps As WindowInfo_LIM, _
            ByVal wsProps As WindowSetInfo_LIM, _
            ByVal wgProps As WindowGroupInfo_LIM)

        ' Reuses the French result cached by an earlier rule such as R61286 or R69133 when it is
        ' already set.
        If winProps.CFNotSet_IsFrench Then
            winProps.CF_IsFrench = _
                CustomCondition( _
                    "IsFrench", _
                    New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, _
                    wsProps.windowSet, winProps.oWindow) _
                )
            winProps.CFNotSet_IsFrench = False
        End If

        If winProps.CF_IsFrench = True Then

            Dim lim As Limitations
            lim = CreateLimitation( _
                GetRuleMessage_69443, _
                LimitationLevels.Vision_IMP, _
                LimitationTypes.Modelless, _
                winProps.Q64_Frame_InteriorPostMaterial _
            )
            lim.SetSourceWindowQuestions(winProps.Q64_Frame_InteriorPostMaterial)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If


        If winProps.CFNotSet_IsEnglish Then
            winProps.CF_IsEnglish = _
                CustomCondition( _
                    "IsEnglish", _
                    New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, _
                    wsProps.windowSet, winProps.oWindow) _
                )
            winProps.CFNotSet_IsEnglish = False
        End If

        If winProps.CF_IsEnglish = True Then

            Dim lim As Limitations
            lim = CreateLimitation( _
                GetRuleMessage_69444, _
                LimitationLevels.Vision_IMP, _
                LimitationTypes.Modelless, _
                winProps.Q64_Frame_InteriorPostMaterial _
            )
            lim.SetSourceWindowQuestions(winProps.Q64_Frame_InteriorPostMaterial)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

    End Sub

    ''' <summary>
    ''' Always sends one glass-size limitation to a custom action, then adds up to four size and
    ''' height limitations based on the standard glazing type answer and the custom glass size and
    ''' height values.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R69724( _
            ByVal SourceCommon As MIREVELCommon, _
            ByVal gaProps As GrilleAppInfo_LIM, _
            ByVal wrapProps As WrapInfo_LIM, _
            ByVal winProps As WindowInfo_LIM, _
            ByVal wsProps As WindowSetInfo_LIM, _
            ByVal wgProps As WindowGroupInfo_LIM)


        ' The condition is fixed as True, so this block runs on every call, whatever the window's
        ' answers.
        If True Then

            Dim lim As Limitations
            lim = CreateLimitation( _
                GetRuleMessage_69723, _
                LimitationLevels.Vision_IMP, _
                LimitationTypes.Modelless, _
                winProps.Q66_DoorPanel_GlassSize _
            )
            lim.SetSourceWindowQuestions(winProps.Q66_DoorPanel_GlassSize)

            ' This limitation is not added to LimitationErrors here. It goes, together with
            ' SourceCommon and the window's context objects, to the action named
            ' "SetWindowToSpecialOrder_DoorCustomSize", which decides what to do with it.
            CustomAction( _
                "SetWindowToSpecialOrder_DoorCustomSize", _
                New CustomWindowLimitationActionParam(lim, SourceCommon, wgProps.windowGroup, wrapProps.oWrap, _
                wsProps.windowSet, winProps.oWindow))

        End If


        ' Worked example: answer "Niagara", custom size 80 and height 90 gives 80 > 70.866, so
        ' message 86774 is added, while 90 is not above 94.488, so 86775 is not. The answer must
        ' equal "Niagara" exactly, so "Niagara Vertical" does not match this branch.
        If winProps.QV67_DoorPanel_StandardGlazingTypeAnswer = "Niagara" AndAlso IsVisible(winProps.Q67_DoorPanel_StandardGlazingType) AndAlso _
            winProps.QV68_DoorPanel_CustomDoorGlassSizeFloatValue > 70.866F AndAlso IsVisible(winProps.Q68_DoorPanel_CustomDoorGlassSizeFreeNumeric) _
        Then

            Dim lim As Limitations
            lim = CreateLimitation( _
                GetRuleMessage_86774, _
                LimitationLevels.Width_Height_INPUT, _
                LimitationTypes.Modelless, _
                winProps.Q66_DoorPanel_GlassSize _
            )
            ' All three questions behind the rule are linked, so the limitation can point at the
            ' glass size, the glazing type and the value that exceeded the limit.
            lim.SetSourceWindowQuestions(winProps.Q66_DoorPanel_GlassSize, winProps.Q67_DoorPanel_StandardGlazingType, winProps.Q68_DoorPanel_CustomDoorGlassSizeFreeNumeric)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If


        ' The thresholds are swapped between the two glazing types: "Niagara Vertical" allows a
        ' size up to 94.488 but a height only up to 70.866, and "Niagara" the reverse.
        If winProps.QV67_DoorPanel_StandardGlazingTypeAnswer = "Niagara Vertical" AndAlso IsVisible(winProps.Q67_DoorPanel_StandardGlazingType) AndAlso _
            winProps.QV68_DoorPanel_CustomDoorGlassSizeFloatValue > 94.488F AndAlso IsVisible(winProps.Q68_DoorPanel_CustomDoorGlassSizeFreeNumeric) _
        Then

            Dim lim As Limitations
            lim = CreateLimitation( _
                GetRuleMessage_86776, _
                LimitationLevels.Width_Height_INPUT, _
                LimitationTypes.Modelless, _
                winProps.Q66_DoorPanel_GlassSize _
            )
            lim.SetSourceWindowQuestions(winProps.Q66_DoorPanel_GlassSize, winProps.Q67_DoorPanel_StandardGlazingType, winProps.Q68_DoorPanel_CustomDoorGlassSizeFreeNumeric)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If


        ' The height checks are separate from the size checks, so one window can get both a size
        ' entry and a height entry for the same glazing type.
        If winProps.QV67_DoorPanel_StandardGlazingTypeAnswer = "Niagara" AndAlso IsVisible(winProps.Q67_DoorPanel_StandardGlazingType) AndAlso _
            winProps.QV69_DoorPanel_CustomDoorGlassHeightFloatValue > 94.488F AndAlso IsVisible(winProps.Q69_DoorPanel_CustomDoorGlassHeightFreeNumeric) _
        Then

            Dim lim As Limitations
            lim = CreateLimitation( _
                GetRuleMessage_86775, _
                LimitationLevels.Width_Height_INPUT, _
                LimitationTypes.Modelless, _
                winProps.Q66_DoorPanel_GlassSize _
            )
            lim.SetSourceWindowQuestions(winProps.Q66_DoorPanel_GlassSize, winProps.Q67_DoorPanel_StandardGlazingType, winProps.Q69_DoorPanel_CustomDoorGlassHeightFreeNumeric)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If


        ' A value exactly equal to the threshold passes, because each check uses a strict
        ' greater-than.
        If winProps.QV67_DoorPanel_StandardGlazingTypeAnswer = "Niagara Vertical" AndAlso IsVisible(winProps.Q67_DoorPanel_StandardGlazingType) AndAlso _
            winProps.QV69_DoorPanel_CustomDoorGlassHeightFloatValue > 70.866F AndAlso IsVisible(winProps.Q69_DoorPanel_CustomDoorGlassHeightFreeNumeric) _
        Then

            Dim lim As Limitations
            lim = CreateLimitation( _
                GetRuleMessage_86777, _
                LimitationLevels.Width_Height_INPUT, _
                LimitationTypes.Modelless, _
                winProps.Q66_DoorPanel_GlassSize _
            )
            lim.SetSourceWindowQuestions(winProps.Q66_DoorPanel_GlassSize, winProps.Q67_DoorPanel_StandardGlazingType, winProps.Q69_DoorPanel_CustomDoorGlassHeightFreeNumeric)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

    End Sub

    ''' <summary>
    ''' Has the same structure and thresholds as R69724 but uses its own message numbers: 69728 for
    ''' the special-order action and 86778 to 86781 for the four size and height limits.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub ApplyRuleBasedLimitations_R69730( _
            ByVal SourceCommon As MIREVELCommon, _
            ByVal gaProps As GrilleAppInfo_LIM, _
            ByVal wrapProps As WrapInfo_LIM, _
            ByVal winProps As WindowInfo_LIM, _
            ByVal wsProps As WindowSetInfo_LIM, _
            ByVal wgProps As WindowGroupInfo_LIM)


        ' Like R69724, this runs on every call and builds a Vision_IMP limitation on the glass
        ' size question.
        If True Then

            Dim lim As Limitations
            lim = CreateLimitation( _
                GetRuleMessage_69728, _
                LimitationLevels.Vision_IMP, _
                LimitationTypes.Modelless, _
                winProps.Q66_DoorPanel_GlassSize _
            )
            lim.SetSourceWindowQuestions(winProps.Q66_DoorPanel_GlassSize)

            ' As in R69724, the limitation goes only to the special-order action, with
            ' SourceCommon passed along, and is not added to LimitationErrors here.
            CustomAction( _
                "SetWindowToSpecialOrder_DoorCustomSize", _
                New CustomWindowLimitationActionParam(lim, SourceCommon, wgProps.windowGroup, wrapProps.oWrap, _
                wsProps.windowSet, winProps.oWindow))

        End If


        ' "Niagara" with a custom size above 70.866 raises message 86778, and the entry is kept
        ' out of the list if an equal one is already there.
        If winProps.QV67_DoorPanel_StandardGlazingTypeAnswer = "Niagara" AndAlso IsVisible(winProps.Q67_DoorPanel_StandardGlazingType) AndAlso _
            winProps.QV68_DoorPanel_CustomDoorGlassSizeFloatValue > 70.866F AndAlso IsVisible(winProps.Q68_DoorPanel_CustomDoorGlassSizeFreeNumeric) _
        Then

            Dim lim As Limitations
            lim = CreateLimitation( _
                GetRuleMessage_86778, _
                LimitationLevels.Width_Height_INPUT, _
                LimitationTypes.Modelless, _
                winProps.Q66_DoorPanel_GlassSize _
            )
            lim.SetSourceWindowQuestions(winProps.Q66_DoorPanel_GlassSize, winProps.Q67_DoorPanel_StandardGlazingType, winProps.Q68_DoorPanel_CustomDoorGlassSizeFreeNumeric)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If


        ' "Niagara Vertical" uses the larger size threshold of 94.488, so a size of 80 raises
        ' 86778 for "Niagara" but nothing for this type.
        If winProps.QV67_DoorPanel_StandardGlazingTypeAnswer = "Niagara Vertical" AndAlso IsVisible(winProps.Q67_DoorPanel_StandardGlazingType) AndAlso _
            winProps.QV68_DoorPanel_CustomDoorGlassSizeFloatValue > 94.488F AndAlso IsVisible(winProps.Q68_DoorPanel_CustomDoorGlassSizeFreeNumeric) _
        Then

            Dim lim As Limitations
            lim = CreateLimitation( _
                GetRuleMessage_86779, _
                LimitationLevels.Width_Height_INPUT, _
                LimitationTypes.Modelless, _
                winProps.Q66_DoorPanel_GlassSize _
            )
            lim.SetSourceWindowQuestions(winProps.Q66_DoorPanel_GlassSize, winProps.Q67_DoorPanel_StandardGlazingType, winProps.Q68_DoorPanel_CustomDoorGlassSizeFreeNumeric)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If


        ' Height limit for "Niagara" is 94.488; a visible height of 95 raises message 86780.
        If winProps.QV67_DoorPanel_StandardGlazingTypeAnswer = "Niagara" AndAlso IsVisible(winProps.Q67_DoorPanel_StandardGlazingType) AndAlso _
            winProps.QV69_DoorPanel_CustomDoorGlassHeightFloatValue > 94.488F AndAlso IsVisible(winProps.Q69_DoorPanel_CustomDoorGlassHeightFreeNumeric) _
        Then

            Dim lim As Limitations
            lim = CreateLimitation( _
                GetRuleMessage_86780, _
                LimitationLevels.Width_Height_INPUT, _
                LimitationTypes.Modelless, _
                winProps.Q66_DoorPanel_GlassSize _
            )
            lim.SetSourceWindowQuestions(winProps.Q66_DoorPanel_GlassSize, winProps.Q67_DoorPanel_StandardGlazingType, winProps.Q69_DoorPanel_CustomDoorGlassHeightFreeNumeric)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If


        ' Height limit for "Niagara Vertical" is 70.866; a visible height of 71 raises message
        ' 86781 even though it would pass for "Niagara".
        If winProps.QV67_DoorPanel_StandardGlazingTypeAnswer = "Niagara Vertical" AndAlso IsVisible(winProps.Q67_DoorPanel_StandardGlazingType) AndAlso _
            winProps.QV69_DoorPanel_CustomDoorGlassHeightFloatValue > 70.866F AndAlso IsVisible(winProps.Q69_DoorPanel_CustomDoorGlassHeightFreeNumeric) _
        Then

            Dim lim As Limitations
            lim = CreateLimitation( _
                GetRuleMessage_86781, _
                LimitationLevels.Width_Height_INPUT, _
                LimitationTypes.Modelless, _
                winProps.Q66_DoorPanel_GlassSize _
            )
            lim.SetSourceWindowQuestions(winProps.Q66_DoorPanel_GlassSize, winProps.Q67_DoorPanel_StandardGlazingType, winProps.Q69_DoorPanel_CustomDoorGlassHeightFreeNumeric)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

    End Sub

#End Region


End Class
