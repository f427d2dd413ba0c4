' Three private pricing rules of a partial pricing class test configuration answers on window,
' grille and glass property objects and, when a rule's conditions hold, write a value into a
' PriceModContainer under a named price mod and log it with AddPricingHistory. Each rule evaluates
' alternative condition groups in sequence: a group is computed only when the groups before it
' came out False, so together they behave as an OR of AND chains. R57026 prices transom painting
' and capping at window level, R57027 prices grilles on a glass subunit, and R56371 runs rule S1
' and then may divide an existing Deadbolt Boring value by two.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    ''' <summary>
    ''' Window-level transom rule with four independent price blocks, each writing to winPMC and
    ''' logging with sub-unit arguments of -1; the conditions read only winProps.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB1_R57026(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bln As Boolean
        Dim dblPrice As Single
        Dim dblOrigPrice As Single
        ' First group for exterior capping paint: wood transom frame, PVC exterior, both sides
        ' painted the same, colour other than White #137. Each following AndAlso line keeps bln
        ' False once any test fails.
        bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood")
        bln = ((bln) AndAlso winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC")
        bln = ((bln) AndAlso winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")
        bln = ((bln) AndAlso winProps.QV110_ColorFinish_PaintColorAnswer <> "White #137")
        ' Second group, tried only if the first failed, uses the exterior-only paint answer QV44
        ' and its colour QV113 instead of QV42/QV110.
        If (Not bln) Then
            bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood")
            bln = ((bln) AndAlso winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC")
            bln = ((bln) AndAlso winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color")
            bln = ((bln) AndAlso winProps.QV113_ColorFinish_ExteriorColorAnswer <> "White #137")
        End If
        ' Third group reads the frame paint colours answer QV115, which must be answered and be
        ' neither White #137 nor White #141.
        If (Not bln) Then
            bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood")
            bln = ((bln) AndAlso winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC")
            bln = ((bln) AndAlso winProps.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #137")
            bln = ((bln) AndAlso winProps.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "Unanswered")
            bln = ((bln) AndAlso winProps.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #141")
        End If
        ' The Aluminum Capped Outside groups add one extra rule: colours whose text begins with
        ' "A" in any letter case are excluded, so an answer "abc" fails just as "ABC" does.
        If (Not bln) Then
            bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood")
            bln = ((bln) AndAlso winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside")
            bln = ((bln) AndAlso winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")
            bln = ((bln) AndAlso winProps.QV110_ColorFinish_PaintColorAnswer <> "Unanswered")
            ' IsNullOrEmpty is tested first with OrElse so StartsWith is never called on Nothing;
            ' a Nothing or empty answer passes this test.
            bln = ((bln) AndAlso (String.IsNullOrEmpty(winProps.QV110_ColorFinish_PaintColorAnswer) OrElse Not winProps.QV110_ColorFinish_PaintColorAnswer.StartsWith("A", StringComparison.InvariantCultureIgnoreCase)))
            bln = ((bln) AndAlso winProps.QV110_ColorFinish_PaintColorAnswer <> "White #137")
        End If
        If (Not bln) Then
            bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood")
            bln = ((bln) AndAlso winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside")
            bln = ((bln) AndAlso winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color")
            bln = ((bln) AndAlso winProps.QV113_ColorFinish_ExteriorColorAnswer <> "White #137")
            bln = ((bln) AndAlso winProps.QV113_ColorFinish_ExteriorColorAnswer <> "Unanswered")
            bln = ((bln) AndAlso (String.IsNullOrEmpty(winProps.QV113_ColorFinish_ExteriorColorAnswer) OrElse Not winProps.QV113_ColorFinish_ExteriorColorAnswer.StartsWith("A", StringComparison.InvariantCultureIgnoreCase)))
        End If
        If (Not bln) Then
            bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood")
            bln = ((bln) AndAlso winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside")
            bln = ((bln) AndAlso winProps.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #137")
            bln = ((bln) AndAlso winProps.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "Unanswered")
            bln = ((bln) AndAlso winProps.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #141")
            bln = ((bln) AndAlso (String.IsNullOrEmpty(winProps.QV115_ColorFinish_ExteriorFramePaintColorsAnswer) OrElse Not winProps.QV115_ColorFinish_ExteriorFramePaintColorsAnswer.StartsWith("A", StringComparison.InvariantCultureIgnoreCase)))
        End If
        ' A fixed 105 is assigned; dblOrigPrice is copied before the mod is set so the history
        ' entry records the same value as both price and original, with "=" as the operation.
        If (bln) Then
            dblPrice = 0
            '1/9/12 the transom paint capping to the exterior uses the same price from the set paint (26055)
            '1/26/12 changed to standard price 105 from 115 per R 33336
            dblPrice = dblPrice + 105
            dblOrigPrice = dblPrice
            winPMC.SetPriceModValue("Transom Exterior Capping Paint", dblPrice)
            AddPricingHistory("Transom Exterior Capping Paint", dblPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 60727, dblOrigPrice, False)
        End If
        ' Capping clip groups require a wood exterior frame and a multipurpose moulding answer
        ' that is answered, not "No Door Stopper", and whose question is visible. The first group
        ' also needs the exterior paint colour question visible with "all same color".
        bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood")
        bln = ((bln) AndAlso winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood")
        bln = ((bln) AndAlso winProps.QV22_Frame_PVCMultipurposemouldingAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q22_Frame_PVCMultipurposemoulding))
        bln = ((bln) AndAlso winProps.QV22_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper" AndAlso IsVisible(winProps.Q22_Frame_PVCMultipurposemoulding))
        bln = ((bln) AndAlso winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor))
        ' Second clip group swaps the paint test for an answered, visible stopper colour other
        ' than White #141; group order does not change the outcome, only which group succeeds
        ' first.
        If (Not bln) Then
            bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood")
            bln = ((bln) AndAlso winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood")
            bln = ((bln) AndAlso winProps.QV22_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper" AndAlso IsVisible(winProps.Q22_Frame_PVCMultipurposemoulding))
            bln = ((bln) AndAlso winProps.QV22_Frame_PVCMultipurposemouldingAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q22_Frame_PVCMultipurposemoulding))
            bln = ((bln) AndAlso winProps.QV124_ColorFinish_ExteriorFrameStopperColorAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q124_ColorFinish_ExteriorFrameStopperColor))
            bln = ((bln) AndAlso winProps.QV124_ColorFinish_ExteriorFrameStopperColorAnswer <> "White #141" AndAlso IsVisible(winProps.Q124_ColorFinish_ExteriorFrameStopperColor))
        End If
        ' Third clip group accepts both sides painted the same; unlike the other tests in it, QV42
        ' has no visibility check here.
        If (Not bln) Then
            bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood")
            bln = ((bln) AndAlso winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood")
            bln = ((bln) AndAlso winProps.QV22_Frame_PVCMultipurposemouldingAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q22_Frame_PVCMultipurposemoulding))
            bln = ((bln) AndAlso winProps.QV22_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper" AndAlso IsVisible(winProps.Q22_Frame_PVCMultipurposemoulding))
            bln = ((bln) AndAlso winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")
        End If
        ' Clip price is a flat 50 and is set independently of the capping paint block above, so
        ' both mods can be present for one window.
        If (bln) Then
            dblPrice = 0
            '1/9/12 Adding clips for exterior capping under a new sequence number (26055)
            '1/26/12 changed to standard price 50 from 55 per R 33336
            dblPrice = dblPrice + 50
            dblOrigPrice = dblPrice
            winPMC.SetPriceModValue("Transom Paint Capping Clip", dblPrice)
            AddPricingHistory("Transom Paint Capping Clip", dblPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 42471, dblOrigPrice, False)
        End If
        ' Welded PVC transom painted on one side only: exterior with "all same color" exterior
        ' paint, or interior with "all same color" interior paint, every question involved being
        ' visible.
        bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q154_Frame_TransomFrameMaterial))
        bln = ((bln) AndAlso winProps.QV42_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint))
        bln = ((bln) AndAlso winProps.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q44_ColorFinish_ExteriorPaintColor))
        If (Not bln) Then
            bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q154_Frame_TransomFrameMaterial))
            bln = ((bln) AndAlso winProps.QV42_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint))
            bln = ((bln) AndAlso winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q46_ColorFinish_InteriorPaintColor))
        End If
        ' Charge of 165; because this block needs QV42 to be "Exterior" or "Interior" and the next
        ' needs one of the "Yes" answers, at most one of the two sets Transom Paint Charge for a
        ' given window.
        If (bln) Then
            dblPrice = 0
            dblPrice = dblPrice + 165
            dblOrigPrice = dblPrice
            winPMC.SetPriceModValue("Transom Paint Charge", dblPrice)
            AddPricingHistory("Transom Paint Charge", dblPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 24549, dblOrigPrice, False)
        End If
        ' Welded PVC painted on both sides, whether the colours are the same or different, is
        ' charged 277.
        bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q154_Frame_TransomFrameMaterial))
        bln = ((bln) AndAlso winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint))
        If (Not bln) Then
            bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(winProps.Q154_Frame_TransomFrameMaterial))
            bln = ((bln) AndAlso winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q42_ColorFinish_Paint))
        End If
        If (bln) Then
            dblPrice = 0
            dblPrice = dblPrice + 277
            dblOrigPrice = dblPrice
            winPMC.SetPriceModValue("Transom Paint Charge", dblPrice)
            AddPricingHistory("Transom Paint Charge", dblPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 33676, dblOrigPrice, False)
        End If
        ' Interior capping paint for a wood transom with PVC Capped Inside: both sides painted the
        ' same, interior painted all one colour, or an answered, visible interior frame colour
        ' other than White #141. Only the last group checks visibility.
        bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood")
        bln = ((bln) AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside")
        bln = ((bln) AndAlso winProps.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")
        If (Not bln) Then
            bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood")
            bln = ((bln) AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside")
            bln = ((bln) AndAlso winProps.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color")
        End If
        If (Not bln) Then
            bln = (winProps.iPType = ProductTypes.eTransomFrame AndAlso winProps.QV154_Frame_TransomFrameMaterialAnswer = "Wood")
            bln = ((bln) AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside")
            bln = ((bln) AndAlso winProps.QV123_ColorFinish_InteriorFramePaintColorsAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q123_ColorFinish_InteriorFramePaintColors))
            bln = ((bln) AndAlso winProps.QV123_ColorFinish_InteriorFramePaintColorsAnswer <> "White #141" AndAlso IsVisible(winProps.Q123_ColorFinish_InteriorFramePaintColors))
        End If
        ' Flat 95 assigned under its own mod name, independent of the exterior capping blocks.
        If (bln) Then
            dblPrice = 0
            '1/26/12 - standardized price at 95 from 100 per R 33338
            dblPrice = dblPrice + 95
            dblOrigPrice = dblPrice
            winPMC.SetPriceModValue("Transom Interior Capping Paint", dblPrice)
            AddPricingHistory("Transom Interior Capping Paint", dblPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 17976, dblOrigPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Glass-subunit grille rule; results go into subPMC and the history entry carries iSubUnit and
    ''' the ePKGlass sub-unit type, while winPMC and the window-level props are not read.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB1_R57027(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer, ByVal subPMC As PriceModContainer, ByVal subunitProps As GlassInfo_PB1, ByVal iSubUnit As Integer)
        Dim bln As Boolean
        Dim dblPrice As Single
        Dim dblOrigPrice As Single
        ' Grille applies when the subunit is glass, iGAI is neither 10 nor 0, and iGPI is 10 (or
        ' 11 in the second group).
        bln = (subunitProps.iPType = ProductTypes.eGlass AndAlso gaProps.iGAI <> 10)
        bln = ((bln) AndAlso gaProps.iGAI <> 0)
        bln = ((bln) AndAlso subunitProps.iGPI = 10)
        If (Not bln) Then
            bln = (subunitProps.iPType = ProductTypes.eGlass AndAlso gaProps.iGAI <> 10)
            bln = ((bln) AndAlso gaProps.iGAI <> 0)
            bln = ((bln) AndAlso subunitProps.iGPI = 11)
        End If
        If (bln) Then
            ' The price comes from the named custom value computation, given the subunit container
            ' and the current price book id, rather than a constant.
            dblPrice = CustomValue("GetStandardGlassGrillePrice", New CustomPricingValueParam(subPMC, m_iPriceBookID))
            dblOrigPrice = dblPrice
            subPMC.SetPriceModValue("Grille Price", dblPrice)
            AddPricingHistory("Grille Price", dblPrice, iUnit, iSubUnit, SubUnitTypes.ePKGlass, -1, "=", 20298, dblOrigPrice, False)
        End If
        ' Fallback for every other iGPI except 1 on non-diamond-mulled glass; excluding 10 and 11
        ' keeps it disjoint from the block above. Example: iGAI 3 with iGPI 5 gives 999998, iGPI
        ' 10 uses the custom value, and iGPI 1 sets neither.
        bln = (subunitProps.iPType = ProductTypes.eGlass AndAlso subunitProps.iShape <> WindowTypes.eDiamondShapeMulled AndAlso gaProps.iGAI <> 10)
        bln = ((bln) AndAlso gaProps.iGAI <> 0)
        bln = ((bln) AndAlso subunitProps.iGPI <> 10)
        bln = ((bln) AndAlso subunitProps.iGPI <> 11)
        bln = ((bln) AndAlso subunitProps.iGPI <> 1)
        If (bln) Then
            dblPrice = 0
            '10/25 per R 217 standard $999998
            dblPrice = dblPrice + 999998
            dblOrigPrice = dblPrice
            subPMC.SetPriceModValue("Grille Price", dblPrice)
            AddPricingHistory("Grille Price", dblPrice, iUnit, iSubUnit, SubUnitTypes.ePKGlass, -1, "=", 42982, dblOrigPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Window-level rule whose first step is unconditional, so S1 always runs before the Deadbolt
    ''' Boring adjustment and the division reads whatever value that mod holds afterwards.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB1_R56371(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bln As Boolean
        Dim dblPrice As Single
        Dim dblOrigPrice As Single
        bln = True
        If (bln) Then
            GeneratePriceMods_PB1_S1(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The divisor applies only to series 14; for any other series bln is False and the custom
        ' condition is never evaluated.
        bln = (winProps.iSeriesID = 14)
        If (bln) Then
            ' The condition result is cached on winProps: the first evaluation stores it and
            ' clears the not-set flag, so later rules reading the same window reuse the stored
            ' value instead of calling CustomCondition again.
            If (winProps.CFNotSet_Has3SophisticaOptions) Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bln = winProps.CF_Has3SophisticaOptions
        End If
        ' dblPrice first holds the divisor 2, and dblOrigPrice records that operand, not the
        ' resulting price; with "/" logged, a Deadbolt Boring of 40 becomes 20 and the history
        ' shows 20 with operand 2.
        If (bln) Then
            dblPrice = 0
            dblPrice = dblPrice + 2
            dblOrigPrice = dblPrice
            dblPrice = winPMC.GetPriceModValue("Deadbolt Boring") / dblPrice
            winPMC.SetPriceModValue("Deadbolt Boring", dblPrice)
            AddPricingHistory("Deadbolt Boring", dblPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "/", 56377, dblOrigPrice, False)
        End If
    End Sub
End Class
