' Computes a window's base price by walking a two-level decision tree of private methods in a
' partial pricing class. The entry method picks one of four frame-width bands. Each band method
' then splits on frame height, using a threshold that depends on whether the sill is all PVC. Each
' leaf method writes a fixed base-price amount chosen by the base jamb depth answer. The all-PVC
' custom condition is evaluated lazily and cached on the window's info object through a flag pair,
' so later checks reuse it. A call either sets the container's base price and records one matching
' pricing history entry, or does nothing when width, height or jamb depth fall outside the listed
' cases.
Option Strict Off
Option Explicit On

Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    ''' <summary>
    ''' Routes the window to one band method by frame width, and only when the width field is
    ''' visible. The bands are (0, 86.125], (86.125, 102.625], (102.625, 122.125] and (122.125,
    ''' 138.5], and their bounds meet without overlap, so at most one band runs. For example, a
    ''' visible width of 100 fails the first test (100 &gt; 86.125) and passes the second, reaching
    ''' R77538.
    ''' </summary>
    <ParadigmPlus.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77483(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The lower bound is strictly above zero, so an unset or zero width is excluded even when
        ' the field is visible.
        If (winProps.DV9_FrameWidthValue <= 86.125F) AndAlso ((IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0F)) Then
            GeneratePriceMods_PB9_R77537(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.DV9_FrameWidthValue <= 102.625F) AndAlso ((IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 86.125F)) Then
            GeneratePriceMods_PB9_R77538(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The operands are ordered differently from the neighbouring tests, but the band is still
        ' (102.625, 122.125].
        If (winProps.DV9_FrameWidthValue > 102.625F) AndAlso ((IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 122.125F)) Then
            GeneratePriceMods_PB9_R77539(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The last band ends at 138.5. Wider frames fail every test and get no base price from
        ' this tree.
        If (winProps.DV9_FrameWidthValue <= 138.5F) AndAlso ((IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 122.125F)) Then
            GeneratePriceMods_PB9_R77540(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Width band (0, 86.125]: picks the short-frame or tall-frame leaf by height. The split point
    ''' is 81.188 for a sill that is not all PVC and 81.5 for an all-PVC sill, and the two halves
    ''' are built so that at most one leaf is called. Traced with height 81.3: a non-PVC sill fails
    ''' the short test (81.3 &gt; 81.188, then the 81.5 test yields IsAllPVCSill = False) and passes
    ''' the tall test, reaching R82710. An all-PVC sill passes the short test through the 81.5 check
    ''' and fails both tall checks.
    ''' </summary>
    <ParadigmPlus.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77537(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' First short-frame test: a height up to 81.188 qualifies only when the sill is not all
        ' PVC, which the block below decides. A hidden height field makes this and every later
        ' height test false, and then the custom condition is not evaluated at all.
        Dim bCondition As Boolean = (winProps.DV3_FrameHeightValue <= 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            ' Lazy cache: the custom condition is evaluated only while the NotSet flag is True,
            ' and the flag is then cleared so later checks on this window read the stored result.
            ' If the sill can change between pricing passes, the flag has to be set back to True
            ' for a fresh result to be computed.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Fallback short-frame test for all-PVC sills: heights up to 81.5 qualify. This covers
        ' both the gap above 81.188 and all-PVC sills below 81.188 that the first test rejected
        ' through Not.
        If Not bCondition Then
            bCondition = (winProps.DV3_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' The short frame is confirmed, so this band's first leaf sets the base price.
        If bCondition Then
            GeneratePriceMods_PB9_R82709(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The tall-frame test mirrors the short one: above 81.188 qualifies for a non-PVC sill.
        ' bCondition is reassigned here rather than carried over, so the short-frame result does
        ' not leak into this decision.
        bCondition = (winProps.DV3_FrameHeightValue > 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' Fallback tall test: an all-PVC sill needs more than 81.5, so heights in (81.188,
            ' 81.5] stay short for it.
            bCondition = (winProps.DV3_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Only a confirmed tall frame reaches the second leaf. With a hidden height field neither
        ' leaf runs.
        If bCondition Then
            GeneratePriceMods_PB9_R82710(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for width band 1, short frame: sets a fixed base price picked by jamb depth. The
    ''' answers 5 3/8" and 5 1/2" share one amount, and 6 5/8" and 7 1/4" share a higher one. Any
    ''' other answer, including an empty one, leaves the base price untouched and records no
    ''' history. The comparisons need the exact answer text, inch mark included.
    ''' </summary>
    <ParadigmPlus.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82709(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim value As Single
        Dim total As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            ' Added based on base jamb 
            ' 5 3/8": Added base price below based on condition
            ' 5 1/2": Added base price below based on condition
            total = 0
            ' total is reset to zero and then given the amount, so the result equals the listed
            ' figure, here 6088, with nothing carried over.
            total = total + 6088
            value = total
            ' The container receives the amount under the name Base Price. The history call
            ' records the same figure with the "=" operator, the unit number and a numeric
            ' identifier that differs per branch, so the trail matches what was set.
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78485, value, False)
        End If
        ' The two answer groups cannot both match, so at most one amount is set per call. For a 6
        ' 5/8" jamb the base price becomes 6186.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            ' Added based on base jamb 
            ' 6 5/8": Added base price below based on condition
            ' 7 1/4": Added base price below based on condition
            total = 0
            total = total + 6186
            value = total
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78487, value, False)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for width band 1, tall frame: uses the same jamb-depth grouping as R82709 with larger
    ''' amounts, 10555 and 10653.
    ''' </summary>
    <ParadigmPlus.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82710(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim value As Single
        Dim total As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            ' Added based on base jamb 
            ' 5 3/8": Added base price below based on condition
            ' 5 1/2": Added base price below based on condition
            total = 0
            total = total + 10555
            value = total
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78486, value, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            ' Added based on base jamb 
            ' 6 5/8": Added base price below based on condition
            ' 7 1/4": Added base price below based on condition
            total = 0
            total = total + 10653
            value = total
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78488, value, False)
        End If
    End Sub
    ''' <summary>
    ''' Width band (86.125, 102.625]: uses the same height and all-PVC sill split as R77537, routed
    ''' to this band's own leaves. Example: width 90, visible height 80 and a sill that is not all
    ''' PVC give Not False = True in the first test, so R82711 runs. The tall tests then fail, since
    ''' 80 is neither above 81.188 nor above 81.5.
    ''' </summary>
    <ParadigmPlus.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77538(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = (winProps.DV3_FrameHeightValue <= 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Same fallback as the first band. A sill result already cached on winProps by an earlier
        ' pass is reused here without calling CustomCondition again.
        If Not bCondition Then
            bCondition = (winProps.DV3_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82711(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The tall-frame half again starts from a fresh bCondition, independent of whether R82711
        ' ran.
        bCondition = (winProps.DV3_FrameHeightValue > 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV3_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82712(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for band 2, short frame: a window of width 90, height 80 and jamb 5 3/8" ends here with
    ''' base price 6468. A 7 1/4" jamb gives 6576.
    ''' </summary>
    <ParadigmPlus.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82711(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim value As Single
        Dim total As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            ' Added based on base jamb 
            ' 5 3/8": Added base price below based on condition
            ' 5 1/2": Added base price below based on condition
            total = 0
            total = total + 6468
            value = total
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78491, value, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            ' Added based on base jamb 
            ' 6 5/8": Added base price below based on condition
            ' 7 1/4": Added base price below based on condition
            total = 0
            total = total + 6576
            value = total
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78493, value, False)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for band 2, tall frame: sets 11652 or 11760, chosen by the same answer groups.
    ''' </summary>
    <ParadigmPlus.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82712(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim value As Single
        Dim total As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            ' Added based on base jamb 
            ' 5 3/8": Added base price below based on condition
            ' 5 1/2": Added base price below based on condition
            total = 0
            total = total + 11652
            value = total
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78492, value, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            ' Added based on base jamb 
            ' 6 5/8": Added base price below based on condition
            ' 7 1/4": Added base price below based on condition
            total = 0
            total = total + 11760
            value = total
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78494, value, False)
        End If
    End Sub
    ''' <summary>
    ''' Width band (102.625, 122.125]: uses height logic identical to the other bands, and only the
    ''' leaves differ. A visible height of exactly 81.5 with an all-PVC sill still counts as short
    ''' and reaches R82713. That holds because both short tests use &lt;= and the tall fallback
    ''' needs strictly more than 81.5.
    ''' </summary>
    <ParadigmPlus.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77539(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = (winProps.DV3_FrameHeightValue <= 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV3_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82713(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' For a non-PVC sill the tall decision is settled here, since Not IsAllPVCSill is True.
        ' The fallback below only runs for all-PVC sills or heights not above 81.188.
        bCondition = (winProps.DV3_FrameHeightValue > 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV3_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82714(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for band 3, short frame: sets 7441 for 5 3/8" or 5 1/2" and 7548 for 6 5/8" or 7 1/4".
    ''' </summary>
    <ParadigmPlus.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82713(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim value As Single
        Dim total As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            ' Added based on base jamb 
            ' 5 3/8": Added base price below based on condition
            ' 5 1/2": Added base price below based on condition
            total = 0
            total = total + 7441
            value = total
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78499, value, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            ' Added based on base jamb 
            ' 6 5/8": Added base price below based on condition
            ' 7 1/4": Added base price below based on condition
            total = 0
            total = total + 7548
            value = total
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78501, value, False)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for band 3, tall frame: sets 14188 or 14296 by the same jamb groups. Each branch passes
    ''' its own identifier to the history call.
    ''' </summary>
    <ParadigmPlus.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82714(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim value As Single
        Dim total As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            ' Added based on base jamb 
            ' 5 3/8": Added base price below based on condition
            ' 5 1/2": Added base price below based on condition
            total = 0
            total = total + 14188
            value = total
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78500, value, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            ' Added based on base jamb 
            ' 6 5/8": Added base price below based on condition
            ' 7 1/4": Added base price below based on condition
            total = 0
            total = total + 14296
            value = total
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78502, value, False)
        End If
    End Sub
    ''' <summary>
    ''' Widest band (122.125, 138.5]: applies the same height split, routed to R82715 and R82716.
    ''' With height 85 the short tests fail for any sill, because 85 exceeds 81.5. Exactly one tall
    ''' test passes: Not IsAllPVCSill for a non-PVC sill, or the 81.5 fallback for an all-PVC one.
    ''' </summary>
    <ParadigmPlus.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77540(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = (winProps.DV3_FrameHeightValue <= 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV3_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82715(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' As in the other bands, a non-visible height skips this test and the custom condition, so
        ' no leaf runs.
        bCondition = (winProps.DV3_FrameHeightValue > 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV3_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82716(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for band 4, short frame: sets 8134 or 8261 by jamb group. An unmatched answer sets
    ''' nothing.
    ''' </summary>
    <ParadigmPlus.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82715(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim value As Single
        Dim total As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            ' Added based on base jamb 
            ' 5 3/8": Added base price below based on condition
            ' 5 1/2": Added base price below based on condition
            total = 0
            total = total + 8134
            value = total
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78505, value, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            ' Added based on base jamb 
            ' 6 5/8": Added base price below based on condition
            ' 7 1/4": Added base price below based on condition
            total = 0
            total = total + 8261
            value = total
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78507, value, False)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for band 4, tall frame, which holds the largest amounts in this tree. A window of width
    ''' 130, height 85 and a 6 5/8" jamb ends with base price 14857.
    ''' </summary>
    <ParadigmPlus.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82716(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim value As Single
        Dim total As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            ' Added based on base jamb 
            ' 5 3/8": Added base price below based on condition
            ' 5 1/2": Added base price below based on condition
            total = 0
            ' value mirrors total, so the history call receives the amount that was just set, here
            ' 14729.
            total = total + 14729
            value = total
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78506, value, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            ' Added based on base jamb 
            ' 6 5/8": Added base price below based on condition
            ' 7 1/4": Added base price below based on condition
            total = 0
            ' This branch is reached only for 6 5/8" or 7 1/4". It cannot run after the 14729
            ' branch in the same call, because the answer matches at most one group.
            total = total + 14857
            value = total
            winPMC.SetPriceModValue("Base Price", total)
            AddPricingHistory("Base Price", total, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 78508, value, False)
        End If
    End Sub

End Class
