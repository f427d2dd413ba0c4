' Fills a per-window PriceModContainer with price values by testing window and grille properties,
' then writes each result under a named key ("Base Price", "Grille Price", "Aluminum Mesh",
' "Reinforcement"). Every write is logged through AddPricingHistory with an operator tag and a
' numeric rule id. All subs take the same five parameters, and none of them reads wsProps. Rules
' inside a sub run top to bottom: an "=" rule replaces the stored value, and an "x" rule
' multiplies whatever is stored at that moment, so the order of the rules decides the result. The
' grille sub caches a custom condition on winProps through a not-set flag.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Picks a base price from seven frame-width bands. Each band excludes its lower edge and
    ''' includes its upper edge, so at most one band matches. For example, a width of exactly 58.25
    ''' gets 1468, and 58.3 gets 1525. If the width is zero or less, above 138.1875, or
    ''' D9_FrameWidthFree is not visible, no rule fires and "Base Price" keeps whatever value it
    ''' held before the call.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59769(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Int32)
        ' dPM is the value written to the container, and dPMReturns is the rule's own contribution
        ' passed to the history. In "=" rules the two are equal. In "x" rules dPMReturns keeps the
        ' factor while dPM becomes the product.
        Dim dPM As Single
        Dim dPMReturns As Single
        ' The visibility test appears on both sides of the AndAlso. Both the value range and the
        ' visibility must hold, so a hidden width field blocks every band even when it holds a
        ' value.
        If (winProps.DV9_FrameWidthValue > 0.0F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 58.25F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            dPMReturns = 0
            dPM = 0
            ' dPM is reset to zero before the constant is added, so the stored Base Price is the
            ' band constant itself and never a total carried over from an earlier band or call.
            dPM = dPM + 1468
            dPMReturns = dPM
            winPMC.SetPriceModValue("Base Price", dPM)
            ' "=" tags this entry as an assignment. The rule id (59768) differs from the number in
            ' the sub's name, so history entries must be traced by this argument. The -1 arguments
            ' are passed the same way in every call in this class.
            AddPricingHistory("Base Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59768, dPMReturns, False)
        End If
        If (winProps.DV9_FrameWidthValue > 58.25F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.125F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 1525
            dPMReturns = dPM
            winPMC.SetPriceModValue("Base Price", dPM)
            AddPricingHistory("Base Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59767, dPMReturns, False)
        End If
        If (winProps.DV9_FrameWidthValue > 70.125F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 83.125F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 1658
            dPMReturns = dPM
            winPMC.SetPriceModValue("Base Price", dPM)
            AddPricingHistory("Base Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59766, dPMReturns, False)
        End If
        If (winProps.DV9_FrameWidthValue > 83.125F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 94.0F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 1887
            dPMReturns = dPM
            winPMC.SetPriceModValue("Base Price", dPM)
            AddPricingHistory("Base Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59765, dPMReturns, False)
        End If
        If (winProps.DV9_FrameWidthValue > 94.0F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 102.375F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 2116
            dPMReturns = dPM
            winPMC.SetPriceModValue("Base Price", dPM)
            AddPricingHistory("Base Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59764, dPMReturns, False)
        End If
        If (winProps.DV9_FrameWidthValue > 102.375F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 121.875F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 2354
            dPMReturns = dPM
            winPMC.SetPriceModValue("Base Price", dPM)
            AddPricingHistory("Base Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59763, dPMReturns, False)
        End If
        ' This is the widest band. Widths above 138.1875 fall through every test here.
        If (winProps.DV9_FrameWidthValue > 121.875F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 138.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 2849
            dPMReturns = dPM
            winPMC.SetPriceModValue("Base Price", dPM)
            AddPricingHistory("Base Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59762, dPMReturns, False)
        End If
    End Sub


    ''' <summary>
    ''' Uses the same seven width bands as the sub above but with higher constants. It then may
    ''' scale the chosen base price by 0.65. The multiplier must stay after the band rules, because
    ''' it reads the value they store.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59777(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Int32)
        Dim dPM As Single
        Dim dPMReturns As Single
        If (winProps.DV9_FrameWidthValue > 0.0F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 58.25F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 1611
            dPMReturns = dPM
            winPMC.SetPriceModValue("Base Price", dPM)
            AddPricingHistory("Base Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59776, dPMReturns, False)
        End If
        If (winProps.DV9_FrameWidthValue > 58.25F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.125F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 1668
            dPMReturns = dPM
            winPMC.SetPriceModValue("Base Price", dPM)
            AddPricingHistory("Base Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59775, dPMReturns, False)
        End If
        If (winProps.DV9_FrameWidthValue > 70.125F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 83.125F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 1820
            dPMReturns = dPM
            winPMC.SetPriceModValue("Base Price", dPM)
            AddPricingHistory("Base Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59774, dPMReturns, False)
        End If
        If (winProps.DV9_FrameWidthValue > 83.125F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 94.0F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 2182
            dPMReturns = dPM
            winPMC.SetPriceModValue("Base Price", dPM)
            AddPricingHistory("Base Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59773, dPMReturns, False)
        End If
        If (winProps.DV9_FrameWidthValue > 94.0F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 102.375F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 2363
            dPMReturns = dPM
            winPMC.SetPriceModValue("Base Price", dPM)
            AddPricingHistory("Base Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59772, dPMReturns, False)
        End If
        If (winProps.DV9_FrameWidthValue > 102.375F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 121.875F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 2611
            dPMReturns = dPM
            winPMC.SetPriceModValue("Base Price", dPM)
            AddPricingHistory("Base Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59771, dPMReturns, False)
        End If
        If (winProps.DV9_FrameWidthValue > 121.875F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 138.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 3154
            dPMReturns = dPM
            winPMC.SetPriceModValue("Base Price", dPM)
            AddPricingHistory("Base Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59770, dPMReturns, False)
        End If
        ' AndAlso binds tighter than OrElse, so this reads as (jamb 3 1/2" and exterior-set
        ' thermo) or (jamb 3 1/2" and interior-set thermo). The doubled quote is VB escaping for
        ' one quote character, so the answer must match 3 1/2" exactly, including case. Any other
        ' glazing answer skips the multiplier.
        If (winProps.QV22_Frame_JambWidthAnswer = "3 1/2""" AndAlso IsVisible(winProps.Q22_Frame_JambWidth)) AndAlso (winProps.QV5_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod)) OrElse (winProps.QV22_Frame_JambWidthAnswer = "3 1/2""" AndAlso IsVisible(winProps.Q22_Frame_JambWidth)) AndAlso (winProps.QV5_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q5_Glass_GlazingMethod)) Then
            dPMReturns = 0
            dPM = 0
            ' Worked example: a width of 80 falls in the 70.125–83.125 band, so Base Price is
            ' 1820. This rule then stores 0.65 × 1820 = 1183.
            dPM = dPM + 0.65F
            ' dPMReturns is captured before the multiplication, so the history records the factor
            ' 0.65 while dPM becomes the product.
            dPMReturns = dPM
            ' The multiplier reads whatever "Base Price" holds now. If no band matched in this
            ' call, it scales the value left from earlier processing rather than a band price.
            dPM = dPM * winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", dPM)
            ' "x" tags the entry as a multiplier, which pairs with dPMReturns holding the factor
            ' and not the result.
            AddPricingHistory("Base Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "x", 59779, dPMReturns, False)
        End If
    End Sub


    ''' <summary>
    ''' Sets "Grille Price" from a width-based table lookup. The table is chosen by the pair
    ''' (gaProps.iGAI, winProps.iGPI), and only when IsTypicalGrillePattern holds. iGAI 1 and 2
    ''' share the same table for each iGPI value, while iGAI 3 and 4 each have their own. The nine
    ''' pairs are all distinct, so at most one block writes the price in a call. If none matches,
    ''' "Grille Price" is left untouched.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59798(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Int32)
        Dim dPM As Single
        Dim dPMReturns As Single
        ' bCondition is reused by every rule. It is reassigned at the start of each block, so no
        ' result leaks from one rule into the next.
        Dim bCondition As Boolean

        ' The cheap integer test runs first. CustomCondition is reached only when the pair
        ' matches, so windows without a matching grille pair never trigger it.
        bCondition = gaProps.iGAI = 1 AndAlso winProps.iGPI = 2
        If bCondition Then
            ' CFNotSet_IsTypicalGrillePattern works as a cache flag. The first matching rule
            ' computes the custom condition and clears the flag, and every later rule reuses
            ' CF_IsTypicalGrillePattern instead of calling CustomCondition again. If code
            ' elsewhere changes the window without setting the flag back to True, the stale result
            ' is reused.
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        ' This is the fallback pair with iGAI 2. If the iGAI 1 test matched but the pattern check
        ' failed, this test cannot match either, so bCondition stays False. If the pair matches
        ' here, the cached pattern result decides.
        If Not bCondition Then
            bCondition = gaProps.iGAI = 2 AndAlso winProps.iGPI = 2
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If bCondition Then
            dPMReturns = 0
            ' The lookup key is the width of the containing unit, not the frame-width value used
            ' for the base price.
            dPM = winPMC.ContainingUnit.Width
            ' The lookup's return value replaces dPM outright. The table name is a literal key, so
            ' renaming a pricing table means updating these strings to match exactly.
            dPM = DataAccess.LookupPricingDim("Slider Luma Grilles Rect or Georg BORDER", "0", dPM, 0.0F, Nothing, m_iPriceBookID)
            dPMReturns = dPM
            winPMC.SetPriceModValue("Grille Price", dPM)
            AddPricingHistory("Grille Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59356, dPMReturns, False)
        End If

        bCondition = gaProps.iGAI = 1 AndAlso winProps.iGPI = 1
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If Not bCondition Then
            bCondition = gaProps.iGAI = 2 AndAlso winProps.iGPI = 1
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If bCondition Then
            dPMReturns = 0
            dPM = winPMC.ContainingUnit.Width
            dPM = DataAccess.LookupPricingDim("Slider Luma Grilles Rect or Georg STD", "0", dPM, 0.0F, Nothing, m_iPriceBookID)
            dPMReturns = dPM
            winPMC.SetPriceModValue("Grille Price", dPM)
            AddPricingHistory("Grille Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59357, dPMReturns, False)
        End If

        bCondition = gaProps.iGAI = 1 AndAlso winProps.iGPI = 5
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If Not bCondition Then
            bCondition = gaProps.iGAI = 2 AndAlso winProps.iGPI = 5
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If bCondition Then
            dPMReturns = 0
            dPM = winPMC.ContainingUnit.Width
            dPM = DataAccess.LookupPricingDim("Slider Luma Grilles Rect or Georg VALENCIA", "0", dPM, 0.0F, Nothing, m_iPriceBookID)
            dPMReturns = dPM
            winPMC.SetPriceModValue("Grille Price", dPM)
            AddPricingHistory("Grille Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59358, dPMReturns, False)
        End If

        ' iGAI 3 has no fallback pair; only the direct test plus the pattern check applies.
        bCondition = gaProps.iGAI = 3 AndAlso winProps.iGPI = 2
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If bCondition Then
            dPMReturns = 0
            dPM = winPMC.ContainingUnit.Width
            ' iGAI 3 with iGPI 2 uses the same "SlimLine BORDER" table as iGAI 4 with iGPI 2
            ' further down. Only the history id (59359 vs 59362) tells the two apart.
            dPM = DataAccess.LookupPricingDim("Slider Luma Grilles SlimLine BORDER", "0", dPM, 0.0F, Nothing, m_iPriceBookID)
            dPMReturns = dPM
            winPMC.SetPriceModValue("Grille Price", dPM)
            AddPricingHistory("Grille Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59359, dPMReturns, False)
        End If

        bCondition = gaProps.iGAI = 3 AndAlso winProps.iGPI = 1
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If bCondition Then
            dPMReturns = 0
            dPM = winPMC.ContainingUnit.Width
            ' For iGPI 1, iGAI 3 reads the "Georg 1in STD" table while iGAI 4 reads "SlimLine
            ' STD". Tables differ by this value even though the pattern type is the same.
            dPM = DataAccess.LookupPricingDim("Slider Luma Grilles Georg 1in STD", "0", dPM, 0.0F, Nothing, m_iPriceBookID)
            dPMReturns = dPM
            winPMC.SetPriceModValue("Grille Price", dPM)
            AddPricingHistory("Grille Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59360, dPMReturns, False)
        End If

        bCondition = gaProps.iGAI = 3 AndAlso winProps.iGPI = 5
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If bCondition Then
            dPMReturns = 0
            dPM = winPMC.ContainingUnit.Width
            dPM = DataAccess.LookupPricingDim("Slider Luma Grilles Georg 1in VALENCIA", "0", dPM, 0.0F, Nothing, m_iPriceBookID)
            dPMReturns = dPM
            winPMC.SetPriceModValue("Grille Price", dPM)
            AddPricingHistory("Grille Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59361, dPMReturns, False)
        End If

        ' iGAI 4 is handled like iGAI 3, with a direct test and no fallback pair. It still goes
        ' through the shared pattern cache.
        bCondition = gaProps.iGAI = 4 AndAlso winProps.iGPI = 2
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If bCondition Then
            dPMReturns = 0
            dPM = winPMC.ContainingUnit.Width
            dPM = DataAccess.LookupPricingDim("Slider Luma Grilles SlimLine BORDER", "0", dPM, 0.0F, Nothing, m_iPriceBookID)
            dPMReturns = dPM
            winPMC.SetPriceModValue("Grille Price", dPM)
            AddPricingHistory("Grille Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59362, dPMReturns, False)
        End If

        bCondition = gaProps.iGAI = 4 AndAlso winProps.iGPI = 1
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If bCondition Then
            dPMReturns = 0
            dPM = winPMC.ContainingUnit.Width
            dPM = DataAccess.LookupPricingDim("Slider Luma Grilles SlimLine STD", "0", dPM, 0.0F, Nothing, m_iPriceBookID)
            dPMReturns = dPM
            winPMC.SetPriceModValue("Grille Price", dPM)
            AddPricingHistory("Grille Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59363, dPMReturns, False)
        End If

        bCondition = gaProps.iGAI = 4 AndAlso winProps.iGPI = 5
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If bCondition Then
            dPMReturns = 0
            dPM = winPMC.ContainingUnit.Width
            ' The table name is passed verbatim, so it must match the stored name character for
            ' character.
            dPM = DataAccess.LookupPricingDim("Slider Luma Grilles SlimLine VALANCIA", "0", dPM, 0.0F, Nothing, m_iPriceBookID)
            dPMReturns = dPM
            winPMC.SetPriceModValue("Grille Price", dPM)
            AddPricingHistory("Grille Price", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59364, dPMReturns, False)
        End If
    End Sub


    ''' <summary>
    ''' Sets "Aluminum Mesh" to 5 when the product type is 24. It doubles the stored value when the
    ''' screen option mentions "Two". Example: type 24 with the answer "Two Screens" stores 5, then
    ''' 2 × 5 = 10.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59829(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Int32)
        Dim dPM As Single
        Dim dPMReturns As Single
        If winProps.iPType = CType(24, ProductTypes) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 5
            dPMReturns = dPM
            winPMC.SetPriceModValue("Aluminum Mesh", dPM)
            AddPricingHistory("Aluminum Mesh", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59800, dPMReturns, False)
        End If
        ' The IsNullOrEmpty check runs first, so IndexOf is never called on Nothing. The match is
        ' case-insensitive and can fall anywhere in the answer, so "two", "TWO" or "Twofold" all
        ' qualify. Visibility is tested last.
        If (Not String.IsNullOrEmpty(winProps.QV34_Screen_ScreenOptionAnswer) AndAlso (winProps.QV34_Screen_ScreenOptionAnswer.IndexOf("Two", StringComparison.InvariantCultureIgnoreCase) >= 0)) AndAlso IsVisible(winProps.Q34_Screen_ScreenOption) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 2
            dPMReturns = dPM
            ' The factor multiplies whatever "Aluminum Mesh" holds. For a product type other than
            ' 24, it doubles any value stored earlier, or whatever GetPriceModValue returns for an
            ' unset key.
            dPM = dPM * winPMC.GetPriceModValue("Aluminum Mesh")
            winPMC.SetPriceModValue("Aluminum Mesh", dPM)
            AddPricingHistory("Aluminum Mesh", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "x", 59801, dPMReturns, False)
        End If
    End Sub


    ''' <summary>
    ''' Sets "Reinforcement" to 30 for product type 24 or 45 for type 25. The two tests compare the
    ''' same field against different values, so at most one fires. Any other type leaves the key as
    ''' it was.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59805(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Int32)
        Dim dPM As Single
        Dim dPMReturns As Single
        If winProps.iPType = CType(24, ProductTypes) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 30
            dPMReturns = dPM
            winPMC.SetPriceModValue("Reinforcement", dPM)
            AddPricingHistory("Reinforcement", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59803, dPMReturns, False)
        End If
        ' This rule assigns and does not add. If a type-24 test were ever followed by a true
        ' type-25 test in the same pass, only 45 would remain.
        If winProps.iPType = CType(25, ProductTypes) Then
            dPMReturns = 0
            dPM = 0
            dPM = dPM + 45
            dPMReturns = dPM
            winPMC.SetPriceModValue("Reinforcement", dPM)
            AddPricingHistory("Reinforcement", dPM, iUnit, -1.0F, CType(-1, SubUnitTypes), -1, "=", 59804, dPMReturns, False)
        End If
    End Sub

End Class
