' Runs a fixed sequence of product rules against one window's configuration and records each rule
' that fires as a limitation in a shared error list. Each rule first tests answer strings, numeric
' values and question visibility read from winProps. Only when those pass does it consult named
' custom conditions, whose results are cached on winProps through paired CF_ and CFNotSet_ fields,
' so each is computed at most once while its flag stays cleared. Blocks guarded by "If Not
' conditionMet" act as OR alternatives within one rule, and most rules come in pairs that differ
' only in the language condition and the message. A rule that fires builds a limitation with
' CreateLimitation, attaches its source questions, and adds it to SourceCommon.LimitationErrors
' unless an equal one is already present.
Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations

    ''' <summary>
    ''' Evaluates twenty rules in a fixed top-to-bottom order for the window described by winProps.
    ''' wgProps, wrapProps and wsProps are read only to build the parameter passed to
    ''' CustomCondition, and SourceCommon receives the results. Nothing is returned; the method
    ''' mutates the custom-condition caches on winProps and the LimitationErrors list. Calling it
    ''' again on the same objects reuses the cached conditions and relies on the Contains checks to
    ''' avoid adding equal limitations twice.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub ApplyRuleBasedLimitations_S3(ByVal SourceCommon As MIREVELCommon, ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)
        ' Rule 60299, first branch. It needs a panel width of at most 29.75 (inclusive, so 29.75
        ' passes and 29.76 fails), an internal-only answer of exactly "No", and a slab style that
        ' contains neither "Flush" nor "Narrow" and is not "Unanswered". It also needs a visible
        ' custom bore height strictly between 0 and 43.875.
        Dim conditionMet As Boolean = winProps.DV35_PanelWidthValue <= 29.75F
        conditionMet = conditionMet AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No"
        ' String.IsNullOrEmpty must come first. OrElse short-circuits, so IndexOf is never called
        ' on Nothing, and a missing or empty slab style counts as containing neither word. IndexOf
        ' matches anywhere in the answer and ignores case, so any answer containing "flush" in any
        ' letter case fails this test.
        conditionMet = conditionMet AndAlso (String.IsNullOrEmpty(winProps.QV40_DoorPanel_SteelSlabStyleAnswer) OrElse winProps.QV40_DoorPanel_SteelSlabStyleAnswer.IndexOf("Flush", StringComparison.InvariantCultureIgnoreCase) < 0)
        conditionMet = conditionMet AndAlso (String.IsNullOrEmpty(winProps.QV40_DoorPanel_SteelSlabStyleAnswer) OrElse winProps.QV40_DoorPanel_SteelSlabStyleAnswer.IndexOf("Narrow", StringComparison.InvariantCultureIgnoreCase) < 0)
        ' VB string comparison treats Nothing as an empty string, so a missing slab style also
        ' passes this inequality.
        conditionMet = conditionMet AndAlso winProps.QV40_DoorPanel_SteelSlabStyleAnswer <> "Unanswered"
        ' The custom bore height question must be visible; a hidden question fails the branch
        ' whatever value it holds. Because the test is a strict less-than, 43.875 fails and 40.0
        ' passes.
        conditionMet = conditionMet AndAlso winProps.QV43_Hardware_CustomBoreHeightFloatValue < 43.875F AndAlso IsVisible(winProps.Q43_Hardware_CustomBoreHeightFreeNumeric)
        ' The strict greater-than-zero bound means a bore height of 0, or any negative value,
        ' never triggers this branch.
        conditionMet = conditionMet AndAlso winProps.QV43_Hardware_CustomBoreHeightFloatValue > 0.0F AndAlso IsVisible(winProps.Q43_Hardware_CustomBoreHeightFreeNumeric)
        ' The language condition is consulted only after every field test has passed, so
        ' CustomCondition is not called for windows the answers already rule out.
        If conditionMet Then
            ' Lazy cache: a true CFNotSet_IsFrench means CF_IsFrench has not yet been computed for
            ' this winProps. Once it is computed and the flag cleared, every later IsFrench check
            ' in this method reuses the stored value.
            If winProps.CFNotSet_IsFrench Then
                ' CustomCondition receives the window group, wrap, window set and window objects
                ' rather than winProps, and its result for this name is stored back on winProps.
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                ' The flag is cleared only after the assignment. If CustomCondition throws, the
                ' flag stays set and the next check would call it again.
                winProps.CFNotSet_IsFrench = False
            End If
            ' The language result replaces the true from the field tests, so the branch fires only
            ' for French windows. A false here lets the next alternative branch run.
            conditionMet = winProps.CF_IsFrench
        End If
        ' Second alternative of rule 60299, tried only when the first failed. It repeats the same
        ' field tests but wants a custom bore height above 47.375. Heights from 43.875 through
        ' 47.375 satisfy neither range; for example, 45.0 fails both branches.
        If Not conditionMet Then
            conditionMet = winProps.DV35_PanelWidthValue <= 29.75F
            conditionMet = conditionMet AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No"
            conditionMet = conditionMet AndAlso (String.IsNullOrEmpty(winProps.QV40_DoorPanel_SteelSlabStyleAnswer) OrElse winProps.QV40_DoorPanel_SteelSlabStyleAnswer.IndexOf("Flush", StringComparison.InvariantCultureIgnoreCase) < 0)
            conditionMet = conditionMet AndAlso (String.IsNullOrEmpty(winProps.QV40_DoorPanel_SteelSlabStyleAnswer) OrElse winProps.QV40_DoorPanel_SteelSlabStyleAnswer.IndexOf("Narrow", StringComparison.InvariantCultureIgnoreCase) < 0)
            conditionMet = conditionMet AndAlso winProps.QV40_DoorPanel_SteelSlabStyleAnswer <> "Unanswered"
            conditionMet = conditionMet AndAlso winProps.QV43_Hardware_CustomBoreHeightFloatValue > 47.375F AndAlso IsVisible(winProps.Q43_Hardware_CustomBoreHeightFreeNumeric)
            conditionMet = conditionMet AndAlso winProps.QV43_Hardware_CustomBoreHeightFloatValue > 0.0F AndAlso IsVisible(winProps.Q43_Hardware_CustomBoreHeightFreeNumeric)
            If conditionMet Then
                ' If an earlier branch already computed IsFrench as false, the cached false is
                ' reused without a second CustomCondition call, so this branch ends false as well.
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                conditionMet = winProps.CF_IsFrench
            End If
        End If
        ' Third alternative. Instead of a custom bore height, it requires a visible bore height
        ' answer of exactly "Standard Height From Bottom" and a panel height below 77 (76.9
        ' passes, 77.0 fails). The width and slab-style tests are the same as in the other
        ' branches.
        If Not conditionMet Then
            conditionMet = winProps.DV35_PanelWidthValue <= 29.75F
            conditionMet = conditionMet AndAlso winProps.DV36_PanelHeightValue < 77.0F
            conditionMet = conditionMet AndAlso winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No"
            conditionMet = conditionMet AndAlso (String.IsNullOrEmpty(winProps.QV40_DoorPanel_SteelSlabStyleAnswer) OrElse winProps.QV40_DoorPanel_SteelSlabStyleAnswer.IndexOf("Flush", StringComparison.InvariantCultureIgnoreCase) < 0)
            conditionMet = conditionMet AndAlso (String.IsNullOrEmpty(winProps.QV40_DoorPanel_SteelSlabStyleAnswer) OrElse winProps.QV40_DoorPanel_SteelSlabStyleAnswer.IndexOf("Narrow", StringComparison.InvariantCultureIgnoreCase) < 0)
            conditionMet = conditionMet AndAlso winProps.QV40_DoorPanel_SteelSlabStyleAnswer <> "Unanswered"
            conditionMet = conditionMet AndAlso winProps.QV44_Hardware_BoreHeightAnswer = "Standard Height From Bottom" AndAlso IsVisible(winProps.Q44_Hardware_BoreHeight)
            If conditionMet Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                conditionMet = winProps.CF_IsFrench
            End If
        End If
        ' If any of the three branches ends true, one Error-level limitation is raised.
        If conditionMet Then
            Dim limitation_60299 As Limitations
            ' The limitation is anchored on the bore height question even when one of the first
            ' two branches, which test the custom bore height instead, made the rule fire.
            limitation_60299 = CreateLimitation(GetRuleMessage_60299(), LimitationLevels.Error, LimitationTypes.NotSet, winProps.Q44_Hardware_BoreHeight)
            limitation_60299.SetSourceWindowQuestions(winProps.Q44_Hardware_BoreHeight, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly, winProps.Q40_DoorPanel_SteelSlabStyle, winProps.Q43_Hardware_CustomBoreHeightFreeNumeric)
            ' Contains relies on the equality defined by Limitations. The add is skipped only when
            ' an equal limitation is already in the list, for example from an earlier run of this
            ' method on the same SourceCommon.
            If Not SourceCommon.LimitationErrors.Contains(limitation_60299) Then
                SourceCommon.LimitationErrors.Add(limitation_60299)
            End If
        End If

        ' Rule 60958 starts with a plain assignment rather than AndAlso, so the previous rule's
        ' outcome never carries over; every rule below resets conditionMet the same way. The rule
        ' needs the exact, visible mini-blind glazing answer, a paint answer other than
        ' "Unanswered" or "No", and then IsEnglish.
        conditionMet = winProps.QV45_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" AndAlso IsVisible(winProps.Q45_DoorPanel_StandardGlazingMethod)
        ' A missing paint answer passes both inequality tests, because VB compares Nothing as an
        ' empty string.
        conditionMet = conditionMet AndAlso winProps.QV16_ColorFinish_PaintAnswer <> "Unanswered"
        conditionMet = conditionMet AndAlso winProps.QV16_ColorFinish_PaintAnswer <> "No"
        If conditionMet Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ' IsEnglish is cached the same way as IsFrench, through CFNotSet_IsEnglish and
            ' CF_IsEnglish.
            conditionMet = winProps.CF_IsEnglish
        End If
        If conditionMet Then
            Dim limitation_60958 As Limitations
            ' This Prevent-level limitation is anchored on the glass type question, which is not
            ' itself tested. The glazing and paint questions that were tested are listed as
            ' sources.
            limitation_60958 = CreateLimitation(GetRuleMessage_60958(), LimitationLevels.Prevent, LimitationTypes.NotSet, winProps.Q47_Glass_GlassType)
            limitation_60958.SetSourceWindowQuestions(winProps.Q47_Glass_GlassType, winProps.Q45_DoorPanel_StandardGlazingMethod, winProps.Q16_ColorFinish_Paint)
            If Not SourceCommon.LimitationErrors.Contains(limitation_60958) Then
                SourceCommon.LimitationErrors.Add(limitation_60958)
            End If
        End If

        ' Rule 57862 repeats the 60958 test with IsFrench in place of IsEnglish and raises its own
        ' message for the same source questions.
        conditionMet = winProps.QV45_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" AndAlso IsVisible(winProps.Q45_DoorPanel_StandardGlazingMethod)
        conditionMet = conditionMet AndAlso winProps.QV16_ColorFinish_PaintAnswer <> "Unanswered"
        conditionMet = conditionMet AndAlso winProps.QV16_ColorFinish_PaintAnswer <> "No"
        If conditionMet Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            conditionMet = winProps.CF_IsFrench
        End If
        If conditionMet Then
            Dim limitation_57862 As Limitations
            limitation_57862 = CreateLimitation(GetRuleMessage_57862(), LimitationLevels.Prevent, LimitationTypes.NotSet, winProps.Q47_Glass_GlassType)
            limitation_57862.SetSourceWindowQuestions(winProps.Q47_Glass_GlassType, winProps.Q45_DoorPanel_StandardGlazingMethod, winProps.Q16_ColorFinish_Paint)
            If Not SourceCommon.LimitationErrors.Contains(limitation_57862) Then
                SourceCommon.LimitationErrors.Add(limitation_57862)
            End If
        End If

        ' Rule 61138 has no field test, so IsEnglish is always evaluated here. After this block
        ' CF_IsEnglish is set for every window that reaches it, and every later English check is a
        ' cache read.
        If winProps.CFNotSet_IsEnglish Then
            winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
            winProps.CFNotSet_IsEnglish = False
        End If
        conditionMet = winProps.CF_IsEnglish
        If conditionMet Then
            ' ValidateCommodityOptions is reached here only for English windows. Its cache is
            ' shared with rule 61140 below.
            If winProps.CFNotSet_ValidateCommodityOptions Then
                winProps.CF_ValidateCommodityOptions = CustomCondition("ValidateCommodityOptions", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_ValidateCommodityOptions = False
            End If
            ' The rule fires when the validation returns false. A true result from CustomCondition
            ' means no limitation.
            conditionMet = Not winProps.CF_ValidateCommodityOptions
        End If
        If conditionMet Then
            Dim limitation_61138 As Limitations
            limitation_61138 = CreateLimitation(GetRuleMessage_61138(), LimitationLevels.Error, LimitationTypes.NotSet, winProps.Q31_UnitType_CommodityDoor)
            limitation_61138.SetSourceWindowQuestions(winProps.Q31_UnitType_CommodityDoor)
            If Not SourceCommon.LimitationErrors.Contains(limitation_61138) Then
                SourceCommon.LimitationErrors.Add(limitation_61138)
            End If
        End If

        ' Rule 61140 mirrors 61138 with the language test negated. CF_IsEnglish is already cached
        ' above and is not reassigned in between. So a window whose ValidateCommodityOptions is
        ' false gets exactly one of 61138 or 61140, never both.
        If winProps.CFNotSet_IsEnglish Then
            winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
            winProps.CFNotSet_IsEnglish = False
        End If
        conditionMet = Not winProps.CF_IsEnglish
        If conditionMet Then
            ' For a non-English window, this is where ValidateCommodityOptions is first computed.
            ' For an English window, rule 61138 already cached it.
            If winProps.CFNotSet_ValidateCommodityOptions Then
                winProps.CF_ValidateCommodityOptions = CustomCondition("ValidateCommodityOptions", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_ValidateCommodityOptions = False
            End If
            conditionMet = Not winProps.CF_ValidateCommodityOptions
        End If
        If conditionMet Then
            Dim limitation_61140 As Limitations
            limitation_61140 = CreateLimitation(GetRuleMessage_61140(), LimitationLevels.Error, LimitationTypes.NotSet, winProps.Q31_UnitType_CommodityDoor)
            limitation_61140.SetSourceWindowQuestions(winProps.Q31_UnitType_CommodityDoor)
            If Not SourceCommon.LimitationErrors.Contains(limitation_61140) Then
                SourceCommon.LimitationErrors.Add(limitation_61140)
            End If
        End If

        ' Rules 61139 and 61141 repeat the English/non-English split for ValidateBoxToBoxOptions
        ' and are anchored on the mulling construction method question. A false validation again
        ' yields exactly one of the two.
        If winProps.CFNotSet_IsEnglish Then
            winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
            winProps.CFNotSet_IsEnglish = False
        End If
        conditionMet = winProps.CF_IsEnglish
        If conditionMet Then
            If winProps.CFNotSet_ValidateBoxToBoxOptions Then
                winProps.CF_ValidateBoxToBoxOptions = CustomCondition("ValidateBoxToBoxOptions", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_ValidateBoxToBoxOptions = False
            End If
            ' As with the commodity check, only a false validation raises the limitation.
            conditionMet = Not winProps.CF_ValidateBoxToBoxOptions
        End If
        If conditionMet Then
            Dim limitation_61139 As Limitations
            limitation_61139 = CreateLimitation(GetRuleMessage_61139(), LimitationLevels.Error, LimitationTypes.NotSet, winProps.Q48_UnitType_MullingConstructionMethod)
            limitation_61139.SetSourceWindowQuestions(winProps.Q48_UnitType_MullingConstructionMethod)
            If Not SourceCommon.LimitationErrors.Contains(limitation_61139) Then
                SourceCommon.LimitationErrors.Add(limitation_61139)
            End If
        End If

        ' Not CF_IsEnglish covers every window whose cached IsEnglish is false, not just French
        ' ones.
        If winProps.CFNotSet_IsEnglish Then
            winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
            winProps.CFNotSet_IsEnglish = False
        End If
        conditionMet = Not winProps.CF_IsEnglish
        If conditionMet Then
            If winProps.CFNotSet_ValidateBoxToBoxOptions Then
                winProps.CF_ValidateBoxToBoxOptions = CustomCondition("ValidateBoxToBoxOptions", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_ValidateBoxToBoxOptions = False
            End If
            ' If rule 61139 did not run the box-to-box check (a non-English window), it is
            ' computed here for the first time.
            conditionMet = Not winProps.CF_ValidateBoxToBoxOptions
        End If
        If conditionMet Then
            Dim limitation_61141 As Limitations
            limitation_61141 = CreateLimitation(GetRuleMessage_61141(), LimitationLevels.Error, LimitationTypes.NotSet, winProps.Q48_UnitType_MullingConstructionMethod)
            limitation_61141.SetSourceWindowQuestions(winProps.Q48_UnitType_MullingConstructionMethod)
            If Not SourceCommon.LimitationErrors.Contains(limitation_61141) Then
                SourceCommon.LimitationErrors.Add(limitation_61141)
            End If
        End If

        ' Rule 64996 fires for a visible "Smooth" fiberglass texture together with a visible paint
        ' answer of "No", on English windows.
        conditionMet = winProps.QV49_UnitType_FiberglassDoorTextureAnswer = "Smooth" AndAlso IsVisible(winProps.Q49_UnitType_FiberglassDoorTexture)
        ' Unlike the paint tests in rules 60958 and 57862, this one also requires the paint
        ' question to be visible.
        conditionMet = conditionMet AndAlso winProps.QV16_ColorFinish_PaintAnswer = "No" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
        If conditionMet Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            conditionMet = winProps.CF_IsEnglish
        End If
        If conditionMet Then
            Dim limitation_64996 As Limitations
            ' This Prevent-level limitation is anchored on the stain question, while the texture
            ' and paint questions that were tested are listed as sources.
            limitation_64996 = CreateLimitation(GetRuleMessage_64996(), LimitationLevels.Prevent, LimitationTypes.NotSet, winProps.Q50_ColorFinish_Stain)
            limitation_64996.SetSourceWindowQuestions(winProps.Q50_ColorFinish_Stain, winProps.Q49_UnitType_FiberglassDoorTexture, winProps.Q16_ColorFinish_Paint)
            If Not SourceCommon.LimitationErrors.Contains(limitation_64996) Then
                SourceCommon.LimitationErrors.Add(limitation_64996)
            End If
        End If

        ' Rule 65003 is the French counterpart of 64996, with the same test and source questions.
        conditionMet = winProps.QV49_UnitType_FiberglassDoorTextureAnswer = "Smooth" AndAlso IsVisible(winProps.Q49_UnitType_FiberglassDoorTexture)
        conditionMet = conditionMet AndAlso winProps.QV16_ColorFinish_PaintAnswer = "No" AndAlso IsVisible(winProps.Q16_ColorFinish_Paint)
        If conditionMet Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            conditionMet = winProps.CF_IsFrench
        End If
        If conditionMet Then
            Dim limitation_65003 As Limitations
            limitation_65003 = CreateLimitation(GetRuleMessage_65003(), LimitationLevels.Prevent, LimitationTypes.NotSet, winProps.Q50_ColorFinish_Stain)
            limitation_65003.SetSourceWindowQuestions(winProps.Q50_ColorFinish_Stain, winProps.Q49_UnitType_FiberglassDoorTexture, winProps.Q16_ColorFinish_Paint)
            If Not SourceCommon.LimitationErrors.Contains(limitation_65003) Then
                SourceCommon.LimitationErrors.Add(limitation_65003)
            End If
        End If

        ' Rule 64994 needs a frame answer that is not "Mastergrain Frame"; there is no visibility
        ' test, so "Unanswered" or Nothing passes. It also needs a visible staining mode other
        ' than "Unanswered" or "No Staining", and then IsEnglish.
        conditionMet = Not (winProps.QV51_UnitType_MastergrainFrameAnswer = "Mastergrain Frame")
        conditionMet = conditionMet AndAlso winProps.QV52_ColorFinish_StainingmodeAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
        conditionMet = conditionMet AndAlso winProps.QV52_ColorFinish_StainingmodeAnswer <> "No Staining" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
        If conditionMet Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            conditionMet = winProps.CF_IsEnglish
        End If
        If conditionMet Then
            Dim limitation_64994 As Limitations
            limitation_64994 = CreateLimitation(GetRuleMessage_64994(), LimitationLevels.Prevent, LimitationTypes.NotSet, winProps.Q50_ColorFinish_Stain)
            limitation_64994.SetSourceWindowQuestions(winProps.Q50_ColorFinish_Stain, winProps.Q51_UnitType_MastergrainFrame, winProps.Q52_ColorFinish_Stainingmode)
            If Not SourceCommon.LimitationErrors.Contains(limitation_64994) Then
                SourceCommon.LimitationErrors.Add(limitation_64994)
            End If
        End If

        ' Rule 64995 is the French counterpart of 64994.
        conditionMet = Not (winProps.QV51_UnitType_MastergrainFrameAnswer = "Mastergrain Frame")
        conditionMet = conditionMet AndAlso winProps.QV52_ColorFinish_StainingmodeAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
        conditionMet = conditionMet AndAlso winProps.QV52_ColorFinish_StainingmodeAnswer <> "No Staining" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
        If conditionMet Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            conditionMet = winProps.CF_IsFrench
        End If
        If conditionMet Then
            Dim limitation_64995 As Limitations
            limitation_64995 = CreateLimitation(GetRuleMessage_64995(), LimitationLevels.Prevent, LimitationTypes.NotSet, winProps.Q50_ColorFinish_Stain)
            limitation_64995.SetSourceWindowQuestions(winProps.Q50_ColorFinish_Stain, winProps.Q51_UnitType_MastergrainFrame, winProps.Q52_ColorFinish_Stainingmode)
            If Not SourceCommon.LimitationErrors.Contains(limitation_64995) Then
                SourceCommon.LimitationErrors.Add(limitation_64995)
            End If
        End If

        ' Rule 62698 fires when the staining mode is active and exactly one fiberglass slab side
        ' is painted. This branch covers exterior "Paint" with interior "No Paint". With both
        ' sides "Paint", both branches fail; that case belongs to rule 62694.
        conditionMet = winProps.QV52_ColorFinish_StainingmodeAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
        conditionMet = conditionMet AndAlso winProps.QV52_ColorFinish_StainingmodeAnswer <> "No Staining" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
        conditionMet = conditionMet AndAlso winProps.QV53_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q53_ColorFinish_ExteriorFiberglassSlabPainting)
        conditionMet = conditionMet AndAlso winProps.QV54_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "No Paint" AndAlso IsVisible(winProps.Q54_ColorFinish_InteriorFiberglassSlabPainting)
        If conditionMet Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            conditionMet = winProps.CF_IsEnglish
        End If
        ' This branch covers the opposite split, exterior "No Paint" with interior "Paint". It
        ' runs even when the first branch failed only because IsEnglish was false, in which case
        ' the cached false makes it fail too.
        If Not conditionMet Then
            conditionMet = winProps.QV52_ColorFinish_StainingmodeAnswer <> "No Staining" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
            conditionMet = conditionMet AndAlso winProps.QV52_ColorFinish_StainingmodeAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
            ' Example: staining mode active, exterior "No Paint", interior "Paint", all visible,
            ' on an English window, makes this branch true and raises 62698.
            conditionMet = conditionMet AndAlso winProps.QV53_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "No Paint" AndAlso IsVisible(winProps.Q53_ColorFinish_ExteriorFiberglassSlabPainting)
            conditionMet = conditionMet AndAlso winProps.QV54_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q54_ColorFinish_InteriorFiberglassSlabPainting)
            If conditionMet Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                conditionMet = winProps.CF_IsEnglish
            End If
        End If
        If conditionMet Then
            Dim limitation_62698 As Limitations
            limitation_62698 = CreateLimitation(GetRuleMessage_62698(), LimitationLevels.Prevent, LimitationTypes.NotSet, winProps.Q50_ColorFinish_Stain)
            limitation_62698.SetSourceWindowQuestions(winProps.Q50_ColorFinish_Stain, winProps.Q52_ColorFinish_Stainingmode, winProps.Q53_ColorFinish_ExteriorFiberglassSlabPainting, winProps.Q54_ColorFinish_InteriorFiberglassSlabPainting)
            If Not SourceCommon.LimitationErrors.Contains(limitation_62698) Then
                SourceCommon.LimitationErrors.Add(limitation_62698)
            End If
        End If

        ' Rule 62699 is the French counterpart of 62698, with the same two one-side-painted
        ' splits.
        conditionMet = winProps.QV52_ColorFinish_StainingmodeAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
        conditionMet = conditionMet AndAlso winProps.QV52_ColorFinish_StainingmodeAnswer <> "No Staining" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
        conditionMet = conditionMet AndAlso winProps.QV53_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q53_ColorFinish_ExteriorFiberglassSlabPainting)
        conditionMet = conditionMet AndAlso winProps.QV54_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "No Paint" AndAlso IsVisible(winProps.Q54_ColorFinish_InteriorFiberglassSlabPainting)
        If conditionMet Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            conditionMet = winProps.CF_IsFrench
        End If
        If Not conditionMet Then
            conditionMet = winProps.QV52_ColorFinish_StainingmodeAnswer <> "No Staining" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
            conditionMet = conditionMet AndAlso winProps.QV52_ColorFinish_StainingmodeAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
            conditionMet = conditionMet AndAlso winProps.QV53_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "No Paint" AndAlso IsVisible(winProps.Q53_ColorFinish_ExteriorFiberglassSlabPainting)
            conditionMet = conditionMet AndAlso winProps.QV54_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q54_ColorFinish_InteriorFiberglassSlabPainting)
            If conditionMet Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                conditionMet = winProps.CF_IsFrench
            End If
        End If
        If conditionMet Then
            Dim limitation_62699 As Limitations
            limitation_62699 = CreateLimitation(GetRuleMessage_62699(), LimitationLevels.Prevent, LimitationTypes.NotSet, winProps.Q50_ColorFinish_Stain)
            limitation_62699.SetSourceWindowQuestions(winProps.Q50_ColorFinish_Stain, winProps.Q52_ColorFinish_Stainingmode, winProps.Q53_ColorFinish_ExteriorFiberglassSlabPainting, winProps.Q54_ColorFinish_InteriorFiberglassSlabPainting)
            If Not SourceCommon.LimitationErrors.Contains(limitation_62699) Then
                SourceCommon.LimitationErrors.Add(limitation_62699)
            End If
        End If

        ' Rule 62694 fires when both slab sides are "Paint" and the staining mode is active.
        ' Unlike the one-side rules above, it is raised at Error level rather than Prevent.
        conditionMet = winProps.QV52_ColorFinish_StainingmodeAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
        conditionMet = conditionMet AndAlso winProps.QV52_ColorFinish_StainingmodeAnswer <> "No Staining" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
        conditionMet = conditionMet AndAlso winProps.QV53_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q53_ColorFinish_ExteriorFiberglassSlabPainting)
        conditionMet = conditionMet AndAlso winProps.QV54_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q54_ColorFinish_InteriorFiberglassSlabPainting)
        If conditionMet Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            conditionMet = winProps.CF_IsEnglish
        End If
        If conditionMet Then
            Dim limitation_62694 As Limitations
            limitation_62694 = CreateLimitation(GetRuleMessage_62694(), LimitationLevels.Error, LimitationTypes.NotSet, winProps.Q50_ColorFinish_Stain)
            limitation_62694.SetSourceWindowQuestions(winProps.Q50_ColorFinish_Stain, winProps.Q52_ColorFinish_Stainingmode, winProps.Q53_ColorFinish_ExteriorFiberglassSlabPainting, winProps.Q54_ColorFinish_InteriorFiberglassSlabPainting)
            If Not SourceCommon.LimitationErrors.Contains(limitation_62694) Then
                SourceCommon.LimitationErrors.Add(limitation_62694)
            End If
        End If

        ' Rule 62695 is the French counterpart of 62694.
        conditionMet = winProps.QV52_ColorFinish_StainingmodeAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
        conditionMet = conditionMet AndAlso winProps.QV52_ColorFinish_StainingmodeAnswer <> "No Staining" AndAlso IsVisible(winProps.Q52_ColorFinish_Stainingmode)
        conditionMet = conditionMet AndAlso winProps.QV53_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q53_ColorFinish_ExteriorFiberglassSlabPainting)
        conditionMet = conditionMet AndAlso winProps.QV54_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "Paint" AndAlso IsVisible(winProps.Q54_ColorFinish_InteriorFiberglassSlabPainting)
        If conditionMet Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            conditionMet = winProps.CF_IsFrench
        End If
        If conditionMet Then
            Dim limitation_62695 As Limitations
            limitation_62695 = CreateLimitation(GetRuleMessage_62695(), LimitationLevels.Error, LimitationTypes.NotSet, winProps.Q50_ColorFinish_Stain)
            limitation_62695.SetSourceWindowQuestions(winProps.Q50_ColorFinish_Stain, winProps.Q52_ColorFinish_Stainingmode, winProps.Q53_ColorFinish_ExteriorFiberglassSlabPainting, winProps.Q54_ColorFinish_InteriorFiberglassSlabPainting)
            If Not SourceCommon.LimitationErrors.Contains(limitation_62695) Then
                SourceCommon.LimitationErrors.Add(limitation_62695)
            End If
        End If

        ' Rule 61386 compares sill depth with the chosen standard jamb width. It applies to any
        ' window whose sPType does not contain "sliding" in any letter case; an empty or missing
        ' sPType passes. The doubled quote in each literal stands for one quote character, so the
        ' answer text contains an inch mark.
        conditionMet = String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        conditionMet = conditionMet AndAlso winProps.QV28_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
        ' For the 4 5/8 jamb, the sill depth must be visible, positive and below 4.5625. A depth
        ' of 4.5 triggers; 4.5625 and 4.6 do not.
        conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue < 4.5625F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
        conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue > 0.0F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
        If conditionMet Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            conditionMet = winProps.CF_IsEnglish
        End If
        ' Each alternative tries the next jamb width with its own limit. The jamb answer can equal
        ' at most one of the four literals, so at most one branch can pass its field tests.
        ' Example: jamb "5 1/2" with sill depth 5.25 passes here; 5.5 does not, because the test
        ' is strict.
        If Not conditionMet Then
            conditionMet = String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            conditionMet = conditionMet AndAlso winProps.QV28_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
            conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue < 5.5F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
            conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue > 0.0F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
            If conditionMet Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                conditionMet = winProps.CF_IsEnglish
            End If
        End If
        ' For the third width the limit is 6.5625: a sill depth of 6.5 triggers and 6.6 does not.
        If Not conditionMet Then
            conditionMet = String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            conditionMet = conditionMet AndAlso winProps.QV28_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
            conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue < 6.5625F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
            conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue > 0.0F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
            If conditionMet Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                conditionMet = winProps.CF_IsEnglish
            End If
        End If
        ' For the fourth width the limit is 7.25: a sill depth of 7.0 triggers and 7.25 does not.
        If Not conditionMet Then
            conditionMet = String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            conditionMet = conditionMet AndAlso winProps.QV28_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
            conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue < 7.25F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
            conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue > 0.0F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
            If conditionMet Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                conditionMet = winProps.CF_IsEnglish
            End If
        End If
        ' Any of the four width and depth combinations raises this limitation, anchored on the
        ' jamb width, with the sill depth question listed as a second source.
        If conditionMet Then
            Dim limitation_61386 As Limitations
            limitation_61386 = CreateLimitation(GetRuleMessage_61386(), LimitationLevels.Error, LimitationTypes.NotSet, winProps.Q28_Frame_JambWidth)
            limitation_61386.SetSourceWindowQuestions(winProps.Q28_Frame_JambWidth, winProps.Q55_Frame_SillDepthFreeNumeric)
            If Not SourceCommon.LimitationErrors.Contains(limitation_61386) Then
                SourceCommon.LimitationErrors.Add(limitation_61386)
            End If
        End If

        ' Rule 61394 repeats the four jamb and sill-depth branches of 61386 with IsFrench. Thanks
        ' to the cache, the language condition is computed at most once across all of them.
        conditionMet = String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        conditionMet = conditionMet AndAlso winProps.QV28_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
        conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue < 4.5625F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
        conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue > 0.0F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
        If conditionMet Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            conditionMet = winProps.CF_IsFrench
        End If
        If Not conditionMet Then
            conditionMet = String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            conditionMet = conditionMet AndAlso winProps.QV28_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
            conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue < 5.5F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
            conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue > 0.0F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
            If conditionMet Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                conditionMet = winProps.CF_IsFrench
            End If
        End If
        If Not conditionMet Then
            conditionMet = String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            conditionMet = conditionMet AndAlso winProps.QV28_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
            conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue < 6.5625F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
            conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue > 0.0F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
            If conditionMet Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                conditionMet = winProps.CF_IsFrench
            End If
        End If
        If Not conditionMet Then
            conditionMet = String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0
            conditionMet = conditionMet AndAlso winProps.QV28_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
            conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue < 7.25F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
            conditionMet = conditionMet AndAlso winProps.QV55_Frame_SillDepthFloatValue > 0.0F AndAlso IsVisible(winProps.Q55_Frame_SillDepthFreeNumeric)
            If conditionMet Then
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                conditionMet = winProps.CF_IsFrench
            End If
        End If
        If conditionMet Then
            Dim limitation_61394 As Limitations
            limitation_61394 = CreateLimitation(GetRuleMessage_61394(), LimitationLevels.Error, LimitationTypes.NotSet, winProps.Q28_Frame_JambWidth)
            limitation_61394.SetSourceWindowQuestions(winProps.Q28_Frame_JambWidth, winProps.Q55_Frame_SillDepthFreeNumeric)
            If Not SourceCommon.LimitationErrors.Contains(limitation_61394) Then
                SourceCommon.LimitationErrors.Add(limitation_61394)
            End If
        End If

        ' Rule 62219 needs a visible "Handicapped" sill on an English window and fires only when
        ' ValidateCommercialSillVSJamb returns false. The sill-versus-jamb check follows the
        ' language test, so this block does not compute it for non-English windows.
        conditionMet = winProps.QV56_Frame_SillTypeAnswer = "Handicapped" AndAlso IsVisible(winProps.Q56_Frame_SillType)
        If conditionMet Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            conditionMet = winProps.CF_IsEnglish
        End If
        If conditionMet Then
            ' This cache is shared with rule 62220 below, so the CustomCondition call for this
            ' name runs at most once per winProps while its flag stays cleared.
            If winProps.CFNotSet_ValidateCommercialSillVSJamb Then
                winProps.CF_ValidateCommercialSillVSJamb = CustomCondition("ValidateCommercialSillVSJamb", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_ValidateCommercialSillVSJamb = False
            End If
            ' The result is inverted: a passing validation suppresses the limitation.
            conditionMet = Not winProps.CF_ValidateCommercialSillVSJamb
        End If
        If conditionMet Then
            Dim limitation_62219 As Limitations
            limitation_62219 = CreateLimitation(GetRuleMessage_62219(), LimitationLevels.Error, LimitationTypes.NotSet, winProps.Q56_Frame_SillType)
            limitation_62219.SetSourceWindowQuestions(winProps.Q56_Frame_SillType)
            If Not SourceCommon.LimitationErrors.Contains(limitation_62219) Then
                SourceCommon.LimitationErrors.Add(limitation_62219)
            End If
        End If

        ' Rule 62220 is the French counterpart of 62219, with the same inverted validation.
        conditionMet = winProps.QV56_Frame_SillTypeAnswer = "Handicapped" AndAlso IsVisible(winProps.Q56_Frame_SillType)
        If conditionMet Then
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            conditionMet = winProps.CF_IsFrench
        End If
        If conditionMet Then
            If winProps.CFNotSet_ValidateCommercialSillVSJamb Then
                winProps.CF_ValidateCommercialSillVSJamb = CustomCondition("ValidateCommercialSillVSJamb", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_ValidateCommercialSillVSJamb = False
            End If
            conditionMet = Not winProps.CF_ValidateCommercialSillVSJamb
        End If
        If conditionMet Then
            Dim limitation_62220 As Limitations
            limitation_62220 = CreateLimitation(GetRuleMessage_62220(), LimitationLevels.Error, LimitationTypes.NotSet, winProps.Q56_Frame_SillType)
            limitation_62220.SetSourceWindowQuestions(winProps.Q56_Frame_SillType)
            If Not SourceCommon.LimitationErrors.Contains(limitation_62220) Then
                SourceCommon.LimitationErrors.Add(limitation_62220)
            End If
        End If

        ' Rule 62795 needs a visible custom overall jamb width strictly above 10.5 (10.5 fails,
        ' 10.51 passes) and a visible "Handicapped" sill, on English windows. The first three
        ' branches accept the brickmould or nail-fin answers "Unanswered", "None" and "Nail Fin
        ' Only" for any swing orientation.
        conditionMet = winProps.QV57_Frame_CustomJambOverallWidthFloatValue > 10.5F AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)
        conditionMet = conditionMet AndAlso winProps.QV56_Frame_SillTypeAnswer = "Handicapped" AndAlso IsVisible(winProps.Q56_Frame_SillType)
        conditionMet = conditionMet AndAlso winProps.QV26_Frame_BrickmouldorNailFinAnswer = "Unanswered" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)
        If conditionMet Then
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            conditionMet = winProps.CF_IsEnglish
        End If
        If Not conditionMet Then
            conditionMet = winProps.QV57_Frame_CustomJambOverallWidthFloatValue > 10.5F AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)
            conditionMet = conditionMet AndAlso winProps.QV56_Frame_SillTypeAnswer = "Handicapped" AndAlso IsVisible(winProps.Q56_Frame_SillType)
            ' This branch has the same width and sill tests as the first, with the answer "None".
            conditionMet = conditionMet AndAlso winProps.QV26_Frame_BrickmouldorNailFinAnswer = "None" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)
            If conditionMet Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                conditionMet = winProps.CF_IsEnglish
            End If
        End If
        If Not conditionMet Then
            conditionMet = winProps.QV57_Frame_CustomJambOverallWidthFloatValue > 10.5F AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)
            conditionMet = conditionMet AndAlso winProps.QV56_Frame_SillTypeAnswer = "Handicapped" AndAlso IsVisible(winProps.Q56_Frame_SillType)
            ' This branch has the same width and sill tests again, with the answer "Nail Fin
            ' Only".
            conditionMet = conditionMet AndAlso winProps.QV26_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)
            If conditionMet Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                conditionMet = winProps.CF_IsEnglish
            End If
        End If
        ' The fourth branch covers every other brickmould or nail-fin answer, but only when the
        ' swing orientation question is visible and answered "Outswing". Given the width, sill and
        ' English tests, an outswing window triggers with any answer on a visible brickmould
        ' question, while other orientations trigger only for the three answers above.
        If Not conditionMet Then
            conditionMet = winProps.QV20_UnitType_SwingOrientationAnswer = "Outswing" AndAlso IsVisible(winProps.Q20_UnitType_SwingOrientation)
            conditionMet = conditionMet AndAlso winProps.QV57_Frame_CustomJambOverallWidthFloatValue > 10.5F AndAlso IsVisible(winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric)
            conditionMet = conditionMet AndAlso winProps.QV56_Frame_SillTypeAnswer = "Handicapped" AndAlso IsVisible(winProps.Q56_Frame_SillType)
            ' These three inequalities exclude exactly the values handled by the first three
            ' branches, so no answer is accepted by two branches.
            conditionMet = conditionMet AndAlso winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)
            conditionMet = conditionMet AndAlso winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)
            conditionMet = conditionMet AndAlso winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)
            If conditionMet Then
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                conditionMet = winProps.CF_IsEnglish
            End If
        End If
        ' The swing orientation question is listed as a source even though only the fourth branch
        ' reads it.
        If conditionMet Then
            Dim limitation_62795 As Limitations
            limitation_62795 = CreateLimitation(GetRuleMessage_62795(), LimitationLevels.Error, LimitationTypes.NotSet, winProps.Q56_Frame_SillType)
            limitation_62795.SetSourceWindowQuestions(winProps.Q56_Frame_SillType, winProps.Q57_Frame_CustomJambOverallWidthFreeNumeric, winProps.Q26_Frame_BrickmouldorNailFin, winProps.Q20_UnitType_SwingOrientation)
            If Not SourceCommon.LimitationErrors.Contains(limitation_62795) Then
                SourceCommon.LimitationErrors.Add(limitation_62795)
            End If
        End If
    End Sub

End Class
