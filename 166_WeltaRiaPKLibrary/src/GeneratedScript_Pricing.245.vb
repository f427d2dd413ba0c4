' Picks a unit's base price for price book 9. Dispatcher methods narrow the choice by frame width
' band, frame height, a custom sill condition, or product type, and pass the same five arguments
' down to leaf methods. Each leaf writes a constant "Base Price" into winPMC, chosen by the jamb
' depth answer, and records a matching pricing-history entry. The sill dispatchers share state
' through winProps: a custom-condition result is computed lazily, stored there, and reused by any
' later check on the same winProps. When no band or answer matches, nothing is written, so any
' earlier "Base Price" in winPMC is left alone.
Option Strict Off
Option Explicit On
Imports WeltaRia.PKLibrary.NonCS_Pricing

#Region "Product Specific Pricing"
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "PB9 : Fixed"

    ''' <summary>
    ''' Routes to one of four leaf price tables by frame width, using the bands (0, 90.125],
    ''' (90.125, 106.625], (106.625, 126.125] and (126.125, 142.5]. Each band is closed at its upper
    ''' end, so a width of exactly 90.125 goes to R77541 and 90.13 goes to R77542. The bands do not
    ''' overlap, so at most one leaf runs. Nothing is priced for a width of zero or less, a width
    ''' above 142.5, or a free width field that IsVisible rejects.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77484(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Every band repeats the IsVisible test on the free width field, so a width value alone
        ' never selects a table.
        If (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 90.125F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then GeneratePriceMods_PB9_R77541(wsProps, winProps, gaProps, winPMC, iUnit)

        If (winProps.DV9_FrameWidthValue > 90.125F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 106.625F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then GeneratePriceMods_PB9_R77542(wsProps, winProps, gaProps, winPMC, iUnit)

        If (winProps.DV9_FrameWidthValue <= 126.125F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 106.625F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then GeneratePriceMods_PB9_R77543(wsProps, winProps, gaProps, winPMC, iUnit)

        If (winProps.DV9_FrameWidthValue > 126.125F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 142.5F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then GeneratePriceMods_PB9_R77544(wsProps, winProps, gaProps, winPMC, iUnit)

    End Sub

#End Region
#Region "PB9 : Fixed Picture"

    ''' <summary>
    ''' Leaf table for the narrowest fixed band. The jamb depth answer must match one of four
    ''' literal strings exactly, including the trailing inch mark. Any other text, such as different
    ''' spacing, matches neither branch and leaves the base price unset.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77541(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then

            ' The value starts at zero and the constant is added once, so the stored price equals
            ' the constant: 5990 here.
            Dim dBaseValue As Single = 0
            dBaseValue += 5990

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            ' Logs the same value as both amounts with the "=" operator and the number 78489. This
            ' ties the history entry to this branch, so each branch in these leaves passes its own
            ' number.
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78489, dBaseValue, False)

        End If

        ' The two answer groups do not share a string, so at most one of the two branches writes
        ' the price.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then

            Dim dBaseValue As Single = 0
            dBaseValue += 6088

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78490, dBaseValue, False)

        End If

    End Sub

    ''' <summary>
    ''' Leaf for widths in (90.125, 106.625]: 6468 for the shallower jamb depth pair, 6576 for the
    ''' deeper pair.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77542(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then

            Dim dBaseValue As Single = 0
            dBaseValue += 6468

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78495, dBaseValue, False)

        End If

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then

            Dim dBaseValue As Single = 0
            dBaseValue += 6576

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78496, dBaseValue, False)

        End If

    End Sub

    ''' <summary>
    ''' Leaf for widths in (106.625, 126.125]: 7441 for the shallower pair, 7548 for the deeper
    ''' pair.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77543(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then

            Dim dBaseValue As Single = 0
            dBaseValue += 7441

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78497, dBaseValue, False)

        End If

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then

            Dim dBaseValue As Single = 0
            dBaseValue += 7548

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78498, dBaseValue, False)

        End If

    End Sub

    ''' <summary>
    ''' Leaf for widths in (126.125, 142.5]: 8134 for the shallower pair, 8261 for the deeper pair.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77544(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then

            Dim dBaseValue As Single = 0
            dBaseValue += 8134

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78503, dBaseValue, False)

        End If

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then

            Dim dBaseValue As Single = 0
            dBaseValue += 8261

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78504, dBaseValue, False)

        End If

    End Sub

#End Region
#Region "PB9 : Fixed Sill"

    ''' <summary>
    ''' Sill variant of the width split with only two bands, (0, 116.1875] and (116.1875, 138.1875].
    ''' Each band also needs the free width field to be visible. Wider or non-positive widths price
    ''' nothing here.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77239(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 116.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then GeneratePriceMods_PB9_R77485(wsProps, winProps, gaProps, winPMC, iUnit)

        If (winProps.DV9_FrameWidthValue > 116.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 138.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then GeneratePriceMods_PB9_R77486(wsProps, winProps, gaProps, winPMC, iUnit)

    End Sub

    ''' <summary>
    ''' Chooses between two height tables. The height threshold depends on the IsAllPVCSill
    ''' condition: it is 81.188 when the condition is false and 81.5 when it is true. Trace with
    ''' height 81.3: if the condition is false, the first test fails and the fallback gives
    ''' Not-true, so R82718 runs. If the condition is true, the fallback sends it to R82717, and the
    ''' second block finds 81.3 is not above 81.5. With a visible height field exactly one table
    ''' runs. With a hidden one, neither runs and CustomCondition is never called.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77485(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim bApply As Boolean = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then
                ' CustomCondition is evaluated only on the first height check that passes for this
                ' winProps. The flag is cleared at once so every later check, here and in R77486,
                ' reuses the stored answer instead of evaluating it again.
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Rule for units without an all-PVC sill: a height up to 81.188 belongs to the lower
            ' table.
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            ' Fallback for all-PVC sills, whose lower table extends to 81.5. Heights from 81.188
            ' to 81.5 reach here only when the first test failed, or when it passed but the sill
            ' is all-PVC.
            bApply = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        ' bApply is reassigned from scratch in the next block, so the decision for the upper table
        ' does not depend on whether the lower table ran.
        If bApply Then GeneratePriceMods_PB9_R82717(wsProps, winProps, gaProps, winPMC, iUnit)

        ' The upper table mirrors the lower one: a height above 81.188 without an all-PVC sill, or
        ' above 81.5 with one.
        bApply = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then GeneratePriceMods_PB9_R82718(wsProps, winProps, gaProps, winPMC, iUnit)

    End Sub

    ''' <summary>
    ''' Lower-height sill table for the narrow width band: 8232 or 8340 by jamb depth pair. Its
    ''' history numbers are 78509 and 78511.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R82717(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then

            Dim dBaseValue As Single = 0
            dBaseValue += 8232

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78509, dBaseValue, False)

        End If

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then

            Dim dBaseValue As Single = 0
            dBaseValue += 8340

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78511, dBaseValue, False)

        End If

    End Sub

    ''' <summary>
    ''' Taller sill table for the narrow width band: 14776 or 14884 by jamb depth pair. It logs
    ''' 78510 and 78512.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R82718(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then

            Dim dBaseValue As Single = 0
            dBaseValue += 14776

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78510, dBaseValue, False)

        End If

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then

            Dim dBaseValue As Single = 0
            dBaseValue += 14884

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78512, dBaseValue, False)

        End If

    End Sub

    ''' <summary>
    ''' Same height and all-PVC sill split as R77485, applied to the wider width band (116.1875,
    ''' 138.1875]. It uses the same cached condition on winProps, so whichever dispatcher runs first
    ''' evaluates it and the other reuses it.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77486(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim bApply As Boolean = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Runs the lower-height table for the wide band.
        If bApply Then GeneratePriceMods_PB9_R82719(wsProps, winProps, gaProps, winPMC, iUnit)

        bApply = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Runs the upper-height table for the wide band. As in R77485, a visible height leads to
        ' exactly one of the two calls.
        If bApply Then GeneratePriceMods_PB9_R82720(wsProps, winProps, gaProps, winPMC, iUnit)

    End Sub

    ''' <summary>
    ''' Lower-height table for the wide sill band: 8747 or 8874 by jamb depth pair, logged as 78513
    ''' and 78515.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R82719(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then

            Dim dBaseValue As Single = 0
            dBaseValue += 8747

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78513, dBaseValue, False)

        End If

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then

            Dim dBaseValue As Single = 0
            dBaseValue += 8874

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78515, dBaseValue, False)

        End If

    End Sub

    ''' <summary>
    ''' Taller table for the wide sill band: 16312 or 16440 by jamb depth pair, logged as 78514 and
    ''' 78516.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R82720(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then

            Dim dBaseValue As Single = 0
            dBaseValue += 16312

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78514, dBaseValue, False)

        End If

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then

            Dim dBaseValue As Single = 0
            dBaseValue += 16440

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78516, dBaseValue, False)

        End If

    End Sub

#End Region
#Region "PB9 : Special - Fixed"

    ''' <summary>
    ''' Writes the same constant base price and history entry for any input. The If True block has
    ''' no condition, so every call sets the price, whatever the width, height or jamb depth.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77163(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If True Then

            Dim dBaseValue As Single = 0
            dBaseValue += 999998

            winPMC.SetPriceModValue("Base Price", dBaseValue)
            AddPricingHistory("Base Price", dBaseValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78015, dBaseValue, False)

        End If

    End Sub

#End Region
#Region "PB9 : Special - Fixed Picture"

    ''' <summary>
    ''' Dispatches on product type: FXV goes to R77242, APW to R77243, and CSMT to R77244. iPType
    ''' holds one value, so at most one branch runs. Any other type prices nothing here.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77164(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.iPType = ProductTypes.FXV) Then GeneratePriceMods_PB9_R77242(wsProps, winProps, gaProps, winPMC, iUnit)

        If (winProps.iPType = ProductTypes.APW) Then GeneratePriceMods_PB9_R77243(wsProps, winProps, gaProps, winPMC, iUnit)

        If (winProps.iPType = ProductTypes.CSMT) Then GeneratePriceMods_PB9_R77244(wsProps, winProps, gaProps, winPMC, iUnit)

    End Sub

    ''' <summary>
    ''' The two conditions are complements, so every call runs exactly one branch: R77165 for WNG
    ''' and R77164 for every other type.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77205(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If Not (winProps.iPType = ProductTypes.WNG) Then GeneratePriceMods_PB9_R77164(wsProps, winProps, gaProps, winPMC, iUnit)

        If (winProps.iPType = ProductTypes.WNG) Then GeneratePriceMods_PB9_R77165(wsProps, winProps, gaProps, winPMC, iUnit)

    End Sub

#End Region
#Region "PB9 : Picture Fixed"

    ''' <summary>
    ''' Width dispatcher with six bands: (0, 59.375], (59.375, 70.375], (70.375, 83.375], (83.375,
    ''' 94.25], (94.25, 106.625] and (106.625, 120]. Only the last two also require the free width
    ''' field to be visible. A width of 80 therefore reaches R77472 even when that field is hidden,
    ''' while 100 needs it visible. Widths above 120 price nothing.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77242(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If (winProps.DV9_FrameWidthValue <= 59.375F AndAlso winProps.DV9_FrameWidthValue > 0) Then GeneratePriceMods_PB9_R77469(wsProps, winProps, gaProps, winPMC, iUnit)

        If (winProps.DV9_FrameWidthValue > 59.375F AndAlso winProps.DV9_FrameWidthValue <= 70.375F) Then GeneratePriceMods_PB9_R77470(wsProps, winProps, gaProps, winPMC, iUnit)

        If (winProps.DV9_FrameWidthValue > 70.375F AndAlso winProps.DV9_FrameWidthValue <= 83.375F) Then GeneratePriceMods_PB9_R77472(wsProps, winProps, gaProps, winPMC, iUnit)

        ' The operands are written in reverse order but this is still the band (83.375, 94.25]. A
        ' width of exactly 83.375 belongs to the previous band.
        If (winProps.DV9_FrameWidthValue <= 94.25F AndAlso winProps.DV9_FrameWidthValue > 83.375F) Then GeneratePriceMods_PB9_R77473(wsProps, winProps, gaProps, winPMC, iUnit)

        If (winProps.DV9_FrameWidthValue > 94.25F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 106.625F AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then GeneratePriceMods_PB9_R80380(wsProps, winProps, gaProps, winPMC, iUnit)

        ' The literal 120 makes this the top band, covering (106.625, 120].
        If (winProps.DV9_FrameWidthValue > 106.625F AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 120 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then GeneratePriceMods_PB9_R80398(wsProps, winProps, gaProps, winPMC, iUnit)

    End Sub

#End Region

End Class
#End Region
