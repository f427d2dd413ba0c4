' Picks a base price for a window unit by walking a decision tree over its answered options, and
' writes the chosen figure into the unit's price-mod container. Control enters at an
' operating-panel branch. It then narrows by frame width band, then by frame height with a cutoff
' that depends on the sill, and ends in leaf methods that choose between two fixed prices by base
' jamb depth. Each leaf sets "Base Price" on winPMC and logs the same value through
' AddPricingHistory, so the container and the history agree. The all-PVC-sill test is computed on
' first need and cached on winProps through the CFNotSet_IsAllPVCSill flag, which all the height
' branches share.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    ''' <summary>
    ''' Leaf that sets the base price from the base jamb depth answer alone: 5 3/8" or 5 1/2" gives
    ''' 5912, and 6 5/8" or 7 1/4" gives 6083. Any other answer matches neither branch and leaves
    ''' "Base Price" on winPMC untouched, with no history entry.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82652(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The answers are matched as exact strings, inch mark included, and the two branches test
        ' different strings, so they can never both fire.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim breakPrice As Single = 0
            Dim tempResult As Single = 0
            ' tempResult starts at zero and takes one fixed addition, so the price here is exactly
            ' 5912. breakPrice copies it so the history line records the same figure as its break
            ' value.
            tempResult += 5912
            breakPrice = tempResult
            winPMC.SetPriceModValue("Base Price", tempResult)
            ' The blank optional arguments keep their defaults. The "=" and 78714 mark this entry,
            ' and each branch in this class passes a different number, so history lines can be
            ' told apart.
            AddPricingHistory("Base Price", tempResult, iUnit, , , , "=", 78714, breakPrice)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim breakPrice As Single = 0
            Dim tempResult As Single = 0
            tempResult += 6083
            breakPrice = tempResult
            winPMC.SetPriceModValue("Base Price", tempResult)
            ' Same pattern with 6083 and entry 78715. Because only one depth answer can match, at
            ' most one SetPriceModValue call happens per invocation.
            AddPricingHistory("Base Price", tempResult, iUnit, , , , "=", 78715, breakPrice)
        End If
    End Sub
    ''' <summary>
    ''' Top branch of this tree: routes by which operating panels the exterior-view answer names,
    ''' and only when that question is visible. Three answers lead into the width-banded pricing of
    ''' R77576, and the two center-panel answers lead to R77577.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77570(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' VB gives AndAlso higher precedence than OrElse, so each answer is paired with its own
        ' visibility check. A matching answer on a hidden question routes nowhere.
        If winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) Then
            GeneratePriceMods_PB9_R77576(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The answer lists of the two branches share no string, so at most one subtree runs per
        ' call.
        If winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) Then
            GeneratePriceMods_PB9_R77577(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Splits on frame width into four bands, each excluding its lower bound and including its
    ''' upper: (0, 86.125], (86.125, 102.625], (102.625, 122.125] and (122.125, 138.5]. The bands
    ''' don't overlap, so at most one height method runs. A width of 100 goes to R77580, while
    ''' widths that are zero, negative, hidden or above 138.5 price nothing here.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77576(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The visibility test appears on both sides of the range; the result equals checking it
        ' once.
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 86.125F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77579(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' A width of exactly 86.125 fails this band's strict lower bound and is priced by the
        ' first band instead.
        If winProps.DV9_FrameWidthValue <= 102.625F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 86.125F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77580(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV9_FrameWidthValue <= 122.125F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 102.625F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77581(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The last band includes 138.5 itself, and anything wider falls through with no base price
        ' set by this path.
        If winProps.DV9_FrameWidthValue <= 138.5F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 122.125F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77582(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Height split for the narrowest width band. The cutoff between the short and tall prices is
    ''' 81.188 when the unit lacks an all-PVC sill and 81.5 when it has one; each half below builds
    ''' that rule as an either-or over the two cutoffs. For a visible height exactly one of R82653
    ''' and R82654 runs, and a hidden height runs neither.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77579(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' First tries the non-PVC case: a height at or under 81.188 counts only if the sill is not
        ' all PVC.
        Dim bCondition As Boolean = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            ' CustomCondition runs only while the not-set flag is still true, and its result is
            ' stored on winProps, so later branches and sibling methods reuse it. It is reached
            ' only after a height test passes, so a hidden height never triggers it.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' If the non-PVC test failed, falls back to the PVC case with the looser 81.5 cutoff.
        ' Worked case: height 81.3 with an all-PVC sill fails the first test (81.3 > 81.188), then
        ' passes 81.3 <= 81.5 and the PVC check, so the short price applies.
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82653(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' bCondition is rebuilt from scratch here, and the tall test mirrors the short one. Worked
        ' case: height 81.3 without an all-PVC sill gives 81.3 > 81.188 and not PVC, so the tall
        ' price applies, while the short test above failed for it.
        bCondition = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' With an all-PVC sill the tall price needs a height over 81.5, so 81.3 with PVC stays
        ' false here and only the short price was set.
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82654(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Short-height price for widths up to 86.125: 4474 for the 5 3/8" and 5 1/2" depths and 4645
    ''' for 6 5/8" and 7 1/4", logged as entries 78716 and 78718.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82653(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim breakPrice As Single = 0
            Dim tempResult As Single = 0
            tempResult += 4474
            breakPrice = tempResult
            winPMC.SetPriceModValue("Base Price", tempResult)
            AddPricingHistory("Base Price", tempResult, iUnit, , , , "=", 78716, breakPrice)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim breakPrice As Single = 0
            Dim tempResult As Single = 0
            tempResult += 4645
            breakPrice = tempResult
            winPMC.SetPriceModValue("Base Price", tempResult)
            AddPricingHistory("Base Price", tempResult, iUnit, , , , "=", 78718, breakPrice)
        End If
    End Sub
    ''' <summary>
    ''' Tall-height price for the same width band: 6862 or 7034 by jamb depth, logged as entries
    ''' 78717 and 78719. Unmatched depths set nothing.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82654(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim breakPrice As Single = 0
            Dim tempResult As Single = 0
            tempResult += 6862
            breakPrice = tempResult
            winPMC.SetPriceModValue("Base Price", tempResult)
            AddPricingHistory("Base Price", tempResult, iUnit, , , , "=", 78717, breakPrice)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim breakPrice As Single = 0
            Dim tempResult As Single = 0
            tempResult += 7034
            breakPrice = tempResult
            winPMC.SetPriceModValue("Base Price", tempResult)
            AddPricingHistory("Base Price", tempResult, iUnit, , , , "=", 78719, breakPrice)
        End If
    End Sub
    ''' <summary>
    ''' Same sill-aware height split as R77579, applied to widths over 86.125 through 102.625. Short
    ''' heights go to R82655 and tall ones to R82656.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77580(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            ' When an earlier call on the same winProps has already filled the cached sill flag,
            ' this block is skipped and the stored value is used.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82655(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The tall test re-derives bCondition on its own, so a failed short test does not by
        ' itself select the tall price; a hidden height fails both.
        bCondition = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82656(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Short-height price for the 86.125 to 102.625 band: 4829 or 5023 by jamb depth.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82655(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim breakPrice As Single = 0
            Dim tempResult As Single = 0
            tempResult += 4829
            breakPrice = tempResult
            winPMC.SetPriceModValue("Base Price", tempResult)
            ' Entry numbers here are 78720 and 78722. Across the bands in this class, short-height
            ' leaves log even numbers and tall-height leaves log odd ones.
            AddPricingHistory("Base Price", tempResult, iUnit, , , , "=", 78720, breakPrice)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim breakPrice As Single = 0
            Dim tempResult As Single = 0
            tempResult += 5023
            breakPrice = tempResult
            winPMC.SetPriceModValue("Base Price", tempResult)
            AddPricingHistory("Base Price", tempResult, iUnit, , , , "=", 78722, breakPrice)
        End If
    End Sub
    ''' <summary>
    ''' Tall-height price for the 86.125 to 102.625 band: 7713 or 7906 by jamb depth, logged as
    ''' 78721 or 78723.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82656(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim breakPrice As Single = 0
            Dim tempResult As Single = 0
            tempResult += 7713
            breakPrice = tempResult
            winPMC.SetPriceModValue("Base Price", tempResult)
            AddPricingHistory("Base Price", tempResult, iUnit, , , , "=", 78721, breakPrice)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim breakPrice As Single = 0
            Dim tempResult As Single = 0
            tempResult += 7906
            breakPrice = tempResult
            winPMC.SetPriceModValue("Base Price", tempResult)
            AddPricingHistory("Base Price", tempResult, iUnit, , , , "=", 78723, breakPrice)
        End If
    End Sub
    ''' <summary>
    ''' Height split for widths over 102.625 through 122.125. It chooses R82657 for short units and
    ''' R82658 for tall ones, using the same PVC-dependent cutoff.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77581(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82657(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Example: height 90 passes the tall test whatever the sill. Without PVC the first test
        ' holds, and with PVC the fallback 90 > 81.5 holds, so R82658 runs either way.
        bCondition = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82658(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Short-height price for the 102.625 to 122.125 band: 5628 or 5821 by jamb depth, logged as
    ''' 78724 or 78726.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82657(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim breakPrice As Single = 0
            Dim tempResult As Single = 0
            tempResult += 5628
            breakPrice = tempResult
            winPMC.SetPriceModValue("Base Price", tempResult)
            AddPricingHistory("Base Price", tempResult, iUnit, , , , "=", 78724, breakPrice)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim breakPrice As Single = 0
            Dim tempResult As Single = 0
            tempResult += 5821
            breakPrice = tempResult
            winPMC.SetPriceModValue("Base Price", tempResult)
            AddPricingHistory("Base Price", tempResult, iUnit, , , , "=", 78726, breakPrice)
        End If
    End Sub
    ''' <summary>
    ''' Tall-height price for the 102.625 to 122.125 band: 8962 or 9156 by jamb depth, logged as
    ''' entries 78725 and 78727.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82658(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim breakPrice As Single = 0
            Dim tempResult As Single = 0
            tempResult += 8962
            breakPrice = tempResult
            winPMC.SetPriceModValue("Base Price", tempResult)
            AddPricingHistory("Base Price", tempResult, iUnit, , , , "=", 78725, breakPrice)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim breakPrice As Single = 0
            Dim tempResult As Single = 0
            ' The deeper-jamb figure here is 194 above the shallower one; both are fixed amounts
            ' with no dependence on width or height.
            tempResult += 9156
            breakPrice = tempResult
            winPMC.SetPriceModValue("Base Price", tempResult)
            AddPricingHistory("Base Price", tempResult, iUnit, , , , "=", 78727, breakPrice)
        End If
    End Sub
    ''' <summary>
    ''' Height split for the widest band, over 122.125 through 138.5. The short result goes to
    ''' R82659 and the tall one to R82660, with the same sill rule as the narrower bands.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77582(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82659(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Between 81.188 and 81.5 the route still hinges on the cached sill flag. A unit at 81.4
        ' goes to R82659 with an all-PVC sill and to R82660 without one.
        bCondition = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82660(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
End Class
