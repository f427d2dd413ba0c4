' Sets a window unit's "Base Price" by walking a chain of condition methods. An operating-panel
' test leads to frame-width bands, then to frame-height checks combined with an all-PVC-sill
' custom condition, and ends in leaf methods that pick a price from the base jamb depth answer.
' Each leaf writes its price into the shared PriceModContainer with SetPriceModValue and then logs
' it with AddPricingHistory under iUnit. Every method takes the same five parameters and passes
' them down unchanged; wsProps and gaProps are forwarded but never read here. Besides the
' container, the only state these methods change is the IsAllPVCSill result cached on winProps.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

''' <summary>
''' Leaf price step that sets Base Price to 9555 when the jamb depth answer is 5 3/8" or 5 1/2", and
''' to 9690 when it is 6 5/8" or 7 1/4"; with any other answer, including an empty one, this method
''' sets nothing.
''' </summary>
<WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R80383(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim pmv, pmvold As Single
        ' The doubled quote is VB's escape for one quote character, so the answer must match
        ' including the inch mark: 5 3/8" matches, but 5 3/8 does not.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            ' pmv is rebuilt from 0 in each branch, so the stored value is exactly the constant
            ' and never a running total from an earlier branch or call.
            pmv = 0
            pmv += 9555
            ' pmvOld is copied after the addition, so the history call receives the same number
            ' for both the new and the old amount.
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            ' Logging comes after SetPriceModValue, so the history records the value the container
            ' now holds for Base Price.
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 80379, pmvOld, False)
        End If
        ' The two depth pairs use four different strings, so at most one of the two blocks can run
        ' in a single call.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            pmv = 0
            pmv += 9690
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 80381, pmvOld, False)
        End If
    End Sub
''' <summary>
''' Leaf with the same structure as the one above, pricing 10854 for the 5 3/8" and 5 1/2" depths
''' and 10988 for 6 5/8" and 7 1/4".
''' </summary>
<WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R80384(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim pmv, pmvold As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            pmv = 0
            pmv += 10854
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 80382, pmvOld, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            pmv = 0
            pmv += 10988
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 80378, pmvOld, False)
        End If
    End Sub
''' <summary>
''' Chooses between two height tiers whose boundary depends on the sill: 81.188 for units that are
''' not all-PVC-sill and 81.5 for all-PVC-sill units. Heights up to the boundary go to R80401 and
''' heights above it go to R80402. For example, at a height of 81.3 a non-PVC unit reaches R80402,
''' while a PVC unit reaches R80401.
''' </summary>
<WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R80398(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' CBool(If(cond, 1, 0)) is simply cond. If D3_FrameHeightFree is not visible, every test
        ' in this method is false and neither tier is priced.
        Dim bApply As Boolean = CBool(If((winProps.DV3_FrameHeightValue <= 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree), 1, 0))
        If (bApply) Then
            ' The custom condition is evaluated lazily, only when a height test has already
            ' passed, because AndAlso short-circuits. The result is stored on winProps and the
            ' NotSet flag is cleared, so later checks anywhere in this chain reuse the answer
            ' instead of calling CustomCondition again.
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' The first attempt applies only to non-PVC units. A PVC unit turns bApply false here
            ' and falls through to the 81.5 test below.
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not (bApply) Then
            ' This is the fallback for PVC sills. Tracing height 81.3 with PVC: the first test
            ' fails because 81.3 > 81.188, this test passes because 81.3 <= 81.5, and bApply
            ' becomes true. For the same height without PVC, it becomes false.
            bApply = CBool(If((winProps.DV3_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree), 1, 0))
            If (bApply) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Because both attempts above use <= and the two blocks below use the complementary >, at
        ' most one of R80401 and R80402 runs for a given height and sill.
        If (bApply) Then
            GeneratePriceMods_PB9_R80401(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' bApply is overwritten here, so the outcome of the lower tier has no effect on this
        ' upper-tier test.
        bApply = CBool(If((winProps.DV3_FrameHeightValue > 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree), 1, 0))
        If (bApply) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' A PVC unit at 81.3 passes the > 81.188 test, but Not True makes bApply false, which
            ' hands the decision to the stricter > 81.5 test below.
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not (bApply) Then
            ' PVC units need a height strictly above 81.5. At 81.3 this test fails, so the PVC
            ' unit priced in the lower tier is not priced again here.
            bApply = CBool(If((winProps.DV3_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree), 1, 0))
            If (bApply) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If (bApply) Then
            GeneratePriceMods_PB9_R80402(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
''' <summary>
''' Lower-height leaf for R80398, pricing 10903 for the 5 3/8" and 5 1/2" depths and 11037 for 6
''' 5/8" and 7 1/4".
''' </summary>
<WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R80401(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim pmv, pmvold As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            pmv = 0
            pmv += 10903
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 80400, pmvOld, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            pmv = 0
            pmv += 11037
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 80399, pmvOld, False)
        End If
    End Sub
''' <summary>
''' Upper-height leaf for R80398, pricing 12348 for the 5 3/8" and 5 1/2" depths and 12483 for 6
''' 5/8" and 7 1/4".
''' </summary>
<WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R80402(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim pmv, pmvold As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            pmv = 0
            pmv += 12348
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 80397, pmvOld, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            pmv = 0
            pmv += 12483
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 80396, pmvOld, False)
        End If
    End Sub
''' <summary>
''' Routes pricing by the exterior operating-panel answer. The three side-panel layouts share R77474
''' and the two center-panel layouts share R77475.
''' </summary>
<WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77243(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Every branch also requires Q6_UnitType_OperatingPanelExteriorView to be visible, so a
        ' hidden question leads to no pricing from this method, whatever its stored answer.
        If (CBool(If((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)") AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView), 1, 0))) Then
            GeneratePriceMods_PB9_R77474(wsProps, winProps, gaProps, winPMC, iUnit)
        ElseIf (CBool(If((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView), 1, 0))) Then
            GeneratePriceMods_PB9_R77474(wsProps, winProps, gaProps, winPMC, iUnit)
        ElseIf (CBool(If((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)") AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView), 1, 0))) Then
            GeneratePriceMods_PB9_R77474(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' This If is separate from the chain above, but the answer is a single string compared
        ' against five different values, so at most one routine is called per call of this method.
        If (CBool(If((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView), 1, 0))) Then
            GeneratePriceMods_PB9_R77475(wsProps, winProps, gaProps, winPMC, iUnit)
        ElseIf (CBool(If((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView), 1, 0))) Then
            GeneratePriceMods_PB9_R77475(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
''' <summary>
''' Splits frame width into bands: (0, 86.125], (86.125, 102.625], (102.625, 122.125] and (122.125,
''' 138.5]. A width of exactly 102.625 lands in the second band, and 102.626 lands in the third.
''' </summary>
<WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77474(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' A width of 0 or less, or above 138.5, matches no band, so nothing is priced for it here.
        If (winProps.DV9_FrameWidthValue > 0F AndAlso winProps.DV9_FrameWidthValue <= 86.125F) Then
            GeneratePriceMods_PB9_R77545(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.DV9_FrameWidthValue > 86.125F AndAlso winProps.DV9_FrameWidthValue <= 102.625F) Then
            GeneratePriceMods_PB9_R77546(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The operands are written in reverse order, but the test is the same half-open band,
        ' which keeps the bands non-overlapping.
        If (winProps.DV9_FrameWidthValue <= 122.125F AndAlso winProps.DV9_FrameWidthValue > 102.625F) Then
            GeneratePriceMods_PB9_R77547(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.DV9_FrameWidthValue > 122.125F AndAlso winProps.DV9_FrameWidthValue <= 138.5F) Then
            GeneratePriceMods_PB9_R77548(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
''' <summary>
''' Height and sill split for the narrowest width band. It uses the same 81.188 and 81.5 boundaries
''' and the same cached IsAllPVCSill logic as R80398, and leads to R82729 for the lower tier or
''' R82730 for the upper tier.
''' </summary>
<WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77545(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bApply As Boolean = CBool(If((winProps.DV3_FrameHeightValue <= 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree), 1, 0))
        If (bApply) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not (bApply) Then
            bApply = CBool(If((winProps.DV3_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree), 1, 0))
            If (bApply) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        ' When D3_FrameHeightFree is visible, exactly one of the two leaf calls in this method
        ' runs, because each attempt's test is the complement of the other's.
        If (bApply) Then
            GeneratePriceMods_PB9_R82729(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        bApply = CBool(If((winProps.DV3_FrameHeightValue > 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree), 1, 0))
        If (bApply) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not (bApply) Then
            bApply = CBool(If((winProps.DV3_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree), 1, 0))
            If (bApply) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If (bApply) Then
            GeneratePriceMods_PB9_R82730(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
''' <summary>
''' Lower-height leaf for widths up to 86.125, pricing 5263 for the 5 3/8" and 5 1/2" depths and
''' 5434 for 7 1/4" and 6 5/8".
''' </summary>
<WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82729(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim pmv, pmvold As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            pmv = 0
            pmv += 5263
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78428, pmvOld, False)
        End If
        ' The depth pair is listed in the opposite order from some other leaves, which does not
        ' matter because OrElse only needs one of the two to match.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
            pmv = 0
            pmv += 5434
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78430, pmvOld, False)
        End If
    End Sub
''' <summary>
''' Upper-height leaf for widths up to 86.125, pricing 9599 for the 5 3/8" and 5 1/2" depths and
''' 9734 for 7 1/4" and 6 5/8".
''' </summary>
<WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82730(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim pmv, pmvold As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            pmv = 0
            pmv += 9599
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78429, pmvOld, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
            pmv = 0
            pmv += 9734
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78431, pmvOld, False)
        End If
    End Sub
''' <summary>
''' Height and sill split for widths above 86.125 up to 102.625, using the same boundary logic and
''' leading to R82731 for the lower tier or R82732 for the upper tier.
''' </summary>
<WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77546(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bApply As Boolean = CBool(If((winProps.DV3_FrameHeightValue <= 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree), 1, 0))
        If (bApply) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not (bApply) Then
            bApply = CBool(If((winProps.DV3_FrameHeightValue <= 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree), 1, 0))
            If (bApply) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Example: at height 81.0 with a PVC sill, the first attempt is rejected by the sill, the
        ' 81.5 fallback accepts, and R82731 is priced; the upper block then fails both of its
        ' tests.
        If (bApply) Then
            GeneratePriceMods_PB9_R82731(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        bApply = CBool(If((winProps.DV3_FrameHeightValue > 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree), 1, 0))
        If (bApply) Then
            If (winProps.CFNotSet_IsAllPVCSill) Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not (bApply) Then
            bApply = CBool(If((winProps.DV3_FrameHeightValue > 81.5F) AndAlso IsVisible(winProps.D3_FrameHeightFree), 1, 0))
            If (bApply) Then
                If (winProps.CFNotSet_IsAllPVCSill) Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If (bApply) Then
            GeneratePriceMods_PB9_R82732(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
''' <summary>
''' Lower-height leaf for the 86.125 to 102.625 width band, pricing 5618 for the 5 3/8" and 5 1/2"
''' depths and 5811 for 7 1/4" and 6 5/8".
''' </summary>
<WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82731(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim pmv, pmvold As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            pmv = 0
            pmv += 5618
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78436, pmvOld, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
            pmv = 0
            pmv += 5811
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78438, pmvOld, False)
        End If
    End Sub
''' <summary>
''' Upper-height leaf for the 86.125 to 102.625 width band, pricing 8502 for the 5 3/8" and 5 1/2"
''' depths and 8695 for 7 1/4" and 6 5/8". Any other depth answer leaves Base Price untouched by
''' this method.
''' </summary>
<WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82732(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim pmv, pmvold As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            pmv = 0
            pmv += 8502
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78437, pmvOld, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
            pmv = 0
            pmv += 8695
            pmvOld = pmv
            winPMC.SetPriceModValue("Base Price", pmv)
            AddPricingHistory("Base Price", pmv, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78439, pmvOld, False)
        End If
    End Sub
End Class
