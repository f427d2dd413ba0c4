' Computes per-window price modifiers for "Reinforcement" and for the exterior and interior frame
' extensions, driven by the reinforced meeting sash answer, the product type and the frame height.
' Each rule writes into the shared PriceModContainer and logs the step through AddPricingHistory.
' Rules marked "=" overwrite a modifier, while "+" and "x" read the current value and combine with
' it, so the order of rules inside each method decides the final amount.
' GeneratePriceMods_PB7_R63062 sets the reinforcement base, delegates to R84261 or R84264
' depending on frame height, and then applies a multiplier. The two frame-extension methods each
' set a base amount by product type and then add a tall-frame surcharge.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing



    ''' <summary>
    ''' Builds the "Reinforcement" modifier in four stages: set, add, height-dependent additions,
    ''' multiply. For example, with answer "MSA VR-C6-4" visible, a frame height of 80 and
    ''' iBasePType 25, the value becomes 100, then 200, then 386, 479 and 572 in R84261, and finally
    ''' 1144 after doubling.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63062(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        ' Because this step overwrites, any earlier Reinforcement value is discarded. The answers
        ' "No Reinforcement" and "Reinforced Meeting Sash" skip it, so "Reinforced Meeting Sash"
        ' builds only on whatever value the container already holds.
        If (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer <> "No Reinforcement") AndAlso (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer <> "Reinforced Meeting Sash") AndAlso IsVisible(winProps.Q27_Hardware_ReinforcedMeetingSash) Then
            Dim d As Single
            Dim h As Single
            d = 0.0
            d = d + 100.0F
            h = d
            winPMC.SetPriceModValue("Reinforcement", d)
            ' Records the resulting total d, the step's own amount h, the operator and a rule
            ' number, so the price can be traced step by step.
            AddPricingHistory("Reinforcement", d, iUnit, -1.0F, -1, -1.0F, "=", 84258, h, False)
        End If
        ' Only the C6 variants 0 to 4 reach this rule. It adds 100 onto the 100 set just above,
        ' giving 200 before the height rules run.
        If (((((winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C6-0") OrElse (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C6-1")) OrElse (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C6-2")) OrElse (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C6-3")) OrElse (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C6-4")) AndAlso IsVisible(winProps.Q27_Hardware_ReinforcedMeetingSash) Then
            Dim d As Single
            Dim h As Single
            d = 0.0
            d = d + 100.0F
            h = d
            ' h has already captured the 100 increment, so history keeps the increment apart from
            ' the running total that d now becomes.
            d = d + winPMC.GetPriceModValue("Reinforcement")
            winPMC.SetPriceModValue("Reinforcement", d)
            AddPricingHistory("Reinforcement", d, iUnit, -1.0F, -1, -1.0F, "+", 84259, h, False)
        End If
        ' Together with the next test, this splits frames at 81: a height of exactly 81 goes to
        ' R84261. If the frame-height field is not visible, neither height method runs.
        If (winProps.DV24_FrameHeightValue <= 81.0F) AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            GeneratePriceMods_PB7_R84261(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.DV24_FrameHeightValue > 81.0F) AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            GeneratePriceMods_PB7_R84264(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This test uses iBasePType, unlike the frame-extension methods, which test iPType.
        ' Because it runs after every addition, the doubling covers the whole accumulated amount;
        ' moving it earlier would change totals.
        If ((winProps.iBasePType = 25) OrElse (winProps.iBasePType = 26)) Then
            Dim d As Single
            Dim h As Single
            d = 0.0
            d = d + 2.0F
            h = d
            ' d holds the factor 2 at this point and h keeps that factor for history. The product
            ' then replaces the stored value.
            d = d * winPMC.GetPriceModValue("Reinforcement")
            winPMC.SetPriceModValue("Reinforcement", d)
            AddPricingHistory("Reinforcement", d, iUnit, -1.0F, -1, -1.0F, "x", 84269, h, False)
        End If
    End Sub

    ''' <summary>
    ''' Adds to Reinforcement for frames at or below 81 through three stacking rules. "Reinforced
    ''' Meeting Sash", C3-2 and C6-2 get 186. C3-3 gets 186 + 93 = 279. C6-4 matches all three rules
    ''' and gets 186 + 93 + 93 = 372.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R84261(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        If ((((((winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "Reinforced Meeting Sash") OrElse (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C3-2")) OrElse (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C3-3")) OrElse (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C6-2")) OrElse (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C6-4"))) AndAlso IsVisible(winProps.Q27_Hardware_ReinforcedMeetingSash) Then
            Dim d As Single
            Dim h As Single
            d = 0.0
            d = d + 186.0F
            h = d
            d = d + winPMC.GetPriceModValue("Reinforcement")
            winPMC.SetPriceModValue("Reinforcement", d)
            AddPricingHistory("Reinforcement", d, iUnit, -1.0F, -1, -1.0F, "+", 84260, h, False)
        End If
        ' Applies only to the two answers that also matched the rule above, so it is a second
        ' increment for them rather than an alternative.
        If ((winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C3-3") OrElse (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C6-4")) AndAlso IsVisible(winProps.Q27_Hardware_ReinforcedMeetingSash) Then
            Dim d As Single
            Dim h As Single
            d = 0.0
            d = d + 93.0F
            h = d
            d = d + winPMC.GetPriceModValue("Reinforcement")
            winPMC.SetPriceModValue("Reinforcement", d)
            AddPricingHistory("Reinforcement", d, iUnit, -1.0F, -1, -1.0F, "+", 84262, h, False)
        End If
        If (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C6-4") AndAlso IsVisible(winProps.Q27_Hardware_ReinforcedMeetingSash) Then
            Dim d As Single
            Dim h As Single
            d = 0.0
            d = d + 93.0F
            h = d
            d = d + winPMC.GetPriceModValue("Reinforcement")
            winPMC.SetPriceModValue("Reinforcement", d)
            AddPricingHistory("Reinforcement", d, iUnit, -1.0F, -1, -1.0F, "+", 84263, h, False)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors R84261 for frames taller than 81, using larger amounts. The same answers get 225,
    ''' C3-3 gets 225 + 113 = 338, and C6-4 gets 225 + 113 + 113 = 451.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R84264(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        If ((((((winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "Reinforced Meeting Sash") OrElse (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C3-2")) OrElse (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C3-3")) OrElse (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C6-2")) OrElse (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C6-4"))) AndAlso IsVisible(winProps.Q27_Hardware_ReinforcedMeetingSash) Then
            Dim d As Single
            Dim h As Single
            d = 0.0
            d = d + 225.0F
            h = d
            d = d + winPMC.GetPriceModValue("Reinforcement")
            winPMC.SetPriceModValue("Reinforcement", d)
            AddPricingHistory("Reinforcement", d, iUnit, -1.0F, -1, -1.0F, "+", 84265, h, False)
        End If
        If ((winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C3-3") OrElse (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C6-4")) AndAlso IsVisible(winProps.Q27_Hardware_ReinforcedMeetingSash) Then
            Dim d As Single
            Dim h As Single
            d = 0.0
            d = d + 113.0F
            h = d
            d = d + winPMC.GetPriceModValue("Reinforcement")
            winPMC.SetPriceModValue("Reinforcement", d)
            AddPricingHistory("Reinforcement", d, iUnit, -1.0F, -1, -1.0F, "+", 84266, h, False)
        End If
        ' C6-4 is the only answer reaching this third increment, which is what gives it the
        ' highest total.
        If (winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "MSA VR-C6-4") AndAlso IsVisible(winProps.Q27_Hardware_ReinforcedMeetingSash) Then
            Dim d As Single
            Dim h As Single
            d = 0.0
            d = d + 113.0F
            h = d
            d = d + winPMC.GetPriceModValue("Reinforcement")
            winPMC.SetPriceModValue("Reinforcement", d)
            AddPricingHistory("Reinforcement", d, iUnit, -1.0F, -1, -1.0F, "+", 84267, h, False)
        End If
    End Sub

    ''' <summary>
    ''' Sets "Exterior Frame Extension" to 441 for iPType 24 or 588 for iPType 25 and 26. Any other
    ''' type leaves the modifier untouched. A tall frame then adds 98, so type 25 at a height of 90
    ''' yields 686.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R84245(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        If (winProps.iPType = 24) Then
            Dim d As Single
            Dim h As Single
            d = 0.0
            d = d + 441.0F
            h = d
            winPMC.SetPriceModValue("Exterior Frame Extension", d)
            AddPricingHistory("Exterior Frame Extension", d, iUnit, -1.0F, -1, -1.0F, "=", 84244, h, False)
        End If
        If ((winProps.iPType = 25) OrElse (winProps.iPType = 26)) Then
            Dim d As Single
            Dim h As Single
            d = 0.0
            d = d + 588.0F
            h = d
            winPMC.SetPriceModValue("Exterior Frame Extension", d)
            AddPricingHistory("Exterior Frame Extension", d, iUnit, -1.0F, -1, -1.0F, "=", 84246, h, False)
        End If
        ' Must follow the base rules because it adds onto the value they just set. For product
        ' types without a base, the 98 is added to whatever the container already holds.
        If (winProps.DV24_FrameHeightValue > 81.0F) AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim d As Single
            Dim h As Single
            d = 0.0
            d = d + 98.0F
            h = d
            d = d + winPMC.GetPriceModValue("Exterior Frame Extension")
            winPMC.SetPriceModValue("Exterior Frame Extension", d)
            AddPricingHistory("Exterior Frame Extension", d, iUnit, -1.0F, -1, -1.0F, "+", 84247, h, False)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same amounts and height threshold as the exterior method but writes "Interior Frame
    ''' Extension" under its own rule numbers, so the two modifiers stay independent.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R84299(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        If (winProps.iPType = 24) Then
            Dim d As Single
            Dim h As Single
            d = 0.0
            d = d + 441.0F
            h = d
            winPMC.SetPriceModValue("Interior Frame Extension", d)
            AddPricingHistory("Interior Frame Extension", d, iUnit, -1.0F, -1, -1.0F, "=", 84298, h, False)
        End If
        If ((winProps.iPType = 25) OrElse (winProps.iPType = 26)) Then
            Dim d As Single
            Dim h As Single
            d = 0.0
            d = d + 588.0F
            h = d
            winPMC.SetPriceModValue("Interior Frame Extension", d)
            AddPricingHistory("Interior Frame Extension", d, iUnit, -1.0F, -1, -1.0F, "=", 84300, h, False)
        End If
        ' This addition likewise depends on running after the base rules above. Otherwise the 98
        ' would be added to a stale value.
        If (winProps.DV24_FrameHeightValue > 81.0F) AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim d As Single
            Dim h As Single
            d = 0.0
            d = d + 98.0F
            h = d
            d = d + winPMC.GetPriceModValue("Interior Frame Extension")
            winPMC.SetPriceModValue("Interior Frame Extension", d)
            AddPricingHistory("Interior Frame Extension", d, iUnit, -1.0F, -1, -1.0F, "+", 84301, h, False)
        End If
    End Sub
End Class
