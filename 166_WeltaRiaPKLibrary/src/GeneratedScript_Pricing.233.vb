' Sets price modifiers for one window or door unit in a PriceModContainer.
' GeneratePriceMods_PB9_R77248 first hands each product type to its own sub-block, then applies
' glass surcharges looked up by unit width. For the sliding door, GeneratePriceMods_PB9_R77156
' sorts the frame width into ranges. The first two ranges pass to routines that split on frame
' height and a cached sill condition, and these end in leaf routines that set a fixed base price
' from the jamb depth answer. Every priced rule writes its value with SetPriceModValue and then
' logs it with AddPricingHistory under its rule number. The sill condition is cached on winProps
' and shared across these routines.
Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing


#Region "GeneratePriceMods Script"

#Region "Price Functional Block: GeneratePriceMods"

#Region "Price Referenced Blocks: GeneratePriceMods"

#Region "GeneratePriceMods_PB9_R77248"
    ''' <summary>
    ''' Runs the product-type sub-block before any glass rule, so base-price work for the unit
    ''' happens first. The glass rules below are independent If blocks checked in order. For one
    ''' glass answer, at most one rule per product type writes a given modifier name.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77248(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' iPType holds a single value, so at most one of these three sub-block calls runs per
        ' unit.
        If (winProps.iPType = ProductTypes.SlidingDoor_Renaissance _
            ) Then
            GeneratePriceMods_PB9_R77156(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If (winProps.iPType = ProductTypes.Window_AWS_Curtainwall _
            ) Then
            GeneratePriceMods_PB9_R77157(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If (winProps.iPType = ProductTypes.Window_Block_Frame _
            ) Then
            GeneratePriceMods_PB9_R77158(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' dTemp and dParam1 are reused by every rule below. Each rule resets dParam1 to the unit
        ' width before its lookup, so no value carries over from an earlier rule.
        Dim dTemp As Single

        Dim dParam1 As Single
        Dim ruleResult As Boolean
        ' Clear glass needs an exact "Clear" answer and a visible glass-type question. Any other
        ' answer, including one containing "Clear" as part of a longer text, skips this rule.
        If (winProps.iPType = ProductTypes.SlidingDoor_Renaissance AndAlso winProps.QV2_Glass_GlassTypeAnswer = "Clear" _
            AndAlso IsVisible(winProps.Q2_Glass_GlassType)) Then
            ruleResult = True
        Else
            ruleResult = False
        End If
        If (ruleResult) Then

            dParam1 = winPMC.ContainingUnit.Width

            Dim eReturnCode77580 As Data.PricingReturnCodes = 0

            ' Looks up the surcharge in the named pricing table by unit width (dParam1) for the
            ' current price book (m_iPriceBookID). The looked-up value is used directly as the
            ' modifier amount.
            dTemp = Me.DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Clear", "0", dParam1, 0.0F, eReturnCode77580, m_iPriceBookID)

            Dim dValue77580 As Single = dTemp

            Call winPMC.SetPriceModValue("Clear Glass", dValue77580)

            ' Records the modifier name, value, unit, rule number 77580 and the raw lookup result.
            ' The -1 arguments fill the sub-unit fields, which these unit-level rules do not use.
            Call Me.AddPricingHistory("Clear Glass", dValue77580, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 77580, dTemp, False)

        End If
        Dim ruleResult78171 As Boolean
        ' Matches any glass answer containing "Low-E" in any letter case, except the exact
        ' V-Groove answer, which rule 78175 prices instead. The IsNullOrEmpty test comes first so
        ' that IndexOf is never called on Nothing. For example, "Triple LOW-E" matches, while an
        ' empty answer does not.
        If (winProps.iPType = ProductTypes.SlidingDoor_Renaissance _
            AndAlso Not (winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon") AndAlso IsVisible(winProps.Q2_Glass_GlassType) _
            AndAlso Not String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) AndAlso winProps.QV2_Glass_GlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 _
            AndAlso IsVisible(winProps.Q2_Glass_GlassType)) Then
            ruleResult78171 = True
        Else
            ruleResult78171 = False
        End If
        If (ruleResult78171) Then

            dParam1 = winPMC.ContainingUnit.Width

            Dim eReturnCode78171 As Data.PricingReturnCodes = 0

            dTemp = Me.DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E", "0", dParam1, 0.0F, eReturnCode78171, m_iPriceBookID)

            Dim dValue78171 As Single = dTemp

            Call winPMC.SetPriceModValue("Low E Argon Glass", dValue78171)

            Call Me.AddPricingHistory("Low E Argon Glass", dValue78171, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78171, dTemp, False)

        End If

        ' Curtainwall Low-E for every panel answer except the two center-operating ones. Unlike
        ' the sliding-door rules, this one does not check whether the glass question is visible.
        If (winProps.iPType = ProductTypes.Window_AWS_Curtainwall _
            AndAlso Not (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") _
            AndAlso Not (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") _
            AndAlso Not String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) AndAlso winProps.QV2_Glass_GlassTypeAnswer.IndexOf("low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 _
            AndAlso Not (winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon")) Then

            dParam1 = winPMC.ContainingUnit.Width

            Dim eReturnCode78172 As Data.PricingReturnCodes = 0

            dTemp = Me.DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E triple", "0", dParam1, 0.0F, eReturnCode78172, m_iPriceBookID)

            Dim dValue78172 As Single = dTemp

            Call winPMC.SetPriceModValue("Low E Argon Glass", dValue78172)

            Call Me.AddPricingHistory("Low E Argon Glass", dValue78172, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78172, dTemp, False)

        End If

        Dim ruleResult78173 As Boolean
        ' The two OrElse branches differ only in Left versus Right. Together they cover exactly
        ' the panel answers that the previous rule excludes, so one Low-E curtainwall rule fires
        ' at most, and it uses a different table.
        If ((winProps.iPType = ProductTypes.Window_AWS_Curtainwall _
            AndAlso winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" _
            AndAlso Not String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) AndAlso winProps.QV2_Glass_GlassTypeAnswer.IndexOf("low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 _
            AndAlso Not (winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon")) _
            OrElse (winProps.iPType = ProductTypes.Window_AWS_Curtainwall _
            AndAlso winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" _
            AndAlso Not String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) AndAlso winProps.QV2_Glass_GlassTypeAnswer.IndexOf("low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 _
            AndAlso Not (winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon"))) Then
            ruleResult78173 = True
        Else
            ruleResult78173 = False
        End If
        If (ruleResult78173) Then

            dParam1 = winPMC.ContainingUnit.Width

            Dim eReturnCode78173 As Data.PricingReturnCodes = 0

            dTemp = Me.DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E triple OXO", "0", dParam1, 0.0F, eReturnCode78173, m_iPriceBookID)

            Dim dValue78173 As Single = dTemp

            Call winPMC.SetPriceModValue("Low E Argon Glass", dValue78173)

            Call Me.AddPricingHistory("Low E Argon Glass", dValue78173, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78173, dTemp, False)

        End If

        ' Block-frame Low-E uses the same contains-but-not-V-Groove test as the rules above, and
        ' it also requires a visible glass question.
        If (winProps.iPType = ProductTypes.Window_Block_Frame _
            AndAlso Not String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) AndAlso winProps.QV2_Glass_GlassTypeAnswer.IndexOf("low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 _
            AndAlso IsVisible(winProps.Q2_Glass_GlassType) _
            AndAlso Not (winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon") AndAlso IsVisible(winProps.Q2_Glass_GlassType)) Then

            dParam1 = winPMC.ContainingUnit.Width

            Dim eReturnCode78174 As Data.PricingReturnCodes = 0

            dTemp = Me.DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E Quad", "0", dParam1, 0.0F, eReturnCode78174, m_iPriceBookID)

            Dim dValue78174 As Single = dTemp

            Call winPMC.SetPriceModValue("Low E Argon Glass", dValue78174)

            Call Me.AddPricingHistory("Low E Argon Glass", dValue78174, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78174, dTemp, False)

        End If
        Dim ruleResult78175 As Boolean
        ' The V-Groove answer is matched exactly here, and every Low-E rule excludes that same
        ' exact text. So a unit receives either "Low E Argon Glass" or "V-Groove Glass" from these
        ' rules, never both.
        If (winProps.iPType = ProductTypes.SlidingDoor_Renaissance _
            AndAlso (winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon")) Then
            ruleResult78175 = True
        Else
            ruleResult78175 = False
        End If
        If (ruleResult78175) Then

            dParam1 = winPMC.ContainingUnit.Width

            Dim eReturnCode78175 As Data.PricingReturnCodes = 0

            dTemp = Me.DataAccess.LookupPricingDim("Slider Renaissance Glass Option V-Groove dbl", "0", dParam1, 0.0F, eReturnCode78175, m_iPriceBookID)

            Dim dValue78175 As Single = dTemp

            Call winPMC.SetPriceModValue("V-Groove Glass", dValue78175)

            Call Me.AddPricingHistory("V-Groove Glass", dValue78175, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78175, dTemp, False)

        End If
        Dim ruleResult78176 As Boolean
        ' The same V-Groove test for curtainwall, priced from its own table.
        If (winProps.iPType = ProductTypes.Window_AWS_Curtainwall _
            AndAlso (winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon")) Then
            ruleResult78176 = True
        Else
            ruleResult78176 = False
        End If
        If (ruleResult78176) Then

            dParam1 = winPMC.ContainingUnit.Width

            Dim eReturnCode78176 As Data.PricingReturnCodes = 0

            dTemp = Me.DataAccess.LookupPricingDim("Slider Renaissance Glass Option V-Groove Tripl", "0", dParam1, 0.0F, eReturnCode78176, m_iPriceBookID)

            Dim dValue78176 As Single = dTemp

            Call winPMC.SetPriceModValue("V-Groove Glass", dValue78176)

            Call Me.AddPricingHistory("V-Groove Glass", dValue78176, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78176, dTemp, False)

        End If
        Dim ruleResult78177 As Boolean
        ' The same V-Groove test for block frame, priced from a third table.
        If (winProps.iPType = ProductTypes.Window_Block_Frame _
            AndAlso (winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon")) Then
            ruleResult78177 = True
        Else
            ruleResult78177 = False
        End If
        If (ruleResult78177) Then

            dParam1 = winPMC.ContainingUnit.Width

            Dim eReturnCode78177 As Data.PricingReturnCodes = 0

            dTemp = Me.DataAccess.LookupPricingDim("Slider Renaissance Glass Option V-Groove Quad", "0", dParam1, 0.0F, eReturnCode78177, m_iPriceBookID)

            Dim dValue78177 As Single = dTemp

            Call winPMC.SetPriceModValue("V-Groove Glass", dValue78177)

            Call Me.AddPricingHistory("V-Groove Glass", dValue78177, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78177, dTemp, False)

        End If
    End Sub

#End Region


#Region "GeneratePriceMods_PB9_R77156"
    ''' <summary>
    ''' Sorts the frame width into four ranges: (0, 59.375], (59.375, 70.375], (70.375, 83.375] and
    ''' (83.375, 94.5]. Each upper bound is inclusive, so a width of exactly 70.375 goes to R77326.
    ''' A width above 94.5, a width of zero or less, or a hidden width question calls no routine.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77156(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Only the first range needs the explicit > 0 test. The other ranges already require a
        ' width above a positive bound.
        If (winProps.DV9_FrameWidthValue > 0.0F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then

            If (winProps.DV9_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
                Call Me.GeneratePriceMods_PB9_R77325(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If

        If (winProps.DV9_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then

            If (winProps.DV9_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
                Call Me.GeneratePriceMods_PB9_R77326(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If

        ' This block and the next check their upper and lower bounds in the reverse order. The
        ' resulting range is the same.
        If (winProps.DV9_FrameWidthValue <= 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then

            If (winProps.DV9_FrameWidthValue > 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
                Call Me.GeneratePriceMods_PB9_R77327(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If

        If (winProps.DV9_FrameWidthValue <= 94.5F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then

            If (winProps.DV9_FrameWidthValue > 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
                Call Me.GeneratePriceMods_PB9_R77328(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub

#End Region


#Region "GeneratePriceMods_PB9_R77325"
    ''' <summary>
    ''' Chooses between the shorter-frame and taller-frame base prices. The cutoff height depends on
    ''' the sill condition: it is 81.188 when IsAllPVCSill is false and 81.5 when it is true. For
    ''' example, a height of 81.3 with a non-PVC sill goes to R82618, while the same height with a
    ''' PVC sill goes to R82617. If the height question is hidden, neither routine is called.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77325(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim ruleResult As Boolean
        If (winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            ruleResult = True
        Else
            ruleResult = False
        End If
        If (ruleResult) Then
            ' The custom condition is evaluated only on first need, and only after the height test
            ' has passed. Clearing CFNotSet_IsAllPVCSill makes every later check on the same
            ' winProps reuse the cached result, including checks in R77326.
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ruleResult = Not winProps.CF_IsAllPVCSill
        End If

        ' This is the fallback for a PVC sill, which uses the looser 81.5 limit. It also resets
        ' ruleResult to false for a non-PVC sill when the height lies between the two limits.
        If Not (ruleResult) Then
            If (winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
                ruleResult = True
            Else
                ruleResult = False
            End If
            If (ruleResult) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ruleResult = winProps.CF_IsAllPVCSill
            End If
        End If

        If (ruleResult) Then
            Call Me.GeneratePriceMods_PB9_R82617(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' This repeats the split with the comparisons reversed, so each visible height selects
        ' exactly one of R82617 and R82618.
        If (winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            ruleResult = True
        Else
            ruleResult = False
        End If
        If (ruleResult) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ruleResult = Not winProps.CF_IsAllPVCSill
        End If

        ' This is the fallback for a PVC sill, where the height must exceed 81.5 instead of
        ' 81.188.
        If Not (ruleResult) Then
            If (winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
                ruleResult = True
            Else
                ruleResult = False
            End If
            If (ruleResult) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ruleResult = winProps.CF_IsAllPVCSill
            End If
        End If

        If (ruleResult) Then
            Call Me.GeneratePriceMods_PB9_R82618(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

#End Region


#Region "GeneratePriceMods_PB9_R82617"
    ''' <summary>
    ''' Sets the base price for the first width range at the shorter height. Jamb depths 5 1/2" or 5
    ''' 3/8" give 2161, and 6 5/8" or 7 1/4" give 2296. Any other depth answer sets no base price
    ''' here. For example, an answer of 7 1/4" records 2296 under rule 78381.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82617(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim dTemp As Single

        Dim ruleResult As Boolean
        ' The doubled quote inside each literal is VB's escape for a single inch mark, so the
        ' answer must end with a quote character.
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            ruleResult = True
        Else
            ruleResult = False
        End If
        If (ruleResult) Then

            ' dTemp starts at zero and adds one constant, so the stored value equals that
            ' constant.
            dTemp = 0.0F
            dTemp = dTemp + 2161


            Dim dValue78379 As Single = dTemp

            Call winPMC.SetPriceModValue("Base Price", dValue78379)

            Call Me.AddPricingHistory("Base Price", dValue78379, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78379, dTemp, False)

        End If
        Dim ruleResult78381 As Boolean
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            ruleResult78381 = True
        Else
            ruleResult78381 = False
        End If
        If (ruleResult78381) Then

            dTemp = 0.0F
            dTemp = dTemp + 2296


            Dim dValue78381 As Single = dTemp

            Call winPMC.SetPriceModValue("Base Price", dValue78381)

            Call Me.AddPricingHistory("Base Price", dValue78381, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78381, dTemp, False)

        End If
    End Sub

#End Region


#Region "GeneratePriceMods_PB9_R82618"
    ''' <summary>
    ''' This is the taller-height counterpart of R82617 for the same width range. The prices are
    ''' 2732 for the shallower depths and 2903 for the deeper ones.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82618(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim dTemp As Single

        Dim ruleResult As Boolean
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            ruleResult = True
        Else
            ruleResult = False
        End If
        If (ruleResult) Then

            dTemp = 0.0F
            dTemp = dTemp + 2732


            Dim dValue78380 As Single = dTemp

            Call winPMC.SetPriceModValue("Base Price", dValue78380)

            Call Me.AddPricingHistory("Base Price", dValue78380, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78380, dTemp, False)

        End If
        Dim ruleResult78382 As Boolean
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            ruleResult78382 = True
        Else
            ruleResult78382 = False
        End If
        If (ruleResult78382) Then

            dTemp = 0.0F
            dTemp = dTemp + 2903


            Dim dValue78382 As Single = dTemp

            Call winPMC.SetPriceModValue("Base Price", dValue78382)

            Call Me.AddPricingHistory("Base Price", dValue78382, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78382, dTemp, False)

        End If
    End Sub

#End Region


#Region "GeneratePriceMods_PB9_R77326"
    ''' <summary>
    ''' This applies the same height and sill split as R77325 for the second width range (59.375,
    ''' 70.375]. It hands off to R82619 or R82620 and updates the same cached sill condition on
    ''' winProps.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77326(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim ruleResult As Boolean
        If (winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            ruleResult = True
        Else
            ruleResult = False
        End If
        If (ruleResult) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ruleResult = Not winProps.CF_IsAllPVCSill
        End If

        If Not (ruleResult) Then
            If (winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
                ruleResult = True
            Else
                ruleResult = False
            End If
            If (ruleResult) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ruleResult = winProps.CF_IsAllPVCSill
            End If
        End If

        If (ruleResult) Then
            Call Me.GeneratePriceMods_PB9_R82619(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If (winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            ruleResult = True
        Else
            ruleResult = False
        End If
        If (ruleResult) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ruleResult = Not winProps.CF_IsAllPVCSill
        End If

        If Not (ruleResult) Then
            If (winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
                ruleResult = True
            Else
                ruleResult = False
            End If
            If (ruleResult) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ruleResult = winProps.CF_IsAllPVCSill
            End If
        End If

        If (ruleResult) Then
            Call Me.GeneratePriceMods_PB9_R82620(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

#End Region


#Region "GeneratePriceMods_PB9_R82619"
    ''' <summary>
    ''' Sets the base price for the second width range at the shorter height. The shallower depths
    ''' give 2335 and the deeper ones give 2482. Any other depth answer sets nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82619(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim dTemp As Single

        Dim ruleResult As Boolean
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            ruleResult = True
        Else
            ruleResult = False
        End If
        If (ruleResult) Then

            dTemp = 0.0F
            dTemp = dTemp + 2335


            Dim dValue77985 As Single = dTemp

            Call winPMC.SetPriceModValue("Base Price", dValue77985)

            Call Me.AddPricingHistory("Base Price", dValue77985, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 77985, dTemp, False)

        End If
        Dim ruleResult77987 As Boolean
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            ruleResult77987 = True
        Else
            ruleResult77987 = False
        End If
        If (ruleResult77987) Then

            dTemp = 0.0F
            dTemp = dTemp + 2482


            Dim dValue77987 As Single = dTemp

            Call winPMC.SetPriceModValue("Base Price", dValue77987)

            Call Me.AddPricingHistory("Base Price", dValue77987, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 77987, dTemp, False)

        End If
    End Sub

#End Region


#Region "GeneratePriceMods_PB9_R82620"
    ''' <summary>
    ''' Sets the base price for the second width range at the taller height. The shallower depths
    ''' give 2977 and the deeper ones give 3148. Any other depth answer sets nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82620(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim dTemp As Single

        Dim ruleResult As Boolean
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            ruleResult = True
        Else
            ruleResult = False
        End If
        If (ruleResult) Then

            dTemp = 0.0F
            dTemp = dTemp + 2977


            Dim dValue77986 As Single = dTemp

            Call winPMC.SetPriceModValue("Base Price", dValue77986)

            Call Me.AddPricingHistory("Base Price", dValue77986, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 77986, dTemp, False)

        End If
        Dim ruleResult77988 As Boolean
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            ruleResult77988 = True
        Else
            ruleResult77988 = False
        End If
        If (ruleResult77988) Then

            dTemp = 0.0F
            dTemp = dTemp + 3148


            Dim dValue77988 As Single = dTemp

            Call winPMC.SetPriceModValue("Base Price", dValue77988)

            Call Me.AddPricingHistory("Base Price", dValue77988, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 77988, dTemp, False)

        End If
    End Sub

#End Region


#End Region

#End Region

#End Region

End Class
