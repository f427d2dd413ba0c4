' Builds two price modifiers, "Staining - Slab" and "Staining - Glass Moulding", in the unit's
' PriceModContainer from the answers and product type held in winProps. Each step is a guarded
' rule that sets, subtracts, adds or multiplies one modifier and then logs the step through
' AddPricingHistory. The rules run top to bottom and each reads the value left by the ones before,
' so their order decides the final price. The slab-width custom conditions are worked out at most
' once per winProps: the first rule that needs one caches it, and later rules in this method reuse
' it.
Imports ZALDETIA.ProductRulesInterface
Imports ZALDETIA.DataAccessInterface
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    ''' <summary>
    ''' This subroutine is generated to actually generate the price mods
    ''' </summary>
    ''' <param name="iUnit">UnitNumber</param>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R77014(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Slab base rule, part one: a patio door with a visible "Steel Sidelite" answer qualifies
        ' only when neither slab-width custom condition holds. For other product types this first
        ' test is false, so they go straight to the fallback below.
        Dim bCondition As Boolean = (winProps.iPType = ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite" AndAlso IsVisible(winProps.Q15_UnitType_DirectSetSideliteOptions))
        If bCondition Then
            ' Lazy cache. The CFNotSet flag starts out set, so CustomCondition runs once, its
            ' result is stored on winProps and the flag is cleared. Every later test of the same
            ' condition here, and anywhere else that shares this winProps, reuses the stored
            ' value. If the clearing line is dropped, the condition is evaluated again on each
            ' use.
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            ' The rule applies only when the width-12 condition is false. The width-14 test below
            ' runs only if this one passes, so a true width-12 result means width-14 need not be
            ' evaluated yet.
            bCondition = Not winProps.CF_IsSlabCallWidth12
        End If
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth14 Then
                winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth14 = False
            End If
            bCondition = Not winProps.CF_IsSlabCallWidth14
        End If
        ' Fallback alternative: any non-patio type passes under the same two width conditions. For
        ' a patio door with the steel sidelite and a true width condition, this resets bCondition
        ' to false, because iPType equals the patio type.
        If Not bCondition Then
            bCondition = winProps.iPType <> ProductTypes.Inswing_French_Patio_Door
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bCondition = Not winProps.CF_IsSlabCallWidth12
            End If
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = Not winProps.CF_IsSlabCallWidth14
            End If
        End If
        ' "=" rule: overwrites whatever slab value was there with the fixed amount 1691.
        If bCondition Then
            Dim glass63 As Single = 0.0
            glass63 += 1691
            Dim glass64 As Single = 0.0
            ' The copy keeps the operand for the history entry. In the arithmetic rules below, the
            ' first variable is overwritten with the running total before logging. In this "="
            ' rule the two values are equal.
            glass64 = glass63
            winPMC.SetPriceModValue("Staining - Slab", glass63)
            ' The history entry records the modifier name, the new value, the unit, the operator
            ' symbol, a step number and the operand. The three -1 arguments and the trailing False
            ' are the same in every call in this method.
            AddPricingHistory("Staining - Slab", glass63, iUnit, -1, -1, -1, "=", 77012, glass64, False)
        End If

        ' Each line narrows the result. The stain answer must be visible and must not be
        ' "Unanswered", "No" or either "Yes (Interior and Exterior...)" answer. The type must not
        ' be the patio door. Both width conditions must then be false, which matches the non-patio
        ' path of the first rule, so 1691 is always already in place when this rule fires.
        bCondition = (winProps.iPType <> ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV89_ColorFinish_StainAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
        bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "No" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
        bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "Yes (Interior and Exterior)" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
        bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "Yes (Interior and Exterior different)" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bCondition = Not winProps.CF_IsSlabCallWidth12
        End If
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth14 Then
                winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth14 = False
            End If
            bCondition = Not winProps.CF_IsSlabCallWidth14
        End If
        ' The fallback repeats the same test. The width results are already cached, so no custom
        ' condition is evaluated a second time.
        If Not bCondition Then
            bCondition = (winProps.iPType <> ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV89_ColorFinish_StainAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
            bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "No" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
            bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "Yes (Interior and Exterior)" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
            bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "Yes (Interior and Exterior different)" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bCondition = Not winProps.CF_IsSlabCallWidth12
            End If
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = Not winProps.CF_IsSlabCallWidth14
            End If
        End If
        If bCondition Then
            Dim glass65 As Single = 0.0
            glass65 += 175
            Dim glass66 As Single = 0.0
            glass66 = glass65
            ' Subtracts from the current slab value. Example: 1691 − 175 = 1516.
            glass65 = winPMC.GetPriceModValue("Staining - Slab") - glass65
            winPMC.SetPriceModValue("Staining - Slab", glass65)
            AddPricingHistory("Staining - Slab", glass65, iUnit, -1, -1, -1, "-", 79747, glass66, False)
        End If

        ' Patio door with a visible "Steel Sidelite" answer. Here the rule needs a width condition
        ' to be true, not false, so it covers exactly the patio cases the first rule rejected.
        bCondition = (winProps.iPType = ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite" AndAlso IsVisible(winProps.Q15_UnitType_DirectSetSideliteOptions))
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            bCondition = winProps.CF_IsSlabCallWidth12
        End If
        ' Fallback: the same patio test with the width-14 condition. The combined rule is "steel
        ' sidelite and (width 12 or width 14)".
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite" AndAlso IsVisible(winProps.Q15_UnitType_DirectSetSideliteOptions))
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth14 Then
                    winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = winProps.CF_IsSlabCallWidth14
            End If
        End If
        ' "=" again: replaces the slab value with 1406. It is not added to an earlier amount.
        If bCondition Then
            Dim glass67 As Single = 0.0
            glass67 += 1406
            Dim glass68 As Single = 0.0
            glass68 = glass67
            winPMC.SetPriceModValue("Staining - Slab", glass67)
            AddPricingHistory("Staining - Slab", glass67, iUnit, -1, -1, -1, "=", 77020, glass68, False)
        End If

        ' Stain-reduction rule for the patio steel sidelite. Only the Q15 answer is checked here,
        ' not its visibility. The stain answer must be visible and must not be "No", "Unanswered"
        ' or either "Yes (Interior and Exterior...)" answer.
        bCondition = (winProps.iPType = ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite")
        bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "No" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
        bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "Yes (Interior and Exterior)" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
        bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "Yes (Interior and Exterior different)" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
        bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
        ' The width-14 condition is tried first here and width 12 in the fallback, the reverse of
        ' the earlier rules. The cached values make the order irrelevant to the result.
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth14 Then
                winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth14 = False
            End If
            bCondition = winProps.CF_IsSlabCallWidth14
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV15_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite")
            bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
            bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "No" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
            bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "Yes (Interior and Exterior)" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
            bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "Yes (Interior and Exterior different)" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth12 Then
                    winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth12 = False
                End If
                bCondition = winProps.CF_IsSlabCallWidth12
            End If
        End If
        If bCondition Then
            Dim glass69 As Single = 0.0
            glass69 += 114
            Dim glass70 As Single = 0.0
            glass70 = glass69
            ' Example: when the 1406 rule has fired, 1406 − 114 = 1292.
            glass69 = winPMC.GetPriceModValue("Staining - Slab") - glass69
            winPMC.SetPriceModValue("Staining - Slab", glass69)
            AddPricingHistory("Staining - Slab", glass69, iUnit, -1, -1, -1, "-", 79748, glass70, False)
        End If

        ' Type multipliers for the slab. Garden window and the two listed French types double it,
        ' the sliding door triples it and Frenchwood quadruples it. A unit has one iPType, so at
        ' most one of these three rules fires.
        bCondition = winProps.iPType = ProductTypes.Garden_Window
        If Not bCondition Then
            bCondition = winProps.iPType = ProductTypes.Inswing_French_Inswing_French
        End If
        If Not bCondition Then
            bCondition = winProps.iPType = ProductTypes.Inswing_French_Outswing_French
        End If
        If bCondition Then
            Dim glass71 As Single = 0.0
            glass71 += 2
            Dim glass72 As Single = 0.0
            glass72 = glass71
            ' The multiplier runs after the subtractions, so it scales the reduced amount. Example
            ' for a garden window: (1691 − 175) × 2 = 3032, not 1691 × 2 − 175.
            glass71 *= winPMC.GetPriceModValue("Staining - Slab")
            winPMC.SetPriceModValue("Staining - Slab", glass71)
            AddPricingHistory("Staining - Slab", glass71, iUnit, -1, -1, -1, "x", 79746, glass72, False)
        End If

        bCondition = winProps.iPType = ProductTypes.Inswing_French_Sliding_Door
        If bCondition Then
            Dim glass73 As Single = 0.0
            glass73 += 3
            Dim glass74 As Single = 0.0
            glass74 = glass73
            ' Example for a sliding door without the stain reduction: 1691 × 3 = 5073.
            glass73 *= winPMC.GetPriceModValue("Staining - Slab")
            winPMC.SetPriceModValue("Staining - Slab", glass73)
            AddPricingHistory("Staining - Slab", glass73, iUnit, -1, -1, -1, "x", 79755, glass74, False)
        End If

        bCondition = winProps.iPType = ProductTypes.Inswing_French_Frenchwood
        If bCondition Then
            Dim glass75 As Single = 0.0
            glass75 += 4
            Dim glass76 As Single = 0.0
            glass76 = glass75
            ' Example for Frenchwood with the stain reduction: 1516 × 4 = 6064.
            glass75 *= winPMC.GetPriceModValue("Staining - Slab")
            winPMC.SetPriceModValue("Staining - Slab", glass75)
            AddPricingHistory("Staining - Slab", glass75, iUnit, -1, -1, -1, "x", 79756, glass76, False)
        End If

        ' Glass moulding base rule. A patio door is judged by its sidelite moulding answer (Q124)
        ' and any other type by its door-panel moulding answer (Q123). Either way the answer must
        ' be visible and be one of the four "Mastergrain Textured" choices: C/M, Oak, Adler or
        ' Fir.
        bCondition = (winProps.iPType = ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured C/M" AndAlso IsVisible(winProps.Q124_SidelitePanel_SideliteGlassMoulding))
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured Oak" AndAlso IsVisible(winProps.Q124_SidelitePanel_SideliteGlassMoulding))
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured Adler" AndAlso IsVisible(winProps.Q124_SidelitePanel_SideliteGlassMoulding))
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured Fir" AndAlso IsVisible(winProps.Q124_SidelitePanel_SideliteGlassMoulding))
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType <> ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV123_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured Oak" AndAlso IsVisible(winProps.Q123_DoorPanel_GlassMoulding))
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType <> ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV123_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured C/M" AndAlso IsVisible(winProps.Q123_DoorPanel_GlassMoulding))
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType <> ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV123_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured Adler" AndAlso IsVisible(winProps.Q123_DoorPanel_GlassMoulding))
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType <> ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV123_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured Fir" AndAlso IsVisible(winProps.Q123_DoorPanel_GlassMoulding))
        End If
        If bCondition Then
            Dim glass77 As Single = 0.0
            glass77 += 228
            Dim glass78 As Single = 0.0
            glass78 = glass77
            ' "=" rule: sets the glass moulding modifier to 228, replacing any prior value.
            winPMC.SetPriceModValue("Staining - Glass Moulding", glass77)
            AddPricingHistory("Staining - Glass Moulding", glass77, iUnit, -1, -1, -1, "=", 77021, glass78, False)
        End If

        ' Extra charge for a non-patio unit with visible "Mastergrain Textured Fir" door-panel
        ' moulding and a visible "Exterior Decorative Shelf". The stain answer must be visible and
        ' must not be "Unanswered", "No", "Stain Interior Only" or "Yes (Interior and Exterior
        ' different)". A Fir answer also satisfies the base rule, so 228 is already set here.
        bCondition = (winProps.iPType <> ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV123_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured Fir" AndAlso IsVisible(winProps.Q123_DoorPanel_GlassMoulding))
        bCondition = (bCondition AndAlso winProps.QV90_DoorPanel_DecorativeShelfAnswer = "Exterior Decorative Shelf" AndAlso IsVisible(winProps.Q90_DoorPanel_DecorativeShelf))
        bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
        bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "No" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
        bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "Stain Interior Only" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
        bCondition = (bCondition AndAlso winProps.QV89_ColorFinish_StainAnswer <> "Yes (Interior and Exterior different)" AndAlso IsVisible(winProps.Q89_ColorFinish_Stain))
        If bCondition Then
            Dim glass79 As Single = 0.0
            glass79 += 323
            Dim glass80 As Single = 0.0
            glass80 = glass79
            ' Adds to the running value. Example: 228 + 323 = 551.
            glass79 += winPMC.GetPriceModValue("Staining - Glass Moulding")
            winPMC.SetPriceModValue("Staining - Glass Moulding", glass79)
            AddPricingHistory("Staining - Glass Moulding", glass79, iUnit, -1, -1, -1, "+", 79758, glass80, False)
        End If

        ' Glass-quantity multipliers. The count comes from the sidelite quantity (Q128) on a patio
        ' door and the door-panel quantity (Q127) otherwise. Answers are compared as exact
        ' strings, so each unit matches at most one of the "2" to "5" rules.
        bCondition = (winProps.iPType = ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV128_SidelitePanel_SideliteGlassQuantityAnswer = "2" AndAlso IsVisible(winProps.Q128_SidelitePanel_SideliteGlassQuantity))
        If Not bCondition Then
            bCondition = (winProps.iPType <> ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV127_DoorPanel_GlassQuantityAnswer = "2" AndAlso IsVisible(winProps.Q127_DoorPanel_GlassQuantity))
        End If
        If bCondition Then
            Dim glass81 As Single = 0.0
            glass81 += 2
            Dim glass82 As Single = 0.0
            glass82 = glass81
            ' Example: a Fir unit with the shelf and quantity "2" gives 551 × 2 = 1102.
            glass81 *= winPMC.GetPriceModValue("Staining - Glass Moulding")
            winPMC.SetPriceModValue("Staining - Glass Moulding", glass81)
            AddPricingHistory("Staining - Glass Moulding", glass81, iUnit, -1, -1, -1, "x", 77022, glass82, False)
        End If

        bCondition = (winProps.iPType = ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV128_SidelitePanel_SideliteGlassQuantityAnswer = "3" AndAlso IsVisible(winProps.Q128_SidelitePanel_SideliteGlassQuantity))
        If Not bCondition Then
            bCondition = (winProps.iPType <> ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV127_DoorPanel_GlassQuantityAnswer = "3" AndAlso IsVisible(winProps.Q127_DoorPanel_GlassQuantity))
        End If
        If bCondition Then
            Dim glass83 As Single = 0.0
            glass83 += 3
            Dim glass84 As Single = 0.0
            glass84 = glass83
            ' Example: the base 228 with quantity "3" gives 228 × 3 = 684.
            glass83 *= winPMC.GetPriceModValue("Staining - Glass Moulding")
            winPMC.SetPriceModValue("Staining - Glass Moulding", glass83)
            AddPricingHistory("Staining - Glass Moulding", glass83, iUnit, -1, -1, -1, "x", 77023, glass84, False)
        End If

        bCondition = (winProps.iPType = ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV128_SidelitePanel_SideliteGlassQuantityAnswer = "4" AndAlso IsVisible(winProps.Q128_SidelitePanel_SideliteGlassQuantity))
        If Not bCondition Then
            bCondition = (winProps.iPType <> ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV127_DoorPanel_GlassQuantityAnswer = "4" AndAlso IsVisible(winProps.Q127_DoorPanel_GlassQuantity))
        End If
        If bCondition Then
            Dim glass85 As Single = 0.0
            glass85 += 4
            Dim glass86 As Single = 0.0
            glass86 = glass85
            glass85 *= winPMC.GetPriceModValue("Staining - Glass Moulding")
            winPMC.SetPriceModValue("Staining - Glass Moulding", glass85)
            AddPricingHistory("Staining - Glass Moulding", glass85, iUnit, -1, -1, -1, "x", 77024, glass86, False)
        End If

        ' Only the door-panel quantity has a "5" rule. A patio door whose sidelite quantity is "5"
        ' gets no quantity multiplier here.
        bCondition = (winProps.iPType <> ProductTypes.Inswing_French_Patio_Door AndAlso winProps.QV127_DoorPanel_GlassQuantityAnswer = "5" AndAlso IsVisible(winProps.Q127_DoorPanel_GlassQuantity))
        If bCondition Then
            Dim glass87 As Single = 0.0
            glass87 += 5
            Dim glass88 As Single = 0.0
            glass88 = glass87
            glass87 *= winPMC.GetPriceModValue("Staining - Glass Moulding")
            winPMC.SetPriceModValue("Staining - Glass Moulding", glass87)
            AddPricingHistory("Staining - Glass Moulding", glass87, iUnit, -1, -1, -1, "x", 77025, glass88, False)
        End If

        ' Type multipliers for glass moulding, using the same type groups and factors as the slab
        ' multipliers. They apply after the quantity multiplier, so the two compound.
        bCondition = winProps.iPType = ProductTypes.Inswing_French_Outswing_French
        If Not bCondition Then
            bCondition = winProps.iPType = ProductTypes.Garden_Window
        End If
        If Not bCondition Then
            bCondition = winProps.iPType = ProductTypes.Inswing_French_Inswing_French
        End If
        If bCondition Then
            Dim glass89 As Single = 0.0
            glass89 += 2
            Dim glass90 As Single = 0.0
            glass90 = glass89
            ' Example: a garden window with Fir and the shelf at quantity "2" gives 551 × 2 × 2 =
            ' 2204.
            glass89 *= winPMC.GetPriceModValue("Staining - Glass Moulding")
            winPMC.SetPriceModValue("Staining - Glass Moulding", glass89)
            AddPricingHistory("Staining - Glass Moulding", glass89, iUnit, -1, -1, -1, "x", 77026, glass90, False)
        End If

        bCondition = winProps.iPType = ProductTypes.Inswing_French_Sliding_Door
        If bCondition Then
            Dim glass91 As Single = 0.0
            glass91 += 3
            Dim glass92 As Single = 0.0
            glass92 = glass91
            ' Example: a sliding door at the base 228 with no quantity match gives 228 × 3 = 684.
            glass91 *= winPMC.GetPriceModValue("Staining - Glass Moulding")
            winPMC.SetPriceModValue("Staining - Glass Moulding", glass91)
            AddPricingHistory("Staining - Glass Moulding", glass91, iUnit, -1, -1, -1, "x", 77027, glass92, False)
        End If

        bCondition = winProps.iPType = ProductTypes.Inswing_French_Frenchwood
        If bCondition Then
            Dim glass93 As Single = 0.0
            glass93 += 4
            Dim glass94 As Single = 0.0
            glass94 = glass93
            ' Last step for this modifier. Example: Frenchwood at quantity "4" with the base 228
            ' gives 228 × 4 × 4 = 3648.
            glass93 *= winPMC.GetPriceModValue("Staining - Glass Moulding")
            winPMC.SetPriceModValue("Staining - Glass Moulding", glass93)
            AddPricingHistory("Staining - Glass Moulding", glass93, iUnit, -1, -1, -1, "x", 77028, glass94, False)
        End If
    End Sub

End Class
