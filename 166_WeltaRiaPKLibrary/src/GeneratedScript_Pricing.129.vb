' Sets the "Base Price" modifier for one window by walking a chain of checks on winProps. The
' chain runs from the operating-panel answer, to a frame-width band, to a frame-height band whose
' cutoff shifts with the IsAllPVCSill custom condition, and finally to the jamb-depth answer.
' Branch methods only test answers and call the next level. Leaf methods write a fixed amount into
' winPMC and log the same amount through AddPricingHistory for unit iUnit. The sill condition is
' computed lazily and cached on winProps through its CFNotSet flag, so every height method shares
' one evaluation per window object. If no path matches, nothing is written and the container keeps
' whatever Base Price it already held.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Leaf table keyed only on jamb depth: 5429 for the 5 1/2" or 5 3/8" answers, 5564 for the 6
    ''' 5/8" or 7 1/4" answers. Any other answer, including an empty one, fails both tests and
    ''' leaves winPMC untouched. Both tests compare the same string against disjoint literals, so at
    ''' most one branch writes.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79686(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fTotal As Single
        Dim fTotalWithoutUnitMultiplier As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fTotal = 0
            fTotal += 5429
            ' No multiplier is applied in between, so both totals hold the same figure; the copy
            ' is what the history receives as the pre-multiplier amount.
            fTotalWithoutUnitMultiplier = fTotal
            ' This is the only step in the branch that changes the price; the amount lands under
            ' the "Base Price" key of this window's container.
            winPMC.SetPriceModValue("Base Price", fTotal)
            ' Logs the amount just set against iUnit with the "=" operator string and a fixed
            ' numeric identifier, so if the amount above changes, the history entry stays
            ' consistent because it reads the same fTotal.
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 64347, fTotalWithoutUnitMultiplier, False)
        End If
        ' A separate If rather than ElseIf is still exclusive with the block above, because one
        ' answer string cannot equal literals from both sets.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fTotal = 0
            fTotal += 5564
            fTotalWithoutUnitMultiplier = fTotal
            winPMC.SetPriceModValue("Base Price", fTotal)
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 64306, fTotalWithoutUnitMultiplier, False)
        End If
    End Sub

    ''' <summary>
    ''' Same jamb-depth table shape as R79686, with 6181 for the two shallower depths and 6328 for
    ''' the two deeper ones.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79687(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fTotal As Single
        Dim fTotalWithoutUnitMultiplier As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fTotal = 0
            fTotal += 6181
            fTotalWithoutUnitMultiplier = fTotal
            winPMC.SetPriceModValue("Base Price", fTotal)
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 64346, fTotalWithoutUnitMultiplier, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fTotal = 0
            fTotal += 6328
            fTotalWithoutUnitMultiplier = fTotal
            winPMC.SetPriceModValue("Base Price", fTotal)
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 64305, fTotalWithoutUnitMultiplier, False)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the exterior-view operating-panel answer, and each alternative also requires
    ''' the question to be visible, so an answer left on a hidden question prices nothing. The three
    ''' left/right layouts go to the width-band dispatcher R64609, and the two center-panel layouts
    ''' go to R64610. An answer matching none of the five strings calls neither.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R63154(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The IsVisible test repeats in every alternative but always checks the same question, so
        ' it behaves as a single visibility gate around the three string matches.
        If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
            GeneratePriceMods_PB7_R64609(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Tested independently of the block above; the two answer lists share no string, so at
        ' most one callee runs.
        If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
            GeneratePriceMods_PB7_R64610(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Picks a height-split table by frame width using four bands, each with an exclusive lower
    ''' bound and an inclusive upper bound: (0, 87.6875], (87.6875, 104.1875], (104.1875, 123.6875]
    ''' and (123.6875, 140].
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R64609(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' For example, a width of exactly 87.6875 lands here, while a width of 100 fails this test
        ' and passes the next one, going to R64322. A width of 0 or less, above 140, or a hidden
        ' width field matches no band.
        If winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 87.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R63036(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV5_FrameWidthValue > 87.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R64322(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Operand order is flipped relative to the first two tests, but the band shape is the
        ' same: above 104.1875 and at most 123.6875.
        If winProps.DV5_FrameWidthValue <= 123.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue > 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R64331(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The top of this band, 140, is inclusive, and any wider frame gets no Base Price from
        ' this dispatcher.
        If winProps.DV5_FrameWidthValue <= 140 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue > 123.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R64334(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' For the narrowest width band, chooses between a lower-height table (R79688) and an
    ''' upper-height table (R79689). The height cutoff is 81.1875 when the sill is not all-PVC and
    ''' 81.5 when it is. For a visible height, exactly one of the two tables is called.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R63036(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The first lower-band test covers the non-PVC case; it only counts if the height fits
        ' under the tighter 81.1875 cutoff.
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            ' Lazy cache: CustomCondition runs only the first time a height test passes for this
            ' winProps. Clearing the flag lets every later test, here and in the other width
            ' bands, reuse the stored result. A hidden height field never triggers the evaluation.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' A true result here means the height is at most 81.1875 and the sill is not all-PVC,
            ' so the window belongs in the lower table.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Reached when the height is above 81.1875, the field is hidden, or the sill is all-PVC.
        ' The lower band then still holds for an all-PVC sill up to 81.5.
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' Example: at a height of 81.3 with an all-PVC sill, the first test gave Not True
                ' = False, and this test gives True, so the lower table is used. A non-PVC sill
                ' gives False here instead.
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Only the lower-height table is called from here; the upper one is decided separately
        ' below.
        If bCondition Then
            GeneratePriceMods_PB7_R79688(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' bCondition is reassigned from scratch, so the lower-band result does not leak into the
        ' upper-band decision. This test mirrors the first with the non-PVC cutoff of height above
        ' 81.1875.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' The all-PVC upper band starts above 81.5. At a height of 81.3 with an all-PVC sill, the
        ' test above gives Not True = False and this one fails, so the upper table is skipped and
        ' the bands stay exclusive.
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Example: at a height of 81.3 without an all-PVC sill, the lower block skipped its call,
        ' and the first upper test gave Not False = True, so only this call runs.
        If bCondition Then
            GeneratePriceMods_PB7_R79689(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower-height table for the narrowest width band: 6338 for the 5 1/2" or 5 3/8" depths, 6473
    ''' for the 6 5/8" or 7 1/4" depths. Any other depth writes nothing.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79688(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fTotal As Single
        Dim fTotalWithoutUnitMultiplier As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fTotal = 0
            fTotal += 6338
            fTotalWithoutUnitMultiplier = fTotal
            winPMC.SetPriceModValue("Base Price", fTotal)
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 64314, fTotalWithoutUnitMultiplier, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fTotal = 0
            fTotal += 6473
            fTotalWithoutUnitMultiplier = fTotal
            winPMC.SetPriceModValue("Base Price", fTotal)
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 64313, fTotalWithoutUnitMultiplier, False)
        End If
    End Sub

    ''' <summary>
    ''' Upper-height table for the narrowest width band: 7891 for the shallower pair of depths and
    ''' 8026 for the deeper pair, each logged with its own identifier.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79689(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fTotal As Single
        Dim fTotalWithoutUnitMultiplier As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fTotal = 0
            fTotal += 7891
            fTotalWithoutUnitMultiplier = fTotal
            winPMC.SetPriceModValue("Base Price", fTotal)
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 75010, fTotalWithoutUnitMultiplier, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fTotal = 0
            fTotal += 8026
            fTotalWithoutUnitMultiplier = fTotal
            winPMC.SetPriceModValue("Base Price", fTotal)
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 75011, fTotalWithoutUnitMultiplier, False)
        End If
    End Sub

    ''' <summary>
    ''' Same sill-dependent height split as R63036, applied to widths above 87.6875 up to 104.1875,
    ''' and feeding R79690 (lower) and R79691 (upper). It shares the cached IsAllPVCSill value on
    ''' winProps, so a change to the cutoffs here should be mirrored in the other width bands.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R64322(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Example: a height of 80 is under both cutoffs, so this call runs regardless of the sill
        ' result.
        If bCondition Then
            GeneratePriceMods_PB7_R79690(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Reset for the upper-band decision; the non-PVC cutoff is height above 81.1875.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' For an all-PVC sill, the upper band needs a height above 81.5, matching the lower
            ' band's 81.5 inclusive limit.
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79691(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower-height table for the 87.6875 to 104.1875 width band: 6836 for the shallower depth pair
    ''' and 6983 for the deeper pair.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79690(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fTotal As Single
        Dim fTotalWithoutUnitMultiplier As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fTotal = 0
            fTotal += 6836
            fTotalWithoutUnitMultiplier = fTotal
            winPMC.SetPriceModValue("Base Price", fTotal)
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 64323, fTotalWithoutUnitMultiplier, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fTotal = 0
            fTotal += 6983
            fTotalWithoutUnitMultiplier = fTotal
            winPMC.SetPriceModValue("Base Price", fTotal)
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 64321, fTotalWithoutUnitMultiplier, False)
        End If
    End Sub

    ''' <summary>
    ''' Upper-height table for the same width band: 8357 for the 5 1/2" or 5 3/8" depths and 8504
    ''' for the 6 5/8" or 7 1/4" depths.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79691(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fTotal As Single
        Dim fTotalWithoutUnitMultiplier As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fTotal = 0
            fTotal += 8357
            fTotalWithoutUnitMultiplier = fTotal
            winPMC.SetPriceModValue("Base Price", fTotal)
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 75012, fTotalWithoutUnitMultiplier, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fTotal = 0
            fTotal += 8504
            fTotalWithoutUnitMultiplier = fTotal
            winPMC.SetPriceModValue("Base Price", fTotal)
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 75013, fTotalWithoutUnitMultiplier, False)
        End If
    End Sub

    ''' <summary>
    ''' Sill-dependent height split for widths above 104.1875 up to 123.6875, calling R79692 for the
    ''' lower band and R79693 for the upper. The cutoffs and cache handling match the narrower
    ''' bands.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R64331(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Example: at a height of 81.5 with an all-PVC sill, the first test yields False and the
        ' second yields True, so this lower-table call runs.
        If bCondition Then
            GeneratePriceMods_PB7_R79692(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' A fresh test for the upper band; with a non-PVC sill, any visible height above 81.1875
        ' qualifies.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' With the pairs of tests above, a visible height reaches exactly one of the two tables,
        ' and a hidden height reaches neither.
        If bCondition Then
            GeneratePriceMods_PB7_R79693(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower-height table for the 104.1875 to 123.6875 width band: 7666 for the shallower depth
    ''' pair and 7813 for the deeper pair.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79692(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fTotal As Single
        Dim fTotalWithoutUnitMultiplier As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fTotal = 0
            fTotal += 7666
            fTotalWithoutUnitMultiplier = fTotal
            winPMC.SetPriceModValue("Base Price", fTotal)
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 64332, fTotalWithoutUnitMultiplier, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fTotal = 0
            fTotal += 7813
            fTotalWithoutUnitMultiplier = fTotal
            winPMC.SetPriceModValue("Base Price", fTotal)
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 64330, fTotalWithoutUnitMultiplier, False)
        End If
    End Sub

    ''' <summary>
    ''' Upper-height table for the same width band: 10199 and 10373, the largest amounts in this
    ''' class. As in every leaf, an unmatched depth answer leaves Base Price unchanged.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79693(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fTotal As Single
        Dim fTotalWithoutUnitMultiplier As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fTotal = 0
            fTotal += 10199
            fTotalWithoutUnitMultiplier = fTotal
            winPMC.SetPriceModValue("Base Price", fTotal)
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 75014, fTotalWithoutUnitMultiplier, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fTotal = 0
            fTotal += 10373
            fTotalWithoutUnitMultiplier = fTotal
            winPMC.SetPriceModValue("Base Price", fTotal)
            AddPricingHistory("Base Price", fTotal, iUnit, -1, SubUnitTypes.kUnHandledEntities, -1, "=", 75015, fTotalWithoutUnitMultiplier, False)
        End If
    End Sub

End Class
