' Sets a window's "Base Price" modifier from three of its answers: frame width, frame height
' (weighed with an all-PVC-sill condition), and base jamb depth. The entry method picks one of
' four width bands. Each band method picks a short or tall height tier. Each tier method writes a
' fixed price for one of two jamb-depth groups into the window's PriceModContainer and records it
' through AddPricingHistory. The only other state written is the IsAllPVCSill cache on winProps,
' which all height checks share, so the custom condition is computed on first need and then reused
' until CFNotSet_IsAllPVCSill is set True again; widths outside (0, 94.5], hidden width or height
' fields and unlisted jamb depths leave the base price untouched.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


#Region "Generated Methods"
#Region "JIT Generated Methods"
#Region "PB7 GrilleApp > 30 BasePrice"
    ''' <summary>
    ''' Entry point that dispatches on frame width to one of four band methods. The bands are
    ''' half-open intervals (0, 59.375], (59.375, 70.375], (70.375, 83.375] and (83.375, 94.5], so
    ''' at most one band runs; a width of 70.375 goes to R62989 and 70.5 to R62990. A hidden width
    ''' field, a width of zero or less, or one above 94.5 calls nothing, and whatever base price
    ''' winPMC already holds stays as it was. iUnit is only forwarded, reaching AddPricingHistory in
    ''' the price methods.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R63146(ByVal wsProps As WindowSetInfo_PB7,
																ByVal winProps As WindowInfo_PB7,
																ByVal gaProps As GrilleAppInfo_PB7,
																ByVal winPMC As PriceModContainer,
																ByVal iUnit As Integer)
        ' A width of exactly 0 fails the strict lower bound, so no band is chosen for it.
        If winProps.DV5_FrameWidthValue > 0 AndAlso
		IsVisible(winProps.D5_FrameWidthFree) AndAlso
		winProps.DV5_FrameWidthValue <= 59.375 AndAlso
		IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R64349(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        ' 59.375 itself belongs to the first band, because that band uses <= and this one uses >.
        If winProps.DV5_FrameWidthValue > 59.375 AndAlso
		IsVisible(winProps.D5_FrameWidthFree) AndAlso
		winProps.DV5_FrameWidthValue <= 70.375 AndAlso
		IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R62989(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        ' Band (70.375, 83.375] routes to R62990; the bounds are written upper first, but the
        ' interval is the same as if they were written lower first.
        If winProps.DV5_FrameWidthValue <= 83.375 AndAlso
		IsVisible(winProps.D5_FrameWidthFree) AndAlso
		winProps.DV5_FrameWidthValue > 70.375 AndAlso
		IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R62990(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        ' The widest band ends at 94.5 inclusive; anything wider gets no base price from this
        ' method.
        If winProps.DV5_FrameWidthValue <= 94.5 AndAlso
		IsVisible(winProps.D5_FrameWidthFree) AndAlso
		winProps.DV5_FrameWidthValue > 83.375 AndAlso
		IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R62991(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub
    ''' <summary>
    ''' Height split for the narrowest width band, with the short tier going to R79652 and the tall
    ''' tier to R79653. The cut height depends on the sill: when IsAllPVCSill is False the tall tier
    ''' starts above 81.1875, and when it is True it starts above 81.5. With one cached sill value
    ''' used for both tests, no height fires both tiers.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R64349(ByVal wsProps As WindowSetInfo_PB7,
																ByVal winProps As WindowInfo_PB7,
																ByVal gaProps As GrilleAppInfo_PB7,
																ByVal winPMC As PriceModContainer,
																ByVal iUnit As Integer)
        ' Worked example: height 81.3 with an all-PVC sill fails this test (81.3 > 81.1875) but
        ' passes the fallback below (81.3 <= 81.5 and PVC), so it is priced as short. The same
        ' height without a PVC sill is priced as tall.
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso
		IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            ' CustomCondition is called only after a height test has passed, and its result is
            ' stored on winProps. Clearing the not-set flag is what stops later checks in this and
            ' the other tier methods from calling it again.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' This fallback is reached both when the height exceeds 81.1875 and when the sill is not
        ' all-PVC, so it must re-check the height against the looser 81.5 limit and also require
        ' the PVC result to be True.
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso
			IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79652(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        ' bCondition is reassigned rather than combined, so the tall-tier decision does not depend
        ' on whether the short tier fired; the thresholds alone keep the two tiers apart.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso
		IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Mirror of the short-tier fallback: an all-PVC sill counts as tall only once the height
        ' exceeds 81.5, so a PVC sill with a height in (81.1875, 81.5] ends with bCondition False
        ' here.
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso
			IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' If the height field is hidden, both tiers are skipped and this method never evaluates
        ' CustomCondition.
        If bCondition Then
            GeneratePriceMods_PB7_R79653(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub
    ''' <summary>
    ''' Short-tier base price for widths up to 59.375. The jamb depth answer is compared against
    ''' exact strings that include the inch mark, so 5 1/2" or 5 3/8" gives 3401 and 6 5/8" or 7
    ''' 1/4" gives 3479; any other answer writes nothing.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79652(ByVal wsProps As WindowSetInfo_PB7,
																ByVal winProps As WindowInfo_PB7,
																ByVal gaProps As GrilleAppInfo_PB7,
																ByVal winPMC As PriceModContainer,
																ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fPriceBeforeOp As Single
        ' Pattern shared by every price method below: start from 0, add the table amount, and take
        ' fPriceBeforeOp after the add. The history entry therefore receives the same figure as
        ' both the new price and the before value (3401 and 3401 here), together with the "="
        ' operation.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fBasePrice = 0.0
            fBasePrice += 3401
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            ' The integer after "=" differs for each branch and method, so history entries from
            ' the two jamb-depth groups and from different tiers can be told apart.
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 64350, fPriceBeforeOp)
        End If
        ' The two jamb-depth groups use disjoint strings, so at most one of the two blocks runs
        ' per call.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fBasePrice = 0.0
            fBasePrice += 3479
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 64348, fPriceBeforeOp)
        End If
    End Sub
    ''' <summary>
    ''' Tall-tier base price for widths up to 59.375: 4263 for the 5 1/2" and 5 3/8" depths, 4398
    ''' for 6 5/8" and 7 1/4", and nothing for other depths.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79653(ByVal wsProps As WindowSetInfo_PB7,
																ByVal winProps As WindowInfo_PB7,
																ByVal gaProps As GrilleAppInfo_PB7,
																ByVal winPMC As PriceModContainer,
																ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fPriceBeforeOp As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fBasePrice = 0.0
            fBasePrice += 4263
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 74942, fPriceBeforeOp)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fBasePrice = 0.0
            fBasePrice += 4398
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 74943, fPriceBeforeOp)
        End If
    End Sub
    ''' <summary>
    ''' Height split for widths in (59.375, 70.375], with the short tier going to R79654 and the
    ''' tall tier to R79655. It uses the same sill-dependent cut heights and the same shared
    ''' IsAllPVCSill cache. Example: width 65, height 80, no PVC sill and jamb depth 6 5/8" passes
    ''' through R63146, then this method, then R79654, which sets a base price of 3722.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R62989(ByVal wsProps As WindowSetInfo_PB7,
																ByVal winProps As WindowInfo_PB7,
																ByVal gaProps As GrilleAppInfo_PB7,
																ByVal winPMC As PriceModContainer,
																ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso
		IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso
			IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79654(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        ' A PVC sill at exactly 81.5 stays in the short tier, because the fallback in this
        ' tall-tier test uses > while the short-tier fallback uses <=.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso
		IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso
			IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79655(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub
    ''' <summary>
    ''' Short-tier price for widths in (59.375, 70.375]: 3602 for 5 1/2" or 5 3/8", and 3722 for 6
    ''' 5/8" or 7 1/4".
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79654(ByVal wsProps As WindowSetInfo_PB7,
																ByVal winProps As WindowInfo_PB7,
																ByVal gaProps As GrilleAppInfo_PB7,
																ByVal winPMC As PriceModContainer,
																ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fPriceBeforeOp As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fBasePrice = 0.0
            fBasePrice += 3602
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 63317, fPriceBeforeOp)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fBasePrice = 0.0
            fBasePrice += 3722
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 64343, fPriceBeforeOp)
        End If
    End Sub
    ''' <summary>
    ''' Tall-tier price for widths in (59.375, 70.375]: 4655 for 5 1/2" or 5 3/8", and 4790 for 6
    ''' 5/8" or 7 1/4".
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79655(ByVal wsProps As WindowSetInfo_PB7,
																ByVal winProps As WindowInfo_PB7,
																ByVal gaProps As GrilleAppInfo_PB7,
																ByVal winPMC As PriceModContainer,
																ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fPriceBeforeOp As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fBasePrice = 0.0
            fBasePrice += 4655
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 74944, fPriceBeforeOp)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fBasePrice = 0.0
            fBasePrice += 4790
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 74945, fPriceBeforeOp)
        End If
    End Sub
    ''' <summary>
    ''' Height split for widths in (70.375, 83.375], with the short tier going to R79656 and the
    ''' tall tier to R79657, under the same sill-dependent rules. If IsAllPVCSill was already
    ''' computed for this window before this call, the stored value is used as is and
    ''' CustomCondition is not called.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R62990(ByVal wsProps As WindowSetInfo_PB7,
																ByVal winProps As WindowInfo_PB7,
																ByVal gaProps As GrilleAppInfo_PB7,
																ByVal winPMC As PriceModContainer,
																ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso
		IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso
			IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79656(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso
		IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso
			IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79657(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub
    ''' <summary>
    ''' Short-tier price for widths in (70.375, 83.375]: 4055 for 5 1/2" or 5 3/8", and 4190 for 6
    ''' 5/8" or 7 1/4".
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79656(ByVal wsProps As WindowSetInfo_PB7,
																ByVal winProps As WindowInfo_PB7,
																ByVal gaProps As GrilleAppInfo_PB7,
																ByVal winPMC As PriceModContainer,
																ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fPriceBeforeOp As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fBasePrice = 0.0
            fBasePrice += 4055
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 63320, fPriceBeforeOp)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fBasePrice = 0.0
            fBasePrice += 4190
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 64344, fPriceBeforeOp)
        End If
    End Sub
    ''' <summary>
    ''' Tall-tier price for widths in (70.375, 83.375]: 5459 for 5 1/2" or 5 3/8", and 5606 for 6
    ''' 5/8" or 7 1/4".
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79657(ByVal wsProps As WindowSetInfo_PB7,
																ByVal winProps As WindowInfo_PB7,
																ByVal gaProps As GrilleAppInfo_PB7,
																ByVal winPMC As PriceModContainer,
																ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fPriceBeforeOp As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fBasePrice = 0.0
            fBasePrice += 5459
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 74946, fPriceBeforeOp)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fBasePrice = 0.0
            fBasePrice += 5606
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 74947, fPriceBeforeOp)
        End If
    End Sub
    ''' <summary>
    ''' Height split for the widest band, (83.375, 94.5], with the short tier going to R79658 and
    ''' the tall tier to R79659, under the same sill-dependent cut heights.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R62991(ByVal wsProps As WindowSetInfo_PB7,
																ByVal winProps As WindowInfo_PB7,
																ByVal gaProps As GrilleAppInfo_PB7,
																ByVal winPMC As PriceModContainer,
																ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso
		IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso
			IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79658(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        ' Without a PVC sill, a height of exactly 81.1875 is short, since the short test uses <=
        ' and this one uses >.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso
		IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso
			IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79659(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub
    ''' <summary>
    ''' Short-tier price for widths in (83.375, 94.5]: 4667 for 5 1/2" or 5 3/8", and 4802 for 6
    ''' 5/8" or 7 1/4".
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79658(ByVal wsProps As WindowSetInfo_PB7,
																ByVal winProps As WindowInfo_PB7,
																ByVal gaProps As GrilleAppInfo_PB7,
																ByVal winPMC As PriceModContainer,
																ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fPriceBeforeOp As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fBasePrice = 0.0
            fBasePrice += 4667
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 63326, fPriceBeforeOp)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fBasePrice = 0.0
            fBasePrice += 4802
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 64345, fPriceBeforeOp)
        End If
    End Sub
    ''' <summary>
    ''' Tall-tier price for widths in (83.375, 94.5]: 5459 and 5606, the same amounts as R79657.
    ''' Only the integers passed to AddPricingHistory differ, and each method holds its own
    ''' literals, so editing one table leaves the other unchanged.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79659(ByVal wsProps As WindowSetInfo_PB7,
																ByVal winProps As WindowInfo_PB7,
																ByVal gaProps As GrilleAppInfo_PB7,
																ByVal winPMC As PriceModContainer,
																ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fPriceBeforeOp As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fBasePrice = 0.0
            fBasePrice += 5459
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 74948, fPriceBeforeOp)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse
		winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fBasePrice = 0.0
            fBasePrice += 5606
            fPriceBeforeOp = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, , , , "=", 74949, fPriceBeforeOp)
        End If
    End Sub
#End Region

#End Region

#End Region


End Class
