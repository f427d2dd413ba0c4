' Checks one door or window configuration against a fixed set of product rules and records a
' limitation for each rule whose conditions all hold. The method reads answer strings, numeric
' values, product-type codes and question visibility from the per-window property bag, plus one
' grille answer from the grille-app bag. It appends each matching limitation to
' SourceCommon.LimitationErrors unless an equal one is already present. Every rule appears twice,
' once gated on the IsEnglish custom condition and once on IsFrench, each with its own message
' getter. Both language conditions are computed on first need through CustomCondition and cached
' on winProps, so all the rules share that state. Option Strict Off allows implicit narrowing
' conversions and late binding throughout the file.
Option Strict Off

Imports WeltaRia.CommonModule
Imports ZALDETIA.Shared
Imports System


Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations


    ''' <summary>
    ''' Runs the rules in order. Each rule builds ruleApplies from answer comparisons joined with
    ''' AndAlso, so evaluation stops at the first failing test. Some rules then try further
    ''' condition sets under If Not ruleApplies. Each rule narrows its verdict by the cached
    ''' language flag, then creates, tags and adds the limitation. Every rule overwrites ruleApplies
    ''' at its start, so one rule's result never reaches the next. Order matters only for which rule
    ''' first triggers a language evaluation and for the order of entries in the list. wrapProps,
    ''' wsProps and wgProps serve only to build the language-condition parameter.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
     Private Sub ApplyRuleBasedLimitations_S1(ByVal SourceCommon As WeltaRia.MIREVELCommon, ByVal gaProps As GeneratedScript_CalcLimitations.GrilleAppInfo_LIM, ByVal wrapProps As GeneratedScript_CalcLimitations.WrapInfo_LIM, ByVal winProps As GeneratedScript_CalcLimitations.WindowInfo_LIM, ByVal wsProps As GeneratedScript_CalcLimitations.WindowSetInfo_LIM, ByVal wgProps As GeneratedScript_CalcLimitations.WindowGroupInfo_LIM)
        ' Reused by every rule. Each assignment replaces the previous object, which has already
        ' been added to the list or skipped by then.
        Dim tempLimit As Limitations
        ' Verdict for the rule being evaluated. Every comparison is folded in with AndAlso, and
        ' the language check replaces it at the end.
        Dim ruleApplies As Boolean
        'GRLNewDoNot177
        ruleApplies = Not (Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        ' The preceding assignment is true when sPType is null or empty, or does not contain
        ' Sliding in any letter case. For example, a type string starting with SLIDING gives
        ' IndexOf 0 and switches the rule off. The height test is strict against a Single literal,
        ' so a frame height of exactly 87.625 does not trigger and 87.63 does. The METRO one-time
        ' package type is excluded outright.
        ruleApplies = ruleApplies AndAlso winProps.iPType <> WeltaRia.ProductTypes.METRO_OneTimeGossetPackage AndAlso winProps.DV1_FrameHeightValue > 87.625!
        ' Fiberglass must match exactly, case included, and the slab-material question must be
        ' visible. A Fiberglass answer stored on a hidden question does not count.
        ruleApplies = ruleApplies AndAlso winProps.QV3_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(winProps.Q3_UnitType_SlabMaterial)
        ' Excludes the three multipoint hardware answers and the Unanswered placeholder. Any other
        ' hardware answer lets the rule continue, including one not named here.
        ruleApplies = ruleApplies AndAlso winProps.QV5_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed" AndAlso winProps.QV5_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed (Active Only)" AndAlso winProps.QV5_Hardware_HardwareTypeAnswer <> "MP Active / Dummy Handleset Semi-Active" AndAlso winProps.QV5_Hardware_HardwareTypeAnswer <> "Unanswered"
        ' The language gate comes last, so CustomCondition runs only after every product condition
        ' has already passed. If no rule ever gets this far, the condition is never evaluated.
        If ruleApplies Then
            ' CFNotSet_IsEnglish marks CF_IsEnglish as not yet computed. Once the flag is cleared,
            ' every later rule in this method reads the stored value instead of calling
            ' CustomCondition again.
            If winProps.CFNotSet_IsEnglish = True Then
                ' The parameter bundles the window group, wrap, window set and window, so the
                ' named condition receives the whole hierarchy around this window.
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                ' Cleared only after the result is stored. If CustomCondition throws, the flag
                ' stays set and the value is not treated as computed.
                winProps.CFNotSet_IsEnglish = False
            End If
            ' Replaces the verdict rather than combining it with AndAlso. Reaching this line
            ' already means the product conditions held, so the language flag alone decides.
            ruleApplies = winProps.CF_IsEnglish
        End If
        If ruleApplies Then
            ' The limitation is reported on the hinge-type question at the Common level as a
            ' Rule-type limitation. Its text comes from a message getter unique to this English
            ' copy.
            tempLimit = CreateLimitation(GetRuleMessage_56470(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q6_Hardware_HingeType)
            ' Records the questions behind the limitation: hinge type first, then the
            ' slab-material and hardware-type questions whose answers were tested above.
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q6_Hardware_HingeType, winProps.Q3_UnitType_SlabMaterial, winProps.Q5_Hardware_HardwareType})
            ' Contains keeps an entry equal to one already in the list from being added twice,
            ' whatever added the first one. Equality is decided by the Limitation type, not by
            ' this method.
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot177
        'GRLNewDoNot177
        ruleApplies = Not (Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        ' Second copy of the same rule with identical product conditions, gated on IsFrench and
        ' using its own message. If both language conditions were true, both limitations would be
        ' added.
        ruleApplies = ruleApplies AndAlso winProps.iPType <> WeltaRia.ProductTypes.METRO_OneTimeGossetPackage AndAlso winProps.DV1_FrameHeightValue > 87.625!
        ruleApplies = ruleApplies AndAlso winProps.QV3_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(winProps.Q3_UnitType_SlabMaterial)
        ruleApplies = ruleApplies AndAlso winProps.QV5_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed" AndAlso winProps.QV5_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed (Active Only)" AndAlso winProps.QV5_Hardware_HardwareTypeAnswer <> "MP Active / Dummy Handleset Semi-Active" AndAlso winProps.QV5_Hardware_HardwareTypeAnswer <> "Unanswered"
        If ruleApplies Then
            ' Separate cache for the French condition, following the same not-set flag pattern as
            ' the English one.
            If winProps.CFNotSet_IsFrench = True Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        If ruleApplies Then
            ' Same level, reporting question and source list as the English copy; only the message
            ' getter differs.
            tempLimit = CreateLimitation(GetRuleMessage_56471(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q6_Hardware_HingeType)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q6_Hardware_HingeType, winProps.Q3_UnitType_SlabMaterial, winProps.Q5_Hardware_HardwareType})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot177
        'GRLNewDoNot179
        ruleApplies = winProps.QV8_Frame_FrameThicknessAnswer = "1 1/2"""
        ' The thickness compared just above is 1 1/2 followed by an inch mark; VB doubles a quote
        ' inside a literal. If this first alternative fails, the block below tries 1 5/8.
        If ruleApplies Then
            If winProps.CFNotSet_IsFrench = True Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        ' Alternatives are OR'd, and this branch runs only when the first one did not produce
        ' true. The language flag is cached, so if the first alternative failed only on language,
        ' this one fails too. The net rule is: thickness is 1 1/2 or 1 5/8 inches, and the French
        ' condition holds.
        If Not ruleApplies Then
            ' Exact, case-sensitive comparison that includes the inch mark.
            ruleApplies = winProps.QV8_Frame_FrameThicknessAnswer = "1 5/8"""
            If ruleApplies Then
                If winProps.CFNotSet_IsFrench = True Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ruleApplies = winProps.CF_IsFrench
            End If
        End If
        If ruleApplies Then
            ' Reported on the frame-thickness question, the only question this rule reads, which
            ' is also its sole source.
            tempLimit = CreateLimitation(GetRuleMessage_57179(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q8_Frame_FrameThickness)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q8_Frame_FrameThickness})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot179
        'GRLNewDoNot179
        ruleApplies = winProps.QV8_Frame_FrameThicknessAnswer = "1 1/2"""
        ' English copy of the thickness rule, with the same two alternatives and its own message
        ' getter.
        If ruleApplies Then
            If winProps.CFNotSet_IsEnglish = True Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        ' Reached for a 1 5/8 inch frame, or when English is false. In the second case the cached
        ' false value fails this branch as well.
        If Not ruleApplies Then
            ruleApplies = winProps.QV8_Frame_FrameThicknessAnswer = "1 5/8"""
            If ruleApplies Then
                If winProps.CFNotSet_IsEnglish = True Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                ruleApplies = winProps.CF_IsEnglish
            End If
        End If
        If ruleApplies Then
            tempLimit = CreateLimitation(GetRuleMessage_57180(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q8_Frame_FrameThickness)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q8_Frame_FrameThickness})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot179
        'GRLNewDoNot180
        ruleApplies = winProps.QV10_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line" AndAlso IsVisible(winProps.Q10_DoorPanel_DoorGlassFamily)
        ruleApplies = ruleApplies AndAlso winProps.QV10_DoorPanel_DoorGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding" AndAlso IsVisible(winProps.Q10_DoorPanel_DoorGlassFamily)
        ruleApplies = ruleApplies AndAlso winProps.QV10_DoorPanel_DoorGlassFamilyAnswer <> "Standard Quick Ship" AndAlso IsVisible(winProps.Q10_DoorPanel_DoorGlassFamily)
        ' The moulding answer must equal Flat Resin Glass Moulding exactly, and its own question
        ' must be visible too.
        ruleApplies = ruleApplies AndAlso winProps.QV11_DoorPanel_GlassMouldingAnswer = "Flat Resin Glass Moulding" AndAlso IsVisible(winProps.Q11_DoorPanel_GlassMoulding)
        If ruleApplies Then
            If winProps.CFNotSet_IsEnglish = True Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        If ruleApplies Then
            ' Reported on the glass-moulding question, with the door glass family listed as the
            ' second source.
            tempLimit = CreateLimitation(GetRuleMessage_57332(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q11_DoorPanel_GlassMoulding)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q11_DoorPanel_GlassMoulding, winProps.Q10_DoorPanel_DoorGlassFamily})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot180
        'GRLNewDoNot180
        ruleApplies = winProps.QV10_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line" AndAlso IsVisible(winProps.Q10_DoorPanel_DoorGlassFamily)
        ruleApplies = ruleApplies AndAlso winProps.QV10_DoorPanel_DoorGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding" AndAlso IsVisible(winProps.Q10_DoorPanel_DoorGlassFamily)
        ruleApplies = ruleApplies AndAlso winProps.QV10_DoorPanel_DoorGlassFamilyAnswer <> "Standard Quick Ship" AndAlso IsVisible(winProps.Q10_DoorPanel_DoorGlassFamily)
        ruleApplies = ruleApplies AndAlso winProps.QV11_DoorPanel_GlassMouldingAnswer = "Flat Resin Glass Moulding" AndAlso IsVisible(winProps.Q11_DoorPanel_GlassMoulding)
        If ruleApplies Then
            If winProps.CFNotSet_IsFrench = True Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        If ruleApplies Then
            tempLimit = CreateLimitation(GetRuleMessage_57333(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q11_DoorPanel_GlassMoulding)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q11_DoorPanel_GlassMoulding, winProps.Q10_DoorPanel_DoorGlassFamily})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot180
        'GRLNewDoNot181
        ruleApplies = winProps.QV13_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Complete Line" AndAlso IsVisible(winProps.Q13_SidelitePanel_SideliteGlassFamily)
        ruleApplies = ruleApplies AndAlso winProps.QV13_SidelitePanel_SideliteGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding" AndAlso IsVisible(winProps.Q13_SidelitePanel_SideliteGlassFamily)
        ruleApplies = ruleApplies AndAlso winProps.QV13_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Quick Ship" AndAlso IsVisible(winProps.Q13_SidelitePanel_SideliteGlassFamily)
        ruleApplies = ruleApplies AndAlso winProps.QV14_SidelitePanel_SideliteGlassMouldingAnswer = "Flat Resin Glass Moulding" AndAlso IsVisible(winProps.Q14_SidelitePanel_SideliteGlassMoulding)
        If ruleApplies Then
            If winProps.CFNotSet_IsFrench = True Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        If ruleApplies Then
            ' Reported on the sidelite moulding question, with the sidelite glass family as the
            ' second source.
            tempLimit = CreateLimitation(GetRuleMessage_57334(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q14_SidelitePanel_SideliteGlassMoulding)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q14_SidelitePanel_SideliteGlassMoulding, winProps.Q13_SidelitePanel_SideliteGlassFamily})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot181
        'GRLNewDoNot181
        ruleApplies = winProps.QV13_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Complete Line" AndAlso IsVisible(winProps.Q13_SidelitePanel_SideliteGlassFamily)
        ruleApplies = ruleApplies AndAlso winProps.QV13_SidelitePanel_SideliteGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding" AndAlso IsVisible(winProps.Q13_SidelitePanel_SideliteGlassFamily)
        ruleApplies = ruleApplies AndAlso winProps.QV13_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Quick Ship" AndAlso IsVisible(winProps.Q13_SidelitePanel_SideliteGlassFamily)
        ruleApplies = ruleApplies AndAlso winProps.QV14_SidelitePanel_SideliteGlassMouldingAnswer = "Flat Resin Glass Moulding" AndAlso IsVisible(winProps.Q14_SidelitePanel_SideliteGlassMoulding)
        If ruleApplies Then
            If winProps.CFNotSet_IsEnglish = True Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        If ruleApplies Then
            tempLimit = CreateLimitation(GetRuleMessage_57335(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q14_SidelitePanel_SideliteGlassMoulding)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q14_SidelitePanel_SideliteGlassMoulding, winProps.Q13_SidelitePanel_SideliteGlassFamily})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot181
        'GRLNewDoNot183
        ruleApplies = winProps.QV16_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winProps.QV16_ColorFinish_PaintAnswer <> "No" AndAlso gaProps.QV17_ga_PaintGrillesAnswer = "No"
        If ruleApplies Then
            If winProps.CFNotSet_IsFrench = True Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        ' Second alternative: grille painting left Unanswered. Together the two fire in French
        ' when the unit is painted and grille painting is No or Unanswered. Any other grille
        ' answer suppresses the rule.
        If Not ruleApplies Then
            ruleApplies = winProps.QV16_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winProps.QV16_ColorFinish_PaintAnswer <> "No" AndAlso gaProps.QV17_ga_PaintGrillesAnswer = "Unanswered"
            If ruleApplies Then
                If winProps.CFNotSet_IsFrench = True Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ruleApplies = winProps.CF_IsFrench
            End If
        End If
        If ruleApplies Then
            ' Only the window's paint question is listed as a source. The grille answer that also
            ' decides the rule is read from gaProps.
            tempLimit = CreateLimitation(GetRuleMessage_57571(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q16_ColorFinish_Paint)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q16_ColorFinish_Paint})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot183
        'GRLNewDoNot183
        ruleApplies = winProps.QV16_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winProps.QV16_ColorFinish_PaintAnswer <> "No" AndAlso gaProps.QV17_ga_PaintGrillesAnswer = "No"
        If ruleApplies Then
            If winProps.CFNotSet_IsEnglish = True Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        If Not ruleApplies Then
            ruleApplies = winProps.QV16_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winProps.QV16_ColorFinish_PaintAnswer <> "No" AndAlso gaProps.QV17_ga_PaintGrillesAnswer = "Unanswered"
            If ruleApplies Then
                If winProps.CFNotSet_IsEnglish = True Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                ruleApplies = winProps.CF_IsEnglish
            End If
        End If
        ' Reached when either grille alternative passed together with the English condition.
        If ruleApplies Then
            tempLimit = CreateLimitation(GetRuleMessage_57572(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q16_ColorFinish_Paint)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q16_ColorFinish_Paint})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot183
        'GRLNewDoNot184
        ruleApplies = winProps.iPType <> WeltaRia.ProductTypes.METRO_OneTimeGossetPackage AndAlso winProps.QV18_Frame_CustomExteriorJambExtensionDepthFloatValue > 5! AndAlso IsVisible(winProps.Q18_Frame_CustomExteriorJambExtensionDepthFreeNumeric)
        If ruleApplies Then
            If winProps.CFNotSet_IsFrench = True Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        If ruleApplies Then
            ' Unlike the earlier rules, this one uses LimitationLevels.Product. It is reported on
            ' the custom jamb overall width question, with the depth question as the second
            ' source.
            tempLimit = CreateLimitation(GetRuleMessage_57675(), LimitationLevels.Product, LimitationTypes.Rule, winProps.Q19_Frame_CustomJambOverallWidth)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q19_Frame_CustomJambOverallWidth, winProps.Q18_Frame_CustomExteriorJambExtensionDepthFreeNumeric})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot184
        'GRLNewDoNot184
        ruleApplies = winProps.iPType <> WeltaRia.ProductTypes.METRO_OneTimeGossetPackage AndAlso winProps.QV18_Frame_CustomExteriorJambExtensionDepthFloatValue > 5! AndAlso IsVisible(winProps.Q18_Frame_CustomExteriorJambExtensionDepthFreeNumeric)
        If ruleApplies Then
            If winProps.CFNotSet_IsEnglish = True Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        If ruleApplies Then
            tempLimit = CreateLimitation(GetRuleMessage_57676(), LimitationLevels.Product, LimitationTypes.Rule, winProps.Q19_Frame_CustomJambOverallWidth)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q19_Frame_CustomJambOverallWidth, winProps.Q18_Frame_CustomExteriorJambExtensionDepthFreeNumeric})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot184
        'GRLNewDoNot185
        ruleApplies = winProps.QV20_UnitType_SwingOrientationAnswer = "Outswing" AndAlso winProps.QV21_Frame_ExteriorFrameMaterialAnswer = "Wood" AndAlso winProps.QV22_Frame_PVCMultipurposemouldingAnswer <> "Unanswered" AndAlso winProps.QV22_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper"
        If ruleApplies Then
            If winProps.CFNotSet_IsFrench = True Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        If ruleApplies Then
            ' Reported on the moulding question, with swing orientation and exterior frame
            ' material as supporting sources.
            tempLimit = CreateLimitation(GetRuleMessage_57824(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q22_Frame_PVCMultipurposemoulding)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q22_Frame_PVCMultipurposemoulding, winProps.Q20_UnitType_SwingOrientation, winProps.Q21_Frame_ExteriorFrameMaterial})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot185
        'GRLNewDoNot185
        ruleApplies = winProps.QV20_UnitType_SwingOrientationAnswer = "Outswing" AndAlso winProps.QV21_Frame_ExteriorFrameMaterialAnswer = "Wood" AndAlso winProps.QV22_Frame_PVCMultipurposemouldingAnswer <> "Unanswered" AndAlso winProps.QV22_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper"
        If ruleApplies Then
            If winProps.CFNotSet_IsEnglish = True Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        If ruleApplies Then
            tempLimit = CreateLimitation(GetRuleMessage_57825(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q22_Frame_PVCMultipurposemoulding)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q22_Frame_PVCMultipurposemoulding, winProps.Q20_UnitType_SwingOrientation, winProps.Q21_Frame_ExteriorFrameMaterial})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot185
        'GRLNewDoNot186
        ruleApplies = winProps.iBasePType = WeltaRia.ProductTypes.ALU_DoubleSwingOutswingPatioDoor AndAlso winProps.QV20_UnitType_SwingOrientationAnswer = "Outswing" AndAlso IsVisible(winProps.Q20_UnitType_SwingOrientation)
        ruleApplies = ruleApplies AndAlso winProps.QV24_Screen_ScreenOptionAnswer = "One Screen" AndAlso IsVisible(winProps.Q24_Screen_ScreenOption)
        If ruleApplies Then
            If winProps.CFNotSet_IsEnglish = True Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        ' Example: a thick-variant door answered Outswing and One Screen fails the first
        ' product-type test, reaches this branch, and fires if the English condition holds.
        If Not ruleApplies Then
            ruleApplies = winProps.iBasePType = WeltaRia.ProductTypes.ALU_DoubleSwingOutswingPatioDoorThick AndAlso winProps.QV20_UnitType_SwingOrientationAnswer = "Outswing" AndAlso IsVisible(winProps.Q20_UnitType_SwingOrientation)
            ruleApplies = ruleApplies AndAlso winProps.QV24_Screen_ScreenOptionAnswer = "One Screen" AndAlso IsVisible(winProps.Q24_Screen_ScreenOption)
            If ruleApplies Then
                If winProps.CFNotSet_IsEnglish = True Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                ruleApplies = winProps.CF_IsEnglish
            End If
        End If
        If ruleApplies Then
            ' Reported on the screen-option question, with swing orientation as the second source.
            tempLimit = CreateLimitation(GetRuleMessage_76079(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q24_Screen_ScreenOption)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q24_Screen_ScreenOption, winProps.Q20_UnitType_SwingOrientation})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot186
        'GRLNewDoNot186
        ruleApplies = winProps.iBasePType = WeltaRia.ProductTypes.ALU_DoubleSwingOutswingPatioDoor AndAlso winProps.QV20_UnitType_SwingOrientationAnswer = "Outswing" AndAlso IsVisible(winProps.Q20_UnitType_SwingOrientation)
        ruleApplies = ruleApplies AndAlso winProps.QV24_Screen_ScreenOptionAnswer = "One Screen" AndAlso IsVisible(winProps.Q24_Screen_ScreenOption)
        If ruleApplies Then
            If winProps.CFNotSet_IsFrench = True Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        If Not ruleApplies Then
            ruleApplies = winProps.iBasePType = WeltaRia.ProductTypes.ALU_DoubleSwingOutswingPatioDoorThick AndAlso winProps.QV20_UnitType_SwingOrientationAnswer = "Outswing" AndAlso IsVisible(winProps.Q20_UnitType_SwingOrientation)
            ruleApplies = ruleApplies AndAlso winProps.QV24_Screen_ScreenOptionAnswer = "One Screen" AndAlso IsVisible(winProps.Q24_Screen_ScreenOption)
            If ruleApplies Then
                If winProps.CFNotSet_IsFrench = True Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ruleApplies = winProps.CF_IsFrench
            End If
        End If
        ' Reached when either product-type alternative passed together with the French condition.
        If ruleApplies Then
            tempLimit = CreateLimitation(GetRuleMessage_76080(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q24_Screen_ScreenOption)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q24_Screen_ScreenOption, winProps.Q20_UnitType_SwingOrientation})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot186
        'GRLNewDoNot187
        ruleApplies = winProps.QV25_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground" AndAlso IsVisible(winProps.Q25_Frame_SillExtendedtositbrickmould)
        If ruleApplies Then
            If winProps.CFNotSet_IsEnglish = True Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        If ruleApplies Then
            ' Reported on the sill question, the only question this rule reads.
            tempLimit = CreateLimitation(GetRuleMessage_58996(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q25_Frame_SillExtendedtositbrickmould)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q25_Frame_SillExtendedtositbrickmould})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot187
        'GRLNewDoNot187
        ruleApplies = winProps.QV25_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground" AndAlso IsVisible(winProps.Q25_Frame_SillExtendedtositbrickmould)
        If ruleApplies Then
            If winProps.CFNotSet_IsFrench = True Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        If ruleApplies Then
            tempLimit = CreateLimitation(GetRuleMessage_58997(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q25_Frame_SillExtendedtositbrickmould)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q25_Frame_SillExtendedtositbrickmould})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot187
        'GRLNewDoNot188
        ruleApplies = winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)
        ruleApplies = ruleApplies AndAlso winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)
        ruleApplies = ruleApplies AndAlso winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)
        ruleApplies = ruleApplies AndAlso winProps.QV27_Frame_SillExtensionAnswer = "None" AndAlso IsVisible(winProps.Q27_Frame_SillExtension)
        If ruleApplies Then
            If winProps.CFNotSet_IsEnglish = True Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        If ruleApplies Then
            ' Reported on the sill-extension question, with the brickmould or nail-fin question as
            ' the second source.
            tempLimit = CreateLimitation(GetRuleMessage_58998(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q27_Frame_SillExtension)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q27_Frame_SillExtension, winProps.Q26_Frame_BrickmouldorNailFin})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot188
        'GRLNewDoNot188
        ruleApplies = winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)
        ruleApplies = ruleApplies AndAlso winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)
        ruleApplies = ruleApplies AndAlso winProps.QV26_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso IsVisible(winProps.Q26_Frame_BrickmouldorNailFin)
        ruleApplies = ruleApplies AndAlso winProps.QV27_Frame_SillExtensionAnswer = "None" AndAlso IsVisible(winProps.Q27_Frame_SillExtension)
        If ruleApplies Then
            If winProps.CFNotSet_IsFrench = True Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        If ruleApplies Then
            tempLimit = CreateLimitation(GetRuleMessage_58999(), LimitationLevels.Common, LimitationTypes.Rule, winProps.Q27_Frame_SillExtension)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q27_Frame_SillExtension, winProps.Q26_Frame_BrickmouldorNailFin})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot188
        'GRLNewDoNot189
        ruleApplies = winProps.QV28_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
        ruleApplies = ruleApplies AndAlso winProps.QV25_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground" AndAlso IsVisible(winProps.Q25_Frame_SillExtendedtositbrickmould)
        ' A not-equal test. For a 4 5/8 jamb, a sill depth of 4 9/16 passes silently and any other
        ' visible answer triggers. Every step also requires visibility, so a hidden sill-depth
        ' question stops the alternative.
        ruleApplies = ruleApplies AndAlso winProps.QV29_Frame_SillDepthAnswer <> "4 9/16""" AndAlso IsVisible(winProps.Q29_Frame_SillDepth)
        If ruleApplies Then
            If winProps.CFNotSet_IsFrench = True Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            ruleApplies = winProps.CF_IsFrench
        End If
        ' Tried only when the previous alternative did not yield true. The jamb width answer can
        ' equal at most one of the four width strings, so at most one alternative can pass its
        ' answer tests.
        If Not ruleApplies Then
            ruleApplies = winProps.QV28_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
            ruleApplies = ruleApplies AndAlso winProps.QV25_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground" AndAlso IsVisible(winProps.Q25_Frame_SillExtendedtositbrickmould)
            ruleApplies = ruleApplies AndAlso winProps.QV29_Frame_SillDepthAnswer <> "5 1/2""" AndAlso IsVisible(winProps.Q29_Frame_SillDepth)
            If ruleApplies Then
                If winProps.CFNotSet_IsFrench = True Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ruleApplies = winProps.CF_IsFrench
            End If
        End If
        ' Third pairing: a 6 5/8 jamb expects a 6 9/16 sill depth.
        If Not ruleApplies Then
            ruleApplies = winProps.QV28_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
            ruleApplies = ruleApplies AndAlso winProps.QV25_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground" AndAlso IsVisible(winProps.Q25_Frame_SillExtendedtositbrickmould)
            ruleApplies = ruleApplies AndAlso winProps.QV29_Frame_SillDepthAnswer <> "6 9/16""" AndAlso IsVisible(winProps.Q29_Frame_SillDepth)
            If ruleApplies Then
                If winProps.CFNotSet_IsFrench = True Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ruleApplies = winProps.CF_IsFrench
            End If
        End If
        ' Last pairing: a 7 1/4 jamb expects a matching 7 1/4 sill depth. If this fails too, no
        ' limitation is added.
        If Not ruleApplies Then
            ruleApplies = winProps.QV28_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
            ruleApplies = ruleApplies AndAlso winProps.QV25_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground" AndAlso IsVisible(winProps.Q25_Frame_SillExtendedtositbrickmould)
            ruleApplies = ruleApplies AndAlso winProps.QV29_Frame_SillDepthAnswer <> "7 1/4""" AndAlso IsVisible(winProps.Q29_Frame_SillDepth)
            If ruleApplies Then
                If winProps.CFNotSet_IsFrench = True Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                ruleApplies = winProps.CF_IsFrench
            End If
        End If
        If ruleApplies Then
            ' Product-level limitation reported on the sill depth, with jamb width and the
            ' flush-sill question listed as sources.
            tempLimit = CreateLimitation(GetRuleMessage_80735(), LimitationLevels.Product, LimitationTypes.Rule, winProps.Q29_Frame_SillDepth)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q29_Frame_SillDepth, winProps.Q28_Frame_JambWidth, winProps.Q25_Frame_SillExtendedtositbrickmould})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot189
        'GRLNewDoNot189
        ruleApplies = winProps.QV28_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
        ruleApplies = ruleApplies AndAlso winProps.QV25_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground" AndAlso IsVisible(winProps.Q25_Frame_SillExtendedtositbrickmould)
        ruleApplies = ruleApplies AndAlso winProps.QV29_Frame_SillDepthAnswer <> "4 9/16""" AndAlso IsVisible(winProps.Q29_Frame_SillDepth)
        If ruleApplies Then
            If winProps.CFNotSet_IsEnglish = True Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            ruleApplies = winProps.CF_IsEnglish
        End If
        ' Same 5 1/2 pairing as in the French copy, now checked against the cached English flag.
        If Not ruleApplies Then
            ruleApplies = winProps.QV28_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
            ruleApplies = ruleApplies AndAlso winProps.QV25_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground" AndAlso IsVisible(winProps.Q25_Frame_SillExtendedtositbrickmould)
            ruleApplies = ruleApplies AndAlso winProps.QV29_Frame_SillDepthAnswer <> "5 1/2""" AndAlso IsVisible(winProps.Q29_Frame_SillDepth)
            If ruleApplies Then
                If winProps.CFNotSet_IsEnglish = True Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                ruleApplies = winProps.CF_IsEnglish
            End If
        End If
        If Not ruleApplies Then
            ruleApplies = winProps.QV28_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
            ruleApplies = ruleApplies AndAlso winProps.QV25_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground" AndAlso IsVisible(winProps.Q25_Frame_SillExtendedtositbrickmould)
            ruleApplies = ruleApplies AndAlso winProps.QV29_Frame_SillDepthAnswer <> "6 9/16""" AndAlso IsVisible(winProps.Q29_Frame_SillDepth)
            If ruleApplies Then
                If winProps.CFNotSet_IsEnglish = True Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                ruleApplies = winProps.CF_IsEnglish
            End If
        End If
        If Not ruleApplies Then
            ruleApplies = winProps.QV28_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q28_Frame_JambWidth)
            ruleApplies = ruleApplies AndAlso winProps.QV25_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground" AndAlso IsVisible(winProps.Q25_Frame_SillExtendedtositbrickmould)
            ruleApplies = ruleApplies AndAlso winProps.QV29_Frame_SillDepthAnswer <> "7 1/4""" AndAlso IsVisible(winProps.Q29_Frame_SillDepth)
            If ruleApplies Then
                If winProps.CFNotSet_IsEnglish = True Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                ruleApplies = winProps.CF_IsEnglish
            End If
        End If
        ' Reached when one pairing matched and the English condition holds.
        If ruleApplies Then
            ' English message for the same jamb width and sill depth mismatch, at the same Product
            ' level and with the same sources.
            tempLimit = CreateLimitation(GetRuleMessage_80736(), LimitationLevels.Product, LimitationTypes.Rule, winProps.Q29_Frame_SillDepth)
            tempLimit.SetSourceWindowQuestions(New Question() {winProps.Q29_Frame_SillDepth, winProps.Q28_Frame_JambWidth, winProps.Q25_Frame_SillExtendedtositbrickmould})
            If Not SourceCommon.LimitationErrors.Contains(tempLimit) Then SourceCommon.LimitationErrors.Add(tempLimit)
        End If
        'GRLNewDoNot189
    End Sub


End Class
