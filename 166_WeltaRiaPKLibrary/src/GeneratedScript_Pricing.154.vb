' Chooses a window's base price by walking a decision tree. Each level of the tree is a private
' routine that tests one property of the window and hands the same five arguments to the next
' routine: first the product type, then frame-width bands, then a frame-height split whose
' threshold depends on whether the sill is all PVC, and finally the jamb-depth answer at the
' leaves. Only the leaf routines write anything: they overwrite "Base Price" in winPMC and log the
' same figure through AddPricingHistory. The shown width bands do not overlap, and neither do the
' paired height tests, so one pass reaches at most one leaf. The all-PVC-sill result is computed
' lazily, once, and is cached on winProps by clearing CFNotSet_IsAllPVCSill.
Imports WeltaRia.Errors.Strings
Imports WeltaRia.BusinessLogic
Imports WeltaRia.Workspace
Imports WeltaRia.ProductModel
Imports WeltaRia.Workspace.Constants
Imports WeltaRia.ProductModel.Constants

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    '-----------------------------------------------------------------
    ' Generates the price-mods for the specified product and window
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75115(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Leaf routine that sets the base price from the jamb-depth answer alone. The two answer
        ' pairs are exclusive, so at most one block runs. Any other answer, including an empty
        ' string, leaves "Base Price" untouched.
        Dim SavedPriceModTotal As Single
        Dim CurrentPriceModTotal As Single

        ' The answer must equal the literal text exactly, including the trailing inch mark (the
        ' doubled quote inside the string literal).
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            CurrentPriceModTotal = 0.0
            ' The total is reset to zero before the constant is added, so the result is exactly
            ' 9898 and nothing carried over from earlier work can leak in.
            CurrentPriceModTotal = CurrentPriceModTotal + 9898.0

            SavedPriceModTotal = CurrentPriceModTotal
            ' SetPriceModValue replaces the "Base Price" entry instead of adding to it. A second
            ' leaf run on the same container would therefore overwrite this value, not sum with
            ' it.
            winPMC.SetPriceModValue("Base Price", CurrentPriceModTotal)
            ' Records the same value twice, as the current and the saved total, together with the
            ' "=" marker. Every leaf call passes -1 sentinels in the three middle slots and its
            ' own branch-specific integer.
            AddPricingHistory("Base Price", CurrentPriceModTotal, iUnit, -1.0F, -1, -1.0F, "=", 65173, SavedPriceModTotal, False)

        End If

        ' The deeper jamb answers price higher: 10072 instead of 9898, a difference of 174.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            CurrentPriceModTotal = 0.0
            CurrentPriceModTotal = CurrentPriceModTotal + 10072.0

            SavedPriceModTotal = CurrentPriceModTotal
            winPMC.SetPriceModValue("Base Price", CurrentPriceModTotal)
            AddPricingHistory("Base Price", CurrentPriceModTotal, iUnit, -1.0F, -1, -1.0F, "=", 65174, SavedPriceModTotal, False)

        End If

    End Sub
    '-----------------------------------------------------------------
    ' Generates the price-mods for the specified product and window
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65171(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Height split. This first test routes to R75118 when the visible frame height is at most
        ' 81.1875 and the sill is not all PVC, or at most 81.5 and the sill is all PVC. Example: a
        ' height of 81.3 with an all-PVC sill fails the 81.1875 test, then passes the 81.5
        ' fallback, so it goes to R75118.
        Dim bCondition As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If (bCondition) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                ' CustomCondition runs only while the CFNotSet flag is still set. Clearing the
                ' flag on winProps stores the result for every later height test on the same
                ' window, in this routine and in the sibling routines.
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Below the lower threshold, a true (all PVC) result turns this test false so that the
            ' all-PVC case is judged against 81.5 instead.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Reached when the height exceeds 81.1875, is not visible, or the sill is all PVC. Only
        ' the all-PVC case can still qualify, up to 81.5.
        If (Not bCondition) Then
            bCondition = (winProps.DV24_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If (bCondition) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' If the frame height is not visible, both this test and the fallback stay false, and no
        ' price is set by this routine.
        If (bCondition) Then

            GeneratePriceMods_PB7_R75118(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        ' Mirror test for the tall side: the height is above 81.1875 for a non-all-PVC sill, or
        ' above 81.5 for an all-PVC sill. With a visible height, exactly one of the two tests in
        ' this routine succeeds. Example: 81.3 with a non-PVC sill lands here.
        bCondition = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If (bCondition) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If (Not bCondition) Then
            ' For an all-PVC sill, heights in the range 81.1875 to 81.5 fail this test because
            ' they were already taken by the short-side branch above.
            bCondition = (winProps.DV24_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If (bCondition) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If (bCondition) Then

            ' Handles the tall frames, which are priced by R75119.
            GeneratePriceMods_PB7_R75119(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


    End Sub
    '-----------------------------------------------------------------
    ' Generates the price-mods for the specified product and window
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75118(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Leaf for short frames in this width band. It prices 8281 for the shallow jamb pair and
        ' 8455 for the deep pair, again 174 apart. Other answers set nothing.
        Dim SavedPriceModTotal As Single
        Dim CurrentPriceModTotal As Single

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            CurrentPriceModTotal = 0.0
            CurrentPriceModTotal = CurrentPriceModTotal + 8281.0

            SavedPriceModTotal = CurrentPriceModTotal
            winPMC.SetPriceModValue("Base Price", CurrentPriceModTotal)
            ' The integer passed to the history differs from the one in the other block, so the
            ' log can tell which jamb branch produced the price.
            AddPricingHistory("Base Price", CurrentPriceModTotal, iUnit, -1.0F, -1, -1.0F, "=", 75117, SavedPriceModTotal, False)

        End If

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            CurrentPriceModTotal = 0.0
            CurrentPriceModTotal = CurrentPriceModTotal + 8455.0

            SavedPriceModTotal = CurrentPriceModTotal
            winPMC.SetPriceModValue("Base Price", CurrentPriceModTotal)
            AddPricingHistory("Base Price", CurrentPriceModTotal, iUnit, -1.0F, -1, -1.0F, "=", 75116, SavedPriceModTotal, False)

        End If

    End Sub
    '-----------------------------------------------------------------
    ' Generates the price-mods for the specified product and window
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75119(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Leaf for tall frames. It uses the same 9898 and 10072 figures as R75115, but logs them
        ' with different branch integers.
        Dim SavedPriceModTotal As Single
        Dim CurrentPriceModTotal As Single

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            CurrentPriceModTotal = 0.0
            CurrentPriceModTotal = CurrentPriceModTotal + 9898.0

            SavedPriceModTotal = CurrentPriceModTotal
            winPMC.SetPriceModValue("Base Price", CurrentPriceModTotal)
            AddPricingHistory("Base Price", CurrentPriceModTotal, iUnit, -1.0F, -1, -1.0F, "=", 65167, SavedPriceModTotal, False)

        End If

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            CurrentPriceModTotal = 0.0
            CurrentPriceModTotal = CurrentPriceModTotal + 10072.0

            SavedPriceModTotal = CurrentPriceModTotal
            winPMC.SetPriceModValue("Base Price", CurrentPriceModTotal)
            AddPricingHistory("Base Price", CurrentPriceModTotal, iUnit, -1.0F, -1, -1.0F, "=", 65168, SavedPriceModTotal, False)

        End If

    End Sub
    '-----------------------------------------------------------------
    ' Generates the price-mods for the specified product and window
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65189(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Width banding: a visible width greater than 0 and up to 116.1875 goes to R65190. Zero,
        ' negative, or invisible widths reach no leaf here.
        If ((winProps.DV5_FrameWidthValue <= 116.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree))) Then
            If (winProps.DV5_FrameWidthValue > 0.0 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

                GeneratePriceMods_PB7_R65190(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If


        ' The second band covers widths above 116.1875 and up to 138.1875, and goes to R65192.
        ' Example: 116.1875 itself falls in the first band, because both bounds use <= on the
        ' upper edge. Widths above 138.1875 get no price from this routine.
        If ((winProps.DV5_FrameWidthValue <= 138.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree))) Then
            If (winProps.DV5_FrameWidthValue > 116.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

                GeneratePriceMods_PB7_R65192(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If


    End Sub
    '-----------------------------------------------------------------
    ' Generates the price-mods for the specified product and window
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65190(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Same all-PVC-adjusted height split as R65171, with thresholds of 81.1875 and 81.5, but
        ' it routes short frames to R75122 and tall ones to R75123.
        Dim bCondition As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If (bCondition) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Inverting the cached flag here keeps non-PVC sills on the 81.1875 threshold.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If (Not bCondition) Then
            bCondition = (winProps.DV24_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If (bCondition) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If (bCondition) Then

            ' Short-frame leaf for the narrower width band.
            GeneratePriceMods_PB7_R75122(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        ' Recomputed from scratch, so whatever the short-side test left in bCondition has no
        ' effect on the tall-side decision.
        bCondition = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If (bCondition) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If (Not bCondition) Then
            bCondition = (winProps.DV24_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If (bCondition) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If (bCondition) Then

            ' Tall-frame leaf for the narrower width band.
            GeneratePriceMods_PB7_R75123(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


    End Sub
    '-----------------------------------------------------------------
    ' Generates the price-mods for the specified product and window
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75122(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Leaf that prices 8220 for the 5 3/8 or 5 1/2 answers and 8367 for the 6 5/8 or 7 1/4
        ' answers, a step of 147. Any other answer sets nothing.
        Dim SavedPriceModTotal As Single
        Dim CurrentPriceModTotal As Single

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            CurrentPriceModTotal = 0.0
            CurrentPriceModTotal = CurrentPriceModTotal + 8220.0

            SavedPriceModTotal = CurrentPriceModTotal
            winPMC.SetPriceModValue("Base Price", CurrentPriceModTotal)
            ' The value assigned and the value saved are identical, because the total is built
            ' from zero plus a single constant.
            AddPricingHistory("Base Price", CurrentPriceModTotal, iUnit, -1.0F, -1, -1.0F, "=", 75121, SavedPriceModTotal, False)

        End If

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            CurrentPriceModTotal = 0.0
            CurrentPriceModTotal = CurrentPriceModTotal + 8367.0

            SavedPriceModTotal = CurrentPriceModTotal
            winPMC.SetPriceModValue("Base Price", CurrentPriceModTotal)
            AddPricingHistory("Base Price", CurrentPriceModTotal, iUnit, -1.0F, -1, -1.0F, "=", 75120, SavedPriceModTotal, False)

        End If

    End Sub
    '-----------------------------------------------------------------
    ' Generates the price-mods for the specified product and window
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75123(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Leaf that prices 9886 for the shallow pair and 10033 for the deep pair, also a step of
        ' 147.
        Dim SavedPriceModTotal As Single
        Dim CurrentPriceModTotal As Single

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            CurrentPriceModTotal = 0.0
            CurrentPriceModTotal = CurrentPriceModTotal + 9886.0

            SavedPriceModTotal = CurrentPriceModTotal
            winPMC.SetPriceModValue("Base Price", CurrentPriceModTotal)
            AddPricingHistory("Base Price", CurrentPriceModTotal, iUnit, -1.0F, -1, -1.0F, "=", 65188, SavedPriceModTotal, False)

        End If

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            CurrentPriceModTotal = 0.0
            CurrentPriceModTotal = CurrentPriceModTotal + 10033.0

            SavedPriceModTotal = CurrentPriceModTotal
            winPMC.SetPriceModValue("Base Price", CurrentPriceModTotal)
            AddPricingHistory("Base Price", CurrentPriceModTotal, iUnit, -1.0F, -1, -1.0F, "=", 65193, SavedPriceModTotal, False)

        End If

    End Sub
    '-----------------------------------------------------------------
    ' Generates the price-mods for the specified product and window
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65192(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Height split for the wider band from 116.1875 to 138.1875. Short frames go to R75126 and
        ' tall frames to R75127, using the same all-PVC-sill thresholds as the other splits.
        Dim bCondition As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If (bCondition) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                ' This may be the first point at which the sill check runs for this window. If so,
                ' its result is cached for the tall-side test below.
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If (Not bCondition) Then
            bCondition = (winProps.DV24_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If (bCondition) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If (bCondition) Then

            ' Short-frame leaf for the wider band.
            GeneratePriceMods_PB7_R75126(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        bCondition = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If (bCondition) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If (Not bCondition) Then
            ' An all-PVC sill between 81.1875 and 81.5 was already priced by R75126, so this test
            ' excludes it.
            bCondition = (winProps.DV24_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If (bCondition) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If (bCondition) Then

            ' Tall-frame leaf for the wider band.
            GeneratePriceMods_PB7_R75127(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


    End Sub
    '-----------------------------------------------------------------
    ' Generates the price-mods for the specified product and window
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75126(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Leaf that prices 8575 for the shallow pair and 8749 for the deep pair, a step of 174. An
        ' unmatched answer leaves the base price as it was.
        Dim SavedPriceModTotal As Single
        Dim CurrentPriceModTotal As Single

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            CurrentPriceModTotal = 0.0
            CurrentPriceModTotal = CurrentPriceModTotal + 8575.0

            SavedPriceModTotal = CurrentPriceModTotal
            winPMC.SetPriceModValue("Base Price", CurrentPriceModTotal)
            AddPricingHistory("Base Price", CurrentPriceModTotal, iUnit, -1.0F, -1, -1.0F, "=", 75125, SavedPriceModTotal, False)

        End If

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            CurrentPriceModTotal = 0.0
            CurrentPriceModTotal = CurrentPriceModTotal + 8749.0

            SavedPriceModTotal = CurrentPriceModTotal
            winPMC.SetPriceModValue("Base Price", CurrentPriceModTotal)
            AddPricingHistory("Base Price", CurrentPriceModTotal, iUnit, -1.0F, -1, -1.0F, "=", 75124, SavedPriceModTotal, False)

        End If

    End Sub
    '-----------------------------------------------------------------
    ' Generates the price-mods for the specified product and window
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75127(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Leaf that prices 10413 for the shallow pair and 10586 for the deep pair, a step of 173.
        ' These are the highest figures among the shown leaves.
        Dim SavedPriceModTotal As Single
        Dim CurrentPriceModTotal As Single

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            CurrentPriceModTotal = 0.0
            CurrentPriceModTotal = CurrentPriceModTotal + 10413.0

            SavedPriceModTotal = CurrentPriceModTotal
            winPMC.SetPriceModValue("Base Price", CurrentPriceModTotal)
            AddPricingHistory("Base Price", CurrentPriceModTotal, iUnit, -1.0F, -1, -1.0F, "=", 65191, SavedPriceModTotal, False)

        End If

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            CurrentPriceModTotal = 0.0
            CurrentPriceModTotal = CurrentPriceModTotal + 10586.0

            SavedPriceModTotal = CurrentPriceModTotal
            winPMC.SetPriceModValue("Base Price", CurrentPriceModTotal)
            AddPricingHistory("Base Price", CurrentPriceModTotal, iUnit, -1.0F, -1, -1.0F, "=", 65194, SavedPriceModTotal, False)

        End If

    End Sub
    '-----------------------------------------------------------------
    ' Generates the price-mods for the specified product and window
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R63084(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Dispatches on the product type: 24, 25 and 26 each select their own subtree. Any other
        ' value produces no price modification. The checks are separate If statements, but only
        ' one can match a single value.
        If (winProps.iPType = 24) Then

            GeneratePriceMods_PB7_R63184(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        If (winProps.iPType = 25) Then

            GeneratePriceMods_PB7_R65218(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        If (winProps.iPType = 26) Then

            GeneratePriceMods_PB7_R65245(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub
    '-----------------------------------------------------------------
    ' Generates the price-mods for the specified product and window
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R63184(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Width bands for product type 24: (0, 59.375], (59.375, 70.375], (70.375, 83.375] and
        ' (83.375, 94.25]. Widths above 94.25, zero, negative or invisible widths reach no
        ' subtree.
        If ((winProps.DV5_FrameWidthValue > 0.0 AndAlso IsVisible(winProps.D5_FrameWidthFree))) Then
            If (winProps.DV5_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

                GeneratePriceMods_PB7_R63186(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If


        ' Example: a width of 59.375 stays in the first band, while 59.5 lands here. The lower
        ' bound is strict and the upper bound is inclusive in every band.
        If ((winProps.DV5_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D5_FrameWidthFree))) Then
            If (winProps.DV5_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

                GeneratePriceMods_PB7_R65195(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If


        ' Example: 70.375 belongs to the previous band, and 80 routes to R65200.
        If ((winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree))) Then
            If (winProps.DV5_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

                GeneratePriceMods_PB7_R65200(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If


        ' The last band ends at 94.25, a quarter-inch boundary, unlike the .375 edges of the
        ' earlier bands.
        If ((winProps.DV5_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D5_FrameWidthFree))) Then
            If (winProps.DV5_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

                GeneratePriceMods_PB7_R65203(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If


    End Sub
    '-----------------------------------------------------------------
    ' Generates the price-mods for the specified product and window
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R63186(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Height split for the narrowest type-24 width band, applying the same rule as the other
        ' splits. A non-all-PVC sill is short up to 81.1875, an all-PVC sill up to 81.5. Short
        ' frames go to R65207.
        Dim bCondition As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If (bCondition) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' When the sill is all PVC, this leaves bCondition false so that the fallback below
            ' re-tests against 81.5.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If (Not bCondition) Then
            bCondition = (winProps.DV24_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If (bCondition) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If (bCondition) Then

            GeneratePriceMods_PB7_R65207(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        ' Tall side of the split: heights above 81.1875 without an all-PVC sill, or above 81.5
        ' with one, go to R65206. Example: 82 always lands here, whatever the sill.
        bCondition = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If (bCondition) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If (Not bCondition) Then
            ' Fallback that only matters for all-PVC sills. The sill check is already cached at
            ' this point unless both earlier height tests failed on height or visibility alone.
            bCondition = (winProps.DV24_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If (bCondition) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If (bCondition) Then

            GeneratePriceMods_PB7_R65206(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


    End Sub
End Class
