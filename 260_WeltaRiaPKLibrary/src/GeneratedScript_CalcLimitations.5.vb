' Checks one window configuration against a batch of limitation rules and, for each rule that
' holds, builds a Limitations entry and adds it to SourceCommon.LimitationErrors. Each rule is an
' OR of alternative clauses tried in order through the single bCond flag, and most rules come as
' an English and a French twin that differ only in the language test and the message getter.
' Language and slab-visibility tests go through CustomCondition, and their results are cached on
' winProps in CF_ value and CFNotSet_ flag pairs, so each runs at most once while its flag stays
' cleared. Every rule starts bCond afresh, so rule order only decides the order in which entries
' are appended.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia
Imports WeltaRia.CommonLibrary
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_CalcLimitations
    Inherits NonCS_CalcLimitations


#Region " Execute Limitations and Question Validation "

    ''' <summary>
    ''' Takes the info objects for one window and its wrap, window set and group, plus SourceCommon,
    ''' which holds the shared error list. winProps is read for answers and dimensions and is also
    ''' written to, through the CF_ and CFNotSet_ cache fields, so a later call with the same
    ''' winProps reuses any custom results computed here instead of calling CustomCondition again.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub ApplyRuleBasedLimitations_S2(ByVal SourceCommon As MIREVELCommon, _
        ByVal gaProps As GrilleAppInfo_LIM, ByVal wrapProps As WrapInfo_LIM, ByVal winProps As WindowInfo_LIM, ByVal wsProps As WindowSetInfo_LIM, ByVal wgProps As WindowGroupInfo_LIM)

        ' Reused by every rule below: each rule assigns it fresh, ORs alternatives into it through
        ' the "If Not bCond" blocks, and reads it once more to decide whether to add that rule's
        ' limitation.
        Dim bCond As Boolean

        ' First alternative: a SteelSlab product with unit type "Complete Unit", slab material
        ' "Steel", a commodity door answer other than "Unanswered", and sidelite option "Steel
        ' Sidelite". Each answer counts only while IsVisible reports its question as visible, so a
        ' hidden question that still holds a matching answer cannot make the clause true.
        bCond = (winProps.iPType = ProductTypes.SteelSlab) _
                        AndAlso (winProps.QV30_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso IsVisible(winProps.Q30_UnitType_UnitType)) _
                        AndAlso (winProps.QV3_UnitType_SlabMaterialAnswer = "Steel" AndAlso IsVisible(winProps.Q3_UnitType_SlabMaterial)) _
                        AndAlso (winProps.QV31_UnitType_CommodityDoorAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q31_UnitType_CommodityDoor)) _
                        AndAlso (winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite" AndAlso IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions))
        ' The language test runs only after the product clause passes, so CustomCondition is never
        ' called for a window the clause already rules out, and the cached language value is
        ' filled only when some rule first needs it.
        If bCond Then
            'English
            If winProps.CFNotSet_IsEnglish Then
                ' Builds a fresh parameter object from the group, wrap, set and window, and stores
                ' the custom result on winProps so that later rules in this method, and later
                ' calls with the same winProps, can read it without calling CustomCondition again.
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                ' Clearing the flag after the value is stored is what turns the cache on; if the
                ' flag stayed set, every English rule would call CustomCondition again.
                winProps.CFNotSet_IsEnglish = False
            End If
            bCond = winProps.CF_IsEnglish
        End If
        If bCond Then
            ' IsSteelSlabVisible is cached the same way, and the English and French rules share
            ' the cached value, so whichever language pass reaches it first fills it in for both.
            If winProps.CFNotSet_IsSteelSlabVisible Then
                winProps.CF_IsSteelSlabVisible = CustomCondition("IsSteelSlabVisible", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsSteelSlabVisible = False
            End If
            ' The clause holds only when the custom condition reports false, so the limitation
            ' fires when the steel slab is not visible.
            bCond = Not winProps.CF_IsSteelSlabVisible
        End If
        ' If the first alternative failed at any step, whether product, language or slab
        ' visibility, the next one is tried. The product clauses of the four alternatives exclude
        ' each other: iPType is SteelSlab or not, and the unit type is "Complete Unit" or "Slab
        ' Only". For example, a non-SteelSlab "Complete Unit" window fails the first clause and
        ' can only match here.
        If Not bCond Then
            ' Second alternative: any product other than SteelSlab with a "Complete Unit" steel
            ' slab and an answered commodity door. Unlike the first alternative, it does not test
            ' the sidelite option.
            bCond = (winProps.iPType <> ProductTypes.SteelSlab) _
                        AndAlso (winProps.QV30_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso IsVisible(winProps.Q30_UnitType_UnitType)) _
                        AndAlso (winProps.QV3_UnitType_SlabMaterialAnswer = "Steel" AndAlso IsVisible(winProps.Q3_UnitType_SlabMaterial)) _
                        AndAlso (winProps.QV31_UnitType_CommodityDoorAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q31_UnitType_CommodityDoor))
            If bCond Then
                'English
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                bCond = winProps.CF_IsEnglish
            End If
            If bCond Then
                If winProps.CFNotSet_IsSteelSlabVisible Then
                    winProps.CF_IsSteelSlabVisible = CustomCondition("IsSteelSlabVisible", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsSteelSlabVisible = False
                End If
                bCond = Not winProps.CF_IsSteelSlabVisible
            End If
        End If
        ' Third alternative, reached only if the first two left bCond false.
        If Not bCond Then
            ' A non-SteelSlab "Slab Only" steel unit whose door panel answer is neither "None" nor
            ' "Unanswered". The panel answer is tested without an IsVisible check, unlike the unit
            ' type and material answers.
            bCond = (winProps.iPType <> ProductTypes.SteelSlab) _
                        AndAlso (winProps.QV30_UnitType_UnitTypeAnswer = "Slab Only" AndAlso IsVisible(winProps.Q30_UnitType_UnitType)) _
                        AndAlso (winProps.QV3_UnitType_SlabMaterialAnswer = "Steel" AndAlso IsVisible(winProps.Q3_UnitType_SlabMaterial)) _
                        AndAlso (winProps.QV33_DoorPanel_PanelNeededAnswer <> "None") AndAlso (winProps.QV33_DoorPanel_PanelNeededAnswer <> "Unanswered")
            If bCond Then
                'English
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                bCond = winProps.CF_IsEnglish
            End If
            If bCond Then
                If winProps.CFNotSet_IsSteelSlabVisible Then
                    winProps.CF_IsSteelSlabVisible = CustomCondition("IsSteelSlabVisible", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsSteelSlabVisible = False
                End If
                bCond = Not winProps.CF_IsSteelSlabVisible
            End If
        End If
        ' Fourth alternative, for the remaining combination of SteelSlab and "Slab Only".
        If Not bCond Then
            ' Requires the sidelite panel answer to be exactly "Panel Needed"; any other value,
            ' including "Unanswered", leaves bCond false.
            bCond = (winProps.iPType = ProductTypes.SteelSlab) _
                        AndAlso (winProps.QV30_UnitType_UnitTypeAnswer = "Slab Only" AndAlso IsVisible(winProps.Q30_UnitType_UnitType)) _
                        AndAlso (winProps.QV3_UnitType_SlabMaterialAnswer = "Steel" AndAlso IsVisible(winProps.Q3_UnitType_SlabMaterial)) _
                        AndAlso (winProps.QV34_SidelitePanel_SidelitePanelNeededAnswer = "Panel Needed")
            If bCond Then
                'English
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                bCond = winProps.CF_IsEnglish
            End If
            If bCond Then
                If winProps.CFNotSet_IsSteelSlabVisible Then
                    winProps.CF_IsSteelSlabVisible = CustomCondition("IsSteelSlabVisible", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsSteelSlabVisible = False
                End If
                bCond = Not winProps.CF_IsSteelSlabVisible
            End If
        End If
        ' When reached, bCond is true only if one alternative passed all three of its tests:
        ' product, English, and slab not visible.
        If bCond Then

            ' Creates an Error-level limitation with message 86294, tied to the slab material
            ' question, which every alternative tested.
            Dim lim As Limitations = CreateLimitation(GetRuleMessage_86294, LimitationLevels.Error, LimitationTypes.Standard, winProps.Q3_UnitType_SlabMaterial)
            ' Hands over all six questions whose answers the four alternatives read, including
            ' questions that the matching alternative may not have tested.
            lim.SetSourceWindowQuestions(winProps.Q3_UnitType_SlabMaterial, winProps.Q30_UnitType_UnitType, winProps.Q31_UnitType_CommodityDoor, winProps.Q32_UnitType_DirectSetSideliteOptions, winProps.Q33_DoorPanel_PanelNeeded, winProps.Q34_SidelitePanel_SidelitePanelNeeded)
            ' Adds the entry only when Contains finds no equal entry in the shared list, so
            ' running the rules again for the same window does not stack copies of the entry.
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

        ' French twin of the rule above: the same four product clauses, gated by IsFrench instead
        ' of IsEnglish, ending in message 86295. The alternatives are tried in a different order,
        ' but because their product clauses exclude each other, the order does not change the
        ' result.
        bCond = (winProps.iPType = ProductTypes.SteelSlab) _
                        AndAlso (winProps.QV30_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso IsVisible(winProps.Q30_UnitType_UnitType)) _
                        AndAlso (winProps.QV3_UnitType_SlabMaterialAnswer = "Steel" AndAlso IsVisible(winProps.Q3_UnitType_SlabMaterial)) _
                        AndAlso (winProps.QV31_UnitType_CommodityDoorAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q31_UnitType_CommodityDoor)) _
                        AndAlso (winProps.QV32_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite" AndAlso IsVisible(winProps.Q32_UnitType_DirectSetSideliteOptions))
        ' IsFrench has its own CF_ and CFNotSet_ pair, so it is evaluated independently of
        ' IsEnglish and cached the same way.
        If bCond Then
            'French
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            bCond = winProps.CF_IsFrench
        End If
        If bCond Then
            If winProps.CFNotSet_IsSteelSlabVisible Then
                winProps.CF_IsSteelSlabVisible = CustomCondition("IsSteelSlabVisible", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsSteelSlabVisible = False
            End If
            bCond = Not winProps.CF_IsSteelSlabVisible
        End If
        If Not bCond Then
            bCond = (winProps.iPType <> ProductTypes.SteelSlab) _
                        AndAlso (winProps.QV30_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso IsVisible(winProps.Q30_UnitType_UnitType)) _
                        AndAlso (winProps.QV3_UnitType_SlabMaterialAnswer = "Steel" AndAlso IsVisible(winProps.Q3_UnitType_SlabMaterial)) _
                        AndAlso (winProps.QV31_UnitType_CommodityDoorAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q31_UnitType_CommodityDoor))
            If bCond Then
                'French
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                bCond = winProps.CF_IsFrench
            End If
            If bCond Then
                If winProps.CFNotSet_IsSteelSlabVisible Then
                    winProps.CF_IsSteelSlabVisible = CustomCondition("IsSteelSlabVisible", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsSteelSlabVisible = False
                End If
                bCond = Not winProps.CF_IsSteelSlabVisible
            End If
        End If
        If Not bCond Then
            bCond = (winProps.iPType = ProductTypes.SteelSlab) _
                        AndAlso (winProps.QV30_UnitType_UnitTypeAnswer = "Slab Only" AndAlso IsVisible(winProps.Q30_UnitType_UnitType)) _
                        AndAlso (winProps.QV3_UnitType_SlabMaterialAnswer = "Steel" AndAlso IsVisible(winProps.Q3_UnitType_SlabMaterial)) _
                        AndAlso (winProps.QV34_SidelitePanel_SidelitePanelNeededAnswer = "Panel Needed")
            If bCond Then
                'French
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                bCond = winProps.CF_IsFrench
            End If
            If bCond Then
                If winProps.CFNotSet_IsSteelSlabVisible Then
                    winProps.CF_IsSteelSlabVisible = CustomCondition("IsSteelSlabVisible", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsSteelSlabVisible = False
                End If
                bCond = Not winProps.CF_IsSteelSlabVisible
            End If
        End If
        If Not bCond Then
            bCond = (winProps.iPType <> ProductTypes.SteelSlab) _
                        AndAlso (winProps.QV30_UnitType_UnitTypeAnswer = "Slab Only" AndAlso IsVisible(winProps.Q30_UnitType_UnitType)) _
                        AndAlso (winProps.QV3_UnitType_SlabMaterialAnswer = "Steel" AndAlso IsVisible(winProps.Q3_UnitType_SlabMaterial)) _
                        AndAlso (winProps.QV33_DoorPanel_PanelNeededAnswer <> "None") AndAlso (winProps.QV33_DoorPanel_PanelNeededAnswer <> "Unanswered")
            If bCond Then
                'French
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                bCond = winProps.CF_IsFrench
            End If
            If bCond Then
                If winProps.CFNotSet_IsSteelSlabVisible Then
                    winProps.CF_IsSteelSlabVisible = CustomCondition("IsSteelSlabVisible", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsSteelSlabVisible = False
                End If
                bCond = Not winProps.CF_IsSteelSlabVisible
            End If
        End If
        If bCond Then

            ' Same Error level and anchor as the English twin; only the message getter differs.
            ' The source questions are the same six, listed in a slightly different order.
            Dim lim As Limitations = CreateLimitation(GetRuleMessage_86295, LimitationLevels.Error, LimitationTypes.Standard, winProps.Q3_UnitType_SlabMaterial)
            lim.SetSourceWindowQuestions(winProps.Q3_UnitType_SlabMaterial, winProps.Q30_UnitType_UnitType, winProps.Q31_UnitType_CommodityDoor, winProps.Q32_UnitType_DirectSetSideliteOptions, winProps.Q34_SidelitePanel_SidelitePanelNeeded, winProps.Q33_DoorPanel_PanelNeeded)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

        ' A product type that is empty or does not contain "sliding", in any letter case, counts
        ' as non-sliding, so an unset type does not block the rule. The panel width must equal
        ' 34.0 exactly: 34.0 matches, while 34.01 or 33.99 fails this alternative. The panel
        ' height must be strictly above 75.875, and the internal-options answer must be "No".
        bCond = (String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (winProps.DV35_PanelWidthValue = 34.0F) AndAlso (winProps.DV36_PanelHeightValue > 75.875F) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
        If bCond Then
            'English
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            bCond = winProps.CF_IsEnglish
        End If
        ' Same test for a panel width of exactly 28.0. No other width can reach this rule, so a
        ' 30.0-wide panel of any height never triggers it.
        If Not bCond Then
            bCond = (String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (winProps.DV35_PanelWidthValue = 28.0F) AndAlso (winProps.DV36_PanelHeightValue > 75.875F) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
            If bCond Then
                'English
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                bCond = winProps.CF_IsEnglish
            End If
        End If
        If bCond Then

            ' Error with message 59277, tied to the frame-height dimension even though the clauses
            ' test panel sizes, and with only the internal-options question listed as a source
            ' question.
            Dim lim As Limitations = CreateLimitation(GetRuleMessage_59277, LimitationLevels.Error, LimitationTypes.Standard, winProps.D1_FrameHeightFree)
            lim.SetSourceWindowQuestions(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

        ' Same size tests with an internal-options answer of "Yes". This pair and the previous one
        ' exclude each other through that answer. For example, a 28.0 by 80.0 non-sliding panel
        ' gets error 59277 under "No" and warning 66681 under "Yes", never both.
        bCond = (String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (winProps.DV35_PanelWidthValue = 34.0F) AndAlso (winProps.DV36_PanelHeightValue > 75.875F) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")
        If bCond Then
            'English
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            bCond = winProps.CF_IsEnglish
        End If
        If Not bCond Then
            bCond = (String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (winProps.DV35_PanelWidthValue = 28.0F) AndAlso (winProps.DV36_PanelHeightValue > 75.875F) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")
            If bCond Then
                'English
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                bCond = winProps.CF_IsEnglish
            End If
        End If
        If bCond Then

            ' Warning level, where the "No" variant above is an Error.
            Dim lim As Limitations = CreateLimitation(GetRuleMessage_66681, LimitationLevels.Warning, LimitationTypes.Standard, winProps.D1_FrameHeightFree)
            lim.SetSourceWindowQuestions(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

        ' French twin of the "No" size rule, gated by the cached IsFrench value and ending in
        ' Error 59278.
        bCond = (String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (winProps.DV35_PanelWidthValue = 34.0F) AndAlso (winProps.DV36_PanelHeightValue > 75.875F) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
        If bCond Then
            'French
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            bCond = winProps.CF_IsFrench
        End If
        If Not bCond Then
            bCond = (String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (winProps.DV35_PanelWidthValue = 28.0F) AndAlso (winProps.DV36_PanelHeightValue > 75.875F) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
            If bCond Then
                'French
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                bCond = winProps.CF_IsFrench
            End If
        End If
        If bCond Then

            ' Same anchor and source question as the English twin; only the message getter
            ' differs.
            Dim lim As Limitations = CreateLimitation(GetRuleMessage_59278, LimitationLevels.Error, LimitationTypes.Standard, winProps.D1_FrameHeightFree)
            lim.SetSourceWindowQuestions(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

        ' French twin of the "Yes" size rule, ending in Warning 66682.
        bCond = (String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (winProps.DV35_PanelWidthValue = 34.0F) AndAlso (winProps.DV36_PanelHeightValue > 75.875F) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")
        If bCond Then
            'French
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            bCond = winProps.CF_IsFrench
        End If
        If Not bCond Then
            bCond = (String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (winProps.DV35_PanelWidthValue = 28.0F) AndAlso (winProps.DV36_PanelHeightValue > 75.875F) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")
            If bCond Then
                'French
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                bCond = winProps.CF_IsFrench
            End If
        End If
        If bCond Then

            Dim lim As Limitations = CreateLimitation(GetRuleMessage_66682, LimitationLevels.Warning, LimitationTypes.Standard, winProps.D1_FrameHeightFree)
            lim.SetSourceWindowQuestions(winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

        ' A single-clause rule: a non-sliding, non-StormDoor product whose panel width is strictly
        ' greater than 41.75. For example, 41.75 passes without an entry while 41.76 triggers one.
        ' No visibility test is applied to the width.
        bCond = (String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (winProps.iPType <> ProductTypes.StormDoor) AndAlso (winProps.DV35_PanelWidthValue > 41.75F)
        If bCond Then
            'English
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            bCond = winProps.CF_IsEnglish
        End If
        If bCond Then

            ' Error 61315, tied to the frame-width dimension. This rule hands over no source
            ' questions, unlike the rules above.
            Dim lim As Limitations = CreateLimitation(GetRuleMessage_61315, LimitationLevels.Error, LimitationTypes.Standard, winProps.D38_FrameWidthFree)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

        ' French twin of the width rule, ending in Error 61316.
        bCond = (String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (winProps.iPType <> ProductTypes.StormDoor) AndAlso (winProps.DV35_PanelWidthValue > 41.75F)
        If bCond Then
            'French
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            bCond = winProps.CF_IsFrench
        End If
        If bCond Then

            Dim lim As Limitations = CreateLimitation(GetRuleMessage_61316, LimitationLevels.Error, LimitationTypes.Standard, winProps.D38_FrameWidthFree)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

        ' Outswing rule: the allowed overall frame width depends on frame thickness. Widths above
        ' 109.875 trigger the rule for 1 1/4", above 110.375 for 1 1/2", and above 110.75 for 1
        ' 5/8". The doubled quotes escape a literal inch mark at the end of each answer. The
        ' overall width comes from wsProps, the window-set level, and it counts only while its
        ' dimension IsVisible.
        bCond = (winProps.QV20_UnitType_SwingOrientationAnswer = "Outswing" AndAlso IsVisible(winProps.Q20_UnitType_SwingOrientation)) _
                        AndAlso (winProps.QV8_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso IsVisible(winProps.Q8_Frame_FrameThickness)) _
                        AndAlso (wsProps.DV39_OverallFrameWidthValue > 109.875F AndAlso IsVisible(wsProps.D39_OverallFrameWidthFree))
        If bCond Then
            'English
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            bCond = winProps.CF_IsEnglish
        End If
        If Not bCond Then
            ' Worked example: an overall width of 110.5 fails the 1 1/4" clause only if the
            ' thickness differs; with 1 1/2" it passes, since 110.5 > 110.375; with 1 5/8" it
            ' would not, since 110.5 ≤ 110.75.
            bCond = (winProps.QV20_UnitType_SwingOrientationAnswer = "Outswing" AndAlso IsVisible(winProps.Q20_UnitType_SwingOrientation)) _
                        AndAlso (winProps.QV8_Frame_FrameThicknessAnswer = "1 1/2""" AndAlso IsVisible(winProps.Q8_Frame_FrameThickness)) _
                        AndAlso (wsProps.DV39_OverallFrameWidthValue > 110.375F AndAlso IsVisible(wsProps.D39_OverallFrameWidthFree))
            If bCond Then
                'English
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                bCond = winProps.CF_IsEnglish
            End If
        End If
        If Not bCond Then
            ' A thickness answer outside these three strings never matches, so such windows are
            ' not width-limited by this rule.
            bCond = (winProps.QV20_UnitType_SwingOrientationAnswer = "Outswing" AndAlso IsVisible(winProps.Q20_UnitType_SwingOrientation)) _
                        AndAlso (winProps.QV8_Frame_FrameThicknessAnswer = "1 5/8""" AndAlso IsVisible(winProps.Q8_Frame_FrameThickness)) _
                        AndAlso (wsProps.DV39_OverallFrameWidthValue > 110.75F AndAlso IsVisible(wsProps.D39_OverallFrameWidthFree))
            If bCond Then
                'English
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                bCond = winProps.CF_IsEnglish
            End If
        End If
        If bCond Then

            ' Error 81253, tied to the window-set width dimension rather than to a window
            ' question. Swing orientation and frame thickness are listed as source questions.
            Dim lim As Limitations = CreateLimitation(GetRuleMessage_81253, LimitationLevels.Error, LimitationTypes.Standard, wsProps.D39_OverallFrameWidthFree)
            lim.SetSourceWindowQuestions(winProps.Q20_UnitType_SwingOrientation, winProps.Q8_Frame_FrameThickness)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

        ' French twin of the outswing rule, with the same three thickness and width pairs, ending
        ' in Error 81255.
        bCond = (winProps.QV20_UnitType_SwingOrientationAnswer = "Outswing" AndAlso IsVisible(winProps.Q20_UnitType_SwingOrientation)) _
                        AndAlso (winProps.QV8_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso IsVisible(winProps.Q8_Frame_FrameThickness)) _
                        AndAlso (wsProps.DV39_OverallFrameWidthValue > 109.875F AndAlso IsVisible(wsProps.D39_OverallFrameWidthFree))
        If bCond Then
            'French
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            bCond = winProps.CF_IsFrench
        End If
        If Not bCond Then
            bCond = (winProps.QV20_UnitType_SwingOrientationAnswer = "Outswing" AndAlso IsVisible(winProps.Q20_UnitType_SwingOrientation)) _
                        AndAlso (winProps.QV8_Frame_FrameThicknessAnswer = "1 1/2""" AndAlso IsVisible(winProps.Q8_Frame_FrameThickness)) _
                        AndAlso (wsProps.DV39_OverallFrameWidthValue > 110.375F AndAlso IsVisible(wsProps.D39_OverallFrameWidthFree))
            If bCond Then
                'French
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                bCond = winProps.CF_IsFrench
            End If
        End If
        If Not bCond Then
            bCond = (winProps.QV20_UnitType_SwingOrientationAnswer = "Outswing" AndAlso IsVisible(winProps.Q20_UnitType_SwingOrientation)) _
                        AndAlso (winProps.QV8_Frame_FrameThicknessAnswer = "1 5/8""" AndAlso IsVisible(winProps.Q8_Frame_FrameThickness)) _
                        AndAlso (wsProps.DV39_OverallFrameWidthValue > 110.75F AndAlso IsVisible(wsProps.D39_OverallFrameWidthFree))
            If bCond Then
                'French
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                bCond = winProps.CF_IsFrench
            End If
        End If
        If bCond Then

            Dim lim As Limitations = CreateLimitation(GetRuleMessage_81255, LimitationLevels.Error, LimitationTypes.Standard, wsProps.D39_OverallFrameWidthFree)
            lim.SetSourceWindowQuestions(winProps.Q20_UnitType_SwingOrientation, winProps.Q8_Frame_FrameThickness)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

        ' Bore-requirements rule for panels of width 29.75 or less on non-SteelSlab, non-"Builder"
        ' units whose steel slab style is neither "6-Panel Narrow" nor "Flush". The hardware type
        ' must contain "Bored" in any letter case, with an empty hardware type excluded first, and
        ' the bore requirements question must be answered.
        bCond = (winProps.iPType <> ProductTypes.SteelSlab) AndAlso (winProps.DV35_PanelWidthValue <= 29.75F) _
            AndAlso (winProps.QV31_UnitType_CommodityDoorAnswer <> "Builder") _
            AndAlso (winProps.QV40_DoorPanel_SteelSlabStyleAnswer <> "6-Panel Narrow") _
            AndAlso (winProps.QV40_DoorPanel_SteelSlabStyleAnswer <> "Flush") _
            AndAlso (Not String.IsNullOrEmpty(winProps.QV5_Hardware_HardwareTypeAnswer) AndAlso winProps.QV5_Hardware_HardwareTypeAnswer.IndexOf("Bored", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (winProps.QV41_Hardware_BoreRequirementsAnswer <> "Unanswered")
        If bCond Then
            'English
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            bCond = winProps.CF_IsEnglish
        End If
        ' The second alternative matters only when the first failed. For example, with hardware
        ' "Bored Active and Semi-Active" and bore requirements still "Unanswered", the first
        ' clause fails, but this one passes if the semi-active panel bore requirements are
        ' answered.
        If Not bCond Then
            ' The hardware type must match exactly here, so a type that contains "Bored" but is
            ' worded differently is covered only by the first alternative.
            bCond = (winProps.iPType <> ProductTypes.SteelSlab) AndAlso (winProps.DV35_PanelWidthValue <= 29.75F) _
                AndAlso (winProps.QV31_UnitType_CommodityDoorAnswer <> "Builder") _
                AndAlso (winProps.QV40_DoorPanel_SteelSlabStyleAnswer <> "6-Panel Narrow") _
                AndAlso (winProps.QV40_DoorPanel_SteelSlabStyleAnswer <> "Flush") _
                AndAlso (winProps.QV5_Hardware_HardwareTypeAnswer = "Bored Active and Semi-Active") AndAlso (winProps.QV42_Hardware_SemiActivePanelBoreRequirementsAnswer <> "Unanswered")
            If bCond Then
                'English
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                bCond = winProps.CF_IsEnglish
            End If
        End If
        If bCond Then

            ' Warning 57679, tied to the bore requirements question, with every question both
            ' alternatives read handed over as sources.
            Dim lim As Limitations = CreateLimitation(GetRuleMessage_57679, LimitationLevels.Warning, LimitationTypes.Standard, winProps.Q41_Hardware_BoreRequirements)
            lim.SetSourceWindowQuestions(winProps.Q41_Hardware_BoreRequirements, winProps.Q31_UnitType_CommodityDoor, winProps.Q40_DoorPanel_SteelSlabStyle, winProps.Q5_Hardware_HardwareType, winProps.Q42_Hardware_SemiActivePanelBoreRequirements)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

        ' French twin of the bore-requirements rule, with identical clauses gated by IsFrench,
        ' ending in Warning 57678.
        bCond = (winProps.iPType <> ProductTypes.SteelSlab) AndAlso (winProps.DV35_PanelWidthValue <= 29.75F) _
            AndAlso (winProps.QV31_UnitType_CommodityDoorAnswer <> "Builder") _
            AndAlso (winProps.QV40_DoorPanel_SteelSlabStyleAnswer <> "6-Panel Narrow") _
            AndAlso (winProps.QV40_DoorPanel_SteelSlabStyleAnswer <> "Flush") _
            AndAlso (Not String.IsNullOrEmpty(winProps.QV5_Hardware_HardwareTypeAnswer) AndAlso winProps.QV5_Hardware_HardwareTypeAnswer.IndexOf("Bored", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (winProps.QV41_Hardware_BoreRequirementsAnswer <> "Unanswered")
        If bCond Then
            'French
            If winProps.CFNotSet_IsFrench Then
                winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsFrench = False
            End If
            bCond = winProps.CF_IsFrench
        End If
        If Not bCond Then
            bCond = (winProps.iPType <> ProductTypes.SteelSlab) AndAlso (winProps.DV35_PanelWidthValue <= 29.75F) _
                AndAlso (winProps.QV31_UnitType_CommodityDoorAnswer <> "Builder") _
                AndAlso (winProps.QV40_DoorPanel_SteelSlabStyleAnswer <> "6-Panel Narrow") _
                AndAlso (winProps.QV40_DoorPanel_SteelSlabStyleAnswer <> "Flush") _
                AndAlso (winProps.QV5_Hardware_HardwareTypeAnswer = "Bored Active and Semi-Active") AndAlso (winProps.QV42_Hardware_SemiActivePanelBoreRequirementsAnswer <> "Unanswered")
            If bCond Then
                'French
                If winProps.CFNotSet_IsFrench Then
                    winProps.CF_IsFrench = CustomCondition("IsFrench", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsFrench = False
                End If
                bCond = winProps.CF_IsFrench
            End If
        End If
        If bCond Then

            Dim lim As Limitations = CreateLimitation(GetRuleMessage_57678, LimitationLevels.Warning, LimitationTypes.Standard, winProps.Q41_Hardware_BoreRequirements)
            lim.SetSourceWindowQuestions(winProps.Q41_Hardware_BoreRequirements, winProps.Q31_UnitType_CommodityDoor, winProps.Q40_DoorPanel_SteelSlabStyle, winProps.Q5_Hardware_HardwareType, winProps.Q42_Hardware_SemiActivePanelBoreRequirements)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

        ' Bore-height rule for panels of width 29.75 or less with internal options answered "No".
        ' The style tests use case-insensitive substring matching, so any style containing "Flush"
        ' or "Narrow" is excluded, while an empty style passes them; "Unanswered" is excluded
        ' separately. This alternative fires when a visible custom bore height is strictly between
        ' 0 and 43.875, so a value of 0 does not count.
        bCond = (winProps.DV35_PanelWidthValue <= 29.75F) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No") _
            AndAlso (String.IsNullOrEmpty(winProps.QV40_DoorPanel_SteelSlabStyleAnswer) OrElse winProps.QV40_DoorPanel_SteelSlabStyleAnswer.IndexOf("Flush", StringComparison.InvariantCultureIgnoreCase) < 0) _
            AndAlso (String.IsNullOrEmpty(winProps.QV40_DoorPanel_SteelSlabStyleAnswer) OrElse winProps.QV40_DoorPanel_SteelSlabStyleAnswer.IndexOf("Narrow", StringComparison.InvariantCultureIgnoreCase) < 0) _
            AndAlso (winProps.QV40_DoorPanel_SteelSlabStyleAnswer <> "Unanswered") AndAlso (winProps.QV43_Hardware_CustomBoreHeightFloatValue < 43.875F AndAlso IsVisible(winProps.Q43_Hardware_CustomBoreHeightFreeNumeric)) AndAlso (winProps.QV43_Hardware_CustomBoreHeightFloatValue > 0.0F AndAlso IsVisible(winProps.Q43_Hardware_CustomBoreHeightFreeNumeric))
        If bCond Then
            'English
            If winProps.CFNotSet_IsEnglish Then
                winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                winProps.CFNotSet_IsEnglish = False
            End If
            bCond = winProps.CF_IsEnglish
        End If
        ' Together with the first alternative, this leaves a permitted custom bore height band.
        ' For example, 43.0 triggers the first alternative, 50.0 triggers this one, and 45.0
        ' triggers neither.
        If Not bCond Then
            ' Above 47.375 here; the extra test for a value above 0 is always met once the value
            ' passes 47.375.
            bCond = (winProps.DV35_PanelWidthValue <= 29.75F) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No") _
                AndAlso (String.IsNullOrEmpty(winProps.QV40_DoorPanel_SteelSlabStyleAnswer) OrElse winProps.QV40_DoorPanel_SteelSlabStyleAnswer.IndexOf("Flush", StringComparison.InvariantCultureIgnoreCase) < 0) _
                AndAlso (String.IsNullOrEmpty(winProps.QV40_DoorPanel_SteelSlabStyleAnswer) OrElse winProps.QV40_DoorPanel_SteelSlabStyleAnswer.IndexOf("Narrow", StringComparison.InvariantCultureIgnoreCase) < 0) _
                AndAlso (winProps.QV40_DoorPanel_SteelSlabStyleAnswer <> "Unanswered") AndAlso (winProps.QV43_Hardware_CustomBoreHeightFloatValue > 47.375F AndAlso IsVisible(winProps.Q43_Hardware_CustomBoreHeightFreeNumeric)) AndAlso (winProps.QV43_Hardware_CustomBoreHeightFloatValue > 0.0F AndAlso IsVisible(winProps.Q43_Hardware_CustomBoreHeightFreeNumeric))
            If bCond Then
                'English
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                bCond = winProps.CF_IsEnglish
            End If
        End If
        ' Third alternative: the standard bore height answer, while visible, is limited by the
        ' panel height instead of a custom value. A panel height strictly under 77.0 triggers the
        ' rule, so 76.5 fires and 77.0 does not.
        If Not bCond Then
            bCond = (winProps.DV35_PanelWidthValue <= 29.75F) AndAlso (winProps.DV36_PanelHeightValue < 77.0F) AndAlso (winProps.QV37_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No") _
                AndAlso (String.IsNullOrEmpty(winProps.QV40_DoorPanel_SteelSlabStyleAnswer) OrElse winProps.QV40_DoorPanel_SteelSlabStyleAnswer.IndexOf("Flush", StringComparison.InvariantCultureIgnoreCase) < 0) _
                AndAlso (String.IsNullOrEmpty(winProps.QV40_DoorPanel_SteelSlabStyleAnswer) OrElse winProps.QV40_DoorPanel_SteelSlabStyleAnswer.IndexOf("Narrow", StringComparison.InvariantCultureIgnoreCase) < 0) _
                AndAlso (winProps.QV40_DoorPanel_SteelSlabStyleAnswer <> "Unanswered") AndAlso (winProps.QV44_Hardware_BoreHeightAnswer = "Standard Height From Bottom" AndAlso IsVisible(winProps.Q44_Hardware_BoreHeight))
            If bCond Then
                'English
                If winProps.CFNotSet_IsEnglish Then
                    winProps.CF_IsEnglish = CustomCondition("IsEnglish", New CustomWindowLimitationConditionParam(wgProps.windowGroup, wrapProps.oWrap, wsProps.windowSet, winProps.oWindow))
                    winProps.CFNotSet_IsEnglish = False
                End If
                bCond = winProps.CF_IsEnglish
            End If
        End If
        If bCond Then

            ' Error 60297, tied to the bore height question. The internal-options, style and
            ' custom-height questions are listed as sources because the alternatives read them.
            Dim lim As Limitations = CreateLimitation(GetRuleMessage_60297, LimitationLevels.Error, LimitationTypes.Standard, winProps.Q44_Hardware_BoreHeight)
            lim.SetSourceWindowQuestions(winProps.Q44_Hardware_BoreHeight, winProps.Q37_UnitType_ShowAdditionalOptionsInternalOnly, winProps.Q40_DoorPanel_SteelSlabStyle, winProps.Q43_Hardware_CustomBoreHeightFreeNumeric)
            If Not SourceCommon.LimitationErrors.Contains(lim) Then SourceCommon.LimitationErrors.Add(lim)

        End If

    End Sub

#End Region

End Class
