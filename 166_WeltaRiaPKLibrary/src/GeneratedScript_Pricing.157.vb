' Sets a window's "Base Price" from its frame height, whether its sill is all PVC, and its base
' jamb depth answer, and records each price it sets in the pricing history. Four dispatcher
' methods apply the same height test, which sends a window with a visible height to one of two
' leaf methods, a lower tier or a higher tier. Each leaf then picks one of two fixed prices by
' jamb depth. The all-PVC sill result is kept on winProps behind its CFNotSet flag, so once one
' dispatcher has computed it, every later dispatcher reuses it for that window. A last method
' routes by frame width into two ranges instead.
Partial Public Class  GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Methods"

#Region "Precalc Methods"

#End Region

#Region "Pricing Methods"
    ''' <summary>
    ''' Chooses between the lower tier (R75186) and the higher tier (R75187) for one window. The
    ''' height limit depends on the sill: a non-PVC sill counts as lower up to 81.1875, and an
    ''' all-PVC sill counts as lower up to 81.5. If D24_FrameHeightFree is not visible, neither tier
    ''' runs and no base price is set here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65233(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'WinProps_FrameHeight <= 81.1875
        ' First half of the lower-tier test: this part covers windows that are not all-PVC and are
        ' at or below 81.1875.
        Dim bApply As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            ' This computes the custom condition only while CFNotSet_IsAllPVCSill is still True.
            ' Because of the colon on a single-line If, the flag is cleared only when the value
            ' was actually computed. Every later check in this file reads the stored
            ' CF_IsAllPVCSill.
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        ' Second half of the lower-tier test, for all-PVC sills up to 81.5. Example: at height
        ' 81.3 with a PVC sill, the first test fails because 81.3 > 81.1875. This test then passes
        ' because 81.3 <= 81.5 and the sill is PVC, so the lower tier applies.
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        ' The lower-tier leaf overwrites nothing unless the jamb depth answer matches one of its
        ' four values.
        If bApply Then
            GeneratePriceMods_PB7_R75186(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The higher-tier test is the exact complement of the lower one for a visible height.
        ' Example: a non-PVC sill at 81.3 passes here (81.3 > 81.1875), while a PVC sill at 81.3
        ' fails both this test and the one below (81.3 is not above 81.5). So each case reaches
        ' exactly one tier.
        bApply = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        ' An all-PVC sill reaches the higher tier only above 81.5. The cached condition is reused
        ' here, so the second check costs no extra custom-condition call.
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Runs independently of the lower-tier call above. The complementary tests, not an Else,
        ' keep the two tiers from both running.
        If bApply Then
            GeneratePriceMods_PB7_R75187(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Lower-tier leaf for the R65233 group. A depth of 5 1/2" or 5 3/8" gives 7394, and a depth of
    ''' 7 1/4" or 6 5/8" gives 7529. Any other answer, including an empty one, sets no price and
    ''' writes no history.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75186(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)    ' QV39 = 5 1/2" or QV39 = 5 3/8"
            ' Each answer is compared with the full literal, including the inch mark (written as a
            ' doubled quote inside the string), so "5 1/2" without the mark does not match.
            If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim decPrice As Single = 0F

                ' decPrice starts at zero and gets one constant added, so the price set is exactly
                ' that constant, for example 0 + 7394 = 7394.
                decPrice += 7394F
                ' The standard price is a copy of the final price, so both values in the history
                ' entry are equal.
                Dim decStdPrice As Single = decPrice
                ' Writes the chosen amount under the "Base Price" key of this window's container.
                ' The two depth groups never overlap, so at most one of the two branches runs.
                winPMC.SetPriceModValue("Base Price", decPrice)
                ' Records the assignment with operator "=" for unit iUnit. The -1 values and
                ' CType(-1, SubUnitTypes) leave the sub-unit fields unset. The number passed
                ' before the standard price differs for each branch.
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75185, decStdPrice, False)
            End If
            ' Second depth group; it uses the same steps as the first branch with a higher
            ' constant.
            If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim decPrice As Single = 0F

                decPrice += 7529F
                Dim decStdPrice As Single = decPrice
                winPMC.SetPriceModValue("Base Price", decPrice)
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75184, decStdPrice, False)
            End If
    End Sub
    ''' <summary>
    ''' Higher-tier leaf for the R65233 group. It uses the same depth groups as R75186 but sets
    ''' 11157 for 5 1/2" or 5 3/8", and 11292 for 7 1/4" or 6 5/8".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75187(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)    ' QV39 = 5 1/2" or QV39 = 5 3/8"
            If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim decPrice As Single = 0F

                decPrice += 11157F
                Dim decStdPrice As Single = decPrice
                winPMC.SetPriceModValue("Base Price", decPrice)
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65231, decStdPrice, False)
            End If
            If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim decPrice As Single = 0F

                decPrice += 11292F
                Dim decStdPrice As Single = decPrice
                winPMC.SetPriceModValue("Base Price", decPrice)
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65230, decStdPrice, False)
            End If
    End Sub

    ''' <summary>
    ''' Same height and sill routing as R65233, but it sends the lower tier to R75190 and the higher
    ''' tier to R75191. It reuses the sill value already cached on winProps if another dispatcher
    ''' has set it.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65236(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'WinProps_FrameHeight <= 81.1875
        Dim bApply As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Example: a non-PVC sill at exactly 81.1875 still takes this lower tier, because the test
        ' is <=.
        If bApply Then
            GeneratePriceMods_PB7_R75190(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Example: a PVC sill at 81.6 fails the non-PVC check here, then passes the > 81.5 check
        ' below, so it takes the higher tier.
        bApply = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB7_R75191(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Lower-tier leaf for R65236: 7955 for 5 1/2" or 5 3/8", and 8102 for 7 1/4" or 6 5/8".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75190(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)    ' QV39 = 5 1/2" or QV39 = 5 3/8"
            If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim decPrice As Single = 0F

                decPrice += 7955F
                Dim decStdPrice As Single = decPrice
                winPMC.SetPriceModValue("Base Price", decPrice)
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75189, decStdPrice, False)
            End If
            If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim decPrice As Single = 0F

                decPrice += 8102F
                Dim decStdPrice As Single = decPrice
                winPMC.SetPriceModValue("Base Price", decPrice)
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75188, decStdPrice, False)
            End If
    End Sub
    ''' <summary>
    ''' Higher-tier leaf for R65236: 12493 for 5 1/2" or 5 3/8", and 12640 for 7 1/4" or 6 5/8".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75191(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)    ' QV39 = 5 1/2" or QV39 = 5 3/8"
            If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim decPrice As Single = 0F

                decPrice += 12493F
                Dim decStdPrice As Single = decPrice
                winPMC.SetPriceModValue("Base Price", decPrice)
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65235, decStdPrice, False)
            End If
            If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim decPrice As Single = 0F

                decPrice += 12640F
                Dim decStdPrice As Single = decPrice
                winPMC.SetPriceModValue("Base Price", decPrice)
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65234, decStdPrice, False)
            End If
    End Sub

    ''' <summary>
    ''' Same height and sill routing, with R75194 as the lower tier and R75195 as the higher tier.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65239(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'WinProps_FrameHeight <= 81.1875
        Dim bApply As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Only one of this call and the higher-tier call can run for a window with a visible
        ' height, so the base price is set at most once here.
        If bApply Then
            GeneratePriceMods_PB7_R75194(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        bApply = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB7_R75195(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Lower-tier leaf for R65239: 9212 for 5 1/2" or 5 3/8", and 9359 for 7 1/4" or 6 5/8".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75194(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)    ' QV39 = 5 1/2" or QV39 = 5 3/8"
            If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim decPrice As Single = 0F

                decPrice += 9212F
                Dim decStdPrice As Single = decPrice
                winPMC.SetPriceModValue("Base Price", decPrice)
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75193, decStdPrice, False)
            End If
            If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim decPrice As Single = 0F

                decPrice += 9359F
                Dim decStdPrice As Single = decPrice
                winPMC.SetPriceModValue("Base Price", decPrice)
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75192, decStdPrice, False)
            End If
    End Sub
    ''' <summary>
    ''' Higher-tier leaf for R65239: 15959 for 5 1/2" or 5 3/8", and 16133 for 7 1/4" or 6 5/8".
    ''' These are the same amounts R75199 sets.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75195(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)    ' QV39 = 5 1/2" or QV39 = 5 3/8"
            If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim decPrice As Single = 0F

                decPrice += 15959F
                Dim decStdPrice As Single = decPrice
                winPMC.SetPriceModValue("Base Price", decPrice)
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65238, decStdPrice, False)
            End If
            If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim decPrice As Single = 0F

                decPrice += 16133F
                Dim decStdPrice As Single = decPrice
                winPMC.SetPriceModValue("Base Price", decPrice)
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65237, decStdPrice, False)
            End If
    End Sub
    ''' <summary>
    ''' Same height and sill routing, with R75198 as the lower tier and R75199 as the higher tier.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65242(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'WinProps_FrameHeight <= 81.1875
        Dim bApply As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB7_R75198(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        bApply = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        ' This is reached for non-PVC heights above 81.1875 and PVC heights above 81.5.
        If bApply Then
            GeneratePriceMods_PB7_R75199(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Lower-tier leaf for R65242: 10229 for 5 1/2" or 5 3/8", and 10403 for 7 1/4" or 6 5/8".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75198(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)    ' QV39 = 5 1/2" or QV39 = 5 3/8"
            If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim decPrice As Single = 0F

                decPrice += 10229F
                Dim decStdPrice As Single = decPrice
                winPMC.SetPriceModValue("Base Price", decPrice)
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75197, decStdPrice, False)
            End If
            If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim decPrice As Single = 0F

                decPrice += 10403F
                Dim decStdPrice As Single = decPrice
                winPMC.SetPriceModValue("Base Price", decPrice)
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75196, decStdPrice, False)
            End If
    End Sub
    ''' <summary>
    ''' Higher-tier leaf for R65242. It sets the same 15959 and 16133 as R75195 but records
    ''' different history numbers.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75199(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)    ' QV39 = 5 1/2" or QV39 = 5 3/8"
            If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim decPrice As Single = 0F

                decPrice += 15959F
                Dim decStdPrice As Single = decPrice
                winPMC.SetPriceModValue("Base Price", decPrice)
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65241, decStdPrice, False)
            End If
            If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim decPrice As Single = 0F

                decPrice += 16133F
                Dim decStdPrice As Single = decPrice
                winPMC.SetPriceModValue("Base Price", decPrice)
                AddPricingHistory("Base Price", decPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65240, decStdPrice, False)
            End If
    End Sub
#End Region

    ''' <summary>
    ''' Routes by frame width rather than height. Visible widths in (0, 116.1875] go to R65246, and
    ''' widths in (116.1875, 138.1875] go to R65249.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65245(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'WinProps_FrameWidth <= 116.1875
        ' The lower bound excludes a zero or negative width. Example: a width of 0 with a visible
        ' field fails "> 0", so neither branch runs.
        If winProps.DV5_FrameWidthValue <= 116.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R65246(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The ranges meet at 116.1875 without overlap. Example: 116.1875 goes only to the first
        ' branch and 116.25 only to this one. Widths above 138.1875 reach neither branch.
        If winProps.DV5_FrameWidthValue > 116.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 138.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R65249(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    

#End Region

End Class
